' Computes Dunnett-style comparisons of every group against one reference group inside a sheet
' formula, plus small dense-matrix helpers for ANOVA tables and sphericity corrections. equDunnett
' splits its argument text into a data reference and up to four optional parameters, evaluates
' each parameter through CellEval, and loads the data as a value matrix and a validity mask
' through MVal. It then picks complete rows, derives group means and an error variance in one of
' four ways, asks an external routine for a k×k p-value matrix, and returns one value per group
' through MStr. The ANOVA helpers build on each other: ANOVA_CenteringMatrix combines
' ANOVA_Identity and ANOVA_MeanProjector, and ANOVA_GreenhouseGeisserEpsilon uses ANOVA_MatMul and
' ANOVA_Trace.
Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl
    '---------------------------------------------------------------------------
    ' Statistical and Mathematical Functions calculations
    '---------------------------------------------------------------------------

    ' -------------------------------------------------------------------------
    ' 一元配置多重比較Dunnett=Statextn.dll,EQU_MHTDunnett(x,I,Track,R,S)
    ' -------------------------------------------------------------------------
    Private Function equDunnett(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim nPos As Integer         'コンマ句置き
        Dim mat As Double(,)
        Dim msk As Byte(,)
        '
        Dim nType As Integer = 0           '表示型
        Dim nTrack As Integer = 1          'トラック
        Dim nScms As Integer = 0           'ばらつき
        Dim nPval As Integer = 0           'ｐ値
        '
        Dim strType As String = ""
        Dim strTrack As String = ""
        Dim strScms As String = ""
        Dim strPval As String = ""

        'パラメータの分解------------------------------------------------------------
        nPos = FindComma(tt)
        If nPos > 0 Then
            strType = tt.Substring(nPos).Trim
            tt = tt.Substring(0, nPos - 1).Trim
            nPos = FindComma(strType)
            If nPos > 0 Then
                strTrack = strType.Substring(nPos).Trim
                strType = strType.Substring(0, nPos - 1).Trim
                nPos = FindComma(strTrack)
                If nPos > 0 Then
                    strScms = strTrack.Substring(nPos).Trim
                    strTrack = strTrack.Substring(0, nPos - 1).Trim
                    nPos = FindComma(strScms)
                    If nPos > 0 Then
                        strPval = strScms.Substring(nPos).Trim
                        strScms = strScms.Substring(0, nPos - 1).Trim
                        ' A comma left in the fourth optional parameter means five or more were
                        ' given, which is rejected before any of them is evaluated.
                        If FindComma(strPval) <> 0 Then
                            Return PARAM_TOOMANY
                        End If
                    End If
                End If
            End If
        End If
        '表示型-------------------------------------------------------------------------
        If Not String.IsNullOrEmpty(strType) Then
            '"0-fill,1-vectr"
            strType = CellEval("=" + strType, nIndexC, nIndexR, nDepth)
            ' Each parameter is evaluated as a formula in the calling cell's context, so it may be
            ' a literal, a cell reference or an expression, but the result must be numeric.
            If Not (IsNumeric(strType)) Then Return PARAM_INVALID
            ' The absolute value is taken first, so -1 is accepted as 1; CInt rounds, so 0.7 also
            ' becomes 1.
            nType = CInt(Math.Abs(Val(strType)))
            If (nType <> 0) AndAlso (nType <> 1) Then Return PARAM_INVALID
        End If
        'トラック-------------------------------------------------------------------------
        If Not String.IsNullOrEmpty(strTrack) Then
            strTrack = CellEval("=" + strTrack, nIndexC, nIndexR, nDepth)
            If Not (IsNumeric(strTrack)) Then Return PARAM_INVALID
            ' The reference group is given 1-based here; it is checked against the group count
            ' once the data is loaded and then made 0-based.
            nTrack = CInt(Val(strTrack))
            If nTrack < 1 Then Return PARAM_INVALID
        End If
        'ばらつき-------------------------------------------------------------------------
        If Not String.IsNullOrEmpty(strScms) Then
            strScms = CellEval("=" + strScms, nIndexC, nIndexR, nDepth)
            If Not (IsNumeric(strScms)) Then Return PARAM_INVALID
            nScms = CInt(Val(strScms))
            ' Selects the variance model: 0 pooled independent groups, 1 paired differences
            ' against the reference, 2 repeated-measures residual, 3 the same with
            ' sphericity-corrected degrees of freedom.
            If (nScms < 0) OrElse (nScms > 3) Then Return PARAM_INVALID
        End If
        'ｐ値-------------------------------------------------------------------------
        If Not String.IsNullOrEmpty(strPval) Then
            strPval = CellEval("=" + strPval, nIndexC, nIndexR, nDepth)
            If Not (IsNumeric(strPval)) Then Return PARAM_INVALID
            nPval = CInt(Val(strPval))
            ' Selects the output per non-reference group: 0 Dunnett p-value, 1 mean difference
            ' divided by its standard error, 2 absolute mean difference.
            If (nPval < 0) OrElse (nPval > 2) Then Return PARAM_INVALID
        End If
        '---------------------------------------------------------------------------
        Dim asx As String = MVal(tt, nIndexC, nIndexR, nDepth, mat, msk, False)
        If Not String.IsNullOrEmpty(asx) Then Return asx
        Dim i As Integer, j As Integer
        ' UBound gives the highest index, so the matrix has n0+1 rows and m0+1 columns.
        Dim n0 As Integer = UBound(mat, 1)
        Dim m0 As Integer = UBound(mat, 2)
        Dim D As Double(,)
        Dim kD As Byte(,)
        Dim n1 As Integer
        Dim m1 As Integer
        ' With type 0 rows are observations and columns are groups; type 1 transposes so rows
        ' become groups. A 3×5 block (n0=2, m0=4) gives 5 observations (n1=4) of 3 groups (m1=2)
        ' after transposing.
        If nType = 0 Then
            ' Array assignment shares the arrays rather than copying them; D and kD are later
            ' re-dimensioned to new arrays, so mat and msk are not overwritten.
            D = mat
            kD = msk
            n1 = n0
            m1 = m0
        Else
            D = New Double(m0, n0) {}
            kD = New Byte(m0, n0) {}
            For i = 0 To n0
                For j = 0 To m0
                    D(j, i) = mat(i, j)
                    kD(j, i) = msk(i, j)
                Next
            Next
            n1 = m0
            m1 = n0
        End If
        Dim n As Integer = n1 + 1
        Dim k As Integer = m1 + 1
        ' At least two groups are needed for any comparison with a reference.
        If k <= 1 Then Return DATA_LACK
        ' The reference index must name an existing group; after the decrement it is a 0-based
        ' column of d0.
        If nTrack > k Then Return PARAM_INVALID
        nTrack = nTrack - 1
        Dim d0 As Double(,)     'amended matrix
        Dim kd0 As Byte(,)      'amended mask
        Dim ni As Integer       'valid row count
        ' Model 0 keeps every row and lets each group use its own valid cells; the other models
        ' need whole rows, so a row with some but not all cells valid aborts with DATA_LACK and an
        ' all-empty row is skipped.
        If nScms = 0 Then
            d0 = D
            kd0 = kD
            ni = n
        Else
            ni = 0
            ' First pass only counts the usable rows so d0 can be sized exactly; the second pass
            ' repeats the same test and copies them.
            For i = 0 To n - 1
                Dim q As Integer = 0
                For j = 0 To k - 1
                    If kD(i, j) = 1 Then q = q + 1
                Next
                If q > 0 Then
                    If q < k Then Return DATA_LACK
                    ni = ni + 1
                End If
            Next
            If ni <= 1 Then Return DATA_LACK
            d0 = New Double(ni - 1, k - 1) {}
            kd0 = New Byte(ni - 1, k - 1) {}
            Dim nt As Integer = 0
            For i = 0 To n - 1
                Dim q As Integer = 0
                For j = 0 To k - 1
                    If kD(i, j) = 1 Then q = q + 1
                Next
                If q > 0 Then
                    If q < k Then Return DATA_LACK
                    For j = 0 To k - 1
                        d0(nt, j) = D(i, j)
                        ' Only complete rows reach this copy, so every kept cell is marked valid.
                        kd0(nt, j) = 1
                    Next
                    nt = nt + 1
                End If
            Next
        End If
        n = ni
        ' For model 0 this is the full row count; for the others it is the number of complete
        ' rows, and one row leaves no variance to estimate.
        If n <= 1 Then Return DATA_LACK

        ' D and kD are reused as the 1×k output row, every cell marked valid; ReDim without
        ' Preserve drops the earlier contents, which are no longer needed since d0 holds the data.
        ReDim D(0, k - 1)
        ReDim kD(0, k - 1)
        For j = 0 To k - 1
            kD(0, j) = 1
        Next

        Dim means(k - 1) As Double
        Dim ns(k - 1) As Integer
        Dim mse As Double = 0.0#
        Dim dfr As Double = 0.0#
        Dim pPairwiseMatrix() As Double
        Dim nSimDunnettUsed As Integer = 0
        Dim pairedDiffAll() As Double = Nothing

        ' The simulation count and the constant seed are passed to each p-value routine, so a
        ' given data set always reaches it with the same inputs.
        Const nNrSm As Integer = 1000000
        Const nSeed As Integer = 12345

        Dim S As Double
        ' Group means use only valid cells; a group with none gives DATA_LACK, so the divisor
        ' ns(j) is never zero.
        For j = 0 To k - 1
            S = 0.0#
            ns(j) = 0
            For i = 0 To n - 1
                If kd0(i, j) = 1 Then
                    S += d0(i, j)
                    ns(j) += 1
                End If
            Next
            If ns(j) <= 0 Then Return DATA_LACK
            means(j) = S / ns(j)
        Next

        Select Case nScms
            ' Pooled within-group variance: each group needs two values, and the error degrees of
            ' freedom are total values minus groups. Groups of 4, 5 and 6 values give nAll=15,
            ' dfr=12 and mse=SS/12.
            Case 0
                Dim nAll As Integer = 0
                Dim SS As Double = 0.0#

                For j = 0 To k - 1
                    If ns(j) < 2 Then Return DATA_LACK
                    nAll += ns(j)
                Next

                For j = 0 To k - 1
                    For i = 0 To n - 1
                        If kd0(i, j) = 1 Then
                            Dim dvv As Double = d0(i, j) - means(j)
                            SS += dvv * dvv
                        End If
                    Next
                Next

                dfr = nAll - k
                If dfr <= 0 Then Return CALC_ERROR

                mse = SS / dfr
                If mse < 0 Then Return CALC_ERROR

                ReDim pPairwiseMatrix(k * k - 1)
                ' Passes the first element of means and of the k*k output buffer as the routine's
                ' interface takes them; a zero return is reported as a DLL error, and the filled
                ' matrix is read later at row nTrack.
                If DunnettPValuesMatrix(means(0), ns(0), k, mse, dfr, nTrack, nNrSm, nSeed, pPairwiseMatrix(0)) = 0 Then
                    Return "*DLL_ERROR*"
                End If
                nSimDunnettUsed = 0

            Case 1
                ' Paired data is flattened row by row, cell (i, j) at i*k+j; after row filtering
                ' every cell is valid, so the mask test only guards the layout.
                Dim pairedData((n * k) - 1) As Double
                pairedDiffAll = New Double(k - 1) {}
                For i = 0 To n - 1
                    For j = 0 To k - 1
                        If kd0(i, j) <> 1 Then Return DATA_LACK
                        pairedData(i * k + j) = d0(i, j)
                    Next
                Next

                ReDim pPairwiseMatrix(k * k - 1)
                If PairedDunnettPValuesMatrix(pairedData(0), n, k, nTrack, nNrSm, nSeed, pPairwiseMatrix(0)) = 0 Then
                    Return "*DLL_ERROR*"
                End If

                ' For each group, stores the sample variance (divisor n-1) of its per-row
                ' differences from the reference; the reference's own entry is 0 and is not used
                ' as a divisor.
                For j = 0 To k - 1
                    If j = nTrack Then
                        pairedDiffAll(j) = 0.0#
                    Else
                        Dim meanDiff As Double = means(j) - means(nTrack)
                        Dim SS As Double = 0.0#
                        For i = 0 To n - 1
                            Dim z As Double = d0(i, j) - d0(i, nTrack) - meanDiff
                            SS += z * z
                        Next
                        pairedDiffAll(j) = SS / (n - 1)
                    End If
                Next

                nSimDunnettUsed = 1

            Case 2, 3
                Dim i1 As Integer, j1 As Integer, jv As Integer
                ' Two-way decomposition with rows as subjects: rmmm is the grand mean, rmms the
                ' per-subject means, ssT total, ssS between subjects and ssGB first between
                ' groups, then the residual.
                Dim rmmm As Double = 0.0#
                Dim rmms As Double() = New Double(n - 1) {}
                Dim ssT As Double = 0.0#
                Dim ssS As Double = 0.0#
                Dim ssGB As Double = 0.0#
                For i1 = 0 To n - 1
                    For j1 = 0 To k - 1
                        rmmm = rmmm + d0(i1, j1)
                    Next
                Next
                rmmm = rmmm / (n * k)

                For i1 = 0 To n - 1
                    rmms(i1) = 0.0#
                    For jv = 0 To k - 1
                        rmms(i1) += d0(i1, jv)
                    Next
                    rmms(i1) /= k
                Next

                For i1 = 0 To n - 1
                    For j1 = 0 To k - 1
                        Dim X As Double = d0(i1, j1) - rmmm
                        ssT += X * X
                    Next
                Next
                For j1 = 0 To n - 1
                    Dim X As Double = rmms(j1) - rmmm
                    ssS += k * X * X
                Next
                For j1 = 0 To k - 1
                    ' means(j) can stand in for the column mean here because these models keep
                    ' only complete rows, so every group has n values.
                    Dim X As Double = means(j1) - rmmm
                    ssGB += n * X * X
                Next

                ' The residual is total minus subjects minus groups; a tiny negative value from
                ' rounding is clamped to zero. With n=6 subjects and k=4 groups the residual has
                ' (6-1)*(4-1)=15 degrees of freedom.
                ssGB = ssT - ssS - ssGB
                If ssGB < 0.0# Then ssGB = 0.0#
                dfr = (n - 1) * (k - 1)
                If dfr <= 0 Then Return CALC_ERROR
                mse = ssGB / dfr
                If mse < 0 Then Return CALC_ERROR

                If nScms = 3 Then
                    ' Builds the k×k sample covariance of the groups, double-centres it
                    ' (subtracting row and column means and adding back the overall mean) and
                    ' forms the Greenhouse-Geisser ratio trace²/((k-1)·trace(sD²)); this equals
                    ' what ANOVA_GreenhouseGeisserEpsilon returns for this covariance with
                    ' ANOVA_CenteringMatrix(k).
                    Dim sdC As Double = 1.0#
                    Dim sM As Double(,) = New Double(k - 1, k - 1) {}
                    Dim sD As Double(,) = New Double(k - 1, k - 1) {}
                    Dim c1 As Double = 0.0#
                    Dim C2 As Double = 0.0#
                    Dim meanCorr As Double = 0.0#
                    For jv = 0 To k - 1
                        For j1 = 0 To k - 1
                            Dim sV As Double = 0.0#
                            For i1 = 0 To n - 1
                                sV += (d0(i1, jv) - means(jv)) * (d0(i1, j1) - means(j1))
                            Next
                            sM(jv, j1) = sV / (n - 1)
                        Next
                    Next
                    For jv = 0 To k - 1
                        For j1 = 0 To k - 1
                            meanCorr += sM(jv, j1)
                        Next
                    Next
                    meanCorr = meanCorr / (k * k)
                    For jv = 0 To k - 1
                        Dim rowMean As Double = 0.0#
                        For j1 = 0 To k - 1
                            rowMean += sM(jv, j1)
                        Next
                        rowMean /= k
                        For j1 = 0 To k - 1
                            Dim colMean As Double = 0.0#
                            For i1 = 0 To k - 1
                                colMean += sM(i1, j1)
                            Next
                            colMean /= k
                            sD(jv, j1) = sM(jv, j1) - rowMean - colMean + meanCorr
                        Next
                    Next
                    For jv = 0 To k - 1
                        c1 += sD(jv, jv)
                        For j1 = 0 To k - 1
                            C2 += sD(jv, j1) * sD(j1, jv)
                        Next
                    Next
                    ' The ratio is kept within [1/(k-1), 1]; a zero second trace means no spread
                    ' to correct for, so no reduction is applied. With k=4 the factor is at least
                    ' 1/3, so 15 residual degrees of freedom shrink to no fewer than 5.
                    If k > 1 AndAlso C2 > 0.0# Then
                        sdC = c1 * c1 / ((k - 1) * C2)
                        If sdC < 1.0# / (k - 1) Then sdC = 1.0# / (k - 1)
                        If sdC > 1.0# Then sdC = 1.0#
                    Else
                        sdC = 1.0#
                    End If

                    ' Only the degrees of freedom are scaled; mse stays as computed, so models 2
                    ' and 3 differ only in the dfr given to the p-value routine.
                    dfr *= sdC
                    If dfr <= 0 Then Return CALC_ERROR
                End If

                ReDim pPairwiseMatrix(k * k - 1)
                ' The repeated-measures routine receives the group means, residual variance,
                ' possibly corrected dfr and subject count, and fills the same k×k layout as the
                ' other models.
                If RMDunnettLikePValuesMatrix(means(0), k, mse, dfr, n, nTrack, nNrSm, nSeed, pPairwiseMatrix(0)) = 0 Then
                    Return "*DLL_ERROR*"
                End If
                nSimDunnettUsed = 2

            ' nScms is already limited to 0 to 3 above, so this branch only covers values outside
            ' that range.
            Case Else
                Return PARAM_INVALID
        End Select

        Dim profileMean As Double
        Dim profileVariance As Double
        Dim fdr As Double
        '-------------------------------------------------------------------------
        For j = 0 To k - 1
            If j = nTrack Then
                If nPval >= 1 AndAlso nPval <= 2 Then
                    D(0, j) = 0.0#
                Else
                    D(0, j) = 1.0#
                End If
            Else
                ' 参照群との平均差の絶対値を求める。
                profileMean = Math.Abs(means(j) - means(nTrack))
                ' fdr stays 0 whenever the standard error cannot be formed or is zero, so no
                ' division by zero occurs.
                fdr = 0.0
                Select Case nSimDunnettUsed
                    Case 0
                        If mse > 0.0# Then
                            ' Standard error of a difference of two independent means with pooled
                            ' variance. With mse=4 and 8 values in each group it is
                            ' sqrt(4*(1/8+1/8))=1, so a mean difference of 2.5 gives 2.5.
                            profileVariance = Math.Sqrt(mse *
                                                        (1.0# / ns(j) +
                                                         1.0# / ns(nTrack)))
                            If profileVariance > 0.0# Then
                                fdr = profileMean / profileVariance
                            End If
                        End If
                    Case 1
                        If pairedDiffAll IsNot Nothing AndAlso n > 0 Then
                            ' Standard error of the mean paired difference, from the per-group
                            ' difference variance over the number of complete rows.
                            profileVariance = Math.Sqrt(pairedDiffAll(j) / n)
                            If profileVariance > 0.0# Then
                                fdr = profileMean / profileVariance
                            End If
                        End If
                    Case 2
                        If mse > 0.0# AndAlso n > 0 Then
                            ' Repeated-measures standard error of a difference of two group means,
                            ' each based on n subjects, from the residual variance.
                            profileVariance = Math.Sqrt(2.0# * mse / n)
                            If profileVariance > 0.0# Then
                                fdr = profileMean / profileVariance
                            End If
                        End If
                End Select
                ' In the default case the Dunnett p-value is taken from the reference group's row
                ' of the flattened matrix, at index nTrack*k+j.
                Select Case nPval
                    Case 1
                        D(0, j) = fdr
                    Case 2
                        D(0, j) = profileMean
                    Case Else
                        'Dunnett
                        D(0, j) = pPairwiseMatrix(nTrack * k + j)
                End Select
            End If
        Next

        ' Type 0 returns one row with a value per group column; type 1 returns one column,
        ' matching the orientation of the groups in the input block.
        If nType = 0 Then
            Return MStr(D, kD)
        End If
        '-------------------------------------------------------------------------
        Dim outD As Double(,) = New Double(k - 1, 0) {}
        Dim outK As Byte(,) = New Byte(k - 1, 0) {}
        For j = 0 To k - 1
            outD(j, 0) = D(0, j)
            outK(j, 0) = 1
        Next
        Return MStr(outD, outK)
    End Function
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: writes one result row (SS, df, MS, F, p).
    ' ---------------------------------------------------------------------------
    Private Sub ANOVA_SetResultRow(ByRef resultMat As Double(,),
                                    ByRef resultMask As Byte(,),
                                    ByVal rowIndex As Integer,
                                    ByVal ssValue As Double,
                                    ByVal dfValue As Double,
                                    ByVal msValue As Double,
                                    ByVal hasF As Boolean,
                                    ByVal fValue As Double,
                                    ByVal hasP As Boolean,
                                    ByVal pValue As Double)
        ' Columns 0 to 4 of the row hold SS, df, MS, F and p; the caller must supply at least five
        ' columns and a rowIndex in range. SS, df and MS are always marked valid.
        resultMat(rowIndex, 0) = ssValue
        resultMask(rowIndex, 0) = 1

        resultMat(rowIndex, 1) = dfValue
        resultMask(rowIndex, 1) = 1

        resultMat(rowIndex, 2) = msValue
        resultMask(rowIndex, 2) = 1

        ' Rows without an F or p value (such as an error or total row) get 0 with a 0 mask, so
        ' that cell is treated as empty rather than as a real zero.
        If hasF Then
            resultMat(rowIndex, 3) = fValue
            resultMask(rowIndex, 3) = 1
        Else
            resultMat(rowIndex, 3) = 0.0#
            resultMask(rowIndex, 3) = 0
        End If

        If hasP Then
            resultMat(rowIndex, 4) = pValue
            resultMask(rowIndex, 4) = 1
        Else
            resultMat(rowIndex, 4) = 0.0#
            resultMask(rowIndex, 4) = 0
        End If
    End Sub
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: computes trace of a square matrix.
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_Trace(ByRef matrixIn As Double(,)) As Double
        Dim j As Integer
        Dim Result As Double

        ' Walks the diagonal using the first dimension's bound, so the input is expected to be
        ' square; Result starts at 0.
        For j = 0 To UBound(matrixIn, 1)
            Result += matrixIn(j, j)
        Next

        Return Result
    End Function
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: computes A * B for small matrices.
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_MatMul(ByRef matrixA As Double(,), ByRef matrixB As Double(,)) As Double(,)
        Dim m As Integer
        Dim k As Integer
        Dim n As Integer
        Dim p As Integer
        Dim i As Integer
        Dim j As Integer
        Dim z As Integer
        Dim Result As Double(,)

        m = UBound(matrixA, 1) + 1
        k = UBound(matrixA, 2) + 1
        n = UBound(matrixB, 1) + 1
        p = UBound(matrixB, 2) + 1

        ' Mismatched inner dimensions give a 1×1 matrix holding NaN instead of raising an error,
        ' so callers must check the shape or the NaN.
        If k <> n Then
            Result = New Double(0, 0) {}
            Result(0, 0) = Double.NaN
            Return Result
        End If

        ' A new Double array starts at zero, so each element can be accumulated in place. A 2×3 by
        ' 3×4 product gives a 2×4 result.
        Result = New Double(m - 1, p - 1) {}
        For i = 0 To m - 1
            For j = 0 To p - 1
                For z = 0 To k - 1
                    Result(i, j) += matrixA(i, z) * matrixB(z, j)
                Next
            Next
        Next

        Return Result
    End Function
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: creates identity matrix.
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_Identity(ByVal nSize As Integer) As Double(,)
        Dim i As Integer
        Dim Result As Double(,) = New Double(nSize - 1, nSize - 1) {}

        ' Only the diagonal is set; the other entries keep the zero a new array starts with.
        For i = 0 To nSize - 1
            Result(i, i) = 1.0#
        Next

        Return Result
    End Function
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: creates matrix with all elements = 1/n.
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_MeanProjector(ByVal nSize As Integer) As Double(,)
        Dim i As Integer
        Dim j As Integer
        Dim Result As Double(,) = New Double(nSize - 1, nSize - 1) {}

        For i = 0 To nSize - 1
            For j = 0 To nSize - 1
                ' Every entry is 1/nSize, so multiplying a vector by this matrix replaces each
                ' element with the vector's mean.
                Result(i, j) = 1.0# / CDbl(nSize)
            Next
        Next

        Return Result
    End Function
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: creates centering matrix H = I - (1/n)J.
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_CenteringMatrix(ByVal nSize As Integer) As Double(,)
        Dim I As Double(,) = ANOVA_Identity(nSize)
        Dim J As Double(,) = ANOVA_MeanProjector(nSize)
        Dim Result As Double(,) = New Double(nSize - 1, nSize - 1) {}

        ' Entries are 1-1/n on the diagonal and -1/n elsewhere; for nSize=3 that is 2/3 and -1/3.
        ' Each row sums to zero and the trace is n-1, the value used as d by
        ' ANOVA_GreenhouseGeisserEpsilon.
        For r As Integer = 0 To nSize - 1
            For c As Integer = 0 To nSize - 1
                Result(r, c) = I(r, c) - J(r, c)
            Next
        Next

        Return Result
    End Function

    ' ---------------------------------------------------------------------------
    ' ANOVA helper: computes Kronecker product A kron B.
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_Kronecker(ByRef matrixA As Double(,), ByRef matrixB As Double(,)) As Double(,)
        Dim ma As Integer
        Dim na As Integer
        Dim mb As Integer
        Dim nb As Integer
        Dim p As Integer
        Dim q As Integer
        Dim r As Integer
        Dim s As Integer
        Dim Result As Double(,)

        ma = UBound(matrixA, 1) + 1
        na = UBound(matrixA, 2) + 1
        mb = UBound(matrixB, 1) + 1
        nb = UBound(matrixB, 2) + 1

        ' The result has ma*mb rows and na*nb columns; two 2×2 inputs give a 4×4 result.
        Result = New Double(ma * mb - 1, na * nb - 1) {}

        For p = 0 To ma - 1
            For q = 0 To na - 1
                For r = 0 To mb - 1
                    For s = 0 To nb - 1
                        ' Block (p, q) is B scaled by A(p, q). For a 3×3 B, A(1,0)*B(2,1) lands at
                        ' row 1*3+2=5, column 0*3+1=1.
                        Result(p * mb + r, q * nb + s) = matrixA(p, q) * matrixB(r, s)
                    Next
                Next
            Next
        Next

        Return Result
    End Function
    ' ---------------------------------------------------------------------------
    ' Calculate sample covariance matrix from profile data:
    ' S = 1/(n-1) sum_i (y_i - ybar)(y_i - ybar)'
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_CovarianceFromProfiles(ByRef profileMat As Double(,)) As Double(,)
        Dim nRows As Integer
        Dim nCols As Integer
        Dim rowIndex As Integer
        Dim colIndex As Integer
        Dim rowPos As Integer
        Dim meanVec As Double()
        Dim sumMat As Double(,)
        Dim devI As Double
        Dim devJ As Double

        nRows = UBound(profileMat, 1) + 1
        nCols = UBound(profileMat, 2) + 1
        meanVec = New Double(nCols - 1) {}
        sumMat = New Double(nCols - 1, nCols - 1) {}

        ' Rows are observations and columns are variables; the first pass stores each column mean.
        For colIndex = 0 To nCols - 1
            For rowPos = 0 To nRows - 1
                meanVec(colIndex) += profileMat(rowPos, colIndex)
            Next
            meanVec(colIndex) /= CDbl(nRows)
        Next

        ' Accumulates the outer product of each row's deviation vector, so sumMat is symmetric.
        For rowPos = 0 To nRows - 1
            For rowIndex = 0 To nCols - 1
                devI = profileMat(rowPos, rowIndex) - meanVec(rowIndex)
                For colIndex = 0 To nCols - 1
                    devJ = profileMat(rowPos, colIndex) - meanVec(colIndex)
                    sumMat(rowIndex, colIndex) += devI * devJ
                Next
            Next
        Next

        ' Divides by n-1 for the unbiased estimate; at least two rows are needed, since with one
        ' row every entry becomes 0/0.
        For rowIndex = 0 To nCols - 1
            For colIndex = 0 To nCols - 1
                sumMat(rowIndex, colIndex) /= CDbl(nRows - 1)
            Next
        Next

        Return sumMat
    End Function
    ' ---------------------------------------------------------------------------
    ' ANOVA helper: computes Greenhouse-Geisser epsilon.
    ' Returns trace(HS)^2 / (d * trace((HS)^2)), limited to [1/d, 1], where
    ' HS uses the supplied centering/projection matrix and d = trace(proj).
    ' ---------------------------------------------------------------------------
    Private Function ANOVA_GreenhouseGeisserEpsilon(ByRef sigmaMat As Double(,), ByRef projMat As Double(,)) As Double
        Dim hsMat As Double(,)
        Dim hsSquare As Double(,)
        Dim traceHS As Double
        Dim traceHS2 As Double
        Dim traceProj As Double
        Dim epsilonGG As Double
        Dim minEpsilon As Double

        ' Both products are formed explicitly because the ratio needs trace(HS) and trace((HS)²).
        hsMat = ANOVA_MatMul(projMat, sigmaMat)
        hsSquare = ANOVA_MatMul(hsMat, hsMat)

        traceHS = ANOVA_Trace(hsMat)
        traceHS2 = ANOVA_Trace(hsSquare)
        traceProj = ANOVA_Trace(projMat)

        ' A projector with zero trace or a zero second trace leaves the ratio undefined, and the
        ' function then returns 1, meaning no correction.
        If traceProj <= 0.0# OrElse traceHS2 <= 0.0# Then
            Return 1.0#
        End If

        ' With the 3×3 centering matrix (trace 2) and an identity covariance, traceHS=2 and
        ' traceHS2=2, so epsilon is 4/(2*2)=1. The lower bound 1/d is 1/2 in that case.
        epsilonGG = (traceHS * traceHS) / (traceProj * traceHS2)
        minEpsilon = 1.0# / traceProj

        If epsilonGG < minEpsilon Then
            epsilonGG = minEpsilon
        End If
        If epsilonGG > 1.0# Then
            epsilonGG = 1.0#
        End If

        Return epsilonGG
    End Function
End Class
