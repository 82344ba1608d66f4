' Evaluates spreadsheet formula functions for the grid: an indirect cell lookup by row and column
' numbers, building constant-filled matrices, cutting matrices down to triangles, and two-range
' statistics (regression slope and intercept, correlation, covariance, paired t, Wilcoxon and a
' correlation test). Each method receives the argument text of one call, splits it at commas found
' with FindComma, and evaluates each piece recursively through CellEval. It passes along the
' calling cell's column and row and nDepth. Every method returns a string holding a number, a
' matrix from MStr/MStrFull, or an error constant. Evaluated pieces that start with "*" are
' returned unchanged, so errors from nested expressions propagate upward.
Option Strict Off
Option Explicit On


Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

#Region " 定数 "
#End Region

#Region " 変数 "

#End Region

#Region " Cell, MFill, MTri "

    ''' <summary>
    ''' Takes "row, column" argument text and returns the value stored at that one-based position.
    ''' For example, arguments 2, 3 read the entry at zero-based index (2, 1). A literal entry is
    ''' returned as is, and a formula entry is evaluated as the reference R2C3.
    ''' </summary>
    Private Function equCell(tt As String,
                             nIndexC As Integer,
                             nIndexR As Integer,
                             nDepth As Integer) As String

        Dim b As Integer
        Dim kRow, kCol As Integer
        Dim st As String

        ' b is used as a one-based comma position: Substring(0, b - 1) is the text before the
        ' comma and Substring(b) the text after it. Zero means there is no comma, so the second
        ' argument is missing.
        b = FindComma(tt)
        If b = 0 Then
            equCell = PARAM_LACK
            Exit Function
        End If

        '行番号を評価する
        Dim equRow As String = tt.Substring(0, b - 1).Trim()
        tt = tt.Substring(b).Trim()

        ' Each argument is prefixed with "=" so CellEval treats it as an expression; an empty
        ' result yields an empty cell value rather than an error.
        st = CellEval("=" + equRow, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(st) Then
            equCell = ""
            Exit Function
        ElseIf st(0) = "*"c Then
            equCell = st
            Exit Function
        End If
        kRow = CInt2(st)

        '列番号を評価する
        st = CellEval("=" + tt, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(st) Then
            equCell = ""
            Exit Function
        ElseIf st(0) = "*"c Then
            equCell = st
            Exit Function
        End If
        kCol = CInt2(st)

        ' Both indices must lie within 1..nRowCount and 1..nColCount before they are shifted down
        ' to zero-based array indices.
        If kRow < 1 OrElse kCol < 1 Then
            equCell = PARAM_INVALID
        ElseIf kRow > nRowCount OrElse kCol > nColCount Then
            equCell = PARAM_INVALID
        Else
            ' Storage is indexed column first, then row.
            st = dt(kCol - 1, kRow - 1)
            If String.IsNullOrEmpty(st) Then
                equCell = ""
            ElseIf st(0) = "="c Then
                equCell = CellEval("=R" + CStr(kRow) + "C" + CStr(kCol), nIndexC, nIndexR, nDepth)
            Else
                equCell = st
            End If
        End If

        Exit Function


    End Function

    ''' <summary>
    ''' Builds a matrix filled with one constant. nMode 0 fills with 0 and nMode 1 fills with 1,
    ''' taking only "rows[, cols]". Any other mode reads the fill value as an extra leading
    ''' argument. For example, mode 2 with "7, 2, 3" gives a 2×3 matrix of 7s.
    ''' </summary>
    Private Function equMFill(tt As String,
                              nIndexC As Integer,
                              nIndexR As Integer,
                              nDepth As Integer,
                              nMode As Integer) As String

        Dim b As Integer
        Dim nRows, nCols As Integer
        Dim st As String
        Dim mtx(,) As Double
        Dim kRow, kCol As Integer
        Dim xFill As Double

        Select Case nMode
            Case 0
                xFill = 0
            Case 1
                xFill = 1
            Case Else
                ' Only the explicit-value mode consumes a leading argument; tt is cut past it so
                ' the dimension parsing below sees the same shape of text in every mode.
                b = FindComma(tt)
                If b = 0 Then
                    equMFill = PARAM_LACK
                    Exit Function
                End If

                '塗りつぶす値を計算する
                st = CellEval("=" + tt.Substring(0, b - 1).Trim(), nIndexC, nIndexR, nDepth)
                If String.IsNullOrEmpty(st) Then
                    equMFill = PARAM_LACK
                    Exit Function
                End If

                If st(0) = "*"c Then
                    equMFill = st
                    Exit Function
                End If

                ' Val turns the evaluated text into a Double; non-numeric text becomes 0 here
                ' instead of an error.
                xFill = Val(st)

                '塗りつぶす値をカットする
                tt = tt.Substring(b).Trim()
        End Select


        '行数または列数を計算する
        b = FindComma(tt)
        ' With a single dimension argument the result is a column vector of nRows rows and one
        ' column.
        If b = 0 Then
            st = CellEval("=" + tt, nIndexC, nIndexR, nDepth)
            If String.IsNullOrEmpty(st) Then
                equMFill = PARAM_LACK
                Exit Function
            End If

            If st(0) = "*"c Then
                equMFill = st
                Exit Function
            End If

            nRows = CInt(Val(st))
            nCols = 1
        Else
            st = CellEval("=" + tt.Substring(0, b - 1).Trim(), nIndexC, nIndexR, nDepth)
            If String.IsNullOrEmpty(st) Then
                equMFill = PARAM_LACK
                Exit Function
            End If
            If st(0) = "*"c Then
                equMFill = st
                Exit Function
            End If
            nRows = CInt(Val(st))

            tt = tt.Substring(b).Trim()
            b = FindComma(tt)
            ' A third comma after the row and column counts means too many arguments.
            If b > 0 Then
                equMFill = PARAM_TOOMANY
                Exit Function
            End If
            st = CellEval("=" + tt, nIndexC, nIndexR, nDepth)

            If String.IsNullOrEmpty(st) Then
                equMFill = PARAM_LACK
                Exit Function
            End If
            If st(0) = "*"c Then
                equMFill = st
                Exit Function
            End If

            nCols = CInt(Val(st))
        End If

        ' Zero or negative sizes are rejected before the array is allocated.
        If nRows < 1 OrElse nCols < 1 Then
            equMFill = PARAM_INVALID
            Exit Function
        End If

        If nMode = 0 Then
            xFill = 0
        ElseIf nMode = 1 Then
            xFill = 1
        End If
        ' ReDim takes upper bounds, so n rows become indices 0..n-1; a 2×3 request becomes ReDim
        ' mtx(1, 2).
        nRows -= 1
        nCols -= 1

        ReDim mtx(nRows, nCols)
        For kRow = 0 To nRows
            For kCol = 0 To nCols
                mtx(kRow, kCol) = xFill
            Next kCol
        Next kRow

        equMFill = MStrFull(mtx)


    End Function

    ''' <summary>
    ''' Takes a square matrix and zeroes the entries on one side of the diagonal in both the values
    ''' and the mask. nDown nonzero keeps the lower triangle, and zero keeps the upper. An optional
    ''' second argument is the offset, which defaults to 0 when absent.
    ''' </summary>
    Private Function equMTri(tt As String,
                             nIndexC As Integer,
                             nIndexR As Integer,
                             nDepth As Integer,
                             nDown As Integer) As String
        Dim b As Integer
        Dim nRows As Integer
        Dim nCols As Integer
        Dim kRow As Integer
        Dim kCol As Integer
        Dim st As String

        Dim mtx(,) As Double
        Dim pMask(,) As Byte
        Dim nOffset As Integer

        ' The text after the first comma is the offset expression; the text before it is the
        ' matrix expression passed to MVal.
        b = FindComma(tt)
        If b <> 0 Then
            st = tt.Substring(b).Trim()
            tt = tt.Substring(0, b - 1).Trim()

            If String.IsNullOrEmpty(st) Then
                equMTri = PARAM_LACK
                Exit Function
            End If
            st = CellEval("=" + st, nIndexC, nIndexR, nDepth)

            If Not IsNumeric(st) Then
                equMTri = PARAM_INVALID
                Exit Function
            End If

            nOffset = CInt(Val(st))
        End If

        ' MVal fills mtx with values and pMask with a per-entry flag; a non-empty return is an
        ' error string and is passed back unchanged.
        st = MVal(tt, nIndexC, nIndexR, nDepth, mtx, pMask, False)

        If Not String.IsNullOrEmpty(st) Then
            equMTri = st
            Exit Function
        End If

        nRows = UBound(mtx, 1)
        nCols = UBound(mtx, 2)

        ' UBound gives the last index of each dimension, so equal bounds mean a square matrix.
        If nRows <> nCols Then
            equMTri = PARAM_INVALID
            Exit Function
        End If

        ' Strictly upper entries (row < column) are always cleared. The diagonal is cleared only
        ' when the offset is 0. With [[1,2],[3,4]] and offset 0 only 3 survives, while offset 1
        ' keeps [[1,0],[3,4]].
        If nDown <> 0 Then
            '下三角
            For kRow = 0 To nRows
                For kCol = 0 To nCols
                    If kRow < kCol Then
                        mtx(kRow, kCol) = 0
                        pMask(kRow, kCol) = 0
                    ElseIf kRow = kCol AndAlso nOffset = 0 Then
                        mtx(kRow, kCol) = 0
                        pMask(kRow, kCol) = 0
                    End If
                Next kCol
            Next kRow
        Else
            '上三角
            For kRow = 0 To nRows
                For kCol = 0 To nCols
                    ' Mirror of the lower case: entries below the diagonal are cleared, and the
                    ' diagonal goes too when the offset is 0.
                    If kRow > kCol Then
                        mtx(kRow, kCol) = 0
                        pMask(kRow, kCol) = 0
                    ElseIf kRow = kCol AndAlso nOffset = 0 Then
                        mtx(kRow, kCol) = 0
                        pMask(kRow, kCol) = 0
                    End If
                Next kCol
            Next kRow
        End If

        ' Zeroed entries also get a zero mask, so MStr receives them flagged the same way as
        ' entries MVal left unflagged.
        equMTri = MStr(mtx, pMask)

    End Function

#End Region

#Region " SLOPE761, JCORREL1164, T761 引数 2つの引数を持つ関数 "
    ''' <summary>
    ''' Computes a statistic over two paired data sets given as "first, second[, option]". Each set
    ''' is either an R..C..:R..C.. cell range or a matrix expression (M...(...) or braced). The
    ''' first set fills r and the second fills s. Only positions where both sides hold a value
    ''' become pairs. nFuncIndex then selects the statistic, and the option opt (default 0) picks a
    ''' variant.
    ''' </summary>
    Private Function equTwoRangeFuncs(tt As String,
                                      nIndexC As Integer,
                                      nIndexR As Integer,
                                      nDepth As Integer,
                                      nFuncIndex As TwoRangeFuncs,
                                      bHasOption As Boolean) As String

        Dim b As Integer
        Dim k1 As Integer   ' 2番目の範囲の開始列
        Dim r1 As Integer
        Dim k2 As Integer   ' 2番目の範囲の終了列
        Dim r2 As Integer
        Dim t1 As Integer   ' 2番目の範囲の開始行
        Dim t2 As Integer   ' 2番目の範囲の終了行
        Dim N1 As Integer
        Dim c1 As Integer
        Dim c2 As Integer
        Dim kRow As Integer
        Dim kCol As Integer
        Dim rMax As Integer
        Dim cMax As Integer
        Dim st As String

        Dim p1 As Integer
        Dim opt As Integer  ' オプション
        Dim stOpt As String  ' オプション

        Dim bIsColR As Boolean
        Dim bIsColS As Boolean
        Dim pColR(,) As Double
        Dim pColS(,) As Double
        Dim pMaskR(,) As Byte
        Dim pMaskS(,) As Byte


        b = FindComma(tt)
        If b = 0 Then
            equTwoRangeFuncs = PARAM_LACK
            Exit Function
        End If

        Dim equR As String = tt.Substring(0, b - 1).Trim()
        tt = tt.Substring(b).Trim()

        ' A second comma means a third argument; functions that take no option reject it as too
        ' many arguments.
        p1 = FindComma(tt)
        If p1 <> 0 Then
            If Not bHasOption Then
                equTwoRangeFuncs = PARAM_TOOMANY
                Exit Function
            End If

            stOpt = tt.Substring(p1).Trim()
            tt = tt.Substring(0, p1 - 1).Trim()

            ' The option must be a scalar expression; a range-shaped option is refused before
            ' evaluation.
            If stOpt Like "R*C*:R*C*" Then
                equTwoRangeFuncs = PARAM_INVALID
                Exit Function
            End If
            st = CellEval("=" + stOpt, nIndexC, nIndexR, nDepth)
            If String.IsNullOrEmpty(st) Then
                equTwoRangeFuncs = PARAM_LACK
                Exit Function
            ElseIf st(0) = "*"c Then
                equTwoRangeFuncs = st
                Exit Function
            End If
            opt = CInt(Val(st))
        End If

        ' GetRowColIndex returning True signals a parse failure. The two corners are resolved
        ' relative to the calling cell.
        If equR Like "R*C*:R*C*" Then
            b = equR.IndexOf(":"c) + 1
            If GetRowColIndex(equR.Substring(0, b - 1).Trim(), nIndexC, nIndexR, c1, r1) OrElse
               GetRowColIndex(equR.Substring(b).Trim(), nIndexC, nIndexR, c2, r2) Then
                equTwoRangeFuncs = PARAM_INVALID
                Exit Function
            End If

            ' A product that is zero or negative means the caller's index lies between the two
            ' bounds. For example, range R1C1:R5C1 evaluated from R3C1 gives 0 for columns and
            ' (1-3)*(5-3) = -4 for rows, so the cell would read itself.
            If (c1 - nIndexC) * (c2 - nIndexC) <= 0 AndAlso (r1 - nIndexR) * (r2 - nIndexR) <= 0 Then
                equTwoRangeFuncs = PARAM_SELFREF
                Exit Function
            End If

            ' The corners are normalised so r1 <= r2 and c1 <= c2, letting the loops below walk
            ' the range from its top-left corner.
            If r2 < r1 Then lswap(r1, r2)
            If c2 < c1 Then lswap(c1, c2)
        ElseIf equR Like "M*(*)" OrElse IsBraced(equR) Then
            st = MVal(equR, nIndexC, nIndexR, nDepth, pColR, pMaskR, False)
            If Not String.IsNullOrEmpty(st) Then
                equTwoRangeFuncs = st
                Exit Function
            End If
            bIsColR = True
        Else
            equTwoRangeFuncs = PARAM_INVALID
            Exit Function
        End If

        If tt Like "R*C*:R*C*" Then
            b = tt.IndexOf(":"c) + 1
            If GetRowColIndex(tt.Substring(0, b - 1).Trim(), nIndexC, nIndexR, k1, t1) OrElse
               GetRowColIndex(tt.Substring(b).Trim(), nIndexC, nIndexR, k2, t2) Then
                equTwoRangeFuncs = PARAM_INVALID
                Exit Function
            End If

            If (k1 - nIndexC) * (k2 - nIndexC) <= 0 AndAlso (t1 - nIndexR) * (t2 - nIndexR) <= 0 Then
                equTwoRangeFuncs = PARAM_SELFREF
                Exit Function
            End If

            If t2 < t1 Then lswap(t1, t2)
            If k2 < k1 Then lswap(k1, k2)
        ElseIf tt Like "M*(*)" OrElse IsBraced(tt) Then
            st = MVal(tt, nIndexC, nIndexR, nDepth, pColS, pMaskS, False)
            If Not String.IsNullOrEmpty(st) Then
                equTwoRangeFuncs = st
                Exit Function
            End If
            bIsColS = True
        Else
            equTwoRangeFuncs = PARAM_INVALID
            Exit Function
        End If

        ' The four branches check that both sets have identical shapes. They compare two matrices,
        ' a matrix with a range, a range with a matrix, or two ranges, measured as zero-based
        ' extents rMax and cMax.
        If bIsColR Then
            If bIsColS Then
                rMax = UBound(pColR, 1)
                cMax = UBound(pColR, 2)
                If UBound(pColS, 1) <> rMax OrElse
                   UBound(pColS, 2) <> cMax Then
                    equTwoRangeFuncs = PARAM_INVALID
                    Exit Function
                End If
                GoTo RangeKnown
            End If
        End If

        If bIsColR Then
            rMax = UBound(pColR, 1)
            cMax = UBound(pColR, 2)
            If (t2 - t1 = rMax AndAlso k2 - k1 = cMax) = False Then
                equTwoRangeFuncs = PARAM_INVALID
                Exit Function
            End If
            GoTo RangeKnown
        End If

        If bIsColS Then
            rMax = r2 - r1
            cMax = c2 - c1
            If UBound(pColS, 1) <> rMax OrElse
               UBound(pColS, 2) <> cMax Then
                equTwoRangeFuncs = PARAM_INVALID
                Exit Function
            End If
            GoTo RangeKnown
        End If

        ' Both are ranges: their height and width differences must match, e.g. R1C1:R5C1 pairs
        ' with R1C2:R5C2 but not with R1C2:R4C2.
        rMax = r2 - r1
        cMax = c2 - c1
        If t2 - t1 <> rMax OrElse k2 - k1 <> cMax Then
            equTwoRangeFuncs = PARAM_INVALID
            Exit Function
        End If

