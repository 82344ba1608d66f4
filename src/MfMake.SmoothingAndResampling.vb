' Filters and resamples the vertex arrays dx and dy of figure nodes, and reports which nodes can
' take these operations. Each filtering operation recurses through Children when the node is a
' group and does the real work only on line nodes, so a call on a group reaches every line leaf
' below it. Line work builds its result in scratch arrays and copies it back into dx/dy, or in
' Resampling rewrites them in place. It adjusts dn and Closed where needed and calls
' CalcPoints(False) once the vertices have changed. Median is shared by MedianFilter and
' RemoveOutlier, and it sorts the array it is given.
Option Strict Off
Option Explicit On

Partial Friend Class MfMake

    ''' <summary>
    ''' Returns True for a line. A group returns True only when FundType is empty or "linksd" and
    ''' every child can be mapped. The first child that fails leaves the function with its default
    ''' False, as does any other figure type.
    ''' </summary>
    Public Function CanMap() As Boolean
        If FigType = FigTypeConstants.FIG_LINE Then
            CanMap = True
        ElseIf FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" OrElse FundType = "linksd" Then
                For Each n As MfMake In Children
                    If Not n.CanMap() Then Exit Function
                Next n
                CanMap = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts the line leaves that can be smoothed: a line gives 1 and a plain group (empty
    ''' FundType) adds up its children's counts, while any other node gives 0. When a child reports
    ''' 0 the loop stops and returns the sum gathered so far, so a group whose first child fails
    ''' gives 0.
    ''' </summary>
    Public Function CanSmoothing() As Integer
        If FigType = FigTypeConstants.FIG_LINE Then
            CanSmoothing = 1
        ElseIf FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each n As MfMake In Children
                Dim nn As Integer
                nn = n.CanSmoothing
                If nn = 0 Then Exit Function
                CanSmoothing = CanSmoothing + nn
            Next n
        End If
    End Function

    ''' <summary>
    ''' Sorts v(0..iLast) in place with QSort, so the caller's array is reordered, then takes the
    ''' middle value. iLast is the last index, not the count: iLast = 3 means four values and
    ''' averages v(1) and v(2), while iLast = 4 means five values and gives v(2).
    ''' </summary>
    Private Function Median(ByVal v() As Single, ByVal iLast As Integer) As Single
        QSort(v, 0, iLast)
        If iLast Mod 2 Then
            Median = (v(iLast \ 2) + v(iLast \ 2 + 1)) * 0.5
        Else
            Median = v(iLast \ 2)
        End If
    End Function

    ''' <summary>
    ''' Replaces each vertex by the median of a num-point window around it, separately for x and y.
    ''' Only the axes chosen by bSmoothX and bSmoothY are written back.
    ''' </summary>
    Public Sub MedianFilter(ByVal num As Integer, ByVal bSmoothX As Boolean, ByVal bSmoothY As Boolean)
        If FigType = FigTypeConstants.FIG_GROUP Then
            For Each n As MfMake In Children
                n.MedianFilter(num, bSmoothX, bSmoothY)
            Next n
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            Dim n, i, ii, jj, k, kk, nLast, m As Integer
            Dim fx(), fy(), ndx(), ndy() As Single
            n = dn - 1
            nLast = num - 1
            ReDim fx(n)
            ReDim fy(n)
            ReDim ndx(nLast)
            ReDim ndy(nLast)
            ' The window runs from i - m to i + k and holds num points. For odd num it is centered
            ' (num = 5 gives m = 2, k = 2); for even num it leans forward by one (num = 4 gives m
            ' = 1, k = 2).
            m = (num - 1) \ 2
            k = num - 1 - m
            ' A closed path wraps neighbors around the ends with period n = dn - 1, treating the
            ' last vertex as a repeat of the first: with dn = 10, index -2 maps to 7 and index 10
            ' maps to 1. Only one wrap is applied, so indexes stay in range only while the window
            ' is shorter than the path.
            If Closed Then
                For i = 0 To n
                    For ii = -m To k
                        kk = i + ii
                        If kk < 0 Then
                            kk = kk + n
                        ElseIf kk > n Then
                            kk = kk - n
                        End If
                        ndx(m + ii) = dx(kk)
                        ndy(m + ii) = dy(kk)
                    Next
                    ' Median sorts ndx and ndy, which is harmless here because they are refilled
                    ' for the next vertex.
                    fx(i) = Median(ndx, nLast)
                    fy(i) = Median(ndy, nLast)
                Next
            Else
                ' An open path gathers only neighbors that exist, so the window shrinks near the
                ' ends. ii counts them, and only ndx(0..ii-1) are passed on.
                For i = 0 To n
                    ii = 0
                    For jj = -m To k
                        kk = i + jj
                        If kk >= 0 Then
                            If kk <= n Then
                                ndx(ii) = dx(kk)
                                ndy(ii) = dy(kk)
                                ii += 1
                            End If
                        End If
                    Next
                    ' When only the vertex itself fell in the window there is nothing to take a
                    ' median of, so the vertex is kept.
                    If ii <= 1 Then
                        fx(i) = dx(i)
                        fy(i) = dy(i)
                    Else
                        fx(i) = Median(ndx, ii - 1)
                        fy(i) = Median(ndy, ii - 1)
                    End If
                Next
            End If
            ' Copies the whole array back as raw memory, 4 * dn bytes because each Single takes
            ' four bytes. An axis that is not selected keeps its original values, so x and y can
            ' be filtered independently.
            If bSmoothX Then RtlMoveMemorySS(dx(0), fx(0), 4 * dn)
            If bSmoothY Then RtlMoveMemorySS(dy(0), fy(0), 4 * dn)
            CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' Smooths each vertex with a weighted moving average over num neighbors. The weights lw depend
    ''' on nFilter: 0 uniform, 1 triangular, 2 Savitzky-Golay of order nPolyOrder. Only the selected
    ''' axes are written back.
    ''' </summary>
    Public Sub Smoothing(ByVal num As Integer, ByVal bSmoothX As Boolean, ByVal bSmoothY As Boolean, ByVal nFilter As Integer, ByVal nPolyOrder As Integer)
        If FigType = FigTypeConstants.FIG_GROUP Then
            For Each n As MfMake In Children
                n.Smoothing(num, bSmoothX, bSmoothY, nFilter, nPolyOrder)
            Next n
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            Dim m, i, j, k, n, nLast, ii As Integer
            Dim fx, fy, fw, lw() As Double
            Dim sx(), sy() As Single
            m = (num - 1) \ 2
            k = num - 1 - m
            ReDim lw(num - 1)
            Select Case nFilter
                Case 0                                  '*** Easy Mean ***
                    For ii = -m To k
                        lw(m + ii) = 1
                    Next
                Case 1                                  '*** Triangular Filter ***
                    For ii = -m To k
                        ' Weights fall off linearly from the center: num = 5 gives 1, 2, 3, 2, 1,
                        ' and num = 4 (m = 1, k = 2) gives 2, 3, 2, 1 over offsets -1..2.
                        lw(m + ii) = (k + 1 - System.Math.Abs(ii))
                    Next
                Case 2                                  '*** Savitsky-Golay ***
                    ' Savitzky-Golay uses a symmetric window, so k is forced to m and an even num
                    ' loses its last point: num = 4 gives a 3-point window and lw(3) goes unused.
                    ' Weights come from row 1 of the table SGCoefficient returns, columns 1 to 2m
                    ' + 1.
                    k = m
                    Dim table(,) As Double
                    table = SGCoefficient(nPolyOrder, 2 * m + 1)
                    For ii = -m To k
                        lw(m + ii) = table(1, 1 + m + ii)
                    Next
            End Select
            nLast = dn - 1
            ReDim sx(nLast)
            ReDim sy(nLast)
            ' A closed path wraps neighbor indexes with period dn - 1, as in MedianFilter, and
            ' divides by the sum of the weights used.
            If Closed Then
                For i = 0 To nLast
                    fx = 0
                    fy = 0
                    fw = 0
                    For ii = -m To k
                        j = i + ii
                        If j < 0 Then
                            j = j + dn - 1
                        ElseIf j > dn - 1 Then
                            j = j - (dn - 1)
                        End If
                        n = m + ii
                        fx = fx + dx(j) * lw(n)
                        fy = fy + dy(j) * lw(n)
                        fw = fw + lw(n)
                    Next
                    ' A zero weight sum would make the division meaningless, so the vertex is kept
                    ' unchanged instead.
                    If fw <> 0 Then
                        sx(i) = fx / fw
                        sy(i) = fy / fw
                    Else
                        sx(i) = dx(i)
                        sy(i) = dy(i)
                    End If
                Next
            Else
                ' Out-of-range neighbors are dropped and the sum is divided by the weights
                ' actually used, so end vertices get a shorter, renormalized window. With uniform
                ' weights and num = 5, vertex 0 becomes the mean of vertices 0, 1 and 2.
                If nFilter < 2 Then     ' Easy Mean or Triangular Filter, then pass only the interior points.
                    For i = 0 To nLast
                        fx = 0
                        fy = 0
                        fw = 0
                        For ii = -m To k
                            j = i + ii
                            If j >= 0 Then
                                If j <= dn - 1 Then
                                    n = m + ii
                                    fx = fx + dx(j) * lw(n)
                                    fy = fy + dy(j) * lw(n)
                                    fw = fw + lw(n)
                                End If
                            End If
                        Next
                        If fw <> 0 Then
                            sx(i) = fx / fw
                            sy(i) = fy / fw
                        Else
                            sx(i) = dx(i)
                            sy(i) = dy(i)
                        End If
                    Next
                Else
                    ' Savitzky-Golay on an open path instead clamps out-of-range neighbors to the
                    ' first or last vertex, repeating the end values. It adds coefficient times
                    ' value without dividing by the weight sum, so the coefficients are applied
                    ' exactly as SGCoefficient returns them.
                    For i = 0 To nLast
                        fx = 0
                        fy = 0
                        For ii = -m To k
                            j = i + ii
                            If j < 0 Then
                                j = 0
                            ElseIf j > dn - 1 Then
                                j = dn - 1
                            End If
                            n = m + ii
                            fx = fx + dx(j) * lw(n)
                            fy = fy + dy(j) * lw(n)
                        Next
                        sx(i) = fx
                        sy(i) = fy
                    Next
                End If
            End If
            ' As in MedianFilter, only the chosen axes are copied back, four bytes per Single.
            If bSmoothX Then RtlMoveMemorySS(dx(0), sx(0), 4 * dn)
            If bSmoothY Then RtlMoveMemorySS(dy(0), sy(0), 4 * dn)
            CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' Reduces a line to one vertex per block of num consecutive vertices. nAlign sets where a
    ''' block's x comes from: -1 plain decimation, 0 block mean, 1 first vertex, 2 last vertex.
    ''' nMode sets how its y is made: 0 mean, 2 maximum, 3 minimum, 4 a closed band between minimum
    ''' and maximum. Writing in place over dx and dy works because the write index nn never passes
    ''' the read index nx.
    ''' </summary>
    Public Sub Resampling(ByVal num As Integer, ByVal nAlign As Integer, ByVal nMode As Integer)
        If FigType = FigTypeConstants.FIG_GROUP Then
            For Each n As MfMake In Children
                n.Resampling(num, nAlign, nMode)
            Next n
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            ' Runs only when at least two whole blocks fit. For example, dn = 15 with num = 8
            ' gives Int(15 / 8) = 1, so the message shows both counts, says there are too few
            ' vertices for the resampling size, and the figure is left untouched.
            If Int(dn / num) < 2 Then
                frmMsgBox.SetHtmlHelp("resampling")
                GMsgBox("処理の点数:<LTEXT 12>" & num & "<BR>頂点の数:<LTEXT 12>" & dn & "<BR 2>リサンプリング処理の点数に比べて頂点の数が少なすぎます。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If
            Dim nn, nx, ny, i, ii As Integer
            Dim x, y, z As Double
            nn = 0
            Select Case nAlign
                ' Decimation keeps the first vertex of each block, including a final partial
                ' block. dn = 10 with num = 3 keeps vertices 0, 3, 6 and 9, so dn becomes 4.
                Case -1
                    Do
                        For ii = 1 To num
                            If ii = 1 Then
                                dx(nn) = dx(nx)
                                dy(nn) = dy(nx)
                                nn += 1
                            End If
                            nx = nx + 1
                            If nx >= dn Then Exit For
                        Next
                    Loop While nx < dn
                    dn = nn
                Case 0                  '*** Mid alignment ***
                    ' Only whole blocks are used and leftover vertices at the end are dropped. dn
                    ' = 23 with num = 5 gives 4 blocks, and vertices 20 to 22 are discarded.
                    dn = Int(dn / num)
                    Select Case nMode
                        Case 0                  ' Mean
                            For i = 0 To dn - 1
                                x = 0
                                y = 0
                                For ii = 1 To num
                                    x = x + dx(nx)
                                    y = y + dy(nx)
                                    nx = nx + 1
                                Next
                                dx(nn) = x / num
                                dy(nn) = y / num
                                nn += 1
                            Next
                        ' x is the block mean, while y is the largest y in the block, starting
                        ' from the block's first value. X_Min below mirrors this with the smallest
                        ' y.
                        Case 2                  ' X_Max
                            For i = 0 To dn - 1
                                x = 0
                                y = dy(nx)
                                For ii = 1 To num
                                    x = x + dx(nx)
                                    If (dy(nx) > y) Then y = dy(nx)
                                    nx = nx + 1
                                Next
                                dx(nn) = x / num
                                dy(nn) = y
                                nn += 1
                            Next
                        Case 3                  ' X_Min
                            For i = 0 To dn - 1
                                x = 0
                                y = dy(nx)
                                For ii = 1 To num
                                    x = x + dx(nx)
                                    If (dy(nx) < y) Then y = dy(nx)
                                    nx += 1
                                Next
                                dx(nn) = x / num
                                dy(nn) = y
                                nn += 1
                            Next
                        Case 4                  ' X_MinMax
                            ' Builds a filled band. Block maxima go forward into positions
                            ' 0..dn-1, and block minima, held in sy meanwhile, go backward into
                            ' positions dn..2dn-1, so the outline runs along the top edge and
                            ' returns along the bottom. With 10 blocks, block 0's minimum lands at
                            ' index 19 and block 9's at index 10.
                            Dim sy() As Single
                            ReDim sy(dn - 1)
                            ny = 2 * dn - 1
                            For i = 0 To dn - 1
                                x = 0
                                y = dy(nx)
                                z = dy(nx)
                                For ii = 1 To num
                                    x = x + dx(nx)
                                    If (dy(nx) > y) Then y = dy(nx)
                                    If (dy(nx) < z) Then z = dy(nx)
                                    nx = nx + 1
                                Next
                                dx(nn) = x / num
                                dy(nn) = y
                                sy(nn) = z
                                nn += 1
                            Next
                            ' The mirror writes only at indexes dn and above and reads only below
                            ' dn, so it never overwrites values it still needs.
                            For i = 0 To dn - 1
                                dx(ny - i) = dx(i)
                                dy(ny - i) = sy(i)
                            Next
                            ' Doubling dn takes in the mirrored half. The path is then closed
                            ' through CloseData and Closed, and with mid alignment it is also
                            ' filled solid in the line color.
                            dn *= 2
                            CloseData()
                            FillStyle = FillStyleConstants.FSSolid
                            FillColor = LineColor
                            Closed = True
                    End Select
                Case 1                  '*** Left alignment ***
                    dn = Int(dn / num)
                    Select Case nMode
                        Case 0                  ' Mean
                            For i = 0 To dn - 1
                                y = 0
                                For ii = 1 To num
                                    ' Left alignment takes x from the first vertex of the block
                                    ' and combines only the y values.
                                    If ii = 1 Then dx(nn) = dx(nx)
                                    y = y + dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y / num
                                nn += 1
                            Next
                        Case 2                  ' X_Max
                            For i = 0 To dn - 1
                                y = dy(nx)
                                For ii = 1 To num
                                    If ii = 1 Then dx(nn) = dx(nx)
                                    If (dy(nx) > y) Then y = dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y
                                nn += 1
                            Next
                        Case 3                  ' X_Min
                            For i = 0 To dn - 1
                                y = dy(nx)
                                For ii = 1 To num
                                    If ii = 1 Then dx(nn) = dx(nx)
                                    If (dy(nx) < y) Then y = dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y
                                nn += 1
                            Next
                        Case 4                  ' X_MinMax
                            Dim sy() As Single
                            ReDim sy(dn - 1)
                            ny = 2 * dn - 1
                            For i = 0 To dn - 1
                                y = dy(nx)
                                z = dy(nx)
                                For ii = 1 To num
                                    If ii = 1 Then dx(nn) = dx(nx)
                                    If (dy(nx) > y) Then y = dy(nx)
                                    If (dy(nx) < z) Then z = dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y
                                sy(nn) = z
                                nn += 1
                            Next
                            For i = 0 To dn - 1
                                dx(ny - i) = dx(i)
                                dy(ny - i) = sy(i)
                            Next
                            dn *= 2
                            CloseData()
                            Closed = True
                    End Select
                Case 2                  ' Right alignment
                    dn = Int(dn / num)
                    Select Case nMode
                        Case 0                  ' Mean
                            For i = 0 To dn - 1
                                y = 0
                                For ii = 1 To num
                                    ' Right alignment takes x from the last vertex of the block
                                    ' (ii = num).
                                    If ii = num Then dx(nn) = dx(nx)
                                    y = y + dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y / num
                                nn += 1
                            Next
                        Case 2                  ' X_Max
                            For i = 0 To dn - 1
                                y = dy(nx)
                                For ii = 1 To num
                                    If ii = num Then dx(nn) = dx(nx)
                                    If (dy(nx) > y) Then y = dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y
                                nn += 1
                            Next
                        Case 3                  ' X_Min
                            For i = 0 To dn - 1
                                y = dy(nx)
                                For ii = 1 To num
                                    If ii = num Then dx(nn) = dx(nx)
                                    If (dy(nx) < y) Then y = dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y
                                nn += 1
                            Next
                        Case 4                  ' X_MinMax
                            Dim sy() As Single
                            ReDim sy(dn - 1)
                            ny = 2 * dn - 1
                            For i = 0 To dn - 1
                                y = dy(nx)
                                z = dy(nx)
                                For ii = 1 To num
                                    If ii = num Then dx(nn) = dx(nx)
                                    If (dy(nx) > y) Then y = dy(nx)
                                    If (dy(nx) < z) Then z = dy(nx)
                                    nx = nx + 1
                                Next
                                dy(nn) = y
                                sy(nn) = z
                                nn += 1
                            Next
                            For i = 0 To dn - 1
                                dx(ny - i) = dx(i)
                                dy(ny - i) = sy(i)
                            Next
                            ' Same band construction as mid alignment, but the fill settings are
                            ' not changed.
                            dn *= 2
                            CloseData()
                            Closed = True
                    End Select
            End Select
            CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' Finds y values that stray from a center by more than a threshold, replaces them, and returns
    ''' how many were replaced. A group returns the total over its children. With bInterpolate the
    ''' replaced vertices stay with new y values; otherwise they are deleted.
    ''' </summary>
    Public Function RemoveOutlier(nMode As Integer, ko As Double, bInterpolate As Boolean) As Integer
        If FigType = FigTypeConstants.FIG_GROUP Then
            Dim n As Integer
            For Each xx As MfMake In Children
                n += xx.RemoveOutlier(nMode, ko, bInterpolate)
            Next
            RemoveOutlier = n
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            Dim sy(dn - 1) As Single
            Dim cc(dn - 1) As Integer
            Dim avg, sd, hh As Double

            ' nMode 0 centers on the mean and uses ko times the population standard deviation,
            ' dividing by dn.
            If nMode = 0 Then           ' Standard Deviation
                avg = 0
                For ii = 0 To dn - 1
                    avg += dy(ii)
                Next
                avg /= dn
                sd = 0
                For ii = 0 To dn - 1
                    sd += (dy(ii) - avg) * (dy(ii) - avg)
                Next
                sd = ko * System.Math.Sqrt(sd / dn)
            Else
                ' Otherwise the center is the median and the threshold is ko times the median
                ' absolute deviation scaled by 1.4826, the usual factor matching it to a standard
                ' deviation for normal data. s is a copy because Median sorts its argument, and it
                ' is reused for the absolute deviations.
                Dim s(dn - 1) As Single
                For ii = 0 To dn - 1
                    s(ii) = dy(ii)
                Next
                avg = Median(s, dn - 1)
                For ii = 0 To dn - 1
                    s(ii) = System.Math.Abs(dy(ii) - avg)
                Next
                sd = ko * Median(s, dn - 1) * 1.4826
            End If
            ' oo holds the index of the last vertex inside the band, or -1 before there is one. A
            ' gap between oo and the current inside vertex i is a run of outliers to fill.
            Dim oo As Integer = -1
            Dim nr As Integer
            For i = 0 To dn - 1
                hh = dy(i) - avg
                ' A vertex is inside when its distance from the center is at most the threshold.
                ' With a zero threshold only values equal to the center are kept.
                If -sd <= hh AndAlso hh <= sd Then  ' Not spike
                    If i - oo > 1 Then          ' Spike resided between oo+1 to i-1
                        If oo < 0 Then
                            ' Outliers before the first inside vertex take that vertex's y.
                            For jj = 0 To i - 1
                                sy(jj) = dy(i)
                                cc(jj) = 1
                                nr += 1
                            Next
                        Else
                            For jj = oo + 1 To i - 1
                                ' Interior runs are filled by linear interpolation in x between
                                ' the inside vertices on each side. dx(oo) = 0, dy(oo) = 10, dx(i)
                                ' = 4, dy(i) = 20 and dx(jj) = 1 give (10 * 3 + 20 * 1) / 4 =
                                ' 12.5.
                                sy(jj) = (dy(oo) * (dx(i) - dx(jj)) + dy(i) * (dx(jj) - dx(oo))) / (dx(i) - dx(oo))
                                ' cc flags each replaced vertex so it can be deleted later when
                                ' bInterpolate is False, and nr counts them.
                                cc(jj) = 1
                                nr += 1
                            Next
                        End If
                    End If
                    sy(i) = dy(i)
                    oo = i
                End If
            Next
            ' Outliers after the last inside vertex take its y. If no vertex lies inside the band,
            ' oo stays -1, nr stays 0 and nothing changes.
            If oo >= 0 AndAlso oo < dn - 1 Then
                For jj = oo + 1 To dn - 1
                    sy(jj) = dy(oo)
                    cc(jj) = 1
                    nr += 1
                Next
            End If
            ' With nothing replaced, the figure is left alone and the function returns its default
            ' 0. Otherwise every entry of sy has been set, either kept or filled, so it can
            ' replace dy whole.
            If nr > 0 Then
                For ii = 0 To dn - 1
                    dy(ii) = sy(ii)
                Next
                If Not bInterpolate Then
                    ' Deletes from the end backward, so removing a vertex does not shift the
                    ' indexes still to be visited.
                    For ii = dn - 1 To 0 Step -1
                        If cc(ii) Then DeleteData(ii)
                    Next
                End If
                CalcPoints(False)
                RemoveOutlier = nr
            End If
        End If
    End Function

End Class
