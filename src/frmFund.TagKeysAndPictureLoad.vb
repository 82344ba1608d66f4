' Inserts HTML-style tags into the caption text box and loads pictures into the form's shared
' picture collection. Tag insertion works two ways. Ctrl shortcuts in HTMLKeyDown set KeyCancel,
' and the matching KeyPress then drops the character. A tag popup has its selection captured by
' cmdTag_Click, and each menu click handler restores that selection and pastes the HTMLStr
' produced by the Menu…Task helpers. Picture loading goes through PicLoad, which builds an
' MfPicture from the clipboard, a file dialog or a dragged path. It then adds, reuses, renames or
' replaces the entry in MfPicCollection by name and sets PictureName.
Partial Friend Class frmFund
    Inherits System.Windows.Forms.Form

    ' HTML入力のためのショートカットキー等

    ' ファイル読み込み時のダイアログボックス関係

    ' その他

    Private sLastPicFile As String
    ''' <summary>
    ''' Together with sLastPicFile, holds the filter index and file chosen in the last open dialog
    ''' so the next dialog starts from them; sLastPicFile is also overwritten by a dragged-in path.
    ''' </summary>
    Private nLastPicFilter As Integer

#Region "キーストロークによるタグや文字効果の挿入"
    ''' <summary>
    ''' Only acts when Control is held: B, I, U, A and S wrap the selection in a tag pair, L wraps
    ''' it in &lt;LT&gt;…&lt;GT&gt;, R appends &lt;GT&gt;; each match sets KeyCancel but never
    ''' clears it, so the caller must reset it first.
    ''' </summary>
    Public Sub HTMLKeyDown(ByVal tbox As System.Windows.Forms.TextBox, ByVal KeyCode As System.Windows.Forms.Keys, ByVal ControlKeyDown As Boolean)

        If ControlKeyDown Then
            Select Case KeyCode
                Case Keys.B
                    Insert(tbox, "<B>", "</B>")
                    KeyCancel = True
                Case Keys.I
                    Insert(tbox, "<I>", "</I>")
                    KeyCancel = True
                Case Keys.U
                    Insert(tbox, "<U>", "</U>")
                    KeyCancel = True
                Case Keys.L
                    Insert(tbox, "<LT>", "<GT>")
                    KeyCancel = True
                Case Keys.A
                    Insert(tbox, "<SUP>", "</SUP>")
                    KeyCancel = True
                Case Keys.S
                    Insert(tbox, "<SUB>", "</SUB>")
                    KeyCancel = True
                Case Keys.R
                    ' Pastes the selection back with <GT> after it, so the selected text stays;
                    ' with nothing selected only <GT> is inserted at the caret.
                    tbox.Paste(tbox.SelectedText & "<GT>")
                    KeyCancel = True
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Builds the text that Paste puts over the current selection: with "abc" selected and
    ''' s1="&lt;B&gt;", s2="&lt;/B&gt;" it pastes "&lt;B&gt;abc&lt;/B&gt;"; with no selection only
    ''' the opening tag is inserted at the caret.
    ''' </summary>
    Private Sub Insert(ByVal tbox As System.Windows.Forms.TextBox, ByVal s1 As String, ByVal s2 As String)
        Dim ss As String
        If tbox.SelectionLength > 0 Then
            ss = s1 & tbox.SelectedText & s2
        Else
            ss = s1
        End If
        If Len(ss) > 0 Then
            tbox.Paste(ss)
        End If

    End Sub
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        hs = "caption"
    End Sub
    Private Sub txtCaption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCaption.KeyDown
        ' Plain F2, with no modifier, clicks cmdOpenWindow instead of editing, and the key is
        ' marked handled so the text box ignores it.
        If e.KeyCode = Keys.F2 AndAlso e.Modifiers = 0 Then
            e.Handled = True
            cmdOpenWindow.PerformClick()
            Exit Sub
        End If

        ' Cleared before every key so a flag left over from an earlier shortcut cannot swallow
        ' this key or its KeyPress.
        KeyCancel = False

        HTMLKeyDown(txtCaption, e.KeyCode, e.Control)
        ' Marks the key handled only when a shortcut matched, so the text box does not also act on
        ' it.
        e.Handled = KeyCancel
    End Sub
    ''' <summary>
    ''' Called from KeyPress after KeyDown: when the preceding KeyDown used the key as a shortcut,
    ''' KeyAscii is set to 0 for the caller and the flag is cleared, so exactly one character is
    ''' dropped.
    ''' </summary>
    Public Sub HTMLKeyPress(ByRef KeyAscii As Integer)
        If KeyCancel Then
            KeyAscii = 0
            KeyCancel = False
        End If
    End Sub
    Private Sub cmdTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTag.Click

        ' Target, selection start, length and text are saved now; the popup's click handlers use
        ' them later to restore the selection and paste over it.
        txtPopupTarget = txtCaption
        nSelectionStart = txtCaption.SelectionStart
        nSelectionLength = txtCaption.SelectionLength
        HTMLStr = txtCaption.SelectedText

        ' タグの挿入はタイトル画面のみ利用できる
        PopupMenuTag_PrintPage.Visible = False
        ' Opens the menu at the horizontal centre of the button's top edge.
        PopupMenuTag.Show(cmdTag, New Point(cmdTag.Width \ 2, 0))
        hs = "captiontag#taghelp"
    End Sub
    ''' <summary>
    ''' With text selected, every item whose label contains "&lt;/" is disabled, e.g. "&lt;/B&gt;",
    ''' leaving only opening tags that wrap the selection; with nothing selected all items are
    ''' enabled again, since the Enabled state otherwise persists between openings.
    ''' </summary>
    Private Sub PopupMenuTag_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopupMenuTag.Opening
        If Len(HTMLStr) > 0 Then
            For Each s As ToolStripMenuItem In PopupMenuTag_Other.DropDownItems
                s.Enabled = (InStr(s.Text, "</") = 0)
            Next
            For Each s As ToolStripMenuItem In PopupMenuTag_Format1.DropDownItems
                s.Enabled = (InStr(s.Text, "</") = 0)
            Next
            For Each s As ToolStripMenuItem In PopupMenuTag_Font.DropDownItems
                s.Enabled = (InStr(s.Text, "</") = 0)
            Next
            For Each s As ToolStripMenuItem In PopupMenuTag_Color.DropDownItems
                s.Enabled = (InStr(s.Text, "</") = 0)
            Next
        Else
            For Each s As ToolStripMenuItem In PopupMenuTag_Other.DropDownItems
                s.Enabled = True
            Next
            For Each s As ToolStripMenuItem In PopupMenuTag_Format1.DropDownItems
                s.Enabled = True
            Next
            For Each s As ToolStripMenuItem In PopupMenuTag_Font.DropDownItems
                s.Enabled = True
            Next
            For Each s As ToolStripMenuItem In PopupMenuTag_Color.DropDownItems
                s.Enabled = True
            Next
        End If
    End Sub
    Private Sub PopupMenuTag_Colors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTag_Red.Click, PopupMenuTag_Green.Click, PopupMenuTag_Blue.Click, PopupMenuTag_Yellow.Click, PopupMenuTag_Gray.Click, PopupMenuTag_Black.Click, PopupMenuTag_White.Click, PopupMenuTag_Cyan.Click, PopupMenuTag_Magenta.Click, PopupMenuTag_LGreen.Click, PopupMenuTag_LGray.Click, PopupMenuTag_DGray.Click, PopupMenuTag_ColorTag.Click, PopupMenuTag_ColorEnd.Click

        ' MenuColorsTask gets the clicked item, HTMLStr and the button; when HTMLStr is non-empty
        ' afterwards, the saved selection is restored and replaced by it.
        MenuColorsTask(CType(sender, ToolStripMenuItem), HTMLStr, cmdTag)
        If Len(HTMLStr) > 0 Then
            With txtPopupTarget
                ' Start and length are set before Paste so the text replaces exactly what was
                ' selected when the menu opened.
                .SelectionStart = nSelectionStart
                .SelectionLength = nSelectionLength
                .Paste(HTMLStr)
                .Focus()
            End With
        End If

    End Sub

    Private Sub PopupMenuTag_Fonts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTag_MSMincho.Click, PopupMenuTag_MSGothic.Click, PopupMenuTag_MSPMincho.Click, PopupMenuTag_MSPGothic.Click, PopupMenuTag_Times.Click, PopupMenuTag_Arial.Click, PopupMenuTag_Courier.Click, PopupMenuTag_Tahoma.Click, PopupMenuTag_Symbol.Click, PopupMenuTag_Meiryo.Click, PopupMenuTag_FontEnd.Click, PopupMenuTag_FontUser.Click
        Dim s As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim st As String = s.Text, bFontUpdate As Boolean
        '  親タグ "<FONT ....>"タグの場合の処理
        If InStr(st, "<FONT ") = 1 Then
            ' bInternal stays True only while the dialog is open and is cleared on both the cancel
            ' and the accept path.
            bInternal = True
            bFontUpdate = True
            With FontDialog1
                .Font = FontInUse
                .ShowEffects = False
                ' Cancelling leaves before MenuFontsTask runs, so nothing is inserted and the
                ' label is untouched.
                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    bInternal = False
                    Exit Sub
                End If
                bInternal = False
                ' Vertical GDI fonts get an "@" before the name, e.g. "<FONT @Arial,0>".
                If .Font.GdiVerticalFont Then
                    s.Text = "<FONT @" & .Font.Name & "," & .Font.GdiCharSet & ">"
                Else
                    s.Text = "<FONT " & .Font.Name & "," & .Font.GdiCharSet & ">"
                End If
            End With
        End If
        ' 終了
        MenuFontsTask(s, HTMLStr)
        ' Puts the item's original label back once MenuFontsTask has read the temporary one.
        If bFontUpdate Then
            s.Text = st
        End If

        If Len(HTMLStr) > 0 Then
            With txtPopupTarget
                .SelectionStart = nSelectionStart
                .SelectionLength = nSelectionLength
                .Paste(HTMLStr)
                .Focus()
            End With
        End If

    End Sub
    Private Sub PopupMenuTag_Others_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTag_Lt.Click, PopupMenuTag_Gt.Click, PopupMenuTag_Page.Click, PopupMenuTag_MaxPage.Click, PopupMenuTag_Date.Click, PopupMenuTag_Time.Click, PopupMenuTag_FileName.Click, PopupMenuTag_PrintPage.Click, PopupMenuTag_Dot.Click
        Dim s As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        ' Same pattern as the colour and font handlers: MenuOthersTask works on HTMLStr, and any
        ' non-empty result replaces the saved selection.
        MenuOthersTask(s, HTMLStr)
        If Len(HTMLStr) > 0 Then
            With txtPopupTarget
                .SelectionStart = nSelectionStart
                .SelectionLength = nSelectionLength
                .Paste(HTMLStr)
                .Focus()
            End With
        End If

    End Sub
    Private Sub txtCaption_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCaption.KeyPress
        Dim nx As Integer
        ' HTMLKeyPress may set nx to 0; only then is the character suppressed, so a Ctrl shortcut
        ' consumed in KeyDown types nothing.
        nx = Asc(e.KeyChar)
        HTMLKeyPress(nx)
        If nx = 0 Then e.Handled = True
    End Sub

