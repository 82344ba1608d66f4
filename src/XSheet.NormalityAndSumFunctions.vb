' Evaluates statistical and lookup sheet functions from their raw argument text: a one-sample t
' test, the Jarque-Bera and D'Agostino normality tests, standard deviations, a sum of products, a
' sum of squared deviations, and a first-match index search. Arguments are split with FindComma,
' whose result the slicing treats as a one-based comma position. Rectangular "R*C*:R*C*"
' references are resolved with GetRowColIndex and refused when they contain the calling cell, and
' matrix or braced arguments go through MVal. Any result starting with "*" is an error string and
' is handed back unchanged. The test functions return the statistic when their flag argument is
' nonzero and a probability from Eval otherwise.
Partial Class XSheet
    Inherits UserControl

    ''' <summary>
    ''' Gathers the numbers of one range or matrix argument into ud and counts them in n, returning
    ''' "" on success. It returns PARAM_INVALID when no number is found, which includes text
    ''' matching neither form. Range cells are read row by row, and cells that are empty or evaluate
    ''' to "" are skipped.
    ''' </summary>
    Private Function ObtainData(t As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer, ByRef ud() As Double, ByRef n As Integer) As String
        Dim i, j, k, comma, nc, mc As Integer
        Dim columnI1, rowI1, columnI2, rowI2 As Integer
        Dim s As String
        Dim udt(,) As Double
        Dim uspr(,) As Byte

        n = 0
        ' GetRowColIndex returning True means a corner could not be parsed; its first output is
        ' used as the column and its second as the row.
        If t Like "R*C*:R*C*" Then
            comma = InStr(t, ":")
            If GetRowColIndex(Strings.Left(t, comma - 1), nIndexC, nIndexR, columnI1, rowI1) _
                    OrElse GetRowColIndex(Mid(t, comma + 1), nIndexC, nIndexR, columnI2, rowI2) Then
                Return PARAM_INVALID
            End If
            ' A product of at most zero means the calling index lies between the two corners,
            ' inclusive. For example, columns 2..5 around column 3 give (2-3)*(5-3) = -2, and if
            ' the row also lies between the corners, the range contains the calling cell.
            If (columnI1 - nIndexC) * (columnI2 - nIndexC) <= 0 AndAlso (rowI1 - nIndexR) * (rowI2 - nIndexR) <= 0 Then
                Return PARAM_SELFREF
            End If
            ' Corners may be given in either order, so they are normalised before the spans are
            ' taken.
            If rowI2 < rowI1 Then lswap(rowI1, rowI2)
            If columnI2 < columnI1 Then lswap(columnI1, columnI2)

            nc = rowI2 - rowI1
            mc = columnI2 - columnI1
            n = (mc + 1) * (nc + 1)
            ' ReDim sizes by upper bound, so ud gets one slot more than the cell count; n, reset
            ' next, becomes the number of values actually stored.
            ReDim ud(n)

            n = 0
            For i = 0 To nc Step 1
                For j = 0 To mc Step 1
                    ' Continue For below skips only to the next column.
                    If Len(dt(columnI1 + j, rowI1 + i)) Then
                        s = CellEval(dt(columnI1 + j, rowI1 + i), columnI1 + j, rowI1 + i, nDepth)
                        If Strings.Left(s, 1) = "*" Then Return s
                        If Len(s) = 0 Then Continue For
                        ud(n) = s
                        n += 1
                    End If
                Next
            Next
        ElseIf t Like "M*(*)" OrElse IsBraced(t) Then
            s = MVal(t, nIndexC, nIndexR, nDepth, udt, uspr, False)
            If Not String.IsNullOrEmpty(s) Then Return s
            rowI2 = UBound(udt, 1)
            columnI2 = UBound(udt, 2)
            k = (columnI2 + 1) * (rowI2 + 1)
            ReDim ud(k)
            For i = 0 To rowI2 Step 1
                For j = 0 To columnI2 Step 1
                    If uspr(i, j) Then
                        ud(n) = udt(i, j)
                        n += 1
                    End If
                Next
            Next
        End If

        ' A nonzero n is read as True.
        If n Then
            Return ""
        Else
            Return PARAM_INVALID
        End If
    End Function

    ''' <summary>
    ''' Takes the data, the hypothesised mean and an optional flag, then shifts each value by the
    ''' mean and forms t = |mean of the differences| / sqrt(sample variance / n). For example, data
    ''' 5,7,9 with mean 6 give differences -1,1,3, mean 1, squared deviations 8, variance 4 and t =
    ''' 1/sqrt(4/3), about 0.866, with df 2.
    ''' </summary>
    Private Function equOneT(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim i, n, comma As Integer
        Dim t, ts, ss As Double
        Dim sig As Integer
        Dim s, p As String
        Dim ud() As Double

        ' p keeps the first argument, and tt keeps the rest, which is split again for the optional
        ' flag.
        comma = FindComma(tt)
        If comma = 0 Then Return PARAM_LACK
        p = tt.Substring(0, comma - 1).Trim
        tt = tt.Substring(comma).Trim
        comma = FindComma(tt)
        If comma Then
            s = tt.Substring(comma).Trim
            If String.IsNullOrEmpty(s) = False Then
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If IsNumeric(s) = False Then Return PARAM_INVALID
                sig = Val(s)
            End If
            tt = tt.Substring(0, comma - 1).Trim
        End If
        s = ObtainData(p, nIndexC, nIndexR, nDepth, ud, n)
        If IsStartWithAsterisk(s) Then Return s
        ' The mean must be a single value, so any range reference is refused here.
        If tt.IndexOf(":", StringComparison.Ordinal) >= 0 Then Return PARAM_INVALID
        s = CellEval("=" & tt, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(s) Then
            Return PARAM_LACK
        ElseIf s(0) = "*"c Then
            Return s
        End If
        t = s
        ' Checked before the loops because the variance divides by n - 1.
        If n < 2 Then Return PARAM_INVALID
        ' ts and ss start at zero as fresh locals; ud is shifted in place, so the second loop
        ' works on differences.
        For i = 0 To n - 1 Step 1
            ud(i) -= t
            ts += ud(i)
        Next
        ts /= n
        For i = 0 To n - 1 Step 1
            t = ud(i) - ts
            ss += t * t
        Next
        t = Math.Abs(ts) / Math.Sqrt(ss / (n - 1) / n)
        If sig Then
            Return t
        Else
            NumSet("T", t)
            NumSet("df", n - 1)
            ' T and df are stored as named values before the expression reads them, and the result
            ' is twice what p_t returns.
            Return 2.0 * Eval("p_t(T,df)").Real
        End If
    End Function

    ''' <summary>
    ''' Computes count/6 * (skew^2 + (kurtosis - 3)^2 / 4) from the population skewness and
    ''' kurtosis, and compares it against a chi-square with 2 degrees of freedom. For example, count
    ''' 60, skew 0.5 and kurtosis 3.4 give 10 * (0.25 + 0.04) = 2.9.
    ''' </summary>
    Private Function equJBtest(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim s, n, a As String
        Dim k As Double
        Dim sig As Integer
        Dim comma As Integer

        comma = FindComma(tt)
        If comma > 0 Then
            s = tt.Substring(comma).Trim
            If String.IsNullOrEmpty(s) = False Then
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If IsNumeric(s) = False Then Return PARAM_INVALID
                sig = Val(s)
            End If
            tt = tt.Substring(0, comma - 1).Trim
        End If
        ' Here s holds the kurtosis, n the skewness and a the count; all three are computed before
        ' any of them is checked for an error.
        s = equOneRangeFuncs(tt, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnKurtP, False, False)
        n = equOneRangeFuncs(tt, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSkewP, False, False)
        a = equCount(tt, nIndexC, nIndexR, nDepth)
        If IsStartWithAsterisk(s) Then Return s
        If IsStartWithAsterisk(n) Then Return n
        If IsStartWithAsterisk(a) Then Return a
        ' The strings are converted implicitly to Double for the arithmetic.
        k = a / 6.0 * (n ^ 2 + (s - 3.0) ^ 2 / 4.0)
        If sig Then
            Return k
        Else
            NumSet("chiX", k)
            Return Eval("p_chi(chiX,2)").Real
        End If
    End Function

    ''' <summary>
    ''' Combines a normalising transform of the skewness (u) and of the kurtosis (d) into u^2 + d^2,
    ''' which is compared against a chi-square with 2 degrees of freedom. In this method s holds the
    ''' count, n the skewness and a the kurtosis.
    ''' </summary>
    Private Function equDAgostino(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim s, n, a As String
        Dim xa, sig As Integer
        Dim K2, b, l, c, k, p, y, w, d, m, u, v, q As Double
        Dim comma As Integer

        comma = FindComma(tt)
        If comma > 0 Then
            s = tt.Substring(comma).Trim
            If String.IsNullOrEmpty(s) = False Then
                s = CellEval("=" & s, nIndexC, nIndexR, nDepth)
            End If
            ' The check runs whenever a comma was found, so an empty third argument leaves s empty
            ' and also gives PARAM_INVALID.
            If IsNumeric(s) = False Then Return PARAM_INVALID
            sig = Val(s)
            tt = tt.Substring(0, comma - 1).Trim
        End If
        s = equCount(tt, nIndexC, nIndexR, nDepth)
        n = equOneRangeFuncs(tt, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSkewP, False, False)
        a = equOneRangeFuncs(tt, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnKurtP, False, False)
        If IsStartWithAsterisk(s) Then Return s
        If IsStartWithAsterisk(n) Then Return n
        If IsStartWithAsterisk(a) Then Return a
        xa = Val(s)
        'if less than 8 returns -1
        If xa < 8 Then
            Return "-1"
        End If
        p = Val(n)
        ' y is the beta-2 term of the skewness, w plays the role of W squared, d is 1/alpha and l
        ' is delta in the usual skewness transform.
        y = 3.0 * (xa * xa + 27.0 * xa - 70.0) * (xa + 1.0) * (xa + 3.0) / (xa - 2.0) / (xa + 5.0) / (xa + 7.0) / (xa + 9.0)
        w = -1.0 + Math.Sqrt(2.0 * (y - 1.0))
        d = Math.Sqrt((w - 1.0) / 2.0)
        l = 1.0 / Math.Sqrt(Math.Log(Math.Sqrt(w)))
        b = d * p * Math.Sqrt((xa + 1.0) * (xa + 3.0) / 6.0 / (xa - 2.0))
        ' The log expression is the inverse hyperbolic sine of b, which gives the normal score of
        ' the skewness.
        u = l * Math.Log(b + Math.Sqrt(b * b + 1.0))
        K2 = Val(a)
        ' v is one over the standard deviation of the kurtosis, and c is the square root of its
        ' beta-1; k then follows from c, and q is the standardised kurtosis scaled by sqrt(2/(k -
        ' 4)).
        v = Math.Sqrt((xa + 1.0) * (xa + 1.0) * (xa + 3.0) * (xa + 5.0) / 24.0 / xa / (xa - 2.0) / (xa - 3.0))
        c = 6.0 * (xa * xa - 5.0 * xa + 2.0) / (xa + 7.0) / (xa + 9.0) * Math.Sqrt(6.0 * (xa + 3.0) * (xa + 5.0) / xa / (xa - 2.0) / (xa - 3.0))
        k = 6.0 + 8.0 / c * (2.0 / c + Math.Sqrt(1.0 + 4.0 / c / c))
        q = v * (K2 - 3.0 * (xa - 1.0) / (xa + 1.0)) * Math.Sqrt(2.0 / (k - 4.0))
        b = (1.0 - 2.0 / k) / (1.0 + q)
        m = 2.0 / 9.0 / k
        ' The cube root gives a normal score for the kurtosis from b.
        d = (1.0 - m - b ^ (1.0 / 3.0)) / Math.Sqrt(m)
        ' The u and d names are reused here, and p is overwritten with the combined statistic.
        p = u * u + d * d
        If sig Then
            Return p
        Else
            NumSet("chiX", p)
            Return Eval("p_chi(chiX,2)").Real
        End If
    End Function

    ''' <summary>
    ''' Square root of the sample variance; an error string from the variance passes through before
    ''' CDbl.
    ''' </summary>
    Private Function equStd(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim s As String
        s = equOneRangeFuncs(tt, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnVar, False, False)
        If IsStartWithAsterisk(s) Then Return s
        Return Math.Sqrt(CDbl(s))
    End Function

    Private Function equStdP(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim s As String
        s = equOneRangeFuncs(tt, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnVarP, False, False)
        If IsStartWithAsterisk(s) Then Return s
        Return Math.Sqrt(CDbl(s))
    End Function

    ''' <summary>
    ''' Multiplies its arguments position by position and sums the products. umat holds the running
    ''' product and mspr counts how many arguments reached each position. The first argument fixes
    ''' the shape, and a later range or matrix of another shape gives PARAM_INVALID. For example,
    ''' ranges {2,3} and {4,5} give 8 + 15 = 23.
    ''' </summary>
    Private Function equSumProd(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim i, j, k, l, i1, i2, j1, j2, comma, mc, nc As Integer
        Dim ts As Double
        Dim s, p As String
        Dim umat(,) As Double
        Dim mspr(,) As Integer
        Dim udt(,) As Double
        Dim uspr(,) As Byte
        Dim arg As Integer

        Do
            comma = FindComma(tt)
            If comma Then
                p = tt.Substring(0, comma - 1).Trim
                tt = tt.Substring(comma).Trim
            Else
                p = tt
            End If
            arg += 1
            ' Here i is the column index and j the row, so the first dimension of umat follows
            ' columns.
            If p Like "R*C*:R*C*" Then
                j = p.IndexOf(":", StringComparison.Ordinal) + 1
                If GetRowColIndex(p.Substring(0, j - 1).Trim, nIndexC, nIndexR, i1, j1) _
                        OrElse GetRowColIndex(p.Substring(j).Trim, nIndexC, nIndexR, i2, j2) Then
                    Return PARAM_INVALID
                End If
                If (i1 - nIndexC) * (i2 - nIndexC) <= 0 AndAlso (j1 - nIndexR) * (j2 - nIndexR) <= 0 Then
                    Return PARAM_SELFREF
                End If
                If j2 < j1 Then lswap(j1, j2)
                If i2 < i1 Then lswap(i1, i2)
                ' mc and nc stay zero-based spans, so ReDim allocates exactly (nc+1) by (mc+1)
                ' slots.
                If arg = 1 Then
                    mc = j2 - j1
                    nc = i2 - i1
                    ReDim umat(nc, mc)
                    ReDim mspr(nc, mc)
                Else
                    If j2 - j1 <> mc OrElse i2 - i1 <> nc Then
                        Return PARAM_INVALID
                    End If
                End If

                ' Cells that are empty or evaluate to "" leave their count short, which is caught
                ' after the loop.
                For j = j1 To j2 Step 1
                    k = j - j1
                    For i = i1 To i2 Step 1
                        l = i - i1
                        If String.IsNullOrEmpty(dt(i, j)) = False Then
                            s = CellEval(dt(i, j), i, j, nDepth)
                            If String.IsNullOrEmpty(s) = False Then
                                If s(0) = "*"c Then Return s
                                ' A nonzero count means an earlier argument already set this
                                ' position, so the value is multiplied in rather than stored.
                                If mspr(l, k) Then
                                    umat(l, k) *= s
                                    mspr(l, k) += 1
                                Else
                                    umat(l, k) = s
                                    mspr(l, k) = 1
                                End If
                            End If
                        End If
                    Next
                Next
            ElseIf p Like "M*(*)" OrElse IsBraced(p) Then
                s = MVal(p, nIndexC, nIndexR, nDepth, udt, uspr, False)
                If Not String.IsNullOrEmpty(s) Then Return s
                ' udt is indexed (row, column), so entries are written transposed into umat to
                ' match the column-first layout used for ranges.
                j1 = UBound(udt, 1)
                i1 = UBound(udt, 2)
                If arg = 1 Then
                    mc = j1
                    nc = i1
                    ReDim umat(nc, mc)
                    ReDim mspr(nc, mc)
                Else
                    If j1 <> mc OrElse i1 <> nc Then
                        Return PARAM_INVALID
                    End If
                End If

                ' Loop bounds follow udt's own extent, which was checked above against the shape
                ' fixed by the first argument.
                For j = 0 To j1 Step 1
                    For i = 0 To i1 Step 1
                        If uspr(j, i) Then
                            If mspr(i, j) Then
                                umat(i, j) *= udt(j, i)
                                mspr(i, j) += 1
                            Else
                                umat(i, j) = udt(j, i)
                                mspr(i, j) = 1
                            End If
                        End If
                    Next
                Next
            Else
                ' A plain value becomes a 1 by 1 shape when it comes first.
                s = CellEval("=" & p, nIndexC, nIndexR, nDepth)
                If String.IsNullOrEmpty(s) = False Then
                    If s(0) = "*"c Then Return s
                    ' A value that evaluates to "" is skipped, but arg has already been counted.
                    If arg = 1 Then
                        mc = 0
                        nc = 0
                        ReDim umat(0, 0)
                        ReDim mspr(0, 0)
                        umat(0, 0) = s
                        mspr(0, 0) = 1
                    Else
                        ' A later plain value multiplies only position (0,0), so other filled
                        ' positions then fall short of arg at the end.
                        umat(0, 0) *= s
                        mspr(0, 0) += 1
                    End If
                End If
            End If
        Loop While comma
        ' A position is summed only when every argument contributed to it (count equals arg); one
        ' touched by some but not all arguments gives PARAM_LACK, and untouched positions are
        ' ignored.
        For i = 0 To nc Step 1
            For j = 0 To mc Step 1
                If mspr(i, j) = arg Then
                    ts += umat(i, j)
                ElseIf mspr(i, j) Then
                    Return PARAM_LACK
                End If
            Next
        Next
        Return ts
    End Function

    ''' <summary>
    ''' The first argument must be a single value m; each later value, range or matrix entry then
    ''' adds (x - m)^2. For example, m = 2 with values 1 and 4 gives 1 + 4 = 5.
    ''' </summary>
    Private Function equXSumSq(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim comma, i, j, i1, i2, j1, j2 As Integer
        Dim t, ts, m As Double
        Dim s, p As String
        Dim udt(,) As Double
        Dim uspr(,) As Byte

        comma = FindComma(tt)
        If comma = 0 Then Return PARAM_LACK
        s = tt.Substring(0, comma - 1).Trim
        tt = tt.Substring(comma).Trim
        ' The center has to be one value, so a range here is refused before evaluation.
        If s Like "R*C*:R*C*" Then
            Return PARAM_INVALID
        End If
        p = CellEval("=" & s, nIndexC, nIndexR, nDepth)
        If String.IsNullOrEmpty(p) Then
            Return PARAM_LACK
        ElseIf p(0) = "*"c Then
            Return p
        End If
        ' Ranges, matrices and plain values share the one running total ts, and empty cells or ""
        ' results add nothing.
        m = p
        Do
            comma = FindComma(tt)
            If comma Then
                s = tt.Substring(0, comma - 1).Trim
                tt = tt.Substring(comma).Trim
            Else
                s = tt
            End If
            If s Like "R*C*:R*C*" Then
                j = s.IndexOf(":", StringComparison.Ordinal) + 1
                If GetRowColIndex(s.Substring(0, j - 1).Trim, nIndexC, nIndexR, i1, j1) _
                        OrElse GetRowColIndex(s.Substring(j).Trim, nIndexC, nIndexR, i2, j2) Then
                    Return PARAM_INVALID
                End If
                If (i1 - nIndexC) * (i2 - nIndexC) <= 0 AndAlso (j1 - nIndexR) * (j2 - nIndexR) <= 0 Then
                    Return PARAM_SELFREF
                End If
                If j2 < j1 Then lswap(j1, j2)
                If i2 < i1 Then lswap(i1, i2)
                For i = i1 To i2 Step 1
                    For j = j1 To j2 Step 1
                        If String.IsNullOrEmpty(dt(i, j)) = False Then
                            p = CellEval(dt(i, j), i, j, nDepth)
                            If String.IsNullOrEmpty(p) = False Then
                                If p(0) = "*"c Then Return p
                                ' p holds text, so p - m relies on implicit conversion to Double.
                                t = p - m
                                ts += t * t
                            End If
                        End If
                    Next
                Next
            ElseIf s Like "M*(*)" OrElse IsBraced(s) Then
                p = MVal(s, nIndexC, nIndexR, nDepth, udt, uspr, False)
                If Not String.IsNullOrEmpty(p) Then Return p
                j1 = UBound(udt, 1)
                i1 = UBound(udt, 2)
                For j = 0 To j1 Step 1
                    For i = 0 To i1 Step 1
                        If uspr(j, i) Then
                            t = udt(j, i) - m
                            ts += t * t
                        End If
                    Next
                Next
            Else
                p = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If String.IsNullOrEmpty(p) = False Then
                    If p(0) = "*"c Then Return p
                    t = p - m
                    ts += t * t
                End If
            End If
        Loop While comma
        Return ts
    End Function

    ''' <summary>
    ''' Finds the first cell in a range that matches a search value and returns its index plus one,
    ''' taken from i when nRowCol is nonzero and from j otherwise, or 0 when nothing matches. The
    ''' returned value is the cell's own index, not its offset within the range. Optional third and
    ''' fourth arguments pick the comparison mode and the scan order.
    ''' </summary>
    Private Function equIndexOf(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer, nRowCol As Integer) As String
        Dim comma, i, j, i1, j1, i2, j2, sw, nMode As Integer
        Dim s, dat, m, k As String
        Dim qdat As Boolean

        comma = FindComma(tt)
        If comma = 0 Then Return PARAM_LACK
        dat = tt.Substring(0, comma - 1).Trim
        m = tt.Substring(comma).Trim
        comma = FindComma(m)
        ' The third argument, when present, is nMode; a fourth sets sw; a fifth gives
        ' PARAM_TOOMANY.
        If comma > 0 Then
            s = m.Substring(comma).Trim
            m = m.Substring(0, comma - 1).Trim
            comma = FindComma(s)
            If comma > 0 Then
                k = s.Substring(comma).Trim
                If FindComma(k) Then Return PARAM_TOOMANY
                If String.IsNullOrEmpty(k) = False Then
                    k = CellEval("=" & k, nIndexC, nIndexR, nDepth)
                    If IsNumeric(k) = False Then Return PARAM_INVALID
                    sw = Val(k)
                End If
                s = s.Substring(0, comma - 1).Trim
            End If
            If String.IsNullOrEmpty(s) = False Then
                k = CellEval("=" & s, nIndexC, nIndexR, nDepth)
                If IsNumeric(k) = False Then Return PARAM_INVALID
                nMode = Val(k)
            End If
        End If

        '入れ替えて考察する
        If dat Like "R*C*:R*C*" Then
            ' Either order of search value and range is accepted; after the swap a range left in
            ' dat means both arguments were ranges.
            SSwap(dat, m)
        End If
        If dat Like "R*C*:R*C*" Then
            Return PARAM_INVALID
        End If

        '探索データ
        If IsDoubleQuoted(dat) Then
            ' A double-quoted value is matched literally, without its quotes and without
            ' evaluation.
            s = dat.Substring(1, dat.Length - 2)
        Else
            s = CellEval("=" & dat, nIndexC, nIndexR, nDepth)
            If String.IsNullOrEmpty(s) Then
                Return PARAM_LACK
            End If
        End If

        '検索範囲
        If Not m Like "R*C*:R*C*" Then
            Return PARAM_INVALID
        End If
        j = m.IndexOf(":", StringComparison.Ordinal) + 1
        If GetRowColIndex(m.Substring(0, j - 1).Trim, nIndexC, nIndexR, i1, j1) _
                OrElse GetRowColIndex(m.Substring(j).Trim, nIndexC, nIndexR, i2, j2) Then
            Return PARAM_INVALID
        End If
        If (i1 - nIndexC) * (i2 - nIndexC) <= 0 AndAlso (j1 - nIndexR) * (j2 - nIndexR) <= 0 Then
            Return PARAM_SELFREF
        End If
        If j2 < j1 Then lswap(j1, j2)
        If i2 < i1 Then lswap(i1, i2)

        ' With no explicit order, sw becomes 1 + nRowCol, so a nonzero nRowCol of 1 picks the
        ' i-outer scan.
        If sw = 0 Then
            sw = 1 + nRowCol
        End If
        ' Both branches compare the same way and differ only in which index runs in the outer
        ' loop, which decides the first match. Cell text starting with "=" is evaluated first;
        ' other text is compared as stored.
        If sw = 2 Then
            For i = i1 To i2 Step 1
                For j = j1 To j2 Step 1
                    If Len(dt(i, j)) Then
                        m = dt(i, j)
                        If IsStartWithEqual(m) Then m = CellEval(m, i, j, nDepth)
                        Select Case nMode
                            Case 1
                                If StrComp(m, s, CompareMethod.Text) = 0 Then qdat = True
                            Case 2
                                ' Modes 2 and 4, and the default "=", pass no compare method, so
                                ' they follow the file's Option Compare setting; modes 1, 3 and 5
                                ' compare as text.
                                If InStr(m, s) = 1 Then qdat = True
                            Case 3
                                If InStr(1, m, s, CompareMethod.Text) = 1 Then qdat = True
                            Case 4
                                If InStr(m, s) > 0 Then qdat = True
                            Case 5
                                If InStr(1, m, s, CompareMethod.Text) > 0 Then qdat = True
                            Case 6
                                If m Like s Then qdat = True
                            Case 7
                                If IsLike(m, s) Then qdat = True
                            Case Else
                                If m = s Then qdat = True
                        End Select
                        ' qdat is never cleared, which does not matter because the first match
                        ' returns at once.
                        If qdat Then
                            If nRowCol Then
                                Return i + 1
                            Else
                                Return j + 1
                            End If
                        End If
                    End If
                Next
            Next
        Else
            For j = j1 To j2 Step 1
                For i = i1 To i2 Step 1
                    If Len(dt(i, j)) Then
                        m = dt(i, j)
                        If IsStartWithEqual(m) Then m = CellEval(m, i, j, nDepth)
                        Select Case nMode
                            Case 1
                                If StrComp(m, s, CompareMethod.Text) = 0 Then qdat = True
                            Case 2
                                If InStr(m, s) = 1 Then qdat = True
                            Case 3
                                If InStr(1, m, s, CompareMethod.Text) = 1 Then qdat = True
                            Case 4
                                If InStr(m, s) > 0 Then qdat = True
                            Case 5
                                If InStr(1, m, s, CompareMethod.Text) > 0 Then qdat = True
                            Case 6
                                If m Like s Then qdat = True
                            Case 7
                                If IsLike(m, s) Then qdat = True
                            Case Else
                                If m = s Then qdat = True
                        End Select
                        If qdat Then
                            If nRowCol Then
                                Return i + 1
                            Else
                                Return j + 1
                            End If
                        End If
                    End If
                Next
            Next
        End If
        ' Reached only when no cell in the range matched.
        Return 0
    End Function

End Class
