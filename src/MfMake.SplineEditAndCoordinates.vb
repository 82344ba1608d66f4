' Fits a parametric cubic spline through a figure's points in dx/dy (count dn), reads tangents
' from it, and uses them to cut, shorten or clip the curve into new figures. SplineSub is the
' first step for every spline operation here. SplineVectors, SplineCut, SplineDel and the two
' clipping methods then evaluate the same segment-derivative formula on its result. The other
' members find extreme projected coordinates, choose a representative color, snap lines to a grid
' and close a polyline. They also project the 3D vertex buffers vtx/vty/vtz (count vtn) into 2D
' points through AddData, and several point edits end with CalcPoints(False).
Imports System.Math
Partial Friend Class MfMake


    ''' <summary>
    ''' Builds the spline for the current points: p gets the cumulative chord length at each point,
    ''' which is the spline parameter, and sx and sy get the coefficients Spline produces for x and
    ''' y. All three arrays are resized to dn+1 elements. End tangents come from the flags in
    ''' UseVector; 1.0E+33 in a component marks an end for which no tangent was chosen.
    ''' </summary>
    Private Sub SplineSub(ByRef p() As Single, ByRef sx() As Single, ByRef sy() As Single)
        Dim i As Integer
        Dim dd As Single
        Dim dl As Single
        Dim total As Single
        Dim nn As Integer
        Dim dvx1, dvy1, dvx2, dvy2 As Single

        ' ReDim clears p, so p(0) stays 0 and each later p(i) adds the straight distance from
        ' point i-1; points (0,0),(3,4),(3,10) give p = 0, 5, 11.
        ReDim p(dn), sx(dn), sy(dn)
        For i = 1 To dn - 1
            dd = dx(i) - dx(i - 1)
            dl = dy(i) - dy(i - 1)
            total = total + Sqrt(dd * dd + dl * dl)
            p(i) = total
        Next i

        ' nn is a sample count, either fixed from PointStr or the total length divided by the
        ' spacing from DistanceStr, never below 2; a total of 11 with spacing 2 gives Int(5.5) =
        ' 5.
        If Me.PointMode = 0 Then
            nn = Int(Eval(Me.PointStr).Real)
        Else
            nn = Int(total / Eval(Me.DistanceStr).Real)
        End If
        If nn < 2 Then
            nn = 2
        End If
        dd = total / (nn - 1)

        ' Both ends start with no tangent; any branch below that finds a direction overwrites
        ' these values.
        dvx1 = 1.0E+33
        dvy1 = 1.0E+33
        dvx2 = 1.0E+33
        dvy2 = 1.0E+33

        ' An explicit start angle in degrees becomes a unit vector with y negated, so 90 degrees
        ' gives (0, -1).
        If (Me.UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
            dvx1 = Cos(Me.StartVector * (PI / 180.0#))
            dvy1 = -Sin(Me.StartVector * (PI / 180.0#))
        End If
        ' Follows the neighbouring line. It uses the unit direction of the previous figure's last
        ' segment, or of the tail figure's last segment when there is no previous figure and
        ' MfHead is marked Closed. Only FIG_LINE neighbours contribute, and a result here replaces
        ' an explicit start angle set above.
        If (Me.UseVector And VectorStyleConstants.VECTOR_FROMLINE) <> 0 Then
            If Not MfPrev Is Nothing Then
                With Me.MfPrev
                    If .FigType = FigTypeConstants.FIG_LINE Then
                        ' i is the next-to-last point, so i and i+1 span the final segment of that
                        ' line.
                        i = .DataCount - 2
                        dvx1 = .DataX(i + 1) - .DataX(i)
                        dvy1 = .DataY(i + 1) - .DataY(i)
                        dl = Sqrt(dvx1 * dvx1 + dvy1 * dvy1)
                        dvx1 = dvx1 / dl
                        dvy1 = dvy1 / dl
                    End If
                End With
            ElseIf Me.MfHead.Closed Then
                With Me.MfTail
                    If .FigType = FigTypeConstants.FIG_LINE Then
                        i = .DataCount - 2
                        dvx1 = .DataX(i + 1) - .DataX(i)
                        dvy1 = .DataY(i + 1) - .DataY(i)
                        dl = Sqrt(dvx1 * dvx1 + dvy1 * dvy1)
                        dvx1 = dvx1 / dl
                        dvy1 = dvy1 / dl
                    End If
                End With
            End If
        End If

        ' The end angle is converted to a unit vector the same way as the start angle.
        If (Me.UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
            dvx2 = Cos(Me.EndVector * (PI / 180.0#))
            dvy2 = -Sin(Me.EndVector * (PI / 180.0#))
        End If
        ' The end counterpart of the block above uses the first segment of the next figure, or of
        ' the head figure when the chain is closed.
        If (Me.UseVector And VectorStyleConstants.VECTOR_TOLINE) <> 0 Then
            If Not MfNext Is Nothing Then
                With Me.MfNext
                    If .FigType = FigTypeConstants.FIG_LINE Then
                        dvx2 = .DataX(1) - .DataX(0)
                        dvy2 = .DataY(1) - .DataY(0)
                        dl = Sqrt(dvx2 * dvx2 + dvy2 * dvy2)
                        dvx2 = dvx2 / dl
                        dvy2 = dvy2 / dl
                    End If
                End With
            ElseIf Me.MfHead.Closed Then
                With Me.MfHead
                    If .FigType = FigTypeConstants.FIG_LINE Then
                        dvx2 = .DataX(1) - .DataX(0)
                        dvy2 = .DataY(1) - .DataY(0)
                        dl = Sqrt(dvx2 * dvx2 + dvy2 * dvy2)
                        dvx2 = dvx2 / dl
                        dvy2 = dvy2 / dl
                    End If
                End With
            End If
        End If

        ' Only ends that received a direction are scaled to the unit vector times 0.1 times the
        ' stored length. SplineVectors multiplies by 10 to undo this, so a length read back and
        ' stored again gives the same tangent.
        If dvx1 < 1.0E+33 Then
            dvx1 = 0.1 * Me.StartVecLength * dvx1
            dvy1 = 0.1 * Me.StartVecLength * dvy1
        End If
        If dvx2 < 1.0E+33 Then
            dvx2 = 0.1 * Me.EndVecLength * dvx2
            dvy2 = 0.1 * Me.EndVecLength * dvy2
        End If

        ' x and y are fitted separately against the same chord-length parameter p, each with its
        ' own end-derivative components.
        Call Spline(p, dx, dn, dvx1, dvx2, sx)
        Call Spline(p, dy, dn, dvy1, dvy2, sy)
    End Sub

    ''' <summary>
    ''' Returns in vlen and vangle the spline tangent at point nIndex, in the units of
    ''' StartVecLength/StartVector: magnitude times 10, and the angle in degrees with y negated. An
    ''' inner point uses the left end of segment nIndex, and the last point (nIndex = dn - 1) uses
    ''' the right end of the segment before it. Any other nIndex leaves both outputs unchanged.
    ''' </summary>
    Public Sub SplineVectors(ByVal nIndex As Integer, ByRef vlen As Single, ByRef vangle As Single)

        Dim A() As Single
        Dim sx() As Single
        Dim sy() As Single
        Dim t As Single
        Dim nt As Single
        Dim vx, vy As Single
        Dim i As Single

        If nIndex < dn - 1 Then

            Call SplineSub(A, sx, sy)
            t = 1
            nt = 1.0! - t
            i = A(nIndex + 1) - A(nIndex)
            ' This is the derivative of the cubic on one segment, where t weights the left end: t
            ' = 1 evaluates at point nIndex and t = 0 at point nIndex + 1. Here i holds the
            ' segment's chord length.
            vx = (dx(nIndex + 1) - dx(nIndex)) / i - ((3.0! * t * t - 1.0!) * sx(nIndex) - (3.0! * nt * nt - 1.0!) * sx(nIndex + 1)) * i / 6.0!
            vy = (dy(nIndex + 1) - dy(nIndex)) / i - ((3.0! * t * t - 1.0!) * sy(nIndex) - (3.0! * nt * nt - 1.0!) * sy(nIndex + 1)) * i / 6.0!

            ' A derivative of (0, -2) gives vlen 20 and vangle 90; SplineSub turns that back into
            ' 0.1 * 20 * (cos 90, -sin 90) = (0, -2).
            vlen = 10.0# * Sqrt(vx * vx + vy * vy)
            vangle = Atan2(-vy, vx) * (180.0# / PI)

        ElseIf nIndex = dn - 1 Then

            ' nIndex is ByVal, so stepping back to the last segment only affects this call.
            nIndex = nIndex - 1
            Call SplineSub(A, sx, sy)
            t = 0
            nt = 1.0! - t
            i = A(nIndex + 1) - A(nIndex)
            vx = (dx(nIndex + 1) - dx(nIndex)) / i - ((3.0! * t * t - 1.0!) * sx(nIndex) - (3.0! * nt * nt - 1.0!) * sx(nIndex + 1)) * i / 6.0!
            vy = (dy(nIndex + 1) - dy(nIndex)) / i - ((3.0! * t * t - 1.0!) * sy(nIndex) - (3.0! * nt * nt - 1.0!) * sy(nIndex + 1)) * i / 6.0!

            vlen = 10.0# * Sqrt(vx * vx + vy * vy)
            vangle = Atan2(-vy, vx) * (180.0# / PI)

        End If
    End Sub

    ''' <summary>
    ''' Drops the points before nIndex and makes point nIndex the new start. The spline tangent
    ''' there is stored as an explicit start vector, so the curve keeps its direction at the cut.
    ''' nIndex must be below dn - 1, because segment nIndex is read.
    ''' </summary>
    Public Sub SplineCut(ByVal nIndex As Integer)
        Dim A() As Single
        Dim sx() As Single
        Dim sy() As Single
        Dim c As Single
        Dim t, nt As Single
        Dim vx, vy As Single

        Call SplineSub(A, sx, sy)
        t = 1
        nt = 1.0! - t
        c = A(nIndex + 1) - A(nIndex)
        vx = (dx(nIndex + 1) - dx(nIndex)) / c - ((3.0! * t * t - 1.0!) * sx(nIndex) - (3.0! * nt * nt - 1.0!) * sx(nIndex + 1)) * c / 6.0!
        vy = (dy(nIndex + 1) - dy(nIndex)) / c - ((3.0! * t * t - 1.0!) * sy(nIndex) - (3.0! * nt * nt - 1.0!) * sy(nIndex + 1)) * c / 6.0!

        Me.StartVecLength = 10.0# * Sqrt(vx * vx + vy * vy)
        Me.StartVector = Atan2(-vy, vx) * (180.0# / PI)

        ' UseVector becomes VECTOR_START plus whatever bits it shared with VECTOR_END_TOLINE, so
        ' the end settings survive the cut.
        Me.UseVector = VectorStyleConstants.VECTOR_START Or (Me.UseVector And VectorStyleConstants.VECTOR_END_TOLINE)

        ' After the shift, old point nIndex sits at index 0; dn * 4 is the byte size of dn Single
        ' values. The arrays keep their size, so dn = 8 and nIndex = 3 leave 5 points, the old
        ' points 3 to 7.
        dn = dn - nIndex
        RtlMoveMemorySS(dx(0), dx(nIndex), dn * 4)
        RtlMoveMemorySS(dy(0), dy(nIndex), dn * 4)

        Call CalcPoints(False)
    End Sub

    ''' <summary>
    ''' Drops the last nDelIndex points and stores the tangent at the new last point as an explicit
    ''' end vector, keeping the start flags. With dn = 10 and nDelIndex = 3, k = 5 gives the tangent
    ''' at the right end of segment 5 (point 6), and dn = 7 keeps points 0 to 6.
    ''' </summary>
    Public Sub SplineDel(ByVal nDelIndex As Integer)
        Dim A() As Single
        Dim sx() As Single
        Dim sy() As Single
        Dim c As Single
        Dim t, nt As Single
        Dim vx, vy As Single
        Dim k As Integer

        Call SplineSub(A, sx, sy)
        k = dn - 2 - nDelIndex
        t = 0
        nt = 1.0! - t
        c = A(k + 1) - A(k)
        vx = (dx(k + 1) - dx(k)) / c - ((3.0! * t * t - 1.0!) * sx(k) - (3.0! * nt * nt - 1.0!) * sx(k + 1)) * c / 6.0!
        vy = (dy(k + 1) - dy(k)) / c - ((3.0! * t * t - 1.0!) * sy(k) - (3.0! * nt * nt - 1.0!) * sy(k + 1)) * c / 6.0!

        Me.EndVecLength = 10.0# * Sqrt(vx * vx + vy * vy)
        Me.EndVector = Atan2(-vy, vx) * (180.0# / PI)

        Me.UseVector = (Me.UseVector And VectorStyleConstants.VECTOR_START_FROMLINE) Or VectorStyleConstants.VECTOR_END

        ' Only the count shrinks; the dropped values remain in dx/dy beyond dn.
        dn = dn - nDelIndex
        Call CalcPoints(False)
    End Sub

    ''' <summary>
    ''' Splits the curve at the level Y and adds to c a new curve figure for each stretch on the
    ''' kept side: y &lt;= Y when vSignum is 1, y &gt;= Y when it is -1. Each segment is sampled at
    ''' 1000 parameter steps through SplInt2. A piece keeps the original points it passes plus
    ''' points near where it enters and leaves the kept side. Pieces with fewer than two points are
    ''' dropped.
    ''' </summary>
    Public Sub SplineUpDown(ByVal Y As Single, ByVal c As MfPageObj, ByVal vSignum As Single)
        Dim A() As Single
        Dim sx() As Single
        Dim sy() As Single
        Dim newFigure As Boolean
        Dim firstFlag, lastFlag As Boolean
        Dim f As MfMake = Nothing
        Dim i, j As Integer
        Dim t As Single

        Call SplineSub(A, sx, sy)
        i = 0
        Do
            ' j / 1000.0 runs from 0 to 0.999, and j = 0 is treated as point i itself. A segment's
            ' far end is therefore reached as j = 0 of the next segment or, for the last point,
            ' after the loop.
            For j = 0 To 1000 - 1
                t = SplInt2(A, dy, sy, i, j / 1000.0#)
                If vSignum * t <= vSignum * Y Then
                    ' A new figure starts only when no run is open; it takes this figure's style
                    ' and an empty FundType.
                    newFigure = f Is Nothing
                    If newFigure Then
                        newFigure = True
                        f = New MfMake
                        f.FigType = FigTypeConstants.FIG_CURVE
                        f.FundType = ""
                        Call CopyStyle(f, Me)
                    End If
                    ' At a segment start the exact original point is added instead of a sample, so
                    ' the pieces keep the source points.
                    If j = 0 Then
                        Call f.AddData(dx(i), dy(i))
                        ' A run that starts at the curve's first point inherits the start tangent
                        ' if one was set; otherwise firstFlag asks for one to be derived after
                        ' clipping.
                        If i = 0 Then
                            If (Me.UseVector And VectorStyleConstants.VECTOR_START_FROMLINE) <> 0 Then
                                f.UseVector = Me.UseVector And VectorStyleConstants.VECTOR_START_FROMLINE
                                f.StartVector = Me.StartVector
                                f.StartVecLength = Me.StartVecLength
                            Else
                                firstFlag = True
                            End If
                        End If
                    Else
                        ' Inside a run only the first sample of a newly started figure is added;
                        ' later samples in the run are skipped, and only original points extend
                        ' the figure.
                        If newFigure Then
                            Call f.AddData(SplInt2(A, dx, sx, i, j / 1000.0#), t)
                        End If
                    End If
                Else
                    ' Leaving the kept side closes the run. A point at the previous step is added
                    ' if this segment had one, and the figure is stored only with at least two
                    ' points.
                    If Not f Is Nothing Then
                        If j > 1 Then
                            Call f.AddData(SplInt2(A, dx, sx, i, (j - 1) / 1000.0#), t)
                        End If
                        If f.DataCount >= 2 Then
                            Call c.Add(f)
                        End If
                        f = Nothing
                    End If
                End If
            Next j
            i += 1
        Loop While i < dn - 1
        ' The sampling loop never reaches the last original point, so it is added here when it
        ' lies on the kept side and a run is open; that run then inherits the end tangent or sets
        ' lastFlag.
        If vSignum * dy(dn - 1) <= vSignum * Y AndAlso Not f Is Nothing Then
            Call f.AddData(dx(dn - 1), dy(dn - 1))
            If (Me.UseVector And VectorStyleConstants.VECTOR_END_TOLINE) <> 0 Then
                f.UseVector = Me.UseVector And VectorStyleConstants.VECTOR_END_TOLINE
                f.EndVector = Me.EndVector
                f.EndVecLength = Me.EndVecLength
            Else
                lastFlag = True
            End If
        End If
        If Not f Is Nothing Then
            If f.DataCount >= 2 Then
                Call c.Add(f)
            End If
        End If

        ' A flagged first or last piece with only two points gets the source curve's tangent at
        ' its first or last point as an explicit vector, keeping its direction there. c.Item is
        ' 1-based, so Item(1) and Item(nc) are the first and last figures in c.
        Dim nc As Integer = c.Count()
        Dim vlen1, vangle1 As Single
        If nc > 0 Then
            If firstFlag AndAlso c.Item(1).DataCount = 2 Then
                Call SplineVectors(0, vlen1, vangle1)
                c.Item(1).UseVector = VectorStyleConstants.VECTOR_START Or (c.Item(1).UseVector And VectorStyleConstants.VECTOR_END_TOLINE)
                c.Item(1).StartVecLength = vlen1
                c.Item(1).StartVector = vangle1
            End If
            If lastFlag AndAlso c.Item(nc).DataCount = 2 Then
                Call SplineVectors(dn - 1, vlen1, vangle1)
                c.Item(nc).UseVector = (c.Item(nc).UseVector And VectorStyleConstants.VECTOR_START_FROMLINE) Or VectorStyleConstants.VECTOR_END
                c.Item(nc).EndVecLength = vlen1
                c.Item(nc).EndVector = vangle1
            End If
            ' Every figure in c is recomputed, including any that were in c before this call.
            For i = 1 To nc
                Call c.Item(i).CalcPoints(False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Performs the same clipping as SplineUpDown with x and y swapped: the curve is split at X,
    ''' keeping x &lt;= X when vSignum is 1 and x &gt;= X when it is -1.
    ''' </summary>
    Public Sub SplineLeftRight(ByVal X As Single, ByVal c As MfPageObj, ByVal vSignum As Single)
        Dim A() As Single
        Dim sx() As Single
        Dim sy() As Single
        Dim newFigure As Boolean
        Dim firstFlag, lastFlag As Boolean
        Dim f As MfMake = Nothing
        Dim i, j As Integer
        Dim t As Single

        Call SplineSub(A, sx, sy)

        i = 0
        Do
            For j = 0 To 1000 - 1
                t = SplInt2(A, dx, sx, i, j / 1000.0#)
                If vSignum * t <= vSignum * X Then
                    newFigure = f Is Nothing
                    If newFigure Then
                        newFigure = True
                        f = New MfMake
                        f.FigType = FigTypeConstants.FIG_CURVE
                        f.FundType = ""
                        Call CopyStyle(f, Me)
                    End If
                    If j = 0 Then
                        Call f.AddData(dx(i), dy(i))
                        If i = 0 Then
                            If (Me.UseVector And VectorStyleConstants.VECTOR_START_FROMLINE) <> 0 Then
                                f.UseVector = Me.UseVector And VectorStyleConstants.VECTOR_START_FROMLINE
                                f.StartVector = Me.StartVector
                                f.StartVecLength = Me.StartVecLength
                            Else
                                firstFlag = True
                            End If
                        End If
                    Else
                        If newFigure Then
                            Call f.AddData(t, SplInt2(A, dy, sy, i, j / 1000.0#))
                        End If
                    End If
                Else
                    If Not f Is Nothing Then
                        If j > 1 Then
                            Call f.AddData(t, SplInt2(A, dy, sy, i, (j - 1) / 1000.0#))
                        End If

                        If f.DataCount >= 2 Then
                            Call c.Add(f)
                        End If
                        f = Nothing
                    End If
                End If
            Next j
            i += 1
        Loop While i < dn - 1
        If vSignum * dx(dn - 1) <= vSignum * X AndAlso Not f Is Nothing Then
            Call f.AddData(dx(dn - 1), dy(dn - 1))
            If (Me.UseVector And VectorStyleConstants.VECTOR_END_TOLINE) <> 0 Then
                f.UseVector = Me.UseVector And VectorStyleConstants.VECTOR_END_TOLINE
                f.EndVector = Me.EndVector
                f.EndVecLength = Me.EndVecLength
            Else
                lastFlag = True
            End If
        End If
        If Not f Is Nothing Then
            If f.DataCount >= 2 Then
                Call c.Add(f)
            End If
        End If

        Dim nc As Integer = c.Count()
        Dim vlen1, vangle1 As Single
        If nc > 0 Then
            If firstFlag AndAlso c.Item(1).DataCount = 2 Then
                Call SplineVectors(0, vlen1, vangle1)
                c.Item(1).UseVector = VectorStyleConstants.VECTOR_START Or (c.Item(1).UseVector And VectorStyleConstants.VECTOR_END_TOLINE)
                c.Item(1).StartVecLength = vlen1
                c.Item(1).StartVector = vangle1
            End If
            If lastFlag AndAlso c.Item(nc).DataCount = 2 Then
                Call SplineVectors(dn - 1, vlen1, vangle1)
                c.Item(nc).UseVector = (c.Item(nc).UseVector And VectorStyleConstants.VECTOR_START_FROMLINE) Or VectorStyleConstants.VECTOR_END
                c.Item(nc).EndVecLength = vlen1
                c.Item(nc).EndVector = vangle1
            End If
            For i = 1 To nc
                Call c.Item(i).CalcPoints(False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives the largest x of the projected points zpx when zn &gt; 0; otherwise gives the stored
    ''' dxmax of the data points.
    ''' </summary>
    Public Function MaxZX() As Single
        If zn > 0 Then
            MaxZX = zpx(0)
            For i As Integer = 0 To zn - 1
                If zpx(i) > MaxZX Then MaxZX = zpx(i)
            Next
        Else
            MaxZX = dxmax
        End If
    End Function

    ''' <summary>
    ''' Returns the y paired with the largest x, taken from zpx/zpy when projected points exist and
    ''' from dx/dy otherwise. The strict &gt; keeps the first index on ties, so x values 2, 5, 5
    ''' return the y of index 1.
    ''' </summary>
    Public Function MaxZX_Y() As Single
        Dim v2 As Single
        Dim i2 As Integer
        If zn > 0 Then
            v2 = zpx(0)
            For i As Integer = 0 To zn - 1
                If zpx(i) > v2 Then
                    v2 = zpx(i)
                    i2 = i
                End If
            Next
            MaxZX_Y = zpy(i2)
        Else
            v2 = dx(0)
            For i As Integer = 0 To dn - 1
                If dx(i) > v2 Then
                    v2 = dx(i)
                    i2 = i
                End If
            Next
            MaxZX_Y = dy(i2)
        End If
    End Function

    ''' <summary>
    ''' Gives the smallest x of zpx, or dxmin when there are no projected points.
    ''' </summary>
    Public Function MinZX() As Single
        If zn > 0 Then
            MinZX = zpx(0)
            For i As Integer = 0 To zn - 1
                If zpx(i) < MinZX Then MinZX = zpx(i)
            Next
        Else
            MinZX = dxmin
        End If
    End Function

    ''' <summary>
    ''' Returns the y of the point with the smallest x, from zpx/zpy when zn &gt; 0; ties keep the
    ''' first index.
    ''' </summary>
    Public Function MinZX_Y() As Single
        Dim v2 As Single
        Dim i2 As Integer
        If zn > 0 Then
            v2 = zpx(0)
            For i As Integer = 0 To zn - 1
                If zpx(i) < v2 Then
                    v2 = zpx(i)
                    i2 = i
                End If
            Next
            MinZX_Y = zpy(i2)
        Else
            v2 = dx(0)
            For i As Integer = 0 To dn - 1
                If dx(i) < v2 Then
                    v2 = dx(i)
                    i2 = i
                End If
            Next
            MinZX_Y = dy(i2)
        End If
    End Function

    ''' <summary>
    ''' Gives the largest y of zpy, or dymax when there are no projected points.
    ''' </summary>
    Public Function MaxZY() As Single
        If zn > 0 Then
            MaxZY = zpy(0)
            For i As Integer = 0 To zn - 1
                If zpy(i) > MaxZY Then MaxZY = zpy(i)
            Next
        Else
            MaxZY = dymax
        End If
    End Function

    ''' <summary>
    ''' Returns the x of the point with the largest y, from zpx/zpy when zn &gt; 0, else from dx/dy;
    ''' ties keep the first index.
    ''' </summary>
    Public Function MaxZY_X() As Single
        Dim v2 As Single
        Dim i2 As Integer
        If zn > 0 Then
            v2 = zpy(0)
            For i As Integer = 0 To zn - 1
                If zpy(i) > v2 Then
                    v2 = zpy(i)
                    i2 = i
                End If
            Next
            MaxZY_X = zpx(i2)
        Else
            v2 = dy(0)
            For i As Integer = 0 To dn - 1
                If dy(i) > v2 Then
                    v2 = dy(i)
                    i2 = i
                End If
            Next
            MaxZY_X = dx(i2)
        End If
    End Function

    ''' <summary>
    ''' Gives the smallest y of zpy, or dymin when there are no projected points.
    ''' </summary>
    Public Function MinZY() As Single
        If zn > 0 Then
            MinZY = zpy(0)
            For i As Integer = 0 To zn - 1
                If zpy(i) < MinZY Then MinZY = zpy(i)
            Next
        Else
            MinZY = dymin
        End If
    End Function

    ''' <summary>
    ''' Returns the x of the point with the smallest y; ties keep the first index.
    ''' </summary>
    Public Function MinZY_X() As Single
        Dim v2 As Single
        Dim i2 As Integer
        If zn > 0 Then
            v2 = zpy(0)
            For i As Integer = 0 To zn - 1
                If zpy(i) < v2 Then
                    v2 = zpy(i)
                    i2 = i
                End If
            Next
            MinZY_X = zpx(i2)
        Else
            v2 = dy(0)
            For i As Integer = 0 To dn - 1
                If dy(i) < v2 Then
                    v2 = dy(i)
                    i2 = i
                End If
            Next
            MinZY_X = dx(i2)
        End If
    End Function

    ''' <summary>
    ''' Picks one color to stand for the figure: the text color when it has a caption, otherwise the
    ''' first child's color for a group (0 with no children), otherwise MfHead's line color. For an
    ''' invisible line whose first child is a line marker, the marker's fill color is used, or its
    ''' line color when the fill is transparent.
    ''' </summary>
    Public Function GetTypicalColor() As Integer
        ' Len is nonzero for a non-empty caption, which If treats as True.
        If Len(Me.Caption) Then
            GetTypicalColor = Me.m_TextColor
        ElseIf Me.FigType = FigTypeConstants.FIG_GROUP Then
            If Me.ChildrenCount Then
                GetTypicalColor = Me.Children.Item(1).GetTypicalColor()
            Else
                GetTypicalColor = 0
            End If
        Else
            GetTypicalColor = Me.MfHead.LineColor
            If Me.LineStyle = LineStyleConstants.Invisible Then
                If Me.ChildrenCount <> 0 Then
                    If Me.Children.Item(1).IsLineMarker Then
                        If Me.Children.Item(1).FillStyle <> FillStyleConstants.FSTransparent Then
                            GetTypicalColor = Me.Children.Item(1).FillColor
                        Else
                            GetTypicalColor = Me.Children.Item(1).LineColor
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Climbs MfParent to the outermost figure and returns its IsLineMarker, so every member of one
    ''' tree gives the same answer.
    ''' </summary>
    Public Function IsLineMarker2() As Boolean
        If Me.MfParent Is Nothing Then
            IsLineMarker2 = Me.IsLineMarker
        Else
            IsLineMarker2 = Me.MfParent.IsLineMarker2()
        End If
    End Function

    ''' <summary>
    ''' Snaps points to multiples of nGrid. Lines are rounded point by point, and groups pass the
    ''' call to each child only when FundType is empty. Data sources and any other figure type are
    ''' left unchanged.
    ''' </summary>
    Public Sub AlignToGrid(ByVal nGrid As Single)
        Dim i As Integer
        Dim w As Single

        If Me.FigType = FigTypeConstants.FIG_DATASOURCE Then
        ElseIf Me.FigType = FigTypeConstants.FIG_GROUP Then
            If Me.FundType = "" Then
                For Each obj2 As MfMake In Me.Children
                    Call obj2.AlignToGrid(nGrid)
                Next obj2
            End If
        ElseIf Me.FigType = FigTypeConstants.FIG_LINE Then
            ' Adding half a grid and then flooring rounds to the nearest multiple, with halves
            ' going up: with nGrid 10, 14.9 becomes 10, 15 becomes 20 and -5.1 becomes -10.
            w = 0.5 * nGrid
            For i = 0 To dn - 1
                dx(i) = nGrid * Int((dx(i) + w) / nGrid)
                dy(i) = nGrid * Int((dy(i) + w) / nGrid)
            Next i
            Call CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' Projects the 3D vertex buffers onto the view plane, appends the 2D points to this figure,
    ''' then empties the buffers. SinR/CosR rotate within the x-y plane and sinQ/cosQ tilt the
    ''' result. bIgnoreX and bIgnoreY select fixed views that keep x or y as is; otherwise zm &gt; 0
    ''' gives a perspective and zm &lt;= 0 a parallel projection.
    ''' </summary>
    Public Sub CoordinateToData(ByVal kx As Double, ByVal ky As Double, ByVal kz As Double, _
    ByVal qxMin As Double, ByVal qyMin As Double, ByVal qzMin As Double, _
    ByVal qxMax As Double, ByVal qyMax As Double, ByVal qzMax As Double, _
    ByVal SinR As Double, ByVal CosR As Double, ByVal sinQ As Double, ByVal cosQ As Double, _
    ByVal bIgnoreX As Boolean, ByVal bIgnoreY As Boolean, ByVal zm As Double)
        ' Each parallel iteration writes only its own index in these arrays, so the loops share no
        ' written slot; the Double results are narrowed to Single when stored.
        Dim zpx1(vtn - 1), zpy1(vtn - 1) As Single
        If bIgnoreX Then
            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)
                                     'Coordinate rotation (-theta)
                                     Dim qx1 As Double = CosR * y + SinR * z
                                     Dim qy1 As Double = -SinR * y + CosR * z
                                     Dim qx As Double = x
                                     Dim qy As Double = cosQ * qx1 - sinQ * qy1
                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)
        ElseIf bIgnoreY Then
            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)
                                     'Coordinate rotation (-theta)
                                     Dim qx1 As Double = CosR * x - SinR * z
                                     Dim qx As Double = CosR * qx1 - SinR * z
                                     Dim qy As Double = y
                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)
        ElseIf zm > 0.0# Then 'Perspective Projection
            ' For perspective, the eight corners of the scaled box are rotated like the vertices
            ' to find the extents of the rotated box. Each corner lies at 0 or at k times the axis
            ' range on each axis, with y negated.
            Dim dccx As Double
            Dim dccy As Double
            Dim dccz As Double
            Dim dzmax As Double
            Dim dzmin As Double
            Dim dczmax As Double
            Dim dzmax1, dzmin1, dzcen1, dzdist As Double
            Dim iTmpX(1) As Double
            Dim iTmpY(1) As Double
            Dim iTmpZ(1) As Double
            dccx = 1.0# * 10 ^ 300
            dzmax = -1.0# * 10 ^ 300
            dccy = 1.0# * 10 ^ 300
            dzmin = -1.0# * 10 ^ -300
            dccz = 1.0# * 10 ^ 300
            dczmax = -1.0# * 10 ^ 300

            iTmpX(1) = kx * (qxMax - qxMin)
            iTmpY(1) = -ky * (qyMax - qyMin)
            iTmpZ(1) = kz * (qzMax - qzMin)
            For i0 As Long = 0 To 1
                For j0 As Long = 0 To 1
                    For k0 As Long = 0 To 1
                        Dim CCx As Double = iTmpX(i0)
                        Dim CCy As Double = iTmpY(j0)
                        Dim CCz As Double = iTmpZ(k0)

                        'Coordinate rotation
                        ' Coordinate rotation (-theta)
                        Dim ttmp2 As Double = CosR * CCx + SinR * CCy
                        Dim ttmp1 As Double = -SinR * CCx + CosR * CCy
                        Dim ttmp0 As Double = CCz

                        'Coordinate rotation (-phi)
                        CCx = ttmp2
                        CCy = cosQ * ttmp0 + sinQ * ttmp1
                        CCz = -sinQ * ttmp0 + cosQ * ttmp1

                        'Perspective transformation
                        If (CCx < dccx) Then dccx = CCx
                        If (CCx > dzmax) Then dzmax = CCx
                        If (CCy < dccy) Then dccy = CCy
                        If (CCy > dzmin) Then dzmin = CCy
                        If (CCz < dccz) Then dccz = CCz
                        If (CCz > dczmax) Then dczmax = CCz
                    Next k0
                Next j0
            Next i0
            ' The midpoints of the rotated extents serve as the depth origin and the projection
            ' center. dzdist sets the scaling: with rotated y from -2 to 3 and zm 10 it is 3 + 10
            ' * 5 / 10 = 8, and a larger zm brings it closer to the top extent.
            dzmax1 = (dccx + dzmax) / 2.0
            dzmin1 = (dccy + dzmin) / 2.0
            dzcen1 = (dccz + dczmax) / 2.0
            dzdist = dzmin + 10.0 * (dzmin - dccy) / zm

            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)

                                     'Coordinate rotation (-theta)
                                     Dim qx1 As Double = CosR * x + SinR * y
                                     Dim qy1 As Double = -SinR * x + CosR * y
                                     Dim qz As Double = z

                                     'Coordinate rotation (-phi)
                                     Dim qx2 As Double = qx1
                                     Dim qy2 As Double = cosQ * qz + sinQ * qy1
                                     Dim qz2 As Double = -sinQ * qz + cosQ * qy1

                                     'Perspective projection
                                     Dim dz As Double = dzmax1 - qx2
                                     Dim qx As Double = dzdist * (qy2 - dzmin1) / dz + dzmin1
                                     Dim qy As Double = dzdist * (qz2 - dzcen1) / dz + dzcen1
                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)

        Else 'Parallel Projection
            ' The parallel projection drops depth: screen x is x after the theta rotation, and
            ' screen y mixes z with the rotated y according to the tilt.
            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)

                                     'Coordinate rotation (theta)
                                     Dim qx As Double = CosR * x + SinR * y
                                     Dim qy1 As Double = -SinR * x + CosR * y
                                     Dim qz As Double = z

                                     'Coordinate rotation (phi)
                                     Dim qy As Double = cosQ * qz + sinQ * qy1
                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)
        End If

        ' Points are appended one by one in index order, so the figure keeps the vertex order
        ' despite the parallel computation.
        For i As Integer = 0 To vtn - 1
            Call Me.AddData(zpx1(i), zpy1(i))
        Next i

        ' With the buffers cleared and vtn at 0, a repeated call adds nothing until new vertices
        ' are loaded.
        vtx = Nothing
        vty = Nothing
        vtz = Nothing
        vtn = 0
    End Sub

    ''' <summary>
    ''' Marks the figure closed and appends a copy of the first point when the last point differs
    ''' from it by more than 0.0001 in x or in y. First (0,0) and last (0,0.001) differ only in y,
    ''' so (0,0) is appended and dn grows by one.
    ''' </summary>
    Public Sub CloseData()
        Me.Closed = True
        If Abs(dx(0) - dx(dn - 1)) > 0.0001 Then
            ' Capacity is extended only when dn is a multiple of BIN100; ReDim Preserve keeps the
            ' existing points while making room at index dn.
            If (dn Mod BIN100 = 0) Then
                ReDim Preserve dx(dn + BIN99), dy(dn + BIN99)
            End If
            dx(dn) = dx(0)
            dy(dn) = dy(0)
            dn += 1
        ElseIf Abs(dy(0) - dy(dn - 1)) > 0.0001 Then
            If (dn Mod BIN100 = 0) Then
                ReDim Preserve dx(dn + BIN99), dy(dn + BIN99)
            End If
            dx(dn) = dx(0)
            dy(dn) = dy(0)
            dn += 1
        End If
    End Sub

    ''' <summary>
    ''' Performs the same projection as CoordinateToData, but appends the points to mTarget and
    ''' leaves this figure's vertex buffers intact, so the same vertices can be projected again.
    ''' </summary>
    Public Sub ApplyCoordinateToData(ByVal kx As Double, ByVal ky As Double, ByVal kz As Double, _
    ByVal qxMin As Double, ByVal qyMin As Double, ByVal qzMin As Double, _
    ByVal qxMax As Double, ByVal qyMax As Double, ByVal qzMax As Double, _
    ByVal SinR As Double, ByVal CosR As Double, ByVal sinQ As Double, ByVal cosQ As Double, _
    ByVal zFloor As Double, ByVal mTarget As MfMake, _
    ByVal bIgnoreX As Boolean, ByVal bIgnoreY As Boolean, ByVal zm As Double)
        Dim zpx1(vtn - 1), zpy1(vtn - 1) As Single
        If bIgnoreX Then
            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)
                                     'Coordinate rotation (-theta)
                                     Dim qx1 As Double = CosR * y + SinR * z
                                     Dim qy1 As Double = -SinR * y + CosR * z
                                     Dim qx As Double = x
                                     Dim qy As Double = cosQ * qx1 - sinQ * qy1

                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)
        ElseIf bIgnoreY Then
            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)
                                     'Coordinate rotation (-theta)
                                     Dim qx1 As Double = CosR * x - SinR * z
                                     Dim qx As Double = CosR * qx1 - SinR * z
                                     Dim qy As Double = y
                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)
        ElseIf zm > 0.0# Then 'Perspective Projection
            Dim dccx As Double
            Dim dccy As Double
            Dim dccz As Double
            Dim dzmax As Double
            Dim dzmin As Double
            Dim dczmax As Double
            Dim dzmax1, dzmin1, dzcen1, dzdist As Double
            Dim iTmpX(1) As Double
            Dim iTmpY(1) As Double
            Dim iTmpZ(1) As Double
            dccx = 1.0# * 10 ^ 300
            dzmax = -1.0# * 10 ^ 300
            dccy = 1.0# * 10 ^ 300
            dzmin = -1.0# * 10 ^ -300
            dccz = 1.0# * 10 ^ 300
            dczmax = -1.0# * 10 ^ 300

            iTmpX(1) = kx * (qxMax - qxMin)
            iTmpY(1) = -ky * (qyMax - qyMin)
            iTmpZ(1) = kz * (qzMax - qzMin)
            For i0 As Long = 0 To 1
                For j0 As Long = 0 To 1
                    For k0 As Long = 0 To 1
                        Dim CCx As Double = iTmpX(i0)
                        Dim CCy As Double = iTmpY(j0)
                        Dim CCz As Double = iTmpZ(k0)

                        'Coordinate rotation
                        ' Coordinate rotation (-theta)
                        Dim ttmp2 As Double = CosR * CCx + SinR * CCy
                        Dim ttmp1 As Double = -SinR * CCx + CosR * CCy
                        Dim ttmp0 As Double = CCz

                        'Coordinate rotation (-phi)
                        CCx = ttmp2
                        CCy = cosQ * ttmp0 + sinQ * ttmp1
                        CCz = -sinQ * ttmp0 + cosQ * ttmp1

                        'Perspective transformation
                        If (CCx < dccx) Then dccx = CCx
                        If (CCx > dzmax) Then dzmax = CCx
                        If (CCy < dccy) Then dccy = CCy
                        If (CCy > dzmin) Then dzmin = CCy
                        If (CCz < dccz) Then dccz = CCz
                        If (CCz > dczmax) Then dczmax = CCz
                    Next k0
                Next j0
            Next i0
            dzmax1 = (dccx + dzmax) / 2.0
            dzmin1 = (dccy + dzmin) / 2.0
            dzcen1 = (dccz + dczmax) / 2.0
            dzdist = dzmin + 10.0 * (dzmin - dccy) / zm

            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)

                                     'Coordinate rotation (-theta)
                                     Dim qx1 As Double = CosR * x + SinR * y
                                     Dim qy1 As Double = -SinR * x + CosR * y
                                     Dim qz As Double = z

                                     'Coordinate rotation (-phi)
                                     Dim qx2 As Double = qx1
                                     Dim qy2 As Double = cosQ * qz + sinQ * qy1
                                     Dim qz2 As Double = -sinQ * qz + cosQ * qy1

                                     'Perspective projection
                                     Dim dz As Double = dzmax1 - qx2
                                     Dim qx As Double = dzdist * (qy2 - dzmin1) / dz + dzmin1
                                     Dim qy As Double = dzdist * (qz2 - dzcen1) / dz + dzcen1

                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)

        Else 'Parallel Projection
            Parallel.For(0, vtn, Sub(i As Integer)
                                     Dim x As Double = vtx(i)
                                     Dim y As Double = vty(i)
                                     Dim z As Double = vtz(i)

                                     'Coordinate rotation (theta)
                                     Dim qx As Double = CosR * x + SinR * y
                                     Dim qy1 As Double = -SinR * x + CosR * y
                                     Dim qz As Double = z

                                     'Coordinate rotation (phi)
                                     Dim qy As Double = cosQ * qz + sinQ * qy1
                                     zpx1(i) = qx
                                     zpy1(i) = qy
                                 End Sub)
        End If

        ' Points go to mTarget in vertex order, after all parallel work has finished.
        With mTarget
            For i As Integer = 0 To vtn - 1
                Call .AddData(zpx1(i), zpy1(i))
            Next i
        End With
    End Sub

End Class
