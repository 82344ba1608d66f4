' Implements worksheet functions that take a formula's raw argument text: CHOOSE, REPT, IFS,
' ISBLANK, ISERROR, two-sample statistics and ranking. Each method receives that text with the
' evaluating cell's column, row and recursion depth. It splits arguments with FindComma and
' evaluates each one by passing it to CellEval with an "=" prefix. Rectangular arguments written
' as RxCy:RxCy are resolved through GetRowColIndex and read from dt by column then row, and matrix
' arguments are read through MVal. Any evaluated value starting with "*" counts as an error and is
' returned unchanged, while argument problems return the PARAM_ strings.
Partial Friend Class XSheet
    Inherits UserControl

#Region "Comma-separated Equation"
    'CHOOSE関数
    Private Function equChoose(tt As String, nIndexC As Long, nIndexR As Long, nDepth As Long) As String
        'CHOOSE関数
        Dim i As Integer, n As Integer
        ' Set to True when either corner of a range fails to parse in GetRowColIndex; a True
        ' result rejects the range.
        Dim j As Boolean
        Dim t As Integer, t1 As Integer, t2 As Integer
        Dim r1 As Integer, r2 As Integer
        Dim s As String

        'コンマで区切る
        t = FindComma(tt)
        ' The code treats FindComma's result as the 1-based position of the first separating
        ' comma, with 0 meaning none. Substring(0, t - 1) is the text before the comma and
        ' Substring(t) is the text after it. An index with no list after it is rejected.
        If t = 0 Then
            equChoose = PARAM_LACK
            Exit Function
        End If

        s = tt.Substring(0, t - 1).Trim
        tt = tt.Substring(t).Trim

        ' The index must be a single value; a range in that position is rejected before
        ' evaluation.
        If s Like "R*C*:R*C*" Then
            equChoose = PARAM_INVALID
            Exit Function
        End If

        s = CellEval("=" + s, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(s) Then
            equChoose = PARAM_LACK
            Exit Function
        End If

        '引数がエラー
        If s(0) = "*"c Then
            equChoose = s
            Exit Function
        End If

        ' The index is 1-based, so zero and negative values are rejected.
        n = CInt2(s)
        If n <= 0 Then
            equChoose = PARAM_INVALID
            Exit Function
        End If
        '残りの引数をコンマを区切りとして分解
        If tt Like "R*C*:R*C*" Then
            i = InStr(tt, ":")
            j = GetRowColIndex(tt.Substring(0, i - 1).Trim, nIndexC, nIndexR, t1, r1)
            s = tt.Substring(i).Trim
            j = j Or GetRowColIndex(s, nIndexC, nIndexR, t2, r2)
            If j Then
                equChoose = PARAM_INVALID
                Exit Function
            End If
            ' A product of zero or less on an axis means the current cell lies between the two
            ' corners on that axis. When this holds on both axes, the range contains the formula's
            ' own cell.
            If ((t1 - nIndexC) * (t2 - nIndexC) <= 0) And ((r1 - nIndexR) * (r2 - nIndexR) <= 0) Then
                equChoose = PARAM_SELFREF
                Exit Function
            End If
            ' After this step n is a 0-based offset from the first corner. It is applied toward
            ' the second corner, so ranges written in either direction work.
            n -= 1
            If t1 = t2 Then
                If r2 >= r1 Then
                    If r1 + n > r2 Then
                        equChoose = PARAM_LACK
                        Exit Function
                    End If
                    ' Indices are written back one higher as an R/C reference. For example, r1 =
                    ' 1, t1 = 2 and an original index of 3 (offset 2) build "=R4C3", which
                    ' CellEval then evaluates.
                    s = "=R" + CStr(r1 + n + 1) + "C" + CStr(t1 + 1)
                Else
                    If r2 + n > r1 Then
                        equChoose = PARAM_LACK
                        Exit Function
                    End If
                    ' Here the first corner is below the second, so the offset counts upward
                    ' toward r2.
                    s = "=R" + CStr(r1 - n + 1) + "C" + CStr(t1 + 1)
                End If
            ElseIf r1 = r2 Then
                If t2 >= t1 Then
                    If t1 + n > t2 Then
                        equChoose = PARAM_LACK
                        Exit Function
                    End If
                    s = "=R" + CStr(r1 + 1) + "C" + CStr(t1 + n + 1)
                Else
                    If t2 + n > t1 Then
                        equChoose = PARAM_LACK
                        Exit Function
                    End If
                    s = "=R" + CStr(r1 + 1) + "C" + CStr(t1 - n + 1)
                End If
            Else
                ' Only a single row or a single column is accepted; a two-dimensional range has no
                ' defined order.
                equChoose = PARAM_INVALID
                Exit Function
            End If
            equChoose = CellEval(s, CInt(nIndexC), CInt(nIndexR), CInt(nDepth))
            Exit Function
        End If
        ' Walks the comma list, counting items from 1. For CHOOSE(2, a, b), the first pass skips a
        ' and the second returns the evaluation of b.
        i = 1
        Do
            t = FindComma(tt)
            If i = n Then
                If t Then
                    equChoose = CellEval("=" + tt.Substring(0, t - 1).Trim, CInt(nIndexC), CInt(nIndexR), CInt(nDepth))
                Else
                    ' Reached when the list ran out before item n. For CHOOSE(3, a, b), tt is
                    ' empty on the third pass and the result is PARAM_LACK.
                    If String.IsNullOrEmpty(tt) Then
                        equChoose = PARAM_LACK
                    Else
                        equChoose = CellEval("=" + tt.Trim, CInt(nIndexC), CInt(nIndexR), CInt(nDepth))
                    End If
                End If
                Exit Do
            Else
                If t Then
                    tt = tt.Substring(t).Trim
                Else
                    ' Once the list is exhausted, tt stays empty. The loop keeps counting until i
                    ' reaches n, which then ends in the PARAM_LACK branch.
                    tt = ""
                End If
            End If
            i += 1
        Loop
    End Function

    'REPT関数
    Private Function equRep(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        ' The first argument is the text to repeat and the second is the repeat count; exactly two
        ' are allowed.
        Dim i As Integer, s As String, s1 As String, n As Integer

        i = FindComma(tt)
        If i = 0 Then
            equRep = PARAM_LACK
            Exit Function
        End If
        s1 = tt.Substring(0, i - 1).Trim
        tt = tt.Substring(i).Trim
        ' A range cannot stand for the text to repeat.
        If s1 Like "R*C*:R*C*" Then
            equRep = PARAM_INVALID

            Exit Function
        End If
        s1 = CellEval("=" + s1, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(s1) Then
            equRep = PARAM_LACK
            Exit Function
        End If
        ' Any comma after the count means a third argument.
        i = FindComma(tt)
        If i Then
            equRep = PARAM_TOOMANY
            Exit Function
        End If
        If tt Like "R*C*:R*C*" Then
            equRep = PARAM_INVALID
            Exit Function
        End If
        s = CellEval("=" + tt, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(s) Then
            equRep = PARAM_LACK
            Exit Function
        End If
        '引数がエラー
        If s(0) = "*"c Then
            equRep = s
            Exit Function
        End If
        ' Val reads the leading number and CInt rounds it, with halves going to even, so "2.5"
        ' gives 2. Repeating "ab" with a count of "3" yields "ababab".
        n = CInt(Val(s))
        Select Case n
            Case Is < 0
                equRep = PARAM_INVALID
            Case 0
                equRep = ""
            Case 1
                equRep = s1
            Case Else
                s = ""
                For i = 1 To n
                    s += s1
                Next i
                equRep = s
        End Select
    End Function

    'IFS関数
    Private Function equIfs(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        ' Each pass consumes one condition/value pair from the front of tt.
        Do
            Dim s1, s As String

            Dim i = FindComma(tt)
            ' A lone item with no comma after it is evaluated and returned as the default. For
            ' IFS(0, a, c), the pair 0,a is skipped and then c is returned.
            If i = 0 Then
                If tt Like "R*C*:R*C*" Then
                    equIfs = PARAM_INVALID
                    Exit Function
                End If
                Return CellEval("=" + tt, nIndexC, nIndexR, nDepth)
            End If
            s1 = tt.Substring(0, i - 1).Trim
            tt = tt.Substring(i).Trim

            If s1 Like "R*C*:R*C*" Then
                equIfs = PARAM_INVALID
                Exit Function
            End If
            ' The condition is evaluated first. An empty result counts as a missing argument, and
            ' an error result is returned as is.
            s = CellEval("=" + s1, nIndexC, nIndexR, nDepth)
            If String.IsNullOrEmpty(s) Then
                equIfs = PARAM_LACK
                Exit Function
            End If
            '引数がエラー
            If s(0) = "*"c Then
                equIfs = s
                Exit Function
            End If

            i = FindComma(tt)
            ' Any nonzero numeric value of the condition counts as true, and the value item right
            ' after it is evaluated and returned.
            If Val(s) Then
                If i = 0 Then
                    s1 = tt.Trim
                Else
                    s1 = tt.Substring(0, i - 1).Trim
                End If
                If s1 Like "R*C*:R*C*" Then
                    equIfs = PARAM_INVALID
                    Exit Function
                End If
                equIfs = CellEval("=" + s1, nIndexC, nIndexR, nDepth)
                Exit Function
            Else
                ' A false condition whose value is the last item means nothing matched. For
                ' example, IFS(0, a) ends here and returns "".
                If i = 0 Then
                    Exit Do
                Else
                    tt = tt.Substring(i).Trim
                End If
            End If

        Loop
        equIfs = ""
    End Function

    'ISBLANK関数
    Private Function equIsBlank(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        ' Takes exactly one non-range argument.
        If FindComma(tt) Then
            equIsBlank = PARAM_TOOMANY
            Exit Function
        End If
        If tt Like "R*C*:R*C*" Then
            equIsBlank = PARAM_INVALID
            Exit Function
        End If
        ' An empty evaluation gives "1". Error results are passed through rather than reported as
        ' non-blank, and any other value gives "0".
        Dim s = CellEval("=" + tt, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(s) Then
            equIsBlank = "1"
        ElseIf IsStartWithAsterisk(s) Then
            equIsBlank = s
        Else
            equIsBlank = "0"
        End If
    End Function

    'ISERROR関数
    Private Function equIsError(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        ' Takes exactly one non-range argument. It returns "1" when IsStartWithAsterisk accepts
        ' the evaluated result and "0" otherwise, so the error itself is not propagated.
        If FindComma(tt) Then
            equIsError = PARAM_TOOMANY
        ElseIf tt Like "R*C*:R*C*" Then
            equIsError = PARAM_INVALID
        Else
            If IsStartWithAsterisk(CellEval("=" + tt, nIndexC, nIndexR, nDepth)) Then
                equIsError = "1"
            Else
                equIsError = "0"
            End If
        End If
    End Function

    'ペアではない関数 (分散分析関数を除く)
    Private Function equUnpairedFuncs(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer, nFuncIndex As UnpairedFuncs, bHasOption As Boolean) As String
        ' Reads two samples and computes a two-sample statistic or a curve crossing chosen by
        ' nFuncIndex. Each sample is a range or a matrix, and an optional third argument is
        ' allowed when bHasOption is set. Both samples are flattened into ary1 and ary2, with i1
        ' and i2 counting the numeric values kept.
        Dim i As Integer, s As String, sOpnt As String
        Dim r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer
        Dim r3 As Integer, c3 As Integer, r4 As Integer, c4 As Integer
        Dim k1 As Integer, k2 As Integer, k3 As Integer, Upperb1 As Integer, Upperb2 As Integer
        Dim i1 As Integer, i2 As Integer
        Dim ary1() As Double, ary2() As Double
        Dim Mary1(,) As Double, Mary2(,) As Double, Mdd1(,) As Byte, Mdd2(,) As Byte
        Dim IsM1, IsM2 As Boolean
        Dim opnt As Integer
        Dim Ave1, Ave2, Sx, Sxx, Syy As Double
        Dim t, DF, r As Double
        Dim top, bottom, middle, middle0 As Single, my0, my1 As Single
        Dim j As Integer

        ' A second sample is required.
        i = FindComma(tt)
        If i = 0 Then
            equUnpairedFuncs = PARAM_LACK
            Exit Function
        End If
        s = tt.Substring(0, i - 1).Trim
        tt = tt.Substring(i).Trim

        i = FindComma(tt)
        If i Then
            If bHasOption Then

                ' The option is the entire text after the second comma, so any further commas
                ' remain inside it and reach CellEval.
                sOpnt = tt.Substring(i).Trim
                tt = tt.Substring(0, i - 1).Trim
                If sOpnt Like "R*C*:R*C*" Then
                    equUnpairedFuncs = PARAM_INVALID
                    Exit Function
                End If
                sOpnt = CellEval("=" + sOpnt, nIndexC, nIndexR, nDepth)
                ' The option must evaluate to a number. opnt stays 0 when no option is given.
                If Not IsNumeric(sOpnt) Then
                    equUnpairedFuncs = PARAM_INVALID
                    Exit Function
                End If
                opnt = CInt(Val(sOpnt))
            Else
                equUnpairedFuncs = PARAM_TOOMANY
                Exit Function
            End If
        End If

        ' For the first sample, c1/c2 hold columns and r1/r2 hold rows, matching the (column, row)
        ' order of dt.
        If s Like "R*C*:R*C*" Then
            i = InStr(s, ":")
            If GetRowColIndex(s.Substring(0, i - 1).Trim, nIndexC, nIndexR, c1, r1) OrElse
               GetRowColIndex(s.Substring(i).Trim, nIndexC, nIndexR, c2, r2) Then
                equUnpairedFuncs = PARAM_INVALID
                Exit Function
            End If
            If ((c1 - nIndexC) * (c2 - nIndexC) <= 0) AndAlso ((r1 - nIndexR) * (r2 - nIndexR) <= 0) Then
                equUnpairedFuncs = PARAM_SELFREF
                Exit Function
            End If
            ' Corners are reordered so the scans below always run from the low index to the high
            ' index.
            If r2 < r1 Then
                lswap(r1, r2)
            End If
            If c2 < c1 Then
                lswap(c1, c2)
            End If
        ElseIf s Like "M*(*)" OrElse IsBraced(s) Then
            ' MVal fills Mary1 with values and Mdd1 with presence flags. A non-empty return is an
            ' error text and is passed on.
            s = MVal(s, nIndexC, nIndexR, nDepth, Mary1, Mdd1, False)
            If Not String.IsNullOrEmpty(s) Then
                equUnpairedFuncs = s
                Exit Function
            End If
            IsM1 = True '行列を配列に格納
        Else
            equUnpairedFuncs = PARAM_INVALID
            Exit Function
        End If
        ' k1 and k2 are the upper bounds of the row and column spans.
        If IsM1 Then
            k1 = UBound(Mary1, 1)
            k2 = UBound(Mary1, 2)
        Else
            k1 = r2 - r1
            k2 = c2 - c1
        End If
        ' ary1 has room for every element, but only present numeric values are stored, and i1
        ' counts them.
        Upperb1 = (k1 + 1) * (k2 + 1)
        ReDim ary1(Upperb1)
        ' Values are stored row by row, so for the curve functions ary1(0) to ary1(3) are the
        ' first four non-empty cells in that order.
        For k3 = 0 To k1
            For j = 0 To k2
                If IsM1 Then
                    If Mdd1(k3, j) Then
                        ary1(i1) = Mary1(k3, j)
                        i1 += 1
                    End If
                Else
                    ' Empty cells and cells that evaluate to empty are skipped. Each cell is
                    ' evaluated at its own position, and an error in any cell ends the whole
                    ' function.
                    If Not String.IsNullOrEmpty(dt(c1 + j, r1 + k3)) Then
                        s = CellEval(dt(c1 + j, r1 + k3), c1 + j, r1 + k3, nDepth)
                        If Not String.IsNullOrEmpty(s) Then
                            If s(0) = "*"c Then
                                equUnpairedFuncs = s
                                Exit Function
                            End If
                            ary1(i1) = CDbl(s)
                            i1 += 1
                        End If
                    End If
                End If
            Next j
        Next k3

        ' For the second sample, r3/r4 receive the columns and c3/c4 the rows, the reverse of the
        ' first sample's naming. The self-reference test and dt access below use them that way.
        If tt Like "R*C*:R*C*" Then
            i = InStr(tt, ":")
            If GetRowColIndex(tt.Substring(0, i - 1).Trim, nIndexC, nIndexR, r3, c3) OrElse
               GetRowColIndex(tt.Substring(i).Trim, nIndexC, nIndexR, r4, c4) Then
                equUnpairedFuncs = PARAM_INVALID
                Exit Function
            End If
            If ((r3 - nIndexC) * (r4 - nIndexC) <= 0) AndAlso ((c3 - nIndexR) * (c4 - nIndexR) <= 0) Then
                equUnpairedFuncs = PARAM_SELFREF
                Exit Function
            End If
            If c4 < c3 Then
                lswap(c3, c4)
            End If
            If r4 < r3 Then
                lswap(r3, r4)
            End If
        ElseIf tt Like "M*(*)" OrElse IsBraced(tt) Then
            s = MVal(tt, nIndexC, nIndexR, nDepth, Mary2, Mdd2, False)
            If Not String.IsNullOrEmpty(s) Then
                equUnpairedFuncs = s
                Exit Function
            End If
            IsM2 = True
        Else
            equUnpairedFuncs = PARAM_INVALID
            Exit Function
        End If
        If IsM2 Then
            k1 = UBound(Mary2, 1)
            k2 = UBound(Mary2, 2)
        Else
            ' k1 is the row span and k2 the column span, so the scan below is also row by row.
            k1 = c4 - c3
            k2 = r4 - r3
        End If
        Upperb2 = (k1 + 1) * (k2 + 1)
        ReDim ary2(Upperb2)
        For k3 = 0 To k1
            For j = 0 To k2
                If IsM2 Then
                    If Mdd2(k3, j) Then
                        ary2(i2) = Mary2(k3, j)
                        i2 += 1
                    End If
                Else
                    If Not String.IsNullOrEmpty(dt(r3 + j, c3 + k3)) Then
                        s = CellEval(dt(r3 + j, c3 + k3), r3 + j, c3 + k3, nDepth)
                        If Not String.IsNullOrEmpty(s) Then
                            If s(0) = "*"c Then
                                equUnpairedFuncs = s
                                Exit Function
                            End If
                            ary2(i2) = CDbl(s)
                            i2 += 1
                        End If
                    End If
                End If
            Next j
        Next k3
        ' Each sample needs at least two values, so the n - 1 divisors below are never zero.
        If i1 < 2 OrElse i2 < 2 Then
            equUnpairedFuncs = PARAM_INVALID
            Exit Function
        End If

        ' Computes the two means, then the sums of squared deviations Sxx and Syy.
        For k1 = 0 To i1 - 1
            Ave1 += ary1(k1)
        Next k1
        Ave1 /= i1
        For k2 = 0 To i2 - 1
            Ave2 += ary2(k2)
        Next k2
        Ave2 /= i2
        For k1 = 0 To i1 - 1
            t = ary1(k1) - Ave1
            Sxx += t * t
        Next k1
        For k2 = 0 To i2 - 1
            t = ary2(k2) - Ave2
            Syy += t * t
        Next k2


        Select Case nFuncIndex
            Case UnpairedFuncs.fnUnpairedT
                ' Pooled Student t. With 3 and 4 values, DF = 5, and Sx is the pooled standard
                ' deviation sqrt((Sxx + Syy) / 5).
                DF = i1 + i2 - 2
                Sx = Math.Sqrt((Sxx + Syy) / DF)
                t = Math.Abs(Ave1 - Ave2) / Sx / Math.Sqrt(1 / i1 + 1 / i2)
                ' Any nonzero option returns the statistic itself instead of the probability.
                If opnt Then
                    equUnpairedFuncs = t
                    Exit Function
                End If
                ' NumSet binds the names T and df so the expression text passed to Eval can use
                ' them. The result is twice the value p_t gives.
                NumSet("T", t)
                NumSet("df", i1 + i2 - 2)
                equUnpairedFuncs = 2 * Eval("p_t(T,df)").Real
            Case UnpairedFuncs.fnWelchT
                ' Sxx and Syy become unbiased sample variances from here on.
                Sxx /= i1 - 1
                Syy /= i2 - 1
                t = Math.Abs(Ave1 - Ave2) / Math.Sqrt(Sxx / i1 + Syy / i2)
                ' Welch–Satterthwaite degrees of freedom, usually not a whole number.
                DF = (Sxx / i1 + Syy / i2) ^ 2 / ((Sxx / i1) ^ 2 / (i1 - 1) + (Syy / i2) ^ 2 / (i2 - 1))
                If opnt = 1 Then
                    equUnpairedFuncs = t
                    Exit Function
                End If

                If opnt = 2 Then
                    equUnpairedFuncs = DF
                    Exit Function
                End If
                ' With pubEvalVersion 0, p_t is called directly instead of going through the
                ' expression evaluator.
                If pubEvalVersion = 0 Then
                    equUnpairedFuncs = 2 * p_t(t, DF)
                    Exit Function
                End If
                NumSet("T", t)
                NumSet("d1", DF)
                equUnpairedFuncs = 2 * Eval("p_t(T,d1)").Real

            Case UnpairedFuncs.fnFTest
                Sxx /= i1 - 1
                Syy /= i2 - 1
                ' The larger variance is placed on top so the ratio is at least 1, and df1 belongs
                ' to the sample in the numerator. Variances 8 and 2 give F = 4.
                If Sxx > Syy Then
                    r = Sxx / Syy
                    If opnt Then
                        equUnpairedFuncs = r
                        Exit Function
                    End If
                    NumSet("F", r)
                    NumSet("df1", i1 - 1)
                    NumSet("df2", i2 - 1)
                Else
                    r = Syy / Sxx
                    If opnt Then
                        equUnpairedFuncs = r
                        Exit Function
                    End If
                    NumSet("F", r)
                    NumSet("df1", i2 - 1)
                    NumSet("df2", i1 - 1)
                End If
                ' Twice the value p_f gives for the ordered ratio.
                equUnpairedFuncs = 2 * Eval("p_f(F,df1,df2)").Real
            Case UnpairedFuncs.fnMannWhitney
                ' The flattened samples, their counts and the option are passed to MannWhitney
                ' unchanged.
                equUnpairedFuncs = MannWhitney(ary1, i1, ary2, i2, opnt)
            Case UnpairedFuncs.fnOpntSNA, UnpairedFuncs.fnOpntAP, UnpairedFuncs.fnOpntDiff
                ' The first sample supplies four logistic parameters, read as a/(1+exp(b(x−c)))+d
                ' from ary1(0) to ary1(3). The second sample supplies two line coefficients.
                If i1 < 4 Then
                    equUnpairedFuncs = PARAM_LACK
                    Exit Function
                End If
                ' Bisection for the x in [0, 300] where the line applied to the logistic value
                ' equals x. top is the lower bound and bottom the upper bound.
                top = 0
                bottom = 300
                middle0 = 0
                If opnt Then
                    Do
                        ' The loop stops when the Single midpoint no longer changes, which the
                        ' limited precision guarantees. middle starts at 0, so the first midpoint
                        ' is 150.
                        middle0 = middle
                        middle = (top + bottom) / 2
                        If middle = middle0 Then
                            Exit Do
                        End If
                        my0 = ary1(0) / (1 + Math.Exp(ary1(1) * (middle - ary1(2)))) + ary1(3)
                        ' With a nonzero option the coefficients are read in the other order,
                        ' ary2(0) as slope and ary2(1) as intercept.
                        my1 = ary2(1) + ary2(0) * my0
                        ' A curve value above x means the crossing lies higher, so the lower bound
                        ' moves up.
                        If my1 > middle Then
                            top = middle
                        Else
                            bottom = middle
                        End If
                    Loop
                Else
                    Do
                        middle0 = middle
                        middle = (top + bottom) / 2
                        If middle = middle0 Then
                            Exit Do
                        End If
                        my0 = ary1(0) / (1 + Math.Exp(ary1(1) * (middle - ary1(2)))) + ary1(3)
                        my1 = ary2(0) + ary2(1) * my0
                        If my1 > middle Then
                            top = middle
                        Else
                            bottom = middle
                        End If
                    Loop
                End If
                ' The SNA variant returns the logistic value at the crossing, and the AP variant
                ' returns the line's value there.
                If nFuncIndex = UnpairedFuncs.fnOpntSNA Then
                    equUnpairedFuncs = my0
                    Exit Function
                ElseIf nFuncIndex = UnpairedFuncs.fnOpntAP Then
                    equUnpairedFuncs = my1
                    Exit Function
                End If
                ' The Diff variant returns the line's slope times a·b·e/(1+e)², where e =
                ' exp(b(x−c)) at the crossing. The slope coefficient is chosen by the same option
                ' as the bisection.
                If opnt Then
                    equUnpairedFuncs = ary2(0) * ary1(0) * ary1(1) * Math.Exp(ary1(1) * (middle - ary1(2))) / (1 + Math.Exp(ary1(1) * (middle - ary1(2)))) ^ 2
                    Exit Function
                End If
                equUnpairedFuncs = ary2(1) * ary1(0) * ary1(1) * Math.Exp(ary1(1) * (middle - ary1(2))) / (1 + Math.Exp(ary1(1) * (middle - ary1(2)))) ^ 2

            ' Any other function index yields an empty result.
            Case Else
                equUnpairedFuncs = ""
        End Select
    End Function
#End Region


#Region "順位"

    '順位
    Private Function equRank(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer, nDir As Integer) As String
        ' Computes a rank with ties averaged. Less, eq and More count the values below, equal to
        ' and above the target. The result is Less (ascending) or More (descending when nDir is
        ' nonzero) plus (eq + 1) / 2.
        Dim i As Integer, j As Integer, k As Integer
        Dim r1, c1, r2, c2, r3, c3, c4 As Integer
        Dim s, s0 As String
        Dim x, y, X0, Less, More, eq As Double
        Dim Mary1(,) As Double
        Dim Mdd1(,) As Byte
        '要素があるか調べていく。

        i = FindComma(tt)
        If i = 0 Then
            ' With one argument, every element of a matrix is ranked within that matrix, and a
            ' matrix of ranks is returned.
            s = MVal(tt, nIndexC, nIndexR, nDepth, Mary1, Mdd1, False)
            If Not String.IsNullOrEmpty(s) Then
                equRank = s
            Else

                ' c1 and c2 are the upper bounds of the two matrix dimensions, reused as loop
                ' limits below.
                c1 = UBound(Mary1, 1)
                c2 = UBound(Mary1, 2)
                Dim Mary(c1, c2) As Double
                Dim Mdd(c1, c2) As Byte
                For r2 = 0 To c2 '行
                    For c3 = 0 To c1 '列
                        If Mdd1(c3, r2) Then
                            X0 = Mary1(c3, r2)
                            Less = 0
                            eq = 0
                            More = 0
                            For r3 = 0 To c2
                                For c4 = 0 To c1
                                    If Mdd1(c4, r3) Then
                                        x = Mary1(c4, r3)
                                        ' The element itself is counted, so eq is at least 1 here.
                                        If x = X0 Then
                                            eq += 1
                                        ElseIf x > X0 Then
                                            More += 1
                                        Else
                                            Less += 1
                                        End If

                                    End If
                                Next c4
                            Next r3
                            If eq = 0 Then eq = 1
                            ' Ascending, the values 10, 20, 20, 30 rank 20 as Less 1 + (1 + 2) / 2
                            ' = 2.5, and 30 as 3 + 1 = 4.
                            If nDir Then
                                Mary(c3, r2) = More + (1 + eq) / 2
                            Else
                                Mary(c3, r2) = Less + (1 + eq) / 2
                            End If
                            ' Only present elements get a flag, so gaps in the input stay gaps in
                            ' the output.
                            Mdd(c3, r2) = 1
                        End If
                    Next c3
                Next r2

                equRank = MStr(Mary, Mdd)

            End If
            Exit Function
        End If
        s0 = tt.Substring(0, i - 1).Trim
        s = tt.Substring(i).Trim
        ' With exactly two arguments and a range first, the two are swapped, so both RANK(range,
        ' x) and RANK(x, range) work.
        If FindComma(s) = 0 AndAlso s0 Like "R*C*:R*C*" Then
            SSwap(s0, s)
        End If
        If s0 Like "R*C*:R*C*" Then
            equRank = PARAM_INVALID
            Exit Function
        End If
        s0 = CellEval("=" + s0, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(s0) Then
            equRank = PARAM_LACK
            Exit Function
        End If
        If s0(0) = "*"c Then
            equRank = s0
            Exit Function
        End If
        ' X0 is the value being ranked; every later item is compared with it.
        X0 = CDbl(s0)

        Do

            ' Each pass takes the next list item. When no comma is left, the final item is
            ' processed and the loop ends.
            i = FindComma(s)
            If i Then
                s0 = s.Substring(0, i - 1).Trim
                s = s.Substring(i).Trim
            Else
                s0 = s
            End If
            If s0 Like "R*C*:R*C*" Then
                j = InStr(s0, ":")
                If GetRowColIndex(s0.Substring(0, j - 1).Trim, nIndexC, nIndexR, c3, r1) OrElse
                    GetRowColIndex(s0.Substring(j).Trim, nIndexC, nIndexR, c4, r2) Then
                    equRank = PARAM_INVALID
                    Exit Function
                End If
                ' Rejects a range that contains the formula's own cell, using the same two-axis
                ' product test as elsewhere.
                If ((c3 - nIndexC) * (c4 - nIndexC) <= 0) AndAlso ((r1 - nIndexR) * (r2 - nIndexR) <= 0) Then
                    equRank = PARAM_SELFREF
                    Exit Function
                End If
                If r2 < r1 Then
                    lswap(r1, r2)
                End If
                If c4 < c3 Then
                    lswap(c3, c4)
                End If
                ' Empty cells and cells that evaluate to empty are not counted. An error cell ends
                ' the function with that error.
                For j = c3 To c4
                    For k = r1 To r2
                        If Not String.IsNullOrEmpty(dt(j, k)) Then
                            s0 = CellEval(dt(j, k), j, k, nDepth)
                            If Not String.IsNullOrEmpty(s0) Then
                                If s0(0) = "*"c Then
                                    equRank = s0
                                    Exit Function
                                End If
                                y = CDbl(s0)
                                If y = X0 Then
                                    eq += 1
                                ElseIf y > X0 Then
                                    More += 1
                                Else
                                    Less += 1
                                End If
                            End If
                        End If
                    Next k
                Next j
            ElseIf s0 Like "M*(*)" OrElse IsBraced(s0) Then
                ' Matrix items count only their present elements, as flagged in Mdd1.
                s0 = MVal(s0, nIndexC, nIndexR, nDepth, Mary1, Mdd1, False)
                If Not String.IsNullOrEmpty(s0) Then
                    equRank = s0
                    Exit Function
                End If
                c1 = UBound(Mary1, 1)
                c2 = UBound(Mary1, 2)
                For j = 0 To c1
                    For k = 0 To c2
                        If Mdd1(j, k) Then
                            y = Mary1(j, k)
                            If y = X0 Then
                                eq += 1
                            ElseIf y > X0 Then
                                More += 1
                            Else
                                Less += 1
                            End If
                        End If
                    Next k
                Next j

            Else
                ' Any other item is evaluated as a single value, and an empty result is ignored.
                s0 = CellEval("=" + s0, nIndexC, nIndexR, nDepth)
                If Not String.IsNullOrEmpty(s0) Then
                    If s0(0) = "*"c Then
                        equRank = s0
                        Exit Function
                    End If
                    y = CDbl(s0)
                    If y = X0 Then
                        eq += 1
                    ElseIf y > X0 Then
                        More += 1
                    Else
                        Less += 1
                    End If
                End If
            End If
            If i = 0 Then Exit Do
        Loop
        ' If X0 is not in the data, it ranks as if it were inserted. Ascending, 15 among 10, 20,
        ' 30 gives Less 1 + (1 + 1) / 2 = 2.
        If eq = 0 Then eq = 1
        If nDir Then
            equRank = More + (eq + 1) / 2
        Else
            equRank = Less + (eq + 1) / 2
        End If

    End Function
#End Region

End Class
