''' <summary>
''' Holds a windowed weighted-sum filter and small dense matrix helpers. SGFiltered replaces each
''' sample with the weighted sum of its neighbours, taking the weights from one row of a coefficient
''' table that is supplied by the caller. All the matrix routines treat arrays as 1-based: sizes
''' come from UBound, and row and column 0 are allocated but never read or written.
''' </summary>
Module modSGolay
    ''' <summary>
    ''' sg is indexed (1 + nDeriv, position), where position runs from 1 to the window width. Near
    ''' the ends the window index is clamped, so missing neighbours repeat the first or last sample.
    ''' With nPoints 5, output 0 uses y_in(0), y_in(0), y_in(0), y_in(1), y_in(2) against sg columns
    ''' 1 to 5.
    ''' </summary>
    Public Function SGFiltered(ByRef y_in() As Double, sg(,) As Double, _
        ByVal nPoints As Integer, ByVal nDeriv As Integer) As Double()

        Dim nMax As Integer = UBound(y_in)
        Dim y_out(nMax) As Double
        Dim i, j, j_act As Integer
        ' Half-width of the window: 5 gives 2 and an even 4 also gives 2, so the window always
        ' spans 2×nfh+1 samples.
        Dim nfh As Integer = CInt2(Int(nPoints / 2.0#))
        Dim nfh1 As Integer = 1 + nfh
        Dim nd1 As Integer = 1 + nDeriv
        Dim sum As Double
        For i = 0 To nMax
            sum = 0
            For j = -nfh To nfh
                j_act = i + j
                If j_act < 0 Then
                    j_act = 0
                ElseIf j_act > nMax Then
                    j_act = nMax
                End If
                ' nfh1 + j maps offsets -nfh..nfh to columns 1..2·nfh+1.
                sum = sum + y_in(j_act) * sg(nd1, nfh1 + j)
            Next
            y_out(i) = sum
        Next

        Return y_out
    End Function

    Private Function MatTrp(ByVal m(,) As Double) As Double(,)
        Dim i, j As Integer
        Dim nRow As Integer = UBound(m, 1)
        Dim nCol As Integer = UBound(m, 2)
        ' Result is sized with the bounds swapped; index 0 stays 0.
        Dim mrtn(nCol, nRow) As Double
        For i = 1 To nRow
            For j = 1 To nCol
                mrtn(j, i) = m(i, j)
            Next
        Next
        Return mrtn
    End Function

    Private Function MatMul(m1(,) As Double, m2(,) As Double) As Double(,)
        Dim i, j, k As Integer
        Dim nRow1 As Integer = UBound(m1, 1)
        Dim nCol1 As Integer = UBound(m1, 2)
        ' Returns Nothing when the inner dimensions differ.
        If UBound(m2, 1) <> nCol1 Then Return Nothing
        Dim nCol2 As Integer = UBound(m2, 2)
        Dim mrtn(nRow1, nCol2) As Double
        For i = 1 To nRow1
            For j = 1 To nCol2
                For k = 1 To nCol1
                    mrtn(i, j) += m1(i, k) * m2(k, j)
                Next
            Next
        Next
        Return mrtn
    End Function

    ''' <summary>
    ''' Cells are formatted to three decimals, tab-separated within a row, with line breaks only
    ''' between rows.
    ''' </summary>
    Private Function MatPrint(ByVal m(,) As Double) As String
        Dim i, j As Integer
        Dim nRow As Integer = UBound(m, 1)
        Dim nCol As Integer = UBound(m, 2)
        MatPrint = ""
        For i = 1 To nRow
            For j = 1 To nCol
                If j < nCol Then
                    MatPrint = MatPrint & Format(m(i, j), "0.000") & Chr(9)
                Else
                    MatPrint = MatPrint & Format(m(i, j), "0.000")
                End If
            Next
            If i < nRow Then MatPrint = MatPrint & vbNewLine
        Next
    End Function

    ''' <summary>
    ''' Gauss-Jordan elimination with partial pivoting, reducing mSrc towards the identity while
    ''' applying the same row operations to mDst, which starts as the identity. Returns Nothing for
    ''' a non-square input.
    ''' </summary>
    Private Function MatInv(ByVal m(,) As Double) As Double(,)
        Dim i, j, k As Integer
        Dim nDim As Integer = UBound(m, 1)
        If UBound(m, 2) <> nDim Then Return Nothing
        Dim n As Integer
        Dim tmp As Double

        ' Arrays are reference types, so mSrc is the caller's own array and is reduced in place.
        Dim mSrc(,) As Double = m
        Dim mDst(nDim, nDim) As Double
        For i = 1 To nDim
            mDst(i, i) = 1.0#
        Next
        For k = 1 To nDim
            ' Picks the row at or below k with the largest absolute value in column k and swaps it
            ' into row k in both matrices.
            n = k
            For i = k + 1 To nDim
                If Math.Abs(mSrc(i, k)) > Math.Abs(mSrc(n, k)) Then
                    n = i
                End If
            Next
            If n <> k Then
                For j = 1 To nDim
                    tmp = mSrc(n, j) : mSrc(n, j) = mSrc(k, j) : mSrc(k, j) = tmp
                    tmp = mDst(n, j) : mDst(n, j) = mDst(k, j) : mDst(k, j) = tmp
                Next
            End If
            tmp = mSrc(k, k)
            For j = 1 To nDim
                mSrc(k, j) /= tmp
                mDst(k, j) /= tmp
            Next
            For i = 1 To nDim
                If (i <> k) Then
                    ' Row k was divided by its pivot just above, so mSrc(k, k) is 1 here and tmp
                    ' is the entry to eliminate.
                    tmp = mSrc(i, k) / mSrc(k, k)
                    For j = 1 To nDim
                        mSrc(i, j) -= (mSrc(k, j) * tmp)
                        mDst(i, j) -= (mDst(k, j) * tmp)
                    Next
                End If
            Next
        Next

        Return mDst
    End Function
End Module
