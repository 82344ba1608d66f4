' A dialog for choosing a vertex marker: its shape (a "none" entry, 22 numbered fundamental shapes
' and an "others" entry), its size, line width, line and fill colors, and an isometric option.
' Changing any of these controls, or activating the form, refreshes the preview box. Its Paint
' handler builds a marker figure from the current values and renders it centered. IndexToFundType
' and FundTypeToIndex map list positions to shape-type strings and back. The caller supplies mRef;
' its picture settings are copied into built shapes, and for "others" it is itself restyled and
' resized.
#Region "Imports Statements"
Imports System.Environment
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic

Imports System.Math
#End Region

''' <summary>
''' 頂点図形のダイアログ
''' </summary>
Friend Class frmMarker
    Inherits System.Windows.Forms.Form


#Region "公開通過変数"
    ''' <summary>図形群化時の位置が中央揃えならtrue代入</summary>
    Public Centered As Boolean
    ''' <summary>
    ''' Reference figure, read for picture settings and, when "others" is selected, modified and
    ''' rendered in place; if it is not set then, the error handler ends the paint.
    ''' </summary>
    Public mRef As MfMake

#End Region

#Region "フォームイベント"
    Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        With cmbMarkerWidth
            ' Preset widths only; the text stays editable, and DrawMarker evaluates whatever is
            ' typed, clamping negatives to 0.
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
        End With
        With imcMarker
            ' Order matters: index 0 is the no-marker entry, 1 to 22 the numbered shapes and 23
            ' the "others" entry, matching IndexToFundType so SelectedIndex is passed to it
            ' directly.
            .Items.Add("なし")
            Dim i As Integer
            For i = 1 To 22
                .Items.Add(CStr(i))
            Next
            .Items.Add("その他")
            .SelectedIndex = 0
        End With

    End Sub
#End Region

