' Dense linear-algebra routines on zero-based Double arrays: least-squares normal equations,
' matrix inversion and linear solving by full-pivot Gauss-Jordan elimination, Jacobi rotation for
' symmetric eigenproblems, power iteration, inverse iteration over an in-place LU factorization,
' and shifted QR on a Householder-reduced Hessenberg matrix. The functions return an integer
' status: 0 for success, 1 for a singular matrix or no convergence within the iteration limit, and
' 2 for input a method rejects. Results come back through ByRef arrays, and several routines
' overwrite the matrix they are given. EigenJacobi and eigenvaluesQR both order eigenvalues by
' magnitude through QSortIV, which ends with InsSortIV. eigenvector relies on lu_decomp and
' lu_solve, and falls back to MatSolve.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module modMat

    ''' <summary>
    ''' Pairs a sort key with the position it came from, so that after sorting by magnitude the
    ''' original diagonal index, and with it the eigenvector column, can still be found.
    ''' </summary>
    Private Structure IndexValue
        Dim Index As Int32
        Dim Value As Double
    End Structure

    ''' <summary>
    ''' Least-squares fit in which row i of x is one regressor and column p is one observation.
    ''' Forms the normal equations ma = X·Xᵀ and mb = X·y, then solves them by Gauss-Jordan
    ''' elimination with full pivoting. On return mb holds the coefficients and ma the inverse,
    ''' whose diagonal is copied into sii. The caller must size sii to at least n+1 elements,
    ''' because it is not reallocated. On a zero pivot a message box is shown and the routine exits
    ''' with ma and mb partly reduced.
    ''' </summary>
    Public Sub MulReg(ByRef y() As Double, ByRef x(,) As Double, ByRef mb() As Double, ByRef sii() As Double)
        ' m is the last observation index and n the last regressor index; the second dimension of
        ' x must cover 0..m.
        Dim m As Int32 = VB.UBound(y)
        Dim n As Int32 = VB.UBound(x)
        Dim p As Int32
        Dim ma(n, n) As Double
        ' mb is ByRef and is reallocated here, so any array the caller passed is replaced rather
        ' than filled.
        ReDim mb(n)
        Dim i As Int32, j As Int32, k As Int32, t As Double
        ' ma(i,j) is the dot product of regressor rows i and j over all observations, so ma is
        ' symmetric; mb(i) is the dot product of row i with y.
        For i = 0 To n
            For j = 0 To n
                t = 0.0#
                For p = 0 To m
                    t = t + x(i, p) * x(j, p)
                Next
                ma(i, j) = t
            Next
            t = 0.0#
            For p = 0 To m
                t = t + y(p) * x(i, p)
            Next
            mb(i) = t
        Next

        Dim ch As Int32, cl As Int32
        Dim max As Double
        ' b counts how often each column has served as a pivot column. row and col record the
        ' interchange made at each step, so the inverse can be unscrambled at the end.
        Dim row(n) As Int32, col(n) As Int32, b(n) As Int32
        Dim pivot As Double
        Dim work As Double
        For k = 0 To n
            max = 0.0#
            ' Full pivoting scans every row not yet pivoted and every unused column for the
            ' largest magnitude; because the test is >=, a later element wins a tie.
            For i = 0 To n
                If (b(i) <> 1) Then
                    For j = 0 To n
                        If (b(j) = 0 AndAlso System.Math.Abs(ma(i, j)) >= max) Then
                            max = System.Math.Abs(ma(i, j)) : ch = i : cl = j
                        End If
                    Next
                End If
            Next
            b(cl) = b(cl) + 1
            ' Swapping rows ch and cl moves the pivot onto the diagonal at (cl,cl), and the
            ' right-hand side must be swapped with it.
            If (ch <> cl) Then
                For j = 0 To n
                    Call modMain.DSwap(ma(ch, j), ma(cl, j))
                Next
                Call modMain.DSwap(mb(ch), mb(cl))
            End If
            row(k) = ch : col(k) = cl
            ' After full pivoting, a zero pivot means the remaining submatrix is all zero, so the
            ' normal matrix is singular.
            If (ma(cl, cl) = 0.0#) Then
                MsgBox("cannot solve") : Exit Sub
            End If
            ' Setting the pivot entry to 1 before scaling the row leaves 1/pivot in that position,
            ' so the inverse builds up in the same storage as the matrix is reduced.
            pivot = 1.0# / ma(cl, cl) : ma(cl, cl) = 1.0#
            For j = 0 To n
                ma(cl, j) = ma(cl, j) * pivot
            Next
            mb(cl) = mb(cl) * pivot
            For i = 0 To n
                If (i <> cl) Then
                    ' Clearing ma(i,cl) before the subtraction leaves -work/pivot there, which is
                    ' the inverse's entry for this column.
                    work = ma(i, cl) : ma(i, cl) = 0.0#
                    For j = 0 To n
                        ma(i, j) = ma(i, j) - ma(cl, j) * work
                    Next
                    mb(i) = mb(i) - mb(cl) * work
                End If
            Next
        Next

        ' Row swaps made during elimination permute the columns of the inverse, so they are undone
        ' as column swaps in reverse order.
        For k = n To 0 Step -1
            If (row(k) <> col(k)) Then
                For j = 0 To n
                    Call modMain.DSwap(ma(j, row(k)), ma(j, col(k)))
                Next
            End If
        Next

        For i = 0 To n
            sii(i) = ma(i, i)
        Next

    End Sub

    ''' <summary>
    ''' Inverts a square matrix in place using the same full-pivot Gauss-Jordan steps as MulReg,
    ''' without a right-hand side. Returns 0 with ma replaced by its inverse, or 1 on a zero pivot,
    ''' leaving ma partly reduced. Only the upper bound of the first dimension is read, so ma must
    ''' be square.
    ''' </summary>
    Public Function MatInv(ByRef ma(,) As Double) As Int32
        Dim n As Int32 = VB.UBound(ma)
        Dim i As Int32, j As Int32, k As Int32
        Dim max As Double
        Dim row(n) As Int32, col(n) As Int32, b(n) As Int32
        Dim pivot As Double
        Dim work As Double
        Dim ch As Int32, cl As Int32

        ' Example: for diag(2,4), the first step picks 4 at (1,1) and stores 0.25 there. The
        ' second step picks 2 at (0,0) and stores 0.5, giving diag(0.5,0.25) with no swaps.
        For k = 0 To n
            max = 0.0#
            For i = 0 To n
                If (b(i) <> 1) Then
                    For j = 0 To n
                        If (b(j) = 0 AndAlso System.Math.Abs(ma(i, j)) >= max) Then
                            max = System.Math.Abs(ma(i, j)) : ch = i : cl = j
                        End If
                    Next
                End If
            Next
            b(cl) = b(cl) + 1
            If (ch <> cl) Then
                For j = 0 To n
                    Call modMain.DSwap(ma(ch, j), ma(cl, j))
                Next
            End If
            row(k) = ch : col(k) = cl
            If (ma(cl, cl) = 0.0#) Then
                MatInv = 1 : Exit Function
            End If
            pivot = 1.0# / ma(cl, cl) : ma(cl, cl) = 1.0#
            For j = 0 To n
                ma(cl, j) = ma(cl, j) * pivot
            Next
            For i = 0 To n
                If (i <> cl) Then
                    work = ma(i, cl) : ma(i, cl) = 0.0#
                    For j = 0 To n
                        ma(i, j) = ma(i, j) - ma(cl, j) * work
                    Next
                End If
            Next
        Next

        For k = n To 0 Step -1
            If (row(k) <> col(k)) Then
                For j = 0 To n
                    Call modMain.DSwap(ma(j, row(k)), ma(j, col(k)))
                Next
            End If
        Next

        MatInv = 0
    End Function

    ''' <summary>
    ''' Solves a linear system held as an augmented matrix of n+1 rows and n+2 columns. Column 0 is
    ''' the right-hand side and columns 1..n+1 are the coefficients, which is why every coefficient
    ''' index is shifted by one. On success column 0 holds the solution, the coefficient block holds
    ''' its inverse, and 0 is returned; 1 means a zero pivot.
    ''' </summary>
    Public Function MatSolve(ByRef ma(,) As Double) As Int32
        'ma(n-1, n)
        Dim n As Int32 = VB.UBound(ma)
        Dim i As Int32, j As Int32, k As Int32
        Dim max As Double
        Dim row(n) As Int32, col(n) As Int32, b(n) As Int32
        Dim pivot As Double
        Dim work As Double
        Dim ch As Int32, cl As Int32

        For k = 0 To n
            max = 0.0#
            For i = 0 To n
                If (b(i) <> 1) Then
                    For j = 0 To n
                        ' The search reads coefficient column j+1, but cl records the unknown j,
                        ' so the b, row and col bookkeeping matches MatInv.
                        If (b(j) = 0 AndAlso System.Math.Abs(ma(i, j + 1)) >= max) Then
                            max = System.Math.Abs(ma(i, j + 1)) : ch = i : cl = j
                        End If
                    Next
                End If
            Next
            b(cl) = b(cl) + 1
            If (ch <> cl) Then
                ' Swaps and scaling span all n+2 columns, so the right-hand side in column 0 moves
                ' and scales with its row.
                For j = 0 To n + 1
                    Call modMain.DSwap(ma(ch, j), ma(cl, j))
                Next
            End If
            row(k) = ch : col(k) = cl
            If (ma(cl, cl + 1) = 0.0#) Then
                MatSolve = 1 : Exit Function
            End If
            pivot = 1.0# / ma(cl, cl + 1) : ma(cl, cl + 1) = 1.0#
            For j = 0 To n + 1
                ma(cl, j) = ma(cl, j) * pivot
            Next
            For i = 0 To n
                If (i <> cl) Then
                    work = ma(i, cl + 1) : ma(i, cl + 1) = 0.0#
                    For j = 0 To n + 1
                        ma(i, j) = ma(i, j) - ma(cl, j) * work
                    Next
                End If
            Next
        Next

        ' Only the coefficient block is unscrambled. Column 0 needs no change, because after the
        ' row swaps its entry in row i already belongs to unknown i.
        For k = n To 0 Step -1
            If (row(k) <> col(k)) Then
                For j = 0 To n
                    Call modMain.DSwap(ma(j, row(k) + 1), ma(j, col(k) + 1))
                Next
            End If
        Next

        MatSolve = 0
    End Function

    ''' <summary>
    ''' Jacobi eigen-decomposition of a symmetric matrix: each pass zeroes the largest off-diagonal
    ''' element with a plane rotation and accumulates the rotations in itb. Returns 2 if ma is not
    ''' exactly symmetric, and 1 without touching mb if nLoop+1 rotations do not converge. On
    ''' success it returns 0 with mb sized n+1 by n+2. Column 0 of mb holds the eigenvalues by
    ''' decreasing magnitude, and column k+1 holds the eigenvector for row k.
    ''' </summary>
    Public Function EigenJacobi(ByRef ma(,) As Double, ByRef mb(,) As Double, ByVal eps As Double, ByVal nLoop As Int32) As Int32

        Dim i As Int32, ib As Int32, ip As Int32, iq As Int32, it As Int32
        Dim n As Int32 = VB.UBound(ma)
        Dim j As Int32
        Dim Axx As Double, Axy As Double, Ayy As Double, Theta As Double
        Dim tmax As Double, tan As Double, cos As Double, sin As Double
        Dim ita(,) As Double, itb(,) As Double, itc(,) As Double, itd(,) As Double

        '対称行列であることを調査する
        For i = 0 To n - 1
            ' The comparison is exact, so any rounding difference between mirrored elements is
            ' rejected.
            For j = i + 1 To n
                If (ma(i, j) <> ma(j, i)) Then
                    EigenJacobi = 2 : Exit Function
                End If
            Next
        Next

        ReDim ita(n, n) : ReDim itb(n, n) : ReDim itc(n, n) : ReDim itd(n, n)
        ' Array assignment shares the reference, so the ReDim of ita is discarded. ma still stays
        ' unchanged, because ita is only read until it is replaced by a clone of itc.
        ita = ma
        ' itb starts as the identity and becomes the product of all rotations; its columns are the
        ' eigenvectors.
        For i = 0 To n
            itb(i, i) = 1.0#
        Next

        it = 0
        Do
            tmax = 0.0#
            For ib = 0 To n
                For j = 0 To n
                    If (ib <> j AndAlso System.Math.Abs(ita(ib, j)) > tmax) Then
                        tmax = System.Math.Abs(ita(ib, j)) : ip = ib : iq = j
                    End If
                Next
            Next

            '最大値 max < epsになったら終了（収束）
            If (tmax < eps) Then
                ' At convergence the diagonal of ita holds the eigenvalues. Indices are sorted by
                ' ascending magnitude and filled from the last row upward, so row 0 gets the
                ' largest. The eigenvector in column it of itb lands one column to the right of
                ' its eigenvalue's row.
                Dim x(n) As IndexValue
                For i = 0 To n
                    x(i).Index = i : x(i).Value = System.Math.Abs(ita(i, i))
                Next
                Call QSortIV(x, n + 1)
                mb = New Double(n, n + 1) {}
                For j = 0 To n
                    it = x(j).Index
                    mb(n - j, 0) = ita(it, it)
                    For i = 0 To n
                        mb(i, 1 + n - j) = itb(i, it)
                    Next
                Next
                EigenJacobi = 0 : Exit Function
            End If

            ' Here tan holds |cos 2φ| = |Theta|/sqrt(Axy²+Theta²), and sin = sqrt((1-cos 2φ)/2).
            ' Example: Axx=Ayy=2 and Axy=1 give Theta=0, tan=0 and sin=cos=0.7071, so the new
            ' diagonal is 2·0.5+2·0.5-2·0.5 = 1 and 2·0.5+2·0.5+2·0.5 = 3.
            Axx = ita(ip, ip) : Ayy = ita(iq, iq) : Axy = ita(ip, iq)
            Theta = 0.5 * (Axx - Ayy)
            tan = System.Math.Abs(Theta) / System.Math.Sqrt(Axy * Axy + Theta * Theta)
            sin = System.Math.Sqrt(0.5 * (1.0 - tan))
            ' The new off-diagonal term is 2·Theta·sin·cos + Axy·(cos²-sin²). Flipping sin when
            ' Axy·Theta > 0 makes the two parts cancel instead of adding.
            If (Axy * Theta > 0.0#) Then sin = -sin

            cos = System.Math.Sqrt(1.0 - sin * sin)

            ' itc is ita after the two-sided rotation. Only rows and columns ip and iq change, and
            ' the (ip,iq) and (iq,ip) entries are set to exactly zero rather than computed.
            For i = 0 To n
                If (i = ip) Then
                    For j = 0 To n
                        If (j = ip) Then
                            itc(i, j) = Axx * cos * cos + Ayy * sin * sin
                            itc(i, j) = itc(i, j) - 2.0# * Axy * sin * cos
                        ElseIf (j = iq) Then
                            itc(i, j) = 0.0#
                        Else
                            itc(i, j) = ita(ip, j) * cos - ita(iq, j) * sin
                        End If
                    Next
                ElseIf (i = iq) Then
                    For j = 0 To n
                        If (j = iq) Then
                            itc(i, j) = Axx * sin * sin + Ayy * cos * cos
                            itc(i, j) = itc(i, j) + 2.0# * Axy * sin * cos
                        ElseIf (j = ip) Then
                            itc(i, j) = 0.0#
                        Else
                            itc(i, j) = ita(iq, j) * cos + ita(ip, j) * sin
                        End If
                    Next
                Else
                    For j = 0 To n
                        If (j = ip) Then
                            itc(i, j) = ita(i, ip) * cos - ita(i, iq) * sin
                        ElseIf (j = iq) Then
                            itc(i, j) = ita(i, iq) * cos + ita(i, ip) * sin
                        Else
                            itc(i, j) = ita(i, j)
                        End If
                    Next
                End If
            Next

            ' Right-multiplies the accumulated rotations by this one, which changes only columns
            ' ip and iq.
            For i = 0 To n
                For j = 0 To n
                    If (j = ip) Then
                        itd(i, ip) = itb(i, ip) * cos - itb(i, iq) * sin
                    ElseIf (j = iq) Then
                        itd(i, iq) = itb(i, iq) * cos + itb(i, ip) * sin
                    Else
                        itd(i, j) = itb(i, j)
                    End If
                Next
            Next
            ' Cloning keeps ita and itb separate from itc and itd. The next pass overwrites itc
            ' while reading ita, so shared references would corrupt the rotation.
            ita = CType(itc.Clone(), Double(,)) : itb = CType(itd.Clone(), Double(,))
            it = it + 1

        Loop While (it <= nLoop)

        ' Not converged within nLoop+1 rotations; mb is left as the caller passed it.
        EigenJacobi = 1

    End Function

    ''' <summary>
    ''' Sorts a(0..n-1) by ascending Value in place; an array passed ByVal still shares its elements
    ''' with the caller. This is a non-recursive quicksort that pushes the larger side on a 33-entry
    ''' stack and continues with the smaller, keeping the stack depth logarithmic. Pieces of about a
    ''' dozen elements or fewer are left for the closing InsSortIV pass.
    ''' </summary>
    Private Sub QSortIV(ByVal a() As IndexValue, ByVal n As Int32)
        Dim p As Int32, l As Int32, r As Int32, b As Int32
        Dim lStack(32) As Int32, rStack(32) As Int32, stackPointer As Int32
        Dim pivot As Double, t As IndexValue

        r = n - 1
        Do
            If ((r - l) <= 10) Then
                If (stackPointer = 0) Then Exit Do
                stackPointer = stackPointer - 1 : l = lStack(stackPointer) : r = rStack(stackPointer)
            End If

            pivot = a(modMain.CInt2((l + r) / 2.0#)).Value : p = l : b = r

            Do
                ' p stops at the first element not below the pivot and b at the first not above
                ' it. Out-of-place pairs are swapped until the indices cross.
                Do While (a(p).Value < pivot)
                    p = p + 1
                Loop
                Do While (pivot < a(b).Value)
                    b = b - 1
                Loop
                If (p >= b) Then Exit Do
                t = a(p) : a(p) = a(b) : a(b) = t
                p = p + 1 : b = b - 1
            Loop While (True)

            ' After crossing, l..p-1 and b+1..r still need sorting.
            If ((p - l) > (r - b)) Then
                If ((p - l) > 10) Then
                    lStack(stackPointer) = l : rStack(stackPointer) = p - 1 : stackPointer = stackPointer + 1
                End If
                l = b + 1
            Else
                If ((r - b) > 10) Then
                    lStack(stackPointer) = b + 1 : rStack(stackPointer) = r : stackPointer = stackPointer + 1
                End If
                r = p - 1
            End If

        Loop While (True)

        Call modMat.InsSortIV(a, n)

    End Sub

    ''' <summary>
    ''' Straight insertion sort, stable because an equal value stops the shift. It is cheap here
    ''' because QSortIV leaves only short unsorted runs.
    ''' </summary>
    Private Sub InsSortIV(ByVal a() As IndexValue, ByVal n As Int32)
        Dim t As IndexValue
        Dim i As Int32, j As Int32

        For i = 0 To n - 1
            t = a(i) : j = i - 1

            Do While (j >= 0)
                If (a(j).Value <= t.Value) Then Exit Do
                a(j + 1) = a(j) : j = j - 1
            Loop

            a(j + 1) = t
        Next
    End Sub

    ''' <summary>
    ''' Finds the largest-magnitude eigenvalue. A 2x2 is solved from λ² + eλ + d = 0, with e =
    ''' -trace and d = determinant, returning the larger-magnitude real root or 2 if the roots are
    ''' complex. Larger matrices use power iteration: b becomes n×1 holding the unit vector if nFlag
    ''' is nonzero, otherwise 1×1 holding the eigenvalue. Success returns the default 0.
    ''' </summary>
    Public Function eigenvaluesPower(ByRef a(,) As Double, ByRef b(,) As Double, ByVal eps As Double, ByVal nLoop As Int32, ByVal nFlag As Int32) As Int32

        ' n is the row count, not the upper bound as in the Gauss-Jordan routines.
        Dim n As Int32 = VB.UBound(a) + 1
        Dim i As Int32, j As Int32, it As Int32
        Dim b1 As Double, b2 As Double, alpha As Double, alpha_old As Double, x As Double, xx As Double, d As Double, e As Double

        If (n = 2) Then
            e = -(a(0, 0) + a(1, 1))
            d = a(0, 0) * a(1, 1) - a(0, 1) * a(1, 0)
            xx = e * e - 4.0# * d
            If (xx >= 0.0#) Then
                ReDim b(0, 0)
                ' Example: [[2,1],[1,2]] gives e=-4, d=3 and xx=4, so the roots are 1 and 3 and
                ' b(0,0)=3.
                b1 = -e - System.Math.Sqrt(xx) : b1 = b1 / 2.0#
                b2 = -e + System.Math.Sqrt(xx) : b2 = b2 / 2.0#
                If (System.Math.Abs(b1) > System.Math.Abs(b2)) Then
                    b(0, 0) = b1
                Else
                    b(0, 0) = b2
                End If
            Else
                eigenvaluesPower = 2 : Exit Function
            End If
        Else

            Dim u(n - 1) As Double, s(n - 1) As Double

            ' The start vector has u_i proportional to i; for n=3 the norm is sqrt(14)=3.742,
            ' giving u=(0.267, 0.535, 0.802).
            x = 0.0#
            For i = 1 To n
                x = x + i * i
            Next
            x = System.Math.Sqrt(x)
            For i = 1 To n
                u(i - 1) = i / x
            Next

            alpha_old = 0.0#
            Do

                For i = 0 To n - 1
                    x = 0.0#
                    For j = 0 To n - 1
                        x = x + a(i, j) * u(j)
                    Next
                    s(i) = x
                Next

                xx = 0.0#
                x = 0.0#
                For i = 0 To n - 1
                    xx = xx + s(i) * s(i)
                    x = x + s(i) * u(i)
                Next

                ' With u of unit length, s = A·u and alpha = (s·s)/(s·u). If u is an eigenvector
                ' with eigenvalue λ, then alpha = λ²/λ = λ.
                alpha = xx / x
                If (System.Math.Abs(alpha_old - alpha) < eps) Then
                    ' nFlag is an integer tested as a Boolean, which Option Strict Off permits, so
                    ' any nonzero value returns the vector. That vector is u from before this
                    ' step's renormalisation.
                    If (nFlag) Then
                        ReDim b(n - 1, 0)
                        For i = 0 To n - 1
                            b(i, 0) = u(i)
                        Next
                    Else
                        ReDim b(0, 0) : b(0, 0) = alpha
                    End If
                    Exit Function
                End If

                alpha_old = alpha
                ' Scaling s to unit length keeps the iterate from growing or shrinking without
                ' bound.
                xx = System.Math.Sqrt(xx)
                For i = 0 To n - 1
                    u(i) = s(i) / xx
                Next

                it = it + 1
            Loop While (it <= nLoop)

            ' No convergence after nLoop+1 steps; b is not reassigned.
            eigenvaluesPower = 1
        End If

    End Function

    ''' <summary>
    ''' Finds the eigenvector for a known eigenvalue lambda by subtracting lambda from the caller's
    ''' diagonal and running inverse iteration: solve (A-λI)c = b, then normalise. If the LU
    ''' factorization reports a singular matrix, it instead fixes b(0)=1, gathers n-1 mutually
    ''' non-proportional rows of A-λI, and solves them with MatSolve. Returns 0 with a unit vector
    ''' in b, or 1.
    ''' </summary>
    Public Function eigenvector(ByRef a(,) As Double, ByVal lambda As Double, ByRef b() As Double, ByVal eps As Double, ByVal nLoop As Int32) As Int32

        Dim n As Int32 = VB.UBound(a) + 1
        Dim i As Int32, j As Int32, k As Int32, l As Int32, m As Int32, ip As Int32
        Dim xx As Double, x As Double, xp As Double

        ReDim b(n - 1)
        Dim c(n - 1) As Double

        ' b(0)=1 is the start vector for inverse iteration. In the fallback it is also the fixed
        ' first component, which stays 1.
        b(0) = 1.0#

        For i = 0 To n - 1
            a(i, i) = a(i, i) - lambda
        Next

        Dim ip_(n - 1) As Integer
        ' The copy is taken before lu_decomp because the factorization overwrites a, even when it
        ' stops on a zero pivot, and the fallback needs the unfactored A-λI.
        Dim a0(,) As Double = CType(a.Clone(), Double(,))
        If (lu_decomp(a, ip_, n) = 0) Then
            Do
                lu_solve(a, b, ip_, n, c)

                xx = 0.0#
                x = 0.0#
                For i = 0 To n - 1
                    xx = xx + c(i) * b(i)
                    x = x + c(i) * c(i)
                Next

                xp = System.Math.Sqrt(x)
                For i = 0 To n - 1
                    b(i) = c(i) / xp
                Next

                ' b had unit length, so xx²/x = (c·b)²/|c|² is the squared cosine between the old
                ' and new directions, which approaches 1 once the direction stops changing.
                If (System.Math.Abs(1.0# - xx * xx / x) < eps) Then
                    Exit Function
                End If
                l = l + 1
            Loop While (l <= nLoop)
        Else
            ' w is the augmented system for MatSolve: n-1 rows, with column 0 as the right-hand
            ' side and columns 1..n-1 as the coefficients of b(1)..b(n-1).
            Dim w(n - 2, n - 1) As Double
            Dim v(n - 1) As Double
            m = 0

            ' After this loop, j equals n only when columns 1..n-1 of row i are all zero; such a
            ' row says nothing about b(1..n-1) and is skipped.
            For i = 0 To n - 1
                For j = 1 To n - 1
                    If (a0(i, j) <> 0.0#) Then Exit For
                Next

                If (j < n) Then
                    ' With b(0)=1, row i reads a(i,0) + Σ a(i,k)·b(k) = 0, so -a(i,0) goes to the
                    ' right-hand side.
                    v(0) = -a0(i, 0)
                    For k = 1 To n - 1
                        v(k) = a0(i, k)
                    Next

                    xx = 0.0#

                    ' The largest-magnitude component v(ip) is the reference for the
                    ' proportionality test against each stored row.
                    For k = 0 To n - 1
                        xp = System.Math.Abs(v(k))
                        If (xp > xx) Then xx = xp : ip = k
                    Next

                    xx = v(ip)

                    ' A row is a duplicate only if every component of v times w(l,ip)/v(ip) equals
                    ' w(l,k) exactly. l ends equal to m only when no stored row matched.
                    For l = 0 To m - 1
                        xp = w(l, ip) / xx
                        For k = 0 To n - 1
                            If (v(k) * xp <> w(l, k)) Then Exit For
                        Next
                        If (k = n) Then Exit For
                    Next

                    If (l = m) Then
                        For k = 0 To n - 1
                            w(m, k) = v(k)
                        Next
                        m = m + 1
                        ' Collection stops at n-1 rows; with fewer, the system cannot be formed
                        ' and 1 is returned.
                        If (m = n - 1) Then Exit For
                    End If

                End If
            Next

            If (m = n - 1) Then
                ' The solution comes from column 0 of w, while b(0) is still 1. The whole vector
                ' is divided by sqrt(1 + Σ b(k)²) to reach unit length.
                If (MatSolve(w) <> 0) Then eigenvector = 1 : Exit Function
                xx = 1.0#

                For k = 1 To n - 1
                    b(k) = w(k - 1, 0)
                    xx = xx + b(k) * b(k)
                Next

                xx = System.Math.Sqrt(xx)

                For k = 0 To n - 1
                    b(k) = b(k) / xx
                Next

                Exit Function
            End If
        End If

        eigenvector = 1

    End Function

    ''' <summary>
    ''' In-place LU factorization with scaled partial pivoting. Rows never move; ip(i) names the
    ''' physical row acting as logical row i, and unit-diagonal L multipliers sit below the pivots
    ''' with U above. Returns 1 if a row is all zero or a pivot is zero, possibly leaving a partly
    ''' factored, and 0 otherwise.
    ''' </summary>
    Private Function lu_decomp(ByRef a(,) As Double, ByRef ip() As Integer, ByVal n As Integer) As Integer

        Dim i As Integer, k As Integer, ip_k As Integer, j As Integer, max As Double, size As Double
        Dim kp, dum As Double


        Dim vv(n - 1) As Double

        lu_decomp = 0

        Dim io As Integer


        For i = 0 To n - 1
            ip(i) = i
            max = 0.0#

            For j = 0 To n - 1
                size = Math.Abs(a(i, j))
                If (size > max) Then max = size
            Next
            If (max = 0.0#) Then
                lu_decomp = 1 : Exit Function
            End If
            ' vv(i) is 1 over the largest magnitude in row i, so each pivot candidate is judged
            ' relative to its own row's scale.
            vv(i) = 1.0# / max
        Next
        dum = 1.0#

        For k = 0 To n - 1
            ' Starting max at -1 guarantees j is set even if every candidate is zero; the zero
            ' pivot is then caught below.
            max = -1.0#

            For i = k To n - 1

                ip_k = ip(i)
                size = Math.Abs(a(ip_k, k)) * vv(ip_k)

                If (size > max) Then
                    max = size : j = i
                End If

            Next

            ' Only the entries of ip are swapped; the storage of a keeps its original row order.
            ip_k = ip(j)
            If (j <> k) Then
                ip(j) = ip(k) : ip(k) = ip_k : dum = -dum
            End If

            max = a(ip_k, k)
            dum = dum * max
            If (max = 0.0#) Then lu_decomp = 1 : Exit For
            For i = k + 1 To n - 1
                io = ip(i)
                ' kp is the multiplier, stored in column k of row io as the L entry; the rest of
                ' the row becomes U after the subtraction.
                kp = a(io, k) / max
                a(io, k) = kp
                For j = k + 1 To n - 1
                    a(io, j) = a(io, j) - kp * a(ip_k, j)
                Next
            Next
        Next
    End Function

    ''' <summary>
    ''' Solves L·U·X = P·b with the factors and ip produced by lu_decomp. Forward substitution reads
    ''' b in pivot order through ip and uses L's implicit unit diagonal; back substitution divides
    ''' by U's diagonal. b is only read, and X must already have n elements.
    ''' </summary>
    Private Function lu_solve(ByRef a(,) As Double, ByRef b() As Double, ByRef ip() As Integer, ByVal n As Integer, ByRef X() As Double) As Integer

        Dim i As Integer, j As Integer, ip_i As Integer, akk As Double

        For i = 0 To n - 1
            ip_i = ip(i)
            akk = b(ip_i)
            For j = 0 To i - 1
                akk = akk - a(ip_i, j) * X(j)
            Next
            X(i) = akk
        Next

        For i = n - 1 To 0 Step -1
            akk = X(i)
            ip_i = ip(i)
            For j = i + 1 To n - 1
                akk = akk - a(ip_i, j) * X(j)
            Next
            X(i) = akk / a(ip_i, i)
        Next

    End Function

    ''' <summary>
    ''' Computes the eigenvalues of a general real matrix. A 2x2 is solved from its characteristic
    ''' polynomial, returning 2 if the roots are complex. Larger matrices are reduced in place to
    ''' Hessenberg form, then shifted QR steps run on the leading ib×ib block, shrinking ib whenever
    ''' its last subdiagonal entry falls below eps. Once one row remains, the diagonal values go to
    ''' b (n×1) by decreasing magnitude. 1 means more than nLoop+1 passes were needed.
    ''' </summary>
    Public Function eigenvaluesQR(ByRef a(,) As Double, ByRef b(,) As Double, ByVal eps As Double, ByVal nLoop As Int32) As Int32

        Dim n As Int32 = VB.UBound(a) + 1
        Dim i As Int32, ib As Int32, it As Int32, j As Int32, idx As Int32

        If (n = 2) Then
            Dim e As Double, d As Double, xx As Double
            e = -(a(0, 0) + a(1, 1))
            d = a(0, 0) * a(1, 1) - a(0, 1) * a(1, 0)
            xx = e * e - 4.0# * d
            If (xx >= 0.0#) Then
                ReDim b(1, 0)
                ' Here b(0,0) is the smaller root by value and b(1,0) the larger, unlike the
                ' magnitude ordering of the general case.
                b(0, 0) = (-e - System.Math.Sqrt(xx)) / 2.0#
                b(1, 0) = (-e + System.Math.Sqrt(xx)) / 2.0#
            Else
                eigenvaluesQR = 2 : Exit Function
            End If
        Else
            Call hessenberg(a, n)
            Dim cosn(n - 1) As Double, sinn(n - 1) As Double
            Dim shift As Double, d As Double, t As Double, w As Double, nrm As Double

            ' ib is the size of the leading block still being iterated.
            ib = n
            Do

                ' Deflation takes the last active diagonal entry as converged once the subdiagonal
                ' entry next to it is negligible; each such pass still counts toward nLoop.
                If (System.Math.Abs(a(ib - 1, ib - 2)) < eps) Then
                    ib = ib - 1
                    If (ib < 2) Then
                        Dim x(n - 1) As IndexValue
                        For i = 0 To n - 1
                            x(i).Index = i : x(i).Value = System.Math.Abs(a(i, i))
                        Next
                        Call QSortIV(x, n)
                        ReDim b(n - 1, 0)
                        For j = 0 To n - 1
                            idx = x(j).Index
                            b(n - 1 - j, 0) = a(idx, idx)
                        Next
                        Exit Function
                    End If
                Else
                    ' QR runs on A - shift·I, with the shift taken from the last active diagonal
                    ' entry, and the shift is added back afterwards; this speeds convergence of
                    ' the bottom entry.
                    shift = a(ib - 1, ib - 1)

                    For i = 0 To ib - 1
                        a(i, i) = a(i, i) - shift
                    Next

                    ' Givens rotations zero each subdiagonal entry in turn. With t as the diagonal
                    ' and w as the subdiagonal, row i+1 becomes -cosn·row i + sinn·row i+1, so its
                    ' (i+1,i) entry is -w·t/nrm + t·w/nrm = 0. Columns left of i are already zero
                    ' and are skipped.
                    For i = 0 To ib - 2
                        t = a(i, i)
                        w = a(i + 1, i)
                        nrm = System.Math.Sqrt(t * t + w * w)
                        If (nrm = 0.0#) Then
                            cosn(i) = 0.0#
                            sinn(i) = 0.0#
                        Else
                            cosn(i) = w / nrm
                            sinn(i) = t / nrm
                        End If
                        For j = i To ib - 1
                            d = a(i, j)
                            t = a(i + 1, j)
                            a(i, j) = sinn(i) * d + cosn(i) * t
                            a(i + 1, j) = -cosn(i) * d + sinn(i) * t
                        Next
                    Next

                    ' The same rotations applied from the right form R·Q, completing the
                    ' similarity transform. Rows past i+1 are skipped because Hessenberg structure
                    ' leaves them zero in columns i and i+1.
                    For i = 0 To ib - 2
                        For j = 0 To i + 1
                            d = a(j, i)
                            t = a(j, i + 1)
                            a(j, i) = sinn(i) * d + cosn(i) * t
                            a(j, i + 1) = -cosn(i) * d + sinn(i) * t
                        Next
                    Next

                    For i = 0 To ib - 1
                        a(i, i) = a(i, i) + shift
                    Next
                End If

                it = it + 1
            Loop While (it <= nLoop)

            eigenvaluesQR = 1 : Exit Function

        End If

    End Function

    ''' <summary>
    ''' Householder reduction of a to upper Hessenberg form in place. For each column i-1 it zeroes
    ''' the entries below row i with H = I - 2wwᵀ, applied as H·A·H, so the eigenvalues are
    ''' unchanged.
    ''' </summary>
    Private Sub hessenberg(ByRef a(,) As Double, ByVal n As Int32)
        Dim i As Int32, j As Int32, k As Int32
        Dim x As Double, c As Double, s As Double, t As Double
        For i = 1 To n - 2

            ' w, u and v are declared inside the loop, so each pass gets fresh zeroed arrays. w
            ' must be zero above row i, and u and v are accumulated with +=.
            Dim w(n - 1) As Double
            For j = i To n - 1
                w(j) = a(j, i - 1)
            Next
            x = 0.0#
            For j = i + 1 To n - 1
                x = x + w(j) * w(j)
            Next
            ' If every entry below row i is already zero, the column needs no reflection.
            If (x <> 0.0#) Then
                s = System.Math.Sqrt(x + w(i) * w(i))
                ' s takes the sign opposite to w(i), so w(i) - s adds magnitudes instead of
                ' cancelling. Example: entries (3,4) give s=-5, w=(8,4) and c=8.944, so w=(0.894,
                ' 0.447), and the reflection maps (3,4) to (-5,0).
                If (w(i) > 0.0#) Then s = -s
                w(i) = w(i) - s
                c = System.Math.Sqrt(x + w(i) * w(i))
                For j = i To n - 1
                    w(j) = w(j) / c
                Next

                Dim u(n - 1) As Double, v(n - 1) As Double

                ' u = A·w and v = Aᵀ·w, because w is zero above row i. The next loop forms t =
                ' wᵀ·A·w.
                For j = 0 To n - 1
                    For k = i To n - 1
                        u(j) = u(j) + a(j, k) * w(k)
                        v(j) = v(j) + a(k, j) * w(k)
                    Next
                Next

                t = 0.0#
                For j = 0 To n - 1
                    t = t + w(j) * v(j)
                Next

                ' Subtracting t·w from both makes the update below equal H·A·H = A - 2w(Aᵀw)ᵀ -
                ' 2(Aw)wᵀ + 4t·wwᵀ in a single pass.
                For j = 0 To n - 1
                    u(j) = u(j) - t * w(j)
                    v(j) = v(j) - t * w(j)
                Next

                For j = 0 To n - 1
                    For k = 0 To n - 1
                        a(j, k) = a(j, k) - 2.0# * w(j) * v(k) - 2.0# * u(j) * w(k)
                    Next
                Next
            End If
        Next
    End Sub

End Module
