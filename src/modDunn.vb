''' <summary>
''' Builds matrices of pairwise p-values comparing groups through ranks, either for independent
''' groups or for groups measured on the same subjects. The independent version pools the flagged
''' values and sorts them together with their group labels. It assigns average ranks with a tie
''' correction and compares group mean ranks with a normal z statistic. The repeated version ranks
''' within each subject instead. Both return a symmetric kGroups by kGroups matrix with 1 on the
''' diagonal, taking tail values from PNormUpper.
''' </summary>
Module modDunn
    ''' <summary>
    ''' dData(i,j) is the j-th value of group i and counts only where fData(i,j) is nonzero, so
    ''' groups can have different sizes up to mMax.
    ''' </summary>
    Public Function DunnPValues(ByRef dData(,) As Double, ByRef fData(,) As Byte, kGroups As Integer, mMax As Integer) As Double(,)
        Dim i As Integer, j As Integer, m As Integer
        Dim ni() As Integer, nData As Integer, hj() As Double, g() As Double, grandV As Double
        Dim Gi() As Double, Ti() As Double, Fi() As Integer
        Dim z As Double, pc As Double

        ReDim ni(0 To kGroups - 1)
        nData = 0
        For i = 0 To kGroups - 1
            For j = 0 To mMax - 1
                If Not fData(i, j) = 0 Then
                    ni(i) = ni(i) + 1
                    nData = nData + 1
                End If
            Next j
        Next i
        If nData < 2 Then
            Err.Raise(&H5, , "Not enough data.")
        End If

        Dim nzGroups As Integer
        nzGroups = CountPositive_Long(ni)
        If nzGroups < 2 Then
            Err.Raise(&H5, , "Need data in " & "?2" & " groups.")
        End If

        ' Values are pooled into one flat list with their group index, so a single joint ranking
        ' keeps each rank tied to its group.
        ReDim Gi(0 To nData - 1)
        ReDim Fi(0 To nData - 1)
        ReDim Ti(0 To nData - 1)
        m = 0
        For i = 0 To kGroups - 1
            For j = 0 To mMax - 1
                If Not fData(i, j) = 0 Then
                    Gi(m) = dData(i, j)
                    Fi(m) = i
                    Ti(m) = 0
                    m = m + 1
                End If
            Next j
        Next i

        ' rank it
        Dim tieSum As Double, Ncol As Double
        tieSum = AssignAverageRanks_TieSum(Gi, Fi, Ti, nData)

        ' Compute Rm and mean ranks
        ReDim g(0 To kGroups - 1)
        ' sum ranks of groups
        For i = 0 To nData - 1
            g(Fi(i)) = g(Fi(i)) + Ti(i)
        Next i
        ReDim hj(0 To kGroups - 1)
        For i = 0 To kGroups - 1
            hj(i) = g(i) / ni(i)
        Next i

        ' compute variance of rank
        Ncol = nData
        ' Rank variance is N(N+1)/12, reduced by sum(t^3-t)/(12(N-1)) for ties. For example, N=4
        ' with one tied pair gives 20/12-6/36 = 1.5.
        grandV = Ncol * (Ncol + 1) / 12
        If tieSum > 0 Then
            grandV = grandV - tieSum / (12 * (Ncol - 1))
        End If

        ReDim DunnPValues(0 To kGroups - 1, 0 To kGroups - 1)
        Dim res(,) As Double = DunnPValues
        For i = 0 To kGroups - 1
            For j = 0 To kGroups - 1
                res(i, j) = 1
            Next j
        Next i
        For i = 0 To kGroups - 2
            For j = i + 1 To kGroups - 1
                ' z divides the mean-rank difference by sqrt(var*(1/ni+1/nj)). The p-value is
                ' twice PNormUpper of |z|, capped at 1.
                z = (hj(i) - hj(j)) / Math.Sqrt(grandV * (1 / ni(i) + 1 / ni(j)))
                pc = 2 * PNormUpper(Math.Abs(z))
                If pc > 1 Then pc = 1
                res(i, j) = pc
                res(j, i) = pc
            Next j
        Next i
    End Function
    ''' <summary>
    ''' Passes |z| to the evaluator under the name z and returns the real part of Eval for
    ''' p_norm(z). Both callers double the result to get a two-sided p-value.
    ''' </summary>
    Private Function PNormUpper(z As Double) As Double
        If z < 0 Then
            NumSet("z", -z)
        Else
            NumSet("z", z)
        End If
        PNormUpper = Eval("p_norm(z)").Real
    End Function
    ''' <summary>
    ''' Sorts v ascending with the labels g moved alongside, then walks runs of equal values. rk is
    ''' filled in sorted order, so rk(k) belongs to the sorted v(k) and g(k). A run of t values
    ''' starting at rank av gets the mean rank (av+av+t-1)/2 and adds t^3-t to the tie sum. Example:
    ''' {5,7,7,9} gives ranks 1, 2.5, 2.5, 4 and a tie sum of 6.
    ''' </summary>
    Private Function AssignAverageRanks_TieSum(ByRef v() As Double, ByRef g() As Integer, ByRef rk() As Double, nTotal As Integer) As Double
        Dim i As Integer, j As Integer, t As Integer, av As Integer, tieSum As Double
        ' sort v(i) ascending, operating concurrently on g();
        QuickSort2_DoubleLong(v, g, 0, nTotal - 1)

        tieSum = 0
        av = 1
        i = 0
        While i < nTotal
            j = i
            Do While j + 1 < nTotal
                If v(j + 1) = v(j) Then
                    j = j + 1
                Else
                    Exit Do
                End If
            Loop

            t = j - i + 1
            Dim avgRank As Double
            avgRank = (CDbl(av) + CDbl(av + t - 1)) / 2.0

            Dim k As Integer
            For k = i To j
                rk(k) = avgRank
            Next k

            If t > 1 Then
                tieSum = tieSum + CDbl(t) * CDbl(t) * t - t
            End If

            av = av + t
            i = j + 1
        End While

        AssignAverageRanks_TieSum = tieSum

    End Function
    ''' <summary>
    ''' Uses a Hoare-style partition around the middle element, swapping v and g together so each
    ''' label stays with its value. Equal values may change order, which does not affect ranks
    ''' because ties share one rank.
    ''' </summary>
    Private Sub QuickSort2_DoubleLong(ByRef v() As Double, ByRef g() As Integer, lo As Integer, hi As Integer)
        Dim i As Integer, j As Integer
        Dim pivot As Double
        Dim tmp As Double
        Dim td As Integer

        i = lo
        j = hi
        pivot = v((lo + hi) \ 2)

        Do While i <= j
            Do While v(i) < pivot
                i = i + 1
            Loop
            Do While v(j) > pivot
                j = j - 1
            Loop
            If i <= j Then
                ' swap
                tmp = v(i)
                v(i) = v(j)
                v(j) = tmp
                td = g(i)
                g(i) = g(j)
                g(j) = td
                i = i + 1
                j = j - 1
            End If
        Loop

        If lo < j Then QuickSort2_DoubleLong(v, g, lo, j)
        If i < hi Then QuickSort2_DoubleLong(v, g, i, hi)

    End Sub
    Private Function CountPositive_Long(ByRef A() As Integer) As Integer
        Dim i As Integer, n As Integer
        n = 0
        For i = LBound(A) To UBound(A)
            If A(i) > 0 Then n = n + 1
        Next i
        CountPositive_Long = n
    End Function
    ' compares groups measured repeatedly on the same subjects
    Public Function DunnRepeatPValues(ByRef dData(,) As Double, kGroups As Integer, mMax As Integer) As Double(,)
        Dim Rgn(,) As Double ' rank data for replicate study 
        Dim i As Integer, j As Integer, jk As Integer
        Dim pc As Double, z As Double
        Dim Rsum() As Double
        Dim ka As Double

        ReDim Rgn(0 To kGroups - 1, 0 To mMax - 1)
        Dim k As Integer
        Dim r As Double
        For j = 0 To mMax - 1
            For k = 0 To kGroups - 1
                r = 0
                ' Within subject j, r adds 2 for each smaller value and 1 for each equal value,
                ' including itself, so (1+r)/2 is the average rank. For example, column {3,5,5}
                ' gives 1, 2.5, 2.5.
                For jk = 0 To kGroups - 1
                    If dData(k, j) = dData(jk, j) Then
                        r = r + 1
                    ElseIf dData(k, j) > dData(jk, j) Then
                        r = r + 2
                    End If
                Next jk
                Rgn(k, j) = (1 + r) / 2
            Next k
        Next j

        ' mean rank of each group
        ReDim Rsum(0 To kGroups - 1)
        For i = 0 To kGroups - 1
            For j = 0 To mMax - 1
                Rsum(i) = Rsum(i) + Rgn(i, j)
            Next j
            ' After this division Rsum holds the group's mean rank, not a sum.
            Rsum(i) = Rsum(i) / mMax
        Next i

        ReDim DunnRepeatPValues(0 To kGroups - 1, 0 To kGroups - 1)
        Dim res(,) As Double = DunnRepeatPValues
        For i = 0 To kGroups - 1
            For j = 0 To kGroups - 1
                res(i, j) = 1
            Next j
        Next i
        ' ka=sqrt(k(k+1)/(6m)) is the standard error of a difference between two mean
        ' within-subject ranks. For example, 3 groups and 4 subjects give sqrt(12/24)≈0.707.
        ka = Math.Sqrt((kGroups * (kGroups + 1.0)) / (6.0 * mMax))
        For i = 0 To kGroups - 2
            For j = i + 1 To kGroups - 1
                z = (Rsum(i) - Rsum(j)) / ka
                pc = 2 * PNormUpper(Math.Abs(z))
                If pc > 1 Then pc = 1
                res(i, j) = pc
                res(j, i) = pc
            Next j
        Next i
    End Function
End Module
