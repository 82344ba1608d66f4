' Dialog for choosing a bracket shape and its side, editing its numeric parameters, and showing a
' live preview of the result. Each choice or spin-box edit rebuilds a preview shape object from
' the current control values and repaints the picture box, whose Paint handler renders that
' object. Previewing does nothing until the form's Load event has run and SetObjectSize has
' supplied a non-zero width. Changing the bracket type first resets the parameters to that type's
' defaults and then previews.
Imports System.Drawing.Imaging

Public Class frmParenthesis
    Public Centered As Boolean
    ''' <summary>
    ''' Filled in the constructor so the loops can address the five type buttons as indexes 0 to 4
    ''' and the three side buttons as 0 to 2.
    ''' </summary>
    Public optType(4) As RadioButton
    Public optDir(2) As RadioButton

    ''' <summary>
    ''' Size of the object being edited, set by SetObjectSize; while the width is zero, Preview
    ''' draws nothing.
    ''' </summary>
    Dim PreviewWidth As Integer
    Dim PreviewHeight As Integer

    ''' <summary>
    ''' Set by the Load handler; before that, GetType_Renamed reports "(" and Preview returns at
    ''' once.
    ''' </summary>
    Dim bLoaded As Boolean

    ''' <summary>
    ''' Rebuilt on every Preview and read by the Paint handler; while it is Nothing, Paint draws
    ''' nothing.
    ''' </summary>
    Private mPreview As MfMake

    Public Sub SetObjectSize(ByVal xWidth As Integer, ByVal yHeight As Integer)
        PreviewWidth = xWidth
        PreviewHeight = yHeight
    End Sub

    ''' <summary>
    ''' Returns the caption of the first checked type button, so the caption text is the type code.
    ''' It falls back to "(" when the form is not loaded or no button is checked.
    ''' </summary>
    Public Function GetType_Renamed() As String
        Dim i As Integer

        If bLoaded = True Then
            For i = 0 To 4
                If optType(i).Checked = True Then
                    GetType_Renamed = optType(i).Text
                    Exit Function
                End If
            Next
        End If

        GetType_Renamed = "("
    End Function

    Private Sub chkRotate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRotate.CheckStateChanged
        Preview()
    End Sub

    ''' <summary>
    ''' Resets the parameter boxes for the current type and disables those the type does not use,
    ''' zeroing them; a type text with no Case leaves the boxes unchanged.
    ''' </summary>
    Public Sub SetDefault()
        Select Case GetType_Renamed()
            Case "("
                txtDepth.Text = "30"

                txtWidth.Enabled = True
                txtWidth.Text = "10"

                txtAngle1.Enabled = True
                txtAngle1.Text = "55"
                txtVLen1.Enabled = True
                txtVLen1.Text = "10"

                txtAngle2.Enabled = True
                txtAngle2.Text = "60"
                txtVLen2.Enabled = True
                txtVLen2.Text = "10"

            Case "{"
                txtDepth.Text = "25"

                txtWidth.Enabled = False
                txtWidth.Text = "0"

                txtAngle1.Enabled = True
                txtAngle1.Text = "20"
                txtVLen1.Enabled = True
                txtVLen1.Text = "12"

                txtAngle2.Enabled = True
                txtAngle2.Text = "40"
                txtVLen2.Enabled = True
                txtVLen2.Text = "10"

            ' "[", "<" and "|" use only depth and width, so both angle and length pairs are
            ' disabled and zeroed.
            Case "["
                txtDepth.Text = "25"

                txtWidth.Enabled = True
                txtWidth.Text = "8"

                txtAngle1.Enabled = False
                txtAngle1.Text = "0"
                txtVLen1.Enabled = False
                txtVLen1.Text = "0"

                txtAngle2.Enabled = False
                txtAngle2.Text = "0"
                txtVLen2.Enabled = False
                txtVLen2.Text = "0"

            Case "<"
                txtDepth.Text = "30"

                txtWidth.Enabled = True
                txtWidth.Text = "8"

                txtAngle1.Enabled = False
                txtAngle1.Text = "0"
                txtVLen1.Enabled = False
                txtVLen1.Text = "0"

                txtAngle2.Enabled = False
                txtAngle2.Text = "0"
                txtVLen2.Enabled = False
                txtVLen2.Text = "0"

            Case "|"
                txtDepth.Text = "20"

                txtWidth.Enabled = True
                txtWidth.Text = "8"

                txtAngle1.Enabled = False
                txtAngle1.Text = "0"
                txtVLen1.Enabled = False
                txtVLen1.Text = "0"

                txtAngle2.Enabled = False
                txtAngle2.Text = "0"
                txtVLen2.Enabled = False
                txtVLen2.Text = "0"

        End Select
    End Sub

    ''' <summary>
    ''' Checks the first type button whose caption equals s; with no match, the selection stays as
    ''' it was. If the button was not already checked, its CheckedChanged handler resets the
    ''' parameters to that type's defaults.
    ''' </summary>
    Public Sub SelectParenthesis(ByVal s As String)
        Dim i As Integer

        For i = 0 To 4
            If optType(i).Text = s Then
                optType(i).Checked = True
                Exit For
            End If
        Next
    End Sub

    Private Sub cmdSetDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetDefault.Click
        SetDefault()
    End Sub

    Private Sub frmParenthesis_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Preview()
    End Sub

    Private Sub optDir_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDir_0.CheckedChanged, optDir_2.CheckedChanged, optDir_1.CheckedChanged
        Preview()
    End Sub

    ''' <summary>
    ''' Defaults are applied before previewing, so the preview uses values that fit the new type;
    ''' CheckedChanged fires for both the button being cleared and the one being set.
    ''' </summary>
    Private Sub optType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optType_4.CheckedChanged, optType_0.CheckedChanged, optType_2.CheckedChanged, optType_3.CheckedChanged, optType_1.CheckedChanged
        SetDefault()

        Preview()
    End Sub

    Private Sub Preview()
        If bLoaded = False Then Exit Sub

        If PreviewWidth = 0 Then Exit Sub

        ' Any failing statement from here on is skipped and the sub carries on, so bad box text
        ' does not raise an error.
        On Error Resume Next
        Dim rc As Rectangle = picPreview.ClientRectangle()
        ' Keeps a 30-pixel margin on every side; a 200 by 150 client area gives a 140 by 90
        ' drawing area.
        rc.Inflate(-30, -30)
        Dim xWidth As Integer = rc.Width
        Dim yHeight As Integer = rc.Height

        ' A smaller object is drawn at its own size, centred in the area: 100 by 50 in 140 by 90
        ' moves X and Y by 20 each. Otherwise it is stretched to fill the area.
        If PreviewWidth < xWidth And PreviewHeight < yHeight Then
            rc.X = rc.X + CInt2((xWidth - PreviewWidth) / 2)
            rc.Y = rc.Y + CInt2((yHeight - PreviewHeight) / 2)
            rc.Width = PreviewWidth
            rc.Height = PreviewHeight
        End If

        mPreview = New MfMake
        With mPreview
            .FigType = FigTypeConstants.FIG_GROUP
            .FundType = "parenthesis"
            .FillStyle = FillStyleConstants.FSSolid
            ' The fill takes the line colour, so the shape is drawn solid.
            .FillColor = .LineColor
            .LineStyle = LineStyleConstants.Solid
            .LineWidth = 0.1

            .SetDiagonal(rc.Left, rc.Top, rc.Right, rc.Bottom, False)
            .CalcPoints(False)

            .LoopStr = GetType_Renamed()
            ' The raw box texts go across unparsed: the first angle and length into the X limits,
            ' the second pair into the Y limits, depth as the maximum and width as the minimum.
            .LimX1Str = txtAngle1.Text
            .LimX2Str = txtVLen1.Text
            .LimY1Str = txtAngle2.Text
            .LimY2Str = txtVLen2.Text
            .MaxStr = txtDepth.Text
            .MinStr = txtWidth.Text
            ' Side button 0 draws both sides, 1 only the left and 2 only the right.
            .LeftPar = optDir(0).Checked Or optDir(1).Checked
            .RightPar = optDir(0).Checked Or optDir(2).Checked
            .ExchangeXY = chkRotate.CheckState = System.Windows.Forms.CheckState.Checked

            UpdateParenthesis(mPreview, False)

        End With

        ' Forces a Paint, which renders the freshly built object.
        picPreview.Refresh()

    End Sub

    ''' <summary>
    ''' Every spin-box edit redraws the preview at once.
    ''' </summary>
    Private Sub txtAngle1_Change() Handles txtAngle1.SpinTextChanged
        Preview()
    End Sub

    Private Sub txtAngle2_Change() Handles txtAngle2.SpinTextChanged
        Preview()
    End Sub

    Private Sub txtDepth_Change() Handles txtDepth.SpinTextChanged
        Preview()
    End Sub

    Private Sub txtVlen1_Change() Handles txtVLen1.SpinTextChanged
        Preview()
    End Sub

    Private Sub txtVlen2_Change() Handles txtVLen2.SpinTextChanged
        Preview()
    End Sub

    Private Sub txtWidth_Change() Handles txtWidth.SpinTextChanged
        Preview()
    End Sub

    ''' <summary>
    ''' The arrays are filled after InitializeComponent, because the buttons exist only once it has
    ''' run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        optDir(0) = optDir_0
        optDir(1) = optDir_1
        optDir(2) = optDir_2

        optType(0) = optType_0
        optType(1) = optType_1
        optType(2) = optType_2
        optType(3) = optType_3
        optType(4) = optType_4
    End Sub

    ''' <summary>
    ''' F1 opens the help topic for this tool and marks the key as handled.
    ''' </summary>
    Private Sub frmParenthesis_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "toolparenthesis", "")
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Set here so that the Activated handler, which previews, can draw.
    ''' </summary>
    Private Sub frmParenthesis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bLoaded = True
    End Sub

    ''' <summary>
    ''' Clears to the background colour and then renders through a device-context handle. The shared
    ''' scaling and metafile flags are set before Render, and the handle is released before Graphics
    ''' is used again.
    ''' </summary>
    Private Sub picPreview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPreview.Paint
        Dim points As Single(,)
        Dim types As Byte()
        Dim pointCount As Integer
        If mPreview IsNot Nothing Then
            e.Graphics.Clear(picPreview.BackColor)

            Dim uDC As Integer = e.Graphics.GetHdc.ToInt32()
            pubRenderScaling = 1.0!
            pubRenderMetafile = False

            mPreview.Render(uDC, points, types, pointCount, False)

            e.Graphics.ReleaseHdc()

        End If
    End Sub

    ''' <summary>
    ''' Opens the same help topic as F1.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "toolparenthesis", "")
    End Sub
End Class
