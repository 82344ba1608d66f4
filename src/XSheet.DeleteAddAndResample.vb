' Restructures the sheet's grid by transposing it, cropping it to the selection, deleting selected
' rows or columns, rescaling columns, shrinking the row set (by averaging, pattern skipping, value
' matching or a row range), committing an open edit, and appending rows or columns. The cell
' arrays are indexed (column, row) and must keep the extents given by nColCount and nRowCount, and
' the methods here that resize them update the counts afterwards. bTextMode and bTableMode decide
' which arrays are live. Row-reducing methods move kept rows upward in place without overwriting a
' row still to be read, then assign RowCount.
Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl




    ''' <summary>
    ''' Transposes the sheet in numeric mode only, so text-mode data is left untouched. Rows become
    ''' columns, and the counts, first visible row and column, selection fields and scroll bar
    ''' positions are swapped to follow.
    ''' </summary>
    Public Sub SwapRowCol()
        If bTextMode Then Exit Sub

        Dim i As Integer
        Dim j As Integer
        Dim dw(,) As Single
        Dim dx(,) As Short
        ' dw and dx are sized (old rows, old columns), which is the (column, row) shape of the
        ' transposed sheet. For a 2-column, 3-row sheet, old cell (col 1, row 2) is written to
        ' dw(2, 1), which becomes new column 2, row 1.
        ReDim dw(nRowCount - 1, nColCount - 1)
        ReDim dx(nRowCount - 1, nColCount - 1)
        For i = 0 To nColCount - 1
            For j = 0 To nRowCount - 1
                dw(j, i) = dv(i, j)
                dx(j, i) = de(i, j)
            Next j
        Next i
        ' dv and de are reallocated to the new shape and filled by a raw block copy. A rectangular
        ' .NET array is one contiguous block, so copying its bytes keeps the element layout of dw
        ' and dx.
        ReDim dv(nRowCount - 1, nColCount - 1)
        ReDim de(nRowCount - 1, nColCount - 1)
        ' The byte counts are element count times element size, 4 bytes per Single and 2 per
        ' Short. They are computed before the counts are swapped, but the product is the same
        ' either way.
        RtlMoveMemorySS(dv(0, 0), dw(0, 0), nRowCount * nColCount * 4)
        RtlMoveMemoryHH(de(0, 0), dx(0, 0), nRowCount * nColCount * 2)

        'swap nSelX<->nSelY, nSelStartX<->nSelStartY, nSelEndX<->nSelEndY
        lswap(nRowCount, nColCount)
        ' The first visible row and column are swapped too, so the view keeps showing the same
        ' data after the transpose.
        lswap(nRowTop, nColLeft)

        lswap(nSelX, nSelY)
        lswap(nSelStartX, nSelStartY)
        lswap(nSelEndX, nSelEndY)

        'スクロールバーの更新
        Dim hwnd As Integer
        Dim scr As SCROLLINFO
        Dim i_swap As Integer
        Dim cnt As Integer
        '行数設定
        hwnd = Me.Handle.ToInt32
        ' cbSize must hold the structure size before GetScrollInfo will fill it.
        scr.cbSize = Len(scr)
        scr.fMask = 13
        GetScrollInfo(hwnd, SB_HORZ, scr)
        i_swap = scr.nPos 'temporary save current scroll bar pos
        ' The vertical query overwrites scr, so the fields not reset below are carried from the
        ' vertical bar into both SetScrollInfo calls.
        GetScrollInfo(hwnd, SB_VERT, scr)
        cnt = scr.nPos 'temporary save current scroll bar pos
        '左右スクロールバー
        scr.nMin = 0 : scr.nMax = nColCount : scr.nPos = cnt
        ' Positions cross over, so the horizontal bar takes the old vertical position and the
        ' vertical bar takes the old horizontal one, matching the swap of rows and columns.
        SetScrollInfo(hwnd, SB_HORZ, scr, 1)
        '上下スクロールバー
        scr.nMin = 0 : scr.nMax = nRowCount : scr.nPos = i_swap
        SetScrollInfo(hwnd, SB_VERT, scr, 1)

        'View更新
        UpdateSheet()
    End Sub

    '範囲選択を行と列で切り取り
    Public Sub LeaveSelect()


        ' Crops the numeric sheet to the selection rectangle: cells outside it are discarded and
        ' the selected block becomes the whole sheet, starting at (0, 0). GetRange is read as
        ' left, top, right, bottom with inclusive bounds. A selection of columns 2..4 and rows
        ' 5..9 therefore gives m = 2, l = 4 and a new sheet of 3 columns by 5 rows.
        If bTextMode Then Exit Sub

        Dim lLeft As Integer
        Dim lRight As Integer
        Dim lTop As Integer
        Dim lBottom As Integer

        'Get Range
        GetRange(lLeft, lTop, lRight, lBottom, False)

        Dim l As Integer
        Dim m As Integer
        m = lRight - lLeft
        l = lBottom - lTop

        '行と列をコピーするための一時変数宣言
        Dim dv_(,) As Single
        Dim de_(,) As Short
        Dim j As Integer
        Dim i As Integer

        ReDim dv_(m, l)
        ReDim de_(m, l)

        'コピー用変数に元の内容をコピー
        For j = 0 To l
            For i = 0 To m
                dv_(i, j) = dv(lLeft + i, lTop + j)
                de_(i, j) = de(lLeft + i, lTop + j)
            Next i
        Next j

        'もともとを一度消去
        ReDim dv(m, l)
        ReDim de(m, l)

        ' The counts are set before the block copy because its byte lengths are computed from
        ' them. They must match the (m, l) extents just allocated.
        nColCount = m + 1
        nRowCount = l + 1
        RtlMoveMemorySS(dv(0, 0), dv_(0, 0), nRowCount * nColCount * 4)
        RtlMoveMemoryHH(de(0, 0), de_(0, 0), nRowCount * nColCount * 2)

        '選択範囲を最初の状態にする
        nSelStartX = 0
        ' The selection and the current cell are reset to the origin because their old coordinates
        ' may lie outside the smaller sheet.
        nSelStartY = 0
        nSelEndX = 0
        nSelEndY = 0
        nSelX = 0
        nSelY = 0

        'スクロールバーの更新
        SetScrolls()

        'View更新
        UpdateSheet()

        'イベント発生
        RaiseEvent RowColCountChange(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Deletes every row touched by the selection, across all columns. When the selection runs from
    ''' the first row to the last one, it shows a warning and returns instead. Any exception from
    ''' the delete is swallowed, and nDeleteMode is put back to 0 afterwards.
    ''' </summary>
    Public Sub DeleteRows()

        Dim nColLeftTmp As Integer
        Dim nColRightTmp As Integer
        Dim nRowTopTmp As Integer
        Dim nRowBottomTmp As Integer

        Try
            '選択範囲を取得
            GetRange(nColLeftTmp, nRowTopTmp, nColRightTmp, nRowBottomTmp, False)

            'エラーチェック
            If nRowTopTmp = 0 AndAlso nRowBottomTmp = nRowCount - 1 Then
                GMsgBox("行をすべて削除することはできません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If

            '削除指定
            SetRange(nRowTopTmp, nRowBottomTmp, 0, nColCount - 1)
            ' SetRange takes top, bottom, left, right, unlike the left, top, right, bottom order
            ' of GetRange. nDeleteMode = 1 is set just before Delete(False) and cleared after the
            ' Try block, even when Delete throws.
            nDeleteMode = 1

            Delete(False)
        Catch ex As Exception
        End Try

        nDeleteMode = 0


    End Sub

    ''' <summary>
    ''' Deletes the single row jRowIndex across all columns, using the same SetRange, nDeleteMode
    ''' and Delete(False) sequence as DeleteRows.
    ''' </summary>
    Public Sub DeleteRow(ByVal jRowIndex As Integer)
        Try
            SetRange(jRowIndex, jRowIndex, 0, nColCount - 1)
            nDeleteMode = 1

            Delete(False)
        Catch ex As Exception
        End Try

        nDeleteMode = 0
    End Sub

    ''' <summary>
    ''' Column counterpart of DeleteRows. It deletes every column touched by the selection over all
    ''' rows, warns and returns when the selection spans from column 0 to the last column, and
    ''' resets nDeleteMode to 0 after the attempt.
    ''' </summary>
    Public Sub DeleteCols()

        Dim nColLeftTmp As Integer
        Dim nColRightTmp As Integer
        Dim nRowTopTmp As Integer
        Dim nRowBottomTmp As Integer

        Try
            '選択範囲の取得
            GetRange(nColLeftTmp, nRowTopTmp, nColRightTmp, nRowBottomTmp, False)

            'エラー処理
            If nColLeftTmp = 0 AndAlso nColRightTmp = nColCount - 1 Then
                GMsgBox("列をすべて削除することはできません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If

            '削除指定
            SetRange(0, nRowCount - 1, nColLeftTmp, nColRightTmp)
            nDeleteMode = 1

            Delete(False)
        Catch ex As Exception
        End Try

        nDeleteMode = 0


    End Sub

    ''' <summary>
    ''' Reports which whole-axis deletions the selection would block: it adds 2 when the selection
    ''' spans every column and 1 when it spans every row. A full-sheet selection gives 3, a
    ''' full-width band of rows gives 2 (DeleteCols would refuse), a full-height band of columns
    ''' gives 1, and 0 means neither check fires.
    ''' </summary>
    Public Function CanDeleteColRow() As Integer
        Dim i As Integer

        Dim nColLeftTmp As Integer
        Dim nColRightTmp As Integer
        Dim nRowTopTmp As Integer
        Dim nRowBottomTmp As Integer

        '選択範囲の取得
        GetRange(nColLeftTmp, nRowTopTmp, nColRightTmp, nRowBottomTmp, False)

        'エラーチェック
        If nColLeftTmp = 0 And nColRightTmp = nColCount - 1 Then
            i = 2
        End If

        If nRowTopTmp = 0 And nRowBottomTmp = nRowCount - 1 Then
            i = i + 1
        End If

        CanDeleteColRow = i
    End Function

    '校正
    Public Sub Calibrate(ByRef cal_a() As Single, ByRef cal_b() As Single)
        ' Applies cal_a(j) * x + cal_b(j) to every cell of column j in dv. With cal_a(0) = 2 and
        ' cal_b(0) = 1, a value of 3 in column 0 becomes 7. Both arrays need at least nColCount
        ' entries, or the method returns with no change and no message. On an error it restores
        ' the saved cursor and shows Err.Description.
        On Error GoTo Errcal

        If UBound(cal_a) < nColCount - 1 OrElse UBound(cal_b) < nColCount - 1 Then
            Exit Sub
        End If

        Dim i As Integer
        Dim j As Integer

        Dim cc As Cursor

        cc = Cursor
        Cursor = Cursors.WaitCursor

        For i = 0 To nRowCount - 1
            For j = 0 To nColCount - 1
                ' Only dv is changed and de is not consulted, so each stored value is transformed
                ' whatever its cell state.
                dv(j, i) = cal_a(j) * dv(j, i) + cal_b(j)
            Next j
        Next i

        'View更新
        UpdateSheet()

        Cursor = cc

        Exit Sub
Errcal:
        Cursor = cc
        GMsgBox(Err.Description, MsgBoxStyle.OkOnly, "", Nothing, 0)
    End Sub

    '数を減らすRESAMPLE処理
    Public Sub Resample(ByVal r As Integer)
        ' Shrinks the sheet by averaging each block of r consecutive rows into one row, column by
        ' column. r must lie between 2 and nRowCount, otherwise nothing happens. Blank cells are
        ' left out of the mean, and a block with no non-blank cell in a column produces a blank
        ' cell.
        On Error GoTo E0

        '記録件数が１件以下の時は処理しない
        If r <= 1 Or r > nRowCount Then Exit Sub

        Dim iRow As Integer
        Dim iLine As Integer
        Dim i As Integer
        Dim j As Integer
        Dim myStart As Integer
        Dim tmp As Double
        Dim Cnt As Integer

        Dim cc As Cursor = Cursor
        Cursor = Cursors.WaitCursor

        ' Only whole blocks are kept. With 10 rows and r = 3, iRow = 3: rows 0-2, 3-5 and 6-8
        ' become rows 0, 1 and 2, and row 9 is dropped.
        iRow = CInt(Int(CDbl(nRowCount) / r))

        '書き直し
        For i = 0 To iRow - 1
            For j = 0 To nColCount - 1
                tmp = 0
                Cnt = 0
                For iLine = 0 To r - 1
                    If de(j, myStart + iLine) = CellState.EMPTY_U Then Continue For
                    ' In text mode the cell is evaluated with CellEval and converted by Val, so a
                    ' result Val cannot parse counts as 0 but still adds to Cnt.
                    tmp += If(bTextMode, Val(CellEval(dt(j, myStart + iLine), j, myStart + iLine, 0)), dv(j, myStart + iLine))
                    Cnt += 1
                Next iLine
                ' Writing row i in place is safe because block i starts at row i * r, which is
                ' never above row i. Later blocks are therefore still intact when they are read.
                If Cnt <> 0 Then
                    de(j, i) = CellState.NORMAL
                    ' Text mode stores the mean as the string form of a Single, so the stored text
                    ' has Single precision.
                    If bTextMode Then dt(j, i) = CStr(CSng(tmp / Cnt)) Else dv(j, i) = tmp / Cnt
                Else
                    de(j, i) = CellState.EMPTY_U
                    If bTextMode Then dt(j, i) = Nothing Else dv(j, i) = 0
                End If
            Next j
            ' myStart starts at 0 by default and advances by r, so it points at the first row of
            ' the next block.
            myStart = myStart + r
        Next i

        RowCount = iRow

        Cursor = cc

        Exit Sub
E0:
        Cursor = cc
        GMsgBox(Err.Description, MsgBoxStyle.OkOnly, "", Nothing, 0)

    End Sub

    '数を削減するCULL処理
    Public Sub Cull(ByVal s As String)
        ' Thins rows with a repeating keep/skip pattern of comma-separated expressions. A positive
        ' n keeps the next n rows, a negative n skips |n| rows, and the pattern repeats until the
        ' rows run out. "2,-3" on 10 rows keeps rows 0, 1, 5 and 6 and sets RowCount to 4. A
        ' single value with no comma returns without changes.
        On Error GoTo ErrCull


        Dim cc As Cursor
        cc = Cursor
        Cursor = Cursors.WaitCursor

        Dim iLoc As Integer
        Dim nArgCount As Integer

        Dim iPos As Integer
        Dim j As Integer
        Dim nArgs() As Integer

        Dim nObjCount As Integer
        Dim iDispCnt As Integer

        Dim nNotObjCount As Integer
        Dim iLoc2 As Integer

        'カンマの個数 + 1
        iPos = 0
        ' Counts the commas to size nArgs; nArgCount ends as the comma count + 1, for example 3
        ' for "2,-3,1".
        Do
            iPos = InStr(iPos + 1, s, ",")
            If iPos = 0 Then Exit Do
            nArgCount += 1
        Loop
        nArgCount += 1
        If nArgCount = 1 Then  '1の時は処理の必要なし
            Cursor = cc
            Exit Sub
        End If

        ReDim nArgs(nArgCount - 1)

        'カンマで区切る
        j = 0
        ' Splits on commas from the left, passes each piece through Eval and rounds its Real part
        ' with CInt, which rounds halves to even. nObjCount sums the absolute values so an
        ' all-zero pattern can be detected.
        Do
            iPos = InStr(s, ",")
            If iPos = 0 Then
                nArgs(j) = CInt(Eval(s).Real)
                nObjCount += Math.Abs(nArgs(j)) '最大のオブジェクト数
                Exit Do
            End If
            nArgs(j) = CInt(Eval(Strings.Left(s, iPos - 1)).Real)
            nObjCount += Math.Abs(nArgs(j))
            s = Mid$(s, iPos + 1)
            j = j + 1
        Loop

        ' An all-zero pattern would never advance nNotObjCount, so the loop below would never end;
        ' such a pattern is rejected here.
        If nObjCount = 0 Then
            Cursor = cc
            Exit Sub
        End If

        iDispCnt = 0
        nNotObjCount = 0
        iLoc = 0
        Do

            ' nNotObjCount is the next source row and iDispCnt the next destination row. iDispCnt
            ' never exceeds nNotObjCount, so copying down in place never overwrites rows still to
            ' be read.
            If nArgs(iLoc) > 0 Then '表示する個数が１以上の時
                'nArgs(iLoc)分表示する
                For iLoc2 = 1 To nArgs(iLoc)
                    'ひとつずらしコピー
                    For j = 0 To nColCount - 1
                        CopyCellDown(j, nNotObjCount, iDispCnt)
                    Next j
                    nNotObjCount += 1
                    iDispCnt += 1
                    ' Stops mid-run when the source passes the last row, so a keep count longer
                    ' than the remaining rows is cut short.
                    If nNotObjCount >= nRowCount Then Exit For
                Next iLoc2
            Else    '消す個数が１以上の時
                '消す個数分読み飛ばす
                nNotObjCount = nNotObjCount - nArgs(iLoc)
            End If
            If nNotObjCount >= nRowCount Then Exit Do

            ' The pattern wraps with Mod, so "2,-3" is applied as 2, -3, 2, -3, ... until the rows
            ' are used up.
            iLoc = (iLoc + 1) Mod nArgCount
        Loop

        RowCount = iDispCnt

        Cursor = cc

        Exit Sub
ErrCull:
        Cursor = cc
        GMsgBox(Err.Description, MsgBoxStyle.OkOnly, "", Nothing, 0)

    End Sub

    '指定された値の時の行を抽出する
    Public Function Extract(ByVal s As String) As String
        ' Keeps only the rows whose value in column nSelEndX matches one of a set of targets. s is
        ' a list "v1,v2,...", a range "start:end" with step 1, or "start:step:end"; each part goes
        ' through Eval and its Real part is used. Returns "" on success or a message text for an
        ' invalid range. On a run-time error it shows Err.Description and returns Nothing.
        On Error GoTo ErrExtract

        Dim i As Integer
        Dim j As Integer
        Dim iPos As Integer
        Dim ValueCnt As Integer

        Dim dStart As Double
        Dim dEnd As Double
        Dim dDiff As Double
        Dim dValue As Double

        Dim dTest As Double
        Dim dDiffTmp As Double
        Dim nRec As Integer
        Dim Cc As Cursor

        Cc = Cursor
        Cursor = Cursors.WaitCursor

        Dim a() As Double
        If InStr(s, ":") > 0 Then
            iPos = InStr(s, ":")
            dStart = Eval(Strings.Left(s, iPos - 1)).Real
            s = Mid$(s, iPos + 1)

            ' With two colons the middle part is the step, so "0:0.5:2" means start 0, step 0.5,
            ' end 2.
            iPos = InStr(s, ":")
            If iPos = 0 Then
                dEnd = Eval(s).Real
                dDiff = 1
            Else
                dDiff = Eval(Strings.Left(s, iPos - 1)).Real
                dEnd = Eval(Mid$(s, iPos + 1)).Real
            End If

            ' A zero step, a step pointing away from the end value, or a start equal to the end is
            ' rejected with a message before any looping.
            If dDiff = 0 Then
                Extract = "増分が0の指定はできません。"
                Cursor = Cc
                Exit Function
            End If

            If dStart < dEnd And dDiff < 0 Then
                Extract = "初期値よりも終了値が大きいときは、増分は正の値でなければなりません。"
                Cursor = Cc
                Exit Function
            ElseIf dStart > dEnd And dDiff > 0 Then
                Extract = "初期値よりも終了値が小さいときは、増分は負の値でなければなりません。"
                Cursor = Cc
                Exit Function
            ElseIf dStart = dEnd Then
                Extract = "初期値と終了値が同じ指定はできません。"
                Cursor = Cc
                Exit Function
            End If

            ValueCnt = 0
            ' The range is walked twice, once to count and once to fill, with identical bounds so
            ' both passes give the same count. "0:0.5:2" yields 0, 0.5, 1, 1.5 and 2.
            For dValue = dStart To dEnd Step dDiff
                ValueCnt = ValueCnt + 1
            Next dValue
            ReDim a(ValueCnt - 1)
            ValueCnt = 0
            For dValue = dStart To dEnd Step dDiff
                a(ValueCnt) = dValue
                ValueCnt = ValueCnt + 1
            Next dValue
        Else
            ' In the list form the values are the comma count + 1, parsed left to right as in
            ' Cull.
            ValueCnt = 0
            iPos = 0
            Do
                iPos = InStr(iPos + 1, s, ",")
                If iPos = 0 Then Exit Do
                ValueCnt = ValueCnt + 1
            Loop
            ValueCnt = ValueCnt + 1
            ReDim a(ValueCnt - 1)
            j = 0
            Do
                iPos = InStr(s, ",")
                If iPos = 0 Then
                    a(j) = Eval(s).Real
                    Exit Do
                End If
                a(j) = Eval(Strings.Left(s, iPos - 1)).Real
                s = Mid$(s, iPos + 1)
                j = j + 1
            Loop
        End If

        '一致する行のフラグの作成
        Dim f() As Boolean
        ' f marks the rows to keep. A row is marked when its value equals the nearest existing
        ' value for any target.
        ReDim f(nRowCount - 1)
        For i = 0 To ValueCnt - 1

            '初期化
            dDiffTmp = 1 * 10 ^ 33

            '最小のものを見つける
            For j = 0 To nRowCount - 1
                ' Finds the non-blank row with the smallest absolute difference from a(i). The
                ' value 1e33 serves as the starting minimum, and the strict < keeps the lowest
                ' such row on ties.
                If de(nSelEndX, j) <> CellState.EMPTY_U Then
                    dTest = Math.Abs(dv(nSelEndX, j) - a(i))
                    If dTest < dDiffTmp Then
                        dDiffTmp = dTest
                        nRec = j
                    End If
                End If
            Next j

            '同じ値のもの
            For j = 0 To nRowCount - 1
                ' Every non-blank row holding exactly the nearest value is marked. For values 1,
                ' 2, 2, 5 and target 1.8, rows 1 and 2 are both kept. If the column has no
                ' non-blank cell, nothing is marked.
                If de(nSelEndX, j) <> CellState.EMPTY_U Then
                    If dv(nSelEndX, j) = dv(nSelEndX, nRec) Then
                        f(j) = True
                    End If
                End If
            Next j

        Next i

        '行のシフト
        Dim nColShift As Integer
        ' nColShift counts the kept rows and is their destination index. Marked rows move up in
        ' their original order, and the rows after them are then blanked in de and dv.
        nColShift = 0
        For i = 0 To nRowCount - 1
            If f(i) Then
                For j = 0 To nColCount - 1
                    de(j, nColShift) = de(j, i)
                    dv(j, nColShift) = dv(j, i)
                Next j
                nColShift = nColShift + 1
            End If
        Next i
        For i = nColShift To nRowCount - 1
            For j = 0 To nColCount - 1
                de(j, i) = CellState.EMPTY_U
                dv(j, i) = 0
            Next j
        Next i

        RowCount = nColShift

        Cursor = Cc

        Return ""
ErrExtract:
        Cursor = Cc
        GMsgBox(Err.Description, MsgBoxStyle.OkOnly, "", Nothing, 0)

    End Function

    ' Copies cell (c, src) onto (c, dst) with every array of the sheet's mode: the value in numeric
    ' mode, the text and alignment in text mode, and the styles too in worksheet (table) mode.
    Private Sub CopyCellDown(ByVal c As Integer, ByVal src As Integer, ByVal dst As Integer)
        de(c, dst) = de(c, src)
        ' In a single-line If every statement after Then is conditional, so Exit Sub runs only in
        ' numeric mode. Text mode falls through to copy dt and dAlign.
        If Not bTextMode Then dv(c, dst) = dv(c, src) : Exit Sub
        dt(c, dst) = dt(c, src) : dAlign(c, dst) = dAlign(c, src)
        ' For the same reason, all four style copies on this line happen only when bTableMode is
        ' True.
        If bTableMode Then dBold(c, dst) = dBold(c, src) : dItalic(c, dst) = dItalic(c, src) : dColor(c, dst) = dColor(c, src) : dFormat(c, dst) = dFormat(c, src)
    End Sub

    '選択範囲のみ表示する
    Public Sub SelData(ByVal s As String)
        ' Keeps rows iStart through iEnd (1-based, inclusive), moves them to the top and blanks
        ' everything after them. s is "start,end", or a single "start" that runs to the last row.
        ' "3,5" on 10 rows moves rows 2-4 (0-based) to 0-2, blanks rows 3-9 and sets RowCount to
        ' 3.
        On Error GoTo SelErr

        Dim iStart As Integer
        Dim iEnd As Integer

        Dim cc As Cursor
        Dim iLine As Integer
        Dim Col As Integer
        Dim i As Integer

        Dim temp As Integer

        temp = InStr(s, ",")
        If temp > 0 Then
            iStart = CInt(Eval(Strings.Left(s, temp - 1)).Real)
            iEnd = CInt(Eval(Mid$(s, temp + 1)).Real)
        Else
            iStart = CInt(Eval(s).Real)
            iEnd = nRowCount
        End If

        ' Invalid bounds return silently before the cursor is changed, so this path needs no
        ' restore.
        If iStart < 1 Or iEnd < 1 Or iEnd < iStart Or iEnd > nRowCount Then Exit Sub

        cc = Cursor
        Cursor = Cursors.WaitCursor

        '書き直し
        For iLine = 0 To iEnd - iStart
            For Col = 0 To nColCount - 1
                CopyCellDown(Col, iLine + iStart - 1, iLine)
            Next Col
        Next iLine
        ' After the For loop, iLine is one past its end value, iEnd - iStart + 1, which is the
        ' first row to blank. Blanking resets de and either dt or dv; other text-mode arrays keep
        ' their contents.
        For Col = 0 To nColCount - 1
            For i = iLine To nRowCount - 1
                de(Col, i) = CellState.EMPTY_U
                If bTextMode Then dt(Col, i) = Nothing Else dv(Col, i) = 0
            Next i
        Next Col
        RowCount = iEnd - iStart + 1

        Cursor = cc

        Exit Sub
SelErr:
        Cursor = cc
        GMsgBox(Err.Description, MsgBoxStyle.OkOnly, "", Nothing, 0)

    End Sub

    '強制的に編集を終了する
    Public Sub EnsureEndEdit()
        ' Writes the editor Text1 into the selected cell (nSelX, nSelY) when an edit is open.
        ' Non-empty text makes the cell normal and empty text makes it blank. In numeric mode the
        ' text goes through Val, so input Val cannot parse is stored as 0 in a normal cell.
        If bBeginEdit Then
            If bTextMode Then
                ' Len returns an Integer, which converts to True when it is non-zero.
                If Len(Text1.Text) Then
                    de(nSelX, nSelY) = CellState.NORMAL
                    dt(nSelX, nSelY) = Text1.Text
                Else
                    de(nSelX, nSelY) = CellState.EMPTY_U
                    dt(nSelX, nSelY) = ""
                End If
            Else
                If Len(Text1.Text) Then
                    de(nSelX, nSelY) = CellState.NORMAL
                    dv(nSelX, nSelY) = Val(Text1.Text)
                Else
                    de(nSelX, nSelY) = CellState.EMPTY_U
                    dv(nSelX, nSelY) = 0
                End If
            End If
        End If
    End Sub

    '列の追加ボタン
    Public Sub AddColumns(Optional ByVal bPadWithZero As Boolean = False)
        ' Asks for a number of columns to append on the right and rebuilds the live arrays at the
        ' new width. The last count entered is kept in a Static variable and offered as the
        ' default next time. A count below 1 cancels without changes.
        On Error GoTo AddColumns_Err

        Static sLastColAdd As String
        Dim Message As String
        Dim Title As String
        Dim sAdd As String
        Dim nAdd As Integer
        Dim iCols As Integer
        Dim iRows As Integer
        Dim i As Integer
        Dim j As Integer
        Dim errcheck As String = ""

        Message = "追加する列の数を入力してください。"
        Title = "列の追加"
        sAdd = sLastColAdd
        nAdd = CInt2(Val(Narrow(GInputBox(Nothing, Message, Title, sAdd, "1", errcheck, False))))

        If nAdd < 1 Then
            Exit Sub
        End If

        sLastColAdd = CStr(nAdd)

        '編集を終了する
        Text1.Hide()
        Me.Focus()

        iCols = nColCount + nAdd
        iRows = nRowCount

        '列数変更
        ReDim Preserve cStrs(iCols - 1)
        ' cStrs and cColColor are one-dimensional, so ReDim Preserve can extend them while keeping
        ' their existing entries.
        If bUseColColor Then
            ReDim Preserve cColColor(iCols - 1)
        End If

        '領域再生成
        If bTableMode Then
            '作業領域
            Dim work_string(,) As String
            ' The cell arrays are (column, row), and ReDim Preserve can only resize the last
            ' dimension. Widening therefore means allocating fresh arrays and copying each old
            ' cell across.
            Dim work_short(,) As Short
            Dim work_short2(,) As Short
            Dim work_bool(,) As Boolean
            Dim work_bool2(,) As Boolean
            Dim work_string2(,) As String
            Dim work_string3(,) As String


            'サイズ指定
            ReDim work_string(iCols - 1, iRows - 1)
            ReDim work_short(iCols - 1, iRows - 1)
            ReDim work_short2(iCols - 1, iRows - 1)
            ReDim work_bool(iCols - 1, iRows - 1)
            ReDim work_bool2(iCols - 1, iRows - 1)
            ReDim work_string2(iCols - 1, iRows - 1)
            ReDim work_string3(iCols - 1, iRows - 1)

            'コピー
            For i = 0 To iCols - 1 - nAdd
                ' The copy covers old columns 0 to nColCount - 1, and new columns keep the
                ' defaults of a fresh array (0, False or Nothing).
                For j = 0 To iRows - 1
                    work_string(i, j) = dt(i, j)
                    work_short(i, j) = de(i, j)
                    work_short2(i, j) = dAlign(i, j)
                    work_bool(i, j) = dBold(i, j)
                    work_bool2(i, j) = dItalic(i, j)
                    work_string2(i, j) = dColor(i, j)
                    work_string3(i, j) = dFormat(i, j)
                Next j
            Next i
            For j = 0 To iRows - 1
                ' de is set to 1 in every row of the last column only; when nAdd > 1, the other
                ' added columns keep 0.
                work_short(iCols - 1, j) = 1
            Next j

            '作業領域を本領域に書き戻す
            dt = work_string
            de = work_short
            dAlign = work_short2
            dBold = work_bool
            dItalic = work_bool2
            dColor = work_string2
            dFormat = work_string3

        ElseIf bTextMode Then

            '作業領域
            Dim work_string(,) As String
            Dim work_short(,) As Short
            Dim work_short2(,) As Short


            'サイズ指定
            ReDim work_string(iCols - 1, iRows - 1)
            ReDim work_short(iCols - 1, iRows - 1)
            ReDim work_short2(iCols - 1, iRows - 1)

            'コピー
            For i = 0 To iCols - 1 - nAdd
                For j = 0 To iRows - 1
                    work_string(i, j) = dt(i, j)
                    work_short(i, j) = de(i, j)
                    work_short2(i, j) = dAlign(i, j)
                Next j
            Next i
            For j = 0 To iRows - 1
                work_short(iCols - 1, j) = 1
            Next j

            '不要領域のdeallocate
            dBold = Nothing
            ' The style arrays are released in text mode.
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing

            '作業領域を本領域に書き戻す
            dt = work_string
            de = work_short
            dAlign = work_short2

        Else
            Dim work_single(,) As Single
            Dim work_short(,) As Short

            'サイズ指定
            ReDim work_single(iCols - 1, iRows - 1)
            ReDim work_short(iCols - 1, iRows - 1)

            'コピー
            For i = 0 To iCols - 1 - nAdd
                For j = 0 To iRows - 1
                    work_single(i, j) = dv(i, j)
                    work_short(i, j) = de(i, j)
                Next j
            Next i
            ' In numeric mode the last column's de entries are set to 1 only when bPadWithZero is
            ' True.
            If bPadWithZero Then
                For j = 0 To iRows - 1
                    work_short(iCols - 1, j) = 1
                Next j
            End If

            '不要領域のdeallocate
            dt = Nothing
            ' Numeric mode releases the text and style arrays and keeps only dv and de.
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing

            '作業領域を本領域に書き戻す
            dv = work_single
            de = work_short
        End If

        'サイズ変更
        nColCount = iCols

        'スクロール設定
        SetScrolls()

        'View更新
        UpdateSheet()

        'イベント発生
        RaiseEvent RowColCountChange(Me, Nothing)

        Exit Sub

' Errors only show Err.Description. This method never changes the cursor, so there is nothing to
' restore.
AddColumns_Err:

        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)

    End Sub

    '行の追加ボタン
    Public Sub AddRows(Optional ByVal bPadWithZero As Boolean = False)
        ' Row counterpart of AddColumns. It prompts for a count, remembered across calls in its
        ' own Static variable, appends that many rows at the bottom and rebuilds the live arrays
        ' for the current mode.
        On Error GoTo AddRows_Err

        Static sLastRowAdd As String
        Dim Message As String
        Dim Title As String
        Dim sAdd As String
        Dim nAdd As Integer
        Dim iCols As Integer
        Dim iRows As Integer
        Dim i As Integer
        Dim j As Integer
        Dim errcheck As String = ""

        Message = "追加する行の数を入力してください。"
        Title = "行の追加"
        sAdd = sLastRowAdd
        nAdd = CInt2(Val(Narrow(GInputBox(Nothing, Message, Title, sAdd, "1", errcheck, False))))

        If nAdd < 1 Then
            Exit Sub
        End If

        sLastRowAdd = CStr(nAdd)

        '編集を終了する
        Text1.Hide()
        Me.Focus()

        iCols = nColCount
        iRows = nRowCount + nAdd

        '領域再生成
        If bTableMode Then
            '作業領域
            Dim work_string(,) As String
            Dim work_short(,) As Short
            Dim work_short2(,) As Short
            Dim work_bool(,) As Boolean
            Dim work_bool2(,) As Boolean
            Dim work_string2(,) As String
            Dim work_string3(,) As String


            'サイズ指定
            ReDim work_string(iCols - 1, iRows - 1)
            ' Rows are the last dimension, and the code copies old rows 0 to nRowCount - 1 into
            ' fresh arrays; the new rows keep array defaults.
            ReDim work_short(iCols - 1, iRows - 1)
            ReDim work_short2(iCols - 1, iRows - 1)
            ReDim work_bool(iCols - 1, iRows - 1)
            ReDim work_bool2(iCols - 1, iRows - 1)
            ReDim work_string2(iCols - 1, iRows - 1)
            ReDim work_string3(iCols - 1, iRows - 1)

            'コピー
            For j = 0 To iRows - 1 - nAdd
                For i = 0 To iCols - 1
                    work_string(i, j) = dt(i, j)
                    work_short(i, j) = de(i, j)
                    work_short2(i, j) = dAlign(i, j)
                    work_bool(i, j) = dBold(i, j)
                    work_bool2(i, j) = dItalic(i, j)
                    work_string2(i, j) = dColor(i, j)
                    work_string3(i, j) = dFormat(i, j)
                Next i
            Next j
            ' de is set to 1 across the last row only, as AddColumns does for the last column.
            For i = 0 To iCols - 1
                work_short(i, iRows - 1) = 1
            Next i

            '作業領域を本領域に書き戻す
            dt = work_string
            de = work_short
            dAlign = work_short2
            dBold = work_bool
            dItalic = work_bool2
            dColor = work_string2
            dFormat = work_string3

        ElseIf bTextMode Then

            '作業領域
            Dim work_string(,) As String
            Dim work_short(,) As Short
            Dim work_short2(,) As Short


            'サイズ指定
            ReDim work_string(iCols - 1, iRows - 1)
            ReDim work_short(iCols - 1, iRows - 1)
            ReDim work_short2(iCols - 1, iRows - 1)

            'コピー
            For j = 0 To iRows - 1 - nAdd
                For i = 0 To iCols - 1
                    work_string(i, j) = dt(i, j)
                    work_short(i, j) = de(i, j)
                    work_short2(i, j) = dAlign(i, j)
                Next i
            Next j
            For i = 0 To iCols - 1
                work_short(i, iRows - 1) = 1
            Next i

            '不要領域のdeallocate
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing

            '作業領域を本領域に書き戻す
            dt = work_string
            de = work_short
            dAlign = work_short2

        Else
            Dim work_single(,) As Single
            Dim work_short(,) As Short

            'サイズ指定
            ReDim work_single(iCols - 1, iRows - 1)
            ReDim work_short(iCols - 1, iRows - 1)

            'コピー
            For j = 0 To iRows - 1 - nAdd
                For i = 0 To iCols - 1
                    work_single(i, j) = dv(i, j)
                    work_short(i, j) = de(i, j)
                Next i
            Next j
            ' In numeric mode the last row is marked this way only when bPadWithZero is True.
            If bPadWithZero Then
                For i = 0 To iCols - 1
                    work_short(i, iRows - 1) = 1
                Next i
            End If

            '不要領域のdeallocate
            dt = Nothing
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing

            '作業領域を本領域に書き戻す
            dv = work_single
            de = work_short
        End If


        'サイズ変更
        nRowCount = iRows

        'スクロール設定
        SetScrolls()

        'View更新
        UpdateSheet()

        'イベント発生
        RaiseEvent RowColCountChange(Me, Nothing)

        Exit Sub

AddRows_Err:

        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)

    End Sub

End Class
