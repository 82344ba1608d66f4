' A custom message box that draws wrapped text into a bitmap with MfMake and sizes itself around
' it. Callers set it up with SetString, SetWidth, SetFeedback, SetHtmlHelp and the caption
' methods, then read the Return flags, Tag or DialogResult after it closes. Load records layout
' baselines once, and SetString and SetWidth measure from them. Clicking the form, text or icon
' toggles see-through opacity based on the shared pubDialogAlpha. Y, N, Escape and the optional
' button's access key press the matching visible button.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Public Class frmMsgBox
    ''' <summary>
    ''' Activated makes this button the AcceptButton and gives it focus; if it is cmdCancel, Enter
    ''' is left unbound and only Escape maps to it.
    ''' </summary>
    Public cmdDefault As Button
    ''' <summary>
    ''' Client-area width SetString needs: the text's left edge plus the bitmap width. SetWidth
    ''' converts a client width to a form width by adding dw.
    ''' </summary>
    Public DesiredWidth As Integer
    ''' <summary>
    ''' Set by SetString to the text bottom plus one text-line height, so the buttons sit one blank
    ''' line below the message.
    ''' </summary>
    Public ButtonTop As Integer
    Public CheckBoxVisible As Boolean
    ''' <summary>
    ''' Each button handler sets exactly one of these flags True and clears the others, so at most
    ''' one is True after a click.
    ''' </summary>
    Public ReturnOK As Boolean
    Public ReturnYes As Boolean
    Public ReturnNo As Boolean
    Public ReturnCancel As Boolean
    Public ReturnClose As Boolean
    Public ReturnOptional As Boolean
    Public HelpHtml As String
    Public Centered As Boolean

    ''' <summary>
    ''' Baselines captured once in Load from the designer layout: default_Width is the widest text
    ''' area, the two lefts are the text position with and without an icon, dh is the space from the
    ''' OK button's bottom to the form's outer bottom, and dw is the border width.
    ''' </summary>
    Private default_Width As Integer, left_UseImage As Integer, left_NoImage As Integer, dh As Integer, dw As Integer
    Private m As MfMake
    Private bmpPicture As Bitmap
    ''' <summary>
    ''' bLoaded stops a second Load from recapturing baselines after SetString has already resized
    ''' the form, since SetString may run the Load handler early.
    ''' </summary>
    Private bTransparent As Boolean, bLoaded As Boolean

    Private Declare Ansi Function WindowFromPoint Lib "user32" (ByVal x As Integer, ByVal y As Integer) As Integer

    Public Function Checked() As Boolean
        Checked = chkFeedback.Checked
    End Function

    Public Sub CaptionRevert()

        cmdOK.Text = "OK"
        ToolTip1.SetToolTip(cmdOK, "")
        cmdYes.Text = "はい(&Y)"
        ToolTip1.SetToolTip(cmdYes, "")
        cmdNo.Text = "いいえ(&N)"
        ToolTip1.SetToolTip(cmdNo, "")
        cmdCancel.Text = "キャンセル"
        ToolTip1.SetToolTip(cmdCancel, "")

        cmdOptional.Text = "ヘルプ(&H)"
        ToolTip1.SetToolTip(cmdOptional, "")

    End Sub

    Public Sub YesNo_CheckUnCheck()
        cmdYes.Text = "オン(&Y)"
        cmdNo.Text = "オフ(&N)"
    End Sub

    Public Sub YesNo_OkDetail()
        cmdYes.Text = "OK"
        cmdNo.Text = "詳細メニュー"
    End Sub

    ''' <summary>
    ''' Opacity scales pubDialogAlpha from 0–255 to 0–1, e.g. 204 gives 0.8. At 255 the form stays
    ''' opaque and bTransparent stays False even when transparency is requested.
    ''' </summary>
    Public Sub Alpha(ByVal bTrans As Boolean)
        On Error Resume Next
        If pubDialogAlpha = 255 Or Not bTrans Then
            bTransparent = False
            Opacity = 1
        Else
            bTransparent = True
            Opacity = pubDialogAlpha / 255
        End If
    End Sub

    Private Sub frmMsgBox_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' When Cancel is the default, Enter does nothing and Escape cancels. Otherwise Escape is
        ' bound only while Cancel is visible.
        If cmdDefault Is cmdCancel Then
            AcceptButton = Nothing
            CancelButton = cmdCancel
            cmdCancel.Focus()
        Else
            If Not (cmdDefault Is Nothing) Then
                AcceptButton = cmdDefault
                cmdDefault.Focus()
            Else
                AcceptButton = Nothing
            End If
            If cmdCancel.Visible Then
                CancelButton = cmdCancel
            Else
                CancelButton = Nothing
            End If
        End If

    End Sub

    Private Sub frmMsgBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Alpha(Not bTransparent)
    End Sub

    Private Sub frmMsgBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Form　が閉じようとしているとき（ボタンで閉じたときは Tag が設定済み。Mono はボタンによる
        ' DialogResult の設定でも UserClosing を渡す）
        If e.CloseReason = CloseReason.UserClosing AndAlso CStr(Me.Tag) = "" Then
            ReturnOK = False
            ReturnYes = False
            ReturnNo = False
            ReturnCancel = False
            ReturnClose = True
            ReturnOptional = False

            If cmdCancel.Visible Then
                ReturnCancel = True
                Me.Tag = "CANCEL"
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Else
                ReturnOK = True
                Me.Tag = "OK"
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End If

    End Sub

    Private Sub frmMsgBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Y
                If cmdYes.Visible Then cmdYes.PerformClick()
            Case Keys.N
                If cmdNo.Visible Then cmdNo.PerformClick()
            Case Keys.Escape
                If cmdCancel.Visible Then cmdCancel.PerformClick()
            Case Else
                If cmdOptional.Visible Then
                    ' Letter key codes match uppercase character codes, so pressing H finds "&H"
                    ' in "ヘルプ(&H)" and clicks the optional button.
                    If InStr(cmdOptional.Text, "&" & Chr(e.KeyCode)) > 0 Then cmdOptional.PerformClick()
                End If
        End Select
    End Sub

    Private Sub frmMsgBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        If Not bLoaded Then
            ' Zero counts as unset and is treated as fully opaque.
            If pubDialogAlpha = 0 Then pubDialogAlpha = 255
            Alpha(True)
            ' The text area is 5 pixels narrower than Picture1's client width at design time.
            default_Width = Picture1.ClientRectangle.Width - 5
            left_UseImage = Picture1.Left
            left_NoImage = Image1.Left
            ' SetString restores this margin by setting Height to ButtonTop + cmdOK.Height + dh.
            dh = Me.Height - cmdOK.Top - cmdOK.Height
            dw = Me.Width - Me.ClientRectangle.Width
        End If
        bLoaded = True
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Clearing HelpHtml on every closing button keeps a reused box from opening stale help.
        HelpHtml = ""
        ReturnOK = False
        ReturnYes = False
        ReturnNo = False
        ReturnCancel = True
        ReturnClose = False
        ReturnOptional = False
        Me.Tag = "CANCEL"
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdNo_Click(sender As Object, e As EventArgs) Handles cmdNo.Click
        HelpHtml = ""
        ReturnOK = False
        ReturnYes = False
        ReturnNo = True
        ReturnCancel = False
        ReturnClose = False
        ReturnOptional = False
        Me.Tag = "NO"
        Me.DialogResult = System.Windows.Forms.DialogResult.No
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        HelpHtml = ""
        ReturnOK = True
        ReturnYes = False
        ReturnNo = False
        ReturnCancel = False
        ReturnClose = False
        ReturnOptional = False
        Me.Tag = "OK"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdOptional_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOptional.Click
        Dim k As Integer
        ' With help text set, the box opens help and stays open. The text is split at the first
        ' "#", so "guide.htm # intro" becomes file "guide.htm" and section "intro". Without help
        ' text, the box hides with Tag OPTIONAL and no DialogResult is set here.
        If Len(HelpHtml) > 0 Then
            k = InStr(HelpHtml, "#")
            If k > 0 Then
                ShowHelp(0, Trim(Strings.Left(HelpHtml, k - 1)), Trim(Mid(HelpHtml, k + 1)))
            Else
                ShowHelp(0, Trim(HelpHtml), "")
            End If
        Else
            ReturnOK = False
            ReturnYes = False
            ReturnNo = False
            ReturnCancel = False
            ReturnClose = False
            ReturnOptional = True
            Me.Tag = "OPTIONAL"
            Me.Hide()
        End If
    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click
        HelpHtml = ""
        ReturnOK = False
        ReturnYes = True
        ReturnNo = False
        ReturnCancel = False
        ReturnClose = False
        ReturnOptional = False
        Me.Tag = "YES"
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub Image1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Image1.Click
        Alpha(Not bTransparent)
    End Sub

    Public Sub SetFeedback()
        ' Call this before SetString, which reserves an extra break for the checkbox only when
        ' CheckBoxVisible is already True.
        chkFeedback.Checked = False
        chkFeedback.Visible = True
        chkFeedback.BringToFront()
        CheckBoxVisible = True
    End Sub

    Public Sub SetWidth(ByVal X As Integer)
        Me.Width = X + dw
    End Sub

    Public Sub SetString(ByVal s As String)
        Dim xy(,) As Single
        Dim rgb() As Byte
        Dim start As Integer
        Dim new_width As Single, max_height As Single
        Dim OutOptionEMF As Boolean
        Dim dstW As Integer
        Dim SaveScaleDPI As Integer

        If Not bLoaded Then
            ' SetString may run before the form is shown. Load captures the layout baselines used
            ' below, so its handler runs here first (raising Load early would list the form as open under Mono, and the dialog would disable itself).
            frmMsgBox_Load(Me, New System.EventArgs)
        End If
        On Error Resume Next
        ' CrLf is replaced first so a pair becomes one break tag, not two. The text is converted
        ' into MfMake markup tags.
        s = Replace(s, vbCrLf, "<BR>")
        s = Replace(s, vbCr, "<BR>")
        s = Replace(s, vbTab, "<TAB>")
        m = New MfMake
        With m
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            ' The layout box is default_Width wide, and fold wrapping breaks lines at that width.
            ' TextSizeWrapped then reports the wrapped width and height.
            .SetDiagonal(0, 0, default_Width, 15, False)
            .CalcPoints(False)
            .FontName = Me.Font.Name
            .FontSize = Me.Font.Size
            .TextAlign = TextAlignConstants.TA_TOP Or TextAlignConstants.TA_LEFT
            .WrapMode = MfMake.WrapModeConstants.WRAP_FOLD
            .WrapOption = 1
            If CheckBoxVisible Then
                .Caption = s & "<BR 3> "
            Else
                .Caption = s
            End If
            pubRenderScaling = 1
            ' EMF output is turned off for measuring and restored afterwards, so the shared
            ' setting is unchanged for other callers.
            OutOptionEMF = pubOutEMF
            pubOutEMF = False
            .TextSizeWrapped(new_width, max_height)
            pubOutEMF = OutOptionEMF
        End With
        ' Width is padded and then capped: a measured 150 against a default_Width of 300 gives
        ' CInt2(151)+1, while any width of 300 or more gives 300.
        new_width = new_width + 1
        If Image1.Image Is Nothing Then
            If new_width < default_Width Then
                dstW = CInt2(new_width) + 1
            Else
                dstW = default_Width
            End If
            Picture1.SetBounds(left_NoImage, Picture1.Top, dstW, CInt2(max_height))
            DesiredWidth = left_NoImage + dstW
        Else
            If new_width < default_Width Then
                dstW = CInt2(new_width) + 1
            Else
                dstW = default_Width
            End If
            Picture1.SetBounds(left_UseImage, Picture1.Top, dstW, CInt2(max_height))
            DesiredWidth = left_UseImage + dstW
            ' With an icon, the height is at least the icon height, so the buttons below clear the
            ' icon even for one-line text.
            If max_height < Image1.Height Then
                max_height = Image1.Height
            End If
        End If
        ' SetString can be called again, so the previous bitmap is released before a new one is
        ' made.
        If Not bmpPicture Is Nothing Then
            bmpPicture.Dispose()
        End If
        bmpPicture = New Bitmap(dstW, CInt2(max_height))
        ' DPI scaling and render scaling are neutralised so MfMake draws at pixel size into the
        ' bitmap. Both shared settings are restored after drawing.
        SaveScaleDPI = pubScaleDPI
        pubScaleDPI = 0
        pubRenderScaling = 1
        OutOptionEMF = pubOutEMF
        pubOutEMF = False
        Using g As Graphics = Graphics.FromImage(bmpPicture)
            g.Clear(SystemColors.Control)
            ' Render draws through the GDI device context. ReleaseHdc must follow before the
            ' Graphics object is used again for MeasureString.
            m.Render(g.GetHdc.ToInt32, xy, rgb, start, False)
            g.ReleaseHdc()
            ButtonTop = CInt2(Picture1.Top + max_height + g.MeasureString("A", Me.Font).Height)
        End Using
        pubOutEMF = OutOptionEMF
        pubScaleDPI = SaveScaleDPI
        Me.Height = ButtonTop + cmdOK.Height + dh
    End Sub

    Private Sub Picture1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        ' bmpPicture exists only after SetString has run, so SetString must be called before the
        ' form paints.
        e.Graphics.DrawImage(bmpPicture, 0, 0)
    End Sub

    Private Sub Picture1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Picture1.Click
        Alpha(Not bTransparent)
    End Sub

    Public Sub SetHtmlHelp(ByVal s As String)
        HelpHtml = s
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' While another form of this application is active, the box is raised above it. ActiveForm
        ' is Nothing when another application has focus, and then nothing is done.
        If Not Form.ActiveForm Is Nothing Then
            If Form.ActiveForm Is Me Then

            Else
                Me.BringToFront()
            End If
        End If
    End Sub

    Private Sub frmMsgBox_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' When focus leaves, the box fades back to partial opacity if it was made opaque by a
        ' click, and it stops being topmost.
        If pubDialogAlpha < 255 AndAlso Not bTransparent Then Alpha(True)
        If TopMost Then TopMost = False
    End Sub

    ' Mono disables every open form, hidden ones too, while another dialog is modal, so a box
    ' shown from such a dialog is enabled again when it shows.
    Private Sub frmMsgBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then Enabled = True
    End Sub
End Class
