' Draws rounded rectangles and up-, down- and left-pointing triangles from the shared bounds
' dxmin, dxmax, dymin and dymax, and builds matching GDI regions for them. Every routine reads the
' same class state: the bounds, RenderOffsetX/RenderOffsetY, Isotropic and GVAlign, which picks
' the vertical placement. In isotropic mode the shape is sized from the horizontal extent alone.
' The Draw routines scale by sc and store the unscaled shape area in m_Area. They then either fill
' and stroke directly or pass vertices to DrawPolygon. The Get* and hRgn* routines work in
' unscaled coordinates, and each hRgn* result is grown outward by nSize.
Imports System.Drawing.Drawing2D

Partial Friend Class MfMake

    ''' <summary>
    ''' Works out the box and corner size, then takes one output path: clip only (lw = -1000),
    ''' polygon outline (Convert2Line), or a direct draw. The direct draw can add a drop shadow
    ''' before or after the shape and can also add a PowerPoint shape. cr is the full corner-ellipse
    ''' size passed to CreateRoundRectRgn and the G*RoundRect helpers, so the arc radius is cr/2.
    ''' </summary>
    Private Sub DrawRoundRect(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single)
        Dim left, dx, dy, cr As Single
        Dim rgn As Integer
        Dim width As Single
        Dim npoints As Integer
        Dim top, height, halfW, midY As Single
        ' The meaning of cornerVal depends on Val(MaxStr): with 3 it is an absolute corner size,
        ' otherwise a percentage of a side.
        Dim cornerVal As Single = modMain.Eval(MinStr).Real

        ' An isotropic shape is a square whose side is the horizontal extent, so dy is forced
        ' equal to dx.
        If Isotropic Then
            dx = Math.Abs(dxmax - dxmin)
            dy = dx
            halfW = 0.5 * (dxmax - dxmin)
            midY = 0.5 * (dymin + dymax)
            If Val(MaxStr) = 3 Then
                cr = cornerVal
            Else
                cr = Math.Abs(dxmax - dxmin) * 0.01 * cornerVal
            End If
            left = sc * (dxmin + RenderOffsetX)
            ' The extra pixel on width and height is taken back by the width - 1 / height - 1
            ' passed to the GDI+ fill and stroke calls below.
            width = sc * (dxmax - dxmin) + 1
            height = width
            ' GVAlign 0 centres the square on the vertical midpoint, 1 puts its top on dymin, and
            ' 2 puts its bottom on dymax (top = dymax - side).
            Select Case GVAlign
                Case 0
                    top = sc * (midY - halfW + RenderOffsetY)    '垂直センタリング
                Case 1
                    top = sc * (dymin + RenderOffsetY)
                Case 2
                    top = sc * (dymax - 2 * halfW + RenderOffsetY)
            End Select
        Else
            dx = Math.Abs(dxmax - dxmin)
            dy = Math.Abs(dymax - dymin)
            ' Mode 1 takes the percentage of the width, 2 of the height, 3 uses the raw value, and
            ' any other value uses the shorter side.
            Select Case Val(MaxStr)
                Case 3
                    cr = cornerVal
                Case 1
                    cr = dx * cornerVal * 0.01
                Case 2
                    cr = dy * cornerVal * 0.01
                Case Else
                    ' For example, dx = 100, dy = 50 and cornerVal = 20 give cr = 50 * 20 * 0.01 =
                    ' 10.
                    If dy < dx Then
                        cr = dy * cornerVal * 0.01
                    Else
                        cr = dx * cornerVal * 0.01
                    End If
            End Select
            left = sc * (dxmin + RenderOffsetX)
            top = sc * (dymin + RenderOffsetY)
            width = sc * (dxmax - dxmin) + 1
            height = sc * (dymax - dymin) + 1
        End If

        ' Limits the corner ellipse to the shorter side, so the two arcs on that side can at most
        ' meet.
        If dy < dx Then
            If cr > dy Then cr = dy
        Else
            If cr > dx Then cr = dx
        End If

        ' Each corner removes a square of side cr/2 and adds back a quarter circle, which gives
        ' cr²(π/4 - 1) in total. With dx = 100, dy = 50 and cr = 10, the area is 5000 - 21.5 ≈
        ' 4978.5.
        m_Area = dx * dy + cr * cr * (Math.PI / 4 - 1)

        ' lw = -1000 selects clip mode: the rounded region becomes the device context's clip
        ' region and nothing is drawn.
        If lw = -1000 Then
            rgn = CreateRoundRectRgn(left, top, left + width, top + height, sc * cr, sc * cr)
            ' The HDC from GetHdc must be released before the Graphics object is used again, which
            ' is why ReleaseHdc follows every GetHdc in this method.
            SelectClipRgn(g.GetHdc.ToInt32, rgn)
            g.ReleaseHdc()
            DeleteObject(rgn)
            Exit Sub
        End If

        ' Approximates the outline with straight segments so DrawPolygon can stroke and fill it. r
        ' is the scaled arc radius, half the corner ellipse size.
        If Convert2Line Then
            Dim i As Integer
            Dim r As Single = Math.Abs(cr * sc / 2)
            ' dt is the number of segments in a full circle, always a multiple of 4. For r = 50,
            ' Int(2.5) = 2 gives dt = 8: two segments and three points per corner, 12 points in
            ' all.
            Dim dt As Single = 4 * Math.Max(1.0F, Int(r / 20))
            ' dt never exceeds the larger of 4 and r/5, so the dt + 4 points of the four arcs fit
            ' within the r/5 + 10 rows.
            Dim pts(r / 5 + 10, 1) As Single

            ' With y increasing downward, angles 0 to 90° sweep the bottom-right corner. The next
            ' loops continue clockwise on screen through bottom-left, top-left and top-right.
            For i = 0 To dt / 4
                pts(npoints, 0) = left + width - r + r * Math.Cos(i * 2 * Math.PI / dt)
                pts(npoints, 1) = top + height - r + r * Math.Sin(i * 2 * Math.PI / dt)
                npoints += 1
            Next
            ' Each loop starts at the angle where the previous one ended but around another corner
            ' centre, so the jump between the two points is the straight side.
            For i = dt / 4 To dt / 2
                pts(npoints, 0) = left + r + r * Math.Cos(i * 2 * Math.PI / dt)
                pts(npoints, 1) = top + height - r + r * Math.Sin(i * 2 * Math.PI / dt)
                npoints += 1
            Next
            For i = dt / 2 To 3 * dt / 4
                pts(npoints, 0) = left + r + r * Math.Cos(i * 2 * Math.PI / dt)
                pts(npoints, 1) = top + r + r * Math.Sin(i * 2 * Math.PI / dt)
                npoints += 1
            Next
            For i = 3 * dt / 4 To dt
                pts(npoints, 0) = left + width - r + r * Math.Cos(i * 2 * Math.PI / dt)
                pts(npoints, 1) = top + r + r * Math.Sin(i * 2 * Math.PI / dt)
                npoints += 1
            Next
            DrawPolygon(g, pts, npoints, sc, lw)
            Exit Sub
        End If

        ' A positive DropShadowMode draws the shadow first so the shape covers it; a negative mode
        ' is handled after the shape.
        If DropShadowMode > 0 Then
            Dim hdc As Integer = g.GetHdc.ToInt32
            ' The last argument tells the shadow routine whether the shape is filled. A
            ' transparent, invisible-line shape gets no shadow at all.
            If FillStyle <> FillStyleConstants.FSTransparent Then
                DropShadowRoundRectBorder(hdc, left, top, width, height, sc * cr, sc * cr, sc, lw,
                                      DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            Else
                If LineStyle <> LineStyleConstants.Invisible Then
                    DropShadowRoundRectBorder(hdc, left, top, width, height, sc * cr, sc * cr, sc, lw,
                                          DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False)
                End If
            End If
            g.ReleaseHdc()
        End If

        If outPPT Then
            Dim pptShape As Object = outPPTSlide.Shapes.AddShape([Type]:=5, Left:=left, Top:=top, Width:=width, Height:=height)
            ' cornerVal is scaled by 0.005 into the shape's first adjustment; for example, 20
            ' becomes 0.1.
            pptShape.Adjustments(1) = 0.005 * Math.Abs(cornerVal)
            SetPPTLineStyle(pptShape, lw, LineStyle, LineColor, BkColor, LinePitch)
            SetPPTFillStyle(pptShape, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
        End If
        ' GDI+ path for solid or transparent fills, or whenever pubSWFillStyle is off. Other fill
        ' styles go to the region-based DrawFill below.
        If pubSWFillStyle = False Or m_FillStyle = FillStyleConstants.FSSolid Or m_FillStyle = FillStyleConstants.FSTransparent Then
            g.SmoothingMode = SmoothingMode.HighQuality
            If Not m_FillStyle = FillStyleConstants.FSTransparent Then
                Dim fbrush As Brush
                If m_FillStyle = FillStyleConstants.FSSolid Then
                    fbrush = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                Else
                    ' Fill styles other than solid map onto HatchStyle by subtracting 2, with the
                    ' background colour showing between the hatch lines.
                    fbrush = New HatchBrush(CType(m_FillStyle - 2, HatchStyle), ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                End If
                GFillRoundRect(g, fbrush, left, top, width - 1, height - 1, sc * cr, sc * cr)
                fbrush.Dispose()
            End If

            If Not m_LineStyle = LineStyleConstants.Invisible Then
                Dim Pn As Pen
                If m_LineAlphaInverse > 0 Then
                    ' m_LineAlphaInverse stores transparency, so 255 minus it gives the opacity.
                    ' For example, 55 gives alpha 200.
                    Pn = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                Else
                    Pn = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                End If
                SetGeometricPen(Pn)
                ' InsideSolid keeps the stroke inside the outline. Any other line style value is
                ' cast directly to a DashStyle.
                If m_LineStyle = LineStyleConstants.InsideSolid Then
                    Pn.Alignment = PenAlignment.Inset
                Else
                    Pn.DashStyle = CType(m_LineStyle, DashStyle)
                End If
                GDrawRoundRect(g, Pn, left, top, width - 1, height - 1, sc * cr, sc * cr)
                Pn.Dispose()
            End If
        Else
            ' Region-fill path. With an opaque background and FillStyle below 8, the shape is
            ' first painted in the background colour so DrawFill's pattern sits on it.
            If BkMode = BkModeConstants.BKM_OPAQUE And FillStyle < 8 Then
                g.SmoothingMode = SmoothingMode.HighQuality
                Dim Brush As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                GFillRoundRect(g, Brush, left, top, width - 1, height - 1, sc * cr, sc * cr)
                Brush.Dispose()
            End If

            ' EMF output gets a region one unit larger on the right and bottom than screen output.
            If pubOutEMF Then
                rgn = CreateRoundRectRgn(left, top, left + width + 1, top + height + 1, sc * cr, sc * cr)
            Else
                rgn = CreateRoundRectRgn(left, top, left + width, top + height, sc * cr, sc * cr)
            End If
            DrawFill(g.GetHdc.ToInt32, rgn, sc)
            g.ReleaseHdc()
            'じゃらじゃら円の弱点を補う
            If Not m_LineStyle = LineStyleConstants.Invisible Then
                g.SmoothingMode = SmoothingMode.HighQuality
                Dim Pn As Pen
                If m_LineAlphaInverse > 0 Then
                    Pn = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                Else
                    Pn = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                End If
                SetGeometricPen(Pn)
                If m_LineStyle = LineStyleConstants.InsideSolid Then
                    Pn.Alignment = PenAlignment.Inset
                Else
                    Pn.DashStyle = CType(m_LineStyle, DashStyle)
                End If
                GDrawRoundRect(g, Pn, left, top, width - 1, height - 1, sc * cr, sc * cr)
                Pn.Dispose()
            End If
        End If

        If DropShadowMode < 0 Then
            DropShadowRoundRectBorder(g.GetHdc.ToInt32, left, top, width, height, sc * cr, sc * cr,
                                      sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            g.ReleaseHdc()
        End If

    End Sub

    ''' <summary>
    ''' Returns a GDI rounded-rectangle region in unscaled coordinates, grown by nSize on every side
    ''' with its corner size also increased by nSize. It ignores the MaxStr corner modes: cr is
    ''' always a percentage of a side.
    ''' </summary>
    Private Function hRgnRoundRect(ByVal nSize As Integer) As Integer
        Dim x1, x2, y1, y2, cr As Single
        ' Orders the bounds so x1 <= x2 and y1 <= y2; the region therefore does not depend on drag
        ' direction.
        If dxmax > dxmin Then
            x1 = dxmin : x2 = dxmax
        Else
            x1 = dxmax : x2 = dxmin
        End If
        If dymax > dymin Then
            y1 = dymin : y2 = dymax
        Else
            y1 = dymax : y2 = dymin
        End If

        Dim h, w, cx, cy, dx, dy As Single

        ' The isotropic square is used only when the fill is not transparent. Otherwise the full
        ' bounding box is used even for isotropic shapes.
        If Isotropic And Not m_FillStyle = FillStyleConstants.FSTransparent Then
            w = (x2 - x1) / 2
            ' In this branch w is half the width and h is the vertical midpoint, not a height.
            h = (y1 + y2) / 2
            cr = (x2 - x1) * modMain.Eval(MinStr).Real / 100
            cx = x1 + RenderOffsetX : dx = x2 - x1 + 1
            dy = dx
            Select Case GVAlign
                Case 0
                    cy = h - w + RenderOffsetY    '垂直センタリング
                Case 1
                    cy = y1 + RenderOffsetY
                Case 2
                    cy = y2 - 2 * w + RenderOffsetY
            End Select
        Else
            w = x2 - x1
            h = y2 - y1
            If h < w Then
                cr = h * modMain.Eval(MinStr).Real / 100
            Else
                cr = w * modMain.Eval(MinStr).Real / 100
            End If
            cx = x1 + RenderOffsetX : dx = x2 - x1 + 1
            cy = y1 + RenderOffsetY : dy = y2 - y1 + 1
        End If
        ' For example, cx = 10, dx = 51 and nSize = 2 give a horizontal span from 8 to 63.
        Return CreateRoundRectRgn(cx - nSize, cy - nSize, cx + dx + nSize, cy + dy + nSize, cr + nSize, cr + nSize)

    End Function

    ''' <summary>
    ''' Device-context version: vertices are rounded to integers with Sng2Int before DrawPolygon.
    ''' Its geometry matches the Graphics overload and GetTriangleDown.
    ''' </summary>
    Private Sub DrawTriangleDown(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single)
        Dim p1, p2, cy, length As Single
        Dim x(2, 1) As Integer
        If Isotropic Then
            p1 = (dxmin + dxmax) / 2
            p2 = Math.Abs(dxmax - dxmin)
            ' An equilateral triangle's height is side × √3/2. For example, side 100 gives height
            ' 86.6 and area 4330.
            length = p2 * 1.73205080756888 / 2
            m_Area = p2 * length / 2
            Select Case GVAlign
                Case 0
                    cy = (dymin + dymax) / 2
                Case 1
                    cy = dymin + length / 2
                Case 2
                    cy = dymax - length / 2
            End Select
            x(0, 0) = Sng2Int(sc * (p1 + RenderOffsetX))
            ' The apex sits on the dymax side when dymax > dymin and flips when the bounds are
            ' reversed. If dymax = dymin, Sign is 0 and all three y values collapse onto cy.
            x(0, 1) = Sng2Int(sc * (cy + length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY))
            x(1, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            x(1, 1) = Sng2Int(sc * (cy - length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY))
            x(2, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            x(2, 1) = x(1, 1)
        Else
            ' Non-isotropic: the apex is at the horizontal middle on dymax and the base spans
            ' dxmin to dxmax on dymin, filling the bounding box.
            p1 = (dxmin + dxmax) / 2
            m_Area = Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            x(0, 0) = Sng2Int(sc * (p1 + RenderOffsetX))
            x(0, 1) = Sng2Int(sc * (dymax + RenderOffsetY))
            x(1, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            x(1, 1) = Sng2Int(sc * (dymin + RenderOffsetY))
            x(2, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            x(2, 1) = x(1, 1)
        End If

        DrawPolygon(phdc, x, 3, sc, lw)
    End Sub

    ''' <summary>
    ''' Same vertices as the device-context overload, kept as Single instead of rounded integers.
    ''' </summary>
    Private Sub DrawTriangleDown(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single)
        Dim p1, p2, cy, length As Single
        Dim x(2, 1) As Single
        If Isotropic Then
            p1 = (dxmin + dxmax) / 2
            p2 = Math.Abs(dxmax - dxmin)
            length = p2 * 1.73205080756888 / 2
            m_Area = p2 * length / 2
            Select Case GVAlign
                Case 0
                    cy = (dymin + dymax) / 2
                Case 1
                    cy = dymin + length / 2
                Case 2
                    cy = dymax - length / 2
            End Select
            x(0, 0) = sc * (p1 + RenderOffsetX)
            x(0, 1) = sc * (cy + length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY)
            x(1, 0) = sc * (dxmin + RenderOffsetX)
            x(1, 1) = sc * (cy - length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY)
            x(2, 0) = sc * (dxmax + RenderOffsetX)
            x(2, 1) = x(1, 1)
        Else
            p1 = (dxmin + dxmax) / 2
            m_Area = Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            x(0, 0) = sc * (p1 + RenderOffsetX)
            x(0, 1) = sc * (dymax + RenderOffsetY)
            x(1, 0) = sc * (dxmin + RenderOffsetX)
            x(1, 1) = sc * (dymin + RenderOffsetY)
            x(2, 0) = sc * (dxmax + RenderOffsetX)
            x(2, 1) = x(1, 1)
        End If
        DrawPolygon(g, x, 3, sc, lw)
    End Sub

    ''' <summary>
    ''' Returns the down triangle's three vertices unscaled, as Doubles, through the ByRef
    ''' arguments. A is the apex and B, C are the base ends. cy is set from by so the base stays
    ''' level.
    ''' </summary>
    Public Sub GetTriangleDown(ByRef ax As Double, ByRef ay As Double, ByRef bx As Double, ByRef by As Double, ByRef cx As Double, ByRef cy As Double)
        Dim y As Double

        If Isotropic Then
            ax = (dxmin + dxmax) / 2
            Dim l As Double = Math.Abs(dxmax - dxmin) * 1.73205080756888 / 2
            Select Case GVAlign
                Case 0
                    y = (dymin + dymax) / 2
                Case 1
                    y = dymin + l / 2
                Case 2
                    y = dymax - l / 2
            End Select
            ax = ax + RenderOffsetX
            ay = y + l / 2 * Math.Sign(dymax - dymin) + RenderOffsetY
            bx = dxmin + RenderOffsetX
            by = y - l / 2 * Math.Sign(dymax - dymin) + RenderOffsetY
            cx = dxmax + RenderOffsetX
            cy = by
        Else
            ax = (dxmin + dxmax) / 2
            ax = ax + RenderOffsetX
            ay = dymax + RenderOffsetY
            bx = dxmin + RenderOffsetX
            by = dymin + RenderOffsetY
            cx = dxmax + RenderOffsetX
            cy = by
        End If
    End Sub
    ''' <summary>
    ''' Mirror of DrawTriangleDown: the apex moves to the dymin side (when dymax &gt; dymin) and the
    ''' base to the dymax side. Areas are the same.
    ''' </summary>
    Private Sub DrawTriangleUp(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single)
        Dim p1, p2, cy, length As Single
        Dim x(2, 1) As Integer
        If Isotropic Then
            p1 = (dxmin + dxmax) / 2
            p2 = dxmax - dxmin
            If p2 < 0 Then p2 = -p2
            length = p2 * 1.73205080756888 / 2
            m_Area = p2 * length / 2
            Select Case GVAlign
                Case 0
                    cy = (dymin + dymax) / 2
                Case 1
                    cy = dymin + length / 2
                Case 2
                    cy = dymax - length / 2
            End Select
            x(0, 0) = Sng2Int(sc * (p1 + RenderOffsetX))
            x(0, 1) = Sng2Int(sc * (cy - length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY))
            x(1, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            x(1, 1) = Sng2Int(sc * (cy + length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY))
            x(2, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            x(2, 1) = x(1, 1)
        Else
            p1 = (dxmin + dxmax) / 2
            m_Area = Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            x(0, 0) = Sng2Int(sc * (p1 + RenderOffsetX))
            x(0, 1) = Sng2Int(sc * (dymin + RenderOffsetY))
            ' The non-isotropic base is listed dxmax first, the reverse of the isotropic branch.
            x(1, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            x(1, 1) = Sng2Int(sc * (dymax + RenderOffsetY))
            x(2, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            x(2, 1) = x(1, 1)
        End If

        DrawPolygon(phdc, x, 3, sc, lw)
    End Sub

    ''' <summary>
    ''' Graphics overload of DrawTriangleUp with unrounded Single vertices.
    ''' </summary>
    Private Sub DrawTriangleUp(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single)
        Dim p1, p2, cy, length As Single
        Dim x(2, 1) As Single
        If Isotropic Then
            p1 = (dxmin + dxmax) / 2
            p2 = dxmax - dxmin
            If p2 < 0 Then p2 = -p2
            length = p2 * 1.73205080756888 / 2
            m_Area = p2 * length / 2
            Select Case GVAlign
                Case 0
                    cy = (dymin + dymax) / 2
                Case 1
                    cy = dymin + length / 2
                Case 2
                    cy = dymax - length / 2
            End Select
            x(0, 0) = sc * (p1 + RenderOffsetX)
            x(0, 1) = sc * (cy - length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY)
            x(1, 0) = sc * (dxmin + RenderOffsetX)
            x(1, 1) = sc * (cy + length / 2 * Math.Sign(dymax - dymin) + RenderOffsetY)
            x(2, 0) = sc * (dxmax + RenderOffsetX)
            x(2, 1) = x(1, 1)
        Else
            p1 = (dxmin + dxmax) / 2
            m_Area = Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            x(0, 0) = sc * (p1 + RenderOffsetX)
            x(0, 1) = sc * (dymin + RenderOffsetY)
            x(1, 0) = sc * (dxmax + RenderOffsetX)
            x(1, 1) = sc * (dymax + RenderOffsetY)
            x(2, 0) = sc * (dxmin + RenderOffsetX)
            x(2, 1) = x(1, 1)
        End If
        DrawPolygon(g, x, 3, sc, lw)
    End Sub

    ''' <summary>
    ''' Unscaled vertex output for the up triangle; it matches DrawTriangleUp, including the base
    ''' order in each branch.
    ''' </summary>
    Public Sub GetTriangleUp(ByRef ax As Double, ByRef ay As Double, ByRef bx As Double, ByRef by As Double, ByRef cx As Double, ByRef cy As Double)
        Dim y As Double

        If Isotropic Then
            ax = (dxmin + dxmax) / 2
            Dim l As Double = dxmax - dxmin
            If l < 0 Then l = -l
            l = l * 1.73205080756888 / 2
            Select Case GVAlign
                Case 0
                    y = (dymin + dymax) / 2
                Case 1
                    y = dymin + l / 2
                Case 2
                    y = dymax - l / 2
            End Select
            ax = ax + RenderOffsetX
            ay = y - l / 2 * Math.Sign(dymax - dymin) + RenderOffsetY
            bx = dxmin + RenderOffsetX
            by = y + l / 2 * Math.Sign(dymax - dymin) + RenderOffsetY
            cx = dxmax + RenderOffsetX
            cy = by
        Else
            ax = (dxmin + dxmax) / 2
            ax = ax + RenderOffsetX
            ay = dymin + RenderOffsetY
            bx = dxmax + RenderOffsetX
            by = dymax + RenderOffsetY
            cx = dxmin + RenderOffsetX
            cy = by
        End If
    End Sub
    ''' <summary>
    ''' Builds an up-triangle region whose edges are each pushed outward by nSize. The bounds are
    ''' normalised first, so here the apex is always on the smaller y.
    ''' </summary>
    Private Function hRgnTriangleUp(ByVal nSize As Integer) As Integer
        Dim Rgn As Integer
        Dim x1, x2, y1, y2 As Single
        Dim p(2, 1) As Integer
        If dxmax > dxmin Then
            x1 = dxmin : x2 = dxmax
        Else
            x1 = dxmax : x2 = dxmin
        End If
        If dymax > dymin Then
            y1 = dymin : y2 = dymax
        Else
            y1 = dymax : y2 = dymin
        End If

        Dim cx, sx, sy, slant, cy As Single
        If Isotropic Then
            cx = (x1 + x2) / 2
            sx = x2 - x1
            sy = sx * 1.73205080756888 / 2
            Select Case GVAlign
                Case 0
                    cy = (y1 + y2) / 2
                Case 1
                    cy = y1 + sy / 2
                Case 2
                    cy = y2 - sy / 2
            End Select
            p(0, 0) = cx + RenderOffsetX
            ' Pushing the sides of an equilateral triangle out by d moves the apex 2d along its
            ' axis and each base corner out by √3·d horizontally and d vertically.
            p(0, 1) = cy - (sy / 2 + 2 * nSize) + RenderOffsetY
            p(1, 0) = x1 + RenderOffsetX - 1.73205080756888 * nSize
            p(1, 1) = cy + (sy / 2 + nSize) + RenderOffsetY
            p(2, 0) = x2 + RenderOffsetX + 1.73205080756888 * nSize
            p(2, 1) = p(1, 1)
        Else
            cx = (x1 + x2) / 2
            sx = (x2 - x1) / 2
            sy = y2 - y1
            ' sx is half the base, sy the height and slant the side length. The apex rises by
            ' slant/sx·nSize and each base corner moves out by nSize(sx + slant)/sy. For example,
            ' sx = 30, sy = 40, slant = 50 and nSize = 2 give 3.33 and 4.
            slant = Math.Sqrt(sx * sx + sy * sy)
            p(0, 0) = cx + RenderOffsetX
            p(0, 1) = y1 - slant / sx * nSize + RenderOffsetY
            p(1, 0) = x2 + nSize * (sx + slant) / sy + RenderOffsetX
            p(1, 1) = y2 + nSize + RenderOffsetY
            p(2, 0) = x1 - nSize * (sx + slant) / sy + RenderOffsetX
            p(2, 1) = p(1, 1)
        End If
        ' p is an Integer array, so every vertex above is rounded on assignment. Its row-major
        ' layout places the three x,y pairs one after another from p(0,0).
        Rgn = CreatePolygonRgn(p(0, 0), 3, 2)
        Return Rgn
    End Function

    Private Sub CheckRgn(ByVal hrgn As Integer, ByVal nSize As Integer)
        ' テスト用サブルーチン
    End Sub

    ''' <summary>
    ''' Down-triangle version of hRgnTriangleUp: the same offsets with the apex on the larger y and
    ''' the base on the smaller.
    ''' </summary>
    Private Function hRgnTriangleDown(ByVal nSize As Integer) As Integer
        Dim Rgn As Integer
        Dim x1, x2, y1, y2 As Single
        Dim p(2, 1) As Integer
        If dxmax > dxmin Then
            x1 = dxmin : x2 = dxmax
        Else
            x1 = dxmax : x2 = dxmin
        End If
        If dymax > dymin Then
            y1 = dymin : y2 = dymax
        Else
            y1 = dymax : y2 = dymin
        End If

        Dim cx, sx, sy, slant, cy As Single
        If Isotropic Then
            cx = (x1 + x2) / 2
            sx = x2 - x1
            sy = sx * 1.73205080756888 / 2
            Select Case GVAlign
                Case 0
                    cy = (y1 + y2) / 2
                Case 1
                    cy = y1 + sy / 2
                Case 2
                    cy = y2 - sy / 2
            End Select
            p(0, 0) = cx + RenderOffsetX
            ' The apex is pushed down by 2·nSize and the base lines up by nSize, the reverse of
            ' the up case.
            p(0, 1) = cy + (sy / 2 + 2 * nSize) + RenderOffsetY
            p(1, 0) = x1 + RenderOffsetX - 1.73205080756888 * nSize
            p(1, 1) = cy - (sy / 2 + nSize) + RenderOffsetY
            p(2, 0) = x2 + RenderOffsetX + 1.73205080756888 * nSize
            p(2, 1) = p(1, 1)
        Else
            cx = (x1 + x2) / 2
            sx = (x2 - x1) / 2
            sy = y2 - y1
            slant = Math.Sqrt(sx * sx + sy * sy)
            p(0, 0) = cx + RenderOffsetX
            p(0, 1) = y2 + slant / sx * nSize + RenderOffsetY
            p(1, 0) = x2 + nSize * (sx + slant) / sy + RenderOffsetX
            p(1, 1) = y1 - nSize + RenderOffsetY
            p(2, 0) = x1 - nSize * (sx + slant) / sy + RenderOffsetX
            p(2, 1) = p(1, 1)
        End If
        Rgn = CreatePolygonRgn(p(0, 0), 3, 2)
        Return Rgn
    End Function
    ''' <summary>
    ''' Draws a triangle with its apex on the dxmin side and a vertical base on the dxmax side.
    ''' </summary>
    Private Sub DrawTriangleLeft(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single)
        Dim length, cy, p2 As Single
        Dim x(2, 1) As Integer
        If Isotropic Then
            length = Math.Abs(dxmax - dxmin)
            ' In isotropic mode the horizontal extent is the triangle's height and p2 = height/√3
            ' is half the base, giving an equilateral triangle. For example, 100 gives p2 ≈ 57.7
            ' and an area of about 5774.
            p2 = length / 1.73205080756888
            m_Area = length * p2
            Select Case GVAlign
                Case 0
                    cy = (dymin + dymax) / 2
                Case 1
                    ' GVAlign 1 puts the top base corner on dymin, and 2 puts the bottom corner on
                    ' dymax.
                    cy = dymin + p2
                Case 2
                    cy = dymax - p2
            End Select
            x(0, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            x(0, 1) = Sng2Int(sc * (cy + RenderOffsetY))
            x(1, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            x(1, 1) = Sng2Int(sc * (cy - p2 + RenderOffsetY))
            x(2, 0) = x(1, 0)
            x(2, 1) = Sng2Int(sc * (cy + p2 + RenderOffsetY))
        Else
            ' Non-isotropic: the apex is at the vertical middle on dxmin, and the base runs from
            ' dymin to dymax on dxmax.
            cy = (dymin + dymax) / 2
            m_Area = Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            x(0, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            x(0, 1) = Sng2Int(sc * (cy + RenderOffsetY))
            x(1, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            x(1, 1) = Sng2Int(sc * (dymin + RenderOffsetY))
            x(2, 0) = x(1, 0)
            x(2, 1) = Sng2Int(sc * (dymax + RenderOffsetY))
        End If

        DrawPolygon(phdc, x, 3, sc, lw)
    End Sub

End Class
