' Builds a string to speak and reads it aloud through the late-bound SAPI.SpVoice COM object, or
' carries out one of the related menu actions chosen by Index. The text comes either from captions
' of shapes on the current canvas page, ordered top to bottom then left to right, or from the
' notepad text box. It then has line-break tags and comparison tokens turned into line breaks and
' English words, passes through the bracket and Greek-name helpers, and is rewritten with the
' key/replacement table kept in mfread.tbl beside the executable. The table is reloaded on every
' call, so edits saved by the table action apply to the next read, while the voice object and the
' last chosen voice number persist in module fields.
Imports System.Windows.Forms
Imports System.IO

Module modReadOut
    ''' <summary>
    ''' Given to the voice prompt as its default entry, so the user can confirm the previous choice.
    ''' </summary>
    Dim sLastVoice As String
    ''' <summary>
    ''' Created on first read and reused afterwards. The stop action calls into it without creating
    ''' it; if it is still Nothing, the raised error is passed over by On Error Resume Next.
    ''' </summary>
    Public spkObj As Object
    ''' <summary>
    ''' Index picks the action (0 read, 1 stop, 3 edit table, 5 and 6 toggle bracket skipping);
    ''' nMode 0 reads canvas shapes, and any other value reads the notepad text.
    ''' </summary>
    Public Sub DoReadOut(ByVal Index As Integer, ByVal nMode As Integer)
        ' Every failing statement below, including file I/O and COM calls, is passed over and
        ' execution continues with the next one.
        On Error Resume Next

        Dim WorkPath As String = My.Application.Info.DirectoryPath
        ' Ensures exactly one separator before the file name is appended.
        If Right(WorkPath, 1) <> "\" Then WorkPath = WorkPath & "\"

        WorkPath = WorkPath & "mfread.tbl"
        Dim TableString As String
        ' Each line read is re-terminated with vbNewLine, so the later Split on vbNewLine yields
        ' one table entry per line.
        If System.IO.File.Exists(WorkPath) = True Then
            Dim nFile As Integer = FreeFile()
            FileOpen(nFile, WorkPath, OpenMode.Input)
            Dim BufString As String
            TableString = ""
            While EOF(nFile) = False
                BufString = LineInput(nFile)
                TableString = TableString & BufString & vbNewLine
            End While
            FileClose(nFile)
        End If
        ' TableString starts as Nothing, and Len of Nothing is 0, so a missing or empty file both
        ' fall back to these two entries.
        If Len(TableString) = 0 Then
            TableString = "mg, milligram" & vbNewLine & "mmHg, mm of mercury" & vbNewLine
        End If

        Select Case Index
            Case 0		'読み上げ
                If spkObj Is Nothing Then
                    spkObj = CreateObject("SAPI.SpVoice")
                End If
                ' If CreateObject fails, the error is passed over and spkObj stays Nothing, which
                ' is what this test detects.
                If spkObj Is Nothing Then
                    GMsgBox("OSに読み上げ機能がインストールされていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Else
                    Dim ReadOut As String
                    Dim i, j, k As Integer
                    Dim pWork As String
                    If nMode = 0 Then
                        Dim ReadPage As New MfPageObj
                        ' First pass takes only selected top-level shapes: a fundamental shape
                        ' contributes itself and a group flagged IsGroupFundamental contributes
                        ' its children, in each case only when the caption is non-empty. Clearing
                        ' Operated marks each one as not yet read for the ordering loop.
                        For Each SortWork As MfMake In MfCollection(MfPage)
                            If SortWork.NoParent And SortWork.Selected Then
                                If SortWork.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                    If Len(SortWork.Caption) > 0 Then
                                        ReadPage.Add(SortWork, Nothing, Nothing, Nothing)
                                        SortWork.Operated = False
                                    End If
                                Else
                                    If SortWork.IsGroupFundamental Then
                                        For Each CSortWork As MfMake In SortWork.Children
                                            If Len(CSortWork.Caption) > 0 Then
                                                ReadPage.Add(CSortWork, Nothing, Nothing, Nothing)
                                                CSortWork.Operated = False
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next
                        ' With no selected shape carrying text, the same rules are applied to
                        ' every top-level shape on the page.
                        If ReadPage.Count = 0 Then
                            For Each SortWork As MfMake In MfCollection(MfPage)
                                If SortWork.NoParent Then
                                    If SortWork.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                        If Len(SortWork.Caption) > 0 Then
                                            ReadPage.Add(SortWork, Nothing, Nothing, Nothing)
                                            SortWork.Operated = False
                                        End If
                                    Else
                                        If SortWork.IsGroupFundamental Then
                                            For Each CSortWork As MfMake In SortWork.Children
                                                If Len(CSortWork.Caption) > 0 Then
                                                    ReadPage.Add(CSortWork, Nothing, Nothing, Nothing)
                                                    CSortWork.Operated = False
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        If ReadPage.Count = 0 Then
                            frmMsgBox.SetHtmlHelp("readout")
                            GMsgBox("読み上げコマンドはキャンバス上に配置された基本図形オブジェクト内の文字列を読み上げます。<BR>オブジェクトが選択されているときは、選択オブジェクトの文字列だけを読み上げます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                            Exit Select
                        Else
                            Dim nX, nY As Single
                            Dim nMake As MfMake
                            ' Selection by position: each pass picks the unread shape with the
                            ' smallest MinY, breaking an exact tie by the smaller MinX, then marks
                            ' it read. Shapes at (MinX, MinY) of (50,10), (20,10) and (5,30) are
                            ' read in the order (20,10), (50,10), (5,30). The 1E+33 start value
                            ' exceeds any coordinate, and the loop ends when a pass finds nothing
                            ' unread.
                            Do
                                nY = 1.0E+33
                                nX = 1.0E+33
                                nMake = Nothing
                                For Each SortWork As MfMake In ReadPage
                                    If Not SortWork.Operated Then
                                        If SortWork.MinY < nY Then
                                            nX = SortWork.MinX
                                            nY = SortWork.MinY
                                            nMake = SortWork
                                        ElseIf SortWork.MinY = nY Then
                                            If SortWork.MinX < nX Then
                                                nX = SortWork.MinX
                                                nMake = SortWork
                                            End If
                                        End If
                                    End If
                                Next
                                If nMake Is Nothing Then Exit Do
                                nMake.Operated = True
                                ReadOut = ReadOut & nMake.Caption & vbNewLine
                            Loop
                        End If
                    Else
                        With frmNotePad.TextBox1
                            ' A selection longer than 5 characters is read as is. Otherwise Mid,
                            ' which is 1-based, is given the 0-based SelectionStart, so reading
                            ' starts one character before the caret; under 5 characters falls back
                            ' to the whole text.
                            If .SelectionLength > 5 Then
                                ReadOut = .SelectedText
                            Else
                                ReadOut = Mid(.Text, .SelectionStart)
                                If Len(ReadOut) < 5 Then
                                    ReadOut = .Text
                                End If
                            End If
                        End With
                    End If
                    ' 改行を除去
                    While True
                        ' Each "<BR" tag, with anything up to the next ">", becomes a line break,
                        ' so "a<BR 2>b" gives a, a line break, then b. A tag with no closing ">"
                        ' ends the loop and is left in place.
                        i = InStr(ReadOut, "<BR")
                        If i = 0 Then : Exit While : End If
                        j = InStr(i + 1, ReadOut, ">")
                        If j = 0 Then : Exit While : End If
                        ReadOut = Left(ReadOut, i - 1) & vbNewLine & Mid(ReadOut, j + 1)
                    End While
                    ' These tags are turned into words before the angle-bracket pass below, which
                    ' would otherwise receive them still in tag form.
                    UCaseReplace(ReadOut, "<LT>", " less than ")
                    UCaseReplace(ReadOut, "<LE>", " less than or equal to ")
                    UCaseReplace(ReadOut, "<GT>", " greater than ")
                    UCaseReplace(ReadOut, "<GE>", " greater than or equal to ")
                    UCaseReplace(ReadOut, "<+/->", " plus minus ")
                    UCaseReplace(ReadOut, "<PLUSMN>", " plus minus ")
                    UCaseReplace(ReadOut, "<->", " minus ")

                    UCaseReplace2(ReadOut, "ALPHA")
                    UCaseReplace2(ReadOut, "BETA")
                    UCaseReplace2(ReadOut, "GAMMA")
                    UCaseReplace2(ReadOut, "DELTA")
                    UCaseReplace2(ReadOut, "EPSILON")
                    UCaseReplace2(ReadOut, "ZETA")
                    UCaseReplace2(ReadOut, "ETA")
                    UCaseReplace2(ReadOut, "THETA")
                    UCaseReplace2(ReadOut, "IOTA")
                    UCaseReplace2(ReadOut, "KAPPA")
                    UCaseReplace2(ReadOut, "LAMBDA")
                    UCaseReplace2(ReadOut, "MU")
                    UCaseReplace2(ReadOut, "MICRO")
                    UCaseReplace2(ReadOut, "NU")
                    UCaseReplace2(ReadOut, "XI")
                    UCaseReplace2(ReadOut, "OMICRON")
                    UCaseReplace2(ReadOut, "PI")
                    UCaseReplace2(ReadOut, "RHO")
                    UCaseReplace2(ReadOut, "SIGMA")
                    UCaseReplace2(ReadOut, "TAU")
                    UCaseReplace2(ReadOut, "UPSILON")
                    UCaseReplace2(ReadOut, "PHI")
                    UCaseReplace2(ReadOut, "CHI")
                    UCaseReplace2(ReadOut, "PSI")
                    UCaseReplace2(ReadOut, "OMEGA")
                    SkipParentheses(ReadOut, "<", ">")
                    ' The two menu checks are flipped by actions 5 and 6 and decide whether round
                    ' and square bracket pairs are also passed to SkipParentheses.
                    If frmMain.MenuRead_5.Checked Then
                        SkipParentheses(ReadOut, "(", ")")
                    End If
                    If frmMain.MenuRead_6.Checked Then
                        SkipParentheses(ReadOut, "[", "]")
                    End If

                    ' Each table line is split at its first comma into key and replacement; lines
                    ' without a comma, such as the empty last one, are ignored. A key is replaced
                    ' only when bounded on both sides by a character from sp, so all 19×19 pairs
                    ' are tried. With "mg, milligram", "5 mg." matches " mg." and becomes "5
                    ' milligram.", since the text after the comma keeps its leading space.
                    Dim s() As String = Split(TableString, vbNewLine)
                    Dim sp As String = " ()[]{}.,;:?!+-/*^="
                    Dim sKey, os1, os2, os3 As String
                    ' The appended space gives a key at the very end a right-hand separator; Trim
                    ' below removes it again.
                    ReadOut = ReadOut & " "
                    For i = 0 To UBound(s)
                        j = InStr(s(i), ",")
                        If j > 0 Then
                            sKey = Left(s(i), j - 1)
                            os1 = Mid(s(i), j + 1)
                            For j = 1 To Len(sp)
                                os2 = Mid(sp, j, 1)
                                For k = 1 To Len(sp)
                                    os3 = Mid(sp, k, 1)
                                    ReadOut = Replace(ReadOut, os2 & sKey & os3, os2 & os1 & os3)
                                Next
                            Next
                        End If
                    Next
                    ReadOut = Trim(ReadOut)
                    ' Empty text is reported only in canvas mode; in notepad mode nothing is said
                    ' and nothing is spoken.
                    If Len(ReadOut) = 0 Then
                        If nMode = 0 Then
                            frmMsgBox.SetHtmlHelp("readout")
                            GMsgBox("読み上げ対象オブジェクトがありません。<BR>読み上げコマンドはキャンバス上に配置された基本図形オブジェクト内の文字列を読み上げます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                        End If
                    Else

                        ' With two or more voices, each is made current in turn to read its
                        ' description into a list numbered from 1, and the user picks a number.
                        ' Non-numeric input gives Val 0, so it exits like an out-of-range number,
                        ' without speaking. With a single voice, no prompt is shown.
                        Dim nV As Integer = CInt2(spkObj.GetVoices.Count)
                        If nV > 1 Then
                            For i = 0 To (nV - 1)
                                spkObj.Voice = spkObj.GetVoices.Item(i)
                                pWork = pWork & CStr(i + 1) & ". " & spkObj.Voice.GetDescription & "<BR>"
                            Next
                            ' The numeric-input settings on frmInput apply to this prompt only and
                            ' are switched off before either range check can exit.
                            With frmInput
                                .NumTopMargin = 2
                                .NumBaseIndex = 1
                                .NumCount = nV
                                .IsNumInput = True
                                pWork = Narrow(GInputBox(Nothing, "音声を選択してください。<BR 2>" & pWork, "", sLastVoice, "1", "", False))
                                .IsNumInput = False
                                If Val(pWork) <= 0 Then Exit Sub
                                If Val(pWork) > nV Then Exit Sub
                            End With
                            ' sLastVoice keeps the last accepted choice between calls. It is set
                            ' only after the range checks pass.
                            sLastVoice = pWork
                            spkObj.Voice = spkObj.GetVoices.Item(Val(pWork) - 1)
                        End If

                        ' Flag 1 is the SAPI asynchronous flag, so Speak returns at once and the
                        ' stop action can interrupt while speech runs.
                        spkObj.Speak(ReadOut, 1)
                    End If
                End If
            Case 1		' 停止
                ' RunningState 2 is the SAPI speaking state; skipping up to &H7FFF sentences drops
                ' the rest of the queued text.
                If Val(spkObj.Status.RunningState) = 2 Then
                    spkObj.Skip("Sentence", &H7FFF)
                End If
            Case 3		'読み上げ文字列変換
                CenterAlign(CType(frmInfoText, Form), DLG_VERTPOS.DVP_Center)
                frmInfoText.Text = "読み上げ変換テーブル"
                frmInfoText.TextBox1.Text = TableString
                ' Places the caret at the end of the loaded text.
                frmInfoText.TextBox1.SelectionStart = Len(TableString)
                frmInfoText.ShowDialog()
                Dim nOutFile As Integer = FreeFile()
                ' However the dialog closes, the box text overwrites the file. If the file was
                ' missing, the built-in defaults are written out. A write that fails is reported,
                ' as the edits are otherwise lost.
                Err.Clear()
                FileOpen(nOutFile, WorkPath, OpenMode.Output)
                ' Print, unlike PrintLine, adds no line end, so the file holds exactly the box
                ' text.
                Print(nOutFile, frmInfoText.TextBox1.Text)
                FileClose(nOutFile)
                If Err.Number <> 0 Then GMsgBox("読み上げ変換テーブルを保存できませんでした。<BR>" & WorkPath, MsgBoxStyle.Exclamation, "", Nothing, 0)
            Case 5		'( ) で囲まれている場合は読まない
                With frmMain
                    ' Each toggle flips the main form's menu and copies the state to the notepad
                    ' form, keeping both menus in step; the main form's check is the one read when
                    ' text is read.
                    .MenuRead_5.Checked = Not .MenuRead_5.Checked
                    frmNotePad.MenuRead_5.Checked = .MenuRead_5.Checked
                End With
            Case 6		'[ ] で囲まれている場合は読まない
                With frmMain
                    .MenuRead_6.Checked = Not .MenuRead_6.Checked
                    frmNotePad.MenuRead_6.Checked = .MenuRead_6.Checked
                End With
        End Select
    End Sub

End Module
