' Provides a radix-2 complex FFT on Double arrays, plus helpers that prepare a sample series for
' it: mean or linear-trend removal and Hann or Blackman-Harris windows. initfftdbl must be called
' first. It stores the exponent np and the twiddle tables that fftdbl reads, so the transform
' length stays 2^np until it is called again. Every routine changes the caller's arrays in place.
Option Strict On
Option Explicit On

Module fft_ifft
    Private w1() As Single, w2() As Single
    Private w1d() As Double, w2d() As Double
    Private np As Integer

    Public Enum FftFlagConstants
        FLAG_FFT = 1
        FLAG_IFFT = -1
    End Enum

    Public Sub initfftdbl(ByVal np0 As Integer)
        'サンプル数np0=2^
        Dim theta As Double
        Dim dtheta As Double
        Dim i As Integer
        Dim NDATA As Integer

        ' 8*Atan(1) is 2π. For np0 = 3, N = 8 and each table gets 5 entries: the cosine and the
        ' negated sine of 2πi/8 for i = 0 to 4.
        theta = 8 * Math.Atan(1)
        np = np0
        NDATA = CInt2(2 ^ np)
        ReDim w1d(CInt2(NDATA / 2))
        ReDim w2d(CInt2(NDATA / 2))
        For i = 0 To CInt2(NDATA / 2)
            dtheta = theta * i / NDATA
            w1d(i) = Math.Cos(dtheta)
            w2d(i) = -Math.Sin(dtheta)
        Next i
    End Sub

    Public Sub fftdbl(ByVal f1() As Double, ByVal f2() As Double, _
        Optional ByVal flag As FftFlagConstants = FftFlagConstants.FLAG_FFT)

        ' Any flag other than FLAG_FFT is treated as the inverse.
        If flag <> FftFlagConstants.FLAG_FFT Then flag = FftFlagConstants.FLAG_IFFT

        Dim N As Integer
        N = CInt2(2 ^ np)

        'FFT
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim M As Integer
        Dim wr, wi As Double
        Dim treal, timag As Double
        Dim temp As Double

        M = CInt2(N / 2)
        ' Bit-reversal reordering: j tracks the bit-reversed counterpart of i, and each pair is
        ' swapped once, when i < j. For N = 8, element 1 swaps with 4 and element 3 with 6.
        j = 0
        For i = 0 To N - 2
            If i < j Then
                temp = f1(i) : f1(i) = f1(j) : f1(j) = temp
                temp = f2(i) : f2(i) = f2(j) : f2(j) = temp
            End If
            k = M
            Do While k <= j
                j = j - k
                k = k \ 2
            Loop
            j = j + k
        Next i

        Dim LE As Integer
        Dim LE2 As Integer
        Dim lip As Integer
        Dim ip As Integer
        LE = 1
        For lip = 1 To np
            LE2 = LE
            LE = LE + LE
            For j = 0 To LE2 - 1
                ' The twiddle index j*N/LE stays within 0 to N/2. Multiplying the sine by flag
                ' conjugates the factor, giving e^(-iθ) forward and e^(+iθ) inverse.
                wr = w1d(CInt2(j * (N / LE)))
                wi = w2d(CInt2(j * (N / LE))) * flag
                For i = j To N - 1 Step LE
                    ip = i + LE2
                    treal = f1(ip) * wr - f2(ip) * wi
                    timag = f1(ip) * wi + f2(ip) * wr
                    f1(ip) = f1(i) - treal
                    f2(ip) = f2(i) - timag
                    f1(i) = f1(i) + treal
                    f2(i) = f2(i) + timag
                Next i
            Next j
        Next lip

        ' Only the forward transform divides by N, so an inverse applied to a forward result
        ' returns the original data.
        If flag = FftFlagConstants.FLAG_FFT Then
            For i = 0 To N - 1
                f1(i) = f1(i) / N
                f2(i) = f2(i) / N
            Next i
        End If

    End Sub

    Public Sub detrenddbl(ByVal y() As Double, ByVal n As Integer)
        '直線傾向の除去
        Dim i As Integer
        Dim sumx As Double, sumy As Double
        Dim varx As Double, covr As Double, slop As Double, intc As Double
        For i = 0 To n - 1
            sumx = sumx + i
            sumy = sumy + y(i)
        Next i
        ' Fits a least-squares line over index i and subtracts it. For example, y = 1, 3, 5 gives
        ' slope 2 and intercept 1, leaving all zeros.
        sumx = sumx / n
        sumy = sumy / n
        For i = 0 To n - 1
            varx = varx + (i - sumx) * (i - sumx)
            covr = covr + (i - sumx) * (y(i) - sumy)
        Next i
        slop = covr / varx
        intc = sumy - slop * sumx
        For i = 0 To n - 1
            y(i) -= slop * i + intc
        Next i
    End Sub

    Public Sub demeandbl(ByVal y() As Double, ByVal n As Integer)
        '平均値の除去
        Dim i As Integer
        Dim sumy As Double
        For i = 0 To n - 1
            sumy = sumy + y(i)
        Next i
        ' The mean of the first n elements is subtracted from each of them.
        sumy = sumy / n
        For i = 0 To n - 1
            y(i) -= sumy
        Next i
    End Sub

    Public Sub whanningdbl(ByVal y() As Double, ByVal n As Integer)
        'ハニング窓
        Dim i As Integer
        Dim theta As Double
        theta = 8 * Math.Atan(1)
        For i = 0 To n - 1
            ' Periodic Hann weights: the first sample gets 0 and the peak of 1 falls at i = n/2.
            ' With n = 4 the weights are 0, 0.5, 1, 0.5.
            y(i) = y(i) * (0.5 * (1 - Math.Cos(i * theta / n)))
        Next i
    End Sub

    Public Sub bharrisdbl(ByVal y() As Double, ByVal n As Integer)
        'ブラックマン-ハリス窓
        Dim i As Integer
        Dim theta As Double
        Dim _theta As Double
        theta = 8 * Math.Atan(1)
        For i = 0 To n - 1
            ' Four-term Blackman-Harris weights. At i = 0 the terms sum to 0.00006, rising to 1 at
            ' i = n/2.
            _theta = theta * i / n
            y(i) = y(i) * (0.35875 _
             - 0.48829 * Math.Cos(_theta) _
             + 0.14128 * Math.Cos(2 * _theta) _
             - 0.01168 * Math.Cos(3 * _theta))
        Next i
    End Sub

End Module
