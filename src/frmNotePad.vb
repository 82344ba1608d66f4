''' <summary>
''' A note-pad form whose text box holds tagged markup text, with menus that edit it, wrap
''' selections in tags, change case, width or kana, find and replace, and fill clipboard numbers
''' into FORMAT tags. Most tag and case handlers share one pattern: read the selection, let a
''' modMain task or StrConv rewrite it, and, if the result is not empty, replace the selection and
''' call modMain.TagUnderline. Find and replace share the fields stx, rtx and bReplace, which
''' MenuReplace_Click sets before triggering Find Next. Each text change updates a character and
''' byte count and, in frmFund's immediate mode, pushes the text into modMain.MfActive and redraws
''' frmMain.
''' </summary>
Public Class frmNotePad

    ''' <summary>
    ''' Declared without a charset, so the string is marshalled as ANSI and the result is its byte
    ''' length in the system code page; the TextChanged handler shows it as the byte count.
    ''' </summary>
    Private Declare Function lstrlenA Lib "kernel32" (ByVal s As String) As Integer
    ''' <summary>
    ''' DoMenuFind passes the first element of a two-Integer array, so the caret point's x and y
    ''' land in pos(0) and pos(1).
    ''' </summary>
    Private Declare Function GetCaretPos Lib "user32" (ByRef lppt As Integer) As Long

    Public Centered As Boolean
    ''' <summary>
    ''' The current search string, kept between calls so Find Next can reuse it without prompting.
    ''' </summary>
    Dim stx As String
    ''' <summary>
    ''' The replacement text that DoMenuFind inserts while bReplace is True.
    ''' </summary>
    Dim rtx As String
    ''' <summary>
    ''' Set by MenuReplace_Click and cleared when DoMenuFind prompts for a new search string; while
    ''' True, each hit offers a replace choice.
    ''' </summary>
    Dim bReplace As Boolean

    ''' <summary>
    ''' Lets the Load handler apply the default font and size only the first time Load runs.
    ''' </summary>
    Private bInitialized As Boolean

    ''' <summary>
    ''' The Edit menu handlers pass the text box window handle, as a 32-bit integer, to modMain
    ''' helpers, while the popup menu handlers further down mostly call TextBox methods directly.
    ''' </summary>
    Private Sub MenuUndo_Click(sender As Object, e As EventArgs) Handles MenuUndo.Click

        modMain.ApiTextUndo(TextBox1.Handle.ToInt32())

    End Sub

    Private Sub MenuCut_Click(sender As Object, e As EventArgs) Handles MenuCut.Click

        modMain.ApiTextCut(TextBox1.Handle.ToInt32())

    End Sub

    Private Sub MenuCopy_Click(sender As Object, e As EventArgs) Handles MenuCopy.Click

        modMain.ApiTextCopy(TextBox1.Handle.ToInt32())

    End Sub

    Private Sub MenuPaste_Click(sender As Object, e As EventArgs) Handles MenuPaste.Click

        modMain.ApiTextPaste(TextBox1.Handle.ToInt32())

    End Sub

    Private Sub MenuDelete_Click(sender As Object, e As EventArgs) Handles MenuDelete.Click

        modMain.ApiTextDelete(TextBox1.Handle.ToInt32())

    End Sub

    Private Sub MenuSelectAll_Click(sender As Object, e As EventArgs) Handles MenuSelectAll.Click

        modMain.ApiTextSelectAll(TextBox1.Handle.ToInt32())

    End Sub

    ''' <summary>
    ''' Fills the bracketed value after each FORMAT tag, in order, with values from the clipboard
    ''' split at tabs and CRLFs; it works on the selection if there is one, otherwise on the whole
    ''' text.
    ''' </summary>
    Private Sub MenuPasteNumbers_Click(sender As Object, e As EventArgs) Handles MenuPasteNumbers.Click

        Dim b As String
        Dim s As String
        Dim t As String
        Dim v As String
        Dim sh As String
        Dim x As Integer
        Dim k As Integer
        Dim p As Integer
        Dim i As Integer
        Dim n As Integer

        On Error GoTo ErrorHandler

        ' The user can cancel before anything is read or changed.
        If modMain.GMsgBox("<LT>FORMAT<RT>[number]のnumberの部分に数値を順次流し込みます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub

        t = Clipboard.GetText

        If Len(t) = 0 Then
            modMain.GMsgBox("クリップボードにデータがありません。", vbExclamation, "", Nothing, 0)
            Exit Sub
        End If

        ' The tag search upper-cases a copy of the text, so "<format " matches as well.
        If TextBox1.SelectionLength > 0 Then

            b = modMain.ApiTextSelText(TextBox1.Handle.ToInt32())
            If InStr(UCase(b), "<FORMAT ") = 0 Then
                modMain.GMsgBox("テキストの選択部分にFORMATタグがありません。", vbExclamation, "", Nothing, 0)
                Exit Sub
            End If

        Else

            b = TextBox1.Text
            If InStr(UCase(b), "<FORMAT ") = 0 Then
                modMain.GMsgBox("テキストにFORMATタグが含まれていません。", vbExclamation, "", Nothing, 0)
                Exit Sub
            End If

        End If

        ' Each pass takes the next tag in b and the next value from t, moves the handled text into
        ' s and leaves b holding only what follows the tag's closing bracket.
        Do

            x = InStr(UCase(b), "<FORMAT ")

            ' No tag is left; a message appears only if clipboard values remain unused.
            If x = 0 Then
                If Len(t) > 0 Then modMain.GMsgBox("クリップボード内の数値データの数よりも" & _
                       "FORMATタグの数が少なかったので、流し込みは途中で終わりました。", vbInformation, "", Nothing, 0)
                Exit Do
            End If

            If Len(t) = 0 Then
                modMain.GMsgBox("FORMATタグの数よりもクリップボード内の数値データの数が少なかったので、流し込みは" & _
                            "途中で終わりました。", vbInformation, "", Nothing, 0)
                Exit Do
            End If

            ' For t = "1" & vbTab & "2" & vbCrLf & "3": p is 2 and i is 4, so v is "1"; the next
            ' pass finds p = 0 and i = 2, giving "2" and skipping both CR and LF; the last pass
            ' takes "3" whole and empties t.
            p = InStr(t, vbTab)
            i = InStr(t, vbCrLf)

            If (p > 0) And ((p < i) Or (i = 0)) Then
                v = Strings.Left(t, p - 1)
                t = Mid(t, p + 1)
            ElseIf (i > 0) And ((i < p) Or (p = 0)) Then
                v = Strings.Left(t, i - 1)
                t = Mid(t, i + 2)
            Else
                v = t
                t = ""
            End If

            ' Searching from the tag start for ">[" puts x on the ">" that closes the tag and
            ' opens its value.
            x = InStr(x, b, ">[")
            If x = 0 Then
                modMain.GMsgBox("FORMATタグの括弧が対応していません。" + _
                    "<BR>処理は中断されました。", vbExclamation, "", Nothing, 0)
                Exit Do
            End If

            ' s collects the text already handled. For b = "a<FORMAT 0.0>[1.23]z" and v = "4", x
            ' is 13, s gets "a<FORMAT 0.0>[4]" and b becomes "z". n keeps the length before, so an
            ' unmatched bracket below can take this tag back out.
            n = Len(s)
            s = s & Strings.Left(b, x) & "[" & v & "]"

            ' Depth counting starts at the ">" so the "[" right after it raises k to 1; nested
            ' brackets in the old value are stepped over, e.g. ">[a[b]c]" stops at the final "]".
            k = 0
            Do While x <= Len(b)
                sh = Mid(b, x, 1)
                If sh = "[" Then k = k + 1
                If sh = "]" Then
                    k = k - 1
                    If k = 0 Then Exit Do
                End If
                x = x + 1
            Loop

            ' Running off the end removes this tag's partial output from s, so the tail appended
            ' after the loop keeps the original text from this tag onward.
            If x > Len(b) Then
                s = Strings.Left(s, n)
                modMain.GMsgBox("FORMATタグの括弧が対応していません。" + _
                    "<BR>処理は中断されました。", vbExclamation, "", Nothing, 0)
                Exit Do
            End If

            b = Mid(b, x + 1)

        Loop

        ' Any text after the last handled tag, or from an unmatched tag onward, is kept unchanged.
        s = s & b

        ' With no selection, selecting everything makes the replace below cover the whole text;
        ' with a selection only that part is replaced.
        If TextBox1.SelectionLength = 0 Then
            modMain.ApiTextSelectAll(TextBox1.Handle.ToInt32())
        End If

        modMain.ApiTextReplace(TextBox1.Handle.ToInt32(), s)

        Exit Sub

' Any runtime error shows its description, and the text box is left untouched because the replace
' is never reached.
ErrorHandler:
        modMain.GMsgBox(Err.Description, vbExclamation, "", Nothing, 0)

    End Sub

    Private Sub MenuUpperCase_Click(sender As Object, e As EventArgs) Handles MenuUpperCase.Click

        DoMenuCase(0)

    End Sub

    Private Sub MenuLowerCase_Click(sender As Object, e As EventArgs) Handles MenuLowerCase.Click

        DoMenuCase(1)

    End Sub

    Private Sub MenuProperCase_Click(sender As Object, e As EventArgs) Handles MenuProperCase.Click

        DoMenuCase(2)

    End Sub

    Private Sub MenuNarrow_Click(sender As Object, e As EventArgs) Handles MenuNarrow.Click

        DoMenuCase(3)

    End Sub

    Private Sub MenuWide_Click(sender As Object, e As EventArgs) Handles MenuWide.Click

        DoMenuCase(4)

    End Sub

    Private Sub MenuKatakana_Click(sender As Object, e As EventArgs) Handles MenuKatakana.Click

        DoMenuCase(5)

    End Sub

    Private Sub MenuHiragana_Click(sender As Object, e As EventArgs) Handles MenuHiragana.Click

        DoMenuCase(6)

    End Sub

    ''' <summary>
    ''' nIndex 0 to 6 picks upper, lower, proper case, narrow, wide, katakana or hiragana; any other
    ''' value leaves the selection text as read.
    ''' </summary>
    Private Sub DoMenuCase(nIndex As Integer)

        Dim s As String

        s = modMain.ApiTextSelText(TextBox1.Handle.ToInt32())

        Select Case nIndex
            Case 0
                s = StrConv(s, vbUpperCase)
            Case 1
                s = StrConv(s, vbLowerCase)
            Case 2
                s = StrConv(s, vbProperCase)
            Case 3
                s = StrConv(s, vbNarrow)
            Case 4
                s = StrConv(s, vbWide)
            Case 5
                s = StrConv(s, vbKatakana)
            Case 6
                s = StrConv(s, vbHiragana)
        End Select

        ' An empty selection gives an empty string, so nothing is replaced.
        If Len(s) > 0 Then

            modMain.ApiTextReplace(TextBox1.Handle.ToInt32(), s)
            modMain.TagUnderline(TextBox1)

        End If

    End Sub

    Private Sub MenuSetFont_Click(sender As Object, e As EventArgs) Handles MenuFont_Mincho.Click,
        MenuFont_Gothic.Click, MenuFont_PMincho.Click, MenuFont_PGothic.Click, MenuFont_Meiryo.Click, MenuFont_Times.Click,
        MenuFont_Arial.Click, MenuFont_Courier.Click, MenuFont_Tahoma.Click

        ' The menu item's caption is taken as the font family name, keeping the current point
        ' size.
        Dim s As String = CType(sender, System.Windows.Forms.ToolStripMenuItem).Text

        TextBox1.Font = New Font(s, TextBox1.Font.SizeInPoints)

    End Sub

    Private Sub MenuSetFontSize_Click(sender As Object, e As EventArgs) Handles MenuFontSize_8.Click, MenuFontSize_10.Click,
        MenuFontSize_12.Click, MenuFontSize_14.Click, MenuFontSize_16.Click, MenuFontSize_18.Click, MenuFontSize_20.Click

        ' Val reads the caption's leading number, so an item captioned "12" gives 12 points while
        ' the family name is kept.
        Dim f As Single = CSng(Val(CType(sender, System.Windows.Forms.ToolStripMenuItem).Text))

        TextBox1.Font = New Font(TextBox1.Font.Name, f)

    End Sub

    Private Sub MenuTag1_Click(sender As Object, e As EventArgs) Handles MenuTag_SupStart.Click,
        MenuTag_SupEnd.Click, MenuTag_SubStart.Click, MenuTag_SubEnd.Click, MenuTag_BoldStart.Click, MenuTag_BoldEnd.Click,
        MenuTag_UnderStart.Click, MenuTag_UnderEnd.Click, MenuTag_ItalicStart.Click, MenuTag_ItalicEnd.Click, MenuTag_StrikeStart.Click,
        MenuTag_StrikeEnd.Click

        ' Whatever s holds after the modMain task replaces the selection, but only when it is not
        ' empty.
        Dim s As String = modMain.ApiTextSelText(TextBox1.Handle.ToInt32())

        modMain.MenuTagTask(CType(sender, System.Windows.Forms.ToolStripMenuItem), s)

        If Len(s) > 0 Then
            modMain.ApiTextReplace(TextBox1.Handle.ToInt32(), s)
            modMain.TagUnderline(TextBox1)
        End If

    End Sub

    Private Sub MenuTag2_Click(sender As Object, e As EventArgs) Handles MenuTag_Tab.Click,
        MenuTag_Br.Click, MenuTag_Pos.Click, MenuTag_Cur.Click, MenuTag_Ovwrt.Click, MenuTag_Push.Click, MenuTag_Pop.Click,
        MenuTag_Get.Click, MenuTag_Line.Click, MenuTag_Mov.Click, MenuTag_Rtab.Click, MenuTag_Ctab.Click, MenuTag_Ltext.Click,
        MenuTag_Rtext.Click, MenuTag_Ctext.Click, MenuTag_Calc.Click, MenuTag_Format.Click, MenuTag_Indent.Click, MenuTag_Bullet.Click,
        MenuTag_Number.Click, MenuTag_Frac.Click, MenuTag_Par.Click, MenuTag_Def.Click

        Dim s As String = modMain.ApiTextSelText(TextBox1.Handle.ToInt32())

        modMain.MenuTag2Task(CType(sender, System.Windows.Forms.ToolStripMenuItem), s)

        If Len(s) > 0 Then
            modMain.ApiTextReplace(TextBox1.Handle.ToInt32(), s)
            modMain.TagUnderline(TextBox1)
        End If

    End Sub

    Private Sub MenuTagSetFontName_Click(sender As Object, e As EventArgs) Handles MenuTag_Min.Click,
        MenuTag_Got.Click, MenuTag_MinP.Click, MenuTag_GotP.Click, MenuTag_Meiryo.Click, MenuTag_Times.Click, MenuTag_Arial.Click,
        MenuTag_Courier.Click, MenuTag_Tahoma.Click

        Dim s As String = modMain.ApiTextSelText(TextBox1.Handle.ToInt32())

        modMain.MenuFontsTask(CType(sender, System.Windows.Forms.ToolStripMenuItem), s)

        If Len(s) > 0 Then
            modMain.ApiTextReplace(TextBox1.Handle.ToInt32(), s)
            modMain.TagUnderline(TextBox1)
        End If

    End Sub

    Private Sub MenuTagSetColor_Click(sender As Object, e As EventArgs) Handles MenuTag_Red.Click, MenuTag_Green.Click,
        MenuTag_Blue.Click, MenuTag_Yellow.Click, MenuTag_Gray.Click, MenuTag_Black.Click, MenuTag_White.Click,
        MenuTag_LGray.Click, MenuTag_DGray.Click, MenuTag_Cyan.Click, MenuTag_Magenta.Click, MenuTag_LGreen.Click,
        MenuTag_ColorStart.Click, MenuTag_ColorEnd.Click

        Dim s As String = modMain.ApiTextSelText(TextBox1.Handle.ToInt32())

        ' Same pattern as the tag handlers above, with Nothing passed as the third argument.
        modMain.MenuColorsTask(CType(sender, System.Windows.Forms.ToolStripMenuItem), s, Nothing)

        If Len(s) > 0 Then
            modMain.ApiTextReplace(TextBox1.Handle.ToInt32(), s)
            modMain.TagUnderline(TextBox1)
        End If

    End Sub

    Private Sub MenuFind_Click(sender As Object, e As EventArgs) Handles MenuFind.Click

        DoMenuFind(0)

    End Sub

    Private Sub MenuFindNext_Click(sender As Object, e As EventArgs) Handles MenuFindNext.Click

        DoMenuFind(1)

    End Sub

    ''' <summary>
    ''' nIndex 0 always prompts for a search string; nIndex 1 prompts only when no string is stored
    ''' yet.
    ''' </summary>
    Private Sub DoMenuFind(nIndex As Integer)

        Dim st As String
        Dim t As String
        Dim p As Integer
        Dim SelStart As Integer
        Dim bRedo As Boolean
        Dim bReplaced As Boolean
        Dim pos(1) As Integer
        Dim h As Integer

        If nIndex = 0 Or Len(stx) = 0 Then
            st = modMain.GInputBox(Nothing, "検索文字列を入力してください。", "", "", "", "", False)
            If Len(st) = 0 Then
                Exit Sub
            End If
            stx = st
            bReplace = False
        End If

        h = TextBox1.Handle.ToInt32()
        t = TextBox1.Text

        Do

            ' Search starts just past the current selection, in 1-based terms: a selection
            ' starting at 5 with length 3 gives 9, the first character after it.
            SelStart = modMain.ApiTextSelStart(h) + modMain.ApiTextSelLength(h) + 1
            p = InStr(SelStart, t, stx)

            ' Not found has three outcomes: from the very start it means no match anywhere; after
            ' a wrap it ends the search; otherwise the user may wrap to the top.
            If p = 0 Then
                If SelStart = 1 Then
                    modMain.GMsgBox("検索文字列は見つかりませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                ElseIf bRedo Then
                    modMain.GMsgBox("検索を終了しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Else
                    If modMain.GMsgBox("最後まで検索しました。<BR>" & _
                        "先頭から検索し直しますか。", vbYesNo, "", Nothing, 0) = vbYes Then

                        ' Wrapping moves the caret to the start and clears replace-all mode, so
                        ' after the wrap each hit asks again.
                        modMain.ApiTextSetSel(h, 0, 0)
                        bReplaced = False
                        bRedo = True
                        Continue Do

                    End If
                End If
            Else

                ' The hit is selected, start converted to 0-based, so the replace calls below act
                ' on it.
                modMain.ApiTextSetSel(h, p - 1, Len(stx))

                ' In replace-all mode every later hit is replaced without asking; t is re-read
                ' because each replacement can change the text length.
                If bReplaced Then
                    modMain.ApiTextReplace(h, rtx)
                    t = TextBox1.Text
                    Continue Do
                End If

                If bReplace Then
                    ' The caret's y position decides whether the dialog is placed in the upper or
                    ' lower position, depending on which half of the text box the caret is in.
                    GetCaretPos(pos(0))
                    If pos(1) < TextBox1.Height / 2 Then
                        modMain.pubDialogBoxPos = DLG_VERTPOS.DLG_UP
                    Else
                        modMain.pubDialogBoxPos = DLG_VERTPOS.DLG_DOWN
                    End If
                    ' Result 0 replaces and goes on, 1 skips to the next hit, 2 replaces and
                    ' switches to replace-all, and anything else ends the search.
                    Select Case modMain.ChooseBoxEx("置換",
                        "「" & rtx & "」に置換しますか。",
                        "置換(&R)*", "次を検索(&N)", "これ以降をすべて置換(&A)", "キャンセル#")
                        Case 0
                            modMain.ApiTextReplace(h, rtx)
                            t = TextBox1.Text
                            Continue Do
                        Case 1
                            Continue Do
                        Case 2
                            modMain.ApiTextReplace(h, rtx)
                            t = TextBox1.Text
                            bReplaced = True
                            Continue Do
                        Case Else
                            Exit Sub
                    End Select
                End If

            End If

            ' A plain find stops at the first hit and leaves it selected, so the next Find Next
            ' searches from after it.
            Exit Do

        Loop

    End Sub

    ''' <summary>
    ''' Both strings must be non-empty, so an empty replacement string cancels instead of deleting
    ''' matches.
    ''' </summary>
    Private Sub MenuReplace_Click(sender As Object, e As EventArgs) Handles MenuReplace.Click

        Dim stx1 As String
        Dim stx2 As String

        stx1 = modMain.GInputBox(Nothing, "検索文字列を入力してください。", "", "", "", "", False)
        If Len(stx1) = 0 Then
            Exit Sub
        End If
        ' DeTag escapes the angle brackets so the search string is shown literally in a prompt
        ' that itself uses <BR> markup.
        stx2 = modMain.GInputBox(Nothing, "「" & DeTag(stx1) & "」<BR>の置換文字列を入力してください。", "", "", "", "", False)
        If Len(stx2) = 0 Then
            Exit Sub
        End If

        stx = stx1
        rtx = stx2
        bReplace = True

        ' Running Find Next calls DoMenuFind(1); stx is already set, so there is no further prompt
        ' and the search starts after the current selection.
        MenuFindNext.PerformClick()

    End Sub

    ''' <summary>
    ''' Escapes each "&lt;" as "&lt;LT&gt;" and each "&gt;" as "&lt;GT&gt;", e.g. "&lt;B&gt;"
    ''' becomes "&lt;LT&gt;B&lt;GT&gt;".
    ''' </summary>
    Private Function DeTag(s As String) As String

        Dim i As Integer
        Dim st As String
        Dim k As String = ""

        For i = 1 To Len(s)
            st = Mid(s, i, 1)
            Select Case st
                Case "<"
                    k = k & "<LT>"
                Case ">"
                    k = k & "<GT>"
                Case Else
                    k = k & st
            End Select
        Next

        DeTag = k

    End Function

    Private Sub frmNotePad_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Shift+F5 calls frmMain.AlphaHide.
        If e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If

    End Sub

    Private Sub frmNotePad_Load(sender As Object, e As EventArgs) Handles Me.Load

        If Not bInitialized Then
            bInitialized = True
            ' Clicking the menu items runs their font handlers, so the defaults come from those
            ' items' captions.
            MenuFont_Mincho.PerformClick()
            MenuFontSize_12.PerformClick()
        End If

    End Sub

    Private Sub frmNotePad_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Dim menuHeight As Integer

        On Error Resume Next

        ' The text box fills the client area below the menu strip; the minimized state is skipped,
        ' and any error from sizing is ignored.
        If WindowState <> FormWindowState.Minimized Then
            menuHeight = MenuStrip1.Height
            TextBox1.SetBounds(0, menuHeight, ClientSize.Width, ClientSize.Height - menuHeight)
        End If

    End Sub

    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus

        ' TagUnderline is refreshed on focus, key up and mouse down, as well as after each menu
        ' edit.
        modMain.TagUnderline(TextBox1)

    End Sub

    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp

        modMain.TagUnderline(TextBox1)

    End Sub

    Private Sub TextBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseDown

        modMain.TagUnderline(TextBox1)

    End Sub

    ''' <summary>
    ''' Checks the single item that matches the current font: numeric captions are compared with the
    ''' point size converted by CInt2, other captions must begin with the font name.
    ''' </summary>
    Private Sub MenuEditFont_DropDownOpening(sender As Object, e As EventArgs) Handles MenuEditFont.DropDownOpening

        Dim o As Object
        Dim t As String
        Dim fn As String = TextBox1.Font.Name
        Dim fz As Integer = modMain.CInt2(TextBox1.Font.SizeInPoints)

        For Each o In MenuEditFont.DropDownItems

            If TypeOf o Is System.Windows.Forms.ToolStripMenuItem Then

                t = CType(o, System.Windows.Forms.ToolStripMenuItem).Text
                If IsNumeric(t) Then
                    modMain.MenuRadioCheck(CType(o, System.Windows.Forms.ToolStripMenuItem),
                        (fz = Val(t)))
                Else
                    modMain.MenuRadioCheck(CType(o, System.Windows.Forms.ToolStripMenuItem),
                        (InStr(t, fn) = 1))
                End If

            End If

        Next

    End Sub

    Private Sub MenuExit_Click(sender As Object, e As EventArgs) Handles MenuExit.Click

        Me.Close()

    End Sub

    Dim bInNoteTextChanged As Boolean
    ''' <summary>
    ''' Updates the count label on each change and, in immediate mode, turns tabs and CRLFs into
    ''' &lt;TAB&gt; and &lt;BR&gt; for the active item's caption before redrawing.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

        Dim s As String

        ' bInNoteTextChanged stops a nested run of this handler while the caption update and
        ' redraw below are still in progress.
        If Not bInNoteTextChanged Then
            bInNoteTextChanged = True
            s = TextBox1.Text
            ' Len counts characters and lstrlenA counts ANSI bytes, so under a double-byte code
            ' page a line of two wide characters counts 2 characters and 4 bytes.
            lblSimpleText.Text = "文字数:" & Len(s) & "  " & "バイト数:" & lstrlenA(s)
            If frmFund.chkImmediate.Visible Then
                If frmFund.chkImmediate.Checked Then
                    If Not modMain.MfActive Is Nothing Then
                        s = Replace(s, vbTab, "<TAB>")
                        s = Replace(s, vbCrLf, "<BR>")
                        modMain.MfActive.Caption = s
                        Try
                            frmMain.Redraw(False)
                            ' An evaluation error or any exception during the redraw clears
                            ' immediate mode, so later edits stop pushing text into the caption.
                            If modMain.EvalError() <> 0 Then
                                modMain.VarClear()
                                frmFund.chkImmediate.Checked = False
                            End If
                        Catch ex As Exception
                            frmFund.chkImmediate.Checked = False
                        End Try
                    End If
                End If
            End If
            bInNoteTextChanged = False
        End If

    End Sub

    ''' <summary>
    ''' Items whose caption starts with "&lt;FONT " first open the font dialog and put the chosen
    ''' name and character set into the caption for modMain.MenuFontsTask to use.
    ''' </summary>
    Private Sub MenuTag_Fonts_Click(sender As Object, e As EventArgs) Handles MenuTag_Symbol.Click,
        MenuTag_FontEnd.Click, MenuTag_FontUser.Click

        Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim s As String = TextBox1.SelectedText
        Dim t As String = m.Text
        Dim b As Boolean

        If InStr(t, "<FONT ") = 1 Then
            b = True
            With FontDialog1
                .ShowEffects = False
                .Font = frmFund.FontInUse
                If FontDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                m.Text = "<FONT " & .Font.Name & "," & .Font.GdiCharSet & ">"
            End With
        End If

        modMain.MenuFontsTask(m, s)

        ' The original caption is put back, so the menu shows it again and the next click reopens
        ' the dialog.
        If b Then m.Text = t

        If Len(s) > 0 Then
            ' TextBox.Paste(String) replaces the current selection with s.
            TextBox1.Paste(s)
        End If
    End Sub

    ''' <summary>
    ''' The last character of the item's name is the number passed to DoReadOut, e.g. MenuRead_3
    ''' passes 3, with 1 as the second argument.
    ''' </summary>
    Private Sub MenuRead_0_Click(sender As Object, e As EventArgs) Handles MenuRead_0.Click,
        MenuRead_1.Click, MenuRead_3.Click, MenuRead_5.Click, MenuRead_6.Click

        On Error Resume Next

        modReadOut.DoReadOut(modMain.CInt2(Val(Strings.Right(CType(sender, ToolStripMenuItem).Name, 1))), 1)

    End Sub

    Private Sub PopupMenuEdit_Undo_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Undo.Click

        ' The popup menu handlers use TextBox methods directly, except Delete, which uses the same
        ' modMain helper as the Edit menu.
        TextBox1.Undo()

    End Sub

    Private Sub PopupMenuEdit_Cut_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Cut.Click

        TextBox1.Cut()

    End Sub

    Private Sub PopupMenuEdit_Copy_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Copy.Click

        TextBox1.Copy()

    End Sub

    Private Sub PopupMenuEdit_Paste_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Paste.Click

        TextBox1.Paste()

    End Sub

    Private Sub PopupMenuEdit_Delete_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Delete.Click

        modMain.ApiTextDelete(TextBox1.Handle.ToInt32())

    End Sub

    Private Sub PopupMenuEdit_SelectAll_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_SelectAll.Click

        TextBox1.SelectAll()

    End Sub

    Private Sub PopupMenuEdit_CopyText_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_CopyText.Click

        ' The whole text, converted by modMain.ToTaglessText, goes to the clipboard; any
        ' exception, such as one raised while another program holds the clipboard, is swallowed
        ' without a message.
        Try
            Clipboard.Clear()
            Application.DoEvents()
            Clipboard.SetText(modMain.ToTaglessText(TextBox1.Text))
        Catch ex As Exception
        End Try

    End Sub

    Private Sub PopupMenuEdit_PasteText_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_PasteText.Click

        Try
            ' Clipboard text converted by modMain.FromTaglessText replaces the selection;
            ' exceptions are swallowed and the text is left unchanged.
            TextBox1.Paste((modMain.FromTaglessText(Clipboard.GetText())))
        Catch ex As Exception
        End Try

    End Sub

End Class
