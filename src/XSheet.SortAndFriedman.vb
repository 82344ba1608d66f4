' Sorts a range of the sheet's rows by one key column and reorders them in place. Moves the
' per-cell state flags to and from a flat external Short buffer, clears conditional styling, and
' evaluates the Shapiro-Wilk, Friedman, covariance/correlation and Durbin-Conover cell functions.
' The formula functions follow one path: split the argument text with FindComma, evaluate trailing
' arguments through CellEval, load the range with MVal into a value array and a mask where 1 marks
' a present cell, pack the usable rows or columns, then hand them to the numeric routine. Friedman
' ranks each subject with DataToRanks and then chooses exact enumeration (FriedmanP_ExactTies) or
' a chi-square approximation. Failures come back as the returned string, such as PARAM_INVALID or
' DATA_LACK, not as exceptions.
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Runtime.InteropServices

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    '条件付き書式コレクション

    Private nSortTypeChoice As Integer

    ''' <summary>
    ''' Sorts the rows of the range from GetRange by one key column and permutes every column of
    ''' those rows the same way. iDir = 1 sets bSortInv before either merge sort runs. Returns True
    ''' after a reorder, an empty or single-row range, a cancel, or an empty-cell refusal in numeric
    ''' mode.
    ''' </summary>
    Public Function SortRows(ByVal iCol As Long, ByVal iDir As Long) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim p As Integer
        Dim q As Integer
        Dim r() As Double
        Dim s() As String
        Dim t() As Byte
        Dim u() As Integer
        Dim v() As String
        Dim w() As String
        Dim x() As Boolean
        Dim y() As Boolean
        Dim z() As DoubleLong
        Dim bDisarrange As Boolean

        If nRowCount <= 1 Then
            SortRows = True
            Exit Function
        End If

        ' From the uses below, k and m are the first and last column and l and n are the first and
        ' last row, because cells are addressed as dt(column, row).
        Call GetRange(k, l, m, n, True)
        ' p is the number of rows to sort. Fewer than two rows leaves nothing to reorder.
        p = n - l + 1
        If p <= 1 Then
            SortRows = True
            Exit Function
        End If

        ' iCol selects the key. 0 uses the range's first column. 1 uses that column too but widens
        ' the moved block to every sheet column (k = 0, m = nColCount - 1). Any other value is
        ' mapped by -iCol - 1, so -3 selects column 2.
        If iCol = 0 Then
            iCol = k
        ElseIf iCol = 1 Then
            iCol = k
            k = 0
            m = nColCount - 1
        Else
            iCol = -iCol - 1
        End If
        ' q is the width of the block moved with each row. It is fixed here because m and n are
        ' reused as cursors during the permutation.
        q = m - k + 1
        ' z carries one entry per row with its original offset. After sorting, z(i).Index names
        ' the original row that belongs at position i.
        ReDim z(p - 1)
        For i = 0 To p - 1
            z(i).Index = i
        Next i
        bSortInv = (iDir = 1)

        If Me.bTextMode Then
            ' Choice 0 sorts the key text as strings. Choice 1 converts each key with
            ' Eval(...).Real and sorts numerically. Any other choice cancels with nothing changed.
            Select Case ChooseBox2(nSortTypeChoice, "並べ替え", "文字列として並べ替え(&S)|[20]が[1000]よりも大きくなります。", _
                    "数値として並べ替え(&N)|[20]が[1000]よりも小さくなります。", "キャンセル#")
                Case 0
                    For i = 0 To p - 1
                        z(i).Text = Me.dt(iCol, l + i)
                    Next

                    Call MergeSortTextLong(z)
                Case 1
                    For i = 0 To p - 1
                        ' A blank key cannot be evaluated, so the whole sort is refused before any
                        ' data moves.
                        If Len(Me.dt(iCol, l + i)) = 0 Then
                            GMsgBox("基準となる列に空白があるときは数値として並べ替えできません。", MsgBoxStyle.OkOnly, "", Nothing, 0) : Exit Function
                        End If
                        z(i).Value = Eval(Me.dt(iCol, l + i)).Real
                    Next

                    Call MergeSortDoubleLong(z)

                Case Else
                    SortRows = True
                    Exit Function
            End Select
        Else
            For i = 0 To p - 1
                ' In numeric mode, a cell in the EMPTY_U state in the key column aborts the sort
                ' with a message.
                If Me.de(iCol, l + i) = CellState.EMPTY_U Then GMsgBox("基準となる列に空白があるときは並べ替えできません。", MsgBoxStyle.OkOnly, "", Nothing, 0) : SortRows = True : Exit Function
                z(i).Value = Me.dv(iCol, l + i)
            Next

            Call MergeSortDoubleLong(z)
        End If

        ' If every entry still points at its own row, the sort left the order unchanged and the
        ' sheet is not touched.
        bDisarrange = False
        For i = 0 To p - 1
            If z(i).Index <> i Then bDisarrange = True : Exit For
        Next

        ' Applies the permutation in place by following cycles. Example: Index = [2,0,1]. At j =
        ' 0, row 0 is saved, row 2 moves to 0, row 1 moves to 2, and the saved row goes to 1.
        ' Setting z(m).Index = m marks each placed slot, so later j values in the same cycle are
        ' skipped.
        If bDisarrange Then
            If bTextMode Then
                ' One row's text, state and alignment for the q moved columns. Table mode also
                ' buffers colour, format, bold and italic, so a cell's formatting moves with its
                ' row.
                ReDim s(q - 1)  '文字列フィールド (n個)
                ReDim u(q - 1)       '右寄せ、中央寄せ、左寄せのフラグ(Align定数)
                ReDim t(q - 1)       '文字列フィールドは3配列となる.
                If bTableMode Then
                    ReDim v(q - 1)
                    ReDim w(q - 1)
                    ReDim x(q - 1)
                    ReDim y(q - 1)
                End If

                For j = 0 To p - 1
                    If z(j).Index <> j Then
                        For i = 0 To q - 1
                            s(i) = Me.dt(k + i, l + j)
                            t(i) = Me.de(k + i, l + j)
                            u(i) = Me.dAlign(k + i, l + j)
                        Next

                        If bTableMode Then
                            For i = 0 To q - 1
                                v(i) = Me.dColor(k + i, l + j)
                                w(i) = Me.dFormat(k + i, l + j)
                                x(i) = Me.dBold(k + i, l + j)
                                y(i) = Me.dItalic(k + i, l + j)
                            Next
                        End If

                        ' m is the slot being filled and n is the row whose contents belong there.
                        ' The loop stops when the cycle returns to the saved row j.
                        m = j : n = z(m).Index
                        While n <> j
                            For i = 0 To q - 1
                                Me.dt(k + i, l + m) = Me.dt(k + i, l + n)
                                Me.de(k + i, l + m) = Me.de(k + i, l + n)
                                Me.dAlign(k + i, l + m) = Me.dAlign(k + i, l + n)
                            Next

                            If bTableMode Then
                                For i = 0 To q - 1
                                    Me.dColor(k + i, l + m) = Me.dColor(k + i, l + n)
                                    Me.dFormat(k + i, l + m) = Me.dFormat(k + i, l + n)
                                    Me.dBold(k + i, l + m) = Me.dBold(k + i, l + n)
                                    Me.dItalic(k + i, l + m) = Me.dItalic(k + i, l + n)
                                Next
                            End If

                            z(m).Index = m
                            m = n : n = z(m).Index
                        End While

                        ' The last slot of the cycle receives the row saved before the loop,
                        ' because that row's cells were already overwritten.
                        For i = 0 To q - 1
                            Me.dt(k + i, l + m) = s(i)
                            Me.de(k + i, l + m) = t(i)
                            Me.dAlign(k + i, l + m) = u(i)
                        Next

                        If bTableMode Then
                            For i = 0 To q - 1
                                Me.dColor(k + i, l + m) = v(i)
                                Me.dFormat(k + i, l + m) = w(i)
                                Me.dBold(k + i, l + m) = x(i)
                                Me.dItalic(k + i, l + m) = y(i)
                            Next
                        End If

                        z(m).Index = m
                    End If
                Next j
            Else
                ' Numeric mode moves only values (dv) and states (de), so only those two buffers
                ' are needed.
                ReDim r(q - 1)  '数値フィールド (n個)
                ReDim t(q - 1)

                For j = 0 To p - 1
                    If z(j).Index <> j Then
                        For i = 0 To q - 1
                            r(i) = Me.dv(k + i, l + j)
                            t(i) = Me.de(k + i, l + j)
                        Next

                        m = j : n = z(m).Index
                        While n <> j
                            For i = 0 To q - 1
                                Me.dv(k + i, l + m) = Me.dv(k + i, l + n)
                                Me.de(k + i, l + m) = Me.de(k + i, l + n)
                            Next

                            z(m).Index = m
                            m = n : n = z(m).Index
                        End While

                        For i = 0 To q - 1
                            Me.dv(k + i, l + m) = r(i)
                            Me.de(k + i, l + m) = t(i)
                        Next

                        z(m).Index = m
                    End If
                Next j
            End If

            Call UpdateSheet()
            SortRows = True : Exit Function
        End If
    End Function

    ''' <summary>
    ''' Loads cell states from a caller buffer of nRowCount × nColCount Shorts laid out row by row.
    ''' nDim1 + 1 must equal the column count and nDim2 + 1 the row count, otherwise the call does
    ''' nothing, as it does in text mode. Example: 3 rows × 4 columns copies 24 bytes.
    ''' </summary>
    Public Sub SetExist(ByRef lpShort As Short, ByVal nDim1 As Integer, ByVal nDim2 As Integer)
        If bTextMode Then Exit Sub
        If nRowCount <> nDim2 + 1 Then Exit Sub
        If nColCount <> nDim1 + 1 Then Exit Sub

        Dim de1(nRowCount - 1, nColCount - 1) As Short
        ' lpShort is passed ByRef so its address is the start of the caller's block. The byte
        ' count is entries × 2 because a Short is two bytes.
        RtlMoveMemoryHH(de1(0, 0), lpShort, nRowCount * nColCount * 2)

        ' de is indexed (column, row) and the buffer (row, column), so each value is transposed.
        ' Each parallel iteration writes only its own column j, so no two iterations touch the
        ' same cell.
        Parallel.For(0, nColCount, _
            Sub(j As Integer)
                For i As Integer = 0 To nRowCount - 1
                    Me.de(j, i) = de1(i, j)
                Next i
            End Sub)

        Call UpdateSheet()
    End Sub

    ''' <summary>
    ''' Mirror of SetExist with no size check. The caller's buffer must hold nRowCount × nColCount
    ''' Shorts, and the result is written row by row.
    ''' </summary>
    Public Sub GetExist(ByRef lpShort As Short)
        If bTextMode Then Exit Sub
        Dim de1(nRowCount - 1, nColCount - 1) As Short
        Parallel.For(0, nColCount, _
            Sub(j As Integer)
                For i As Integer = 0 To nRowCount - 1
                    de1(i, j) = Me.de(j, i)
                Next i
            End Sub)
        RtlMoveMemoryHH(lpShort, de1(0, 0), nRowCount * nColCount * 2)
    End Sub

    ''' <summary>
    ''' For each of the nStyle entries in cStyle, resets bold, italic and colour over its area, then
    ''' empties the collection by zeroing the count.
    ''' </summary>
    Public Sub ClearCondStyles()
        Dim i As Integer
        Dim j As Integer
        Dim icm As Integer, irm As Integer
        Dim icx As Integer, irx As Integer

        For i = 0 To nStyle - 1
            icm = Me.cStyle(i).imin
            irm = Me.cStyle(i).jmin
            icx = Me.cStyle(i).imax
            irx = Me.cStyle(i).jmax

            ' Upper bounds are exclusive here: j runs from jmin to jmax - 1 and k from imin to
            ' imax - 1.
            For j = irm To irx - 1
                For k As Integer = icm To icx - 1
                    Me.CellBold(j, k) = False
                    Me.CellItalic(j, k) = False
                    Me.CellColor(j, k) = ""
                Next k
            Next j
        Next i

        nStyle = 0
    End Sub

    ''' <summary>
    ''' Arguments are a range and an optional mode. Mode 0 (the default) returns the p-value and any
    ''' other number returns the W statistic.
    ''' </summary>
    Private Function equShapiroWilk(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, _
                                ByVal nDepth As Integer) As String
        Dim i As Integer
        Dim nCommaPos As Integer
        Dim nMode As Integer
        Dim s As String
        Dim dWj As Double
        Dim nWn As Integer
        Dim aV(,) As Double
        Dim aE(,) As Byte
        Dim ss As String
        Dim nCount As Integer
        Dim dP As Double

        ' The slicing below implies FindComma returns the 1-based comma position, or 0 when there
        ' is none. For "A1:A9,1" it returns 6, so tt becomes "A1:A9" and s becomes "1".
        nCommaPos = FindComma(tt)

        If nCommaPos > 0 Then
            s = tt.Substring(nCommaPos).Trim
            tt = tt.Substring(0, nCommaPos - 1).Trim

            If FindComma(s) <> 0 Then Return PARAM_TOOMANY

            If Not String.IsNullOrEmpty(s) Then
                ' The optional argument is evaluated as a formula by prefixing "=", so it may be a
                ' cell reference or an expression, but it must yield a number.
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(s) Then Return PARAM_INVALID
                nMode = Val(s)
            End If
        End If

        ' A non-empty string from MVal is an error code and is passed straight back as the cell
        ' result.
        ss = MVal(tt, nIndexC, nIndexR, nDepth, aV, aE, False)
        If Not String.IsNullOrEmpty(ss) Then Return ss

        ' UBound gives the last index, so the loops below run inclusively from 0.
        Dim nRows As Integer = UBound(aV, 1)
        Dim nCols As Integer = UBound(aV, 2)

        For i = 0 To nRows
            For j As Integer = 0 To nCols
                If aE(i, j) = 1 Then nCount += 1
            Next j
        Next i

        ' At least three present cells are required. Empty cells (mask not 1) are skipped wherever
        ' they lie.
        If nCount < 3 Then Return PARAM_INVALID

        ' Present values are packed in row-major order into a dense vector for the test.
        Dim d(nCount - 1) As Double

        Dim k As Integer = 0
        For i = 0 To nRows
            For j As Integer = 0 To nCols
                If aE(i, j) = 1 Then d(k) = aV(i, j) : k += 1
            Next j
        Next i

        Call ShapiroWilkTest0(d, dWj, dP, nWn)

        If nMode = 0 Then
            Return CStr(dP)
        Else
            Return CStr(dWj)
        End If
    End Function

    ''' <summary>
    ''' Arguments are a range, an orientation and an optional mode. Orientation 0 treats each sheet
    ''' row as a subject and each column as a treatment, and any other number swaps the roles. Mode
    ''' 1 forces the exact test, mode 2 selects the chi-square route with True, and other numbers
    ''' select it with False.
    ''' </summary>
    Private Function equFriedman(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, _
                ByVal nDepth As Integer) As String
        Dim nCommaPos As Integer
        Dim nMode As Integer
        Dim s As String, t As String
        Dim nIteration As Integer
        Dim bExact As Boolean
        Dim d1(,) As Double
        Dim d(,) As Double
        Dim e(,) As Byte
        Dim r(,) As Single

        nCommaPos = FindComma(tt)
        If nCommaPos > 0 Then
            s = tt.Substring(nCommaPos).Trim
            tt = tt.Substring(0, nCommaPos - 1).Trim

            nCommaPos = FindComma(s)
            If nCommaPos > 0 Then
                t = s.Substring(nCommaPos).Trim
                s = s.Substring(0, nCommaPos - 1).Trim

                If FindComma(t) <> 0 Then Return PARAM_TOOMANY

                If Not String.IsNullOrEmpty(t) Then
                    t = CellEval("=" & t, nIndexC, nIndexR, nDepth)
                    If Not IsNumeric(t) Then Return PARAM_INVALID
                    ' Supplying the third argument turns off the automatic choice of the exact
                    ' test made below.
                    bExact = True : nMode = Val(t)
                End If
            End If

            If Not String.IsNullOrEmpty(s) Then
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(s) Then Return PARAM_INVALID
                nIteration = Val(s)
            End If
        End If

        Dim ss As String = MVal(tt, nIndexC, nIndexR, nDepth, d, e, False)
        If Not String.IsNullOrEmpty(ss) Then Return ss

        Dim nRow As Integer = UBound(d, 1)
        Dim nCol As Integer = UBound(d, 2)
        Dim i As Integer, j As Integer
        Dim nAvaildata As Integer = 0

        ' d1 is laid out (treatment, subject). An all-empty row is skipped, but a partly filled
        ' one returns DATA_LACK, because every subject needs a value for every treatment.
        If nIteration = 0 Then '列別ランク付け
            ReDim d1(nCol, nRow)  '列ベクトルをデータ列とみる
            Dim p As Integer

            For i = 0 To nRow
                p = 0
                For j = 0 To nCol
                    If e(i, j) = 1 Then p += 1
                Next j

                If p > 0 Then
                    If p < nCol + 1 Then Return DATA_LACK
                    For j = 0 To nCol
                        d1(j, nAvaildata) = d(i, j)
                    Next j
                    nAvaildata += 1
                End If
            Next i

            ' nRow now holds the last treatment index. It becomes the treatment count after the
            ' increment below.
            nRow = nCol

        Else '行別ランク付け
            ReDim d1(nRow, nCol)    '行ベクトルをデータ列とみる

            For j = 0 To nCol
                Dim p As Integer = 0
                For i = 0 To nRow
                    If e(i, j) = 1 Then p += 1
                Next i

                If p > 0 Then
                    If p < nRow + 1 Then Return DATA_LACK
                    For i = 0 To nRow
                        d1(i, nAvaildata) = d(i, j)
                    Next i
                    nAvaildata += 1
                End If
            Next j
        End If

        nRow += 1

        ' At least two subjects and three treatments are required.
        If nAvaildata <= 1 OrElse nRow <= 2 Then Return DATA_LACK
        ' r receives the mid-ranks of each subject across treatments, in the same (treatment,
        ' subject) layout as d1.
        ReDim r(nRow - 1, nAvaildata - 1)

        'リンク付きランク付け (Ties)
        Call DataToRanks(d1, r, nRow, nAvaildata)

        ' Without an explicit mode, small designs use the exact test: up to 3 treatments with up
        ' to 8 subjects, or up to 4 treatments with up to 5 subjects.
        If Not bExact Then
            If nRow <= 3 AndAlso nAvaildata <= 8 Then
                nMode = 1
            ElseIf nRow <= 4 AndAlso nAvaildata <= 5 Then
                nMode = 1
            End If
        End If

        Select Case nMode
            Case 1
                ' The exact route walks up to (k!)^n orderings of the ranks. 4 treatments with 6
                ' subjects, 24^6, take some 15 seconds; larger designs run for minutes or more, or
                ' run out of memory, and from 13 treatments k! overflows.
                Dim dOrders As Double = 1
                For i = 2 To nRow
                    dOrders *= i
                Next i
                ' The bound is 24^6 = 191,102,976. Three treatments with ten subjects gives 6^10 =
                ' 60,466,176 and passes, while four treatments with seven subjects (24^7) returns
                ' CALC_ERROR, even when mode 1 was requested.
                If dOrders ^ nAvaildata > 24.0# ^ 6 Then Return CALC_ERROR
                Return CStr(FriedmanP_ExactTies(nRow, nAvaildata, r))

            Case 2
                Return CStr(FriedmanP_ChiSquare(nRow, nAvaildata, r, True))

            Case Else
                Return CStr(FriedmanP_ChiSquare(nRow, nAvaildata, r, False))
        End Select
    End Function

    ''' <summary>
    ''' nMode is set by the caller, not by the formula. 0 returns the sample covariance matrix, 1
    ''' returns GG_Epsilon of that matrix, and 2 returns the correlation matrix. The optional
    ''' formula argument picks the orientation as in equFriedman.
    ''' </summary>
    Private Function equMCov(ByVal tt As String, ByVal nIndexC As Integer, _
                            ByVal nIndexR As Integer, ByVal nDepth As Integer, Optional ByVal nMode As Integer = 0) As String
        Dim i As Integer, j As Integer
        Dim nCommaPos As Integer
        Dim s As String
        Dim nRowMode As Integer
        Dim dBuff As Double
        Dim d0(,) As Double     '元データ
        Dim e0(,) As Byte       '空白マスクデータ
        Dim d(,) As Double      'データ
        ' This local shadows the sheet's own nRowCount member. Here it counts complete
        ' observations.
        Dim nRowCount As Integer
        Dim nCrossProduct(,) As Double   '全体の共分散行列

        nCommaPos = FindComma(tt)

        If nCommaPos > 0 Then
            s = tt.Substring(nCommaPos).Trim
            tt = tt.Substring(0, nCommaPos - 1).Trim

            nCommaPos = FindComma(s)
            If nCommaPos > 0 Then
                Return PARAM_TOOMANY
            End If

            If Not String.IsNullOrEmpty(s) Then
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(s) Then Return PARAM_INVALID
                nRowMode = Val(s)
            End If
        End If

        Dim ss As String = MVal(tt, nIndexC, nIndexR, nDepth, d0, e0, False)
        If Not String.IsNullOrEmpty(ss) Then Return ss

        Dim nRows As Integer = UBound(d0, 1)
        Dim nVector As Integer = UBound(d0, 2)
        Dim k As Integer
        Dim p As Integer

        nRowCount = 0

        If nRowMode = 0 Then '列ベクトル毎に平均を求める -> 各行が1データ
            ReDim d(nVector, nRows)  '列ベクトルをデータ列とみる
            For i = 0 To nRows  'i 行番号
                p = 0
                For j = 0 To nVector    'j  列番号
                    If e0(i, j) = 1 Then p += 1
                Next j

                If p > 0 Then
                    ' A partly empty observation returns PARAM_LACK, while a fully empty one is
                    ' dropped.
                    If p < nVector + 1 Then Return PARAM_LACK
                    For j = 0 To nVector    'j  列番号
                        d(j, nRowCount) = d0(i, j)
                    Next j
                    nRowCount += 1
                End If
            Next i
            nRows = nVector
        Else 'データベクトルを平均して1データとする -> 列が1データ
            ReDim d(nRows, nVector)    '行ベクトルをデータ列とみる
            For j = 0 To nVector    'j   列番号
                p = 0
                For i = 0 To nRows  'i  行番号
                    If e0(i, j) = 1 Then p += 1
                Next i

                If p > 0 Then
                    If p < nRows + 1 Then Return PARAM_LACK
                    For i = 0 To nRows    'i  行番号
                        d(i, nRowCount) = d0(i, j)
                    Next i
                    nRowCount += 1
                End If
            Next j
        End If

        nRows += 1

        ' At least two observations and two variables are needed, since the covariance divides by
        ' nRowCount - 1.
        If nRowCount <= 1 OrElse nRows <= 1 Then Return PARAM_LACK


        '各行ベクトルcを平均 c* = cE して列ベクトルdとする
        Parallel.For(0, nRows, _
            Sub(j0 As Integer)
                ' Centres each variable on its mean. Each parallel iteration touches only its own
                ' row j0 of d. Example: 1, 2, 3 has mean 2 and becomes -1, 0, 1.
                Dim average As Double = 0
                For j1 As Integer = 0 To nRowCount - 1
                    average += d(j0, j1)
                Next j1
                average = average / nRowCount
                For j1 As Integer = 0 To nRowCount - 1
                    d(j0, j1) -= average
                Next j1
            End Sub)

        ReDim nCrossProduct(nRows - 1, nRows - 1)

        For i = 0 To nRows - 1
            For j = i To nRows - 1  '対象行列
                dBuff = 0
                For k = 0 To nRowCount - 1
                    dBuff = dBuff + d(i, k) * d(j, k)
                Next k
                ' Sample covariance with divisor n - 1. For the centred -1, 0, 1 the variance is
                ' (1 + 0 + 1) / 2 = 1. Only the upper triangle is computed and then mirrored.
                nCrossProduct(i, j) = dBuff / (nRowCount - 1)
                If j <> i Then nCrossProduct(j, i) = nCrossProduct(i, j) 'Symmetric
            Next j
        Next i

        Select Case nMode
            Case 1
                Return CStr(GG_Epsilon(nCrossProduct))

            Case 2
                Dim s1() As Double

                ReDim s1(nRows - 1)

                For i = 0 To nRows - 1
                    ' s1 holds each standard deviation. A zero-variance variable keeps 0 and gets
                    ' 0 on its diagonal and in its row and column, instead of a division by zero.
                    If nCrossProduct(i, i) > 0 Then s1(i) = Sqrt(nCrossProduct(i, i))
                Next i

                For i = 0 To nRows - 1
                    If s1(i) > 0 Then
                        nCrossProduct(i, i) = 1
                    Else
                        nCrossProduct(i, i) = 0
                    End If

                    For j = i + 1 To nRows - 1  '対象行列
                        If s1(i) > 0 And s1(j) > 0 Then
                            nCrossProduct(i, j) = nCrossProduct(i, j) / (s1(i) * s1(j))
                        Else
                            nCrossProduct(i, j) = 0
                        End If

                        nCrossProduct(j, i) = nCrossProduct(i, j)
                    Next j
                Next i

                Return MStrFull(nCrossProduct)

            Case Else
                Return MStrFull(nCrossProduct)
        End Select
    End Function

    ''' <summary>
    ''' Arguments are a range, an orientation, and an optional pair of 1-based treatment numbers.
    ''' With the pair, the single p-value for those two treatments is returned. Without it, the
    ''' whole matrix is returned with only the upper triangle and diagonal shown.
    ''' </summary>
    Private Function equDurbinConover(ByVal tt As String, _
                ByVal nIndexC As Integer, ByVal nIndexR As Integer, _
                ByVal nDepth As Integer) As String
        Dim i As Integer
        Dim nCommaPos As Integer
        Dim s As String, t As String, u As String
        Dim nRowMode As Integer
        Dim dBuff(,) As Double
        Dim d0(,) As Double     '元データ
        Dim e0(,) As Byte       '空白マスクデータ
        Dim d(,) As Double      'データ
        Dim nRowCount As Integer
        Dim ti As Integer, tj As Integer

        nCommaPos = FindComma(tt)

        If nCommaPos > 0 Then
            s = tt.Substring(nCommaPos).Trim
            tt = tt.Substring(0, nCommaPos - 1).Trim

            nCommaPos = FindComma(s)
            If nCommaPos > 0 Then
                t = s.Substring(nCommaPos).Trim
                s = s.Substring(0, nCommaPos - 1).Trim

                nCommaPos = FindComma(t)

                ' Once a third argument is present, the fourth is also required. Both must be
                ' numbers of at least 1 and must differ.
                If nCommaPos = 0 Then Return PARAM_LACK

                u = t.Substring(nCommaPos).Trim
                t = t.Substring(0, nCommaPos - 1).Trim

                If FindComma(u) <> 0 Then Return PARAM_TOOMANY

                If String.IsNullOrEmpty(t) OrElse String.IsNullOrEmpty(u) Then Return PARAM_LACK
                t = CellEval("=" & t, nIndexC, nIndexR, nDepth)
                u = CellEval("=" & u, nIndexC, nIndexR, nDepth)

                If Not IsNumeric(t) OrElse Not IsNumeric(u) Then Return PARAM_INVALID

                ti = Val(t)
                tj = Val(u)

                If ti < 1 OrElse tj < 1 OrElse ti = tj Then Return PARAM_INVALID

            End If

            If Not String.IsNullOrEmpty(s) Then
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(s) Then Return PARAM_INVALID
                nRowMode = Val(s)
            End If
        End If

        Dim ss As String = MVal(tt, nIndexC, nIndexR, nDepth, d0, e0, False)
        If Not String.IsNullOrEmpty(ss) Then Return ss

        Dim nRows As Integer = UBound(d0, 1)
        Dim nVector As Integer = UBound(d0, 2)
        Dim j As Integer
        Dim p As Integer

        nRowCount = 0

        If nRowMode = 0 Then '列ベクトル毎に平均を求める -> 各行が1データ
            ReDim d(nVector, nRows)  '列ベクトルをデータ列とみる
            For i = 0 To nRows  'i 行番号
                p = 0
                For j = 0 To nVector    'j  列番号
                    If e0(i, j) = 1 Then p += 1
                Next j

                If p > 0 Then
                    ' Partly empty blocks return DATA_LACK and empty ones are dropped, as in
                    ' equFriedman. The design needs at least two blocks and three treatments.
                    If p < nVector + 1 Then Return DATA_LACK
                    For j = 0 To nVector    'j  列番号
                        d(j, nRowCount) = d0(i, j)
                    Next j
                    nRowCount += 1
                End If
            Next i
            nRows = nVector
        Else '行ベクトルを平均して1データとする -> 列が1データ
            ReDim d(nRows, nVector)    '行ベクトルをデータ列とみる
            For j = 0 To nVector    'j   列番号
                p = 0
                For i = 0 To nRows  'i  行番号
                    If e0(i, j) = 1 Then p += 1
                Next i

                If p > 0 Then
                    If p < nRows + 1 Then Return DATA_LACK
                    For i = 0 To nRows    'i  行番号
                        d(i, nRowCount) = d0(i, j)
                    Next i
                    nRowCount += 1
                End If
            Next j
        End If

        nRows += 1

        If nRowCount <= 1 OrElse nRows <= 2 Then Return DATA_LACK

        dBuff = DurbinConoverPValues(d, nRows, nRowCount)

        Select Case ti
            Case Is > 0
                ' Treatment numbers are checked against the count only here, after the p-value
                ' matrix has been built.
                If ti > nRows OrElse tj > nRows Then Return PARAM_INVALID

                Dim dPV(0, 0) As Double
                dPV(0, 0) = dBuff(ti - 1, tj - 1)
                Return MStrFull(dPV)
            Case Else
                Dim e1(nRows - 1, nRows - 1) As Byte

                For i = 0 To nRows - 1
                    For j = 0 To nRows - 1
                        ' -(i <= j) yields 1 for True, because True converts to -1. So only cells
                        ' on or above the diagonal are shown: for three treatments, (0,0), (0,1),
                        ' (0,2), (1,1), (1,2) and (2,2).
                        e1(i, j) = -(i <= j)
                    Next j
                Next i

                Return MStr(dBuff, e1)
        End Select
    End Function

    '正確ランク統計量
    Private Function FriedmanP_ExactTies(ByVal nTreat As Integer, ByVal nSubj As Integer, ByRef dRank(,) As Single) As Double
        ' Exact Friedman p-value for ranks laid out (treatment, subject). It computes the observed
        ' statistic, collects every distinct reordering of each subject's ranks, and lets
        ' EnumFriedmanTies enumerate their combinations against that statistic.
        Dim i As Integer, j As Integer
        Dim dSum As Double
        Dim dSumSq As Double = 0
        Dim dStat As Double
        Dim nPerm As Integer
        Dim tn As Double, sn As Double
        Dim nPerms(,) As Integer
        Dim num As Integer
        Dim ia(), ka() As Integer
        Dim cnts(,,) As Single
        Dim rep(), k As Integer
        Dim temp() As Single
        Dim rr() As Single
        Dim eM() As Double
        Dim p As Double, pp As Double

        For j = 0 To nTreat - 1
            dSum = 0
            For i = 0 To nSubj - 1
                dSum = dSum + dRank(j, i)
            Next i
            dSumSq = dSumSq + dSum * dSum
        Next j

        tn = nTreat
        sn = nSubj
        ' Q = 12 / (n k (k+1)) × ΣR_j² - 3n(k+1), where R_j is treatment j's rank sum. Example: k
        ' = 3 and n = 2 with both subjects ranked 1, 2, 3 gives sums 2, 4, 6 and ΣR² = 56, so Q =
        ' 0.5 × 56 - 24 = 4.
        dStat = 12 / (sn * tn * (tn + 1)) * dSumSq - 3 * sn * (tn + 1)

        ' nPerm = k!, held in an Integer.
        nPerm = 1
        For j = 2 To nTreat
            nPerm = nPerm * j
        Next j

        ' nPerms has one column per ordering, and each column is used as a list of indexes into a
        ' subject's ranks.
        ReDim nPerms(nTreat - 1, nPerm - 1)
        ReDim ia(nTreat - 1)
        ReDim ka(nTreat - 1)
        num = 0
        Call BuildPerm(0, nTreat, ia, ka, num, nPerms)

        ReDim cnts(nTreat - 1, nPerm - 1, nSubj - 1)

        ReDim rep(nSubj - 1)
        ReDim rr(nTreat - 1)
        ReDim temp(nTreat - 1)

        ' Only distinct rearrangements are stored, so tied ranks give fewer than k! patterns. For
        ' example, 1.5, 1.5, 3 yields 3 patterns rather than 6. rep(i) records how many subject i
        ' has.
        For i = 0 To nSubj - 1
            For j = 0 To nTreat - 1
                rr(j) = dRank(j, i)
            Next j
            rep(i) = 0
            For k = 0 To nPerm - 1
                For j = 0 To nTreat - 1
                    temp(j) = rr(nPerms(j, k))
                Next j
                If Not PatternExists(cnts, i, nTreat, rep(i), temp) Then
                    For j = 0 To nTreat - 1
                        cnts(j, rep(i), i) = temp(j)
                    Next j
                    rep(i) += 1
                End If
            Next k
        Next i

        ReDim eM(nTreat - 1)

        pp = 0 : p = 0
        Call EnumFriedmanTies(0, nSubj, nTreat, cnts, rep, eM, dStat, p, pp)

        ' The result is the ratio pp / p that EnumFriedmanTies accumulates, or 1 when p stays 0.
        If p > 0 Then Return pp / p Else Return 1
    End Function

    ''' <summary>
    ''' Gives each treatment within a subject its mid-rank. Equal values share the average of the
    ''' positions they occupy, so each subject's ranks still sum to k(k+1)/2.
    ''' </summary>
    Private Sub DataToRanks(ByRef dData As Double(,), ByRef dRank As Single(,), ByVal nTreat As Integer, ByVal nSubj As Integer)
        Dim i As Integer, j As Integer, k As Integer
        Dim nLower As Integer, nTies As Integer
        Dim dBuff As Single

        For i = 0 To nSubj - 1
            For j = 0 To nTreat - 1
                ' The tie count includes the value itself, so it is at least 1. Example: values 5,
                ' 3, 5 give ranks 2.5, 1, 2.5, which sum to 6 like 1 + 2 + 3.
                nLower = 0 : nTies = 0
                For k = 0 To nTreat - 1
                    If dData(k, i) < dData(j, i) Then
                        nLower += 1
                    ElseIf dData(k, i) = dData(j, i) Then
                        nTies += 1
                    End If
                Next k

                dBuff = nLower + 1 + (nTies - 1) / 2    '結合ランクは(i+1 + i+2 + ...+ i+n)/n (i,nはint、nは必ず1以上)
                dRank(j, i) = dBuff
            Next j
        Next i
    End Sub

End Class
