' Shows a modal-style input box whose caption is laid out and painted by an MfMake figure in
' Picture1, with an optional icon, a numeric scroll bar, a colour button that writes an "R,G,B"
' string, and a help button. Callers set the public fields and call SetCaption, SetImage,
' SetNumeric or SetHtmlHelp. Those layout calls depend on the picture and gap metrics that the
' first Resize records. Clicking a caption line can copy a number or a collection item into the
' input. Translucency follows modMain.pubDialogAlpha. Context-menu editing acts on whichever of
' txtInput or cmbInput is visible.
Option Explicit On

Public Class frmInput
    Public Centered As Boolean

    Public NumCount As Integer
    Public NumBaseIndex As Integer
    Public NumTopMargin As Single
    Public TabToComma As Boolean
    Public ReturnOK As Boolean
    Public ReturnCancel As Boolean
    Public InputCollection As Collection
    Public NoReplace As Boolean

    Dim picLeft As Integer
    Dim picWidth As Integer
    Dim picMinHeight As Integer
    Dim dhText As Integer
    Dim dhForm As Integer

    Dim m As New MfMake

    Dim bTransparent As Boolean
    Dim bByColButton As Boolean
    Dim bIsNumInput As Boolean

    Dim picImage As Image
    Dim sHtmlHelp As String

    Private Sub ColButton1_DialogClosed() Handles ColButton1.DialogClosed
        Dim iColor As Integer
        Dim s As String
        iColor = ColButton1.Color
        ' Splits the colour into its low, middle and high bytes, in that order. For example,
        ' &HFF8040 gives "64,128,255".
        s = CStr(iColor And &HFF) & "," & CStr((iColor And &HFF00) \ &H100) & "," & CStr((iColor And &HFF0000) \ &H10000)
        txtInput.Text = s
        cmbInput.Text = s
        ' Clears the flag so that later deactivations can fade the form again.
        bByColButton = False
    End Sub

    Private Sub ColButton1_DialogOpening() Handles ColButton1.DialogOpening
        ' Set while the colour dialog is open, so the Deactivate it causes does not make this form
        ' translucent.
        bByColButton = True
    End Sub

    ''' <summary>
    ''' Without an image, Picture1 widens left over Image1's area and keeps its right edge at
    ''' picLeft + picWidth. For example, picLeft 60, picWidth 300 and Image1.Left 10 give Left 10
    ''' and Width 350.
    ''' </summary>
    Sub SetImage(ByVal picKey As Image)
        On Error Resume Next
        picImage = picKey
        If picKey IsNot Nothing Then
            Image1.Visible = True
            Picture1.Left = picLeft
            Picture1.Width = picWidth
        Else
            Image1.Visible = False
            Picture1.Left = Image1.Left
            Picture1.Width = picLeft + picWidth - Image1.Left
        End If
    End Sub

    Sub SetCaption(ByVal s As String)
        On Error Resume Next

        ' Line breaks become <BR> and tabs become <TAB> in the caption; Picture1_MouseDown later
        ' splits the caption on <BR>.
        s = Replace(s, vbCrLf, "<BR>")
        s = Replace(s, vbCr, "<BR>")
        s = Replace(s, vbTab, "<TAB>")

        Dim vRet As Single
        With m
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .ClearData()
            ' The four points outline Picture1's client area, less 10 pixels on the right, as the
            ' frame the caption wraps inside.
            .AddData(0, 0)
            .AddData(Picture1.ClientSize.Width - 10, 0)
            .AddData(Picture1.ClientSize.Width - 10, Picture1.ClientSize.Height)
            .AddData(0, Picture1.ClientSize.Height)
            .TextAlign = TextAlignConstants.TA_HCENTER Or TextAlignConstants.TA_VCENTER
            .WrapMode = MfMake.WrapModeConstants.WRAP_FOLD
            .WrapOption = 1
            .Caption = s
            .FontName = "MS UI Gothic"
            .FontSize = 9.5#
            .CalcPoints(False)
            Dim ht As Single
            .TextSizeWrapped(vRet, ht)
            ' The caption area never shrinks below the designer height recorded by the first
            ' Resize.
            If ht < picMinHeight Then ht = picMinHeight
            Picture1.Height = CInt2(ht)
            Dim pos As Integer = Picture1.Top + Picture1.Height
            ' The input box and the form's bottom keep the gaps measured at first Resize, so the
            ' whole dialog grows with the wrapped caption.
            txtInput.Top = pos + dhText
            cmbInput.Top = txtInput.Top
            Me.Height = txtInput.Top + dhForm
        End With
    End Sub

    Sub Alpha(ByVal bTrans As Boolean)
        On Error Resume Next
        ' Fully opaque when the global alpha is 255 or transparency is not wanted; otherwise, for
        ' example, alpha 128 gives an opacity of about 0.5.
        If modMain.pubDialogAlpha = 255 Or Not bTrans Then
            bTransparent = False
            Me.Opacity = 1
        Else
            bTransparent = True
            Me.Opacity = modMain.pubDialogAlpha / 255
        End If
    End Sub

    Public Property IsNumInput As Boolean
        Set(ByVal value As Boolean)
            bIsNumInput = value
            ' Turning numeric input off zeroes the numeric fields, so caption clicks cannot pick
            ' from a stale range.
            If value = False Then
                NumTopMargin = 0
                NumBaseIndex = 0
                NumCount = 0
            End If
        End Set
        Get
            Return bIsNumInput
        End Get
    End Property

    Public Sub SetNumeric(ByVal numMin As Integer, ByVal numMax As Integer, ByVal numValue As Integer, Optional ByVal numLargeChange As Integer = 1, Optional ByVal numSmallChange As Integer = 1)
        ' LargeChange is raised to at least SmallChange.
        If numLargeChange < numSmallChange Then numLargeChange = numSmallChange
        With hscNumeric
            .Minimum = numMin
            .Maximum = numMax
            .SmallChange = numSmallChange
            .LargeChange = numLargeChange
            .Value = numValue
            .Visible = True
        End With
    End Sub

    Private Sub Image1_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Image1.Click
        Alpha(Not bTransparent)
    End Sub

    Private Sub hscNumeric_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscNumeric.ValueChanged
        txtInput.Text = CStr(hscNumeric.Value)
        cmbInput.Text = txtInput.Text
    End Sub

    Private Sub frmInput_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Focuses and selects whichever input is visible, so typing replaces the preset value.
        If txtInput.Visible Then
            txtInput.SelectAll()
            txtInput.Focus()
        Else
            cmbInput.SelectAll()
            cmbInput.Focus()
        End If
    End Sub

    Private Sub frmInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        Alpha(Not bTransparent)
    End Sub

    Private Sub frmInput_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Losing focus fades the form, unless the colour dialog caused the loss or alpha is
        ' already 255.
        If Not bByColButton Then
            If modMain.pubDialogAlpha < 255 Then
                If Not bTransparent Then
                    Alpha(True)
                End If
            End If
        End If
        ' Dropping TopMost lets other windows cover the dialog after it loses focus.
        If Me.TopMost Then Me.TopMost = False
    End Sub

    Private Sub frmInput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the help topic so the next use of this form does not show stale help.
        sHtmlHelp = ""
        cmdHelp.Visible = False
    End Sub

    Private Sub ColButton1_ColorChanged() Handles ColButton1.ColorChanged
        Dim iColor As Integer
        Dim s As String
        iColor = ColButton1.Color
        s = CStr(iColor And &HFF) & "," & CStr((iColor And &HFF00) \ &H100) & "," & CStr((iColor And &HFF0000) \ &H10000)
        txtInput.Text = s
        cmbInput.Text = s
    End Sub


    Private Sub frmInput_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A picWidth of 0 marks the first Resize, when the designer layout is recorded once for
        ' SetImage and SetCaption.
        If picWidth = 0 Then
            On Error Resume Next
            ' An alpha of 0 is treated as unset and becomes fully opaque.
            If modMain.pubDialogAlpha = 0 Then modMain.pubDialogAlpha = 255
            Alpha(True)
            picLeft = Picture1.Left
            picWidth = Picture1.Width
            picMinHeight = Picture1.Height
            dhText = txtInput.Top - Picture1.Top - Picture1.Height
            dhForm = Me.Height - txtInput.Top
        End If
    End Sub

    Private Sub Picture1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim xx As New MfMake
        ' Works on a copy of the caption figure so measuring prefixes leaves m unchanged.
        m.CopyObject(xx, False, True)
        Dim sl, sr, p1, p2 As Integer
        Dim s As String
        s = Replace(m.Caption, vbCrLf, "<BR>")
        Dim i As Integer
        Do
            ' Measures ever longer prefixes of the caption, each ending before the next <BR>,
            ' until one extends below the click. Its index i is then the clicked line. For
            ' example, with "a<BR>b<BR>c" and a click in the second line, "a" ends above the
            ' click, "a<BR>b" passes it, and i becomes 1.
            p2 = InStr(p1 + 1, s, "<BR>")
            If p2 = 0 Then
                xx.Caption = s
            Else
                xx.Caption = Strings.Left(s, p2 - 1)
                ' A prefix ending in a bare <BR> gets a character appended, so that it ends in
                ' text.
                If xx.Caption Like "*<BR>" Then xx.Caption &= "A"
            End If
            xx.TextSize(sl, sr)
            ' The click's Y is shifted up by NumTopMargin before it is compared with the prefix's
            ' measured extent.
            If sr > e.Y - NumTopMargin Then Exit Do
            i += 1
            p1 = p2
        Loop Until p2 = 0
        If bIsNumInput Then
            ' A click below every line leaves i equal to the line count. The range checks ignore
            ' it unless the list is longer.
            If 0 <= i And i < NumCount Then
                txtInput.Text = CStr(NumBaseIndex + i)
                cmbInput.Text = txtInput.Text
            End If
        Else
            If Not InputCollection Is Nothing Then
                If 0 <= i And i < InputCollection.Count Then
                    ' Collection is 1-based, so line i maps to item i + 1.
                    txtInput.Text = CStr(InputCollection(i + 1))
                    cmbInput.Text = txtInput.Text
                End If
            End If
        End If
    End Sub

    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Dim bBack As Boolean = modMain.pubOutEMF
        Dim iScaleDPI As Integer = modMain.pubScaleDPI
        ' The global EMF and DPI settings are saved, switched off for on-screen drawing, and
        ' restored afterwards, so export settings survive a repaint.
        modMain.pubOutEMF = False
        modMain.pubScaleDPI = 0
        e.Graphics.Clear(SystemColors.Control)
        Dim pointsOut As Single(,) = Nothing
        Dim typesOut As Byte() = Nothing
        Dim numPoints As Integer
        Dim hdc As Integer = e.Graphics.GetHdc.ToInt32
        modMain.pubRenderScaling = 1
        modMain.pubRenderMetafile = False
        m.Render(hdc, pointsOut, typesOut, numPoints, False)
        ' The device context taken from e.Graphics must be released before the Graphics object is
        ' used again.
        e.Graphics.ReleaseHdc()
        modMain.pubOutEMF = bBack
        modMain.pubScaleDPI = iScaleDPI
    End Sub

    Private Sub Image1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Image1.Paint
        If Not picImage Is Nothing Then
            Dim b As Bitmap = CType(picImage, Bitmap)
            Dim attr As New System.Drawing.Imaging.ImageAttributes
            ' The top-left pixel's colour is made transparent through a colour key.
            Dim c As Color = b.GetPixel(0, 0)
            attr.SetColorKey(c, c)
            Dim iw As Integer = picImage.Width
            Dim ih As Integer = picImage.Height
            e.Graphics.DrawImage(picImage, New Rectangle(0, 0, iw, ih), 0, 0, iw, ih, GraphicsUnit.Pixel, attr)
            attr.Dispose()
        End If
    End Sub

    Sub SetHtmlHelp(ByVal s As String)
        sHtmlHelp = s
        cmdHelp.Visible = True
    End Sub

    Sub CopyMsgBoxHelp()
        sHtmlHelp = My.Forms.frmMsgBox.HelpHtml
        cmdHelp.Visible = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        If Len(sHtmlHelp) > 0 Then
            Dim p As Integer
            ' A help string of the form "page#anchor" is split at the first "#" and both parts are
            ' trimmed. For example, "a.htm # x" gives "a.htm" and "x".
            p = InStr(sHtmlHelp, "#")
            If p > 0 Then
                modMain.ShowHelp(0, Trim(Strings.Left(sHtmlHelp, p - 1)), Trim(Mid(sHtmlHelp, p + 1)))
            Else
                modMain.ShowHelp(0, Trim(sHtmlHelp), "")
            End If
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        sHtmlHelp = ""
        cmdHelp.Visible = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        sHtmlHelp = ""
        cmdHelp.Visible = False
    End Sub

    Private Sub MenuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUndo.Click
        If txtInput.Visible Then
            modMain.ApiTextUndo(txtInput.Handle.ToInt32)
        Else
            modMain.ApiTextUndo(cmbInput.Handle.ToInt32)
        End If
    End Sub

    Private Sub MenuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCut.Click
        If txtInput.Visible Then
            modMain.ApiTextCut(txtInput.Handle.ToInt32)
        Else
            modMain.ApiTextCut(cmbInput.Handle.ToInt32)
        End If
    End Sub

    Private Sub MenuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy.Click
        If txtInput.Visible Then
            modMain.ApiTextCopy(txtInput.Handle.ToInt32)
        Else
            modMain.ApiTextCopy(cmbInput.Handle.ToInt32)
        End If
    End Sub

    Private Sub MenuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPaste.Click
        Dim sClip As String
        sClip = Clipboard.GetText
        ' Tabs and line breaks become ", " so that copied rows or columns paste as one comma list.
        ' A trailing comma is dropped, so "1" tab "2" CRLF becomes "1, 2".
        sClip = Replace(sClip, vbTab, ", ")
        sClip = Replace(sClip, vbCrLf, ", ")
        If Strings.Right(RTrim(sClip), 1) = "," Then
            sClip = RTrim(sClip)
            sClip = Strings.Left(sClip, Len(sClip) - 1)
        End If
        ' NoReplace inserts at the caret, by writing the converted text back to the clipboard and
        ' pasting. The flag then resets, so it lasts for one paste only.
        If NoReplace Then
            ' Clipboard.SetText rejects an empty string, so an empty result clears the clipboard
            ' instead.
            If sClip = "" Then Clipboard.Clear() Else Clipboard.SetText(sClip)
            If txtInput.Visible Then
                modMain.ApiTextPaste(txtInput.Handle.ToInt32)
            Else
                cmbInput.SelectedText = sClip
            End If
            NoReplace = False
        Else
            ' In the default mode the converted text replaces the whole input.
            If txtInput.Visible Then
                modMain.ApiTextReplace(txtInput.Handle.ToInt32, sClip)
            Else
                cmbInput.SelectAll()
                cmbInput.SelectedText = sClip
            End If
        End If
    End Sub

    Private Sub MenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDelete.Click
        If txtInput.Visible Then
            modMain.ApiTextDelete(txtInput.Handle.ToInt32)
        Else
            modMain.ApiTextDelete(cmbInput.Handle.ToInt32)
        End If
    End Sub

    Private Sub MenuCopyTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyTab.Click
        Dim sClip As String
        If txtInput.Visible Then
            sClip = txtInput.Text
        Else
            sClip = cmbInput.Text
        End If
        While (True)
            ' Each comma, together with the spaces around it, becomes a tab. For example, "1, 2,3"
            ' becomes "1", tab, "2", tab, "3".
            Dim p As Integer = InStr(sClip, ",")
            If p = 0 Then Exit While
            sClip = Trim(Strings.Left(sClip, p - 1)) & vbTab & Trim(Mid(sClip, p + 1))
        End While
        Clipboard.Clear()
        Clipboard.SetText(sClip)
    End Sub

    Private Sub MenuCopyCrLf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyCrLf.Click
        Dim sClip As String
        If txtInput.Visible Then
            sClip = txtInput.Text
        Else
            sClip = cmbInput.Text
        End If
        While (True)
            ' The same conversion as the tab copy, but each comma becomes a line break.
            Dim p As Integer = InStr(sClip, ",")
            If p = 0 Then Exit While
            sClip = Trim(Strings.Left(sClip, p - 1)) & vbCrLf & Trim(Mid(sClip, p + 1))
        End While
        Clipboard.Clear()
        Clipboard.SetText(sClip)
    End Sub

    Private Sub MenuInput_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MenuInput.Opening
        On Error Resume Next
        Dim iTextLen, iSelLen, p As Integer
        Dim sSelText As String
        If txtInput.Visible Then
            iTextLen = modMain.ApiTextLength(txtInput.Handle.ToInt32)
            iSelLen = modMain.ApiTextSelLength(txtInput.Handle.ToInt32)
            sSelText = modMain.ApiTextSelText(txtInput.Handle.ToInt32)
            p = InStr(sSelText, ",")
        Else
            iTextLen = modMain.ApiTextLength(cmbInput.Handle.ToInt32)
            iSelLen = modMain.ApiTextSelLength(cmbInput.Handle.ToInt32)
            sSelText = modMain.ApiTextSelText(cmbInput.Handle.ToInt32)
            p = InStr(sSelText, ",")
        End If
        MenuUndo.Enabled = txtInput.CanUndo
        MenuCut.Enabled = iSelLen > 0
        MenuCopy.Enabled = iSelLen > 0
        ' The two conversion copies are offered only when the selection contains a comma, though
        ' they convert the whole text.
        MenuCopyTab.Enabled = p > 0
        MenuCopyCrLf.Enabled = p > 0
        MenuDelete.Enabled = iSelLen > 0
        MenuPaste.Enabled = Len(Clipboard.GetText) > 0
    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown, cmbInput.KeyDown
        ' Ctrl+V is routed through the menu's paste so the comma conversion applies. The item is
        ' enabled first because PerformClick does nothing on a disabled item. Suppressing the key
        ' stops the control's own paste.
        If e.KeyCode = Keys.V AndAlso e.Control Then
            MenuPaste.Enabled = True
            MenuPaste.PerformClick()
            e.SuppressKeyPress = True
            e.Handled = True
        End If
    End Sub

    Private Sub Picture1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture1.Click
        ' Clicks toggle translucency only when the caption is not a pick list.
        If Not bIsNumInput AndAlso InputCollection Is Nothing Then
            Alpha(Not bTransparent)
        End If
    End Sub

    ' Mono disables every open form, hidden ones too, while another dialog is modal, so a box
    ' shown from such a dialog is enabled again when it shows.
    Private Sub frmInput_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then Enabled = True
    End Sub
End Class
