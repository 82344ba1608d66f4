''' <summary>
''' Computes the Shapiro-Wilk W statistic for a sample and an approximate p-value for it.
''' ShapiroWilkTest0 copies and sorts the data, gets half-length weights from SW_ComputeWeights0 and
''' forms W, then passes W to SW_PValue0. Normal quantiles and the normal distribution value are
''' obtained by storing a variable with NumSet and evaluating an expression with Eval, so both
''' depend on that evaluator.
''' </summary>
Module modShapiroWIlk

    ''' <summary>
    ''' iFault reports 1 for fewer than 3 values (W 0, p 1, nothing computed) and 3 for zero spread
    ''' (W and p both 1). Code 2 flags more than 5000 values, but W and p are still computed.
    ''' </summary>
    Public Sub ShapiroWilkTest0(ByRef x() As Double, ByRef W As Double, _
        ByRef p As Double, ByRef iFault As Integer)
        Dim i As Integer
        Dim n As Integer
        Dim Mean As Double
        Dim S2 As Double
        Dim Sum As Double

        iFault = 0
        W = 0.0
        p = 1.0

        n = UBound(x) - LBound(x) + 1
        If (n < 3) Then
            iFault = 1
            Exit Sub
        End If

        If (n > 5000) Then
            iFault = 2
        End If

        ' The input is copied, so the caller's array is left unsorted.
        Dim y(n - 1) As Double
        For i = 0 To (n - 1)
            y(i) = x(i)
        Next
        SortAscending0(y, n)

        Mean = 0.0
        For i = 0 To n - 1
            Mean += y(i)
        Next i
        Mean = Mean / n

        S2 = 0.0
        For i = 0 To n - 1
            S2 += (y(i) - Mean) * (y(i) - Mean)
        Next i

        If (S2 <= 0.0) Then
            iFault = 3
            W = 1.0
            p = 1.0
            Exit Sub
        End If

        Dim nHalf As Integer = n \ 2
        Dim Weights(nHalf - 1) As Double
        SW_ComputeWeights0(n, Weights)

        Sum = 0.0
        For i = 0 To nHalf - 1
            Sum += Weights(i) * (y(n - 1 - i) - y(i))
        Next i

        ' Sum pairs the i-th largest and i-th smallest values; with the weights normalised, W
        ' falls between 0 and 1.
        W = Sum * Sum / S2
        p = SW_PValue0(W, n)
    End Sub
    '=========================================================================
    Private Sub SW_ComputeWeights0(ByVal n As Integer, ByRef aa() As Double)
        ' Fills aa(0..n\2-1), the weights for the pair differences. n=3 has a single fixed weight.
        Dim i As Integer
        Dim m As Integer
        Dim p1 As Double

        Dim an As Double
        Dim sa As Double
        Dim sb As Double
        Dim ssumm2 As Double
        Dim rsn As Double
        Dim a1 As Double
        Dim a2 As Double
        Dim fac As Double
        Dim Index As Integer

        Dim c1(0 To 6) As Double
        Dim c2(0 To 6) As Double
        c1(2) = 0.221157
        c1(3) = -0.147981
        c1(4) = -2.07119
        c1(5) = 4.434685
        c1(6) = -2.706056

        c2(2) = 0.042981
        c2(3) = -0.293762
        c2(4) = -1.752461
        c2(5) = 5.682633
        c2(6) = -3.582633

        m = n \ 2
        an = n
        If n = 3 Then
            aa(0) = Math.Sqrt(0.5)
            Exit Sub
        End If
        ' Each base weight is the normal quantile for (i+1-0.375)/(n+0.25): for n=10, i=0 gives
        ' 0.625/10.25, about 0.061.
        sa = an + 0.25
        sb = 0
        For i = 0 To m - 1
            p1 = (i + 1 - 0.375) / sa
            aa(i) = NormInv0(p1)
            sb += aa(i) * aa(i)
        Next i
        sb = 2 * sb
        ssumm2 = Math.Sqrt(sb)
        rsn = 1 / Math.Sqrt(an)
        ' Poly0 uses c(1)..c(6), and c1(1) and c2(1) are left at 0, so both corrections are
        ' polynomials in 1/sqrt(n) with no constant term.
        a1 = Poly0(c1, 6, rsn) - aa(0) / ssumm2
        '
        ' renormalize weights vector
        '
        If (n > 5) Then
            ' Above 5 values the first two weights are replaced by corrected ones, otherwise only
            ' the first. fac rescales the rest so twice the sum of all squared weights equals 1.
            Index = 2
            a2 = Poly0(c2, 6, rsn) - aa(1) / ssumm2
            fac = Math.Sqrt((sb - 2 * aa(0) * aa(0) - 2 * aa(1) * aa(1)) / (1 - 2 * a1 * a1 - 2 * a2 * a2))
            aa(0) = a1
            aa(1) = a2
        Else
            Index = 1
            fac = Math.Sqrt((sb - 2 * aa(0) * aa(0)) / (1 - 2 * a1 * a1))
            aa(0) = a1
        End If
        For i = Index To m - 1
            aa(i) = -aa(i) / fac
        Next i
    End Sub
    '=========================================================================
    Private Function SW_PValue0(ByVal W As Double, ByVal n As Integer) As Double
        Dim Result As Double
        Dim z As Double
        Dim y As Double
        Dim xx As Double
        Dim w1 As Double
        Dim zbar As Double
        Dim zsd As Double
        Dim g As Double
        Dim zInv0 As Double
        Dim c3(2) As Double
        Dim c4(4) As Double
        Dim c5(3) As Double
        Dim c6(4) As Double
        Dim c7(4) As Double

        c3(1) = -2.273
        c3(2) = 0.459
        c6(1) = 0.544
        c6(2) = -0.39978
        c6(3) = 0.025054
        c6(4) = -0.0006714
        c7(1) = 1.3822
        c7(2) = -0.77857
        c7(3) = 0.062767
        c7(4) = -0.0020322
        c4(1) = -1.5861
        c4(2) = -0.31082
        c4(3) = -0.083751
        c4(4) = 0.0038915
        c5(1) = -0.4803
        c5(2) = -0.082676
        c5(3) = 0.0030302

        ' the following code is from Royston (1982b, AS 181), and
        ' calculates a significance level from W.
        '
        w1 = 1 - W
        xx = n
        ' W of 1 or more gives 1 straight away, before the logarithm of 1 - W is taken.
        If W >= 1 Then
            Result = 1
        ElseIf n = 3 Then
            ' For n=3 the closed-form value is clamped into [0, 1].
            Result = 1.909859317102744 * (Math.Atan(Math.Sqrt(W) / Math.Sqrt(1 - W)) - Math.PI / 3)
            If Result < 0 Then
                Result = 0
            End If
            If Result > 1 Then
                Result = 1
            End If
        Else
            y = Math.Log(w1)
            z = Math.Log(xx)

            ' Up to 11 values the parameters are polynomials in n applied to a transformed log(1 -
            ' W); above 11 they are polynomials in log(n) applied to log(1 - W) directly.
            If n <= 11 Then
                g = Poly0(c3, 2, xx)
                If y >= g Then
                    '
                    ' Weird, should never happen. Just return almost-zero prob
                    '
                    Result = 0
                    Return Result
                End If
                ' Reaching here means y < g, so g - y is positive and its logarithm is defined.
                y = -Math.Log(g - y)
                zbar = Poly0(c6, 4, xx)
                zsd = Math.Exp(Poly0(c7, 4, xx))
            Else
                zbar = Poly0(c4, 4, z)
                zsd = Math.Exp(Poly0(c5, 3, z))
            End If
            zInv0 = (y - zbar) / zsd
            '
            ' cdf of standard normal distribution
            '
            NumSet("Z", zInv0)
            Result = Eval("p_norm(Z)").Real
        End If

        Return Result
    End Function
    '=========================================================================
    Private Function Poly0(ByRef c() As Double, ByVal nOrd As Integer, _
        ByVal x As Double) As Double
        ' Evaluates c(1) + c(2)x + … + c(nOrd)x^(nOrd-1) by Horner's rule; c(0) is never read.
        Dim Result As Double
        Dim p As Double
        Dim i As Integer

        p = c(nOrd)
        For i = nOrd - 1 To 1 Step -1
            p = p * x + c(i)
        Next i
        Result = p

        Return Result
    End Function

    ''' <summary>
    ''' Returns the quantile of 1 - p as computed by inv_norm in the evaluator, with p at or beyond
    ''' 0 or 1 clamped to -8 or 8 instead of being evaluated.
    ''' </summary>
    Private Function NormInv0(ByVal p As Double) As Double
        Dim Result As Double = 0
        Dim Q As Double

        If p <= 0 Then
            Result = -8
        ElseIf p >= 1 Then
            Result = 8
        Else
            Q = 1 - p
            NumSet("Q", Q)
            Result = Eval("inv_norm(Q)").Real
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Insertion sort of the first n elements. The &lt;= test stops the shift at equal values, so
    ''' equal elements keep their order.
    ''' </summary>
    Private Sub SortAscending0(ByRef aa() As Double, ByVal n As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim V As Double

        For i = 1 To n - 1
            V = aa(i)
            For j = i - 1 To 0 Step -1
                If aa(j) <= V Then Exit For
                aa(j + 1) = aa(j)
            Next j
            ' When the inner loop runs to the end without exiting, j finishes at -1, so V lands in
            ' aa(0).
            aa(j + 1) = V
        Next i

    End Sub


End Module
