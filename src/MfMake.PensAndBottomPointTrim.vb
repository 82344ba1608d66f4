' Edits the vertex arrays dx and dy (count dn) of line and curve figures against a horizontal
' limit, and supplies the pen, brush, arrow and distance helpers used when drawing them.
' BottomAlignPoints and TopAlignPoints clamp y values, BottomDeletePoints removes or flattens
' vertices past the limit, and BottomTrimPoints cuts the polyline at the limit. Group figures with
' an empty FundType pass each of these calls on to their Children. In modes above 0 the editors
' need x to run one way, so a descending figure is flipped to ascending first and put back in its
' original direction before returning. Each edit that goes through ends with CalcPoints(False),
' directly or through RemoveOverwrappedPoints, which also merges repeated neighbours.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Friend Class MfMake


    ''' <summary>
    ''' Pulls one end of a polyline back so an arrow head can be drawn there; i = 0 works on the
    ''' start, any other i is taken as the end vertex and searched backward, and n is the point
    ''' count searched from the start.
    ''' </summary>
    Private Sub PrepareArrow(Style As ArrowStyleConstants, ByRef pts(,) As Single, n As Integer, ByRef i As Integer, ByRef X As Single, ByRef Y As Single, lw As Single)
        Dim r As Single
        Dim x1 As Single
        Dim y1 As Single
        Dim th As Single
        Dim j As Integer
        Dim bArrowed As Boolean
        ' Circle and stop heads leave the points unchanged; X and Y just report the end vertex.
        If Style = ArrowStyleConstants.ARROW_CIRCLE OrElse
            Style = ArrowStyleConstants.ARROW_SMALLCIRCLE OrElse
            Style = ArrowStyleConstants.ARROW_STOP OrElse
            Style = ArrowStyleConstants.ARROW_CIRCLE2 OrElse
            Style = ArrowStyleConstants.ARROW_SMALLCIRCLE2 OrElse
            Style = ArrowStyleConstants.ARROW_SEMISTOP_A OrElse
            Style = ArrowStyleConstants.ARROW_SEMISTOP_B Then
            X = pts(0, i)
            Y = pts(1, i)
            Exit Sub
        End If

        ' Triangle styles pull back by the head's depth along the line, ArrowLength ×
        ' cos(ArrowAngle), and sharp styles by half of it; other styles keep the passed lw. E.g.
        ' ArrowLength 10 at 30° gives about 8.66, or 4.33 for sharp.
        r = ArrowAngle * (PI / 180)
        If Style = ArrowStyleConstants.ARROW_TRIANGLE Or Style = ArrowStyleConstants.ARROW_TRIANGLE2 Then
            lw = ArrowLength * Cos(r)
        ElseIf Style = ArrowStyleConstants.ARROW_SHARP Or Style = ArrowStyleConstants.ARROW_SHARP2 Then
            lw = ArrowLength * Cos(r) * 0.5
        End If
        ' Finds the first vertex j at least lw from the start, comparing squared distances to
        ' avoid a square root. Vertex j-1 is moved onto the ray from the old start toward j,
        ' exactly lw away, i returns its index and X, Y return its coordinates before the move.
        ' E.g. (0,0),(3,0),(10,0) with lw 5: j = 2, i = 1, X,Y = (3,0) and point 1 becomes (5,0).
        If i = 0 Then
            x1 = pts(0, 0)
            y1 = pts(1, 0)
            j = 1
            Do While j < n
                If Square(pts(0, j) - pts(0, 0), pts(1, j) - pts(1, 0)) >= lw * lw Then
                    th = Atan2(pts(1, j) - pts(1, 0), pts(0, j) - pts(0, 0))
                    i = j - 1
                    X = pts(0, i)
                    Y = pts(1, i)
                    pts(0, i) = x1 + lw * Cos(th)
                    pts(1, i) = y1 + lw * Sin(th)
                    bArrowed = True

                    Exit Do
                End If
                j = j + 1
            Loop
            ' If no vertex is far enough, i and the points stay unchanged.
            If bArrowed = False Then
                X = pts(0, i)
                Y = pts(1, i)
            End If
        Else
            x1 = pts(0, i)
            y1 = pts(1, i)
            ' Mirror of the start case: searches backward from vertex i and moves vertex j+1 onto
            ' the ray toward j, lw from the end.
            j = i - 1
            Do While j >= 0
                If Square(pts(0, j) - pts(0, i), pts(1, j) - pts(1, i)) >= lw * lw Then
                    th = Atan2(pts(1, j) - pts(1, i), pts(0, j) - pts(0, i))
                    i = j + 1
                    X = pts(0, i)
                    Y = pts(1, i)
                    pts(0, i) = x1 + lw * Cos(th)
                    pts(1, i) = y1 + lw * Sin(th)
                    bArrowed = True

                    Exit Do
                End If
                j = j - 1
            Loop
            If bArrowed = False Then
                X = pts(0, i)
                Y = pts(1, i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a pen of width lw, style ls and colour lc, selects it into hdc and returns its
    ''' handle, with the previous pen in hPenOld, which is 0 when creation failed and nothing was
    ''' selected.
    ''' </summary>
    Private Function SelectPen(hdc As Integer, lw As Single, ls As Integer, lc As Integer,
                        ByRef hPenOld As Integer) As Integer
        Const PS_GEOMETRIC As Integer = &H10000
        Const PS_ENDCAP_ROUND As Integer = &H0
        Const PS_ENDCAP_SQUARE As Integer = &H100
        Const PS_ENDCAP_FLAT As Integer = &H200
        Const PS_JOIN_ROUND As Integer = &H0
        Const PS_JOIN_BEVEL As Integer = &H1000
        Const PS_JOIN_MITER As Integer = &H2000
        Dim hPen As Integer
        ' Laid out as a LOGBRUSH (style, colour, hatch) for ExtCreatePen.
        Dim lBrush(3) As Integer
        Dim nPen As GeometricPenConstants

        lBrush(0) = 0        '  this must be 0 to specify solid fill
        lBrush(1) = lc
        ' Pen style values above 6 fall back to style 0.
        If ls > 6 Then ls = 0

        ' Only EMF output uses geometric pens, whose end cap and join come from the GPEN bits of
        ' GeometricPen; any other output gets a plain CreatePen.
        If pubOutEMF Then
            nPen = GeometricPen And GeometricPenConstants.GPEN_MASK
            Select Case nPen
                Case GeometricPenConstants.GPEN_ROUND
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_ROUND Or PS_JOIN_ROUND, lw, lBrush(0), 0, 0)
                    ' The matching PostScript pair (cap 0 butt, 1 round, 2 square; join 0 miter, 1
                    ' round, 2 bevel) is written to the EPS file only when the pen kind differs
                    ' from geometricEPS, which remembers the last kind written, so repeated pens
                    ' add no lines.
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "1 setlinecap 1 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_RECT
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_SQUARE Or PS_JOIN_MITER, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "2 setlinecap 0 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_FLAT
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_FLAT Or PS_JOIN_BEVEL, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "0 setlinecap 2 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_COMPLEX
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_ROUND Or PS_JOIN_MITER, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "1 setlinecap 0 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_EROUND_JFLAT
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_ROUND Or PS_JOIN_BEVEL, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "1 setlinecap 2 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_ERECT_JROUND
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_SQUARE Or PS_JOIN_ROUND, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "2 setlinecap 1 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_ERECT_JFLAT
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_SQUARE Or PS_JOIN_BEVEL, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "2 setlinecap 2 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_EFLAT_JROUND
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_FLAT Or PS_JOIN_ROUND, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "0 setlinecap 1 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                Case GeometricPenConstants.GPEN_EFLAT_JRECT
                    hPen = ExtCreatePen(ls Or PS_GEOMETRIC Or PS_ENDCAP_FLAT Or PS_JOIN_MITER, lw, lBrush(0), 0, 0)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "0 setlinecap 0 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
                ' Other pen kinds get a cosmetic pen, and EPS is given round caps and joins.
                Case Else
                    hPen = CreatePen(ls, lw, lc)
                    If fidEPS Then
                        If geometricEPS <> CInt(nPen) Then
                            PrintLine(fidEPS, "1 setlinecap 1 setlinejoin")
                            geometricEPS = CInt(nPen)
                        End If
                    End If
            End Select
            ' If ExtCreatePen fails, a plain pen is tried instead.
            If hPen = 0 Then
                hPen = CreatePen(ls, lw, lc)
            End If
        Else
            hPen = CreatePen(ls, lw, lc)
        End If

        If hPen Then
            hPenOld = modMain.SelectObject(hdc, hPen)
        Else
            hPenOld = 0
        End If
        SelectPen = hPen
    End Function

    ''' <summary>
    ''' Creates a brush from fill style fs and colour fc, selects it into hdc and returns it, with
    ''' the previous brush in hBrushOld, which is 0 when creation failed.
    ''' </summary>
    Private Function SelectBrush(hdc As Integer, fs As Integer, fc As Integer, ByRef hBrushOld As Integer) As Integer
        Dim hBrush As Integer
        Dim lBrush(2) As Integer

        ' fs 0 is a solid brush in fc, fs 1 a hollow brush with no colour, and fs 2 and up a
        ' hatched brush in fc with hatch index fs - 2, so fs 3 gives hatch 1.
        Select Case fs
            Case 0
                lBrush(0) = 0
                lBrush(1) = fc
            Case 1
                lBrush(0) = 1
            Case Else
                lBrush(0) = 2
                lBrush(1) = fc
                lBrush(2) = fs - 2
        End Select
        hBrush = CreateBrushIndirect(lBrush(0))

        If hBrush Then
            hBrushOld = modMain.SelectObject(hdc, hBrush)
        Else
            hBrushOld = 0
        End If
        SelectBrush = hBrush
    End Function

    ''' <summary>
    ''' Returns the perpendicular distance from (p, q) to the infinite line through vertices Index
    ''' and Index + 1, not to the segment between them.
    ''' </summary>
    Private Function DistanceToLine(Index As Integer, p As Single, q As Single) As Single
        Dim a As Single
        Dim b As Single

        ' A vertical line has no slope, so the distance is just the x difference; this also covers
        ' two vertices with equal x.
        If dx(Index) = dx(Index + 1) Then
            DistanceToLine = Abs(dx(Index) - p)
        Else
            ' Otherwise the line is y = a·x + b and the distance is |a·p − q + b| / √(1 + a²);
            ' e.g. through (0,0) and (1,1), the point (1,0) gives 1/√2 ≈ 0.707.
            a = (dy(Index + 1) - dy(Index)) / (dx(Index + 1) - dx(Index))
            b = dy(Index) - a * dx(Index)
            DistanceToLine = Abs(a * p - q + b) / Sqrt(1 + a * a)
        End If
    End Function

    ''' <summary>
    ''' Returns the smallest DistanceToLine over the zn - 1 lines through consecutive vertices; with
    ''' zn below 2 the loop is empty and 0 is returned.
    ''' </summary>
    Private Function MinDistanceToLine(X As Single, Y As Single) As Single
        Dim buff As Single
        Dim th As Single
        Dim i As Integer

        For i = 0 To zn - 2
            buff = DistanceToLine(i, X, Y)
            ' The first line seeds th, so no sentinel start value is needed.
            If i = 0 OrElse buff < th Then
                th = buff
            End If
        Next
        MinDistanceToLine = th
    End Function

    ''' <summary>
    ''' Squared length of (X, Y), used to compare distances without a square root.
    ''' </summary>
    Private Function Square(X As Single, Y As Single) As Single
        Square = X * X + Y * Y
    End Function

    ''' <summary>
    ''' Drops each vertex equal in both x and y to the last kept one, so only consecutive repeats
    ''' merge; e.g. (1,1),(1,1),(2,3),(1,1) becomes (1,1),(2,3),(1,1). Vertex 0 is always kept, so
    ''' dn must be at least 1.
    ''' </summary>
    Private Sub RemoveOverwrappedPoints()
        Dim nn As Integer
        Dim j As Integer
        Dim bdx() As Single
        Dim bdy() As Single
        Dim idxMax As Integer

        idxMax = UBound(dx)
        ReDim bdx(idxMax)
        ReDim bdy(idxMax)
        bdx(0) = dx(0)
        bdy(0) = dy(0)
        nn = 0
        For j = 1 To dn - 1
            If dx(j) <> bdx(nn) Or dy(j) <> bdy(nn) Then
                nn = nn + 1
                bdx(nn) = dx(j)
                bdy(nn) = dy(j)
            End If
        Next
        dn = nn + 1
        ' Copies the kept vertices back, 4 bytes per Single.
        RtlMoveMemorySS(dx(0), bdx(0), 4 * dn)
        RtlMoveMemorySS(dy(0), bdy(0), 4 * dn)
        ' A single remaining vertex gets a second one offset by +10, +10, so the figure keeps at
        ' least two points.
        If dn = 1 Then
            dx(1) = dx(0) + 10
            dy(1) = dy(0) + 10
            dn = 2
        End If
        Call CalcPoints(False)
    End Sub

    ''' <summary>
    ''' Clamps each vertex with y greater than yBottom to yBottom, in the x range set by nMode: 0
    ''' all vertices, 1 x &lt; xValue, 2 x &gt; xValue, 3 xValue &lt; x &lt; xValue + xValue2,
    ''' limits excluded.
    ''' </summary>
    Public Sub BottomAlignPoints(yBottom As Single, nMode As Integer, xValue As Single, xValue2 As Single)
        Dim i As Integer
        Dim MfO As MfMake
        ' Data-source figures are never changed, and mode 3 with zero width does nothing.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If nMode = 3 Then
            If xValue2 = 0 Then Exit Sub
        End If

        ' A group with an empty FundType forwards the call to each child; figure types other than
        ' lines and curves are left alone.
        If FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each MfO In Children
                MfO.BottomAlignPoints(yBottom, nMode, xValue, xValue2)
            Next
        ElseIf FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
            Select Case nMode
                Case 0
                    For i = 0 To dn - 1
                        If dy(i) > yBottom Then dy(i) = yBottom
                    Next
                Case 1
                    For i = 0 To dn - 1
                        If dy(i) > yBottom And dx(i) < xValue Then dy(i) = yBottom
                    Next
                Case 2
                    For i = 0 To dn - 1
                        If dy(i) > yBottom And dx(i) > xValue Then dy(i) = yBottom
                    Next
                Case 3
                    For i = 0 To dn - 1
                        If dy(i) > yBottom AndAlso dx(i) > xValue And dx(i) < xValue + xValue2 Then dy(i) = yBottom
                    Next
            End Select
            ' Clamping can make neighbours equal, so repeats are merged here.
            Call RemoveOverwrappedPoints()
        End If
    End Sub

    ''' <summary>
    ''' Deletes line or curve vertices with y greater than yBottom inside the nMode range; with
    ''' bInterpolate they instead keep their x and get y on the straight line between the kept
    ''' neighbours. Returns 1 when a mode above 0 finds x changing direction or equal at both ends,
    ''' 0 otherwise; a group returns the last nonzero child result.
    ''' </summary>
    Public Function BottomDeletePoints(yBottom As Single, bInterpolate As Boolean, nMode As Integer, xValue As Single, xValue2 As Single) As Integer
        Dim i As Integer
        Dim s As Integer
        Dim E As Integer
        Dim Bgn As Integer
        Dim en As Integer
        Dim MfO As MfMake
        Dim sx() As Single
        Dim sy() As Single
        Dim n As Integer
        Dim dxbuff() As Single
        Dim dybuff() As Single
        Dim nMax As Integer
        Dim nSkip As Integer

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Function

        If nMode = 3 Then
            If xValue2 = 0 Then Exit Function
        End If

        If FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each MfO In Children
                Dim Ret As Integer = MfO.BottomDeletePoints(yBottom, bInterpolate, nMode, xValue, xValue2)
                If Ret Then BottomDeletePoints = Ret
            Next
        ElseIf FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
            ' Nothing is done when yBottom lies outside dymin..dymax.
            If yBottom < dymin Or dymax < yBottom Then Exit Function

            '左右逆順
            If nMode > 0 Then
                ' Modes above 0 find their range by x order, so a descending figure is copied
                ' reversed into sx, sy and dx, dy are flipped to ascending. n then holds dn - 1
                ' and, being nonzero, flags that the order must be put back.
                If dx(0) < dx(dn - 1) Then
                    For i = 0 To dn - 2
                        If dx(i) > dx(i + 1) Then
                            BottomDeletePoints = 1
                            Exit Function
                        End If
                    Next
                ElseIf dx(0) > dx(dn - 1) Then
                    For i = 0 To dn - 2
                        If dx(i) < dx(i + 1) Then
                            BottomDeletePoints = 1
                            Exit Function
                        End If
                    Next
                    n = dn - 1
                    ReDim sx(n)
                    ReDim sy(n)
                    For i = 0 To n
                        sx(i) = dx(n - i)
                        sy(i) = dy(n - i)
                    Next
                    RtlMoveMemorySS(dx(0), sx(0), 4 * dn)
                    RtlMoveMemorySS(dy(0), sy(0), 4 * dn)
                Else
                    BottomDeletePoints = 1
                    Exit Function
                End If
            End If


            ' Bgn..E-1 is the index range to edit. Mode 1 ends before the first vertex with x >
            ' xValue, mode 2 starts after the last vertex with x < xValue, and mode 3 does both.
            ' E.g. x = 0,1,2,3,4 with xValue 1.5 gives 0..1 in mode 1 and 2..4 in mode 2.
            Select Case nMode
                Case 0
                    Bgn = 0
                    E = dn
                Case 1
                    For i = 0 To dn - 1
                        If dx(i) > xValue Then Exit For
                    Next
                    Bgn = 0
                    E = i
                Case 2
                    For i = dn - 1 To 0 Step -1
                        If dx(i) < xValue Then Exit For
                    Next
                    Bgn = i + 1
                    E = dn
                Case 3
                    For i = dn - 1 To 0 Step -1
                        If dx(i) < xValue Then Exit For
                    Next
                    Bgn = i + 1
                    For i = 0 To dn - 1
                        If dx(i) > xValue + xValue2 Then Exit For
                    Next
                    E = i
            End Select
            ' An empty range changes nothing, but the original order is put back first.
            If Bgn = E Then
                If n Then RestoreReversedPoints(sx, sy, n)
                Exit Function
            End If

            nMax = UBound(dx)
            ReDim dxbuff(nMax)
            ReDim dybuff(nMax)

            If bInterpolate Then
                ' Vertices before the range are kept unchanged.
                If Bgn > 0 Then
                    For i = 0 To Bgn - 1
                        dxbuff(i) = dx(i)
                        dybuff(i) = dy(i)
                    Next i
                End If
                ' s is the last kept vertex (y ≤ yBottom); starting at Bgn - 1 lets the vertex
                ' just before the range anchor the first gap. When a kept vertex i follows deleted
                ' ones, each of them keeps its x and takes y from the line s→i, or dy(s) if s and
                ' i share an x.
                s = Bgn - 1
                For i = Bgn To E - 1
                    If dy(i) <= yBottom Then
                        dxbuff(i) = dx(i)
                        dybuff(i) = dy(i)
                        ' E.g. x = 0..4, y = 1,5,5,2,3 with yBottom 4: vertex 3 ends the gap 1..2
                        ' with s = 0, so vertices 1 and 2 get y 1.333 and 1.667.
                        If i > s + 1 Then
                            If s >= 0 Then
                                For en = s + 1 To i - 1
                                    dxbuff(en) = dx(en)
                                    If dx(i) = dx(s) Then
                                        dybuff(en) = dy(s)
                                    Else
                                        dybuff(en) = dy(s) + (dy(i) - dy(s)) / (dx(i) - dx(s)) * (dx(en) - dx(s))
                                    End If
                                Next en
                            Else
                                ' With no kept vertex before it, which needs Bgn = 0, the leading
                                ' deleted vertices are dropped by starting the copy at nSkip.
                                nSkip = i
                            End If
                        End If
                        s = i
                    End If
                Next i
                ' When the range stops before the end, vertex E is the right-hand anchor. When it
                ' reaches the end, trailing below-limit vertices are cut off at s. If every vertex
                ' is below, no vertex is kept.
                If E < dn Then
                    If E > s + 1 Then
                        If s >= 0 Then
                            For en = s + 1 To E - 1
                                dxbuff(en) = dx(en)
                                If dx(E) = dx(s) Then
                                    dybuff(en) = dy(s)
                                Else
                                    dybuff(en) = dy(s) + (dy(E) - dy(s)) / (dx(E) - dx(s)) * (dx(en) - dx(s))
                                End If
                            Next en
                        Else
                            nSkip = E
                        End If
                    End If
                    For i = E To dn - 1
                        dxbuff(i) = dx(i)
                        dybuff(i) = dy(i)
                    Next i
                    en = dn
                Else
                    en = s + 1
                End If
                ' Fewer than two remaining vertices is refused: the order is restored, a message
                ' shown, and dn left unchanged.
                If en - nSkip < 2 Then
                    If n Then RestoreReversedPoints(sx, sy, n)
                    GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
                    Exit Function
                Else
                    dn = en - nSkip
                End If
                ' Copies the surviving span nSkip..en-1 back; a flipped figure is written in
                ' reverse so it keeps its original direction.
                If n = 0 Then
                    RtlMoveMemorySS(dx(0), dxbuff(nSkip), 4 * dn)
                    RtlMoveMemorySS(dy(0), dybuff(nSkip), 4 * dn)
                Else
                    n = dn - 1
                    For i = 0 To n
                        dx(i) = dxbuff(nSkip + n - i)
                        dy(i) = dybuff(nSkip + n - i)
                    Next
                End If
            Else
                ' Without interpolation, kept range vertices are packed into dxbuff between the
                ' unchanged prefix and suffix, with s as the next free slot and finally the new
                ' count.
                If Bgn > 0 Then
                    For i = 0 To Bgn - 1
                        dxbuff(i) = dx(i)
                        dybuff(i) = dy(i)
                    Next i
                End If
                s = Bgn
                For i = Bgn To E - 1
                    If dy(i) <= yBottom Then
                        dxbuff(s) = dx(i)
                        dybuff(s) = dy(i)
                        s = s + 1
                    End If
                Next i
                For i = E To dn - 1
                    dxbuff(s) = dx(i)
                    dybuff(s) = dy(i)
                    s = s + 1
                Next i
                ' Same two-vertex minimum as with interpolation.
                If s < 2 Then
                    If n Then RestoreReversedPoints(sx, sy, n)
                    GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
                    Exit Function
                Else
                    dn = s
                End If
                ' Writes back, reversing again if the figure was flipped.
                If n = 0 Then
                    RtlMoveMemorySS(dx(0), dxbuff(0), 4 * dn)
                    RtlMoveMemorySS(dy(0), dybuff(0), 4 * dn)
                Else
                    n = dn - 1
                    For i = 0 To n
                        dx(i) = dxbuff(n - i)
                        dy(i) = dybuff(n - i)
                    Next
                End If
            End If

            If dn <= 1 Then
                dx(1) = dx(0) + 10
                dy(1) = dy(0) + 10
                dn = 2
            End If
            Call CalcPoints(False)

        End If
    End Function

    ''' <summary>
    ''' Cuts a line or curve at y = yBottom in the nMode range: each run of vertices at or past the
    ''' limit is replaced by the two points where the polyline crosses it, so that stretch runs
    ''' along the limit. Modes, skips and the return of 1 for x out of order are as in
    ''' BottomDeletePoints.
    ''' </summary>
    Public Function BottomTrimPoints(yBottom As Single, nMode As Integer, xValue As Single, xValue2 As Single) As Integer
        Dim i As Integer
        Dim E As Integer
        Dim Bgn As Integer
        Dim MfO As MfMake
        Dim bSuccessive As Boolean
        Dim sx() As Single
        Dim sy() As Single
        Dim n As Integer

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Function

        If nMode = 3 Then
            If xValue2 = 0 Then Exit Function
        End If

        If FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each MfO In Children
                Dim Ret As Integer
                Ret = MfO.BottomTrimPoints(yBottom, nMode, xValue, xValue2)
                If Ret Then BottomTrimPoints = Ret
            Next
        ElseIf FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
            If dymax < yBottom Or yBottom < dymin Then Exit Function

            '左右逆順
            If nMode > 0 Then
                If dx(0) < dx(dn - 1) Then
                    For i = 0 To dn - 2
                        If dx(i) > dx(i + 1) Then
                            BottomTrimPoints = 1
                            Exit Function
                        End If
                    Next
                ElseIf dx(0) > dx(dn - 1) Then
                    For i = 0 To dn - 2
                        If dx(i) < dx(i + 1) Then
                            BottomTrimPoints = 1
                            Exit Function
                        End If
                    Next
                    n = dn - 1
                    ReDim sx(n)
                    ReDim sy(n)
                    For i = 0 To n
                        sx(i) = dx(n - i)
                        sy(i) = dy(n - i)
                    Next
                    RtlMoveMemorySS(dx(0), sx(0), 4 * dn)
                    RtlMoveMemorySS(dy(0), sy(0), 4 * dn)
                Else
                    BottomTrimPoints = 1
                    Exit Function
                End If
            End If

            ' Unlike BottomDeletePoints, the range takes in one vertex beyond each x limit, so a
            ' segment crossing that limit can still be cut; E is capped at dn and Bgn at 0.
            Select Case nMode
                Case 0
                    Bgn = 0
                    E = dn
                Case 1
                    For i = 0 To dn - 1
                        If dx(i) > xValue Then Exit For
                    Next
                    Bgn = 0
                    E = i + 1
                    If E > dn Then E = dn
                Case 2
                    For i = dn - 1 To 0 Step -1
                        If dx(i) < xValue Then Exit For
                    Next
                    Bgn = i
                    If Bgn < 0 Then Bgn = 0
                    E = dn
                Case 3
                    For i = dn - 1 To 0 Step -1
                        If dx(i) < xValue Then Exit For
                    Next
                    Bgn = i
                    If Bgn < 0 Then Bgn = 0
                    For i = 0 To dn - 1
                        If dx(i) > xValue + xValue2 Then Exit For
                    Next
                    E = i + 1
                    If E > dn Then E = dn
            End Select
            If Bgn = E Then
                If n Then RestoreReversedPoints(sx, sy, n)
                Exit Function
            End If

            i = Bgn
            ' Trims each run of vertices at or below yBottom down to its two crossing points on y
            ' = yBottom. bSuccessive means vertex i-1 is in such a run. In modes 2 and 3 a start
            ' vertex left of xValue lies before the range, so it is never treated as part of a run.
            bSuccessive = (dy(i) >= yBottom AndAlso (nMode < 2 OrElse dx(i) >= xValue))
            ' E.g. (0,0),(2,4),(4,0) with yBottom 2: at vertex 1 the crossing (1,2) is inserted,
            ' then the old vertex 1 moves to the exit crossing (3,2), giving
            ' (0,0),(1,2),(3,2),(4,0).
            Do
                i = i + 1
                If i = E Then Exit Do
                If bSuccessive Then
                    ' Inside a run, another vertex past the limit makes the previous run vertex
                    ' redundant: it is removed by shifting the tail down, and i, dn and E step
                    ' back so the next pass looks at the following vertex.
                    If dy(i) >= yBottom Then
                        RtlMoveMemorySS(dx(i - 1), dx(i), (dn - i) * 4)
                        RtlMoveMemorySS(dy(i - 1), dy(i), (dn - i) * 4)
                        i = i - 1
                        dn = dn - 1
                        E = E - 1
                    Else
                        ' When the run ends, its last vertex is moved to where segment i-1→i
                        ' crosses yBottom.
                        dx(i - 1) = dx(i - 1) + (dx(i) - dx(i - 1)) * (yBottom - dy(i - 1)) / (dy(i) - dy(i - 1))
                        dy(i - 1) = yBottom
                        bSuccessive = False
                    End If
                Else
                    ' A vertex strictly past the limit starts a run; one exactly on it does not.
                    If dy(i) > yBottom Then
                        ' Unless the previous vertex already lies on the limit, a crossing point
                        ' is inserted before vertex i on the segment from i-1 to it, and i moves
                        ' on to the original vertex.
                        If dy(i - 1) <> yBottom Then
                            ' The arrays are enlarged to dn + BIN99 whenever dn is a multiple of
                            ' BIN100, before the shift adds a slot.
                            If dn Mod BIN100 = 0 Then
                                ReDim Preserve dx(dn + BIN99)
                                ReDim Preserve dy(dn + BIN99)
                            End If
                            RtlMoveMemorySS(dx(i + 1), dx(i), (dn - i) * 4)
                            RtlMoveMemorySS(dy(i + 1), dy(i), (dn - i) * 4)
                            dy(i) = yBottom
                            dx(i) = dx(i - 1) + (dx(i + 1) - dx(i - 1)) * (dy(i - 1) - yBottom) / (dy(i - 1) - dy(i + 1))
                            i = i + 1
                            dn = dn + 1
                            E = E + 1
                        End If
                        bSuccessive = True
                    End If
                End If
            Loop
            ' A run still open when the range ends leaves its vertex below the limit. Except in
            ' mode 1, that run vertex is dropped.
            If bSuccessive And nMode <> 1 Then
                If E < dn Then
                    RtlMoveMemorySS(dx(E - 1), dx(E), (dn - E) * 4)
                    RtlMoveMemorySS(dy(E - 1), dy(E), (dn - E) * 4)
                End If
                dn = dn - 1
            End If

            ' A flipped figure is reversed back using the new dn, since trimming changed the
            ' count; the old sx, sy no longer match.
            If n Then
                n = dn - 1
                ReDim sx(n)
                ReDim sy(n)
                For i = 0 To n
                    sx(i) = dx(n - i)
                    sy(i) = dy(n - i)
                Next
                RtlMoveMemorySS(dx(0), sx(0), 4 * dn)
                RtlMoveMemorySS(dy(0), sy(0), 4 * dn)
            End If

            ' Crossings can coincide with neighbours, so repeats are merged, which also calls
            ' CalcPoints.
            Call RemoveOverwrappedPoints()
        End If
    End Function

    ''' <summary>
    ''' Mirror of BottomAlignPoints: vertices with y less than yTop are raised to yTop, with the
    ''' same modes, skips and group forwarding.
    ''' </summary>
    Public Sub TopAlignPoints(yTop As Single, nMode As Integer, xValue As Single, xValue2 As Single)
        Dim i As Integer
        Dim MfO As MfMake
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If nMode = 3 Then
            If xValue2 = 0 Then Exit Sub
        End If
        If FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each MfO In Children
                Call MfO.TopAlignPoints(yTop, nMode, xValue, xValue2)
            Next
        ElseIf FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
            Select Case nMode
                Case 0
                    For i = 0 To dn - 1
                        If dy(i) < yTop Then dy(i) = yTop
                    Next
                Case 1
                    For i = 0 To dn - 1
                        If dy(i) < yTop And dx(i) < xValue Then dy(i) = yTop
                    Next
                Case 2
                    For i = 0 To dn - 1
                        If dy(i) < yTop And dx(i) > xValue Then dy(i) = yTop
                    Next
                Case 3
                    For i = 0 To dn - 1
                        If dy(i) < yTop AndAlso dx(i) > xValue And dx(i) < xValue + xValue2 Then dy(i) = yTop
                    Next
            End Select
            Call RemoveOverwrappedPoints()
        End If
    End Sub

    ''' <summary>
    ''' Puts the points back in their order before the reversal: bx and by hold the original
    ''' points 0 to nLast in reversed order.
    ''' </summary>
    Private Sub RestoreReversedPoints(ByVal bx() As Single, ByVal by() As Single, ByVal nLast As Integer)
        Dim i As Integer
        ' Only dx and dy are written; every caller runs this before changing dn, so the count
        ' still equals nLast + 1.
        For i = 0 To nLast
            dx(i) = bx(nLast - i)
            dy(i) = by(nLast - i)
        Next
    End Sub

End Class
