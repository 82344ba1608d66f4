' Pastes clipboard text into the active figure, choosing the target by what the active object is.
' A tab-separated table of enough size is first offered to MultiplePasteText. Otherwise, function
' objects get their parameters replaced, distribution and bar-graph groups get numeric values, and
' a captioned fundamental object gets its caption replaced. A line group placed on an axis gets
' its vertex data: the text is split into rows on CRLF and columns on tab, and every cell is
' checked with Eval. The row and column counts are then matched against the number of child lines
' and their point counts to pick a layout. Each editing branch calls SetUndo before changing data,
' then sets bEditFlag and calls Redraw, and direction choices can be remembered across calls in
' the shared bNoConfPasteDirection flags and nPasteDirection values.
Imports System.Drawing.Imaging
Imports VB = Microsoft.VisualBasic
Imports System.IO.Compression
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' t is the text to paste; the target comes from MfActive, and nothing happens when no object
    ''' is active.
    ''' </summary>
    Private Sub PasteText(ByVal t As String)
        ' Any runtime error resumes at the following statement, so a failing step does not leave
        ' the method by an exception.
        On Error Resume Next

        If MfActive Is Nothing Then Exit Sub

        Dim Mfk, Mf As MfMake
        Dim t1, t2 As String

        ' m serves only as a container that gathers distribution or bar-graph groups before they
        ' are handed to the paste helpers.
        Dim m As New MfMake
        m.FigType = FigTypeConstants.FIG_GROUP

        Dim clp, nop As Integer
        Dim xmin, xmax, ymin, ymax As Single
        Dim logx, logy As Boolean
        Dim x0, y0, x1, y1 As Single
        Dim clipV() As String
        Dim ii As Integer
        Dim clipVV() As String
        Dim jj, nd1, nd2, arr, arr2 As Integer
        Dim x2(), y2() As Single
        Dim u2 As String
        Dim ii2 As Integer
        Dim rx2(), ry2() As Single

        ' The pattern needs a tab somewhere before a CRLF, so "1<tab>2<CRLF>3<tab>4" matches while
        ' a single line of tab-separated values does not.
        If t Like "*" & vbTab & "*" & vbCrLf & "*" Then
            t1 = Trim(t)
            ' Trim removes spaces only, so trailing CRLF pairs are cut off two characters at a
            ' time; "a<tab>b<CRLF><CRLF>" becomes "a<tab>b".
            Do While t1 Like "*" & vbCrLf
                t1 = RTrim(Microsoft.VisualBasic.Left(t1, Len(t1) - 2))
            Loop
            Dim clipV2() As String = Split(t1, vbCrLf)
            Dim arr1 As Integer = UBound(clipV2) + 1
            If InStr(clipV2(0), vbTab) > 0 Then
                Dim clipV4() As String = Split(clipV2(0), vbTab)
                Dim arr3 As Integer = UBound(clipV4) + 1
                ' Rows come from the line count and columns from the first line, so a 2x3 or 3x2
                ' table qualifies but a 2x2 table does not; when MultiplePasteText returns False,
                ' the normal single-target paste below still runs.
                If (arr1 >= 2 AndAlso arr3 >= 3) OrElse (arr1 >= 3 AndAlso arr3 >= 2) Then
                    If MultiplePasteText(t1, arr1, arr3) Then Exit Sub
                End If
            End If
        End If

        ' Mfi is the object the paste is aimed at; a plain group with one child, or a bargraph or
        ' bunpu group, is replaced by its first child so the checks below see the inner object.
        Dim Mfi As MfMake = MfActive
        With MfActive
            If .FigType = FigTypeConstants.FIG_GROUP Then
                If .FundType = "" Then
                    If .ChildrenCount = 1 Then
                        Mfi = .Children(1)
                    ElseIf .IsGroupOf("bargraph") Then
                        Mfi = .Children(1)
                    ElseIf .IsGroupOf("bunpu") Then
                        Mfi = .Children(1)
                    End If
                End If
            End If
        End With

        ' A function object takes the text as values for its parameters rather than as vertex
        ' data.
        If Mfi.FigType = FigTypeConstants.FIG_FUNC1 OrElse Mfi.FigType = FigTypeConstants.FIG_FUNC2 Then
            ' bNoConfFuncPaste keeps the check state of the notice box; once it is checked, the
            ' notice is not shown again.
            If Not bNoConfFuncPaste Then
                frmMsgBox.SetFeedback()
                GMsgBox("関数オブジェクトのループ前処理に記述した各変数にクリップボードの値を貼り付けて、関数を更新します。<BR 2>前処理に記述がないときは貼り付けできません。<BR 2>関数オブジェクトのコメント欄は削除されます。", vbInformation)
                bNoConfFuncPaste = frmMsgBox.Checked
            End If

            ' clp counts the selected top-level function objects, where a plain group with a
            ' single child counts as that child; clp = 1 tells CanPasteParam and PasteParam
            ' whether exactly one is selected.
            For Each Mf In MfCollection(MfPage)
                If Mf.Selected And Mf.NoParent Then
                    Mfi = Nothing
                    If Mf.FigType = FigTypeConstants.FIG_GROUP Then
                        If Mf.FundType = "" Then
                            If Mf.ChildrenCount = 1 Then Mfi = Mf.Children(1)
                        End If
                    End If
                    If Mfi Is Nothing Then Mfi = Mf
                    If Mfi.FigType = FigTypeConstants.FIG_FUNC1 Or Mfi.FigType = FigTypeConstants.FIG_FUNC2 Then
                        clp = clp + 1
                    End If
                End If
            Next Mf

            If Mfi.CanPasteParam(t, clp = 1) Then
                Dim f = True

                Dim MfUndo1 As New MfPageObj

                ' A second pass collects every selected function object into MfUndo1 and clears f
                ' if any of them cannot take the text, so either all of them are pasted or none
                ' is.
                For Each Mf In MfCollection(MfPage)
                    If Mf.Selected And Mf.NoParent Then
                        Mfi = Nothing
                        If Mf.FigType = FigTypeConstants.FIG_GROUP Then
                            If Mf.FundType = "" Then
                                If Mf.ChildrenCount = 1 Then Mfi = Mf.Children(1)
                            End If
                        End If
                        If Mfi Is Nothing Then Mfi = Mf
                        If Mfi.FigType = FigTypeConstants.FIG_FUNC1 OrElse Mfi.FigType = FigTypeConstants.FIG_FUNC2 Then
                            If Mfi.CanPasteParam(t, clp = 1) Then
                                MfUndo1.Add(Mfi)
                            Else
                                f = False
                            End If
                        End If
                    End If
                Next Mf

                If f Then
                    Dim uMfData As MfMake = Nothing
                    ' SetUndo runs before the first PasteParam call, the same order every editing
                    ' branch below keeps.
                    SetUndo(uMfData)
                    For Each Mfi In MfUndo1
                        Mfi.PasteParam(t, clp = 1)
                    Next Mfi
                    bEditFlag = True
                    Redraw()
                Else
                    ' Reached when the selected function objects do not all accept the text, so
                    ' none of them was changed.
                    GMsgBox("選択された関数オブジェクトの変数の個数が異なるので、一度に貼り付けることができません。", vbExclamation)
                End If
            Else
                GMsgBox("関数オブジェクトに対するテキストの貼り付けは、ループ前処理に記述した各変数への値の貼り付けになります。<BR 2>この関数オブジェクトでは、ループ前処理が記述されていないか、ループ前処理に記述した変数の数と貼り付ける値の個数が一致しません。", vbExclamation)
            End If
            Exit Sub
        ElseIf Mfi.FigType = FigTypeConstants.FIG_GROUP Then
            ' When Mfi came from inside a group, all of its siblings are pasted together;
            ' otherwise every selected top-level object must also be bunpu, or nothing is pasted.
            If Mfi.FundType = "bunpu" Then
                Dim f = True
                If Mfi.HasParent() Then
                    For Each Mf In Mfi.MfParent.Children
                        m.Children.Add(Mf)
                    Next Mf
                Else
                    For Each Mf In MfCollection(MfPage)
                        If Mf.NoParent And Mf.Selected Then
                            If Mf.FundType = "bunpu" Then
                                m.Children.Add(Mf)
                            Else
                                f = False
                                Exit For
                            End If
                        End If
                    Next Mf
                End If

                If f Then
                    ' Text that IsTextNumeric rejects is dropped without a message.
                    If IsTextNumeric(t) Then PasteBunpuGraphValue(m, t)
                End If
                Exit Sub
            ElseIf Mfi.FundType = "bargraph" Then
                Dim f = True
                If Mfi.HasParent() Then
                    For Each Mf In Mfi.MfParent.Children
                        m.Children.Add(Mf)
                    Next Mf
                Else
                    For Each Mf In MfCollection(MfPage)
                        If Mf.NoParent And Mf.Selected Then
                            If Mf.FundType = "bargraph" Then
                                m.Children.Add(Mf)
                            Else
                                f = False
                                Exit For
                            End If
                        End If
                    Next Mf
                End If

                If f Then
                    If IsTextNumeric(t) Then PasteBarGraphValue(m, t)
                End If
                Exit Sub
            End If
        ElseIf Mfi.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            ' A non-table fundamental object with a non-empty caption has the caption replaced by
            ' the clipboard text; one with an empty caption falls through to the line-group check
            ' and leaves there.
            If Mfi.FundType <> "table" Then
                If Len(Mfi.Caption) > 0 Then
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                    Mfi.Caption = Clipboard.GetText
                    bEditFlag = True
                    Redraw()
                    Exit Sub
                End If
            End If
        End If

        ' From here on only a line group is handled, with its child lines as the series.
        If Not MfActive.IsGroupLine Then Exit Sub

        With MfActive
            ' The group's extent is passed to PasteData and PasteDataY together with the axis
            ' limits below.
            xmin = .MinX() : ymin = .MinY()
            xmax = .MaxX() : ymax = .MaxY()
        End With

        ' The group must sit on an axis, whose limit strings are evaluated to numbers and whose
        ' log flags are kept for the mapping.
        Mf = FindAxis(MfActive)
        If Mf Is Nothing Then
            frmMsgBox.SetHtmlHelp("pasteline")
            GMsgBox("直線グループの頂点にクリップボードからデータを貼り付けるには、直線グループが座標軸上に配置されている必要があります。", vbInformation + MsgBoxStyle.MsgBoxHelp)
            Exit Sub
        Else
            With Mf
                x0 = Eval(.LimX1Str).Real : x1 = Eval(.LimX2Str).Real
                y0 = Eval(.LimY1Str).Real : y1 = Eval(.LimY2Str).Real
                logx = .LogX : logy = .LogY
            End With
        End If

        ' Same trailing-CRLF removal as above; text made only of spaces and line breaks ends up
        ' empty and is refused.
        t = Trim(t)
        Do While t Like "*" & vbCrLf
            t = RTrim(Microsoft.VisualBasic.Left(t, Len(t) - 2))
        Loop
        If Len(t) = 0 Then
            frmMsgBox.SetHtmlHelp("pasteline")
            GMsgBox("クリップボードのテキストが空なので、貼り付けできません。", vbCritical Or vbQuestion Or vbMsgBoxHelpButton)
            Exit Sub
        End If

        Dim bx_code As Integer

        ' Validation pass: every cell is evaluated with error display off, and the first bad cell
        ' is reported with its 1-based row and column before returning.
        clipV = Split(t, vbCrLf) : nop = UBound(clipV) + 1
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        For ii = 0 To nop - 1
            clipVV = Split(clipV(ii), vbTab) : nd2 = UBound(clipVV) + 1
            For jj = 0 To nd2 - 1
                Eval(clipVV(jj))
                If EvalError() Then
                    ' The error mode is put back to EEM_DefaultShow before leaving, so it does not
                    ' stay in no-show mode.
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    GMsgBox((ii + 1) & "行" & (jj + 1) & "列<BR>" & clipVV(jj) & "<BR>" & EvalErrorText, vbOKOnly)
                    Exit Sub
                End If
            Next jj
            ' nd1 takes the first row's column count, and any later row with a different count
            ' sets it to 0; "1<tab>2<CRLF>3" gives 2 then 1, so the paste is refused.
            If nd1 = 0 Then
                nd1 = nd2
            ElseIf nd2 <> nd1 Then
                nd1 = 0 : Exit For
            End If
        Next ii
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

        If nd1 = 0 Then
            frmMsgBox.SetHtmlHelp("pasteline")
            GMsgBox("各行の列の数が異なるテキストをデータとして貼り付けることはできません。", vbCritical Or vbQuestion Or vbMsgBoxHelpButton)
            Exit Sub
        End If

        ' ns is the number of child lines, and Mfk, the first child, supplies the point count
        ' (DataCount) that the data size is compared with.
        Dim ns = MfActive.ChildrenCount
        If ns = 0 Then Exit Sub
        Mfk = MfActive.Children(1)

        t1 = "データの行数と列数が同一です。"
        t2 = "列データ（同じ系列のデータが縦に並ぶ）として貼り付け(&C)*|"
        u2 = "行データ（同じ系列のデータが横に並ぶ）として貼り付け(&R)|"

        ' A group holding a single line accepts one row, one column, two columns, two rows, or a
        ' larger table reduced to its first and last series.
        If ns = 1 Then
            ' A single row is taken as Y values only, with X positions left as the line already
            ' has them.
            If nop = 1 Then
                ReDim x2(nd1 - 1)
                clipVV = Split(clipV(0), vbTab)
                For ii = 0 To nd1 - 1
                    x2(ii) = Eval(clipVV(ii)).Real
                Next ii
                ' Equal counts paste directly; with DataCount 5 and three values, the user is
                ' asked and the line is shrunk to 3 points with SetDataCount.
                If nd1 = Mfk.DataCount Then
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                ElseIf (2 <= nd1 And nd1 < Mfk.DataCount) Then
                    If GMsgBox(PasteTextMessage1(Mfk.DataCount, nd1), vbOKCancel) = vbOK Then
                        Dim uMfData As MfMake = Nothing
                        SetUndo(uMfData)
                        Mfk.SetDataCount(nd1)
                    Else
                        Exit Sub
                    End If
                Else
                    ' Extra values are accepted only if CanExtrapolateX allows it; choice 0
                    ' extends X to nd1 points with ExtrapolateX, choice 1 keeps the point count,
                    ' and any other result cancels.
                    If nd1 > Mfk.DataCount Then
                        If Not Mfk.CanExtrapolateX Then
                            GMsgBox("貼り付けるデータ数が過剰です。XYデータの組をコピーして新しく直線オブジェクトを作成する必要があります。", vbInformation)
                            Exit Sub
                        End If
                        bx_code = ChooseBoxEx("貼り付け", PasteTextMessage2(Mfk.DataCount, nd1), "X軸を等間隔に追加(&A)*|頂点数を増やして貼り付けます。", _
                                              "必要な点数だけ使用(&N)|頂点数を変えずに貼り付けます。", "キャンセル#")
                        Select Case bx_code
                            Case 0
                                Dim uMfData As MfMake = Nothing
                                SetUndo(uMfData)
                                Mfk.ExtrapolateX(nd1)
                            Case 1
                                Dim uMfData As MfMake = Nothing
                                SetUndo(uMfData)
                            Case Else
                                Exit Sub
                        End Select
                    Else
                        ' Only a single value is left here, since nd1 is below 2.
                        GMsgBox("クリップボードに1つの値（" & clipVV(0) & "）しか格納されていないので、直線オブジェクトに対して貼り付けはできません。", vbInformation)
                        Exit Sub
                    End If
                End If

                ' PasteDataY gets the group's Y range, the axis Y limits and the Y log flag.
                Mfk.PasteDataY(x2, ymin, ymax, y0, y1, logy)
                bEditFlag = True : Redraw()
            ElseIf nd1 = 1 Then
                ReDim y2(nop - 1)
                For jj = 0 To nop - 1
                    y2(jj) = Eval(clipV(jj)).Real
                Next jj
                If nop = Mfk.DataCount Then
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                ElseIf (2 <= nop And nop < Mfk.DataCount) Then
                    If GMsgBox(PasteTextMessage1(Mfk.DataCount, nop), vbOKCancel) = vbOK Then
                        Dim uMfData As MfMake = Nothing
                        SetUndo(uMfData)
                        Mfk.SetDataCount(nop)
                    Else
                        Exit Sub
                    End If
                ElseIf nop > Mfk.DataCount Then
                    If Not Mfk.CanExtrapolateX Then
                        GMsgBox("貼り付けるデータ数が過剰です。XYデータの組をコピーして新しく直線オブジェクトを作成する必要があります。", vbInformation)
                        Exit Sub
                    End If
                    bx_code = ChooseBoxEx("貼り付け", PasteTextMessage2(Mfk.DataCount, nop), "X軸を等間隔に追加(&A)|頂点数を増やして貼り付けます。*", _
                                          "必要な点数だけ使用(&N)|頂点数を変えずに貼り付けます。", "キャンセル#")
                    Select Case bx_code
                        Case 0
                            Dim uMfData As MfMake = Nothing
                            SetUndo(uMfData)
                            Mfk.ExtrapolateX(nop)
                        Case 1
                            Dim uMfData As MfMake = Nothing
                            SetUndo(uMfData)
                        Case Else
                            Exit Sub
                    End Select
                End If

                Mfk.PasteDataY(y2, ymin, ymax, y0, y1, logy)
                bEditFlag = True : Redraw()
            ElseIf nd1 = 2 And nop > 2 Then
                ReDim rx2(nop - 1)
                ReDim ry2(nop - 1)
                For ii = 0 To nop - 1
                    ii2 = InStr(clipV(ii), vbTab)
                    rx2(ii) = Eval(Microsoft.VisualBasic.Left(clipV(ii), ii2 - 1)).Real
                    ry2(ii) = Eval(Mid(clipV(ii), ii2 + 1)).Real
                Next ii
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                Mfk.PasteData(rx2, ry2, nop, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                bEditFlag = True : Redraw()
            ElseIf nop = 2 And nd1 > 2 Then
                ReDim rx2(nd1 - 1)
                ReDim ry2(nd1 - 1)
                clipVV = Split(clipV(0), vbTab)
                For jj = 0 To nd1 - 1
                    rx2(jj) = Eval(clipVV(jj)).Real
                Next jj
                clipVV = Split(clipV(1), vbTab)
                For jj = 0 To nd1 - 1
                    ry2(jj) = Eval(clipVV(jj)).Real
                Next jj
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                Mfk.PasteData(rx2, ry2, nd1, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                bEditFlag = True : Redraw()
            ElseIf nop = 2 And nd1 = 2 Then
                ' The choice is asked only while bNoConfPasteDirection is unset; after it takes the
                ' dialog's check value, nPasteDirection is reused without asking. Results other than 0
                ' or 1 mean cancel. The same pattern holds for bNoConfPasteDirection2 to
                ' bNoConfPasteDirection5.
                If Not bNoConfPasteDirection Then
                    bx_code = 0
                    nPasteDirection = ChooseBoxExCheck("データの貼り付け", "貼り付けるデータが2行2列です。", "", bx_code, _
                                             t2 & "第1列→Xデータ, 第2列→Yデータ", _
                                             u2 & "第1行→Xデータ, 第2行→Yデータ", "キャンセル#")
                    If nPasteDirection < 0 Or nPasteDirection > 1 Then Exit Sub
                    bNoConfPasteDirection = bx_code
                End If
                ' Choice 0 reads each row as an (X, Y) pair; choice 1 reads the first row as X and
                ' the last row as Y, which for a 2x2 table is the second row.
                If nPasteDirection = 0 Then
                    ReDim rx2(nop - 1), ry2(nop - 1)
                    For ii = 0 To nop - 1
                        clipVV = Split(clipV(ii), vbTab)
                        rx2(ii) = Eval(clipVV(0)).Real
                        ry2(ii) = Eval(clipVV(nd1 - 1)).Real
                    Next ii
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                    Mfk.PasteData(rx2, ry2, nd1, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    bEditFlag = True : Redraw()
                Else
                    ReDim rx2(nd1 - 1), ry2(nd1 - 1)
                    clipVV = Split(clipV(0), vbTab)
                    For ii = 0 To nd1 - 1
                        rx2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    clipVV = Split(clipV(nop - 1), vbTab)
                    For ii = 0 To nd1 - 1
                        ry2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                    Mfk.PasteData(rx2, ry2, nd1, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    bEditFlag = True : Redraw()
                End If
            Else
                ' Reached only with at least three rows and three columns; with choice 0 a 4x3
                ' table gives X from column 1 and Y from column 3, and the middle columns are not
                ' used.
                If Not bNoConfPasteDirection2 Then
                    bx_code = 0
                    nPasteDirection2 = ChooseBoxExCheck("データの貼り付け", "選択されたグループは直線オブジェクトを1つしか含んでいないので、貼り付けるデータの系列数が過剰です。" & vbCrLf & "最初の系列と最後の系列を使ってデータを貼り付けることが可能です。", "", bx_code, _
                                             t2 & "第1列→Xデータ, 最終列→Yデータ", _
                                             u2 & "第1行→Xデータ, 最終行→Yデータ", "キャンセル#")
                    If nPasteDirection2 < 0 Or nPasteDirection2 > 1 Then Exit Sub
                    bNoConfPasteDirection2 = bx_code
                End If
                If nPasteDirection2 = 0 Then
                    ReDim rx2(nop - 1), ry2(nop - 1)
                    For ii = 0 To nop - 1
                        clipVV = Split(clipV(ii), vbTab)
                        rx2(ii) = Eval(clipVV(0)).Real
                        ry2(ii) = Eval(clipVV(nd1 - 1)).Real
                    Next ii
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                    Mfk.PasteData(rx2, ry2, nop, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    bEditFlag = True : Redraw()
                Else
                    ReDim rx2(nd1 - 1), ry2(nd1 - 1)
                    clipVV = Split(clipV(0), vbTab)
                    For ii = 0 To nd1 - 1
                        rx2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    clipVV = Split(clipV(nop - 1), vbTab)
                    For ii = 0 To nd1 - 1
                        ry2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    Dim uMfData As MfMake = Nothing
                    SetUndo(uMfData)
                    Mfk.PasteData(rx2, ry2, nd1, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    bEditFlag = True : Redraw()
                End If
            End If
            Exit Sub
        End If

        ' With several child lines the data shape selects a layout in arr2, and the tests are
        ' checked in order, so the square cases, which ask for a direction, come first; with ns =
        ' 3, a 4x4 table matches the ns + 1 test and asks, while a 5x4 table (five rows, four
        ' columns) falls to layout 3.
        If nd1 = ns And nop = ns And ns = Mfk.DataCount Then
            If Not bNoConfPasteDirection3 Then
                bx_code = 0
                nPasteDirection3 = ChooseBoxExCheck("データの貼り付け", t1, "", bx_code, _
                                         t2 & "列データ→Yデータ", _
                                         u2 & "行データ→Yデータ", "キャンセル#")
                If nPasteDirection3 < 0 Or nPasteDirection3 > 1 Then Exit Sub
                bNoConfPasteDirection3 = bx_code
            End If
            ' Choice 0 (columns) maps to layout 1 and choice 1 (rows) to layout 2; the same offset
            ' pattern gives 3 or 4 and 5 or 6 below.
            arr2 = nPasteDirection3 + 1
        ElseIf nd1 = ns + 1 And nop = ns + 1 Then
            If Not bNoConfPasteDirection4 Then
                bx_code = 0
                nPasteDirection4 = ChooseBoxExCheck("データの貼り付け", t1, "", bx_code, _
                                         t2 & "第1列→Xデータ, 第2列以降→Yデータ", _
                                         u2 & "第1行→Xデータ, 第2行以降→Yデータ", "キャンセル#")
                If nPasteDirection4 < 0 Or nPasteDirection4 > 1 Then Exit Sub
                bNoConfPasteDirection4 = bx_code
            End If
            arr2 = nPasteDirection4 + 3
        ElseIf nd1 = 2 * ns And nop = 2 * ns Then
            If Not bNoConfPasteDirection5 Then
                bx_code = 0
                nPasteDirection5 = ChooseBoxExCheck("データの貼り付け", t1, "", bx_code, _
                                         t2 & "奇数列→Xデータ, 偶数列→Yデータ", _
                                         u2 & "奇数行→Xデータ, 偶数行→Yデータ", "キャンセル#")
                If nPasteDirection5 < 0 Or nPasteDirection5 > 1 Then Exit Sub
                bNoConfPasteDirection5 = bx_code
            End If
            arr2 = nPasteDirection5 + 5
        ElseIf nd1 = ns And nop = Mfk.DataCount Then
            arr2 = 1
        ElseIf nop = ns And nd1 = Mfk.DataCount Then
            arr2 = 2
        ElseIf nd1 = (ns + 1) And nop > 2 Then
            arr2 = 3
        ElseIf nop = ns + 1 And nd1 > 2 Then
            arr2 = 4
        ElseIf nd1 = 2 * ns And nop > 2 Then
            arr2 = 5
        ElseIf nop = 2 * ns And nd1 > 2 Then
            arr2 = 6
        End If

        Select Case arr2
            Case 1
                ' Layout 1: column arr holds the Y values for the arr-th child, taking children in
                ' collection order.
                ReDim x2(nop - 1)
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                arr = 0
                For Each Mf In MfActive.Children
                    For ii = 0 To nop - 1
                        clipVV = Split(clipV(ii), vbTab)
                        x2(ii) = Eval(clipVV(arr)).Real
                    Next ii
                    Mf.PasteDataY(x2, ymin, ymax, y0, y1, logy)
                    arr = arr + 1
                Next Mf
                bEditFlag = True : Redraw()
            Case 2
                ' Layout 2: row arr holds the Y values for the arr-th child.
                ReDim x2(nd1 - 1)
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                arr = 0
                For Each Mf In MfActive.Children
                    clipVV = Split(clipV(arr), vbTab)
                    For ii = 0 To nd1 - 1
                        x2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    Mf.PasteDataY(x2, ymin, ymax, y0, y1, logy)
                    arr = arr + 1
                Next Mf
                bEditFlag = True : Redraw()
            Case 3
                ' Layout 3: column 0 is the shared X for every child, and column arr, starting at
                ' 1, gives each child's Y.
                ReDim rx2(nop - 1), ry2(nop - 1)
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                arr = 1
                For Each Mf In MfActive.Children
                    For ii = 0 To nop - 1
                        clipVV = Split(clipV(ii), vbTab)
                        rx2(ii) = Eval(clipVV(0)).Real
                        ry2(ii) = Eval(clipVV(arr)).Real
                    Next ii
                    Mf.PasteData(rx2, ry2, nop, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    arr = arr + 1
                Next Mf
                bEditFlag = True : Redraw()
            Case 4
                ' Layout 4: the first row is read once as the shared X, and row arr, starting at
                ' 1, gives each child's Y.
                ReDim rx2(nd1 - 1), ry2(nd1 - 1)
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                arr = 1
                For Each Mf In MfActive.Children
                    If arr = 1 Then
                        clipVV = Split(clipV(0), vbTab)
                        For ii = 0 To nd1 - 1
                            rx2(ii) = Eval(clipVV(ii)).Real
                        Next ii
                    End If
                    clipVV = Split(clipV(arr), vbTab)
                    For ii = 0 To nd1 - 1
                        ry2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    Mf.PasteData(rx2, ry2, nd1, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    arr = arr + 1
                Next Mf
                bEditFlag = True : Redraw()
            Case 5
                ' Layout 5: child k takes X from column 2k and Y from column 2k+1 (0-based), so
                ' with two children the columns are X1, Y1, X2, Y2.
                ReDim rx2(nop - 1), ry2(nop - 1)
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                arr = 0
                For Each Mf In MfActive.Children
                    For ii = 0 To nop - 1
                        clipVV = Split(clipV(ii), vbTab)
                        rx2(ii) = Eval(clipVV(arr)).Real
                        ry2(ii) = Eval(clipVV(arr + 1)).Real
                    Next ii
                    Mf.PasteData(rx2, ry2, nop, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    arr = arr + 2
                Next Mf
                bEditFlag = True : Redraw()
            Case 6
                ' Layout 6: child k takes X from row 2k and Y from row 2k+1 (0-based).
                ReDim rx2(nd1 - 1), ry2(nd1 - 1)
                Dim uMfData As MfMake = Nothing
                SetUndo(uMfData)
                arr = 0
                For Each Mf In MfActive.Children
                    clipVV = Split(clipV(arr), vbTab)
                    For ii = 0 To nd1 - 1
                        rx2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    clipVV = Split(clipV(arr + 1), vbTab)
                    For ii = 0 To nd1 - 1
                        ry2(ii) = Eval(clipVV(ii)).Real
                    Next ii
                    Mf.PasteData(rx2, ry2, nd1, xmin, ymin, xmax, ymax, x0, y0, x1, y1, logx, logy)
                    arr = arr + 2
                Next Mf
                bEditFlag = True : Redraw()
            ' The message shows the series count, column count and row count so the user can see
            ' why no layout fit.
            Case Else
                frmMsgBox.SetHtmlHelp("pasteline")
                GMsgBox("グループ内の系列数:<LTEXT 20>" & ns & _
                        "<BR 2>データの列数:<LTEXT 20>" & nd1 & _
                        "<BR>データの行数:<LTEXT 20>" & nop & _
                        "<BR 2>この組み合わせでデータを貼り付けることはできません。", vbCritical Or vbQuestion Or vbMsgBoxHelpButton)
        End Select
    End Sub

End Class
