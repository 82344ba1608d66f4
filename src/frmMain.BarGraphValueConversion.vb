' Two menu actions for a group of bar graphs, whose children are the individual bars.
' ConvertBargraphSD switches the error type (SD, SDn, SE or CI) of bars computed from source data
' by rewriting field 1 of each bar's comma-separated LoopStr. ConvertBarGraphValue edits bar data
' in one of two ways: bars linked to a table on the page are edited in that table through the
' shared pubRange list; otherwise it builds a grid with one column per bar, ordered top-to-bottom
' then left-to-right, and replaces it from pasted text or a sheet dialog. Changes are preceded by
' SetUndo and followed by UpdateBarGraph, bEditFlag and Redraw. The nBarSheet fields keep the
' sheet dialog's bounds between calls.
Partial Friend Class frmMain
    Inherits Form
#Region "メニューの内容"
    ''' <summary>
    ''' Bounds of the sheet dialog saved after it closes in the normal window state; a width of 0
    ''' means none has been saved yet.
    ''' </summary>
    Private nBarSheetLeft As Integer, nBarSheetTop As Integer, nBarSheetWidth As Integer, nBarSheetHeight As Integer
    ''' <summary>
    ''' LoopStr layout as used here: field 0 is 1 when the bar is computed from source data, field 1
    ''' is the error index (0 SD, 1 SDn, 2 SE, 3 CI), and the data values follow.
    ''' </summary>
    Private Sub ConvertBargraphSD(bgg As MfMake)
        Dim bAnotherMethod As Boolean, bAnotherSD As Boolean
        Dim s() As String, i As Integer, msg As String, snSD As Integer, btn() As String
        If bgg.ChildrenCount = 0 Then Exit Sub
        For Each mt As MfMake In bgg.Children
            ' Only bars whose LoopStr begins with "1," have source data to compute an error from,
            ' so one such bar blocks the whole group.
            If Strings.Left(mt.LoopStr, 2) <> "1," Then '元データのない棒グラフがある場合
                bAnotherMethod = True
                Exit For
            End If
        Next
        If bAnotherMethod Then
            GMsgBox("元データのない棒グラフが含まれています。<BR>元データのない棒グラフでは誤差(SD, SDn, SE)は計算できません。データの編集を行って誤差を入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' The first bar's error index is the reference; any bar that differs sets bAnotherSD.
        s = Split(bgg.Children.First.LoopStr, ",")
        snSD = CInt2(Val(s(1)))
        For Each mt As MfMake In bgg.Children
            s = Split(mt.LoopStr, ",")
            If CInt2(Val(s(1))) <> snSD Then
                bAnotherSD = True
                Exit For
            End If
        Next
        ' A trailing "*" marks one button. The "#" on Cancel gives it a different role, and its
        ' index 4 is rejected below.
        btn = New String() {"SD を適用(&D)", "SDn を適用(&N)", "SE を適用(&E)", "CI を適用(&C)", "キャンセル#"}
        If bAnotherSD Then
            msg = "誤差(SD, SDn, SE, CI)の設定が異なる棒グラフが含まれています。<BR>このまま実行すると、選択した棒グラフすべてに同じ設定が適用されます。"
            ' -1 never equals a returned choice, so with mixed settings even the first button's
            ' setting is applied to every bar.
            snSD = -1
            btn(0) = btn(0) & "*"
        Else
            ' Choose is 1-based, so snSD 0 to 3 maps to SD, SDn, SE, CI.
            msg = "現在の誤差の設定は " & Choose(snSD + 1, "SD", "SDn", "SE", "CI") & " です。"
            btn(snSD) = btn(snSD) & "*"
        End If
        i = ChooseBoxEx("", msg, btn)
        ' Only SD, SDn, SE and CI (0 to 3) are applied, so picking Cancel leaves the graphs as
        ' they are.
        If (i < 0) Or (i > 3) Then Exit Sub
        ' Picking the setting the bars already share changes nothing, so no undo step is recorded.
        If i = snSD Then Exit Sub
        snSD = i
        SetUndo(Nothing)
        For Each mt As MfMake In bgg.Children
            s = Split(mt.LoopStr, ",")
            ' Only the error field is replaced; the data values in fields 2 and later are joined
            ' back unchanged.
            s(1) = snSD
            mt.LoopStr = Join(s, ",")
            UpdateBarGraph(mt)
        Next
        bEditFlag = True
        Redraw(False)
    End Sub

    ''' <summary>
    ''' sGivenData, when not empty, is tab/CRLF text that replaces the values directly; otherwise a
    ''' sheet dialog collects them.
    ''' </summary>
    Private Sub ConvertBarGraphValue(ByVal bgg As MfMake, Optional ByVal sGivenData As String = "")
        Dim bBargraph As Boolean, sLsrc As String, s() As String, sDt() As String, mt As MfMake, _
            buf As MfPageObj, cMax As Integer, r As Integer, c As Integer, imin As Integer, r1 As Integer, c1 As Integer, nCol As Integer, _
            nRow As Integer, n As Integer, idx As Integer(), varr(,) As String, varr2(,) As String, srcTbl As MfMake, _
            intp As Boolean, bAnotherCMethod As Integer, i As Integer, bChange As Boolean, Dt1() As String, _
            bExcludeZeroVal As Boolean, m As Integer
        Const ERRMSG As String = "棒グラフを同時に編集することはできません。<BR>グループ解除して個別に編集してください。"
        i = bgg.ChildrenCount
        If i = 0 Then Exit Sub
        ' The first bar's LinkSource is the reference: every bar must share it, and an empty one
        ' means unlinked.
        sLsrc = bgg.Children.First.LinkSource '基準
        For Each mt In bgg.Children
            If Len(mt.LinkSource) = 0 Then
                bExcludeZeroVal = True
            End If
            ' bBargraph is used here only as a "sources differ" flag. It is False again whenever
            ' execution continues past the check.
            If mt.LinkSource <> sLsrc Then bBargraph = True
        Next
        If bBargraph Then 'リンク関係がバラバラだとNG
            If bExcludeZeroVal Then
                GMsgBox("リンクされていない棒グラフとリンクされた" & ERRMSG, MsgBoxStyle.OkOnly, "", Nothing, 0)
            Else
                GMsgBox("リンク元が異なる" & ERRMSG, MsgBoxStyle.OkOnly, "", Nothing, 0)
            End If
            Exit Sub
        End If
        ' From here bBargraph means "source-data mode" (field 0 nonzero), and m keeps the shared
        ' error index so that ConvertLoopStr can keep it later.
        mt = bgg.Children.First
        If Len(mt.LoopStr) > 0 Then
            s = Split(mt.LoopStr, ",")
            bBargraph = (Val(s(0)) <> 0)
            m = CInt2(Val(s(1)))
        End If

        'ローモードとハイモードが混在していたらNG
        For Each mt In bgg.Children
            ' Code 1 means a mix of direct-value and source-data bars; code 2 means source-data
            ' bars with different error settings.
            If Len(mt.LoopStr) <> 0 Then
                s = Split(mt.LoopStr, ",")
                If (Val(s(0)) <> 0) <> bBargraph Then
                    bAnotherCMethod = 1
                    Exit For
                End If
                If bBargraph Then
                    If Val(s(1)) <> m Then
                        bAnotherCMethod = 2
                        Exit For
                    End If
                End If
            Else
                ' An empty LoopStr counts as direct-value mode, so it conflicts with a source-data
                ' first bar.
                If bBargraph Then
                    bAnotherCMethod = 1
                    Exit For
                End If
            End If

        Next
        If bAnotherCMethod = 1 Then
            GMsgBox("グラフの値を直接入力した棒グラフと、元データからグラフの値を計算した" & ERRMSG, MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        ElseIf bAnotherCMethod = 2 Then
            GMsgBox("誤差(SD, SDn, SE)の設定が異なる" & ERRMSG, MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        '入れる値は、ローモード: 元データ、ハイモード: グラフの値、誤差、有意差マーク、有意差マークの位置

        If Len(sLsrc) > 0 Then 'リンクあり
            srcTbl = FindSourceTable(MfPage, sLsrc)
            If srcTbl IsNot Nothing Then
                '値を編集する元のテーブルが同じページにある場合
                pubRange = New List(Of String)
                ' Each entry is the bar's five "|"-separated LimZ1Str fields followed by its Key
                ' at index 5, for the lookups after EditTable.
                For Each mt In bgg.Children
                    AddRange(mt.LimZ1Str & "|" & mt.Key)
                Next
                HilightTable(srcTbl)
                ' EditTable runs between filling pubRange and reading it back. A bar count that
                ' differs from i afterwards means bars were removed during the edit.
                EditTable(srcTbl, ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0, 0)
                If bgg.ChildrenCount = i Then '棒グラフがすべて残っている場合
                    For r = 0 To pubRange.Count - 1
                        Dt1 = Split(pubRange(r), "|")
                        ' The bar is found again by Key, and its current LimZ1Str|Key is compared
                        ' with the list entry; any difference means the table edit changed it.
                        mt = MfCollection(MfPage)(Dt1(5))
                        If mt IsNot Nothing Then
                            If mt.LimZ1Str & "|" & mt.Key <> pubRange(r) Then
                                bChange = True
                                Exit For
                            End If
                        End If
                    Next
                    If bChange Then
                        SetUndo(Nothing)
                        For r = 0 To pubRange.Count - 1
                            Dt1 = Split(pubRange(r), "|")
                            mt = MfCollection(MfPage)(Dt1(5))
                            If mt IsNot Nothing Then
                                ' Fields 0 to 4 of the entry become the new LimZ1Str; the Key at
                                ' index 5 is left out.
                                mt.LimZ1Str = Dt1(0) & "|" & Dt1(1) & "|" & Dt1(2) & "|" & Dt1(3) & "|" & Dt1(4)
                                UpdateBarGraph(mt)
                            End If
                        Next
                        pubRange = Nothing
                        bEditFlag = True
                        Redraw(False)
                    Else
                        pubRange = Nothing
                    End If
                    Exit Sub
                Else
                    ' Bars were removed during the table edit, so nothing from the list is
                    ' applied.
                    pubRange = Nothing
                    GMsgBox("値のない棒グラフは削除しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            Else
                If GMsgBox("リンク元テーブル（" & sLsrc & "）が同じページ内に存在しません。<BR>リンクを解除してデータを編集します。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> vbOK Then
                    Exit Sub
                End If
                SetUndo(Nothing)
                ' Unlinking clears LimZ1Str and records the undo step now. intp stops a second
                ' SetUndo later, and bChange forces the new values to be written back.
                intp = True
                bChange = True
                For Each mt In bgg.Children
                    mt.LimZ1Str = ""
                Next


            End If
        End If
        If bBargraph Then
            cMax = -1
            For Each mt In bgg.Children
                mt.Operated = False
                s = Split(mt.LoopStr, ",")
                If cMax = -1 Then
                    ' cMax is the highest value-row index over all bars. For example "1,0,3,4,5"
                    ' has UBound 4, so cMax is 2, meaning three value rows.
                    cMax = UBound(s) - 2
                Else
                    r = UBound(s) - 2
                    If r > cMax Then cMax = r
                End If
            Next
        Else
            For Each mt In bgg.Children
                mt.Operated = False
            Next
            ' Direct-value mode always has four rows: value, error, mark, and mark position.
            cMax = 3
        End If
        ReDim varr(cMax, i - 1)
        ReDim idx(i - 1)
        c = 0
        ' Selection sort on position: each pass takes the unprocessed bar with the smallest MinY,
        ' breaking ties by the smallest MinX, so column c follows a top-to-bottom, left-to-right
        ' order.
        Do
            imin = 1000000
            r1 = 1000000
            srcTbl = Nothing
            For Each mt In bgg.Children
                If mt.Operated = False Then
                    If CInt2(mt.MinY) < r1 Then
                        r1 = CInt2(mt.MinY)
                        imin = CInt2(mt.MinX)
                        srcTbl = mt
                    ElseIf CInt2(mt.MinY) = r1 Then
                        If CInt2(mt.MinX) < imin Then
                            imin = CInt2(mt.MinX)
                            srcTbl = mt
                        End If
                    End If
                End If
            Next
            ' Every bar has been placed once no unprocessed bar is left, and c then equals the bar
            ' count.
            If srcTbl Is Nothing Then Exit Do
            With srcTbl
                .Operated = True
                If bBargraph Then
                    s = Split(.LoopStr, ",")
                    For r = 0 To UBound(s) - 2
                        ' Bars with fewer values than cMax leave their lower cells of the column
                        ' empty.
                        varr(r, c) = s(2 + r)
                    Next
                Else
                    varr(0, c) = .BGValue
                    varr(1, c) = .BGStd
                    varr(2, c) = .BGMark
                    varr(3, c) = .BGMarkPos
                End If
            End With
            c = c + 1
        Loop
        If Len(sGivenData) > 0 Then
            sGivenData = RTrimCrLf(sGivenData)
            ' Lines become rows: nCol holds the last row index and nRow the number of columns.
            s = Split(sGivenData, vbCrLf)
            nCol = UBound(s) 'r
            If bBargraph Then
                ' A single line pasted onto a single bar is read as a column: tab-separated fields
                ' become rows.
                If nCol = 0 AndAlso c = 1 Then
                    s = Split(sGivenData, vbTab)
                    nCol = UBound(s)
                End If
            Else
                ' For direct values, a single line with 2 to 4 fields is turned into rows. For
                ' example "5<TAB>0.3" gives s = {"5","0.3"} and nCol 1, and nRow then becomes 1,
                ' so this form works only for one bar.
                If nCol = 0 Then
                    sDt = Split(s(0), vbTab)
                    Select Case UBound(sDt)
                        Case 1
                            ReDim s(1)
                            s(0) = sDt(0)
                            s(1) = sDt(1)
                            nCol = 1
                        Case 2
                            ReDim s(2)
                            s(0) = sDt(0)
                            s(1) = sDt(1)
                            s(2) = sDt(2)
                            nCol = 2
                        Case 3
                            ReDim s(3)
                            s(0) = sDt(0)
                            s(1) = sDt(1)
                            s(2) = sDt(2)
                            s(3) = sDt(3)
                            nCol = 3
                        Case Else
                            GMsgBox("貼り付ける値はグラフの値、誤差、有意差マーク、有意差マークの位置（横幅のパーセント）のうち、2つ以上で指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                            Exit Sub
                    End Select
                End If
                If nCol > 3 Then
                    GMsgBox("行数が過剰です。<BR>貼り付けるときは各行に次のデータを格納してください。<BR>1行目: グラフの値<BR>2行目: 誤差<BR>3行目: 有意差マーク<BR>4行目: 有意差マークの位置（横幅の％）", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            End If
            ' The first line's field count must equal the number of bars.
            sDt = Split(s(0), vbTab)
            nRow = UBound(sDt) + 1 'c PASTEDATA
            If c <> nRow Then
                GMsgBox("クリップボードの列数と選択されている棒グラフの個数が一致しません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            ReDim varr2(nCol, i - 1)
            ' A single bar takes each trimmed row as is, and idx(0) counts the non-empty ones.
            If c = 1 Then '単一選択
                For r = 0 To nCol
                    s(r) = Trim(s(r))
                    If Len(s(r)) > 0 Then idx(0) += 1
                    varr2(r, 0) = s(r)
                Next
            Else
                For r = 0 To nCol
                    sDt = Split(s(r), vbTab)
                    ' A row with fewer than c fields is skipped, so its cells in varr2 remain
                    ' Nothing.
                    If UBound(sDt) >= c - 1 Then
                        For c1 = 0 To c - 1
                            sDt(c1) = Trim(sDt(c1))
                            If Len(sDt(c1)) > 0 Then idx(c1) += 1
                            varr2(r, c1) = sDt(c1)
                        Next
                    End If
                Next
            End If
            ' Pasted data is always written back, even when it equals the current values.
            bChange = True
        Else
            Dim frm As New frmSheet
            With frm
                ' nBarSheetWidth > 0 means an earlier opening saved the bounds; otherwise the sheet uses its
                ' default placement.
                If nBarSheetWidth > 0 Then
                    .StartPosition = FormStartPosition.Manual
                    .SetBounds(nBarSheetLeft, nBarSheetTop, nBarSheetWidth, nBarSheetHeight)
                    .Centered = True
                End If
                ' CenterAlign runs whether or not saved bounds were applied.
                CenterAlign(frm, DLG_VERTPOS.DVP_Center)
                If bBargraph Then
                    .Text = "棒グラフのデータシート"
                Else
                    .Text = "棒グラフの値と誤差"
                End If
                .MenuProcess.Visible = False
                With .XSheet1
                    .TextMode = True
                    If bBargraph = False Then
                        .InfoString = True
                    End If
                    ' Clear is passed the row count (cMax+1) and the column count (one per bar),
                    ' and the grid is then filled from varr.
                    .Clear(cMax + 1, i, False)
                    For c = 0 To i - 1
                        For r = 0 To cMax
                            .CellValue(r, c) = varr(r, c)
                        Next
                    Next
                    If Not bBargraph Then
                        For c = 0 To i - 1
                            .CellInfo(0, c) = "系列" & c + 1 & "のグラフの値"
                            .CellInfo(1, c) = "系列" & c + 1 & "の誤差"
                            .CellInfo(2, c) = "系列" & c + 1 & "の有意差マーク"
                            .CellInfo(3, c) = "系列" & c + 1 & "の有意差マークの位置（棒グラフの幅を100として）"
                        Next
                    End If
                End With
                .pnlInfo.Visible = Not bBargraph
                .MenuModify.Visible = False
                .MenuMark.Visible = Not bBargraph
                .ShowDialog(Me)
                ' Bounds are saved only when the window is not minimized or maximized.
                If .WindowState = FormWindowState.Normal Then
                    nBarSheetLeft = .Left
                    nBarSheetTop = .Top
                    nBarSheetWidth = .Width
                    nBarSheetHeight = .Height
                End If
                With .XSheet1
                    ' Adding or removing rows in the sheet changes RowCount, and a different row
                    ' count alone marks the data as changed.
                    nCol = .RowCount - 1
                    If nCol <> cMax Then bChange = True
                    ReDim varr2(nCol, i - 1)
                    If bBargraph Then
                        For c = 0 To i - 1
                            n = 0
                            For r = 0 To nCol
                                ' sLsrc is reused as a cell buffer. n counts non-blank cells, so
                                ' idx(c) 0 marks a bar left with no data.
                                sLsrc = .CellValue(r, c)
                                If Len(Trim(sLsrc)) > 0 Then
                                    n = n + 1
                                End If
                                varr2(r, c) = sLsrc
                                ' Only rows that existed in the original grid are compared; new
                                ' rows are covered by the row-count check.
                                If r <= cMax Then
                                    If varr2(r, c) <> varr(r, c) Then bChange = True
                                End If
                            Next
                            idx(c) = n
                        Next
                    Else
                        For c = 0 To i - 1
                            For r = 0 To nCol
                                varr2(r, c) = .CellValue(r, c)
                                If r <= cMax Then
                                    If varr2(r, c) <> varr(r, c) Then bChange = True
                                End If
                            Next
                        Next
                    End If
                End With
            End With
            frm.Dispose()
        End If
        ' A single confirmation covers all bars to be deleted. Cancel leaves the bars unchanged.
        If bChange Then
            If bBargraph Then
                For c = 0 To i - 1
                    If idx(c) < 1 Then
                        If GMsgBox("データのない棒グラフは削除されます。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> vbOK Then
                            Exit Sub
                        Else
                            Exit For
                        End If
                    End If
                Next
            Else
                For c = 0 To i - 1
                    If Len(Trim(varr2(0, c))) = 0 Then
                        If GMsgBox("グラフの値のない棒グラフは削除されます。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> vbOK Then
                            Exit Sub
                        Else
                            Exit For
                        End If
                    End If
                Next
            End If
            ' The unlinking path has already recorded the undo step.
            If Not intp Then SetUndo(Nothing)
            For Each mt In bgg.Children
                mt.Operated = False
            Next
            buf = New MfPageObj
            c = 0
            ' The same position order as before is used, so column c of varr2 is written to the
            ' same bar it was read from.
            Do
                imin = 1000000
                r1 = 1000000
                srcTbl = Nothing
                For Each mt In bgg.Children
                    If mt.Operated = False Then
                        If CInt2(mt.MinY) < r1 Then
                            r1 = CInt2(mt.MinY)
                            imin = CInt2(mt.MinX)
                            srcTbl = mt
                        ElseIf CInt2(mt.MinY) = r1 Then
                            If CInt2(mt.MinX) < imin Then
                                imin = CInt2(mt.MinX)
                                srcTbl = mt
                            End If
                        End If
                    End If
                Next
                If srcTbl Is Nothing Then Exit Do
                With srcTbl
                    .Operated = True
                    If bBargraph Then
                        If idx(c) > 0 Then
                            ' The new LoopStr is built from varr2 column c, using nCol+1 rows and
                            ' the error setting m captured earlier.
                            .LoopStr = ConvLoopStr(varr2, nCol + 1, c, m)
                            UpdateBarGraph(srcTbl)
                        Else
                            buf.Add(srcTbl, Nothing, Nothing, Nothing)
                        End If
                    Else

                        If Len(Trim(varr2(0, c))) > 0 Then
                            With srcTbl
                                .BGValue = varr2(0, c)
                                .BGStd = varr2(1, c)
                                ' With only two rows (value and error), the existing mark and mark
                                ' position are kept.
                                If nCol >= 2 Then .BGMark = varr2(2, c)
                                If nCol >= 3 Then .BGMarkPos = varr2(3, c)
                            End With
                            UpdateBarGraph(srcTbl)
                        Else
                            buf.Add(srcTbl, Nothing, Nothing, Nothing)
                        End If
                    End If
                End With
                c = c + 1
            Loop
            ' Deletion is deferred until after the ordering loop, because removing bars while
            ' iterating bgg.Children would disturb it.
            If buf.Count > 0 Then
                For Each mt In buf
                    bgg.DeleteChild(mt)
                    RemoveMfItem(mt, True)
                Next
            End If
            ' An empty group is removed. A group with one bar left is dissolved: the bar is
            ' detached and becomes the active object if the group was.
            If bgg.ChildrenCount = 0 Then
                RemoveMfItem(bgg, False)
                If bgg Is MfActive Then SetMfActive(Nothing, False)
            ElseIf bgg.ChildrenCount = 1 Then
                mt = bgg.Children.First
                bgg.DeleteChild(mt)
                RemoveMfItem(bgg, False)
                If bgg Is MfActive Then SetMfActive(mt, False)
            End If
            Redraw(False)
            bEditFlag = True
        End If
    End Sub

#End Region
End Class
