' Draws a rounded rectangle for the current shape on a device context, and can also send it to an
' EPS stream, a PowerPoint slide or a polygon. DrawRoundRect works out the position, size and
' corner size from the shape extents and the MinStr and MaxStr settings. It then takes one of five
' paths: clip only, polygon, GDI, GDI+ or a region-based pattern fill. Except on the polygon path,
' a nonzero fidEPS makes it call EPSRoundRect, which writes the same outline as a PostScript path:
' x is shifted by xminEPS and y is flipped against ymaxEPS. Elliptical corners go through
' i_EPSArc, which writes Bezier curves. EPSRoundRect only builds and closes the path, so the
' caller must follow it with EPSClip, EPSDrawFigure or a clip operator.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Friend Class MfMake

    ' Cuadrado mas grande dentro de la region

    Private Sub i_EPSArc(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal XR1 As Single, ByVal YR1 As Single, ByVal XR2 As Single, ByVal YR2 As Single, ByVal bArcTo As Boolean)
        ' XR1, YR1, XR2, YR2: Arco de radianes xr1,yr1,xr2,yr2
        Dim xc, yc, rx, ry As Single
        ' Writes an elliptical arc as PostScript. The ellipse is inscribed in the box
        ' (X1,Y1)-(X2,Y2), and (XR1,YR1) and (XR2,YR2) only give the directions of the start and
        ' end points, which are then placed on the ellipse. The arc runs counterclockwise in n
        ' cubic Bezier pieces and starts with moveto, or with lineto when bArcTo is set so that it
        ' joins the current path.
        Dim angleStart, angleEnd, angleSweep, angleStep As Single
        Dim angleAct, ctlFactor As Single
        Dim x0a, y0a As Single
        Dim n, i, j, k As Integer
        Dim aX() As Single
        Dim aY() As Single
        xc = (X1 + X2) / 2
        yc = (Y1 + Y2) / 2
        rx = Abs(X2 - X1) / 2
        ry = Abs(Y2 - Y1) / 2
        ' The y offset is scaled by rx/ry so that the result is the ellipse's parametric angle,
        ' the one Cos and Sin use below. For example, with box (0,0)-(20,10) and start point
        ' (10,0), the center is (10,5) and atan2(-5*2, 0) gives -pi/2.
        angleStart = (Atan2((YR1 - yc) * Abs(rx / ry), (XR1 - xc))) ' ok valor -pi a pi
        angleEnd = (Atan2((YR2 - yc) * Abs(rx / ry), (XR2 - xc)))  ' ok valor -pi a pi
        angleSweep = angleEnd - angleStart
        ' Atan2 returns values from -pi to pi, so a negative difference is wrapped into 0 to 2pi,
        ' which keeps the arc counterclockwise.
        If angleSweep < 0 Then
            angleSweep = (2 * PI + angleSweep)
        End If
        ' Numero de segmentos
        n = angleSweep / (PI / 4)
        ' Assigning to an Integer rounds, giving roughly one piece per eighth of a turn: a quarter
        ' turn gives n = 2 and a full turn gives 8. A sweep that rounds to 0 is drawn with 2
        ' pieces, and 8 is the ceiling.
        If n < 1 Then n = 2
        If n > 8 Then n = 8
        ' Slot 3j holds a point on the curve, and slots 3j+1 and 3j-1 hold its outgoing and
        ' incoming controls. At j = n the outgoing control lands in slot 3n+1, which sets the
        ' upper bound.
        ReDim aX(n * 3 + 1)
        ReDim aY(n * 3 + 1)
        angleStep = angleSweep / n / 2
        ' Punto de control en la tangente, espaciado por 4*(1-cos)/(3*sin)
        ctlFactor = 4 * (1 - Cos(angleStep)) / (3 * Sin(angleStep))
        For j = 0 To n
            angleAct = angleStart + j * 2 * angleStep
            x0a = Cos(angleAct)
            y0a = Sin(angleAct)

            k = j * 3
            ' Indice de punto previo en la curva
            If k = 0 Then
                ' At j = 0 the incoming control belongs to no piece, so it goes to slot 3n-1,
                ' which the j = n pass overwrites before any output.
                i = n * 3 - 1
            Else
                i = k - 1
            End If
            aX(k) = rx * x0a
            aY(k) = ry * y0a
            ' The tangent at angle t is (-rx sin t, ry cos t). x0a and y0a are reused to hold its
            ' scaled components, so the incoming control steps back along the tangent and the
            ' outgoing control steps forward.
            y0a = ctlFactor * rx * y0a
            x0a = ctlFactor * ry * x0a
            ' Punto de control previo
            aX(i) = aX(k) + y0a
            aY(i) = aY(k) - x0a
            ' Punto de control posterior
            aX(k + 1) = aX(k) - y0a
            aY(k + 1) = aY(k) + x0a
        Next j
        ' Dibujar primer segmento
        If bArcTo Then
            ' Print writes no line end, so the moveto or lineto shares a line with the first
            ' curveto.
            Print(fidEPS, xc + rx * Cos(angleStart) & " " & yc + ry * Sin(angleStart) & " lineto ")
        Else
            Print(fidEPS, xc + rx * Cos(angleStart) & " " & yc + ry * Sin(angleStart) & " moveto ")
        End If
        ' Punto final del arco
        aX(3 * n) = rx * Cos(angleEnd)
        aY(3 * n) = ry * Sin(angleEnd)
        ' Dibujar curvas
        For j = 1 To n * 3 - 1 Step 3
            PrintLine(fidEPS, xc + aX(j) & " " & yc + aY(j) & " " & xc + aX(j + 1) & " " & yc + aY(j + 1) & " " & xc + aX(j + 2) & " " & yc + aY(j + 2) & " curveto")
        Next j
    End Sub

    ''' <summary>
    ''' Writes a closed rounded-rectangle path from device coordinates. (ux1,uy1) and (ux2,uy2) are
    ''' opposite corners, and ux3 and uy3 are the full width and height of the corner ellipse, so
    ''' the radii are half of those values.
    ''' </summary>
    Private Sub EPSRoundRect(ByVal ux1 As Integer, ByVal uy1 As Integer, ByVal ux2 As Integer, ByVal uy2 As Integer, ByVal ux3 As Integer, ByVal uy3 As Integer)
        ' Dibuja rectangulo con vertices redondeados
        ' En EPS el origen de y es la esquina inferior izquierda
        Dim aux As Single
        PrintLine(fidEPS, "newpath")
        ux1 = ux1 - xminEPS
        ux2 = ux2 - xminEPS
        ' When both sizes are equal the corners are circular and use the PostScript arc operator,
        ' which also draws the straight side from the current point. With no swap, uy1 stays the
        ' upper edge after the flip. For example, with corners (10,0)-(110,50), ux3 = 20, ymaxEPS
        ' = 100 and xminEPS = 0, uy1 becomes 100 and uy2 becomes 50. The first arc is then
        ' centered at (100,90) with radius 10, from 0 to 90 degrees.
        If ux3 = uy3 Then
            uy1 = ymaxEPS - uy1
            uy2 = ymaxEPS - uy2
            ' Esquina superior derecha
            PrintLine(fidEPS, (ux2 - ux3 / 2) & " " & (uy1 - uy3 / 2) & " " & ux3 / 2 & " 0 90 arc")
            PrintLine(fidEPS, (ux1 + ux3 / 2) & " " & uy1 & " lineto")
            PrintLine(fidEPS, (ux1 + ux3 / 2) & " " & (uy1 - uy3 / 2) & " " & ux3 / 2 & " 90 180 arc")
            PrintLine(fidEPS, ux1 & " " & (uy2 + uy3 / 2) & " lineto")
            PrintLine(fidEPS, (ux1 + ux3 / 2) & " " & (uy2 + uy3 / 2) & " " & ux3 / 2 & " 180 270 arc")
            PrintLine(fidEPS, (ux2 - ux3 / 2) & " " & uy2 & " lineto")
            PrintLine(fidEPS, (ux2 - ux3 / 2) & " " & (uy2 + uy3 / 2) & " " & ux3 / 2 & " 270 360 arc")
        Else
            ' Here the flip also swaps the two y values, so uy1 is the lower edge and uy2 the
            ' upper edge in EPS units. The four arcs then run counterclockwise: lower right, upper
            ' right, upper left, lower left. Only the first arc starts with moveto, and closepath
            ' supplies the last side.
            aux = uy1
            uy1 = ymaxEPS - uy2
            uy2 = ymaxEPS - aux
            ' Esquina superior derecha
            i_EPSArc(ux2 - ux3, uy1, ux2, uy1 + uy3, (ux2 - ux3 / 2), uy1, ux2, uy1 + uy3 / 2, False)
            i_EPSArc(ux2 - ux3, uy2 - uy3, ux2, uy2, ux2, uy2 - uy3 / 2, ux2 - ux3 / 2, uy2, True)
            ' Esquina inferior izquierda
            i_EPSArc(ux1, uy2 - uy3, ux1 + ux3, uy2, ux1 + ux3 / 2, uy2, ux1, uy2 - uy3 / 2, True)
            i_EPSArc(ux1, uy1, ux1 + ux3, uy1 + uy3, ux1, uy1 + uy3 / 2, ux1 + ux3 / 2, uy1, True)
        End If
        PrintLine(fidEPS, "closepath")
    End Sub

    ''' <summary>
    ''' Draws at scale sc with line width lw; an lw of -1000 sets a clip region instead of drawing.
    ''' uy3 is in shape units and is multiplied by sc wherever it is passed as the corner ellipse
    ''' size.
    ''' </summary>
    Private Sub DrawRoundRect(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single)
        Dim px As Single
        Dim py As Single
        Dim ux As Single
        Dim uy As Single
        Dim width As Single
        Dim height As Single
        Dim ux3 As Single
        Dim uy3 As Single
        Dim usePen, useBrush, iAux As Integer
        Dim xBr As Integer
        Dim aPts(,) As Integer
        Dim n As Integer
        Dim i As Integer
        Dim hrgn As Integer
        Dim shp As Object
        ' ux3 is the raw rounding value. MaxStr then decides whether it is an absolute size (3) or
        ' a percentage of a dimension.
        ux3 = Eval(MinStr).Real
        If Isotropic Then
            ' In isotropic mode the shape is a square whose side equals the x extent. py holds
            ' half the side and px holds the vertical middle of the extents.
            py = (dxmax - dxmin) / 2
            px = (dymin + dymax) / 2
            If Val(MaxStr) = 3 Then
                uy3 = ux3
            Else
                uy3 = Abs(dxmax - dxmin) * 0.01 * ux3
            End If
            ux = Fix(sc * (dxmin + RenderOffsetX))
            width = Fix(sc * (dxmax - dxmin)) + 1
            height = width
            ' The top is placed at the vertical middle minus half the side for VATop, at dymin for
            ' VABottom, and at dymax minus the full side for VACenter. Any other value leaves uy
            ' at zero.
            Select Case GVAlign
                Case VerticalAlignConstants.VATop
                    uy = Fix(sc * (px - py + RenderOffsetY))
                Case VerticalAlignConstants.VABottom
                    uy = Fix(sc * (dymin + RenderOffsetY))
                Case VerticalAlignConstants.VACenter
                    uy = Fix(sc * (dymax - 2 * py + RenderOffsetY))
            End Select
        Else
            ' In this branch py holds the width and px the height.
            py = Abs(dxmax - dxmin)
            px = Abs(dymax - dymin)
            Select Case Val(MaxStr)
                Case 3 ' MARGEN Y
                    uy3 = ux3
                Case 1 ' ANCHO
                    uy3 = py * ux3 * 0.01
                Case 2 ' ALTO
                    uy3 = px * ux3 * 0.01
                ' With no selector, the percentage is taken of the shorter side. A 200 by 100
                ' shape with ux3 = 20 gets uy3 = 100*20*0.01 = 20.
                Case Else
                    If px < py Then
                        uy3 = px * ux3 * 0.01
                    Else
                        uy3 = py * ux3 * 0.01
                    End If
            End Select
            ux = Fix(sc * (dxmin + RenderOffsetX))
            uy = Fix(sc * (dymin + RenderOffsetY))
            width = Fix(sc * (dxmax - dxmin)) + 1
            height = Fix(sc * (dymax - dymin)) + 1
        End If
        ' The corner size is capped at the smaller of px and py. In the non-isotropic case that is
        ' the shorter side, so ux3 = 150 in the example above would be cut from 150 to 100.
        If px < py Then
            If uy3 > px Then uy3 = px
        Else
            If uy3 > py Then uy3 = py
        End If
        ' This is the rectangle's area minus the corner cut-offs. Each corner of radius uy3/2
        ' loses (uy3/2)^2*(1-pi/4), so the four together lose uy3^2*(1-pi/4). For 200 by 100 with
        ' uy3 = 20, that is 20000 minus about 85.8.
        m_Area = Abs((dxmax - dxmin) * If(Isotropic, dxmax - dxmin, dymax - dymin)) - uy3 * uy3 * (1 - PI / 4)
        If lw = -1000 Then
            ' The region is selected as the clip and its handle is deleted at once, which Win32
            ' allows because SelectClipRgn keeps a copy of the region.
            hrgn = CreateRoundRectRgn(ux, uy, ux + width, uy + height, sc * uy3, sc * uy3)
            SelectClipRgn(phdc, hrgn)
            DeleteObject(hrgn)
            If fidEPS <> 0 Then
                EPSRoundRect(ux, uy, ux + width - 1, uy + height - 1, sc * uy3, sc * uy3)
                EPSClip()
            End If
            Exit Sub
        End If
        ' Convert to polygon
        Dim RR1 As Single
        Dim cp As Single
        If Convert2Line Then
            ' Convert RoundRect to Polygon
            RR1 = Abs(uy3 * sc / 2)
            cp = 4 * Max(1, Int(RR1 / 20))
            ReDim aPts(CInt(RR1 / 5 + 10), 1)
            ' Divisiones
            For i = 0 To cp / 4
                ' The corners are traced in order of increasing angle, starting at the corner with
                ' the largest x and y. Each arc's center is inset by RR1 from both edges, and the
                ' straight sides are the polygon edges between neighbouring corners.
                aPts(n, 0) = ux + width - RR1 + RR1 * Cos(i * 2 * PI / cp)
                aPts(n, 1) = uy + height - RR1 + RR1 * Sin(i * 2 * PI / cp)
                n += 1
            Next i
            For i = cp / 4 To cp / 2
                aPts(n, 0) = ux + RR1 + RR1 * Cos(i * 2 * PI / cp)
                aPts(n, 1) = uy + height - RR1 + RR1 * Sin(i * 2 * PI / cp)
                n += 1
            Next i
            For i = cp / 2 To 3 * cp / 4
                aPts(n, 0) = ux + RR1 + RR1 * Cos(i * 2 * PI / cp)
                aPts(n, 1) = uy + RR1 + RR1 * Sin(i * 2 * PI / cp)
                n += 1
            Next i
            For i = 3 * cp / 4 To cp
                aPts(n, 0) = ux + width - RR1 + RR1 * Cos(i * 2 * PI / cp)
                aPts(n, 1) = uy + RR1 + RR1 * Sin(i * 2 * PI / cp)
                n += 1
            Next i
            DrawPolygon(phdc, aPts, n, sc, lw)
            Exit Sub
        End If
        ' 086 inicio
        If DropShadowMode > 0 Then
            ' A positive DropShadowMode draws the shadow before the shape so that the shape covers
            ' it. The last argument is True for a filled shape and False when only a visible
            ' outline follows.
            If FillStyle <> FillStyleConstants.FSTransparent Then
                DropShadowRoundRectBorder(phdc, ux, uy, width, height, sc * uy3, sc * uy3, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            Else
                If LineStyle <> LineStyleConstants.Invisible Then
                    DropShadowRoundRectBorder(phdc, ux, uy, width, height, sc * uy3, sc * uy3, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False)
                End If
            End If
        End If
        ' 086 final
        If outPPT Then
            shp = outPPTSlide.Shapes.AddShape([Type]:=5, Left:=ux, Top:=uy, Width:=width, Height:=height)
            ' The adjustment uses the raw ux3, not the derived uy3, so ux3 = 20 gives 0.1.
            shp.Adjustments(1) = 0.005 * Abs(ux3)
            ' Propiedades de línea y relleno
            SetPPTLineStyle(shp, lw, LineStyle, LineColor, BkColor, LinePitch)
            SetPPTFillStyle(shp, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
        End If
        ' Solid and transparent fills are drawn in a single call, and so is any fill when
        ' pubSWFillStyle is off. Other fill styles go through a clip region and DrawFill.
        If Not pubSWFillStyle OrElse m_FillStyle = FillStyleConstants.FSSolid OrElse m_FillStyle = FillStyleConstants.FSTransparent Then
            ' Plain GDI is used when converting to lines, when rendering a metafile, or when not
            ' writing EMF; otherwise GDI+ draws with antialiasing. Each selected object is
            ' restored using the handle that SelectPen or SelectBrush returned.
            If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                SetBkMode(phdc, m_BkMode)
                SetBkColor(phdc, m_BkColor)
                usePen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, xBr)
                useBrush = SelectBrush(phdc, m_FillStyle, m_FillColor, iAux)
                RoundRect(phdc, ux, uy, ux + width, uy + height, sc * uy3, sc * uy3)
                RestoreObjects(phdc, xBr, usePen)
                RestoreObjects(phdc, iAux, useBrush)
            Else
                Using dc As Graphics = Graphics.FromHdc(phdc)
                    dc.SmoothingMode = SmoothingMode.HighQuality

                    If m_FillStyle <> FillStyleConstants.FSTransparent Then
                        Dim fillBrush As Brush
                        If m_FillStyle = FillStyleConstants.FSSolid Then
                            fillBrush = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                        Else
                            ' The hatch style is the fill style minus 2, so the fill style
                            ' numbering must stay aligned with HatchStyle.
                            fillBrush = New HatchBrush(CType(m_FillStyle - 2, HatchStyle), ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                        End If
                        ' GDI+ and EPS are given width - 1 and height - 1, while the GDI RoundRect
                        ' call gets ux + width as its right bound.
                        GFillRoundRect(dc, fillBrush, ux, uy, width - 1, height - 1, sc * uy3, sc * uy3)
                        fillBrush.Dispose()
                    End If

                    If m_LineStyle <> LineStyleConstants.Invisible Then
                        Using linePen As New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                            SetGeometricPen(linePen)
                            If m_LineStyle = LineStyleConstants.InsideSolid Then
                                linePen.Alignment = PenAlignment.Inset
                            Else
                                ' Any other line style is cast directly to DashStyle, so its
                                ' numeric values must match that enumeration.
                                linePen.DashStyle = CType(m_LineStyle, DashStyle)
                            End If
                            GDrawRoundRect(dc, linePen, ux, uy, width - 1, height - 1, sc * uy3, sc * uy3)
                        End Using
                    End If
                End Using
            End If
            If fidEPS <> 0 Then
                EPSRoundRect(ux, uy, ux + width - 1, uy + height - 1, sc * uy3, sc * uy3)
                EPSDrawFigure(m_FillStyle, m_FillColor, lw, m_LineStyle, m_LineColor)
            End If
        Else
            ' Fondo opaco
            If BkMode = BkModeConstants.BKM_OPAQUE AndAlso FillStyle < 8 Then
                If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                    usePen = SelectPen(phdc, 1, 5, ColorTranslator.ToOle(Color.Black), xBr)
                    useBrush = SelectBrush(phdc, 0, m_BkColor, iAux)
                    RoundRect(phdc, ux, uy, ux + width, uy + height, sc * uy3, sc * uy3)
                    RestoreObjects(phdc, xBr, usePen)
                    RestoreObjects(phdc, iAux, useBrush)
                Else
                    Using dc As Graphics = Graphics.FromHdc(phdc)
                        dc.SmoothingMode = SmoothingMode.HighQuality
                        Using b1 As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                            GFillRoundRect(dc, b1, ux, uy, width - 1, height - 1, sc * uy3, sc * uy3)
                        End Using
                    End Using
                End If

                If fidEPS <> 0 Then
                    EPSRoundRect(ux, uy, ux + width - 1, uy + height - 1, sc * uy3, sc * uy3)
                    EPSDrawFigure(0, m_BkColor, 1, 5, ColorTranslator.ToOle(Color.Black))
                End If
            End If
            ' Creo la región del clip
            If pubOutEMF Then
                ' For EMF output the clip region extends one unit further to the right and bottom
                ' than in the other modes.
                hrgn = CreateRoundRectRgn(ux, uy, ux + width + 1, uy + height + 1, sc * uy3, sc * uy3)
            Else
                hrgn = CreateRoundRectRgn(ux, uy, ux + width, uy + height, sc * uy3, sc * uy3)
            End If
            If fidEPS <> 0 Then
                EPSRoundRect(ux, uy, ux + width - 1, uy + height - 1, sc * uy3, sc * uy3)
                PrintLine(fidEPS, "clip")
            End If
            ' The outline is drawn after DrawFill, so it lies on top of the pattern.
            DrawFill(phdc, hrgn, sc)
            If m_LineStyle <> LineStyleConstants.Invisible Then
                If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                    usePen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, xBr)
                    useBrush = SelectBrush(phdc, 1, 0, iAux)
                    RoundRect(phdc, ux, uy, ux + width, uy + height, sc * uy3, sc * uy3)
                    RestoreObjects(phdc, xBr, usePen)
                    RestoreObjects(phdc, iAux, useBrush)
                Else
                    Using dc As Graphics = Graphics.FromHdc(phdc)
                        dc.SmoothingMode = SmoothingMode.HighQuality
                        Using linePen As New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                            SetGeometricPen(linePen)
                            If m_LineStyle = LineStyleConstants.InsideSolid Then
                                linePen.Alignment = PenAlignment.Inset
                            Else
                                linePen.DashStyle = CType(m_LineStyle, DashStyle)
                            End If
                            GDrawRoundRect(dc, linePen, ux, uy, width - 1, height - 1, sc * uy3, sc * uy3)
                        End Using
                    End Using
                End If
                If fidEPS <> 0 Then
                    EPSRoundRect(ux, uy, ux + width - 1, uy + height - 1, sc * uy3, sc * uy3)
                    EPSDrawFigure(1, 0, lw, m_LineStyle, m_LineColor)
                End If
            End If
        End If
        ' 086 inicio
        If DropShadowMode < 0 Then
            ' A negative mode draws the shadow last, over the finished shape. The clip-only and
            ' polygon paths have already exited before this point.
            DropShadowRoundRectBorder(phdc, ux, uy, width, height, sc * uy3, sc * uy3, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
        End If
        ' 086 final
    End Sub

End Class