#Region "マーカー"

    Private Sub imcMarker_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles imcMarker.DrawItem
        ' Owner-drawn list; each item's picture comes from the shared helper, given the event
        ' arguments and this combo box.
        DrawButtonImageForMarker(e, CType(sender, ComboBox), 0)
    End Sub

    ''' <summary>
    ''' Gives the FundType string for a list index, e.g. 7 gives "rhombus"; 0 or anything outside 1
    ''' to 23 gives an empty string.
    ''' </summary>
    Public Function IndexToFundType(ByVal Index As Integer) As String
        Select Case Index
            Case 1 : Return "rect"
            Case 2 : Return "ellipse"
            Case 3 : Return "triup"
            Case 4 : Return "tridown"
            Case 5 : Return "trileft"
            Case 6 : Return "triright"
            Case 7 : Return "rhombus"
            Case 8 : Return "product"
            Case 9 : Return "cross"
            Case 10 : Return "dbl_ellipse"
            Case 11 : Return "ellipse_product"
            Case 12 : Return "ellipse_cross"
            Case 13 : Return "dbl_rect"
            Case 14 : Return "rect_product"
            Case 15 : Return "rect_cross"
            Case 16 : Return "rect_rhombus"
            Case 17 : Return "upenta"
            Case 18 : Return "dpenta"
            Case 19 : Return "lpenta"
            Case 20 : Return "rpenta"
            Case 21 : Return "vhexa"
            Case 22 : Return "hhexa"
            Case 23 : Return "others"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Linear scan over 1 to 23; an unmatched string falls through to the Integer default 0, the
    ''' no-marker entry.
    ''' </summary>
    Public Function FundTypeToIndex(ByVal s As String) As Integer
        Dim i As Integer
        For i = 1 To 23
            If IndexToFundType(i) = s Then
                Return i
            End If
        Next
    End Function

    ''' <summary>
    ''' Each settings handler only repaints, so the preview always follows the current control
    ''' values.
    ''' </summary>
    Private Sub imcMarker_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles imcMarker.SelectedIndexChanged
        picPreview.Refresh()
    End Sub
    Private Sub cmbMarkerWidth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMarkerWidth.SelectedIndexChanged
        picPreview.Refresh()
    End Sub
    Private Sub cmbMarkerWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMarkerWidth.TextChanged
        picPreview.Refresh()
    End Sub
    Private Sub colMarkerLine_ColorChanged() Handles colMarkerLine.ColorChanged
        picPreview.Refresh()
    End Sub
    Private Sub colMarkerFill_ColorChanged() Handles colMarkerFill.ColorChanged
        picPreview.Refresh()
    End Sub
    Private Sub picPreview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPreview.Paint
        DrawMarker(e.Graphics)
    End Sub
    Private Sub frmMarker_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        picPreview.Refresh()
    End Sub

    Private Sub chkIsometric_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIsometric.CheckedChanged
        picPreview.Refresh()
    End Sub
    Private Sub DrawMarker(ByVal g As Graphics)
        ' Paint can arrive before the form is shown; nothing is drawn then.
        If Me.Visible = False Then Exit Sub
        ' Any runtime error below, such as size text Eval cannot evaluate, jumps to the end and
        ' leaves the preview unchanged.
        On Error GoTo exitSub
        Dim Size As Single
        Size = Eval(cmbSize.Text).Real
        ' Size is kept at least 1, so "0.5" draws a 1-unit marker.
        If Size < 1 Then Size = 1
        Dim Width As Single
        Width = Eval(cmbMarkerWidth.Text).Real
        If Width < 0 Then Width = 0
        Dim IsWithPic As Boolean
        If Not mRef Is Nothing Then IsWithPic = (mRef.PictureName <> "")

        ' No marker: the label is drawn centered in place of a figure.
        If imcMarker.SelectedIndex = 0 Then
            Dim str As String = "なし"
            Dim d As SizeF = g.MeasureString(str, Me.GroupBox1.Font)
            g.Clear(Me.picPreview.BackColor)
            g.DrawString(str, Me.GroupBox1.Font, SystemBrushes.WindowText, (Me.picPreview.ClientSize.Width - d.Width) / 2, (Me.picPreview.ClientSize.Height - d.Height) / 2)
            Exit Sub
        End If
        Dim m As New MfMake

        Dim str2 As String
        str2 = IndexToFundType(imcMarker.SelectedIndex)
        ' For "others" the reference group itself is restyled, then its bounding box is stretched
        ' to a Size-by-Size square anchored at its minimum corner, e.g. (10,20)-(40,60) with Size
        ' 8 becomes (10,20)-(18,28); m then points at mRef.
        If str2 = "others" Then
            If colMarkerLine.Transparent Then
                mRef.GroupApply("LineStyle2", LineStyleConstants.Invisible)
            Else
                mRef.GroupApply("LineStyle2", LineStyleConstants.Solid)
                mRef.GroupApply("LineColor", colMarkerLine.Color)
            End If
            mRef.GroupApply("LineWidth", Width)

            If colMarkerFill.Transparent Then
                mRef.GroupApply("FillStyle", FillStyleConstants.FSTransparent)
            Else
                mRef.GroupApply("FillStyle", FillStyleConstants.FSSolid)
                mRef.GroupApply("FillColor", colMarkerFill.Color)
            End If

            Dim BoxX1, BoxY1, BoxX2, BoxY2 As Single
            BoxX1 = mRef.MinX
            BoxY1 = mRef.MinY
            BoxX2 = mRef.MaxX
            BoxY2 = mRef.MaxY
            mRef.StretchGroup(BoxX1, BoxX2, BoxY1, BoxY2, BoxX1, BoxX1 + Size, BoxY1, BoxY1 + Size, False)
            m = mRef
        Else
            With m
                .SetDiagonal(0, 0, Size, Size, False)
                ' FuncMarker is tried first; only when it returns False is a fundamental figure
                ' built from the diagonal above, copying mRef's picture settings when it names a
                ' picture.
                If Not .FuncMarker(str2, chkIsometric.Checked) Then
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = str2
                    .Isotropic = chkIsometric.Checked
                    .CalcPoints(False)
                    If IsWithPic Then
                        .PictureName = mRef.PictureName
                        .PicDirection = mRef.PicDirection
                        .PicSizeClip = mRef.PicSizeClip
                        .PicSizeMode = mRef.PicSizeMode
                        .PicSizePercent = mRef.PicSizePercent
                    End If
                End If
                If colMarkerLine.Transparent Then
                    .LineStyle = LineStyleConstants.Invisible
                Else
                    .LineStyle = LineStyleConstants.Solid
                    .LineColor = colMarkerLine.Color
                End If
                .LineWidth = Width
                If colMarkerFill.Transparent Then
                    .FillStyle = FillStyleConstants.FSTransparent
                Else
                    .FillStyle = FillStyleConstants.FSSolid
                    .FillColor = colMarkerFill.Color
                End If
            End With
        End If
        pubRenderScaling = 1
        pubRenderMetafile = False
        With m
            ' Centers the figure: with a 100-pixel client, SizeX 20 and MinX 5, the offset is 40 -
            ' 5 = 35, so it spans 40 to 60.
            .RenderOffsetX = (Me.picPreview.ClientSize.Width - .SizeX()) / 2 - .MinX()
            .RenderOffsetY = (Me.picPreview.ClientSize.Height - .SizeY()) / 2 - .MinY()
            g.SmoothingMode = SmoothingMode.HighQuality
            g.Clear(Me.picPreview.BackColor)
            Dim u As Integer
            ' Clear runs before GetHdc because GDI+ drawing through g is not allowed while the
            ' device context is held; ReleaseHdc must follow Render.
            u = g.GetHdc.ToInt32
            Dim cc(,) As Single
            Dim b() As Byte
            Dim i As Integer
            .Render(u, cc, b, i, False)
            g.ReleaseHdc()
            ' Reset because m may be mRef, which would otherwise keep the preview offsets.
            .RenderOffsetX = 0
            .RenderOffsetY = 0
        End With
exitSub:
    End Sub

    Private Sub cmbSize_SpinTextChanged() Handles cmbSize.SpinTextChanged
        picPreview.Refresh()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' With a marker selected, transparent line and fill together would leave nothing visible,
        ' so OK shows a message and the dialog stays open; the no-marker entry skips the check.
        If imcMarker.SelectedIndex > 0 AndAlso colMarkerLine.Transparent And colMarkerFill.Transparent Then
            GMsgBox("輪郭線と塗りつぶしを同時に透明にすることはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
#End Region


End Class
