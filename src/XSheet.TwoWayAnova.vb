' Computes a two-way analysis of variance over a spreadsheet range and returns the result as
' matrix text. The single function splits up to five trailing arguments off the range with
' FindComma and evaluates each through CellEval. It loads the range with MVal, optionally
' transposes it, and copies each subject's treatment cells into the flat RefData array. One of
' three branches fills a result matrix through ANOVA_SetResultRow: per-cell means with a
' within-cell error, factor 1 grouped with factor 2 repeated, or both factors repeated, the last
' two with optional Greenhouse-Geisser adjusted p values. MStr then turns the whole matrix, one
' column of it or a labelled table into the returned string.
Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns an error code string (PARAM_TOOMANY, PARAM_INVALID, DATA_LACK, CALC_ERROR or MVal's
    ''' own error) or matrix text. tt holds the argument list. nIndexC, nIndexR and nDepth give
    ''' CellEval and MVal their evaluation context, and the first two are reused as loop counters
    ''' once parsing is done.
    ''' </summary>
    Private Function equANOVA2W(ByVal tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        ' Orientation values: 0 keeps the range as loaded, 1 transposes it before use.
        Const STAND_BGROUP = 0
        Const EQUALS_BGROUP = 1
        ' Filled by MVal with values and per-cell flags, then reassigned later to hold the result
        ' matrix.
        Dim nRange1a As Double(,)
        Dim nRange1c As Byte(,)
        Const DEFAULT_ORIENT = 0
        Const DEFAULT_FACTOR1LEVELS = 2
        Const DEFAULT_FACTOR2LEVELS = 2
        Const DEFAULT_TYPE = 0
        Const DEFAULT_OUT = 0
        ' Defaults apply when an argument is omitted: no transpose, 2 by 2 levels, type 0, output
        ' 0.
        Dim nOrient As Integer = DEFAULT_ORIENT
        Dim nFactor1Levels As Integer = DEFAULT_FACTOR1LEVELS
        Dim nFactor2Levels As Integer = DEFAULT_FACTOR2LEVELS
        Dim nType As Integer = DEFAULT_TYPE
        Dim nOut As Integer = DEFAULT_OUT
        Dim strOrient As String = ""
        Dim strFactor1Levels As String = ""
        Dim strFactor2Levels As String = ""
        Dim strType As String = ""
        Dim strOut As String = ""
        ' FindComma's result is used as a one-based position: the text before the comma is
        ' Substring(0, pos - 1), the rest is Substring(pos), and zero or less means no comma. Each
        ' level peels one argument off the remainder, so "range, 1, 2, 3" gives tt "range",
        ' strOrient "1", strFactor1Levels "2" and strFactor2Levels "3".
        Dim strIsComma As Integer = FindComma(tt)
        Dim str As String
        If strIsComma > 0 Then
            strOrient = tt.Substring(strIsComma).Trim
            tt = tt.Substring(0, strIsComma - 1).Trim
            strIsComma = FindComma(strOrient)
            If strIsComma > 0 Then
                strFactor1Levels = strOrient.Substring(strIsComma).Trim
                strOrient = strOrient.Substring(0, strIsComma - 1).Trim
                strIsComma = FindComma(strFactor1Levels)
                If strIsComma > 0 Then
                    strFactor2Levels = strFactor1Levels.Substring(strIsComma).Trim
                    strFactor1Levels = strFactor1Levels.Substring(0, strIsComma - 1).Trim
                    strIsComma = FindComma(strFactor2Levels)
                    If strIsComma > 0 Then
                        strType = strFactor2Levels.Substring(strIsComma).Trim
                        strFactor2Levels = strFactor2Levels.Substring(0, strIsComma - 1).Trim
                        strIsComma = FindComma(strType)
                        If strIsComma > 0 Then
                            strOut = strType.Substring(strIsComma).Trim
                            strType = strType.Substring(0, strIsComma - 1).Trim
                            ' A further comma after the fifth argument means more than six
                            ' arguments in total.
                            If FindComma(strOut) <> 0 Then
                                Return PARAM_TOOMANY
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Each argument is evaluated as a formula, so it may be a literal, a cell reference or an
        ' expression, and a non-numeric result rejects the call.
        If Not String.IsNullOrEmpty(strOrient) Then
            strOrient = CellEval("=" + strOrient, nIndexC, nIndexR, nDepth)
            If Not IsNumeric(strOrient) Then Return PARAM_INVALID
            ' Math.Abs lets -1 stand for 1; any value other than 0 or 1 is rejected.
            nOrient = Math.Abs(Val(strOrient))
            If nOrient <> STAND_BGROUP AndAlso nOrient <> EQUALS_BGROUP Then Return PARAM_INVALID
        End If
        If Not String.IsNullOrEmpty(strFactor1Levels) Then
            strFactor1Levels = CellEval("=" + strFactor1Levels, nIndexC, nIndexR, nDepth)
            If Not IsNumeric(strFactor1Levels) Then Return PARAM_INVALID
            ' Val returns a Double that is converted to Integer on assignment, and each factor
            ' needs at least two levels.
            nFactor1Levels = Val(strFactor1Levels)
            If nFactor1Levels < 2 Then Return PARAM_INVALID
        End If
        If Not String.IsNullOrEmpty(strFactor2Levels) Then
            strFactor2Levels = CellEval("=" + strFactor2Levels, nIndexC, nIndexR, nDepth)
            If Not IsNumeric(strFactor2Levels) Then Return PARAM_INVALID
            nFactor2Levels = Val(strFactor2Levels)
            If nFactor2Levels < 2 Then Return PARAM_INVALID
        End If
        If Not String.IsNullOrEmpty(strType) Then
            strType = CellEval("=" + strType, nIndexC, nIndexR, nDepth)
            If Not IsNumeric(strType) Then Return PARAM_INVALID
            nType = Val(strType)
            ' Types pick the branch below: 0 per-cell means, 1 and 3 factor 1 grouped with factor
            ' 2 repeated, 2 and 4 both factors repeated. Types 3 and 4 add epsilon-adjusted p
            ' values.
            If nType < 0 OrElse nType > 4 Then Return PARAM_INVALID
        End If
        If Not String.IsNullOrEmpty(strOut) Then
            strOut = CellEval("=" + strOut, nIndexC, nIndexR, nDepth)
            If Not IsNumeric(strOut) Then Return PARAM_INVALID
            nOut = Val(strOut)
            ' Output selector: -1 gives the labelled table, 0 the bare result matrix, and 1 to 5 a
            ' single column of it.
            If nOut < -1 OrElse nOut > 5 Then Return PARAM_INVALID
        End If
        ' MVal fills nRange1a with values and nRange1c with per-cell flags; a non-empty return is
        ' an error string passed straight back.
        str = MVal(tt, nIndexC, nIndexR, nDepth, nRange1a, nRange1c, False)
        If Not String.IsNullOrEmpty(str) Then Return str
        ' UBound gives the last index, so C1len and R1len are each the size minus one.
        Dim C1len = UBound(nRange1a, 1)
        Dim R1len = UBound(nRange1a, 2)
        Dim newArw As Double(,)
        Dim newAc As Byte(,)
        Dim nop As Integer, nIndex As Integer
        Dim newMaxIndex As Integer
        ' After this step the first index of newArw runs over subjects and the second over
        ' treatment cells. Orientation 1 swaps the dimensions, so a 3 by 6 range becomes 6 by 3.
        If nOrient = 0 Then
            newArw = nRange1a
            newAc = nRange1c
            newMaxIndex = C1len
            nop = R1len
        Else
            ReDim newArw(R1len, C1len)
            ReDim newAc(R1len, C1len)
            For nIndexC = 0 To C1len
                For nIndexR = 0 To R1len
                    newArw(nIndexR, nIndexC) = nRange1a(nIndexC, nIndexR)
                    newAc(nIndexR, nIndexC) = nRange1c(nIndexC, nIndexR)
                Next
            Next
            newMaxIndex = R1len
            nop = C1len
        End If
        ' Treatment cells are laid out with factor 2 varying fastest, so level pair (p, q) sits at
        ' p * nFactor2Levels + q. With 2 and 3 levels, Treat is 6 and pair (1, 2) is at 5.
        Dim Treat As Integer = nFactor1Levels * nFactor2Levels
        ' The treatment dimension must match the level product exactly; nop is its last index,
        ' hence the + 1.
        If nop + 1 <> Treat Then Return PARAM_INVALID
        Dim Maxsubject As Integer = newMaxIndex + 1
        ' Every type needs at least two subjects.
        If Maxsubject < 2 Then
            Return DATA_LACK
        End If
        Dim itemCount1 As Integer
        ' Type 0 accepts missing cells but needs two flagged values in each treatment cell. It
        ' counts every subject in itemCount1, whether or not that subject's cells are flagged.
        If nType = 0 Then
            For nIndexR = 0 To nop
                Dim itemCount As Integer = 0
                For nIndexC = 0 To newMaxIndex
                    If newAc(nIndexC, nIndexR) = 1 Then
                        itemCount += 1
                    End If
                Next
                If itemCount < 2 Then
                    Return DATA_LACK
                End If
            Next
            itemCount1 = Maxsubject
        Else
            ' The other types need complete subjects. A subject with no flagged cells is skipped,
            ' one with only some cells flagged returns DATA_LACK, and at least two complete
            ' subjects must remain.
            itemCount1 = 0
            For nIndexC = 0 To Maxsubject - 1
                Dim itemCount As Integer = 0
                For nIndexR = 0 To nop
                    If newAc(nIndexC, nIndexR) = 1 Then
                        itemCount += 1
                    End If
                Next
                If itemCount > 0 Then
                    If itemCount < Treat Then
                        Return DATA_LACK
                    End If
                    itemCount1 += 1
                End If
            Next
            If itemCount1 < 2 Then
                Return DATA_LACK
            End If
        End If
        Dim RefData() As Double
        ' RefData holds itemCount1 blocks of Treat values at index subject * Treat + p *
        ' nFactor2Levels + q. With Treat 6 and nFactor2Levels 3, subject 1 and pair (1, 2) land at
        ' 6 + 3 + 2 = 11.
        ReDim RefData(itemCount1 * Treat - 1)
        If nType = 0 Then
            ' Type 0 copies every subject row, flagged or not, but its sums below read newArw
            ' together with the flags rather than RefData.
            For nIndex = 0 To itemCount1 - 1
                For p = 0 To nFactor1Levels - 1
                    For q = 0 To nFactor2Levels - 1
                        Dim i As Integer = nIndex * Treat + p * nFactor2Levels + q
                        RefData(i) = newArw(nIndex, p * nFactor2Levels + q)
                    Next
                Next
            Next
        Else
            ' index1 counts only complete subjects, so skipped empty rows leave no gap in RefData.
            Dim index1 As Integer = 0
            For nIndexC = 0 To Maxsubject - 1
                Dim itemCount As Integer = 0
                For nIndexR = 0 To nop
                    If newAc(nIndexC, nIndexR) = 1 Then
                        itemCount += 1
                    End If
                Next
                If itemCount > 0 Then
                    If itemCount < Treat Then
                        Return DATA_LACK
                    End If
                    For p = 0 To nFactor1Levels - 1
                        For q = 0 To nFactor2Levels - 1
                            Dim i As Integer = index1 * Treat + p * nFactor2Levels + q
                            RefData(i) = newArw(nIndexC, p * nFactor2Levels + q)
                        Next
                    Next
                    index1 += 1
                End If
            Next
        End If
        ' Tmean starts as the plain mean of RefData; type 0 replaces it below with the mean of its
        ' marginal means.
        Dim nData As Integer = RefData.Length
        If nData <= 0 Then Return DATA_LACK
        Dim Tmean As Double = 0
        For i As Integer = 0 To RefData.Length - 1
            Tmean += RefData(i)
        Next
        Tmean /= RefData.Length
        Dim SST As Double
        Dim SSX1 As Double
        Dim SSX2 As Double
        Dim SSX1X2 As Double
        Dim SSE As Double

        ' Sums of squares and degrees of freedom for the branches; each branch uses its own
        ' subset, and the rest stay zero.
        Dim ssP As Double
        Dim ssAB As Double
        Dim ssA As Double
        Dim ssB As Double
        Dim ssP1 As Double
        Dim ssP2 As Double
        Dim ssError As Double
        Dim sst1 As Double
        Dim uP As Double
        Dim uAB As Double
        Dim uD As Double
        Dim uA As Double
        Dim uB As Double
        Dim uP1 As Double
        Dim uP2 As Double
        Dim uAP1 As Double

        ' Type 0 forms each cell mean from flagged values only and takes its error from deviations
        ' within each cell.
        If nType = 0 Then
            Dim m1(nFactor1Levels - 1) As Double
            Dim m2(nFactor2Levels - 1) As Double
            Dim means(nFactor1Levels - 1, nFactor2Levels - 1) As Double
            Dim nn(nFactor1Levels - 1, nFactor2Levels - 1) As Integer
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    For nIndex = 0 To itemCount1 - 1
                        If newAc(nIndex, nIndexC * nFactor2Levels + nIndexR) = 1 Then
                            means(nIndexC, nIndexR) += newArw(nIndex, nIndexC * nFactor2Levels + nIndexR)
                            nn(nIndexC, nIndexR) += 1
                        End If
                    Next nIndex
                    ' A cell with fewer than two flagged values would give that cell no error
                    ' degrees of freedom.
                    If nn(nIndexC, nIndexR) < 2 Then
                        Return DATA_LACK
                    End If
                    means(nIndexC, nIndexR) /= nn(nIndexC, nIndexR)
                Next nIndexR
            Next nIndexC
            ' Marginal means are plain averages of cell means, so cells with different counts
            ' weigh equally.
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    m1(nIndexC) += means(nIndexC, nIndexR)
                Next nIndexR
                m1(nIndexC) /= nFactor2Levels
            Next nIndexC
            For nIndexR = 0 To nFactor2Levels - 1
                For nIndexC = 0 To nFactor1Levels - 1
                    m2(nIndexR) += means(nIndexC, nIndexR)
                Next nIndexC
                m2(nIndexR) /= nFactor1Levels
            Next nIndexR
            ' The grand mean is recomputed as the mean of the factor 1 marginals; marginals 4 and
            ' 6 give 5.
            Tmean = 0
            For nIndexC = 0 To nFactor1Levels - 1
                Tmean += m1(nIndexC)
            Next nIndexC
            Tmean /= nFactor1Levels
            For nIndexC = 0 To nFactor1Levels - 1
                Dim p As Double = m1(nIndexC) - Tmean
                ' Effect sums weight each squared deviation by itemCount1, the full subject count,
                ' times the other factor's number of levels.
                ssA += itemCount1 * nFactor2Levels * p * p
            Next nIndexC
            For nIndexR = 0 To nFactor2Levels - 1
                Dim q As Double = m2(nIndexR) - Tmean
                ssB += itemCount1 * nFactor1Levels * q * q
            Next nIndexR
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    ' Interaction deviation is the cell mean minus both marginals plus the grand
                    ' mean.
                    Dim pq As Double = means(nIndexC, nIndexR) - m1(nIndexC) - m2(nIndexR) + Tmean
                    ssAB += itemCount1 * pq * pq
                Next nIndexR
            Next nIndexC
            ' Error sums only flagged values, each measured against its own cell mean.
            For nIndexC = 0 To itemCount1 - 1
                For nIndexR = 0 To nFactor1Levels - 1
                    For p = 0 To nFactor2Levels - 1
                        If newAc(nIndexC, nIndexR * nFactor2Levels + p) = 1 Then
                            Dim difference As Double = newArw(nIndexC, nIndexR * nFactor2Levels + p) - means(nIndexR, p)
                            ssError += difference * difference
                        End If
                    Next p
                Next nIndexR
            Next nIndexC
            ' Error df is the sum of (count - 1) over the cells; for 2 by 2 cells holding 4, 3, 4
            ' and 5 values it is 12.
            uP = nFactor1Levels - 1
            uAB = nFactor2Levels - 1
            uD = (nFactor1Levels - 1) * (nFactor2Levels - 1)
            Dim uError1 As Double = 0
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    uError1 += (nn(nIndexC, nIndexR) - 1)
                Next nIndexR
            Next nIndexC
            ' Checks every divisor is positive before the mean squares are formed.
            If uP <= 0 OrElse uAB <= 0 OrElse uD <= 0 OrElse uError1 <= 0.0# Then Return CALC_ERROR
            Dim msP As Double = ssA / uP
            Dim msAB As Double = ssB / uAB
            Dim msD As Double = ssAB / uD
            Dim msError As Double = ssError / uError1
            ' A zero error mean square would make each F ratio infinite, so it is rejected.
            If msError <= 0.0# Then Return CALC_ERROR
            Dim fP As Double = msP / msError
            Dim fAB As Double = msAB / msError
            Dim fD As Double = msD / msError
            ' Four result rows of five columns (SS, df, MS, F, P); the error row is written with
            ' both F and P flags False.
            Const nRangeX = 4 - 1
            ReDim nRange1a(nRangeX, 5 - 1)
            ReDim nRange1c(nRangeX, 5 - 1)
            ANOVA_SetResultRow(nRange1a, nRange1c, 0, ssA, uP, msP, True, fP, True, p_f(fP, uP, uError1))
            ANOVA_SetResultRow(nRange1a, nRange1c, 1, ssB, uAB, msAB, True, fAB, True, p_f(fAB, uAB, uError1))
            ANOVA_SetResultRow(nRange1a, nRange1c, 2, ssAB, uD, msD, True, fD, True, p_f(fD, uD, uError1))
            ANOVA_SetResultRow(nRange1a, nRange1c, 3, ssError, uError1, msError, False, 0.0#, False, 0.0#)
        ElseIf nType = 1 OrElse nType = 3 Then
            Dim m1(nFactor1Levels - 1) As Double
            Dim m2(nFactor2Levels - 1) As Double
            Dim means(nFactor1Levels - 1, nFactor2Levels - 1) As Double
            ' mp(level, subject) is that subject's mean over factor 2 at that factor 1 level.
            Dim mp(nFactor1Levels - 1, itemCount1 - 1) As Double
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To itemCount1 - 1
                    For nIndexp = 0 To nFactor2Levels - 1
                        mp(nIndexC, nIndexR) += RefData(nIndexR * Treat + nIndexC * nFactor2Levels + nIndexp)
                    Next nIndexp
                    mp(nIndexC, nIndexR) /= nFactor2Levels
                Next nIndexR
            Next nIndexC
            ' Cell means here average complete subjects only, so m1 and m2 below are ordinary
            ' marginal means.
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    For nIndexp = 0 To itemCount1 - 1
                        means(nIndexC, nIndexR) += RefData(nIndexp * Treat + nIndexC * nFactor2Levels + nIndexR)
                    Next nIndexp
                    means(nIndexC, nIndexR) /= itemCount1
                Next nIndexR
            Next nIndexC
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To itemCount1 - 1
                    m1(nIndexC) += mp(nIndexC, nIndexR)
                Next nIndexR
                m1(nIndexC) /= itemCount1
            Next nIndexC
            For nIndexR = 0 To nFactor2Levels - 1
                For nIndexC = 0 To nFactor1Levels - 1
                    m2(nIndexR) += means(nIndexC, nIndexR)
                Next nIndexC
                m2(nIndexR) /= nFactor1Levels
            Next nIndexR
            ' SST is the total sum of squares about the plain RefData mean.
            For nIndexC = 0 To nData - 1
                Dim pq As Double = RefData(nIndexC) - Tmean
                SST += pq * pq
            Next nIndexC
            For nIndexR = 0 To nFactor1Levels - 1
                Dim p As Double = m1(nIndexR) - Tmean
                SSX1 += nFactor2Levels * itemCount1 * p * p
            Next nIndexR
            ' sst1 measures each subject's mean around its factor 1 level mean and is the error
            ' term for factor 1.
            For nIndexR = 0 To nFactor1Levels - 1
                For nIndexC = 0 To itemCount1 - 1
                    Dim p As Double = mp(nIndexR, nIndexC) - m1(nIndexR)
                    sst1 += nFactor2Levels * p * p
                Next nIndexC
            Next nIndexR
            For nIndexR = 0 To nFactor2Levels - 1
                Dim q As Double = m2(nIndexR) - Tmean
                SSX2 += nFactor1Levels * itemCount1 * q * q
            Next nIndexR
            For nIndexR = 0 To nFactor1Levels - 1
                For nIndexC = 0 To nFactor2Levels - 1
                    Dim pq As Double = means(nIndexR, nIndexC) - m1(nIndexR) - m2(nIndexC) + Tmean
                    SSX1X2 += itemCount1 * pq * pq
                Next nIndexC
            Next nIndexR
            ' The error is what is left of the total after both effects, the interaction and the
            ' subject term are removed.
            SSE = SST - SSX1 - sst1 - SSX2 - SSX1X2
            'tolerantly nonzero
            If SSE < 0.0# AndAlso SSE > -0.0000000001 Then SSE = 0.0#
            ' A remainder still below -1e-10 means the sums disagree, and the calculation stops.
            If SSE < 0.0# Then Return CALC_ERROR
            ' With 2 and 3 levels and 5 subjects: dfX1 1, dfX1S 8, dfX2 2, dfX1X2 2, dfE 16.
            Dim dfX1 As Double = nFactor1Levels - 1
            Dim dfX1S As Double = nFactor1Levels * (itemCount1 - 1)
            Dim dfX2 As Double = nFactor2Levels - 1
            Dim dfX1X2 As Double = (nFactor1Levels - 1) * (nFactor2Levels - 1)
            Dim dfE As Double = nFactor1Levels * (itemCount1 - 1) * (nFactor2Levels - 1)
            If dfX1 <= 0.0# OrElse dfX1S <= 0.0# OrElse dfX2 <= 0.0# OrElse dfX1X2 <= 0.0# OrElse dfE <= 0.0# Then Return CALC_ERROR
            Dim msX1 As Double = SSX1 / dfX1
            Dim msX1S As Double = sst1 / dfX1S
            Dim msX2 As Double = SSX2 / dfX2
            Dim msX1X2 As Double = SSX1X2 / dfX1X2
            Dim msE As Double = SSE / dfE
            If msX1S <= 0.0# OrElse msE <= 0.0# Then Return CALC_ERROR
            ' Factor 1 is tested against the subject-within-factor-1 mean square, while factor 2
            ' and the interaction are tested against the residual.
            Dim fX1 As Double = msX1 / msX1S
            Dim fX2 As Double = msX2 / msE
            Dim fX1X2 As Double = msX1X2 / msE
            Dim pX1 As Double = p_f(fX1, dfX1, dfX1S)
            Dim pX2 As Double
            Dim pX1X2 As Double
            ' Type 3 builds one row of deviations from the cell means for each factor 1 level and
            ' subject, then passes its ANOVA_CovarianceFromProfiles result to the epsilon call.
            ' The epsilon scales both degrees of freedom of the factor 2 and interaction tests;
            ' with epsilon 0.6 the factor 2 test uses 1.2 and 9.6 instead of 2 and 16.
            If nType = 3 Then
                Dim difference(nFactor1Levels * itemCount1 - 1, nFactor2Levels - 1) As Double
                Dim index As Integer = 0
                For nIndexC = 0 To nFactor1Levels - 1
                    For nIndexR = 0 To itemCount1 - 1
                        For nIndexp = 0 To nFactor2Levels - 1
                            difference(index, nIndexp) = RefData(nIndexR * Treat + nIndexC * nFactor2Levels + nIndexp) - means(nIndexC, nIndexp)
                        Next nIndexp
                        index += 1
                    Next nIndexR
                Next nIndexC
                Dim CovSub As Double(,) = ANOVA_CovarianceFromProfiles(difference)
                Dim CentrX2 As Double(,) = ANOVA_CenteringMatrix(nFactor2Levels)
                Dim EpiSilon As Double = ANOVA_GreenhouseGeisserEpsilon(CovSub, CentrX2)
                If EpiSilon <= 0.0# Then Return CALC_ERROR
                pX2 = p_f(fX2, EpiSilon * dfX2, EpiSilon * dfE)
                pX1X2 = p_f(fX1X2, EpiSilon * dfX1X2, EpiSilon * dfE)
            Else
                pX2 = p_f(fX2, dfX2, dfE)
                pX1X2 = p_f(fX1X2, dfX1X2, dfE)
            End If
            ' Five rows: factor 1, subjects within factor 1, factor 2, interaction and residual.
            ' The two error rows have their F and P flags False.
            Const nRangeX = 5 - 1
            ReDim nRange1a(nRangeX, 5 - 1)
            ReDim nRange1c(nRangeX, 5 - 1)
            ANOVA_SetResultRow(nRange1a, nRange1c, 0, SSX1, dfX1, msX1, True, fX1, True, pX1)
            ANOVA_SetResultRow(nRange1a, nRange1c, 1, sst1, dfX1S, msX1S, False, 0.0#, False, 0.0#)
            ANOVA_SetResultRow(nRange1a, nRange1c, 2, SSX2, dfX2, msX2, True, fX2, True, pX2)
            ANOVA_SetResultRow(nRange1a, nRange1c, 3, SSX1X2, dfX1X2, msX1X2, True, fX1X2, True, pX1X2)
            ANOVA_SetResultRow(nRange1a, nRange1c, 4, SSE, dfE, msE, False, 0.0#, False, 0.0#)
        Else
            ' Types 2 and 4: every subject has every cell, so the subject term and each
            ' subject-by-effect term are split out of the total.
            Dim m1(nFactor1Levels - 1) As Double
            Dim m2(nFactor2Levels - 1) As Double
            Dim means(nFactor1Levels - 1, nFactor2Levels - 1) As Double
            ' grandproject holds each subject's mean over all Treat cells, mp its mean per factor
            ' 1 level and point its mean per factor 2 level.
            Dim grandproject(itemCount1 - 1) As Double
            Dim mp(itemCount1 - 1, nFactor1Levels - 1) As Double
            Dim point(itemCount1 - 1, nFactor2Levels - 1) As Double
            For nIndexC = 0 To itemCount1 - 1
                For nIndexR = 0 To nFactor1Levels - 1
                    For nIndexp = 0 To nFactor2Levels - 1
                        Dim Ref As Double = RefData(nIndexC * Treat + nIndexR * nFactor2Levels + nIndexp)
                        grandproject(nIndexC) += Ref
                        mp(nIndexC, nIndexR) += Ref
                        point(nIndexC, nIndexp) += Ref
                        means(nIndexR, nIndexp) += Ref
                    Next nIndexp
                Next nIndexR
                ' Each subject's block is summed into all four accumulators before any division.
                grandproject(nIndexC) /= Treat
            Next nIndexC
            For nIndexC = 0 To itemCount1 - 1
                For nIndexR = 0 To nFactor1Levels - 1
                    mp(nIndexC, nIndexR) /= nFactor2Levels
                Next nIndexR
                For nIndexp = 0 To nFactor2Levels - 1
                    point(nIndexC, nIndexp) /= nFactor1Levels
                Next nIndexp
            Next nIndexC
            For nIndexC = 0 To nFactor1Levels - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    means(nIndexC, nIndexR) /= itemCount1
                Next nIndexR
            Next nIndexC
            For nIndexR = 0 To nFactor1Levels - 1
                For nIndexC = 0 To nFactor2Levels - 1
                    m1(nIndexR) += means(nIndexR, nIndexC)
                Next nIndexC
                m1(nIndexR) /= nFactor2Levels
            Next nIndexR
            For nIndexR = 0 To nFactor2Levels - 1
                For nIndexC = 0 To nFactor1Levels - 1
                    m2(nIndexR) += means(nIndexC, nIndexR)
                Next nIndexC
                m2(nIndexR) /= nFactor1Levels
            Next nIndexR
            For nIndexC = 0 To nData - 1
                Dim pq As Double = RefData(nIndexC) - Tmean
                sst1 += pq * pq
            Next nIndexC
            ' ssP is taken out of the total but has no test of its own.
            For nIndexC = 0 To itemCount1 - 1
                Dim pq As Double = grandproject(nIndexC) - Tmean
                ssP += Treat * pq * pq
            Next nIndexC
            For nIndexR = 0 To nFactor1Levels - 1
                Dim pq As Double = m1(nIndexR) - Tmean
                ssA += itemCount1 * nFactor2Levels * pq * pq
            Next nIndexR
            ' ssP1 and ssP2 are the subject-by-factor terms that serve as error for factor 1 and
            ' factor 2.
            For nIndexC = 0 To itemCount1 - 1
                For nIndexR = 0 To nFactor1Levels - 1
                    Dim pq As Double = mp(nIndexC, nIndexR) - grandproject(nIndexC) - m1(nIndexR) + Tmean
                    ssP1 += nFactor2Levels * pq * pq
                Next nIndexR
            Next nIndexC
            For nIndexR = 0 To nFactor2Levels - 1
                Dim pq As Double = m2(nIndexR) - Tmean
                ssB += nFactor1Levels * itemCount1 * pq * pq
            Next nIndexR
            For nIndexC = 0 To itemCount1 - 1
                For nIndexR = 0 To nFactor2Levels - 1
                    Dim pq As Double = point(nIndexC, nIndexR) - grandproject(nIndexC) - m2(nIndexR) + Tmean
                    ssP2 += nFactor1Levels * pq * pq
                Next nIndexR
            Next nIndexC
            For nIndexR = 0 To nFactor1Levels - 1
                For nIndexC = 0 To nFactor2Levels - 1
                    Dim pq As Double = means(nIndexR, nIndexC) - m1(nIndexR) - m2(nIndexC) + Tmean
                    ssAB += itemCount1 * pq * pq
                Next nIndexC
            Next nIndexR
            ' The remainder is the subject-by-interaction term, the error for the interaction;
            ' tiny negative rounding is cleared as in the branch above.
            ssError = sst1 - ssP - ssA - ssP1 - ssB - ssP2 - ssAB
            If ssError < 0.0# AndAlso ssError > -0.0000000001 Then ssError = 0.0
            If ssError < 0.0# Then Return CALC_ERROR

            ' With 5 subjects and 2 by 3 levels: uA 1, uP1 4, uB 2, uP2 8, uAB 2, uAP1 8.
            uA = nFactor1Levels - 1
            uP1 = (itemCount1 - 1) * (nFactor1Levels - 1)
            uB = nFactor2Levels - 1
            uP2 = (itemCount1 - 1) * (nFactor2Levels - 1)
            uAB = (nFactor1Levels - 1) * (nFactor2Levels - 1)
            uAP1 = (itemCount1 - 1) * (nFactor1Levels - 1) * (nFactor2Levels - 1)
            If uA <= 0.0 OrElse uP1 <= 0.0 OrElse uB <= 0.0 OrElse uP2 <= 0.0 OrElse uAB <= 0.0 OrElse uAP1 <= 0.0 Then Return CALC_ERROR
            Dim msA As Double = ssA / uA
            Dim msP1 As Double = ssP1 / uP1
            Dim msB As Double = ssB / uB
            Dim msP2 As Double = ssP2 / uP2
            Dim msAB As Double = ssAB / uAB
            Dim msError As Double = ssError / uAP1
            If msP1 <= 0.0 OrElse msP2 <= 0.0 OrElse msError <= 0.0 Then Return CALC_ERROR
            ' Each effect is divided by the mean square of its own subject term.
            Dim fA As Double = msA / msP1
            Dim fB As Double = msB / msP2
            Dim fAB As Double = msAB / msError

            Dim pA As Double
            Dim pB As Double
            Dim pAB As Double
            ' Type 4 takes a separate epsilon for each effect. It uses the subject profiles of
            ' factor 1 means, of factor 2 means and of all Treat cells, paired with
            ' ANOVA_CenteringMatrix results (ANOVA_Kronecker of both for the interaction). Each
            ' epsilon scales both degrees of freedom of its own test.
            If nType = 4 Then
                Dim profilesA(itemCount1 - 1, nFactor1Levels - 1) As Double
                For nIndexC = 0 To itemCount1 - 1
                    For nIndexR = 0 To nFactor1Levels - 1
                        profilesA(nIndexC, nIndexR) = mp(nIndexC, nIndexR)
                    Next nIndexR
                Next nIndexC
                Dim profilesB(itemCount1 - 1, nFactor2Levels - 1) As Double
                For nIndexC = 0 To itemCount1 - 1
                    For nIndexp = 0 To nFactor2Levels - 1
                        profilesB(nIndexC, nIndexp) = point(nIndexC, nIndexp)
                    Next nIndexp
                Next nIndexC
                Dim profilesAB(itemCount1 - 1, Treat - 1) As Double
                For nIndexC = 0 To itemCount1 - 1
                    Dim index2 As Integer = 0
                    For nIndexR = 0 To nFactor1Levels - 1
                        For nIndexp = 0 To nFactor2Levels - 1
                            profilesAB(nIndexC, index2) = RefData(nIndexC * Treat + nIndexR * nFactor2Levels + nIndexp)
                            index2 += 1
                        Next nIndexp
                    Next nIndexR
                Next nIndexC
                Dim CovA As Double(,) = ANOVA_CovarianceFromProfiles(profilesA)
                Dim CovB As Double(,) = ANOVA_CovarianceFromProfiles(profilesB)
                Dim CovAB As Double(,) = ANOVA_CovarianceFromProfiles(profilesAB)
                Dim CentrA As Double(,) = ANOVA_CenteringMatrix(nFactor1Levels)
                Dim CentrB As Double(,) = ANOVA_CenteringMatrix(nFactor2Levels)
                Dim CentrAB As Double(,) = ANOVA_Kronecker(ANOVA_CenteringMatrix(nFactor1Levels), ANOVA_CenteringMatrix(nFactor2Levels))
                Dim EpsA As Double = ANOVA_GreenhouseGeisserEpsilon(CovA, CentrA)
                Dim EpsB As Double = ANOVA_GreenhouseGeisserEpsilon(CovB, CentrB)
                Dim EpsAB As Double = ANOVA_GreenhouseGeisserEpsilon(CovAB, CentrAB)
                If EpsA <= 0.0# OrElse EpsB <= 0.0# OrElse EpsAB <= 0.0# Then Return CALC_ERROR
                pA = p_f(fA, EpsA * uA, EpsA * uP1)
                pB = p_f(fB, EpsB * uB, EpsB * uP2)
                pAB = p_f(fAB, EpsAB * uAB, EpsAB * uAP1)
            Else
                pA = p_f(fA, uA, uP1)
                pB = p_f(fB, uB, uP2)
                pAB = p_f(fAB, uAB, uAP1)
            End If
            ' Six rows, each effect followed by its error term, ending with the interaction and
            ' its error.
            Const nRangeX = 6 - 1
            ReDim nRange1a(nRangeX, 5 - 1)
            ReDim nRange1c(nRangeX, 5 - 1)
            ANOVA_SetResultRow(nRange1a, nRange1c, 0, ssA, uA, msA, True, fA, True, pA)
            ANOVA_SetResultRow(nRange1a, nRange1c, 1, ssP1, uP1, msP1, False, 0.0#, False, 0.0#)
            ANOVA_SetResultRow(nRange1a, nRange1c, 2, ssB, uB, msB, True, fB, True, pB)
            ANOVA_SetResultRow(nRange1a, nRange1c, 3, ssP2, uP2, msP2, False, 0.0#, False, 0.0#)
            ANOVA_SetResultRow(nRange1a, nRange1c, 4, ssAB, uAB, msAB, True, fAB, True, pAB)
            ANOVA_SetResultRow(nRange1a, nRange1c, 5, ssError, uAP1, msError, False, 0.0#, False, 0.0#)
        End If
        ' nOut -1 falls through to the labelled table below; 0 returns the matrix as it is.
        If nOut = -1 Then
        ElseIf nOut = 0 Then
            Return MStr(nRange1a, nRange1c)
        Else
            ' Columns are SS, df, MS, F and P, so nOut 3 selects column index 2, the mean squares,
            ' as a one-column matrix.
            Dim nCol As Integer = nOut - 1
            Dim newA(UBound(nRange1a, 1), 0) As Double
            Dim newC(UBound(nRange1a, 1), 0) As Byte
            For nIndex = 0 To UBound(nRange1a, 1)
                newA(nIndex, 0) = nRange1a(nIndex, nCol)
                newC(nIndex, 0) = nRange1c(nIndex, nCol)
            Next
            Return MStr(newA, newC)
        End If
        str = MStr(nRange1a, nRange1c)
        ' Drops the first and last characters of MStr's text and splits the rest on ";" into one
        ' piece per result row, so each row can take its source label.
        str = str.Substring(1, str.Length - 2)
        Dim sArr() As String = Split(str, ";")
        ' Labels follow the row order written by each branch, so the number of labels matches that
        ' branch's row count.
        If nType = 0 Then
            sArr(0) = "Factor1," & sArr(0)
            sArr(1) = "Factor2," & sArr(1)
            sArr(2) = "Interaction," & sArr(2)
            sArr(3) = "Error," & sArr(3)
        ElseIf nType = 1 OrElse nType = 3 Then
            sArr(0) = "Factor1," & sArr(0)
            sArr(1) = "Subject(Factor1)," & sArr(1)
            sArr(2) = "Factor2," & sArr(2)
            sArr(3) = "Interaction," & sArr(3)
            sArr(4) = "Error," & sArr(4)
        Else
            sArr(0) = "Factor1," & sArr(0)
            sArr(1) = "Subject*Factor1," & sArr(1)
            sArr(2) = "Factor2," & sArr(2)
            sArr(3) = "Subject*Factor2," & sArr(3)
            sArr(4) = "Interaction," & sArr(4)
            sArr(5) = "Subject*Interaction," & sArr(5)
        End If
        ' Adds a header row and wraps the rows again, giving six columns with Source first.
        Return "{{Source,SS,df,MS,F,P;" & Join(sArr, ";") & "}}"
    End Function
End Class
