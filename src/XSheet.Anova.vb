' Computes a one-way or a repeated-measures analysis of variance over a matrix argument and
' returns the result table as matrix text. equANOVA first splits and validates up to three option
' arguments, then reads the data through MVal, optionally transposes it so that groups become
' columns, and runs one of the two computations. Both paths fill aRes and aStat through
' ANOVA_SetResultRow, one row per source with columns SS, df, MS, F and P. The output option then
' picks a labelled table, the raw matrix or a single column, each formatted by MStr.
Option Explicit On
Option Infer Off

Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Arguments are data, grouping direction (0 or 1), repeated-measures mode (0 to 4) and output
    ''' selector (-1 to 5). Any failure returns one of the error strings instead of a matrix.
    ''' </summary>
    Private Function equANOVA(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim nIndex As Integer
        Dim aVal(,) As Double, i As Integer, j As Integer, nCol As Integer, nRow As Integer
        Dim aRowConst() As Double, aRowN() As Integer, nStat As Integer, nCount As Integer, dMean As Double
        Dim nError As Integer, dSSB As Double, dSSW As Double, dSST As Double
        Dim dObjN1 As Double, dObjN2 As Double, dObjN3 As Double, dSwap As Double
        Dim aRes(,) As Double, aStat(,) As Byte
        Dim aSwap(,) As Double, aSwapStat(,) As Byte, aColMean() As Double
        Dim dSSSub As Double, dSSGrp As Double, dSSErr As Double
        Dim dMSGrp As Double, dMSSub As Double, dMSErr As Double
        Dim dFGrp As Double, dFSub As Double, dPGrp As Double, dPSub As Double
        Dim nDirGrp As Integer = 0, nDirSub As Integer = 0, nDirErr As Integer = 0, nROut As Integer
        Dim s As String = ""
        Dim sDirGrp As String = "", sDirSub As String = "", sDirErr As String = ""
        Dim aRe() As String, nDEF As Integer

        ' The slicing treats FindComma's result as the one-based position of the comma, so
        ' Substring(nIndex) starts after it and Substring(0, nIndex - 1) stops before it.
        nIndex = FindComma(tt)
        If nIndex > 0 Then
            sDirGrp = tt.Substring(nIndex).Trim          '以降の項目をsDirGrpに
            tt = tt.Substring(0, nIndex - 1).Trim               '当項を除く
            nIndex = FindComma(sDirGrp)                     'コンマの位置を求める
            If nIndex > 0 Then
                sDirSub = sDirGrp.Substring(nIndex).Trim     '以降の項目をsDirSubに
                sDirGrp = sDirGrp.Substring(0, nIndex - 1).Trim       '当項を除く
                nIndex = FindComma(sDirSub)
                If nIndex > 0 Then
                    sDirErr = sDirSub.Substring(nIndex).Trim     '以降の項目をsDirErrに
                    sDirSub = sDirSub.Substring(0, nIndex - 1).Trim       '当項を除く
                    ' Any comma left after the fourth argument means too many arguments.
                    If FindComma(sDirErr) Then
                        Return PARAM_TOOMANY
                    End If
                End If
            End If
        End If
        If Not String.IsNullOrEmpty(sDirGrp) Then
            sDirGrp = CellEval("=" & sDirGrp, nIndexC, nIndexR, nDepth)
            If IsNumeric(sDirGrp) = False Then Return PARAM_INVALID
            ' Math.Abs lets -1 act like 1, and assigning the Double to an Integer rounds any
            ' fraction before the range check.
            nDirGrp = Math.Abs(Val(sDirGrp))
            If nDirGrp <> 0 AndAlso nDirGrp <> 1 Then Return PARAM_INVALID
        End If
        If Not String.IsNullOrEmpty(sDirSub) Then
            sDirSub = CellEval("=" & sDirSub, nIndexC, nIndexR, nDepth)
            If IsNumeric(sDirSub) = False Then Return PARAM_INVALID
            nDirSub = Val(sDirSub)
            If nDirSub < 0 OrElse nDirSub > 4 Then Return PARAM_INVALID
        End If
        If Not String.IsNullOrEmpty(sDirErr) Then
            sDirErr = CellEval("=" & sDirErr, nIndexC, nIndexR, nDepth)
            If IsNumeric(sDirErr) = False Then Return PARAM_INVALID
            nDirErr = Val(sDirErr)
            If nDirErr < -1 OrElse nDirErr > 5 Then Return PARAM_INVALID
        End If

        ' MVal fills aVal with values and aStat with a status per cell; a non-empty return is an
        ' error message passed straight back.
        s = MVal(tt, nIndexC, nIndexR, nDepth, aVal, aStat, False)
        If Not String.IsNullOrEmpty(s) Then Return s
        nRow = UBound(aVal, 1)
        nCol = UBound(aVal, 2)

        ' UBound gives last indices, so at least two rows and two columns are required.
        If nCol < 1 OrElse nRow < 1 Then Return DATA_LACK
        ' Groups are columns by default; direction 1 transposes so that the original rows become
        ' the groups, and nROut then holds the last row index after the swap.
        If nDirGrp = 0 Then
            nROut = nRow
        Else
            ReDim aSwap(nCol, nRow), aSwapStat(nCol, nRow)
            For j = 0 To nRow
                For i = 0 To nCol
                    aSwap(i, j) = aVal(j, i)
                    aSwapStat(i, j) = aStat(j, i)
                Next
            Next
            aVal = aSwap
            aStat = aSwapStat
            nROut = nCol                    '転置後の行数を記録
            nCol = nRow                     '転置後の列数で更新
        End If

        ' nStat is the number of groups, and nCount the number of observations per group,
        ' including invalid cells.
        nStat = nCol + 1
        nCount = nROut + 1
        If nStat < 2 OrElse nCount < 2 Then Return DATA_LACK
        If nDirSub = 0 Then
            '反復の無いとき

            '各群の平均と度数をもとめる
            ReDim aRowConst(nCol), aRowN(nCol)
            ' One-way path: each column is a group, and only cells with status 1 enter its sum and
            ' count, so groups may differ in size.
            nError = 0
            dMean = 0
            For j = 0 To nCol
                For i = 0 To nROut
                    If aStat(i, j) = 1 Then
                        aRowConst(j) += aVal(i, j)
                        aRowN(j) += 1
                    End If
                Next
                ' A group with fewer than two valid values stops the calculation.
                If aRowN(j) < 2 Then Return DATA_LACK
                dMean += aRowConst(j)               '全体の平均を出すために足し上げる
                aRowConst(j) /= aRowN(j)
                nError += aRowN(j)                  '全度数を集計
            Next
            If nError <= 0 Then Return DATA_LACK
            dMean /= nError                         '全体の平均

            ' Example: groups {1,2,3} and {4,5,6} have means 2 and 5 and a grand mean of 3.5, so
            ' SSB = 3*2.25 + 3*2.25 = 13.5 and SSW = 2 + 2 = 4.
            For j = 0 To nCol
                dSwap = aRowConst(j) - dMean
                dSSB += aRowN(j) * dSwap * dSwap          '群間平方和
            Next
            For j = 0 To nCol
                For i = 0 To nROut
                    If aStat(i, j) = 1 Then
                        dSwap = aVal(i, j) - aRowConst(j)
                        dSSW += dSwap * dSwap             '群内平方和
                    End If
                Next
            Next
            dSST = dSSB + dSSW
            ' Degrees of freedom are k-1, N-k and N-1. The example gives 1, 4 and 5, so MSB =
            ' 13.5, MSW = 1 and F = 13.5.
            dObjN1 = nCol                        'SSBの自由度
            dObjN2 = nError - nStat              'SSWの自由度
            dObjN3 = nError - 1.0#                  'SSTの自由度
            If dObjN1 <= 0 OrElse dObjN2 <= 0 OrElse dObjN3 <= 0 Then Return CALC_ERROR
            dSSB = dSSB
            Dim dMSB As Double = dSSB / dObjN1       'SSBを自由度で除してMSBをもとめる
            Dim dMSW As Double = dSSW / dObjN2       'SSWを自由度で除してMSWをもとめる
            ' A zero within-group variance, where every group is constant, would divide by zero
            ' and is reported as CALC_ERROR.
            If dMSW <= 0 Then Return CALC_ERROR
            Dim dF As Double = dMSB / dMSW          'MSB / MSW 即ちF値をもとめる
            dSwap = p_f(dF, dObjN1, dObjN2)           '対応するP値

            ReDim aRes(2, 4), aStat(2, 4)
            ANOVA_SetResultRow(aRes, aStat, 0, dSSB, dObjN1, dMSB, True, dF, True, dSwap)
            ANOVA_SetResultRow(aRes, aStat, 1, dSSW, dObjN2, dMSW, False, 0.0#, False, 0.0#)
            ANOVA_SetResultRow(aRes, aStat, 2, dSST, dObjN3, 0, False, 0.0#, False, 0.0#)
            ' The Total row's MS cell is given status 0 after ANOVA_SetResultRow has written it.
            aStat(2, 2) = 0

        Else
            '反復のあるとき
            '有効な行(被験者)を数える
            nError = 0
            ' Repeated-measures path: rows are subjects. A fully empty row is dropped, but a row
            ' with only some valid cells fails with DATA_LACK, and at least two subjects must
            ' remain.
            For i = 0 To nROut
                nCount = 0
                For j = 0 To nCol
                    If aStat(i, j) = 1 Then nCount += 1
                Next
                If nCount > 0 Then
                    If nCount < nStat Then Return DATA_LACK
                    nError += 1
                End If
            Next
            If nError < 2 Then Return DATA_LACK

            ' The second pass copies only the kept rows into aSwap, so indices 0 to nError-1 are
            ' complete subjects.
            ReDim aSwap(nError - 1, nCol)       '除外行を除いて詰める
            ReDim aRowConst(nError - 1)         '各行の平均
            ReDim aColMean(nCol)                '各列の平均
            nError = 0
            For i = 0 To nROut
                nCount = 0
                For j = 0 To nCol
                    If aStat(i, j) = 1 Then nCount += 1
                Next
                If nCount > 0 Then
                    If nCount < nStat Then Return DATA_LACK
                    For j = 0 To nCol
                        aSwap(nError, j) = aVal(i, j)
                    Next
                    nError += 1
                End If
            Next

            '平均と全平方和の計算
            For i = 0 To nError - 1
                For j = 0 To nCol
                    dMean += aSwap(i, j)
                    aRowConst(i) += aSwap(i, j)
                    aColMean(j) += aSwap(i, j)
                Next
            Next
            ' The grand mean divides by n*k, which holds because every kept row is complete.
            dMean /= nError * nStat         '総平均
            For i = 0 To nError - 1
                aRowConst(i) /= nStat       '平均
            Next
            For j = 0 To nCol
                aColMean(j) /= nError       '平均
            Next
            For i = 0 To nError - 1         'SST
                For j = 0 To nCol
                    dSwap = aSwap(i, j) - dMean
                    dSST += dSwap * dSwap
                Next
            Next

            ' SSSub = k * sum of (subject mean - grand)^2 and SSGrp = n * sum of (group mean -
            ' grand)^2. Example: rows {1,2} and {3,5} give SST 8.75, SSSub 6.25, SSGrp 2.25 and
            ' SSErr 0.25.
            For i = 0 To nError - 1
                dSwap = aRowConst(i) - dMean
                dSSSub += nStat * dSwap * dSwap           'SSSub
            Next
            For j = 0 To nCol
                dSwap = aColMean(j) - dMean
                dSSGrp += nError * dSwap * dSwap           'SSGroup
            Next
            dSSErr = dSST - dSSSub - dSSGrp                    'SSError
            ' A residual that is slightly negative only through rounding is set to zero. A larger
            ' negative value is treated as a calculation error.
            If dSSErr < 0 AndAlso dSSErr > -1.0E-10 Then
                dSSErr = 0
            End If
            If dSSErr < 0 Then Return CALC_ERROR

            ' Degrees of freedom are k-1 for groups, n-1 for subjects and (k-1)(n-1) for error.
            ' The example gives 1, 1 and 1, so F for groups = 2.25/0.25 = 9.
            dObjN1 = nCol                        '群の自由度
            dObjN2 = nError - 1                  '被験者の自由度
            dObjN3 = (nCol) * (nError - 1)      '誤差の自由度
            If dObjN1 <= 0 OrElse dObjN2 <= 0 OrElse dObjN3 <= 0 Then Return CALC_ERROR
            dMSGrp = dSSGrp / dObjN1             'MSGroup
            dMSSub = dSSSub / dObjN2             'MSSub
            dMSErr = dSSErr / dObjN3             'MSError
            ' Data that are exactly additive leave no error variance and fail here, because both F
            ' values divide by MSErr.
            If dMSErr <= 0 Then Return CALC_ERROR
            dFGrp = dMSGrp / dMSErr              'F値
            dFSub = dMSSub / dMSErr              'F値

            ' Modes 2 and 4 scale both group degrees of freedom by the epsilon derived from the
            ' subjects' covariance, and only when there are more than two groups. With two groups
            ' the uncorrected values are used.
            If nDirSub = 2 OrElse nDirSub = 4 Then
                If nStat > 2 Then
                    'Greenhouse-Geisserのεで自由度を補正する
                    Dim aCov(,) As Double, aCenter(,) As Double, dEpsilon As Double
                    aCov = ANOVA_CovarianceFromProfiles(aSwap)
                    aCenter = ANOVA_CenteringMatrix(nStat)
                    dEpsilon = ANOVA_GreenhouseGeisserEpsilon(aCov, aCenter)
                    If dEpsilon <= 0 Then Return CALC_ERROR
                    dPGrp = p_f(dFGrp, dEpsilon * dObjN1, dEpsilon * dObjN3)
                Else
                    dPGrp = p_f(dFGrp, dObjN1, dObjN3)
                End If
            Else
                dPGrp = p_f(dFGrp, dObjN1, dObjN3)
            End If
            ' The subject P value always uses uncorrected degrees of freedom, whether or not it is
            ' displayed.
            dPSub = p_f(dFSub, dObjN2, dObjN3)   '被験者のP値

            ReDim aRes(3, 4), aStat(3, 4)
            ANOVA_SetResultRow(aRes, aStat, 0, dSSGrp, dObjN1, dMSGrp, True, dFGrp, True, dPGrp)
            ' Only modes 3 and 4 fill the F and P cells of the Subject row.
            If nDirSub = 3 OrElse nDirSub = 4 Then
                '被験者のF値とP値も出す
                ANOVA_SetResultRow(aRes, aStat, 1, dSSSub, dObjN2, dMSSub, True, dFSub, True, dPSub)
            Else
                ANOVA_SetResultRow(aRes, aStat, 1, dSSSub, dObjN2, dMSSub, False, 0.0#, False, 0.0#)
            End If
            ANOVA_SetResultRow(aRes, aStat, 2, dSSErr, dObjN3, dMSErr, False, 0.0#, False, 0.0#)
            ' Total df is n*k-1, which is the sum of the three other df values.
            ANOVA_SetResultRow(aRes, aStat, 3, dSST, nError * nStat - 1, 0.0#, False, 0.0#, False, 0.0#)
            aStat(3, 2) = 0
        End If

        ' Output -1 adds a header row and source labels. The slicing drops the first and last
        ' character of MStr's text and splits the rows on ";".
        If nDirErr = -1 Then
            s = MStr(aRes, aStat)
            s = s.Substring(1, s.Length - 2)
            aRe = Split(s, ";")
            If nDirSub = 0 Then
                aRe(0) = "Between," & aRe(0)
                aRe(1) = "Within," & aRe(1)
                aRe(2) = "Total," & aRe(2)
            Else
                aRe(0) = "Group," & aRe(0)
                aRe(1) = "Subject," & aRe(1)
                aRe(2) = "Error," & aRe(2)
                aRe(3) = "Total," & aRe(3)
            End If
            Return "{{Source,SS,df,MS,F,P;" & Join(aRe, ";") & "}}"
        ElseIf nDirErr = 0 Then
            ' Output 0 returns the numeric matrix without labels.
            Return MStr(aRes, aStat)
        Else
            '指定の列だけを取り出す
            nDEF = nDirErr - 1
            ' Outputs 1 to 5 select columns SS, df, MS, F or P respectively (nDEF = nDirErr - 1),
            ' returned as a one-column matrix with one row per source.
            ReDim aSwap(UBound(aRes, 1), 0)
            ReDim aSwapStat(UBound(aRes, 1), 0)
            For j = 0 To UBound(aRes, 1)
                aSwap(j, 0) = aRes(j, nDEF)
                aSwapStat(j, 0) = aStat(j, nDEF)
            Next
            Return MStr(aSwap, aSwapStat)
        End If
    End Function

End Class
