Option Strict Off
Option Explicit On

Partial Friend Class MfMake

    'Temporary , for new figures


    'temporary geometric coordinates of the child fig.

    'Text measurements result list

    ''' <summary>
    ''' Resizes the four frame points so they enclose the caption after rotation by FontEscapement
    ''' degrees, anchored at the old dx(0), dy(0). dx and dy need at least four elements.
    ''' </summary>
    Public Sub AutoCaptionSizeEx()
        Dim ex(3), ey(3), zx(3), zy(3) As Integer
        Dim i As Integer
        Dim cs, sn As Single
        Dim ix, iy As Integer
        Dim tx1, tx2, ty1, ty2 As Integer

        ' An empty caption leaves the frame points unchanged.
        If Len(Caption) = 0 Then
            Exit Sub
        End If

        If sctl Is Nothing Then
            sctl = New MfStr
        End If
        ' Cleared each call so earlier measurements cannot raise the maxima read below.
        sctl.Clear()

        'correct text sizes
        If pubInConvertToLine Or Not pubOutEMF Then
            '20.05.2009
            TextOutEx2(0, Caption + "<", FontSize, 1.0!, False)
        Else
            GTextOutEx2(0, Caption + "<", FontSize, 1.0!, False)
        End If

        ty2 = sctl.GetMaxW()
        ty1 = sctl.GetMaxH()
        ' Turns the measured width and height into extents around the anchor. An alignment value
        ' of 0 spans -half..+half, TA_RIGHT or TA_BOTTOM spans -size..0, and anything else spans
        ' 0..size.
        If (m_TextAlign And TextAlignConstants.TA_HORZ_MASK) = 0 Then
            ty2 = ty2 / 2
            tx1 = -ty2
        ElseIf (m_TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_RIGHT Then
            tx1 = -ty2
            ty2 = 0
        End If
        If (m_TextAlign And TextAlignConstants.TA_VERT_MASK) = 0 Then
            ty1 = ty1 / 2
            tx2 = -ty1
        ElseIf (m_TextAlign And TextAlignConstants.TA_VERT_MASK) = TextAlignConstants.TA_BOTTOM Then
            tx2 = -ty1
            ty1 = 0
        End If
        ' The factor is π/180. At 90°, a centred 100×20 caption gives corners spanning x -10..10
        ' and y -50..50.
        cs = System.Math.Cos(FontEscapement * 0.017453292519943295)
        sn = System.Math.Sin(FontEscapement * 0.017453292519943295)

        ex(0) = CInt(cs * tx1 + sn * tx2)
        ey(0) = CInt(-sn * tx1 + cs * tx2)

        ex(1) = CInt(cs * ty2 + sn * tx2)
        ey(1) = CInt(-sn * ty2 + cs * tx2)

        ex(2) = CInt(cs * ty2 + sn * ty1)
        ey(2) = CInt(-sn * ty2 + cs * ty1)

        ex(3) = CInt(cs * tx1 + sn * ty1)
        ey(3) = CInt(-sn * tx1 + cs * ty1)

        ' ix/iy now hold the minimum and tx1/ty1 the maximum of the rotated corners, reusing the
        ' earlier variables.
        ix = ex(0)
        tx1 = ix
        iy = ey(0)
        ty1 = iy

        i = 1
        Do While i <= 3
            If ex(i) < ix Then
                ix = ex(i)
            End If
            If ex(i) > tx1 Then
                tx1 = ex(i)
            End If

            If ey(i) < iy Then
                iy = ey(i)
            End If
            If ey(i) > ty1 Then
                ty1 = ey(i)
            End If
            i = i + 1
        Loop

        'copy old coordinates first:
        zx(0) = CInt(dx(0))
        zy(0) = CInt(dy(0))

        'redefine new coordinates
        dx(0) = zx(0) + ix
        ' Corner order is kept: 0 is the minimum corner, 1 the x-maximum corner, 2 the opposite
        ' corner, 3 the y-maximum corner.
        dy(0) = zy(0) + iy
        dx(1) = zx(0) + tx1
        dy(1) = zy(0) + iy
        dx(2) = zx(0) + tx1
        dy(2) = zy(0) + ty1
        dx(3) = zx(0) + ix
        dy(3) = zy(0) + ty1

        CalcPoints(False)
    End Sub


    Public Sub SetMinMax(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        dxmin = X1
        dymin = Y1
        dxmax = X2
        dymax = Y2
    End Sub


    ''' <summary>
    ''' Builds an arc through the three points dx/dy 0..2 into zdx/zdy and sets zdn. It does nothing
    ''' unless dn is exactly 3, and then zdx, zdy and zdn keep whatever they held.
    ''' </summary>
    Public Sub CalcCircle(ByRef zdx() As Single, ByRef zdy() As Single, ByRef zdn As Integer)
        'find circle center and radius

        If dn = 3 Then
            Dim cx, cy, cr, cs As Single
            Dim a, b, c, d, e, f As Single
            a = dx(0)
            b = dy(0)
            c = dx(1)
            d = dy(1)
            e = dx(2)
            f = dy(2)

            ' When all three points share the same y, or all share the same x, the three points
            ' are returned unchanged as a polyline with zdn = 3.
            If (b = d And d = f) Or (a = c And c = e) Then
                ReDim zdx(3)
                ReDim zdy(3)

                zdx(0) = dx(0)
                zdy(0) = dy(0)

                zdx(1) = dx(1)
                zdy(1) = dy(1)

                zdx(2) = dx(2)
                zdy(2) = dy(2)

                zdn = 3

                Exit Sub
            End If

            ' When the first and third points coincide, two points cannot fix the centre, so the
            ' start is moved by 0.01 in x and y.
            If a = e And b = f Then
                a = a + 0.01
                b = b + 0.01
            End If

            ' cy below divides by cbl = b - d, so equal first and second y values are moved apart
            ' by 0.01.
            If b = d Then
                b = b + 0.01
            End If

            Dim abl As Single = a - c
            Dim anl As Single = a + c
            Dim bbl As Single = c - e
            Dim bnl As Single = c + e
            Dim cbl, cnl, rbl, rnl As Single
            cbl = b - d
            cnl = b + d
            rbl = d - f
            rnl = d + f
            Dim y As Single

            ' Circumcentre from the perpendicular bisectors: anl*abl is a²-c² and cnl*cbl is
            ' b²-d². Points (0,0), (2,0), (0,2) give a centre of (1,1) and a radius of about
            ' 1.414.
            cx = (anl * abl * rbl - bnl * bbl * cbl + cnl * cbl * rbl - rnl * rbl * cbl) / 2.0! / (abl * rbl - bbl * cbl)
            cy = (anl * abl - 2.0! * cx * abl + cnl * cbl) / 2.0! / cbl
            cr = CSng(System.Math.Sqrt(System.Math.Pow(a - cx, 2) + System.Math.Pow(b - cy, 2)))
            Dim fL, t1, t2 As Single
            Dim fx As Single = a - cx
            Dim fy As Single = b - cy
            NumSet("x", fx)
            NumSet("y", fy)
            ' Angles come from the expression evaluator's atan2 using the variables x and y set
            ' just above, so fL (start), t1 (middle) and t2 (end) lie in -π..π.
            fL = Eval("atan2(y, x)").Real
            fx = c - cx
            fy = d - cy
            NumSet("x", fx)
            NumSet("y", fy)
            t1 = Eval("atan2(y, x)").Real
            fx = e - cx
            fy = f - cy
            NumSet("x", fx)
            NumSet("y", fy)
            t2 = Eval("atan2(y, x)").Real

            Dim arcFound As Boolean
            If a = e And b = f Then
                'circle: go in a metafile file counter-clockwise
                cs = 0.01!
            Else
                ' Walks counter-clockwise from the start angle in 0.1 rad steps, wrapping past π.
                ' Reaching the middle angle before the end angle makes the arc counter-clockwise.
                cs = 0.1!   'small steps of rotation
                y = fL
                Do
                    y = y + cs
                    If y > Math.PI Then
                        y = y - 2.0# * Math.PI
                    End If

                    If System.Math.Abs(y - t1) <= cs Then
                        If System.Math.Abs(y - t2) <= cs Then
                            y = y - cs
                            If y < -Math.PI Then
                                y = y + 2.0# * Math.PI
                            End If
                            ' Near both t1 and t2 at once, the walk backs up one step and
                            ' continues with a step ten times smaller.
                            cs = 0.1 * cs
                        Else
                            cs = 0.01!
                            arcFound = True
                            Exit Do
                        End If
                    End If
                Loop Until System.Math.Abs(y - t2) <= cs
                If Not arcFound Then
                    ' The end was reached without passing the middle point, so the arc runs
                    ' clockwise with a negative step.
                    cs = -0.01!
                End If
            End If

            ' Counts 0.01 rad steps from start to end in the chosen direction. The sweep is about
            ' n*cs, so a quarter turn gives n ≈ 157.
            Dim n As Integer
            y = fL
            n = 0
            If cs > 0 Then
                Do
                    y = y + cs
                    If y > Math.PI Then
                        y = y - 2.0# * Math.PI
                    End If

                    If System.Math.Abs(y - t2) <= cs Then Exit Do
                    n = n + 1
                Loop
            Else
                Do
                    y = y + cs
                    If y < -Math.PI Then
                        y = y + 2.0# * Math.PI
                    End If

                    ' cs is negative in this branch, so -cs is the positive tolerance.
                    If System.Math.Abs(y - t2) <= -cs Then Exit Do
                    n = n + 1
                Loop
            End If

            If PointMode = 0 Then
                zdn = CInt(Eval(PointStr).Real)
                If zdn < 2 Then
                    zdn = 2
                End If
                ' zdn points share the sweep equally. A count below 2 is raised to 2.
                cs = n * cs / zdn
            Else
                y = Eval(DistanceStr).Real
                If y < 0.01 Then
                    y = 0.01!
                End If
                ' Arc length divided by spacing. For radius 10, a sweep of 1.57 and spacing 2, the
                ' result is 15.7 / 2 = 7.85, and the assignment to Integer rounds it to 8.
                zdn = System.Math.Abs(n * cs * cr) / y
                If zdn < 2 Then
                    zdn = 2
                End If
                cs = n * cs / zdn
            End If
            ReDim zdx(zdn)
            ReDim zdy(zdn)
            y = fL
            Dim z As Integer
            ' The first generated point is one step past the start angle and the last lands near
            ' the end angle.
            For z = 0 To zdn - 1
                y = y + cs
                zdx(z) = (cx + cr * System.Math.Cos(y))
                zdy(z) = (cy + cr * System.Math.Sin(y))
            Next

            ' The first and last points are replaced by the exact given endpoints, so the arc
            ' always meets the input ends.
            zdx(0) = dx(0)
            zdy(0) = dy(0)

            zdx(zdn - 1) = dx(2)
            zdy(zdn - 1) = dy(2)

        End If

    End Sub

    ''' <summary>
    ''' Draws the single child as a marker at each vertex of a line or curve. Any other figure type
    ''' or child count draws nothing.
    ''' </summary>
    Public Sub RenderMarkerObject(ByRef phdc As Integer)
        Dim b1 As New MfMake
        Dim sx As Single, sy As Single
        Dim i, count As Integer
        Dim Q As Boolean
        ' This local array hides the measurement list field of the same name.
        Dim sctl As Single(,)
        Dim sclr As Byte()
        Dim scrcnt As Integer
        Dim ci As Integer 'for caption analize
        Dim SpC As Boolean

        If FigType <> FigTypeConstants.FIG_LINE AndAlso FigType <> FigTypeConstants.FIG_CURVE Then
            Exit Sub
        End If

        count = ChildrenCount()
        If count = 1 Then
            Children(1).CopyGroup(b1)
            If b1.SizeX = 0 AndAlso b1.SizeY = 0 Then
                'Probably it is a datasource object; or does not exist. Do nothing.
                Exit Sub
            End If

            'if picture{drawing is set and  percentage of scaling markers is defined then
            'scale marker. Note 1: Marker content is scalled, not the marker itself. Otherwise we will have incorrect
            'rendering of post multiplied marker: also strange, but not scaled. Note 2: scaled marker will reproduce
            'the render prior to renew of the marker. It depends of the current value of percentage of markers scaling.
            'May be this is funny, but this way we do not need to add scale effect to the lines
            If pubPageDrawing AndAlso pubPageMarkerScaling <> 1 Then
                With b1
                    Dim x1, y1, x2, y2 As Single
                    x1 = .MinX
                    y1 = .MinY
                    x2 = .MaxX
                    y2 = .MaxY
                    ' Scales the marker about its minimum corner. With a factor of 0.5, bounds of
                    ' 10..30 become 10..20, and the centre is taken afterwards.
                    .StretchGroup(x1, x2, y1, y2, x1, x1 + pubPageMarkerScaling * (x2 - x1), y1, y1 + pubPageMarkerScaling * (y2 - y1), False)
                End With
            End If

            With b1
                ' Each marker is offset by vertex minus this centre, so the centre lands on the
                ' vertex.
                sx = .MinX + .SizeX / 2.0!
                sy = .MinY + .SizeY / 2.0!

                'triang fundamentals aligning correction
                If pubTriangleMarker AndAlso .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso .Isotropic And .GVAlign = 0 Then
                    Select Case .FundType
                        Case "triup"
                            ' Moves the anchor from the bounding-box centre to the triangle's
                            ' centroid. For an equilateral triangle of side s the two differ by
                            ' s·√3/12 (s = 12 gives about 1.73). For the left and right triangles
                            ' they differ by a sixth of the extent along the pointing axis.
                            sy = sy + (1.73205080756888# * .SizeX / 12.0#)
                        Case "tridown"
                            sy = sy - (1.73205080756888# * .SizeX / 12.0#)
                        Case "trileft"
                            sx = sx + (.SizeX / 6.0!)
                        Case "triright"
                            sx = sx - (.SizeX / 6.0!)
                    End Select
                End If

                'HTML support:

                'if we are rendering fundamental(string) figure with multiclip
                'if caption contains substring "<BR>" at least once, then
                'caption must be splitted by these substring's occurrences.
                'each part of the caption must be rendered in a separate
                'multiclip. Minimal and maximal count of such caption's parts
                'can be 1 - if there is no "<BR>". This processing should be
                'fast, because it will proceed with only several multiclips.
                Dim capStr As String, i1 As Integer
                Dim result() As String
                If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    capStr = .Caption
                    If InStr(capStr, "<BR>") <> 0 Then
                        If .FundType = "string" Then '20.05.2009
                            'center vertically
                            .TextAlign = TextAlignConstants.TA_VCENTER
                            SpC = True
                            result = Split(capStr, "<BR>")
                            i1 = UBound(result)
                        End If
                    End If
                End If

                'scan vertices only. Each vertice is a midpoint of a bezier curve.
                'if two neighbour midpoints of bezier curves are identical then
                'get only one of them: this is valid for bezier curves only.
                If FundType = "bezier" Then
                    ' FundType here is this figure's own, not the marker's. Bezier data stores one
                    ' vertex every three points, so only indices 0, 3, 6 and so on get markers.
                    For i = 0 To dn - 1 Step 3
                        Q = False
                        ' AndAlso stops dx(i - 3) from being read when i is 0.
                        If i > 0 AndAlso dx(i - 3) = dx(i) AndAlso dy(i - 3) = dy(i) Then
                            Q = True
                        End If
                        If (Not Q) Then

                            If SpC Then
                                If ci <= i1 Then
                                    .Caption = Trim(result(ci))
                                Else
                                    .Caption = ""
                                End If
                                ' Caption parts are handed out by rendered-marker count, so
                                ' skipped duplicates do not use a part.
                                ci = ci + 1
                            End If

                            .RenderOffsetX = RenderOffsetX + dx(i) - sx
                            .RenderOffsetY = RenderOffsetY + dy(i) - sy
                            .Render(phdc, sctl, sclr, scrcnt, False)
                        End If
                    Next i
                Else
                    For i = 0 To dn - 1
                        'we will ignore same 2 points sequence for non-linear
                        'functions. Note: linear functions are scanning by
                        'range and are treated by a separate function.
                        Q = False
                        If i > 0 AndAlso dx(i - 1) = dx(i) AndAlso dy(i - 1) = dy(i) Then
                            Q = True
                        End If
                        If (Not Q) Then
                            If SpC Then
                                ' Here the part is chosen by vertex index, so a skipped duplicate
                                ' vertex also passes over its part. Markers beyond the last part
                                ' get an empty caption.
                                If i <= i1 Then
                                    .Caption = Trim(result(i))
                                Else
                                    .Caption = ""
                                End If
                            End If

                            .RenderOffsetX = RenderOffsetX + dx(i) - sx
                            .RenderOffsetY = RenderOffsetY + dy(i) - sy
                            .Render(phdc, sctl, sclr, scrcnt, False)
                        End If
                    Next i
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Draws a marker at each data point of a FUNC1 plot. This needs exactly one data-source child
    ''' that itself has exactly one child, the marker.
    ''' </summary>
    Public Sub RenderMarkerObject2(ByRef phdc As Integer)
        Dim p1 As MfMake
        Dim b1 As New MfMake
        Dim sx, sy As Single
        Dim i_sx, i_sy As Single
        Dim i As Integer
        Dim sctl As Single(,)
        Dim sclr As Byte()
        Dim scrcnt As Integer

        If FigType = FigTypeConstants.FIG_FUNC1 Then
            If ChildrenCount() <> 1 Then
                Exit Sub
            End If

            p1 = Children(1)

            If p1.FigType <> FigTypeConstants.FIG_DATASOURCE Then
                Exit Sub
            End If

            If (p1.ChildrenCount() <> 1) Then
                Exit Sub
            End If

            p1.Children(1).CopyGroup(b1)
            If b1.SizeX = 0 AndAlso b1.SizeY = 0 Then
                'Probably it is a datasource object; or does not exist. Do nothing.
                Exit Sub
            End If


            'if picture{drawing is set and  percentage of scaling markers is defined then
            'scale marker. Note 1: Marker content is scalled, not the marker itself. Otherwise we will have incorrect
            'rendering of post multiplied marker: also strange, but not scaled. Note 2: scaled marker will reproduce
            'the render prior to renew of the marker. It depends of the current value of percentage of markers scaling.
            'May be this is funny, but this way we do not need to add scale effect to the lines
            If pubPageDrawing AndAlso pubPageMarkerScaling <> 1 Then
                With b1
                    Dim x1, y1, x2, y2 As Single
                    x1 = .MinX
                    y1 = .MinY
                    x2 = .MaxX
                    y2 = .MaxY
                    .StretchGroup(x1, x2, y1, y2, x1, x1 + pubPageMarkerScaling * (x2 - x1), y1, y1 + pubPageMarkerScaling * (y2 - y1), False)
                End With
            End If

            ' The plot frame uses point 0 as origin, point 1 as the x-axis end and point 3 as the
            ' y-axis end. With ExchangeXY, DataY runs horizontally against the fy range.
            If ExchangeXY Then
                'exchage X,Y
                i_sx = (dx(1) - dx(0)) / (fyMax - fyMin)
                i_sy = (dy(3) - dy(0)) / (fxMax - fxMin)

                With b1
                    sx = .MinX + .SizeX / 2.0!
                    sy = .MinY + .SizeY / 2.0!

                    'triang fundamentals aligning correction
                    If pubTriangleMarker AndAlso .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso .Isotropic And .GVAlign = 0 Then
                        Select Case .FundType
                            Case "triup"
                                sy = sy + (1.73205080756888# * .SizeX / 12.0#)
                            Case "tridown"
                                sy = sy - (1.73205080756888# * .SizeX / 12.0#)
                            Case "trileft"
                                sx = sx + (.SizeX / 6.0!)
                            Case "triright"
                                sx = sx - (.SizeX / 6.0!)
                        End Select
                    End If

                    For i = 0 To p1.DataCount - 1
                        .RenderOffsetX = RenderOffsetX + dx(0) + i_sx * (p1.DataY(i) - fyMin) - sx
                        .RenderOffsetY = RenderOffsetY + dy(0) + i_sy * (p1(i) - fxMin) - sy
                        .Render(phdc, sctl, sclr, scrcnt, False)
                    Next

                End With

            Else
                ' Page units per data unit. A frame from 0 to 200 over data from 0 to 50 gives 4,
                ' so a data x of 12.5 lands 50 units from dx(0).
                i_sx = (dx(1) - dx(0)) / (fxMax - fxMin)
                i_sy = (dy(3) - dy(0)) / (fyMax - fyMin)

                With b1
                    sx = .MinX + .SizeX / 2.0!
                    sy = .MinY + .SizeY / 2.0!

                    'triang fundamentals aligning correction
                    If pubTriangleMarker AndAlso .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso .Isotropic And .GVAlign = 0 Then
                        Select Case .FundType
                            Case "triup"
                                sy = sy + (1.73205080756888# * .SizeX / 12.0#)
                            Case "tridown"
                                sy = sy - (1.73205080756888# * .SizeX / 12.0#)
                            Case "trileft"
                                sx = sx + (.SizeX / 6.0!)
                            Case "triright"
                                sx = sx - (.SizeX / 6.0!)
                        End Select
                    End If

                    For i = 0 To p1.DataCount - 1
                        .RenderOffsetX = RenderOffsetX + dx(0) + i_sx * (p1(i) - fxMin) - sx
                        .RenderOffsetY = RenderOffsetY + dy(0) + i_sy * (p1.DataY(i) - fyMin) - sy
                        .Render(phdc, sctl, sclr, scrcnt, False)
                    Next

                End With
            End If


        End If

        Return
    End Sub

    ''' <summary>
    ''' Sets a property by name on this figure and, for a non-empty group, on every descendant. A
    ''' data-source figure and everything beneath it are left untouched.
    ''' </summary>
    Public Sub GroupApply(ByVal PropName As String, ByVal PropVal As Object)

        If FigType <> FigTypeConstants.FIG_DATASOURCE Then
            CallByName(Me, PropName, VbLet, PropVal)
            If (FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() <> 0) Then
                ' Children are handled concurrently in no fixed order, so the named property's
                ' setter runs on several objects at once. Exceptions arrive wrapped in an
                ' AggregateException.
                Parallel.ForEach(Children.Cast(Of MfMake)(), Sub(o As MfMake) o.GroupApply(PropName, PropVal))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clamps to 0..100. NaN fails both tests and is returned as NaN.
    ''' </summary>
    Private Function LimitPercent(ByVal a As Single) As Single

        If a < 0 Then
            LimitPercent = 0
        ElseIf a > 100 Then
            LimitPercent = 100
        Else
            LimitPercent = a
        End If
    End Function

    ''' <summary>
    ''' Draws |en| shifted, scaled and recoloured copies of the figure list. Each step adds esx,
    ''' esy, esz and the colour increments again.
    ''' </summary>
    Public Sub RenderEchos(ByRef phdc As Integer, _
                           ByVal en As Integer, _
                           ByVal esx As Single, _
                           ByVal esy As Single, _
                           ByVal esz As Single, _
                           ByVal ered As Single, _
                           ByVal egreen As Single, _
                           ByVal eblue As Single, _
                           ByVal emode As EchoLineStyleConstants, _
                           ByVal eszmode As EchoSizeModeConstants, _
                           Optional ByVal gx1 As Single = Nothing, _
                           Optional ByVal gy1 As Single = Nothing, _
                           Optional ByVal gx2 As Single = Nothing, _
                           Optional ByVal gy2 As Single = Nothing)

        ' Only the list head draws echoes, so one call covers the whole list. A data-source figure
        ' draws none.
        If MfHead Is Me AndAlso Not pubForPolyPolygon AndAlso FigType <> FigTypeConstants.FIG_DATASOURCE Then

            Dim i As Integer

            Dim numEch As Integer = Math.Abs(en)
            Dim lIndX, lIndY, lIndZ, lIndR, lIndG, lIndB As Single
            Dim sxe(numEch), sye(numEch), sze(numEch) As Single
            Dim sred(numEch), sgreen(numEch), sblue(numEch) As Single
            Dim cx, cy, xw, yh As Single


            lIndZ = 0.0!  'relative size
            lIndX = 0.0!  'horizontal shift
            lIndY = 0.0!  'vertical shift

            lIndR = 0.0!  'color increment (red)
            lIndG = 0.0!  'color increment (green)
            lIndB = 0.0!  'color increment (blue)


            ' Values are cumulative. With esx = 5 and three echoes, the shifts are 5, 10 and 15.
            ' Index 0 is left at zero and never used.
            For i = 1 To numEch
                lIndX = lIndX + esx
                lIndY = lIndY + esy
                lIndZ = lIndZ + esz
                lIndR = lIndR + ered
                lIndG = lIndG + egreen
                lIndB = lIndB + eblue

                sxe(i) = lIndX
                sye(i) = lIndY
                sze(i) = lIndZ
                sred(i) = lIndR
                sgreen(i) = lIndG
                sblue(i) = lIndB
            Next

            'no bounds given: use the figure's own bounds
            If gx1 = 0 And gx2 = 0 And gy1 = 0 And gy2 = 0 Then
                ' Bounds given exactly as all zeros cannot be told apart from bounds not given.
                gx1 = MinX2()
                gx2 = MaxX2()
                gy1 = MinY2()
                gy2 = MaxY2()
            End If

            xw = gx2 - gx1
            yh = gy2 - gy1
            cx = (gx1 + gx2) / 2
            cy = (gy1 + gy2) / 2

            ' Later echoes paint over earlier ones. A positive en draws the nearest echo first, a
            ' negative en draws the farthest first. An en of 0 draws nothing.
            If en > 0 Then
                For i = 1 To numEch
                    RenderEchosTask(phdc, sred, sgreen, sblue, sxe, sye, sze, i, emode, eszmode, gx1, gy1, gx2, gy2, xw, yh, cx, cy)
                Next
            Else
                For i = numEch To 1 Step -1
                    RenderEchosTask(phdc, sred, sgreen, sblue, sxe, sye, sze, i, emode, eszmode, gx1, gy1, gx2, gy2, xw, yh, cx, cy)
                Next
            End If

        End If

        Return
    End Sub

    ''' <summary>
    ''' Builds echo number i as a new chain of figures cloned from this list, then resizes, aligns
    ''' and draws it.
    ''' </summary>
    Private Sub RenderEchosTask(ByRef phdc As Integer, _
                           ByRef sred() As Single, _
                           ByRef sgreen() As Single, _
                           ByRef sblue() As Single, _
                           ByRef sxe() As Single, _
                           ByRef sye() As Single, _
                           ByRef sze() As Single, _
                           ByVal i As Integer, _
                           ByVal emode As EchoLineStyleConstants, _
                           ByVal eszmode As EchoSizeModeConstants, _
                           ByVal gx1 As Single, _
                           ByVal gy1 As Single, _
                           ByVal gx2 As Single, _
                           ByVal gy2 As Single, _
                           ByVal xw As Single, _
                           ByVal yh As Single, _
                           ByVal cx As Single, _
                           ByVal cy As Single)

        Dim obj As MfMake

        Dim b1 As MfMake
        Dim dp As New MfPageObj
        Dim obj_old As MfMake, obj_new As MfMake
        Dim i_sx, i_sy As Single

        ' Creates the whole set of the clone objects
        obj_old = Me
        ' Walks this figure and every later one through MfNext, so the echo contains the whole
        ' list from here on.
        Do Until obj_old Is Nothing
            b1 = New MfMake
            obj_old.CopyGroup(b1)

            With b1
                ' Every clone gets an echo count of 0, so it carries no echo setting of its own.
                .GroupApply("EchoNumEchos", 0)

                'set MP object colors at reconstruction point through the color attributes directly to the pixel
                'brush by an absolute stretch along the current trend:
                .GroupColorEcho("FillColor", sred(i), sgreen(i), sblue(i))
                .GroupColorEcho("TextColor", sred(i), sgreen(i), sblue(i))

                Select Case emode
                    Case EchoLineStyleConstants.elInvisible
                        .GroupApply("LineStyle", LineStyleConstants.Invisible)
                    Case EchoLineStyleConstants.elIndependent
                        .GroupColorEcho("LineColor", sred(i), sgreen(i), sblue(i))
                    Case EchoLineStyleConstants.elFillColor
                        .GroupLineColorFromFill()
                End Select
            End With

            ' Add new to a list of sources
            dp.Add(b1, Nothing, Nothing, Nothing)
            b1.Operated = False

            ' Clones are linked in the original order. The first clone has no MfPrev.
            If Not obj_new Is Nothing Then
                b1.MfPrev = obj_new
                obj_new.MfNext = b1
            End If
            obj_new = b1
            obj_old = obj_old.MfNext
        Loop


        'if interpolate size mode is not defined then the Pic{Drawing attribute must be ignored: resize vector image
        'in a preview or resize temporary image geometry prior to a render. This paradigm applies to the "Eco"
        'sub-routine: resize temporary image geometry prior to a render.
        'Figtures (children or parents) resize properties. Last (new) child absolute size
        If (eszmode And EchoSizeModeConstants.elAbsolute) = 0 Then
            ' Relative mode treats sze as a percentage, so 20 gives a factor of 1.2 on both axes.
            i_sx = (100.0! + sze(i)) / 100.0!
            i_sy = i_sx
        Else
            If Not xw = 0 Then
                ' Absolute mode adds sze on each side. A width of 50 with sze 5 gives 60 / 50 =
                ' 1.2. A zero width or height keeps factor 1.
                i_sx = (xw + 2.0! * sze(i)) / xw
            Else
                i_sx = 1
            End If
            If Not yh = 0 Then
                i_sy = (yh + 2.0! * sze(i)) / yh
            Else
                i_sy = 1
            End If
        End If

        For Each obj In dp
            ' The (1 - k)·c term holds the bounds centre in place under scaling. With k = 1.2 and
            ' cx = 100 it is -20, and 100 × 1.2 - 20 = 100.
            obj.ZoomAndOffset(i_sx, i_sy, sxe(i) + (1 - i_sx) * cx, sye(i) + (1 - i_sy) * cy)
        Next obj

        'If not original position but offset then
        If (eszmode > 1) Then
            'Check positions for all objects in an echo:
            Dim cX1, cX2, cY1, cY2 As Single
            Dim dx1, dx2, dy1, dy2 As Single
            Dim obj_head As MfMake, xHead As MfMake

            'reset position list
            cX1 = 1.0E+33!
            cX2 = -1.0E+33!
            cY1 = 1.0E+33!
            cY2 = -1.0E+33!
            For Each obj_head In dp
                dx1 = obj_head.MinX2
                If dx1 < cX1 Then
                    cX1 = dx1
                End If
                dx2 = obj_head.MaxX2
                If dx2 > cX2 Then
                    cX2 = dx2
                End If
                dy1 = obj_head.MinY2
                If dy1 < cY1 Then
                    cY1 = dy1
                End If
                dy2 = obj_head.MaxY2
                If dy2 > cY2 Then
                    cY2 = dy2
                End If
                obj_head.GroupApply("operated", False)
            Next obj_head


            Dim dxd, dyd As Single

            ' Aligning an edge or centre back to the original bounds cancels the cumulative shift
            ' on that axis.
            Select Case eszmode And EchoSizeModeConstants.elAlignXMask
                Case EchoSizeModeConstants.elLeft
                    dxd = gx1 - cX1
                Case EchoSizeModeConstants.elHCenter
                    dxd = cx - (cX1 + cX2) / 2
                Case EchoSizeModeConstants.elRight
                    dxd = gx2 - cX2
                Case Else
                    dxd = 0
            End Select

            Select Case eszmode And EchoSizeModeConstants.elAlignYMask
                Case EchoSizeModeConstants.elTop
                    dyd = gy1 - cY1
                Case EchoSizeModeConstants.elVCenter
                    dyd = cy - (cY1 + cY2) / 2
                Case EchoSizeModeConstants.elBottom
                    dyd = gy2 - cY2
                Case Else
                    dyd = 0
            End Select

            For Each xHead In dp
                xHead.OffsetData(dxd, dyd)
            Next xHead

        End If

        dp(1).MfHead.Render(phdc, Nothing, Nothing, Nothing, False)

    End Sub

End Class