RangeKnown:
        ' nN is the number of positions; VB arrays declared with bound nN hold nN + 1 elements,
        ' enough for every pair.
        Dim nN As Integer = (cMax + 1) * (rMax + 1)
        Dim r(nN) As Double
        Dim s(nN) As Double
        Dim scR As String
        Dim scS As String
        Dim bSkipR As Boolean
        Dim bSkipS As Boolean

        N1 = 0
        ' The sets are walked in parallel, position by position. bSkipR and bSkipS mark that a
        ' value was found at that position; N1 counts only complete pairs.
        For kRow = 0 To rMax
            For kCol = 0 To cMax
                bSkipR = False
                If bIsColR Then
                    If pMaskR(kRow, kCol) Then
                        r(N1) = pColR(kRow, kCol)
                        bSkipR = True
                    End If
                Else
                    ' Non-empty cells are evaluated at their own coordinates, so formulas inside
                    ' the range are computed; an evaluation error aborts the whole function.
                    If Not String.IsNullOrEmpty(dt(c1 + kCol, r1 + kRow)) Then
                        scR = CellEval(dt(c1 + kCol, r1 + kRow), c1 + kCol, r1 + kRow, nDepth)
                        If IsStartWithAsterisk(scR) Then
                            equTwoRangeFuncs = scR
                            Exit Function
                        End If
                        r(N1) = CDbl(scR)
                        bSkipR = True
                    End If
                End If

                bSkipS = False
                If bIsColS Then
                    If pMaskS(kRow, kCol) Then
                        s(N1) = pColS(kRow, kCol)
                        bSkipS = True
                    End If
                Else
                    If Not String.IsNullOrEmpty(dt(k1 + kCol, t1 + kRow)) Then
                        scS = CellEval(dt(k1 + kCol, t1 + kRow), k1 + kCol, t1 + kRow, nDepth)
                        If IsStartWithAsterisk(scS) Then
                            equTwoRangeFuncs = scS
                            Exit Function
                        End If
                        s(N1) = CDbl(scS)
                        bSkipS = True
                    End If
                End If

                ' A position empty on both sides is skipped silently, but a value present on only
                ' one side makes the pairing ambiguous and is rejected.
                If bSkipR AndAlso bSkipS Then
                    N1 += 1
                ElseIf bSkipR OrElse bSkipS Then
                    equTwoRangeFuncs = PARAM_INVALID
                    Exit Function
                End If
            Next kCol
        Next kRow

        ' At least two complete pairs are required by every statistic below.
        If N1 < 2 Then
            equTwoRangeFuncs = PARAM_INVALID
            Exit Function
        End If

        Dim xMeanX As Double = 0
        Dim xMeanY As Double = 0
        Dim tx As Double
        Dim ty As Double
        Dim Sxx As Double = 0
        Dim Syy As Double = 0
        Dim Sxy As Double = 0
        Dim Slope As Double

        Select Case nFuncIndex
            Case TwoRangeFuncs.fnSlope, TwoRangeFuncs.fnIntercept
                ' Option 0 is ordinary least squares with the first set as x. For r = 1,2,3 and s
                ' = 2,4,7 the means are 2 and 13/3, with Sxx = 2 and Sxy = 5. That gives slope 2.5
                ' and intercept 13/3 - 5 ≈ -0.667.
                Select Case opt
                    Case 0
                        For c1 = 0 To N1 - 1
                            xMeanX += r(c1)
                            xMeanY += s(c1)
                        Next c1
                        xMeanX /= N1
                        xMeanY /= N1

                        For c1 = 0 To N1 - 1
                            tx = r(c1) - xMeanX
                            ty = s(c1) - xMeanY
                            Sxx += tx * tx
                            Sxy += tx * ty
                        Next c1

                        If Sxx = 0 Then
                            equTwoRangeFuncs = PARAM_INVALID
                            Exit Function
                        End If

                        Slope = Sxy / Sxx

                        If nFuncIndex = TwoRangeFuncs.fnSlope Then
                            equTwoRangeFuncs = CStr(Slope)
                        Else
                            equTwoRangeFuncs = CStr(xMeanY - Slope * xMeanX)
                        End If

                    ' Option 1 fits a line through the origin using raw sums: slope = Σxy / Σx²,
                    ' and the intercept is fixed at 0.
                    Case 1
                        If nFuncIndex = TwoRangeFuncs.fnSlope Then
                            For c1 = 0 To N1 - 1
                                Sxx += r(c1) * r(c1)
                                Sxy += r(c1) * s(c1)
                            Next c1

                            If Sxx = 0 Then
                                equTwoRangeFuncs = PARAM_INVALID
                                Exit Function
                            End If

                            equTwoRangeFuncs = CStr(Sxy / Sxx)
                        Else
                            equTwoRangeFuncs = CStr(0)
                        End If

                    ' Option 2 takes the slope as sign(Sxy)·sqrt(Syy/Sxx), the reduced major axis.
                    ' For the example above, Syy ≈ 12.667, so the slope is sqrt(6.333) ≈ 2.517.
                    Case 2
                        For c1 = 0 To N1 - 1
                            xMeanX += r(c1)
                            xMeanY += s(c1)
                        Next c1
                        xMeanX /= N1
                        xMeanY /= N1

                        For c1 = 0 To N1 - 1
                            tx = r(c1) - xMeanX
                            ty = s(c1) - xMeanY
                            Sxx += tx * tx
                            Syy += ty * ty
                            Sxy += tx * ty
                        Next c1

                        If Sxx = 0 OrElse Syy = 0 Then
                            equTwoRangeFuncs = PARAM_INVALID
                            Exit Function
                        End If

                        ' With no correlation the sign is zero. Slope then reports 0 only when y
                        ' varies no more than x, and the intercept is refused.
                        If Sxy = 0 Then
                            If nFuncIndex = TwoRangeFuncs.fnSlope Then
                                If Syy > Sxx Then
                                    equTwoRangeFuncs = PARAM_INVALID
                                Else
                                    equTwoRangeFuncs = CStr(0)
                                End If
                            Else
                                equTwoRangeFuncs = PARAM_INVALID
                            End If
                            Exit Function
                        End If

                        Slope = Math.Sign(Sxy) * Math.Sqrt(Syy / Sxx)

                        If nFuncIndex = TwoRangeFuncs.fnSlope Then
                            equTwoRangeFuncs = CStr(Slope)
                        Else
                            equTwoRangeFuncs = CStr(xMeanY - Slope * xMeanX)
                        End If
                    ' Option 3 is the same reduced-major-axis slope through the origin using
                    ' uncentred sums; its intercept is 0.
                    Case 3
                        If nFuncIndex = TwoRangeFuncs.fnSlope Then
                            For c1 = 0 To N1 - 1
                                Sxx += r(c1) * r(c1)
                                Syy += s(c1) * s(c1)
                                Sxy += r(c1) * s(c1)
                            Next c1

                            If Sxx = 0 OrElse Syy = 0 Then
                                equTwoRangeFuncs = PARAM_INVALID
                                Exit Function
                            End If

                            If Sxy = 0 Then
                                If Syy > Sxx Then
                                    equTwoRangeFuncs = PARAM_INVALID
                                Else
                                    equTwoRangeFuncs = CStr(0)
                                End If
                                Exit Function
                            End If

                            equTwoRangeFuncs = CStr(Math.Sign(Sxy) * Math.Sqrt(Syy / Sxx))
                        Else
                            equTwoRangeFuncs = CStr(0)
                        End If
                    ' Option 4 uses the major-axis (orthogonal) slope. Unlike the other options,
                    ' zero spread in either set returns NaN text instead of an error constant.
                    Case 4
                        For c1 = 0 To N1 - 1
                            xMeanX += r(c1)
                            xMeanY += s(c1)
                        Next c1
                        xMeanX /= N1
                        xMeanY /= N1

                        For c1 = 0 To N1 - 1
                            tx = r(c1) - xMeanX
                            ty = s(c1) - xMeanY
                            Sxx += tx * tx
                            Syy += ty * ty
                            Sxy += tx * ty
                        Next c1

                        If Sxx = 0 OrElse Syy = 0 Then
                            equTwoRangeFuncs = CStr(Double.NaN)
                            Exit Function
                        End If

                        If Sxy = 0 Then
                            If nFuncIndex = TwoRangeFuncs.fnSlope Then
                                If Syy > Sxx Then
                                    equTwoRangeFuncs = PARAM_INVALID
                                Else
                                    equTwoRangeFuncs = CStr(0)
                                End If
                            Else
                                equTwoRangeFuncs = PARAM_INVALID
                            End If
                            Exit Function
                        End If

                        ' Slope = (Syy - Sxx + sqrt((Syy - Sxx)² + 4Sxy²)) / (2Sxy), which
                        ' minimises perpendicular distances to the line; Sxy is nonzero here after
                        ' the check above.
                        Slope = (Syy - Sxx + Math.Sqrt((Syy - Sxx) * (Syy - Sxx) + 4.0 * Sxy * Sxy)) / (2.0 * Sxy)
                        If nFuncIndex = TwoRangeFuncs.fnSlope Then
                            equTwoRangeFuncs = CStr(Slope)
                        Else
                            equTwoRangeFuncs = CStr(xMeanY - Slope * xMeanX)
                        End If
                    ' Option 5 is the major-axis slope through the origin with uncentred sums; the
                    ' intercept is 0.
                    Case 5
                        For c1 = 0 To N1 - 1
                            Sxx += r(c1) * r(c1)
                            Syy += s(c1) * s(c1)
                            Sxy += r(c1) * s(c1)
                        Next c1

                        If Sxx = 0 OrElse Syy = 0 Then
                            equTwoRangeFuncs = PARAM_INVALID
                            Exit Function
                        End If

                        If Sxy = 0 Then
                            If nFuncIndex = TwoRangeFuncs.fnSlope Then
                                If Syy > Sxx Then
                                    equTwoRangeFuncs = PARAM_INVALID
                                Else
                                    equTwoRangeFuncs = CStr(0)
                                End If
                            Else
                                equTwoRangeFuncs = PARAM_INVALID
                            End If
                            Exit Function
                        End If

                        Slope = (Syy - Sxx + Math.Sqrt((Syy - Sxx) * (Syy - Sxx) + 4.0 * Sxy * Sxy)) / (2.0 * Sxy)
                        If nFuncIndex = TwoRangeFuncs.fnSlope Then
                            equTwoRangeFuncs = CStr(Slope)
                        Else
                            equTwoRangeFuncs = CStr(0)
                        End If
                    Case Else
                        equTwoRangeFuncs = PARAM_INVALID
                        Exit Function
                End Select
            ' Paired t statistic on the differences r - s, with r overwritten in place. For r =
            ' 5,7,9 and s = 4,5,6 the differences 1,2,3 have mean 2 and Sxx = 2. So t = 2 /
            ' sqrt(2/2/3) ≈ 3.464 with 2 degrees of freedom.
            Case TwoRangeFuncs.fnPairedT
                For c1 = 0 To N1 - 1
                    r(c1) -= s(c1)
                    xMeanX += r(c1)
                Next c1

                xMeanX /= N1

                For c1 = 0 To N1 - 1
                    tx = r(c1) - xMeanX
                    Sxx += tx * tx
                Next c1

                If Sxx = 0 Or N1 <= 1 Then
                    equTwoRangeFuncs = DIV_BYZERO
                    Exit Function
                End If
                xMeanY = Math.Abs(xMeanX) / Math.Sqrt(Sxx / (N1 - 1) / N1)
                ' A nonzero option returns t itself. Otherwise T and df are set via NumSet and
                ' twice the value of p_t(T,df) is returned.
                If opt Then
                    equTwoRangeFuncs = CStr(xMeanY)
                Else
                    NumSet("T", xMeanY)
                    NumSet("df", N1 - 1)
                    equTwoRangeFuncs = CStr(2.0 * Eval("p_t(T,df)").Real)
                End If
                Exit Function


            ' Pearson correlation Sxy/sqrt(Sxx·Syy). A nonzero option uses values from rank2
            ' instead of the raw data. For the example pairs, 5 / sqrt(2 · 12.667) ≈ 0.993.
            Case TwoRangeFuncs.fnCorrel
                '相関係数
                If opt Then
                    'ランク相関
                    xMeanX = (N1 + 1) * 0.5
                    ' Ranks of 1..N1 average (N1 + 1)/2, so that single centre serves both
                    ' sequences.
                    For c1 = 0 To N1 - 1
                        tx = rank2(r(c1), r, N1) - xMeanX
                        ty = rank2(s(c1), s, N1) - xMeanX
                        Sxx += tx * tx
                        Sxy += ty * tx
                        Syy += ty * ty
                    Next c1
                Else
                    'プレーン相関
                    For c1 = 0 To N1 - 1
                        xMeanX += r(c1)
                        xMeanY += s(c1)
                    Next c1
                    xMeanX /= N1
                    xMeanY /= N1

                    For c1 = 0 To N1 - 1
                        tx = r(c1) - xMeanX
                        ty = s(c1) - xMeanY
                        Sxx += tx * tx
                        Sxy += ty * tx
                        Syy += ty * ty
                    Next c1
                End If
                ' A constant set has zero spread, and the correlation is undefined.
                If Sxx = 0 Or Syy = 0 Then
                    equTwoRangeFuncs = DIV_BYZERO
                    Exit Function
                Else
                    equTwoRangeFuncs = CStr(Sxy / Math.Sqrt(Sxx) / Math.Sqrt(Syy))
                End If
                Exit Function

            ' Sample covariance divides Sxy by N1 - 1; the example pairs give 5/2 = 2.5.
            Case TwoRangeFuncs.fnCov
                '不偏分散共分散
                If N1 = 1 Then
                    equTwoRangeFuncs = DIV_BYZERO
                    Exit Function
                End If
                For c1 = 0 To N1 - 1
                    xMeanX += r(c1)
                    xMeanY += s(c1)
                Next c1
                xMeanX /= N1
                xMeanY /= N1

                For c1 = 0 To N1 - 1
                    tx = r(c1) - xMeanX
                    ty = s(c1) - xMeanY
                    Sxy += ty * tx
                Next c1

                equTwoRangeFuncs = CStr(Sxy / (N1 - 1))

            Case TwoRangeFuncs.fnCovP
                '　標本分散共分散
                For c1 = 0 To N1 - 1
                    xMeanX += r(c1)
                    xMeanY += s(c1)
                Next c1
                xMeanX /= N1
                xMeanY /= N1

                For c1 = 0 To N1 - 1
                    tx = r(c1) - xMeanX
                    ty = s(c1) - xMeanY
                    Sxy += ty * tx
                Next c1

                ' Population covariance divides by N1 instead; the example pairs give 5/3 ≈ 1.667.
                equTwoRangeFuncs = CStr(Sxy / N1)

            Case TwoRangeFuncs.fnWilcoxon
                ' The paired arrays and the count N1 are handed to Wilcoxon with the option
                ' unchanged; only the first N1 entries hold pairs.
                equTwoRangeFuncs = CStr(Wilcoxon(r, s, N1, opt))
                Exit Function
            Case TwoRangeFuncs.fnPCorrel
                ' Bit 1 of the option selects rank correlation. Options 0 and 1 return a p-value,
                ' and larger options return the t statistic. So 0 means plain with p, 1 rank with
                ' p, 2 plain t and 3 rank t.
                If opt And 1 Then
                    'ランク相関
                    xMeanX = (N1 + 1) * 0.5
                    For c1 = 0 To N1 - 1
                        tx = rank2(r(c1), r, N1) - xMeanX
                        ty = rank2(s(c1), s, N1) - xMeanX
                        Sxx += tx * tx
                        Sxy += ty * tx
                        Syy += ty * ty
                    Next c1
                Else
                    'プレーン相関
                    For c1 = 0 To N1 - 1
                        xMeanX += r(c1)
                        xMeanY += s(c1)
                    Next c1
                    xMeanX /= N1
                    xMeanY /= N1

                    For c1 = 0 To N1 - 1
                        tx = r(c1) - xMeanX
                        ty = s(c1) - xMeanY
                        Sxx += tx * tx
                        Sxy += ty * tx
                        Syy += ty * ty
                    Next c1
                End If
                If Sxx = 0 Or Syy = 0 Then
                    equTwoRangeFuncs = DIV_BYZERO
                    Exit Function
                Else
                    Dim ss As Double
                    Dim uu As Double

                    ss = Sxy / Math.Sqrt(Sxx) / Math.Sqrt(Syy)
                    ' t = r·sqrt(N1 - 2)/sqrt(1 - r²). For the example pairs r ≈ 0.9934, so t ≈
                    ' 0.9934 / 0.1147 ≈ 8.66 with N1 - 2 = 1 degree of freedom.
                    uu = ss * Math.Sqrt(N1 - 2) / Math.Sqrt(1 - ss * ss)
                    If opt <= 1 Then
                        NumSet("T", uu)
                        NumSet("df", N1 - 2)
                        equTwoRangeFuncs = CStr(2.0 * Eval("p_t(T,df)").Real)
                    Else
                        equTwoRangeFuncs = CStr(uu)
                    End If
                    Exit Function
                End If

            Case Else
                ' Function indices without a branch here produce an empty result.
                equTwoRangeFuncs = ""
        End Select

    End Function

#End Region

End Class
