' Computes pairwise Tukey-style comparisons for the spreadsheet formula
' =tukey(matrix,[ftype],[btype],[class]), and provides a separate merge step for sorting records
' by text. equTukey checks the optional arguments through CellEval and loads the matrix through
' MVal. It can transpose the matrix so that the second index always holds groups, then drops or
' rejects incomplete rows. It runs one of four variance models and passes group means, error
' variance and degrees of freedom to external p-value routines. Their row-major results become a
' square group-by-group matrix that MStr formats, with only one triangle and the diagonal flagged
' for display.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    '/indexed function message

    Private Sub MergeText(ByVal arr() As modMain.DoubleLong, ByVal tmp() As modMain.DoubleLong, ByVal iLeft As Integer, ByVal iMid As Integer, ByVal iRight As Integer)
        ' Merges two adjacent sorted runs, arr(iLeft..iMid) and arr(iMid+1..iRight), by their Text
        ' field into tmp, then copies the merged range back; tmp must cover the same indices. An
        ' array is a reference, so the caller sees the reordered elements even though arr is
        ' passed ByVal.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' マージ
        i = iLeft
        j = iMid + 1                ' j は後半インデックス
        k = iLeft                   ' k は一時配列インデックス

        ' bSortInv selects descending order. In both directions a tie takes the left run's element
        ' first (>= or <=), so equal keys keep their relative order and a merge sort built on this
        ' stays stable.
        If bSortInv Then
            ' 前半部分と後半部分とを一時配列tmp(k) に書き込む
            Do While (i <= iMid And j <= iRight)
                If arr(i).Text >= arr(j).Text Then
                    tmp(k) = arr(i)
                    i = i + 1
                Else
                    tmp(k) = arr(j)
                    j = j + 1
                End If
                k = k + 1
            Loop
        Else
            ' 前半部分と後半部分とを一時配列tmp(k) に書き込む
            Do While (i <= iMid And j <= iRight)
                If arr(i).Text <= arr(j).Text Then
                    tmp(k) = arr(i)
                    i = i + 1
                Else
                    tmp(k) = arr(j)
                    j = j + 1
                End If
                k = k + 1
            Loop
        End If


        ' 前半部分が残っている場合
        Do While i <= iMid
            ' Only one of the two tail loops has work to do, because the merge loop stops when
            ' either run is used up; the remaining run is already ordered and is copied as is.
            tmp(k) = arr(i)
            i = i + 1
            k = k + 1
        Loop

        ' 後半部分が残っている場合
        Do While j <= iRight
            tmp(k) = arr(j)
            j = j + 1
            k = k + 1
        Loop

        '' ソートされたデータを元の配列に戻す
        For k = iLeft To iRight
            ' Only iLeft..iRight is written back, so the rest of arr is untouched and one tmp
            ' buffer can serve every merge of a sort.
            arr(k) = tmp(k)
        Next k

    End Sub
    ' =tukey(matrix,[ftype],[btype],[class])
    Private Function equTukey(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String

        '   tukey検定の計算

        Dim x#(,)
        ' Returns the formatted result matrix, or at the first failed check an error string
        ' (PARAM_TOOMANY, PARAM_INVALID, DATA_LACK, CALC_ERROR, "*DLL_ERROR*" or whatever MVal
        ' reports). x holds the loaded values and bUT per-cell flags, where 1 marks a usable
        ' value; y and bUX hold the same data with observations (blocks) on the first index and
        ' groups on the second.
        Dim y#(,)
        Dim t#()
        Dim f%()

        Dim bUT As Byte(,)
        Dim bUX As Byte(,)

        ' Scratch value reused as a deviation from a mean and later as the q statistic of a pair.
        Dim yiDiffYDpt As Double

        Dim eqType As Integer
        Dim stdType As Integer
        Dim isClass As Integer
        Dim tmpStr As String
        Dim nP As Integer

        ' Defaults when an argument is omitted: ftype 0 keeps the orientation, btype 0 is the
        ' one-way model, class 0 shows p-values.
        eqType = 0
        isClass = 0
        stdType = 0
        tmpStr = ""
        Dim tmpStr2 As String = ""
        Dim tmpStr3 As String = ""

        '       tt:ftype,btype,class
        nP = FindComma(tt)
        ' The slicing treats nP as a 1-based comma position: with nP = 6 for "A1:C5,1",
        ' Substring(6) gives "1" and Substring(0, 5) gives "A1:C5". Each level splits off one more
        ' argument.
        If nP > 0 Then
            tmpStr = tt.Substring(nP).Trim
            tt = tt.Substring(0, nP - 1).Trim()

            nP = FindComma(tmpStr)
            If nP > 0 Then
                tmpStr2 = tmpStr.Substring(nP).Trim
                tmpStr = tmpStr.Substring(0, nP - 1).Trim()

                nP = FindComma(tmpStr2)
                If nP > 0 Then
                    tmpStr3 = tmpStr2.Substring(nP).Trim
                    tmpStr2 = tmpStr2.Substring(0, nP - 1).Trim()

                    nP = FindComma(tmpStr3)
                    ' A comma in the fourth piece means more than four arguments.
                    If nP <> 0 Then
                        equTukey = PARAM_TOOMANY
                        Exit Function
                    End If
                End If
            End If
        End If

        If Not String.IsNullOrEmpty(tmpStr) Then

            ' Each optional argument is evaluated as a formula in the calling cell's context, so
            ' it may be a constant, a reference or an expression, but its result must be numeric.
            tmpStr = CellEval("=" + (tmpStr), nIndexC, nIndexR, nDepth)

            If Not IsNumeric(tmpStr) Then
                equTukey = PARAM_INVALID
                Exit Function
            End If

            ' Abs makes -1 act as 1, and CInt rounds to the nearest even integer, so 0.5 becomes 0
            ' while 1.5 becomes 2 and is rejected.
            eqType = CInt(Abs(Val(tmpStr)))
            If eqType <> 0 And eqType <> 1 Then
                equTukey = PARAM_INVALID
                Exit Function
            End If
        End If

        If Not String.IsNullOrEmpty(tmpStr2) Then

            tmpStr2 = CellEval("=" + (tmpStr2), nIndexC, nIndexR, nDepth)

            If Not IsNumeric(tmpStr2) Then
                equTukey = PARAM_INVALID
                Exit Function
            End If

            ' btype 0 pools within-group variance and allows missing cells; 1 passes complete
            ' blocks to PairedTukeyLikePValuesMatrix; 2 takes the residual of a block-by-group
            ' decomposition; 3 does the same with its degrees of freedom scaled by a correction
            ' factor.
            stdType = CInt(Val(tmpStr2))
            If stdType < 0 Or stdType > 3 Then
                equTukey = PARAM_INVALID
                Exit Function
            End If
        End If

        If Not String.IsNullOrEmpty(tmpStr3) Then

            tmpStr3 = CellEval("=" + (tmpStr3), nIndexC, nIndexR, nDepth)

            If Not IsNumeric(tmpStr3) Then
                equTukey = PARAM_INVALID
                Exit Function
            End If

            ' class decides what each off-diagonal cell shows: 0 the p-value, 1 the q statistic, 2
            ' the absolute difference of the two group means.
            isClass = CInt(Val(tmpStr3))
            If isClass < 0 Or isClass > 2 Then
                equTukey = PARAM_INVALID
                Exit Function
            End If
        End If


        ' A non-empty return from MVal is an error text and is passed through unchanged.
        tmpStr = MVal(tt, nIndexC, nIndexR, nDepth, x, bUT, False)
        If Not String.IsNullOrEmpty(tmpStr) Then
            equTukey = tmpStr
            Exit Function
        End If


        Dim nCol%, nRow%      'x a matrix cnt

        ' UBound gives upper indices, so each size is one larger than these values.
        nCol = UBound(x, 1)
        nRow = UBound(x, 2)

        Dim ii%, jj%          'x loop cnt


        '   transpose matrix
        Dim nR%         'y size

        Dim nL%         'z size

        ' With ftype 0 the arrays are shared rather than copied. With ftype 1 both values and
        ' flags are transposed, so the other dimension of the input becomes the groups.
        If (eqType = 0) Then

            y = x
            bUX = bUT
            nR = nCol
            nL = nRow

        Else

            ReDim y(nRow, nCol)
            ReDim bUX(nRow, nCol)

            For ii = 0 To nCol
                For jj = 0 To nRow
                    y(jj, ii) = x(ii, jj)
                    bUX(jj, ii) = bUT(ii, jj)
                Next
            Next

            nR = nRow
            nL = nCol

        End If

        Dim nTR% '//UBound(ry,1)
        ' nTR counts observations per group and nTL counts groups; a pairwise comparison needs at
        ' least two groups.
        nTR = nR + 1

        ' cnt has normal data
        Dim nTL% '//UBound(ry,2)
        nTL = nL + 1

        If nTL <= 1 Then
            equTukey = DATA_LACK
            Exit Function
        End If


        ' 欠損データを除く
        Dim vs#(,)
        Dim us As Byte(,)
        Dim cL%

        ' btype 0 keeps missing cells and handles them per group. Every other model needs complete
        ' rows: a row with no values is skipped, and a row missing only some values ends the call
        ' with DATA_LACK.
        If stdType = 0 Then

            vs = y
            us = bUX
            cL = nTR

        Else

            '   count normal data into column
            Dim nLineCnt%
            cL = 0


            ' The first pass only counts usable rows so that vs and us can be sized. The second
            ' pass repeats the same checks and copies those rows in order, so nC ends equal to cL.
            ' Example: rows flagged (1,1,1), (0,0,0), (1,1,1) give cL = 2, and the empty middle
            ' row is dropped.
            For ii = 0 To nTR - 1
                nLineCnt = 0
                For jj = 0 To nTL - 1
                    If bUX(ii, jj) = 1 Then
                        nLineCnt = nLineCnt + 1
                    End If
                Next

                '   ignore nothing line
                If nLineCnt > 0 Then

                    ' not nomal line at row
                    If nLineCnt < nTL Then
                        equTukey = DATA_LACK
                        Exit Function
                    End If

                    cL = cL + 1

                End If
            Next

            If cL <= 1 Then
                equTukey = DATA_LACK
                Exit Function

            Else

                '    center ,group value
                ReDim vs(cL - 1, nTL - 1)
                ReDim us(cL - 1, nTL - 1)

                Dim nC%

                nC = 0
                For ii = 0 To nTR - 1
                    nLineCnt = 0
                    For jj = 0 To nTL - 1
                        If bUX(ii, jj) = 1 Then
                            nLineCnt = nLineCnt + 1
                        End If
                    Next

                    '   ignore nothing line
                    If nLineCnt > 0 Then

                        ' not nomal line at row
                        If nLineCnt < nTL Then
                            equTukey = DATA_LACK
                            Exit Function
                        End If

                        For jj = 0 To nTL - 1
                            vs(nC, jj) = y(ii, jj)
                            ' A copied row is complete, so all of its flags are set.
                            us(nC, jj) = 1
                        Next

                        nC = nC + 1

                    End If
                Next

            End If

        End If


        'システム使用の場合に
        nTR = cL

        ' From here on nTR is the number of kept rows (unchanged for btype 0). Two are needed so
        ' that each model has a variance to estimate.
        If nTR <= 1 Then
            equTukey = DATA_LACK
            Exit Function
        End If


        Dim dMatAns#(,)
        Dim uMatAns(,) As Byte

        ' dMatAns holds one value per ordered pair of groups. uMatAns marks which cells MStr
        ' shows; it starts fully set and is cleared below the diagonal later.
        ReDim dMatAns(nTL - 1, nTL - 1)
        ReDim uMatAns(nTL - 1, nTL - 1)


        For ii = 0 To nTL - 1
            For jj = 0 To nTL - 1
                uMatAns(ii, jj) = 1
            Next

        Next

        ReDim t(nTL - 1)
        ReDim f(nTL - 1)

        Dim varYY#
        Dim denomTmp#
        Dim cnType As Integer

        varYY = 0.0
        denomTmp = 0.0
        cnType = 0

        Dim sumGrp#

        ' Group means t and counts f use only flagged cells, so under btype 0 each group can have
        ' its own size. A group with no value has no mean and ends the call.
        For jj = 0 To nTL - 1

            sumGrp = 0
            f(jj) = 0

            For ii = 0 To nTR - 1

                If us(ii, jj) = 1 Then

                    sumGrp = sumGrp + vs(ii, jj)
                    f(jj) = f(jj) + 1

                End If

            Next

            If f(jj) <= 0 Then
                equTukey = DATA_LACK
                Exit Function

            End If

            t(jj) = sumGrp / f(jj)

        Next

        Dim meanYY#

        Const ZERO As Double = 0.0

        Dim gCntTmp As Integer
        Dim bIDMeanEQ As Boolean

        Dim pOut#()
        Dim tOut() As Double
        Dim qOut() As Double

        Select Case stdType

            Case 0

                gCntTmp = 0
                meanYY = 0

                bIDMeanEQ = True


                For jj = 0 To nTL - 1

                    ' Each group needs two values to contribute to the within-group variance; this
                    ' also keeps the degrees of freedom N - k positive.
                    If f(jj) < 2 Then
                        equTukey = DATA_LACK
                        Exit Function

                    End If

                    gCntTmp = gCntTmp + f(jj)

                Next


                For jj = 0 To nTL - 1

                    For ii = 0 To nTR - 1

                        If us(ii, jj) = 1 Then

                            ' Pooled sum of squared deviations of each value from its own group's
                            ' mean.
                            yiDiffYDpt = vs(ii, jj) - t(jj)
                            meanYY = meanYY + yiDiffYDpt * yiDiffYDpt

                        End If

                    Next

                Next


                ' Error degrees of freedom are total count minus group count. Example: sizes 3, 3
                ' and 4 give 10 - 3 = 7, and varYY is the pooled sum of squares divided by 7.
                denomTmp = gCntTmp - nTL

                If denomTmp <= ZERO Then

                    equTukey = CALC_ERROR
                    Exit Function

                End If

                varYY = meanYY / denomTmp

                If varYY < ZERO Then
                    '計算不能

                    equTukey = CALC_ERROR
                    Exit Function

                End If

                'check groupCnt' same
                For jj = 1 To nTL - 1

                    ' Equal group sizes select TukeyClassicPValuesMatrix and unequal sizes select
                    ' TukeyKramerPValuesMatrix; both receive the same arguments.
                    If f(jj) <> f(0) Then
                        bIDMeanEQ = False
                        Exit For

                    End If

                Next

                ' Results come back row-major: pair (ii, jj) is at ii * nTL + jj, so with 3 groups
                ' pair (1, 2) is element 5. A routine return of 0 ends the call with
                ' "*DLL_ERROR*".
                ReDim pOut(nTL * nTL - 1)
                ReDim qOut(nTL * nTL - 1)

                If bIDMeanEQ Then

                    If TukeyClassicPValuesMatrix(t(0), f(0), nTL, varYY, denomTmp, pOut(0), qOut(0)) = 0 Then
                        equTukey = "*DLL_ERROR*"
                        Exit Function

                    End If

                Else

                    If TukeyKramerPValuesMatrix(t(0), f(0), nTL, varYY, denomTmp, pOut(0), qOut(0)) = 0 Then
                        equTukey = "*DLL_ERROR*"
                        Exit Function

                    End If

                End If

                ' cnType 0 sends the output stage to the branch that reads qOut or derives q
                ' itself.
                cnType = 0

            Case 1

                Dim x3#()

                ReDim x3(nTR * nTL - 1)
                For ii = 0 To nTR - 1

                    For jj = 0 To nTL - 1

                        If us(ii, jj) <> 1 Then
                            equTukey = DATA_LACK
                            Exit Function
                        End If

                        ' Values are flattened row by row, with observation ii and group jj at ii
                        ' * nTL + jj, for the external routine that fills pOut and tOut.
                        x3(ii * nTL + jj) = vs(ii, jj)

                    Next

                Next

                ReDim pOut(nTL * nTL - 1)
                ReDim tOut(nTL * nTL - 1)

                If PairedTukeyLikePValuesMatrix(x3(0), nTR, nTL, (1000000), CUInt(12345), pOut(0), tOut(0)) = 0 Then
                    equTukey = "*DLL_ERROR*"
                    Exit Function

                End If

                ' cnType 2 makes the output stage read statistics from tOut.
                cnType = 2

            Case 2, 3

                Dim vTerm1#, vTerm2#, Vterm3#

                Dim tMean#()

                Dim gMean#

                ' Two-way decomposition without replication: the total sum of squares about the
                ' grand mean, minus the block (row) part and the group (column) part, leaves the
                ' residual used as error variance.
                gMean = 0.0
                ReDim tMean(nTR - 1)
                Vterm3 = 0.0
                vTerm1 = 0.0
                vTerm2 = 0.0

                For ii = 0 To nTR - 1

                    For jj = 0 To nTL - 1

                        gMean = gMean + vs(ii, jj)

                    Next

                Next

                ' Every cell is present here, so the grand mean divides by nTR * nTL and each
                ' block mean by nTL.
                gMean = gMean / (nTR * nTL)

                For ii = 0 To nTR - 1
                    tMean(ii) = 0

                    For jj = 0 To nTL - 1 ''' 20201126 nTR->nTL
                        tMean(ii) = tMean(ii) + vs(ii, jj)
                    Next

                    tMean(ii) = tMean(ii) / (nTL)

                Next

                ''var of data

                For ii = 0 To nTR - 1

                    For jj = 0 To nTL - 1

                        yiDiffYDpt = vs(ii, jj) - gMean

                        Vterm3 = Vterm3 + yiDiffYDpt * yiDiffYDpt

                    Next
                Next

                ''var of block 

                For ii = 0 To nTR - 1

                    yiDiffYDpt = tMean(ii) - gMean

                    ' The block sum weights each block-mean deviation by its nTL values. The group
                    ' sum below weights by the nTR blocks, using t(jj), which is already the full
                    ' column mean.
                    vTerm1 = vTerm1 + nTL * yiDiffYDpt * yiDiffYDpt

                Next

                ''var of treat

                For jj = 0 To nTL - 1

                    yiDiffYDpt = t(jj) - gMean

                    vTerm2 = vTerm2 + nTR * yiDiffYDpt * yiDiffYDpt

                Next


                ' vTerm2 is reused for the residual. Rounding can push it slightly below zero, so
                ' it is clamped at zero.
                vTerm2 = Vterm3 - vTerm1 - vTerm2

                If vTerm2 < 0.0 Then
                    vTerm2 = 0.0
                End If

                ''var of error
                denomTmp = (nTR - 1) * (nTL - 1)

                ' Residual degrees of freedom are (blocks - 1)(groups - 1); 4 blocks and 3 groups
                ' give 3 * 2 = 6.
                If denomTmp <= ZERO Then
                    '計算不能

                    equTukey = CALC_ERROR

                    Exit Function

                End If

                varYY = vTerm2 / denomTmp

                If varYY < ZERO Then
                    '計算不能

                    equTukey = CALC_ERROR
                    Exit Function

                End If


                ' btype 3 estimates a correction factor from the group covariance matrix and
                ' scales only the degrees of freedom passed on; varYY keeps its uncorrected
                ' divisor.
                If stdType = 3 Then

                    Dim vk# = 1.0
                    Dim vik#(,)
                    Dim vjk#(,)

                    ReDim vik(nTL - 1, nTL - 1)
                    ReDim vjk(nTL - 1, nTL - 1)


                    Dim numer# = 0.0
                    Dim denom2# = 0.0

                    Dim vMean# = 0.0

                    Dim sumVij#
                    Dim kk%

                    For ii = 0 To nTL - 1

                        For jj = 0 To nTL - 1

                            sumVij = 0.0

                            For kk = 0 To nTR - 1

                                sumVij = sumVij + (vs(kk, ii) - t(ii)) * (vs(kk, jj) - t(jj))

                            Next

                            ' Sample covariance between groups ii and jj across blocks, divided by
                            ' nTR - 1.
                            vik(ii, jj) = sumVij / (nTR - 1)

                        Next

                    Next

                    For ii = 0 To nTL - 1

                        For jj = 0 To nTL - 1

                            vMean = vMean + vik(ii, jj)

                        Next

                    Next

                    '    //行，列　平均　の2元平均をひく

                    vMean = vMean / (nTL * nTL)

                    Dim vt1#
                    Dim vt2#

                    For ii = 0 To nTL - 1

                        vt1 = 0.0

                        For jj = 0 To nTL - 1

                            vt1 = vt1 + vik(ii, jj)

                        Next

                        vt1 = vt1 / (nTL)

                        For jj = 0 To nTL - 1

                            vt2 = 0.0

                            For kk = 0 To nTL - 1

                                vt2 = vt2 + vik(kk, jj)

                            Next

                            vt2 = vt2 / (nTL)

                            ' Double centering: subtract the cell's row mean and column mean and
                            ' add back the overall mean. vt2 is recomputed for every cell.
                            vjk(ii, jj) = vik(ii, jj) - vt1 - vt2 + vMean

                        Next

                    Next


                    ' numer is the trace of the centered matrix and denom2 the sum of its squared
                    ' entries, since the matrix is symmetric. vk = trace² / ((k - 1) · sum of
                    ' squares) is the Greenhouse–Geisser form.
                    For ii = 0 To nTL - 1

                        numer = numer + vjk(ii, ii)

                        For jj = 0 To nTL - 1

                            denom2 = denom2 + vjk(ii, jj) * vjk(jj, ii)

                        Next

                    Next

                    If nTL > 1 Then
                        If denom2 > 0 Then

                            vk = numer * numer / ((nTL - 1) * denom2)

                            ' vk is kept within [1/(k - 1), 1]. With 3 groups a factor of 0.3
                            ' becomes 0.5, so 6 residual degrees of freedom become 3. A zero
                            ' denom2 leaves them uncorrected.
                            If vk < 1.0 / (nTL - 1) Then
                                vk = 1.0 / (nTL - 1)

                            End If

                            If vk > 1 Then
                                vk = 1

                            End If

                        Else
                            vk = 1
                        End If

                    Else
                        vk = 1
                    End If

                    denomTmp = denomTmp * vk

                    If denomTmp <= ZERO Then

                        equTukey = CALC_ERROR
                        Exit Function

                    End If

                End If


                ReDim pOut(nTL * nTL - 1)
                ReDim tOut(nTL * nTL - 1)

                ' Receives group means, group count, error variance, the possibly corrected
                ' degrees of freedom and the block count, and fills pOut and tOut row-major.
                If RMTukeyLikePValuesMatrix(t(0), nTL, varYY, denomTmp, nTR, (1000000), CUInt(12345), pOut(0), tOut(0)) = 0 Then
                    equTukey = "*DLL_ERROR*"
                    Exit Function

                End If

                cnType = 2


            Case Else
                equTukey = PARAM_INVALID
                Exit Function

        End Select

        Dim pT As Double
        Dim GC# '//upper value of G

        ' cnType 2 (btype 1, 2 or 3) reads statistics from tOut; cnType 0 (btype 0) takes them
        ' from qOut or derives them.
        If cnType = 2 Then

            For ii = 0 To nTL - 1
                For jj = 0 To nTL - 1

                    ' A group compared with itself shows 0 as a statistic or difference and 1 as a
                    ' p-value.
                    If ii = jj Then

                        Select Case isClass

                            Case 1, 2

                                dMatAns(ii, jj) = 0.0

                            Case Else

                                dMatAns(ii, jj) = 1.0

                        End Select

                        Continue For

                    End If

                    Select Case isClass

                        Case 1

                            ' √2 · |t| puts the routine's t-like value on the studentized-range
                            ' scale; t = 2 gives about 2.83.
                            dMatAns(ii, jj) = System.Math.Sqrt(2) * System.Math.Abs(tOut(ii * nTL + jj))
                            Continue For

                        Case 2

                            dMatAns(ii, jj) = System.Math.Abs(t(ii) - t(jj))
                            Continue For

                    End Select

                    dMatAns(ii, jj) = pOut(ii * nTL + jj)

                Next

            Next

        Else
            For ii = 0 To nTL - 1
                For jj = 0 To nTL - 1

                    If ii = jj Then

                        Select Case isClass

                            Case 1, 2

                                dMatAns(ii, jj) = 0.0

                            Case Else

                                dMatAns(ii, jj) = 1.0

                        End Select

                        Continue For

                    End If

                    ' Absolute mean difference, shown for class 2 and used by the fallback q.
                    pT = System.Math.Abs((t(ii) - t(jj)))

                    yiDiffYDpt = 0.0

                    If Not qOut Is Nothing Then
                        yiDiffYDpt = qOut(ii * nTL + jj)

                    Else
                        ' Without qOut, q = |difference| / sqrt(varYY / 2 · (1/ni + 1/nj)).
                        ' Example: varYY 4 and ni = nj = 2 give a divisor of sqrt(2) ≈ 1.414, so a
                        ' difference of 3 gives q ≈ 2.12. A zero variance or divisor leaves q at
                        ' 0.
                        If varYY > 0.0 Then

                            'ノーマルタイプのt値の一つを求める

                            GC = System.Math.Sqrt(varYY * 0.5 * (1.0 / f(ii) + 1.0 / f(jj)))

                            'ゼロティバイド
                            If GC > 0.0 Then

                                yiDiffYDpt = pT / GC

                            End If

                        End If

                    End If

                    Select Case isClass

                        Case 1

                            dMatAns(ii, jj) = yiDiffYDpt
                            Continue For

                        Case 2

                            dMatAns(ii, jj) = pT
                            Continue For

                    End Select

                    dMatAns(ii, jj) = pOut(ii * nTL + jj)

                Next

            Next

        End If


        ' Clearing flags below the diagonal shows each pair only once. For ftype 1 the later
        ' transpose moves the shown half to the lower triangle.
        For ii = 0 To nTL - 1

            For jj = 0 To ii - 1

                uMatAns(ii, jj) = 0

            Next

        Next

        ' ftype 0 returns the matrix as computed.
        If eqType = 0 Then

            'array
            equTukey = MStr(dMatAns, uMatAns)

            Exit Function

        End If


        Dim uMatOut(,) As Byte
        Dim dMatOut(,) As Double

        ReDim dMatOut(nTL - 1, nTL - 1)
        ReDim uMatOut(nTL - 1, nTL - 1)

        '   transpose
        For ii = 0 To nTL - 1

            For jj = 0 To nTL - 1

                ' ftype 1 transposes values and flags back, so the output matches the transposed
                ' input layout.
                dMatOut(ii, jj) = dMatAns(jj, ii)
                uMatOut(ii, jj) = uMatAns(jj, ii)

            Next

        Next


        '   array 
        equTukey = MStr(dMatOut, uMatOut)

    End Function

End Class
