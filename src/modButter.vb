''' <summary>
''' Designs Butterworth IIR filters and applies them to sampled data. Cutoffs are fractions of the
''' Nyquist frequency, since each is multiplied by pi to get radians per sample. Every design ends
''' as a numerator b and a denominator a in ascending powers of z^-1 with a(0)=1. Lowpass and
''' highpass designs multiply closed-form second-order sections into b and a, plus one first-order
''' section for odd orders. Bandpass and bandstop designs transform analog prototype sections, map
''' them to z with a bilinear transform and rescale the gain. BWFiltered and BWBandFiltered pad the
''' signal and run the difference equation forward, and optionally again over the reversed result.
''' </summary>
Module modButter
    ''' <summary>
    ''' The caller must size b and a as 0 To n, because the section products grow to degree n in
    ''' place. The aK arrays hold numerator terms and go into b; the bK arrays hold denominator
    ''' terms and go into a. Example: lowpass with n=2 and kwc=0.5 gives cs=0, sn=1 and
    ''' al=cos(pi/4)≈0.7071, so b≈{0.2929, 0.5858, 0.2929} and a≈{1, 0, 0.1716}. Both sum to 1.1716,
    ''' so the gain at DC is 1.
    ''' </summary>
    Public Sub ButterWorth(kwc As Double, n As Integer, ByRef b() As Double, ByRef a() As Double, bHighpass As Boolean)
        Dim aK(0 To 2) As Double, bK(0 To 2) As Double, i As Integer, pi As Double, beta As Double
        Dim sn As Double, cs As Double
        pi = Math.PI
        beta = kwc * pi
        cs = Math.Cos(beta)
        sn = Math.Sin(beta)
        If bHighpass Then
            ' There is one pass per conjugate pole pair, floor(n/2) in all. al depends on the
            ' pair's pole angle and sets both the section's damping and its scale factor 1/(1+al).
            For i = 0 To (CInt2(Int(n / 2) - 1))
                Dim al As Double
                al = sn * Math.Cos((n - (2 * i + 1)) / (2 * n) * pi)
                ' The highpass numerator is (1+cs)/2/(1+al) times 1, -2, 1, which is zero at z=1
                ' and so blocks DC.
                aK(0) = (1 + cs) / 2 / (1 + al)
                aK(1) = -(1 + cs) / (1 + al)
                aK(2) = (1 + cs) / 2 / (1 + al)
                bK(0) = 1
                bK(1) = -2 * cs / (1 + al)
                bK(2) = (1 - al) / (1 + al)
                ' Section i is folded into the running products: with i=0 it is copied in,
                ' otherwise the degree 2i product is raised to degree 2i+2.
                multiply_even(b, aK, i)
                multiply_even(a, bK, i)
            Next
            ' Odd orders add one real pole as a first-order section, taking both products from
            ' degree n-1 to n.
            If n Mod 2 = 1 Then
                aK(0) = (1 + cs) / (sn + cs + 1)
                aK(1) = -(1 + cs) / (sn + cs + 1)
                bK(0) = 1
                bK(1) = (sn - cs - 1) / (sn + cs + 1)
                multiply_odd(b, aK, n)
                multiply_odd(a, bK, n)
            End If
        Else
            For i = 0 To (CInt2(Int(n / 2) - 1))
                Dim al As Double
                al = sn * Math.Cos((n - (2 * i + 1)) / (2 * n) * pi)
                ' The lowpass numerator is (1-cs)/2/(1+al) times 1, 2, 1, which is zero at z=-1
                ' (Nyquist). The denominator matches the highpass branch.
                aK(0) = (1 - cs) / 2 / (1 + al)
                aK(1) = (1 - cs) / (1 + al)
                aK(2) = (1 - cs) / 2 / (1 + al)
                bK(0) = 1
                bK(1) = -2 * cs / (1 + al)
                bK(2) = (1 - al) / (1 + al)
                multiply_even(b, aK, i)
                multiply_even(a, bK, i)
            Next
            If n Mod 2 = 1 Then
                ' The first-order numerator sn/(sn+cs+1) times 1, 1 vanishes at Nyquist, matching
                ' the second-order sections.
                aK(0) = sn / (sn + cs + 1)
                aK(1) = sn / (sn + cs + 1)
                bK(0) = 1
                bK(1) = (sn - cs - 1) / (sn + cs + 1)
                multiply_odd(b, aK, n)
                multiply_odd(a, bK, n)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Multiplies b, of degree 2k, by the three-term section bb in place. The scratch copy a is
    ''' needed because every new b(i+j) is built from old terms while b is being overwritten. b must
    ''' already have room for index 2k+2.
    ''' </summary>
    Private Sub multiply_even(ByRef b() As Double, ByRef bb() As Double, k As Integer)
        Dim a() As Double, i As Integer, j As Integer, lenb As Integer
        Dim n As Integer
        ' For k=0 the product is still empty, so the section itself becomes the product.
        If k = 0 Then
            For i = 0 To 2
                b(i) = bb(i)
            Next
        Else
            n = 2 * k
            ReDim a(0 To n)
            For i = 0 To n
                a(i) = b(i)
                b(i) = 0
            Next
            For j = 0 To 2
                For i = 0 To n
                    lenb = i + j
                    b(lenb) = b(lenb) + bb(j) * a(i)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Multiplies b, whose first n coefficients hold the product of the even sections, by
    ''' bb(0)+bb(1)z^-1. The result has degree n and fills b(0..n).
    ''' </summary>
    Private Sub multiply_odd(ByRef b() As Double, ByRef bb() As Double, n As Integer)
        Dim a() As Double, i As Integer, lenb As Integer, j As Integer
        ReDim a(0 To n - 1)
        For i = 0 To n - 1
            a(i) = b(i)
            b(i) = 0
        Next
        ' For n=1 no second-order section precedes this one, so the product so far is 1.
        If n = 1 Then a(0) = 1
        For j = 0 To 1
            For i = 0 To n - 1
                lenb = i + j
                b(lenb) = b(lenb) + bb(j) * a(i)
            Next
        Next
    End Sub
    ''' <summary>
    ''' The signal is placed in the middle of a buffer with nOrder padding samples on each side, so
    ''' start-up transients fall mostly in the padding. With bBidirectional the data are filtered
    ''' forward and then backward, which cancels the phase shift and squares the magnitude response.
    ''' Without it, the output keeps the filter's delay.
    ''' </summary>
    Public Function BWFiltered(ByRef y_in() As Double, nOrder As Integer, vCutoff As Double, bBidirectional As Boolean, bHighpass As Boolean, nEdgeMode As Integer) As Double()
        ' This implementation uses array padding to handle end effects
        ' allocate memory of enlarged ys
        Dim i As Integer, j As Integer, k As Integer, num_y As Integer, buffer As Double
        num_y = UBound(y_in)
        Dim b(0 To nOrder) As Double, a(0 To nOrder) As Double
        ButterWorth(vCutoff, nOrder, b, a, bHighpass)
        Dim y_out(0 To num_y) As Double
        Dim pad As Integer, buffery() As Double, bufferu() As Double
        ' pad covers both ends, so the buffer holds num_y+1+2*nOrder samples.
        pad = 2 * nOrder
        ReDim buffery(0 To num_y + pad)
        ReDim bufferu(0 To num_y + pad)
        Select Case nEdgeMode
            Case 1 ' padding with the end values
                For i = 0 To nOrder - 1
                    buffery(i) = y_in(0)
                    buffery(num_y + pad - i) = y_in(num_y)
                Next i
            Case 2 ' mirror padding
                ' Mirror padding reflects the signal through its end point: i=0, the outermost
                ' sample, becomes 2*y(0)-y(nOrder). Because it reads y_in(nOrder) and
                ' y_in(num_y-nOrder), the input needs at least nOrder+1 samples.
                For i = 0 To nOrder - 1
                    buffery(i) = 2 * y_in(0) - y_in(nOrder - i)
                    buffery(num_y + pad - i) = 2 * y_in(num_y) - y_in(num_y - nOrder + i)
                Next i
            ' Any other mode leaves the padding at the zeros that ReDim put in the buffer.
            Case Else
                ' zero padding
        End Select
        For i = 0 To num_y
            buffery(nOrder + i) = y_in(i)
        Next i
        ' This is the direct-form difference equation u(i)=b0*y(i)+sum over j=1..nOrder of
        ' b(j)*y(i-j)-a(j)*u(i-j). It assumes a(0)=1, and terms before the buffer start count as
        ' zero.
        For i = 0 To num_y + pad
            buffer = b(0) * buffery(i)
            For j = 1 To nOrder
                k = i - j
                If k >= 0 Then
                    buffer = buffer + b(j) * buffery(k) - a(j) * bufferu(k)
                End If
            Next j
            bufferu(i) = buffer
        Next i
        If bBidirectional Then ' Then go back for the reverse
            ' The forward result is stored reversed in buffery, so the same recursion runs
            ' backward in time. bufferu is overwritten index by index, and each step reads only
            ' earlier indices that this pass has already rewritten.
            For i = 0 To num_y + pad
                buffery(num_y + pad - i) = bufferu(i)
            Next
            For i = 0 To num_y + pad
                buffer = b(0) * buffery(i)
                For j = 1 To nOrder
                    k = i - j
                    If k >= 0 Then
                        buffer = buffer + b(j) * buffery(k) - a(j) * bufferu(k)
                    End If
                Next j
                bufferu(i) = buffer
            Next
            For i = 0 To num_y
                ' This undoes the reversal and drops the padding: buffer index nOrder+i sits at
                ' reversed index num_y+2*nOrder-(nOrder+i) = num_y+nOrder-i.
                y_out(i) = bufferu(num_y + nOrder - i)
            Next i
        Else
            For i = 0 To num_y
                ' Forward only, so the nOrder leading padding samples are skipped.
                y_out(i) = bufferu(nOrder + i)
            Next i
        End If
        BWFiltered = y_out
    End Function
    ''' <summary>
    ''' A band design of order nOrder has polynomials of degree 2*nOrder. So pad is both the
    ''' coefficient degree and the padding on each side, and pad2 is the total padding. v1 and v2
    ''' must pass the checks in ButterWorthBand. Mirror padding needs at least pad+1 input samples.
    ''' </summary>
    Public Function BWBandFiltered(ByRef y_in() As Double, nOrder As Integer, v1 As Double, v2 As Double, bBidirectional As Boolean, bBandstop As Boolean, nEdgeMode As Integer) As Double()
        Dim i As Integer, j As Integer, k As Integer, num_y As Integer, buffer As Double
        Dim pad As Integer, buffery() As Double, bufferu() As Double
        num_y = UBound(y_in)
        pad = 2 * nOrder
        ' ButterWorthBand reassigns b and a ByRef to arrays it builds, so these bounds are
        ' replaced. The result still has pad+1 entries.
        Dim b(0 To pad) As Double, a(0 To pad) As Double
        ButterWorthBand(v1, v2, nOrder, b, a, bBandstop)
        Dim y_out(0 To num_y) As Double
        Dim pad2 As Integer
        pad2 = 2 * pad
        ReDim buffery(0 To num_y + pad2)
        ReDim bufferu(0 To num_y + pad2)
        Select Case nEdgeMode
            Case 1 ' padding with the end values
                For i = 0 To pad - 1
                    buffery(i) = y_in(0)
                    buffery(num_y + pad2 - i) = y_in(num_y)
                Next i
            Case 2 ' mirror padding
                For i = 0 To pad - 1
                    buffery(i) = 2 * y_in(0) - y_in(pad - i)
                    buffery(num_y + pad2 - i) = 2 * y_in(num_y) - y_in(num_y - pad + i)
                Next i
            Case Else
                ' zero padding
        End Select
        For i = 0 To num_y
            buffery(pad + i) = y_in(i)
        Next i
        For i = 0 To num_y + pad2
            buffer = b(0) * buffery(i)
            For j = 1 To pad
                k = i - j
                If k >= 0 Then
                    buffer = buffer + b(j) * buffery(k) - a(j) * bufferu(k)
                End If
            Next j
            bufferu(i) = buffer
        Next i
        If bBidirectional Then ' Then go back for the reverse
            For i = 0 To num_y + pad2
                buffery(num_y + pad2 - i) = bufferu(i)
            Next

            For i = 0 To num_y + pad2
                buffer = b(0) * buffery(i)
                For j = 1 To pad
                    k = i - j
                    If k >= 0 Then
                        buffer = buffer + b(j) * buffery(k) - a(j) * bufferu(k)
                    End If
                Next j
                bufferu(i) = buffer
            Next
            For i = 0 To num_y
                ' Buffer position pad+i sits at reversed index num_y+2*pad-(pad+i) = num_y+pad-i.
                y_out(i) = bufferu(num_y + pad - i)
            Next
        Else
            For i = 0 To num_y
                y_out(i) = bufferu(pad + i)
            Next i
        End If
        BWBandFiltered = y_out
    End Function
    ''' <summary>
    ''' Each conjugate pole pair of an order-n lowpass prototype becomes a fourth-order analog
    ''' section, and an odd order adds one second-order section, so b and a end with 2n+1
    ''' coefficients. The bilinear map p=2(1-z^-1)/(1+z^-1) is why the band edges are prewarped with
    ''' 2*tan(w/2). Each section is mapped to z and normalized before it is multiplied in; the gain
    ''' is fixed on the whole product.
    ''' </summary>
    Public Sub ButterWorthBand(kw1 As Double, kw2 As Double, n As Integer, ByRef b() As Double, ByRef a() As Double, bBandstop As Boolean)
        Const PI As Double = Math.PI
        Dim k As Integer
        Dim w1 As Double, w2 As Double
        Dim W1_tilde As Double, W2_tilde As Double
        Dim D As Double, c As Double
        Dim bBLS() As Double
        Dim bBLT() As Double
        Dim bSec() As Double

        If n < 1 Then
            Throw New ArgumentException("n must be >= 1.")
        End If
        If kw1 <= 0 OrElse kw2 <= 0 OrElse kw1 >= 1 OrElse kw2 >= 1 Then
            Throw New ArgumentException("kw1 and kw2 must satisfy 0 < kw1 < kw2 < 1.")
        End If
        If kw1 >= kw2 Then
            Throw New ArgumentException("kw1 must be smaller than kw2.")
        End If

        w1 = PI * kw1
        w2 = PI * kw2

        ' Step 1: prewarp band edges for bilinear transform
        W1_tilde = 2 * Math.Tan(w1 / 2)
        W2_tilde = 2 * Math.Tan(w2 / 2)

        ' D is the analog bandwidth and c the geometric centre. The bandpass transform substitutes
        ' p -> (p^2+c^2)/(D*p), and the bandstop transform uses its reciprocal.
        D = W2_tilde - W1_tilde
        c = Math.Sqrt(W1_tilde * W2_tilde)

        ' Initialize final polynomial arrays
        ReDim b(0)
        ReDim a(0)
        b(0) = 1.0
        a(0) = 1.0

        ' Step 2: design each analog band-transformed 2nd-order section
        For k = 0 To n \ 2 - 1
            ' Substituting the band transform into the prototype section p^2+beta*p+1 and clearing
            ' fractions gives the quartic below. It is the same denominator for bandpass and
            ' bandstop, listed in ascending powers of p as BilinearTransform expects.
            Dim beta As Double

            ' beta_k = 2*sin((2k+1)*pi/(2n))
            beta = 2 * Math.Sin((CDbl(2 * k) + 1.0#) * PI / (2 * n))

            ' denominator:
            ' c^4 + beta*D*c^2 p + (D^2+2c^2) p^2 + beta*D p^3 + p^4
            Dim aFull As Double() = {Math.Pow(c, 4), beta * D * c * c, D * D + 2 * c * c, beta * D, 1.0}

            ' numerator:
            ReDim bSec(4)
            ' bandstop: b = c^4 + 2c^2 p^2 + p^4
            ' bandpass: b = D^2 p^2
            If bBandstop Then
                bSec(0) = Math.Pow(c, 4)    ' p^0
                bSec(1) = 0.0               ' p^1
                bSec(2) = 2 * c * c         ' p^2
                bSec(3) = 0.0               ' p^3
                bSec(4) = 1.0               ' p^4
            Else
                bSec(0) = 0.0               ' p^0
                bSec(1) = 0.0               ' p^1
                bSec(2) = D * D             ' p^2
                bSec(3) = 0.0               ' p^3
                bSec(4) = 0.0               ' p^4
            End If

            ' Step 3: bilinear transform back to z
            bBLS = BilinearTransform(bSec)
            bBLT = BilinearTransform(aFull)

            ' normalize the section so that a(0)=1
            NormalizeA0(bBLS, bBLT)

            ' Step 4: accumulate this section into the final biquad cascade
            b = MultiplyPoly(b, bBLS)
            a = MultiplyPoly(a, bBLT)
        Next

        ' Odd order term
        If n Mod 2 <> 0 Then
            ' denominator: c^2 + D p + p^2
            Dim aFull As Double() = {c * c, D, 1.0}

            ' numerator
            ' bandstop: c^2 + p^2
            ' bandpass: D p
            ReDim bSec(2)
            If bBandstop Then
                bSec(0) = c * c
                bSec(1) = 0.0
                bSec(2) = 1.0
            Else
                bSec(0) = 0.0
                bSec(1) = D
                bSec(2) = 0.0
            End If

            ' The first-order prototype p+1 becomes the quadratic above, so this section adds two
            ' to the degree.
            bBLS = BilinearTransform(bSec)
            bBLT = BilinearTransform(aFull)
            NormalizeA0(bBLS, bBLT)

            b = MultiplyPoly(b, bBLS)
            a = MultiplyPoly(a, bBLT)
        End If

        ' Final normalization
        NormalizeA0(b, a)

        ' The bandstop passes DC, so its gain is set at z=1. The bandpass blocks DC, so its gain
        ' is set at the band centre instead.
        If bBandstop Then
            ' unity gain at DC
            NormalizeAtDC(b, a)
        Else
            ' center-frequency gain normalization
            ' choose the center frequency in digital domain corresponding to the prewarped geometric center.
            ' normalize so that the output magnitude at this center frequency is 1.
            NormalizeAtCenterFrequency(b, a, kw1, kw2)
        End If

        ' cleanup
        CleanTiny(b)
        CleanTiny(a)

    End Sub
    ''' <summary>
    ''' Substitutes p=2(1-z^-1)/(1+z^-1) into c, given in ascending powers of p, and multiplies
    ''' through by (1+z^-1)^n. Term k becomes c(k)*2^k*(1-z^-1)^k*(1+z^-1)^(n-k), and each term has
    ''' degree n, so r keeps n+1 entries. Example: c={0, D} gives 2D*(1-z^-1), that is {2D, -2D}.
    ''' </summary>
    Private Function BilinearTransform(c() As Double) As Double()
        Dim n As Integer
        Dim r() As Double
        Dim k As Integer
        Dim fterm() As Double, scl() As Double, tmp() As Double, val As Double

        n = UBound(c)
        ReDim r(n)

        For k = 0 To n
            ' (1-z^-1)^k
            fterm = PolyPow(New Double() {1.0#, -1.0#}, k)

            '(1+z^-1)^(n-k)
            scl = PolyPow(New Double() {1.0#, 1.0#}, n - k)

            tmp = MultiplyPoly(fterm, scl)

            ' scale
            val = c(k) * (2.0 ^ k)

            ScalePolyInPlace(tmp, val)
            AddPolyInPlace(r, tmp)
        Next
        BilinearTransform = r
    End Function
    ''' <summary>
    ''' Raises p to the power n by repeated multiplication; n=0 gives {1}.
    ''' </summary>
    Private Function PolyPow(p() As Double, n As Integer) As Double()
        Dim r() As Double = New Double() {1.0}
        Dim i As Integer
        For i = 1 To n
            r = MultiplyPoly(r, p)
        Next
        PolyPow = r
    End Function
    ''' <summary>
    ''' Convolves two coefficient arrays: lengths L and M give L+M-1 entries. For example, {1,1}
    ''' times {1,-1} gives {1,0,-1}.
    ''' </summary>
    Private Function MultiplyPoly(p() As Double, q() As Double) As Double()
        Dim r() As Double, i As Integer, j As Integer
        ReDim r(UBound(p) + UBound(q))
        For i = 0 To UBound(p)
            For j = 0 To UBound(q)
                r(i + j) = r(i + j) + p(i) * q(j)
            Next
        Next
        MultiplyPoly = r
    End Function
    ''' <summary>
    ''' dst must be at least as long as src; entries of dst past the end of src are left unchanged.
    ''' </summary>
    Private Sub AddPolyInPlace(ByRef dst() As Double, src() As Double)
        Dim i As Integer
        For i = 0 To UBound(src)
            dst(i) = dst(i) + src(i)
        Next
    End Sub
    Private Sub ScalePolyInPlace(ByRef p() As Double, s As Double)
        Dim i As Integer
        For i = 0 To UBound(p)
            p(i) = p(i) * s
        Next
    End Sub
    ''' <summary>
    ''' Divides both polynomials by a(0) so the difference equation can take a(0)=1. The loop runs
    ''' over a's indices, so b must be as long as a.
    ''' </summary>
    Private Sub NormalizeA0(ByRef b() As Double, ByRef a() As Double)
        Dim i As Integer, a0 As Double
        a0 = a(0)
        If a0 = 0 Then
            Throw New Exception("Final normalization failed: a(0)=0.")
        End If
        For i = 0 To UBound(a)
            a(i) = a(i) / a0
            b(i) = b(i) / a0
        Next
    End Sub
    ''' <summary>
    ''' At z=1 the transfer function is sum(b)/sum(a), so multiplying b by sum(a)/sum(b) makes that
    ''' gain exactly 1.
    ''' </summary>
    Private Sub NormalizeAtDC(ByRef b() As Double, ByRef a() As Double)
        Dim sumB As Double, sumA As Double, g As Double, i As Integer
        sumB = 0.0
        sumA = 0.0
        For i = 0 To UBound(b)
            sumB = sumB + b(i)
        Next
        For i = 0 To UBound(a)
            sumA = sumA + a(i)
        Next
        If sumB = 0 Then
            Throw New Exception("DC normalization failed: sum(b)=0.")
        End If
        g = sumA / sumB
        For i = 0 To UBound(b)
            b(i) = b(i) * g
        Next
    End Sub
    ''' <summary>
    ''' Maps the prewarped centre c back to a digital frequency wc=2*atan(c/2) in radians per
    ''' sample; wc lies between pi*kw1 and pi*kw2. It then evaluates b and a at z=exp(j*wc) as sums
    ''' of coefficient times cos and sin of -wc*k. b is scaled by |DEN|/|NUM| so the magnitude there
    ''' is 1.
    ''' </summary>
    Private Sub NormalizeAtCenterFrequency(ByRef b() As Double, ByRef a() As Double, kw1 As Double, kw2 As Double)

        Const PI As Double = Math.PI
        Dim W1_tilde As Double, W2_tilde As Double, c As Double

        Dim wc As Double, magNum As Double, magDen As Double, gain As Double
        Dim numRe As Double, numIm As Double, denRe As Double, denIm As Double
        Dim k As Integer, ang As Double

        ' Step 1: analog prewarped geometric center c
        W1_tilde = 2 * Math.Tan(PI * kw1 / 2)
        W2_tilde = 2 * Math.Tan(PI * kw2 / 2)
        c = Math.Sqrt(W1_tilde * W2_tilde)

        ' Step 2: normalized digital center frequency
        '         analog c maps to normalized digital omega = 2 atan(c/2)
        wc = 2 * Math.Atan(c / 2.0)

        numRe = 0.0
        numIm = 0.0
        denRe = 0.0
        denIm = 0.0
        ' b(z) = b(0) + b(1) z^-1 + ... with z = exp(jwc) ---> evaluate numerator and denominator
        ' numerator NUM(exp(jwc))
        For k = 0 To UBound(b)
            ang = -wc * k
            numRe = numRe + b(k) * Math.Cos(ang)
            numIm = numIm + b(k) * Math.Sin(ang)
        Next
        ' denominator DEN(exp(jwc))
        For k = 0 To UBound(a)
            ang = -wc * k
            denRe = denRe + a(k) * Math.Cos(ang)
            denIm = denIm + a(k) * Math.Sin(ang)
        Next

        ' magnitudes at wc
        magNum = Math.Sqrt(numRe * numRe + numIm * numIm)
        magDen = Math.Sqrt(denRe * denRe + denIm * denIm)
        If magNum = 0 Then
            Throw New Exception("Center-frequency normalization failed.")
        End If

        ' H(z) = NUM(z) / DEN(z)
        ' make the gain = 1 at the normalized center frequency wc
        gain = magDen / magNum
        For k = 0 To UBound(b)
            b(k) = b(k) * gain
        Next

    End Sub
    ''' <summary>
    ''' Sets coefficients smaller than eps in magnitude to exactly zero, so rounding residue from
    ''' expansion and normalization does not remain as tiny nonzero terms.
    ''' </summary>
    Private Sub CleanTiny(ByRef p() As Double, Optional eps As Double = 1.0E-12)
        Dim k As Integer
        For k = 0 To UBound(p)
            If Math.Abs(p(k)) < eps Then p(k) = 0.0
        Next
    End Sub

End Module
