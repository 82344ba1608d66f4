' Runs the caption dialog. On activation it loads the current alignment and font into the
' controls. On OK it checks and normalizes the caption, the escapement and any shape-specific
' values, then closes with OK. Two overlaid text boxes share the caption: a single-line one that
' stores line breaks as <BR>, and a multi-line one that uses CRLF. txtCaption points at whichever
' box is active, and the TextString properties convert between the two forms. Bitmap and metafile
' types are read from saved settings on load and written back on closing.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D

Partial Friend Class frmFund
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Points at the active editor, either txtCaption1 or txtCaption2; the text properties set it
    ''' to txtCaption1 when it is still Nothing, so they work even before Load runs.
    ''' </summary>
    Public WithEvents txtCaption As System.Windows.Forms.TextBox

    Private Sub optGVAlign_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGVAlignTop.GotFocus, _
            optGVAlignMiddle.GotFocus, optGVAlignBottom.GotFocus
        ' The value given to hs depends only on whether a picture name is set, not on which of the
        ' three buttons took focus.
        If Len(PictureName) > 0 Then
            hs = "drawpicture"
        Else
            hs = "isometric"
        End If
    End Sub

    Private Sub chkNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNormal.CheckedChanged
        GroupGVAlign.Enabled = chkNormal.Checked
    End Sub

    Private Sub optTHAlignLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTHAlignLeft.Click
        DoTHAlign(TextAlignConstants.TA_LEFT)
    End Sub
    Private Sub optTHAlignCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTHAlignCenter.Click
        DoTHAlign(TextAlignConstants.TA_VCENTER)
    End Sub
    Private Sub optTHAlignRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTHAlignRight.Click
        DoTHAlign(TextAlignConstants.TA_RIGHT)
    End Sub

    Private Sub optTHAlign_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTHAlignCenter.GotFocus, _
            optTHAlignRight.GotFocus
        hs = "caption"
    End Sub

    Private Sub optTVAlignTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTVAlignTop.Click
        DoTVAlign(TextAlignConstants.TA_TOP)
    End Sub
    Private Sub optTVAlignCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTVAlignCenter.Click
        DoTVAlign(TextAlignConstants.TA_VCENTER)
    End Sub
    Private Sub optTVAlignBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTVAlignBottom.Click
        DoTVAlign(TextAlignConstants.TA_BOTTOM)
    End Sub

    Private Sub optTVAlignTop_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTVAlignTop.GotFocus, _
            optTVAlignCenter.GotFocus, optTVAlignBottom.GotFocus
        hs = "caption"
    End Sub

    Private Sub frmFund_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' bInternal is True while cmdOK_Click runs, so when the child page dialog closes and this
        ' form activates again, the caption selection and the option buttons are not reset over
        ' the user's edits.
        If bInternal Then Exit Sub
        txtCaption.SelectionStart = 0
        txtCaption.SelectionLength = 0
        txtCaption.Focus()

        ' TA_BOTH is tested by full-mask equality before the single-bit RIGHT and LEFT tests, so
        ' it wins when its bits overlap theirs; a value with none of these bits, such as 0, falls
        ' through to center.
        If (TextAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH Then
            optTHAlignBoth.Checked = True
        ElseIf (TextAlign And TextAlignConstants.TA_RIGHT) > 0 Then
            optTHAlignRight.Checked = True
        ElseIf (TextAlign And TextAlignConstants.TA_LEFT) > 0 Then
            optTHAlignLeft.Checked = True
        Else
            optTHAlignCenter.Checked = True
        End If

        ' Bottom is checked before top, and a value with neither bit selects the middle button.
        If (TextAlign And TextAlignConstants.TA_BOTTOM) > 0 Then
            optTVAlignBottom.Checked = True
        ElseIf (TextAlign And TextAlignConstants.TA_TOP) > 0 Then
            optTVAlignTop.Checked = True
        Else
            optTVAlignCenter.Checked = True
        End If

        ItemChanged()

        ' A vertical GDI font is shown with a leading "@", the Windows convention for vertical
        ' font names.
        If FontInUse.GdiVerticalFont Then
            lblFontNameSize.Text = "文字列(&C): @" & FontInUse.Name & "," & CStr(RoundFontSize(FontInUse.Size))
        Else
            lblFontNameSize.Text = "文字列(&C): " & FontInUse.Name & "," & CStr(RoundFontSize(FontInUse.Size))
        End If

        ' The restore and copy menus act on the loaded picture, so they are disabled when
        ' PictureName is empty.
        Dim bHasImage As Boolean = (Len(PictureName) > 0)
        MenuRestoreFile.Enabled = bHasImage
        MenuPicCopy.Enabled = bHasImage
    End Sub

    Private Sub frmFund_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        frmMain.AlphaHide()
    End Sub

    Private Sub frmFund_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' These keys are read back in frmFund_Load, which supplies defaults of 1 and 0 when they
        ' are absent.
        SaveSetting("メタファイル コンポーザ", "FormSettings", "BitmapType", CStr(nBitmapType))
        SaveSetting("メタファイル コンポーザ", "FormSettings", "MetafileType", CStr(nMetafileType))
    End Sub

    Private Sub frmFund_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' F1 is marked handled so the key goes no further; F5 acts only with Shift held.
            Case System.Windows.Forms.Keys.F1 : ShowHelpFundamental() : e.Handled = True
            Case System.Windows.Forms.Keys.F5 : If e.Shift Then frmMain.AlphaHide()
        End Select
    End Sub

    ' bCaptionSetUp: the first load has set up txtCaption; bFirstPasteDone: the first paste has
    ' raised the bitmap type.
    Private bCaptionSetUp, bFirstPasteDone As Boolean

    Private Sub frmFund_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Guarded so a repeated load does not switch back to txtCaption1 while the long editor is
        ' active.
        If Not bCaptionSetUp Then
            bCaptionSetUp = True
            txtCaption = txtCaption1
            ' The two boxes share one position, so cmdLong_Click swaps editors simply by bringing
            ' the other to the front.
            txtCaption2.Location = txtCaption1.Location
            txtCaption.Visible = True
            txtCaption.BringToFront()
        End If
        nBitmapType = CInt2(GetSetting("メタファイル コンポーザ", "FormSettings", "BitmapType", CStr(1)))
        nMetafileType = CInt2(GetSetting("メタファイル コンポーザ", "FormSettings", "MetafileType", CStr(0)))
    End Sub

    Sub PasteFirstTime()
        If Not bFirstPasteDone Then
            ' Only the first paste lifts a bitmap type of 0 to 1; a 0 chosen after that is kept.
            If nBitmapType = 0 Then nBitmapType = 1
            bFirstPasteDone = True
        End If
    End Sub

    Private Sub frmFund_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        With e.Graphics
            ' A dark line with a light line one pixel below draws an etched separator at y = 181,
            ' clipped to the repaint area's right edge.
            .DrawLine(SystemPens.ControlDark, 0, 181, e.ClipRectangle.Right, 181)
            .DrawLine(SystemPens.ControlLightLight, 0, 181 + 1, e.ClipRectangle.Right, 181 + 1)
        End With
    End Sub

    Private Sub cmdLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLong.Click
        txtCaption.Hide()
        ' The text is read through the outgoing box before the switch and written through the
        ' incoming one, so it is converted; "a<BR>b" becomes "a", CRLF, "b" in the long editor.
        Dim s As String = TextString
        ' An empty Tag means normal mode is active and long mode is being entered.
        If Len(cmdLong.Tag) = 0 Then
            cmdLong.Text = "通常編集(&S)"
            cmdLong.Tag = "Long"
            ' With no accept button, Enter adds a new line in the multi-line box instead of
            ' pressing OK.
            Me.AcceptButton = Nothing
            txtCaption = txtCaption2
        Else
            cmdLong.Text = "長文編集(&L)"
            cmdLong.Tag = ""
            Me.AcceptButton = cmdOK
            txtCaption = txtCaption1
        End If
        TextString = s
        With txtCaption
            .BringToFront()
            .Visible = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Always returns the caption in &lt;BR&gt; form, whichever editor is active; setting it
    ''' converts the value to the active editor's form.
    ''' </summary>
    Property TextString() As String
        Get
            If txtCaption Is Nothing Then txtCaption = txtCaption1
            If txtCaption IsNot txtCaption1 Then
                Dim s As String = txtCaption.Text, p As Integer
                Do
                    ' Searching from p + 1 continues past the spot just replaced, so "x", CRLF,
                    ' "y", CRLF becomes "x<BR>y<BR>".
                    p = InStr(p + 1, s, vbCrLf)
                    If p = 0 Then Exit Do
                    s = VB.Left(s, p - 1) & "<BR>" & Mid(s, p + 2)
                Loop
                Return s
            End If
            Return txtCaption.Text
        End Get
        Set(ByVal S As String)
            If txtCaption Is Nothing Then txtCaption = txtCaption1
            Dim p As Integer
            If txtCaption Is txtCaption1 Then
                Do
                    p = InStr(p + 1, S, vbCrLf)
                    If p = 0 Then Exit Do
                    S = VB.Left(S, p - 1) & "<BR>" & Mid(S, p + 2)
                Loop
            Else
                Do
                    ' Each replacement removes the tag found, so searching again from the start
                    ' finds the next one and the loop ends when none are left.
                    p = InStr(S, "<BR>")
                    If p = 0 Then Exit Do
                    S = VB.Left(S, p - 1) & vbCrLf & Mid(S, p + 4)
                Loop
            End If
            txtCaption.Text = S
        End Set
    End Property

    ''' <summary>
    ''' The reverse of TextString: the getter always returns CRLF form, turning "a&lt;BR&gt;b" from
    ''' the single-line box into "a", CRLF, "b".
    ''' </summary>
    Property TextStringCrLf() As String
        Get
            If txtCaption Is Nothing Then txtCaption = txtCaption1
            If txtCaption Is txtCaption1 Then
                Dim s As String = txtCaption.Text, p As Integer
                Do
                    p = InStr(p + 1, s, "<BR>")
                    If p = 0 Then Exit Do
                    s = VB.Left(s, p - 1) & vbCrLf & Mid(s, p + 4)
                Loop
                Return s
            End If
            Return txtCaption.Text
        End Get
        Set(ByVal S As String)
            If txtCaption Is Nothing Then txtCaption = txtCaption1
            Dim p As Integer
            If txtCaption Is txtCaption1 Then
                Do
                    p = InStr(p + 1, S, vbCrLf)
                    If p = 0 Then Exit Do
                    S = VB.Left(S, p - 1) & "<BR>" & Mid(S, p + 2)
                Loop
            Else
                Do
                    p = InStr(S, "<BR>")
                    If p = 0 Then Exit Do
                    S = VB.Left(S, p - 1) & vbCrLf & Mid(S, p + 4)
                Loop
            End If
            txtCaption.Text = S
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' With Resume Next, an error in any step below moves on to the next statement instead of
        ' leaving the handler.
        On Error Resume Next
        bInternal = True
        Select Case ComboBox1.SelectedItem.ToString
            Case "角の丸い四角形"
                ' The radius is kept at 0 or above, and for the first three units it is capped at
                ' 100: 150 becomes 100 at index 1 but stays 150 at index 3.
                Dim dRadius As Single = txtRoundRadius.Value
                If dRadius < 0 Then dRadius = 0
                If cmbRadius.SelectedIndex < 3 Then
                    If dRadius > 100 Then dRadius = 100
                End If
                MinStr = dRadius
                MaxStr = cmbRadius.SelectedIndex
            Case "他ページの表示"
                If Not MultiSelection Then
                    CenterAlign(frmPageArea, DLG_VERTPOS.DVP_Center)
                    With frmPageArea
                        .UpdatePageList()
                        .cmdMove.Visible = False
                        .txtPageName.Text = PageName
                        ' MinStr holds "line|marker" offsets: "3|-2" fills in 3 and -2, and a
                        ' value with no "|" gives 0 for both.
                        Dim sAdjust As String = MinStr, t As Integer
                        t = InStr(sAdjust, "|")
                        If t > 0 Then
                            .txtLineAdjust.Text = CStr(Val(VB.Left(sAdjust, t - 1)))
                            .txtMarkerAdjust.Text = CStr(Val(Mid(sAdjust, t + 1)))
                        Else
                            .txtLineAdjust.Text = "0"
                            .txtMarkerAdjust.Text = "0"
                        End If
                        ' On cancel, bInternal is cleared and the handler returns without setting
                        ' DialogResult, so this dialog stays open.
                        If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                            bInternal = False
                            Exit Sub
                        End If
                        System.Windows.Forms.Application.DoEvents()
                        PageName = .txtPageName.Text
                        MinStr = .txtLineAdjust.Text & "|" & .txtMarkerAdjust.Text
                    End With
                End If
        End Select
        ' Angles outside the range -360 to 360 are brought inside it in steps of 360: 750 becomes
        ' 390, then 30; -400 becomes -40; 360 and -360 are left unchanged.
        Dim n As Single = Eval(txtEscapement.Text).Real
        If n < -360 Then
            Do Until n >= -360
                n += 360
            Loop
        End If
        If n > 360 Then
            Do Until n <= 360
                n -= 360
            Loop
        End If
        txtEscapement.Text = CStr(n)

        Dim S As String = txtCaption.Text
        ' An unclosed tag is detected when the last "<" comes after the last ">". For "a<b",
        ' nLastOpen is 2 and nLastClose is 0.
        Dim nLastOpen As Integer = InStrRev(S, "<"), nLastClose As Integer = InStrRev(S, ">")
        If nLastOpen > nLastClose Then
            GMsgBox("書式タグの始まり (<LT>) に対応する書式タグの終わり (<RT>) がありません。<BR 2>左右の大小記号を文字として表示するには、<LT>LT<GT> と <LT>GT<RT> を使ってください。<BR 2>これらは Ctrl+L と Ctrl+R でキーボード入力することも可能です。", MsgBoxStyle.Information, "", Nothing, 0)
            bInternal = False
            Exit Sub
        End If

        ' The horizontal choice replaces TextAlign, then the vertical choice is ORed in, so the
        ' result holds one bit group from each.
        If optTHAlignLeft.Checked Then
            TextAlign = TextAlignConstants.TA_LEFT
        End If
        If optTHAlignCenter.Checked Then
            TextAlign = TextAlignConstants.TA_VCENTER
        End If
        If optTHAlignRight.Checked Then
            TextAlign = TextAlignConstants.TA_RIGHT
        End If
        If optTHAlignBoth.Checked Then
            TextAlign = TextAlignConstants.TA_BOTH
        End If
        If optTVAlignTop.Checked Then
            TextAlign = TextAlign Or TextAlignConstants.TA_TOP
        End If
        If optTVAlignCenter.Checked Then
            TextAlign = TextAlign Or TextAlignConstants.TA_VCENTER
        End If
        If optTVAlignBottom.Checked Then
            TextAlign = TextAlign Or TextAlignConstants.TA_BOTTOM
        End If

        ' Minus, hyphen, figure dash, en dash and em dash characters are saved as named tags; each
        ' replacement targets a different character, so their order does not matter.
        If InStr(S, "−") > 0 Then
            S = Replace(S, "−", "<u.minus>")
        End If
        If InStr(S, "‐") > 0 Then
            S = Replace(S, "‐", "<u.hyphen>")
        End If
        If InStr(S, "‒") > 0 Then
            S = Replace(S, "‒", "<u.figdash>")
        End If
        If InStr(S, "–") > 0 Then
            S = Replace(S, "–", "<u.ndash>")
        End If
        If InStr(S, "—") > 0 Then
            S = Replace(S, "—", "<u.mdash>")
        End If
        txtCaption.Text = S

        bInternal = False
        ' Setting DialogResult closes the form when it is shown modally and reports OK to the
        ' caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