#End Region

#Region "ピクチャーの読み込み"
    ''' <summary>
    ''' nIndex chooses the source: 0 pastes a clipboard bitmap, 1 pastes a clipboard metafile, 2
    ''' opens a file dialog and 3 loads the path in DragName. Each path creates pic, and all of them
    ''' end in the shared collection check. On Error Resume Next lets execution continue with the
    ''' next statement after a failure.
    ''' </summary>
    Public Sub PicLoad(ByVal nIndex As Integer)
        On Error Resume Next
        Dim sBitmapName As String, sMetafileName As String
        Dim pic As MfPicture = Nothing
        Dim sError As String

        Select Case nIndex
            Case 0
                ' The default frmPicName instance is reused, so its five options are set up again
                ' every time; the metafile path hides options 2 to 4, which is why they are made
                ' visible here.
                Dim fName As frmPicName = My.Forms.frmPicName
                fName(0).Text = "bmp"
                fName(1).Text = "png"
                fName(2).Text = "jpg"
                fName(3).Text = "gif"
                fName(4).Text = "tiff"
                fName(0).Tag = "標準ﾋﾞｯﾄﾏｯﾌﾟ(ﾌｧｲﾙｻｲｽﾞ大)"
                fName(1).Tag = "PNG-可逆圧縮(推奨)"
                fName(2).Tag = "JPEG-不可逆圧縮"
                fName(3).Tag = "GIF-256色"
                fName(4).Tag = "TIFF-可逆圧縮"
                fName(2).Visible = True
                fName(3).Visible = True
                fName(4).Visible = True
                ' The suggested name follows the type chosen last time: 1 png, 2 jpg, 3 gif, 4 tiff,
                ' and anything else bmp.
                Select Case nBitmapType
                    Case 1
                        sBitmapName = IncrementName("png")
                    Case 2
                        sBitmapName = IncrementName("jpg")
                    Case 3
                        sBitmapName = IncrementName("gif")
                    Case 4
                        sBitmapName = IncrementName("tiff")
                    Case Else
                        sBitmapName = IncrementName("bmp")
                End Select
                fName.txtName.Text = sBitmapName
                fName.Init()
                fName.lblMessage.Text = "貼り付けるピクチャーに名前を付けてください。"
                fName.Tag = Nothing
                If fName.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                ' Processes pending window messages after the name dialog closes and before the
                ' paste work starts.
                Application.DoEvents()
                sBitmapName = fName.GetName()
                ' Stores the index of the checked option, 0 bmp to 4 tiff, matching the cases used
                ' for the suggested name; if none is checked, nBitmapType keeps its old value.
                For n As Integer = 0 To 4
                    If fName(n).Checked Then
                        nBitmapType = n
                    End If
                Next
                pic = New MfPicture()
                ' PasteBMP reports failure as message text; an empty string means the paste
                ' worked.
                sError = pic.PasteBMP(sBitmapName)
                If Len(sError) > 0 Then
                    GMsgBox(sError & "<BR 2>ここでメモリ不足のエラーがでるときは、もう一度クリップボードにビットマップをコピーしてから、貼り付けしなおしてみてください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                End If
            Case 1
                Dim fName As frmPicName = My.Forms.frmPicName
                fName(0).Text = "wmf"
                fName(1).Text = "emf"
                fName(0).Tag = "標準ﾒﾀﾌｧｲﾙ"
                fName(1).Tag = "拡張ﾒﾀﾌｧｲﾙ"
                fName(2).Visible = False
                fName(3).Visible = False
                fName(4).Visible = False
                ' Option 0 is wmf and option 1 is emf, both for the suggested name and for the
                ' type stored after the dialog.
                If nMetafileType = 0 Then
                    sMetafileName = IncrementName("wmf")
                Else
                    sMetafileName = IncrementName("emf")
                End If
                fName.txtName.Text = sMetafileName
                fName.Init()
                fName.lblMessage.Text = "貼り付けるピクチャーに名前を付けてください。" & vbCrLf & "拡張メタファイル(*.emf)として貼り付けた場合は、拡張メタファイル形式で出力しないと表示できなくなります。"
                fName.Tag = Nothing
                If fName.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                Application.DoEvents()
                sMetafileName = fName.GetName()
                If fName(0).Checked Then
                    nMetafileType = 0
                Else
                    nMetafileType = 1
                End If
                pic = New MfPicture()
                sError = pic.PasteEMF(sMetafileName)
                If Len(sError) > 0 Then
                    GMsgBox(sError, MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                End If
            Case 2
                With New OpenFileDialog()
                    ' FilterIndex counts from 1 over these seven entries, e.g. choosing PNG stores
                    ' 3 in nLastPicFilter.
                    .Filter = "メタファイル(*.emf;*.wmf)|*.emf;*.wmf|ビットマップ(*.bmp;*.dib)|*.bmp;*.dib|PNG(*.png)|*.png|GIF(*.gif)|*.gif|JPG(*.jpg;*.jpeg)|*.jpg;*.jpeg|TIFF(*.tif;*.tiff)|*.tif;*.tiff|すべて(*.*)|*.*"
                    .FilterIndex = nLastPicFilter
                    .FileName = sLastPicFile
                    If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                    sLastPicFile = .FileName
                    nLastPicFilter = .FilterIndex
                End With
                Application.DoEvents()
                ' An empty file name ends the routine before any picture is created.
                If Len(sLastPicFile) = 0 Then
                    Exit Sub
                End If
                pic = New MfPicture()
                pic.LoadFile(sLastPicFile, "")
            Case 3
                ' The dragged path also becomes sLastPicFile, so the next open dialog starts on
                ' that file.
                sLastPicFile = DragName
                pic = New MfPicture()
                pic.LoadFile(sLastPicFile, "")
        End Select

        ' Pictures are keyed by PictureName. If a picture of that name exists, the user chooses: 0
        ' keeps the existing one and discards the new one, 1 renames the new one and adds it only
        ' if SetNewName returns True, and 2 replaces the entry under the same name. Any other
        ' result, including cancel, changes nothing.
        If MfPicCollection.Contains(pic.PictureName) Then
            Select Case ChooseBoxEx("ﾋﾟｸﾁｬｰの設定", "同名・同サイズのピクチャーがあります。", New Object() {"既存のピクチャーを使用(&U)*|既存のピクチャーを変更せずにそのまま使用します。", "新しいピクチャーの名前を変更(&N)|読み込んだピクチャーの名前を変更します。", "既存のピクチャーを破棄して上書き(&O)|既存のピクチャーを破棄して上書きします。同じピクチャーを使用しているオブジェクトが影響を受けます。", "キャンセル#"})
                Case 0
                    PictureName = pic.PictureName
                    MenuRestoreFile.Enabled = True
                Case 1
                    If pic.SetNewName() Then
                        MfPicCollection.Add(pic, pic.PictureName)
                        PictureName = pic.PictureName
                        MenuRestoreFile.Enabled = True
                    End If
                Case 2
                    MfPicCollection.Remove(pic.PictureName)
                    MfPicCollection.Add(pic, pic.PictureName)
                    PictureName = pic.PictureName
                    MenuRestoreFile.Enabled = True
            End Select
        Else
            MfPicCollection.Add(pic, pic.PictureName)
            PictureName = pic.PictureName
            MenuRestoreFile.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Tries picture1.ext, picture2.ext and so on, and returns the first candidate that no existing
    ''' name starts with, ignoring case. For example, with "picture1.png" and "PICTURE2.PNG 1" in
    ''' the collection, IncrementName("png") returns "picture3.png".
    ''' </summary>
    Private Function IncrementName(ByVal sExtension As String) As String
        Dim n As Integer = 1
        Dim sName As String
        Do
            sName = "picture" & n & "." & sExtension
            Dim sUpper As String = UCase(sName)
            Dim bFound As Boolean = False
            For Each p As MfPicture In MfPicCollection
                If InStr(UCase(p.PictureName), sUpper) = 1 Then
                    bFound = True
                    Exit For
                End If
            Next
            If Not bFound Then Exit Do
            n += 1
        Loop
        Return sName
    End Function

    Private Sub MenuLoadPic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLoadPic.Click
        PicLoad(2)
    End Sub

    Private Sub cmdPicture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPicture.Click
        ' The clipboard is opened only to list its formats; bitmap formats 2 and 8 enable bitmap
        ' pasting, the two metafile formats enable metafile pasting, and EnumClipboardFormats
        ' returns 0 after the last format.
        OpenClipboard(Me.Handle.ToInt32)
        Dim i As Integer, m As String
        MenuPasteEMF.Enabled = False
        MenuPasteBMP.Enabled = False
        Do
            i = EnumClipboardFormats(i)
            If i = 0 Then Exit Do
            If i = 2 Then MenuPasteBMP.Enabled = True
            If i = 8 Then MenuPasteBMP.Enabled = True
            If i = CF_METAFILEPICT Then MenuPasteEMF.Enabled = True
            If i = CF_ENHMETAFILE Then MenuPasteEMF.Enabled = True
        Loop
        CloseClipboard()

        ' Drops anything after the last space before checking the extension, e.g. "photo.jpg 2"
        ' becomes "PHOTO.JPG", so conversion to PNG is offered for bmp, dib, jpg, jpeg, gif, tif
        ' and tiff but not for png or metafiles.
        m = UCase(PictureName)
        If Len(m) > 0 Then
            i = InStrRev(m, " ")
            If i > 0 Then
                m = Microsoft.VisualBasic.Left(m, i - 1)
            End If
        End If

        PopupMenuToPNG.Enabled = ((Microsoft.VisualBasic.Right(m, 4) = ".BMP") Or (Microsoft.VisualBasic.Right(m, 4) = ".DIB") Or (Microsoft.VisualBasic.Right(m, 4) = ".JPG") Or (Microsoft.VisualBasic.Right(m, 5) = ".JPEG") Or (Microsoft.VisualBasic.Right(m, 4) = ".GIF") Or (Microsoft.VisualBasic.Right(m, 4) = ".TIF") Or (Microsoft.VisualBasic.Right(m, 5) = ".TIFF"))

        ' The remaining picture commands need a current picture, so they are enabled only while
        ' PictureName is non-empty.
        Dim bEnabled As Boolean = (Len(PictureName) > 0)

        MenuBitmapConvert.Enabled = bEnabled
        MenuSizePercent.Enabled = bEnabled
        MenuPicCopy.Enabled = bEnabled
        MenuRestoreFile.Enabled = bEnabled
        MenuPictureFill.Enabled = bEnabled

        PopupMenuPicture.Show(cmdPicture, New Point(cmdPicture.Width \ 2, 0))
        hs = "drawpicture"
    End Sub

    Private Sub MenuPasteBMP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteBMP.Click
        PicLoad(0)
    End Sub

    Private Sub MenuPasteEMF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteEMF.Click
        PicLoad(1)
    End Sub

    Private Sub MenuPicCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPicCopy.Click
        ' Looks up the current picture by name in the collection and calls its Copy method; the
        ' item is enabled only when PictureName is set.
        CType(MfPicCollection(PictureName), MfPicture).Copy()
    End Sub
    Private Sub MenuBitmapConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBitmapConvert.Click
        ' pubDialogTitle is set only for the duration of DoBitmapConvert and is cleared
        ' afterwards.
        pubDialogTitle = "ビットマップの調整"
        DoBitmapConvert()
        pubDialogTitle = ""
    End Sub
#End Region

End Class
