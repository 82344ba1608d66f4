' Computes the on-screen ellipse for the current shape from its bounding box (dxmin, dxmax, dymin,
' dymax), the render offsets, the scale and the isotropic flag. It draws that ellipse to a GDI
' device context or a GDI+ Graphics, and can also write it to PowerPoint and EPS. It also returns
' GDI regions for the ellipse, its circle or rectangle variants, grown by a margin. DrawOEllipse
' checks its modes in a fixed order: clip-only when lw is -1000, then polygon conversion, then the
' positive drop shadow, the main fill and border, and last the negative drop shadow. The region
' helpers, DrawFill and EPSEllipse share the same corner convention.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Friend Class MfMake

    ''' <summary>
    ''' Returns a GDI elliptic region over the normalised bounding box, in unscaled coordinates,
    ''' grown by nSize on every side; a filled isotropic shape gets a circle as wide as the box
    ''' instead.
    ''' </summary>
    Private Function hRgnEllipse(nSize As Integer) As Integer
        Dim ix0 As Single, ix1 As Single, iy0 As Single, iy1 As Single, width As Single, height As Single
        Dim xleft As Single, xright As Single, ytop As Single, ybottom As Single
        ' The box corners may be stored in either order, so they are sorted into left/right and
        ' top/bottom before any size is taken.
        If dxmax > dxmin Then
            xleft = dxmin
            xright = dxmax
        Else
            xleft = dxmax
            xright = dxmin
        End If
        If dymax > dymin Then
            ytop = dymin
            ybottom = dymax
        Else
            ytop = dymax
            ybottom = dymin
        End If
        ' With a fill, an isotropic shape becomes a circle of the box width, placed vertically by
        ' GVAlign: 0 centres it, 1 aligns it to the top and 2 to the bottom. Example: x 10..30 and
        ' y 0..100 with GVAlign 0 give a = 10, b = 50, so iy0 = 40 and the circle is 21 x 21.
        If Isotropic And m_FillStyle <> FillStyleConstants.FSTransparent Then
            Dim a, b As Single
            a = 0.5 * (xright - xleft)
            b = 0.5 * (ytop + ybottom)
            ix0 = xleft
            width = xright - xleft + 1
            height = width
            ' Case 2 subtracts the diameter 2a, but the height is 2a + 1, so the circle reaches
            ' one unit past ybottom.
            Select Case GVAlign
                Case 0
                    iy0 = b - a + RenderOffsetY
                Case 1
                    iy0 = ytop + RenderOffsetY
                Case 2
                    iy0 = ybottom - (a * 2) + RenderOffsetY
            End Select
        Else
            ix0 = xleft
            iy0 = ytop + RenderOffsetY
            width = xright - xleft + 1
            height = ybottom - ytop + 1
        End If
        ' The Y offset was already added in each branch, so only the X offset is applied here,
        ' once for both branches.
        ix0 = ix0 + RenderOffsetX
        ix1 = ix0 + width
        iy1 = iy0 + height
        ' Adding and subtracting nSize enlarges the region symmetrically; a negative nSize shrinks
        ' it.
        Return CreateEllipticRgn(ix0 - nSize, iy0 - nSize, ix1 + nSize, iy1 + nSize)
    End Function

    ''' <summary>
    ''' Uses the same placement rules as hRgnEllipse but returns a rectangular region over the same
    ''' extent, grown by nSize.
    ''' </summary>
    Private Function hRgnRect(nSize As Integer) As Integer
        Dim ix0 As Single, ix1 As Single, iy0 As Single, iy1 As Single, width As Single, height As Single
        Dim xleft As Single, xright As Single, ytop As Single, ybottom As Single
        If dxmax > dxmin Then
            xleft = dxmin
            xright = dxmax
        Else
            xleft = dxmax
            xright = dxmin
        End If
        If dymax > dymin Then
            ytop = dymin
            ybottom = dymax
        Else
            ytop = dymax
            ybottom = dymin
        End If
        If Isotropic And m_FillStyle <> FillStyleConstants.FSTransparent Then
            Dim a, b As Single
            a = 0.5 * (xright - xleft)
            b = 0.5 * (ytop + ybottom)
            ix0 = xleft
            width = xright - xleft + 1
            height = width
            Select Case GVAlign
                Case 0
                    iy0 = b - a + RenderOffsetY
                Case 1
                    iy0 = ytop + RenderOffsetY
                Case 2
                    iy0 = ybottom - (a * 2) + RenderOffsetY
            End Select
        Else
            ix0 = xleft
            iy0 = ytop + RenderOffsetY
            width = xright - xleft + 1
            height = ybottom - ytop + 1
        End If
        ix0 = ix0 + RenderOffsetX
        ix1 = ix0 + width
        iy1 = iy0 + height
        Return CreateRectRgn(ix0 - nSize, iy0 - nSize, ix1 + nSize, iy1 + nSize)
    End Function

    ''' <summary>
    ''' Draws the shape's ellipse on a GDI device context, scaled by sc with line width lw;
    ''' bHalfSize draws a concentric ellipse at half size.
    ''' </summary>
    Private Sub DrawOEllipse(ByRef phdc As Integer, sc As Single, lw As Single,
                             Optional bHalfSize As Boolean = False)
        'Draws a filled ellipse
        Dim ox0 As Single, oy0 As Single, ix0 As Single, ix1 As Single, iy0 As Single, iy1 As Single
        Dim width As Single, height As Single, hei As Single
        Dim NewRgn As Integer
        Dim PenSave As Integer, BrushSave As Integer, SavePen As Integer,
            SaveBrush As Integer
        ' Isotropic shapes become a circle whose radius hei is half the box diagonal, so it passes
        ' through all four box corners. Fix truncates toward zero, so coordinates are whole device
        ' units.
        If Isotropic Then
            hei = Math.Sqrt(((dxmax - dxmin) ^ 2) + ((dymax - dymin) ^ 2)) / 2
            oy0 = (dymin + dymax) / 2
            ix0 = Fix(sc * ((dxmin + dxmax) / 2 - hei + RenderOffsetX))
            iy0 = Fix(sc * (oy0 - hei + RenderOffsetY))
            width = Fix(sc * hei * 2) + 1
            height = width
        Else
            ox0 = (dxmin + dxmax) / 2
            oy0 = (dymin + dymax) / 2
            ' Otherwise each semi-axis is the half-extent times the square root of 2, which puts
            ' the box corners on the ellipse. Example: box 0..10 by 0..20 at sc 1 gives ix0 =
            ' Fix(5 - 7.07) = -2 and width = Fix(14.14) + 1 = 15.
            ix0 = Fix(sc * (ox0 - (dxmax - dxmin) * 1.4142135623731 / 2 + RenderOffsetX))
            iy0 = Fix(sc * (oy0 - (dymax - dymin) * 1.4142135623731 / 2 + RenderOffsetY))
            width = Fix(sc * (dxmax - dxmin) * 1.4142135623731) + 1
            height = Fix(sc * (dymax - dymin) * 1.4142135623731) + 1
        End If
        ' The area stored is pi times the box width and height over 4, taken from the bounding box
        ' and not from the enlarged ellipse drawn. A half-size pass leaves it unchanged.
        If Not bHalfSize Then m_Area = Math.PI * Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 4
        ' Shifting by a quarter before halving keeps the centre fixed. Example: ix0 = 0 and width
        ' 16 become ix0 = 4 and width 8.
        If bHalfSize Then
            ix0 = ix0 + width / 4
            width = width / 2
            iy0 = iy0 + height / 4
            height = height / 2
        End If
        ix1 = ix0 + width
        iy1 = iy0 + height
        ' An lw of -1000 asks for no drawing: the ellipse becomes the clip region of the device
        ' context, and of the EPS output when it is open.
        If lw = -1000 Then
            NewRgn = CreateEllipticRgn(ix0, iy0, ix1, iy1)
            SelectClipRgn(phdc, NewRgn)
            ' SelectClipRgn keeps its own copy of the region, so the handle can be deleted right
            ' away.
            DeleteObject(NewRgn)
            If fidEPS Then
                ' EPS receives corners one unit in from the GDI bounds, because GDI Ellipse
                ' excludes its right and bottom edges.
                EPSEllipse(ix0, iy0, ix1 - 1, iy1 - 1)
                EPSClip()
            End If
            Exit Sub
        End If

        'Convert to polygon
        If Convert2Line Then
            ' When converting to lines, the ellipse is approximated by a polygon and drawn with
            ' DrawPolygon instead of as an ellipse.
            Dim nsegments, ExternPolygon(,) As Integer
            Dim halfwidth, halfheight, cw2, ch2 As Single
            Dim i As Integer
            Dim cx, cy As Single
            cx = ix0 + width / 2
            cy = iy0 + height / 2
            halfwidth = Math.Abs(width) / 2
            halfheight = Math.Abs(height) / 2
            cw2 = halfwidth
            ch2 = halfheight
            ' Uses one vertex for about every 10 units of half-width plus half-height. Example:
            ' 100 x 60 gives (50 + 30) / 10 = 8 vertices, 45 degrees apart.
            nsegments = CInt((cw2 + ch2) / 10)
            ' The array has nsegments + 1 rows, and only the first nsegments are filled.
            ' DrawPolygon receives the count it should use.
            ReDim ExternPolygon(nsegments, 1)
            For i = 0 To nsegments - 1
                ExternPolygon(i, 0) = CInt(cx + halfwidth * Math.Cos(i * 2 * Math.PI / nsegments))
                ExternPolygon(i, 1) = CInt(cy + halfheight * Math.Sin(i * 2 * Math.PI / nsegments))
            Next i
            DrawPolygon(phdc, ExternPolygon, nsegments, sc, lw)
            Exit Sub
        End If

        'drop shadow
        If DropShadowMode > 0 Then
            ' A positive DropShadowMode draws the shadow before the shape so the shape covers it.
            ' A filled shape casts a filled shadow; an unfilled one casts only a border shadow,
            ' and only when its line is visible.
            If FillStyle <> FillStyleConstants.FSTransparent Then
                Call DropShadowEllipticBorder(phdc, ix0, iy0, width, height, sc, lw, DropShadowMode, DropShadowWidth,
                                          DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            ElseIf LineStyle <> LineStyleConstants.Invisible Then
                Call DropShadowEllipticBorder(phdc, ix0, iy0, width, height, sc, lw, DropShadowMode, DropShadowWidth,
                                          DropShadowColor, DropShadowDistance, DropShadowAngle, False)
            End If
        End If

        ' The shape itself is drawn only when hRgnDropShadowGroup is 0; otherwise only the shadows
        ' in this method are drawn.
        If hRgnDropShadowGroup = 0 Then
            'Output to PowerPoint
            If outPPT Then
                Dim oSh As Object
                ' The PowerPoint oval uses the same device-unit rectangle and is added alongside
                ' the screen drawing, not instead of it.
                oSh = outPPTSlide.Shapes.AddShape([Type]:=MsoAutoShapeType.msoShapeOval, Left:=ix0, Top:=iy0, Width:=width, Height:=height)
                SetPPTLineStyle(oSh, lw, LineStyle, LineColor, BkColor, LinePitch)
                SetPPTFillStyle(oSh, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
            End If
            ' Solid, transparent or non-special fill styles are drawn directly with a brush; the
            ' Else branch fills hatched or patterned styles through DrawFill and a region.
            If Not pubSWFillStyle Or m_FillStyle = FillStyleConstants.FSSolid Or m_FillStyle = FillStyleConstants.FSTransparent Then
                ' Plain GDI is used for line conversion, metafile rendering or non-EMF output;
                ' otherwise GDI+ draws on the same handle for antialiased output.
                If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
                    SetBkMode(phdc, m_BkMode)
                    SetBkColor(phdc, m_BkColor)

                    PenSave = SelectPen(phdc, lw, m_LineStyle, m_LineColor, SavePen)
                    BrushSave = SelectBrush(phdc, m_FillStyle, m_FillColor, SaveBrush)

                    Ellipse(phdc, ix0, iy0, ix1, iy1)
                    RestoreObjects(phdc, SavePen, PenSave)
                    RestoreObjects(phdc, SaveBrush, BrushSave)
                Else
                    ' GDI+ rectangles include their right and bottom edges, so width - 1 and
                    ' height - 1 match the area GDI Ellipse covers for ix0..ix1.
                    Dim g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                    g.SmoothingMode = SmoothingMode.HighQuality
                    'Draw the fill
                    Dim brush As Brush
                    If m_FillStyle <> FillStyleConstants.FSTransparent Then
                        If m_FillStyle = FillStyleConstants.FSSolid Then
                            brush = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                        Else
                            ' The cast assumes that hatched fill-style constants sit exactly 2
                            ' above the matching HatchStyle values.
                            brush = New HatchBrush(CType((m_FillStyle - 2), HatchStyle),
                                                   ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                        End If
                        g.FillEllipse(brush, New Rectangle(ix0, iy0, width - 1, height - 1))
                        brush.Dispose()
                    End If
                    'Draw the boundary
                    If m_LineStyle <> LineStyleConstants.Invisible Then
                        Dim pen As New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                        SetGeometricPen(pen)
                        ' InsideSolid keeps the stroke inside the outline; every other line style
                        ' is cast directly to a DashStyle value.
                        If m_LineStyle = LineStyleConstants.InsideSolid Then
                            pen.Alignment = PenAlignment.Inset
                        Else
                            pen.DashStyle = CType(m_LineStyle, DashStyle)
                        End If
                        g.DrawEllipse(pen, New Rectangle(ix0, iy0, width - 1, height - 1))
                        pen.Dispose()
                    End If
                    g.Dispose()
                End If

                ' EPS output mirrors the direct fill and border, using the same inset corners as
                ' the clip case.
                If fidEPS Then
                    EPSEllipse(ix0, iy0, ix1 - 1, iy1 - 1)
                    EPSDrawFigure(m_FillStyle, m_FillColor, lw, m_LineStyle, m_LineColor)
                End If
            Else
                ' For an opaque background with a fill style below FSVerticalBrick, the ellipse is
                ' first painted in the background colour so the pattern's gaps show it. The
                ' invisible pen keeps an outline off this pass.
                If BkMode = BkModeConstants.BKM_OPAQUE And FillStyle < FillStyleConstants.FSVerticalBrick _
                  Then
                    If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
                        'Fill by background color (FS = dithered or hatched filling style & BkMode=Opaque)
                        PenSave = SelectPen(phdc, 1, LineStyleConstants.Invisible,
                                            ColorTranslator.ToOle(Color.Black), SavePen)
                        ' The selected pen and brush are restored after drawing, so the context
                        ' returns to its prior state.
                        BrushSave = SelectBrush(phdc, FillStyleConstants.FSSolid, m_BkColor, SaveBrush)
                        Ellipse(phdc, ix0, iy0, ix1, iy1)
                        RestoreObjects(phdc, SavePen, PenSave)
                        RestoreObjects(phdc, SaveBrush, BrushSave)
                    Else
                        'Fill by background color (FS = dithered or hatched filling style & BkMode=Opaque)
                        Dim g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                        g.SmoothingMode = SmoothingMode.HighQuality
                        Dim brush As Brush
                        brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                        g.FillEllipse(brush, New Rectangle(ix0, iy0, width - 1, height - 1))
                        brush.Dispose()
                        g.Dispose()
                    End If
                    If fidEPS Then
                        EPSEllipse(ix0, iy0, ix1 - 1, iy1 - 1)
                        EPSDrawFigure(FillStyleConstants.FSSolid, m_BkColor, 1, LineStyleConstants.Invisible,
                                      ColorTranslator.ToOle(Color.Black))
                    End If
                End If

                ' EMF output gets a region one unit larger on the right and bottom than other
                ' output.
                If pubOutEMF Then
                    NewRgn = CreateEllipticRgn(ix0, iy0, ix1 + 1, iy1 + 1)
                Else
                    NewRgn = CreateEllipticRgn(ix0, iy0, ix1, iy1)
                End If
                If fidEPS Then
                    EPSEllipse(ix0, iy0, ix1 - 1, iy1 - 1)
                    PrintLine(fidEPS, "clip")
                End If
                ' DrawFill paints the pattern inside NewRgn; the EPS clip set just before limits
                ' the EPS fill to the ellipse.
                DrawFill(phdc, NewRgn, sc)
                ' The border is drawn after the pattern with a null brush, so it outlines the fill
                ' without painting over it.
                If m_LineStyle <> LineStyleConstants.Invisible Then
                    If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
                        'Draw the boundary with  stock null brush
                        PenSave = SelectPen(phdc, lw, m_LineStyle, m_LineColor, SavePen)
                        BrushSave = SelectBrush(phdc, FillStyleConstants.FSTransparent, 0, SaveBrush)
                        Ellipse(phdc, ix0, iy0, ix1, iy1)
                        RestoreObjects(phdc, SavePen, PenSave)
                        RestoreObjects(phdc, SaveBrush, BrushSave)
                    Else
                        Dim g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                        g.SmoothingMode = SmoothingMode.HighQuality
                        Dim pen As New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                        SetGeometricPen(pen)
                        If m_LineStyle = LineStyleConstants.InsideSolid Then
                            pen.Alignment = PenAlignment.Inset
                        Else
                            pen.DashStyle = CType(m_LineStyle, DashStyle)
                        End If
                        g.DrawEllipse(pen, New Rectangle(ix0, iy0, width - 1, height - 1))
                        pen.Dispose()
                        g.Dispose()
                    End If
                    If fidEPS Then
                        EPSEllipse(ix0, iy0, ix1 - 1, iy1 - 1)
                        EPSDrawFigure(FillStyleConstants.FSTransparent, 0, lw, m_LineStyle, m_LineColor)
                    End If
                End If
            End If
        End If

        ' A negative DropShadowMode draws the shadow after the shape, on top of it, and always
        ' filled.
        If DropShadowMode < 0 Then Call DropShadowEllipticBorder(phdc, ix0, iy0, width, height, sc, lw, DropShadowMode,
            DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
    End Sub
    ''' <summary>
    ''' Performs the same steps as the device-context version on a GDI+ Graphics, but keeps
    ''' fractional coordinates, with no Fix, and writes no EPS.
    ''' </summary>
    Private Sub DrawOEllipse(ByRef g As Graphics, sc As Single, lw As Single, Optional bHalfSize As Boolean = False)
        'Draws a filled ellipse
        Dim ox0 As Single, oy0 As Single, ix0 As Single, ix1 As Single, iy0 As Single, iy1 As Single
        Dim width As Single, height As Single, hei As Single
        Dim NewRgn As Integer, phdc As Integer
        If Isotropic Then
            hei = Math.Sqrt(((dxmax - dxmin) ^ 2) + ((dymax - dymin) ^ 2)) / 2
            oy0 = (dymin + dymax) / 2
            ' Without Fix, the ellipse keeps sub-unit positions. Example: a box 0..10 gives ix0 =
            ' -2.07 here, where the GDI version gives -2.
            ix0 = sc * ((dxmin + dxmax) / 2 - hei + RenderOffsetX)
            iy0 = sc * (oy0 - hei + RenderOffsetY)
            width = sc * hei * 2 + 1
            height = width
        Else
            ox0 = (dxmin + dxmax) / 2
            oy0 = (dymin + dymax) / 2
            ix0 = sc * (ox0 - (dxmax - dxmin) * 1.4142135623731 / 2 + RenderOffsetX)
            iy0 = sc * (oy0 - (dymax - dymin) * 1.4142135623731 / 2 + RenderOffsetY)
            width = sc * (dxmax - dxmin) * 1.4142135623731 + 1
            height = sc * (dymax - dymin) * 1.4142135623731 + 1
        End If
        If Not bHalfSize Then m_Area = Math.PI * Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 4
        If bHalfSize Then
            ix0 = ix0 + width / 4
            width = width / 2
            iy0 = iy0 + height / 4
            height = height / 2
        End If
        ix1 = ix0 + width
        iy1 = iy0 + height
        ' The clip case turns the GDI region into a GDI+ Region for g.Clip; the Using block
        ' disposes that Region, and the handle is deleted after it.
        If lw = -1000 Then
            NewRgn = CreateEllipticRgn(ix0, iy0, ix1, iy1)
            Using clipRgn As Region = Region.FromHrgn(CType(NewRgn, IntPtr))
                g.Clip = clipRgn
            End Using
            DeleteObject(NewRgn)
            Exit Sub
        End If

        'Convert to polygon
        If Convert2Line Then
            ' The polygon here uses Single vertices, so the approximation is not rounded to whole
            ' units.
            Dim nsegments As Integer, ExternPolygon(,) As Single
            Dim halfwidth, halfheight, cw2, ch2 As Single
            Dim i As Integer
            Dim cx, cy As Single
            cx = ix0 + width / 2
            cy = iy0 + height / 2
            halfwidth = Math.Abs(width) / 2
            halfheight = Math.Abs(height) / 2
            cw2 = halfwidth
            ch2 = halfheight
            nsegments = CInt((cw2 + ch2) / 10)
            ReDim ExternPolygon(nsegments, 1)
            For i = 0 To nsegments - 1
                ExternPolygon(i, 0) = cx + halfwidth * Math.Cos(i * 2 * Math.PI / nsegments)
                ExternPolygon(i, 1) = cy + halfheight * Math.Sin(i * 2 * Math.PI / nsegments)
            Next i
            DrawPolygon(g, ExternPolygon, nsegments, sc, lw)
            Exit Sub
        End If

        'drop shadow
        If DropShadowMode > 0 Then
            ' GDI-based shadow drawing needs a raw handle. ReleaseHdc must follow before the
            ' Graphics is used again.
            phdc = g.GetHdc().ToInt32
            If FillStyle <> FillStyleConstants.FSTransparent Then
                Call DropShadowEllipticBorder(phdc, ix0, iy0, width, height, sc, lw, DropShadowMode, DropShadowWidth,
                                              DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            ElseIf LineStyle <> LineStyleConstants.Invisible Then
                Call DropShadowEllipticBorder(phdc, ix0, iy0, width, height, sc, lw, DropShadowMode, DropShadowWidth,
                                              DropShadowColor, DropShadowDistance, DropShadowAngle, False)
            End If
            g.ReleaseHdc()
        End If

        If hRgnDropShadowGroup = 0 Then
            'Output to PowerPoint
            If outPPT Then
                Dim oSh As Object
                oSh = outPPTSlide.Shapes.AddShape([Type]:=MsoAutoShapeType.msoShapeOval, Left:=ix0, Top:=iy0, Width:=width, Height:=height)
                SetPPTLineStyle(oSh, lw, LineStyle, LineColor, BkColor, LinePitch)
                SetPPTFillStyle(oSh, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
            End If
            ' OrElse evaluates left to right and stops at the first true test; the branch choice
            ' is the same as in the GDI overload.
            If pubSWFillStyle = False OrElse m_FillStyle = FillStyleConstants.FSSolid OrElse m_FillStyle = FillStyleConstants.FSTransparent Then
                g.SmoothingMode = SmoothingMode.HighQuality
                'Draw the fill
                Dim brush As Brush
                If m_FillStyle <> FillStyleConstants.FSTransparent Then
                    If m_FillStyle = FillStyleConstants.FSSolid Then
                        brush = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                    Else
                        brush = New HatchBrush(CType((m_FillStyle - 2), HatchStyle),
                                               ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                    End If
                    g.FillEllipse(brush, New RectangleF(ix0, iy0, width - 1, height - 1))
                    brush.Dispose()
                End If
                'Draw the boundary
                If m_LineStyle <> LineStyleConstants.Invisible Then
                    Dim pen As Pen
                    ' m_LineAlphaInverse is subtracted from 255 to give the pen's alpha. Example:
                    ' 55 gives alpha 200; 0 keeps the colour opaque.
                    If m_LineAlphaInverse > 0 Then
                        pen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                    Else
                        pen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                    End If
                    SetGeometricPen(pen)
                    If m_LineStyle = LineStyleConstants.InsideSolid Then
                        pen.Alignment = PenAlignment.Inset
                    Else
                        pen.DashStyle = CType(m_LineStyle, DashStyle)
                    End If
                    g.DrawEllipse(pen, New RectangleF(ix0, iy0, width - 1, height - 1))
                    pen.Dispose()
                End If
            Else
                ' Paints the background colour under a patterned fill when the background is
                ' opaque, as in the GDI overload.
                If BkMode = BkModeConstants.BKM_OPAQUE AndAlso FillStyle < FillStyleConstants.FSVerticalBrick Then
                    g.SmoothingMode = SmoothingMode.HighQuality
                    Using brush As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                        g.FillEllipse(brush, New RectangleF(ix0, iy0, width - 1, height - 1))
                    End Using
                End If

                If pubOutEMF Then
                    NewRgn = CreateEllipticRgn(ix0, iy0, ix1 + 1, iy1 + 1)
                Else
                    NewRgn = CreateEllipticRgn(ix0, iy0, ix1, iy1)
                End If
                ' DrawFill works on a device context, so the handle is taken only for that call
                ' and released before the border is drawn with GDI+.
                DrawFill(g.GetHdc().ToInt32, NewRgn, sc)
                g.ReleaseHdc()
                If m_LineStyle <> LineStyleConstants.Invisible Then
                    g.SmoothingMode = SmoothingMode.HighQuality
                    Dim pen As Pen
                    If m_LineAlphaInverse > 0 Then
                        pen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                    Else
                        pen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                    End If
                    SetGeometricPen(pen)
                    If m_LineStyle = LineStyleConstants.InsideSolid Then
                        pen.Alignment = PenAlignment.Inset
                    Else
                        pen.DashStyle = CType(m_LineStyle, DashStyle)
                    End If
                    g.DrawEllipse(pen, New RectangleF(ix0, iy0, width - 1, height - 1))
                    pen.Dispose()
                End If
            End If
        End If


        ' A negative drop-shadow mode draws the shadow last, on top of the shape, through a
        ' temporary device-context handle.
        If DropShadowMode < 0 Then
            Call DropShadowEllipticBorder(g.GetHdc().ToInt32, ix0, iy0, width, height, sc, lw, DropShadowMode,
                                          DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            g.ReleaseHdc()
        End If
    End Sub

    ''' <summary>
    ''' Returns the region of the enlarged ellipse that DrawOEllipse draws, in unscaled coordinates
    ''' with render offsets, grown by nSize. It first sorts the box corners.
    ''' </summary>
    Private Function hRgnOEllipse(nSize As Integer) As Integer
        Dim ox0 As Single, oy0 As Single, ix0 As Single, ix1 As Single, iy0 As Single, iy1 As Single
        Dim width As Single, height As Single, hei As Single
        Dim xleft As Single, xright As Single, ytop As Single, ybottom As Single
        If dxmax > dxmin Then
            xleft = dxmin
            xright = dxmax
        Else
            xleft = dxmax
            xright = dxmin
        End If
        If dymax > dymin Then
            ytop = dymin
            ybottom = dymax
        Else
            ytop = dymax
            ybottom = dymin
        End If
        ' Isotropic shapes become a circle through the box corners, centred at (a, b), with half
        ' the box diagonal as radius.
        If Isotropic Then
            Dim a, b As Single
            a = (xright + xleft) / 2
            b = (ytop + ybottom) / 2
            hei = Math.Sqrt(((xright - xleft) ^ 2) + ((ybottom - ytop) ^ 2)) / 2
            ix0 = a - hei + RenderOffsetX
            iy0 = b - hei + RenderOffsetY
            width = 2 * hei + 1
            height = width
        Else
            ox0 = (xleft + xright) / 2
            oy0 = (ytop + ybottom) / 2
            ix0 = ox0 - (xright - xleft) * 1.4142135623731 / 2 + RenderOffsetX
            iy0 = oy0 - (ybottom - ytop) * 1.4142135623731 / 2 + RenderOffsetY
            ' Here the 1 is added to the extent before scaling by the square root of 2, plus 1
            ' more. Example: width 10 gives 11 x 1.414 + 1 = 16.56.
            width = (xright - xleft + 1) * 1.4142135623731 + 1
            height = (ybottom - ytop + 1) * 1.4142135623731 + 1
        End If

        ix1 = ix0 + width
        iy1 = iy0 + height
        Return CreateEllipticRgn(ix0 - nSize, iy0 - nSize, ix1 + nSize, iy1 + nSize)
    End Function

    ''' <summary>
    ''' Writes an EPS path for the ellipse inscribed in the given corners, built from eight cubic
    ''' Bezier arcs. It closes the path but does not stroke or fill it.
    ''' </summary>
    Private Sub EPSEllipse(ux1 As Single, uy1 As Single, ux2 As Single, uy2 As Single)
        Dim arc As Single = Math.PI / 8
        ' Each arc spans 2 x arc = 45 degrees. The formula equals 4/3 x tan(pi/16), about 0.265,
        ' the handle length that makes a Bezier arc follow a 45-degree circular arc.
        Dim magic As Single = (4 * (1 - Math.Cos(arc))) / (3 * Math.Sin(arc))
        ' xminEPS and ymaxEPS convert device coordinates to EPS space; subtracting from ymaxEPS
        ' flips y to point upward.
        Dim xc As Single = (ux1 + ux2) / 2 - xminEPS
        Dim yc As Single = ymaxEPS - (uy1 + uy2) / 2
        Dim xr As Single = Math.Abs(ux2 - ux1) / 2
        Dim yr As Single = Math.Abs(uy2 - uy1) / 2
        Dim cosalpha As Single
        Dim sinalpha As Single
        Dim alpha As Single
        Dim i As Integer
        Dim j As Integer
        Dim di As Integer
        Dim dx(24) As Single
        Dim dy(24) As Single
        ' Build a template of the ellipse centred at the origin.
        For i = 0 To 7
            ' The 25 slots hold 8 anchor points at 0, 3, ..., 21 with two control points between
            ' each pair. Slot 24 repeats slot 0 to close the curve.
            alpha = (i * 2) * arc
            cosalpha = Math.Cos(alpha)
            sinalpha = Math.Sin(alpha)
            j = i * 3
            ' The control point before anchor 0 belongs to the last segment, so it wraps to slot
            ' 23.
            If j = 0 Then di = 23 Else di = j - 1
            dx(j) = xr * cosalpha
            dy(j) = yr * sinalpha
            ' The tangent of the ellipse at angle alpha is (-xr sin, yr cos); both components are
            ' scaled by magic to give the handle lengths.
            sinalpha = magic * xr * sinalpha
            cosalpha = magic * yr * cosalpha
            ' The handle before the anchor lies against the tangent direction, and the handle
            ' after it (slot j + 1) lies along it.
            dx(di) = dx(j) + sinalpha
            dy(di) = dy(j) - cosalpha
            dx(j + 1) = dx(j) - sinalpha
            dy(j + 1) = dy(j) + cosalpha
        Next i
        dx(24) = dx(0)
        dy(24) = dy(0)

        PrintLine(fidEPS, "newpath")
        ' The path starts at anchor 0. Each curveto then takes two control points and the next
        ' anchor, slots j to j + 2 for j = 1, 4, ..., 22.
        Print(fidEPS, xc + dx(0) & " " & yc + dy(0) & " moveto ")
        ' Print the template, translated to the centre.
        For j = 1 To 24 Step 3
            PrintLine(fidEPS, xc + dx(j) & " " & yc + dy(j) & " " & xc + dx(j + 1) _
             & " " & yc + dy(j + 1) & " " & xc + dx(j + 2) & " " & yc + dy(j + 2) & " curveto")
        Next j
        PrintLine(fidEPS, "closepath")
    End Sub
End Class
