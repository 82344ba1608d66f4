' Draws ellipses and rounded rectangles and fills multi-polygon paths for the drawing class. Both
' DrawEllipse overloads take the bounding box either from the caller or from the shared extents
' dxmin/dxmax/dymin/dymax, scaled by sc and shifted by RenderOffsetX/Y. Each then does one of
' three things: sets an elliptic clip region, draws a polygon approximation, or draws the shape
' with optional drop shadow, PowerPoint export, fill and outline. Pen, brush and mode settings
' come from shared fields such as m_FillStyle, m_LineStyle and m_BkColor. GPolyFill and the
' round-rectangle helpers build GraphicsPath objects and fill or stroke them on a caller's
' Graphics.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Partial Class MfMake

    ''' <summary>
    ''' Device-context overload: coordinates are cut to whole units before drawing, and an EPS copy
    ''' is written whenever fidEPS is set.
    ''' </summary>
    Private Sub DrawEllipse(ByVal phdc As Integer, ByVal sc As Single, ByVal lw As Single, ByVal bHalfSize As Boolean, ByVal bGiven As Boolean, ByVal gnX1 As Integer, ByVal gnY1 As Integer, ByVal gnWidth As Integer, ByVal gnHeight As Integer)
        Dim eHeight As Single, eLeft As Single, eWidth As Single, eTop As Single
        Dim lNewPen As Integer, lOldPen As Integer, lNewFill As Integer, lOldFill As Integer, phRgn As Integer
        Dim halfWidth As Single, midY As Single, insetX As Single, insetY As Single
        If bGiven Then
            ' Given dimensions are widened by one, so gnWidth 99 yields a 100-unit box; m_Area is
            ' left untouched on this path.
            eLeft = gnX1 : eTop = gnY1
            eWidth = gnWidth + 1
            eHeight = gnHeight + 1
        Else
            ' Width gets one extra unit so the right edge pixel is included, matching the +1
            ' applied to given sizes.
            eLeft = sc * (dxmin + RenderOffsetX) : eWidth = sc * (dxmax - dxmin) + 1
            ' An isotropic shape is forced into a circle whose diameter is the horizontal extent;
            ' GVAlign chooses where it sits vertically within dymin..dymax.
            If Isotropic Then
                halfWidth = (dxmax - dxmin) / 2
                midY = (dymin + dymax) / 2
                eHeight = eWidth
                Select Case GVAlign
                    Case 0
                        ' Centre alignment: with dymin 0, dymax 100 and a width of 40, halfWidth
                        ' is 20 and midY is 50, so the top is 30 and the circle spans 30..70
                        ' before scaling.
                        eTop = sc * (midY - halfWidth + RenderOffsetY)
                    Case 1
                        eTop = sc * (dymin + RenderOffsetY)
                    Case 2
                        ' Bottom alignment: with the same numbers the top is 100 - 40 = 60, so the
                        ' circle ends at dymax.
                        eTop = sc * (dymax - 2 * halfWidth + RenderOffsetY)
                End Select
            Else
                eTop = sc * (dymin + RenderOffsetY)
                eHeight = sc * (dymax - dymin) + 1
            End If
            ' Ellipse area pi*a*b with full axes w and h is pi*|w*h|/4, in unscaled extent units;
            ' a half-size call keeps the area set by the full-size call.
            If Not bHalfSize Then m_Area = PI * Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 4
        End If
        ' Insets are a rounded quarter of the box taken before truncation, so eWidth 101 gives
        ' insetX 25 and a half-size width of 101 - 50 = 51, with the centre unchanged.
        insetX = Fix(0.25 * (eWidth - 1) + 0.5) : insetY = Fix(0.25 * (eHeight - 1) + 0.5)
        ' Fix truncates toward zero, giving whole-unit values for the integer GDI calls below.
        eLeft = Fix(eLeft) : eWidth = Fix(eWidth) : eTop = Fix(eTop) : eHeight = Fix(eHeight)
        If bHalfSize Then eLeft += insetX : eWidth = eWidth - 2 * insetX : eTop += insetY : eHeight = eHeight - 2 * insetY
        ' An lw of -1000 means clip rather than draw: the ellipse becomes the clip region of the
        ' device context and nothing is painted.
        If lw = -1000 Then
            phRgn = CreateEllipticRgn(eLeft, eTop, eLeft + eWidth, eTop + eHeight)
            ' SelectClipRgn works from a copy of the region, so the handle can be deleted right
            ' away without losing the clip.
            SelectClipRgn(phdc, phRgn) : DeleteObject(phRgn)
            ' EPS coordinates use inclusive right and bottom edges, hence the -1 on both corners
            ' here and in the EPS calls below.
            If fidEPS Then EPSEllipse(eLeft, eTop, eLeft + eWidth - 1, eTop + eHeight - 1) : EPSClip()
        Else
            If Convert2Line Then
                Dim Cx As Single = eLeft + eWidth / 2, Cy As Single = eTop + eHeight / 2, rX As Single = Abs(eWidth) / 2, rY As Single = Abs(eHeight) / 2
                ' Vertex count grows with size at about one per 10 units of rX+rY; radii 50 and 30
                ' give 8 vertices.
                Dim nvl As Integer = (rX + rY) / 10
                Dim x(nvl, 1) As Integer : Dim lPoint As Integer
                For lPoint = 0 To nvl - 1
                    ' Vertices sit at equal parametric angles around the centre and are rounded to
                    ' integers when stored.
                    x(lPoint, 0) = Cx + rX * Cos(lPoint * (2 * PI) / nvl)
                    x(lPoint, 1) = Cy + rY * Sin(lPoint * (2 * PI) / nvl)
                Next
                DrawPolygon(phdc, x, nvl, sc, lw)
            Else
                ' A positive DropShadowMode draws the shadow first so the shape covers it; the
                ' last argument is True when the shape is filled and False when only its outline
                ' shows.
                If DropShadowMode > 0 Then
                    If FillStyle <> FillStyleConstants.FSTransparent Then
                        DropShadowEllipticBorder(phdc, eLeft, eTop, eWidth, eHeight, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
                    ElseIf LineStyle <> LineStyleConstants.Invisible Then
                        DropShadowEllipticBorder(phdc, eLeft, eTop, eWidth, eHeight, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False)
                    End If
                End If
                ' The ellipse itself is drawn only while hRgnDropShadowGroup is zero.
                If hRgnDropShadowGroup = 0 Then
                    If outPPT Then
                        ' Exports a PowerPoint autoshape with the same box and then copies line
                        ' and fill settings onto it.
                        Dim pptShape As Object = outPPTSlide.Shapes.AddShape([Type]:=9, Left:=eLeft, Top:=eTop, Width:=eWidth, Height:=eHeight)
                        SetPPTLineStyle(pptShape, lw, LineStyle, LineColor, BkColor, LinePitch)
                        SetPPTFillStyle(pptShape, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
                    End If
                    ' Solid or transparent fills, or any fill when pubSWFillStyle is off, are
                    ' drawn in one pass; otherwise the patterned-fill branch below clips to the
                    ' ellipse and lets DrawFill paint the pattern.
                    If (Not pubSWFillStyle) OrElse m_FillStyle = FillStyleConstants.FSSolid OrElse m_FillStyle = FillStyleConstants.FSTransparent Then
                        ' Plain GDI is used when converting to lines, rendering a metafile or not
                        ' writing EMF; otherwise GDI+ draws an antialiased ellipse on the same
                        ' device context.
                        If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                            ' Background mode and colour govern the gaps of hatched brushes and
                            ' styled pens, so they must be set before the objects are selected.
                            SetBkMode(phdc, m_BkMode) : SetBkColor(phdc, m_BkColor)
                            lNewPen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, lOldPen)
                            lNewFill = SelectBrush(phdc, m_FillStyle, m_FillColor, lOldFill)
                            Ellipse(phdc, eLeft, eTop, eLeft + eWidth, eTop + eHeight)
                            ' Puts back the pen and brush saved by SelectPen and SelectBrush so
                            ' the device context is left as it was found.
                            RestoreObjects(phdc, lOldPen, lNewPen) : RestoreObjects(phdc, lOldFill, lNewFill)
                        Else
                            Using gr As Graphics = Graphics.FromHdc(New IntPtr(phdc))
                                gr.SmoothingMode = SmoothingMode.HighQuality
                                If m_FillStyle <> FillStyleConstants.FSTransparent Then
                                    Dim gBrush As Brush
                                    If m_FillStyle = FillStyleConstants.FSSolid Then
                                        gBrush = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                                    Else
                                        ' Fill style codes sit two above the GDI+ HatchStyle
                                        ' values, so fill style 2 maps to HatchStyle 0
                                        ' (Horizontal); the background colour fills the gaps.
                                        gBrush = New HatchBrush(m_FillStyle - 2, ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                                    End If
                                    ' GDI+ gets width-1 and height-1 so its ellipse ends on the
                                    ' same pixel as GDI Ellipse, which excludes the right and
                                    ' bottom edge.
                                    gr.FillEllipse(gBrush, New Rectangle(eLeft, eTop, eWidth - 1, eHeight - 1))
                                    gBrush.Dispose()
                                End If
                                If m_LineStyle <> LineStyleConstants.Invisible Then
                                    Using gPen As New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                                        SetGeometricPen(gPen)
                                        ' Inset alignment keeps an inside-solid stroke within the
                                        ' box; any other line style value is used directly as a
                                        ' DashStyle, so 1 becomes Dash.
                                        If m_LineStyle = LineStyleConstants.InsideSolid Then
                                            gPen.Alignment = PenAlignment.Inset
                                        Else
                                            gPen.DashStyle = CType(m_LineStyle, Drawing2D.DashStyle)
                                        End If
                                        gr.DrawEllipse(gPen, New Rectangle(eLeft, eTop, eWidth - 1, eHeight - 1))
                                    End Using
                                End If
                            End Using
                        End If
                        If fidEPS Then EPSEllipse(eLeft, eTop, eLeft + eWidth - 1, eTop + eHeight - 1) : EPSDrawFigure(m_FillStyle, m_FillColor, lw, m_LineStyle, m_LineColor)
                    Else
                        ' With an opaque background and FillStyle below 8, the ellipse is first
                        ' painted in the background colour so the pattern's gaps show it.
                        If BkMode = BkModeConstants.BKM_OPAQUE AndAlso FillStyle < 8 Then
                            If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                                lNewPen = SelectPen(phdc, 1, 5, ColorTranslator.ToOle(System.Drawing.Color.Black), lOldPen)
                                lNewFill = SelectBrush(phdc, 0, m_BkColor, lOldFill)
                                Ellipse(phdc, eLeft, eTop, eLeft + eWidth, eTop + eHeight)
                                RestoreObjects(phdc, lOldPen, lNewPen) : RestoreObjects(phdc, lOldFill, lNewFill)
                            Else
                                Using gr As Graphics = Graphics.FromHdc(New IntPtr(phdc))
                                    gr.SmoothingMode = SmoothingMode.HighQuality
                                    Using gBkBrush As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                                        gr.FillEllipse(gBkBrush, New Rectangle(eLeft, eTop, eWidth - 1, eHeight - 1)) : gBkBrush.Dispose()
                                    End Using
                                End Using
                            End If
                            If fidEPS Then EPSEllipse(eLeft, eTop, eLeft + eWidth - 1, eTop + eHeight - 1) : EPSDrawFigure(0, m_BkColor, 1, 5, ColorTranslator.ToOle(System.Drawing.Color.Black))
                        End If
                        ' EMF output enlarges the clip region by one unit on the right and bottom;
                        ' other output uses the box as is.
                        If pubOutEMF Then
                            phRgn = CreateEllipticRgn(eLeft, eTop, eLeft + eWidth + 1, eTop + eHeight + 1)
                        Else
                            phRgn = CreateEllipticRgn(eLeft, eTop, eLeft + eWidth, eTop + eHeight)
                        End If
                        ' The EPS ellipse becomes the EPS clip path so the pattern DrawFill writes
                        ' there stays inside it too.
                        If fidEPS Then EPSEllipse(eLeft, eTop, eLeft + eWidth - 1, eTop + eHeight - 1) : PrintLine(fidEPS, "clip")
                        DrawFill(phdc, phRgn, sc)
                        ' The outline is drawn in a separate pass after the fill so it lies on top
                        ' of the pattern.
                        If m_LineStyle <> LineStyleConstants.Invisible Then
                            If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                                lNewPen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, lOldPen)
                                lNewFill = SelectBrush(phdc, 1, 0, lOldFill)
                                Ellipse(phdc, eLeft, eTop, eLeft + eWidth, eTop + eHeight)
                                RestoreObjects(phdc, lOldPen, lNewPen) : RestoreObjects(phdc, lOldFill, lNewFill)
                            Else
                                Using gr As Graphics = Graphics.FromHdc(New IntPtr(phdc))
                                    gr.SmoothingMode = SmoothingMode.HighQuality
                                    Using gPen As New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                                        SetGeometricPen(gPen)
                                        If m_LineStyle = LineStyleConstants.InsideSolid Then
                                            gPen.Alignment = PenAlignment.Inset
                                        Else
                                            gPen.DashStyle = CType(m_LineStyle, Drawing2D.DashStyle)
                                        End If
                                        gr.DrawEllipse(gPen, New Rectangle(eLeft, eTop, eWidth - 1, eHeight - 1))
                                    End Using
                                End Using
                            End If
                            If fidEPS Then EPSEllipse(eLeft, eTop, eLeft + eWidth - 1, eTop + eHeight - 1) : EPSDrawFigure(1, 0, lw, m_LineStyle, m_LineColor)
                        End If
                    End If
                End If
                ' A negative DropShadowMode draws the shadow after the shape, so the shadow lies
                ' over it.
                If DropShadowMode < 0 Then DropShadowEllipticBorder(phdc, eLeft, eTop, eWidth, eHeight, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales every point of ptsPolyPolygon once, then slices the flat point list into
    ''' numPolyPolygon polygons whose sizes come from nptPolyPolygon in order.
    ''' </summary>
    Private Sub GPolyFill(ByVal g As Graphics, ByVal gPen As Pen, ByVal gBrush As Brush, ByVal sc As Single, ByVal kxe As Single, ByVal sxe As Single, ByVal kye As Single, ByVal sye As Single)
        Dim lPoint As Integer, lPolygon As Integer, nPoint As Integer, lPoints As Integer
        Dim Points(ntpPolyPolygon - 1) As PointF
        For lPoint = 0 To ntpPolyPolygon - 1
            ' Each axis maps as sc*(k*p + s + offset); with kxe 2, sxe 10, no offset and sc 1, a
            ' point at x 5 lands at 20.
            Points(lPoint).X = sc * (kxe * ptsPolyPolygon(0, lPoint) + sxe + RenderOffsetX)
            Points(lPoint).Y = sc * (kye * ptsPolyPolygon(1, lPoint) + sye + RenderOffsetY)
        Next
        Dim gPath As GraphicsPath
        ' Alternate fill leaves areas covered an even number of times hollow, while Winding fills
        ' them, as the PolyFillMode setting requires.
        If PolyFillMode = PolyFillConstants.PFM_ALTERNATE Then
            gPath = New GraphicsPath(FillMode.Alternate)
        Else
            gPath = New GraphicsPath(FillMode.Winding)
        End If
        lPoints = 0
        For lPolygon = 0 To numPolyPolygon - 1
            nPoint = nptPolyPolygon(lPolygon)
            Dim pPoints(nPoint - 1) As PointF
            ' lPoints is the running start index, so the counts in nptPolyPolygon must not add up
            ' to more than ntpPolyPolygon.
            For lPoint = 0 To nPoint - 1 : pPoints(lPoint) = Points(lPoints + lPoint) : Next
            gPath.AddPolygon(pPoints)
            lPoints += nPoint
        Next
        ' Fill comes before stroke so the outline stays visible; a Nothing brush or pen skips that
        ' pass.
        If gBrush IsNot Nothing Then g.FillPath(gBrush, gPath)
        If gPen IsNot Nothing Then g.DrawPath(gPen, gPath)
        gPath.Dispose()
    End Sub

    ''' <summary>
    ''' GDI+ overload: it keeps fractional coordinates, does not round the insets and writes no EPS
    ''' output.
    ''' </summary>
    Private Sub DrawEllipse(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single, ByVal bHalfSize As Boolean, ByVal bGiven As Boolean, ByVal gnX1 As Single, ByVal gnY1 As Single, ByVal gnWidth As Single, ByVal gnHeight As Single)
        Dim eHeight As Single, eLeft As Single, eTop As Single
        Dim eWidth As Single, halfWidth As Single, midY As Single
        If bGiven Then
            eLeft = gnX1 : eTop = gnY1
            eWidth = gnWidth + 1
            eHeight = gnHeight + 1
        Else
            eLeft = sc * (dxmin + RenderOffsetX) : eWidth = sc * (dxmax - dxmin) + 1
            If Isotropic Then
                halfWidth = (dxmax - dxmin) / 2
                midY = (dymin + dymax) / 2
                eHeight = eWidth
                Select Case GVAlign
                    Case 0
                        eTop = sc * (midY - halfWidth + RenderOffsetY)
                    Case 1
                        eTop = sc * (dymin + RenderOffsetY)
                    Case 2
                        eTop = sc * (dymax - 2 * halfWidth + RenderOffsetY)
                End Select
            Else
                eTop = sc * (dymin + RenderOffsetY)
                eHeight = sc * (dymax - dymin) + 1
            End If
            If Not bHalfSize Then m_Area = PI * Abs((dxmax - dxmin) * (dymax - dymin)) / 4
        End If
        ' Insets are not rounded here, so eWidth 100 gives insetX 24.75 and a half-size width of
        ' 50.5.
        Dim insetX As Single = 0.25 * (eWidth - 1), insetY As Single = 0.25 * (eHeight - 1)
        If bHalfSize Then eLeft += insetX : eWidth = eWidth - 2 * insetX : eTop += insetY : eHeight = eHeight - 2 * insetY
        If lw = -1000 Then
            Dim phRgn As Integer = CreateEllipticRgn(eLeft, eTop, eLeft + eWidth, eTop + eHeight)
            ' The clip region has to go through an hdc borrowed from g, and g cannot draw again
            ' until ReleaseHdc is called.
            SelectClipRgn(g.GetHdc.ToInt32, phRgn) : g.ReleaseHdc : DeleteObject(phRgn)
        Else
            If Convert2Line Then
                Dim Cx As Single = eLeft + eWidth / 2, Cy As Single = eTop + eHeight / 2, rX As Single = Abs(eWidth) / 2, rY As Single = Abs(eHeight) / 2
                Dim nvl As Integer = (rX + rY) / 10
                ' Single vertices keep the exact points on the ellipse instead of rounding them.
                Dim x(nvl, 1) As Single : Dim lPoint As Integer
                For lPoint = 0 To nvl - 1
                    x(lPoint, 0) = CSng(Cx + rX * Cos(lPoint * (2 * PI) / nvl))
                    x(lPoint, 1) = CSng(Cy + rY * Sin(lPoint * (2 * PI) / nvl))
                Next
                DrawPolygon(g, x, nvl, sc, lw)
            Else
                If DropShadowMode > 0 Then
                    ' The hdc is borrowed only for the GDI-based shadow and released before any
                    ' GDI+ drawing on g.
                    Dim phdc As Integer = g.GetHdc.ToInt32
                    If FillStyle <> FillStyleConstants.FSTransparent Then
                        DropShadowEllipticBorder(phdc, eLeft, eTop, eWidth, eHeight, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
                    ElseIf LineStyle <> LineStyleConstants.Invisible Then
                        DropShadowEllipticBorder(phdc, eLeft, eTop, eWidth, eHeight, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False)
                    End If
                    g.ReleaseHdc()
                End If
                If hRgnDropShadowGroup = 0 Then
                    If outPPT Then
                        Dim pptShape As Object = outPPTSlide.Shapes.AddShape([Type]:=9, Left:=eLeft, Top:=eTop, Width:=eWidth, Height:=eHeight)
                        SetPPTLineStyle(pptShape, lw, LineStyle, LineColor, BkColor, LinePitch)
                        SetPPTFillStyle(pptShape, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
                    End If
                    If (Not pubSWFillStyle) OrElse m_FillStyle = FillStyleConstants.FSSolid OrElse m_FillStyle = FillStyleConstants.FSTransparent Then
                        g.SmoothingMode = SmoothingMode.HighQuality
                        If m_FillStyle <> FillStyleConstants.FSTransparent Then
                            Dim gBrush As Brush
                            If m_FillStyle = FillStyleConstants.FSSolid Then
                                gBrush = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                            Else
                                gBrush = New HatchBrush(m_FillStyle - 2, ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                            End If
                            ' Float overloads keep sub-unit positions; width-1 and height-1 match
                            ' the box size used by the device-context overload.
                            g.FillEllipse(gBrush, eLeft, eTop, eWidth - 1, eHeight - 1)
                            gBrush.Dispose()
                        End If
                        If m_LineStyle <> LineStyleConstants.Invisible Then
                            Dim gPen As Pen
                            ' m_LineAlphaInverse counts down from opaque: a value of 55 gives
                            ' alpha 200; zero or less leaves the pen fully opaque.
                            If m_LineAlphaInverse > 0 Then
                                gPen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                            Else
                                gPen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                            End If
                            SetGeometricPen(gPen)
                            If m_LineStyle = LineStyleConstants.InsideSolid Then
                                gPen.Alignment = PenAlignment.Inset
                            Else
                                gPen.DashStyle = CType(m_LineStyle, Drawing2D.DashStyle)
                            End If
                            g.DrawEllipse(gPen, eLeft, eTop, eWidth - 1, eHeight - 1)
                            gPen.Dispose()
                        End If
                    Else
                        ' Background pass for patterned fills, the same rule as in the
                        ' device-context overload.
                        If BkMode = BkModeConstants.BKM_OPAQUE AndAlso FillStyle < 8 Then
                            g.SmoothingMode = SmoothingMode.HighQuality
                            Using gBkBrush As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                                g.FillEllipse(gBkBrush, eLeft, eTop, eWidth - 1, eHeight - 1)
                            End Using
                        End If
                        Dim phRgn As Integer
                        If pubOutEMF Then
                            phRgn = CreateEllipticRgn(eLeft, eTop, eLeft + eWidth + 1, eTop + eHeight + 1)
                        Else
                            phRgn = CreateEllipticRgn(eLeft, eTop, eLeft + eWidth, eTop + eHeight)
                        End If
                        ' DrawFill works on a device context, so the hdc is held only for that
                        ' call and released before the outline is stroked through g.
                        Dim phdc As Integer = g.GetHdc.ToInt32
                        DrawFill(phdc, phRgn, sc)
                        g.ReleaseHdc()
                        If m_LineStyle <> LineStyleConstants.Invisible Then
                            g.SmoothingMode = SmoothingMode.HighQuality
                            Dim gPen As Pen
                            If m_LineAlphaInverse > 0 Then
                                gPen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                            Else
                                gPen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                            End If
                            SetGeometricPen(gPen)
                            If m_LineStyle = LineStyleConstants.InsideSolid Then
                                gPen.Alignment = PenAlignment.Inset
                            Else
                                gPen.DashStyle = CType(m_LineStyle, Drawing2D.DashStyle)
                            End If
                            g.DrawEllipse(gPen, eLeft, eTop, eWidth - 1, eHeight - 1)
                            gPen.Dispose()
                        End If
                    End If
                End If
                ' The hdc is borrowed for the trailing shadow and released straight after.
                If DropShadowMode < 0 Then DropShadowEllipticBorder(g.GetHdc().ToInt32, eLeft, eTop, eWidth, eHeight, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True) : g.ReleaseHdc()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed path of four edges and four quarter-ellipse corners of size RoundX by RoundY
    ''' and fills it; arcs start at 270, 0, 90 and 180 degrees, so they run top-right, bottom-right,
    ''' bottom-left and top-left.
    ''' </summary>
    Private Sub GFillRoundRect(ByVal g As Graphics, ByVal gBrush As Brush, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal RoundX As Integer, ByVal RoundY As Integer)
        Dim R As New Rectangle(X, Y, nWidth, nHeight)
        Dim D As New Size(RoundX, RoundY)
        Dim gPath As New GraphicsPath
        ' Corner sizes are capped at the rectangle size; when RoundX equals the width, the top and
        ' bottom edges shrink to a single point.
        If D.Width > nWidth Then D.Width = nWidth
        If D.Height > nHeight Then D.Height = nHeight
        ' Edges stop half a corner short of each side; for a 100x60 box at 0,0 with 20x20 corners,
        ' the top edge runs from 10 to 90, and an odd width of 21 gives a half of 10 through
        ' integer division.
        gPath.AddLine(R.Left + D.Width \ 2, R.Top, R.Right - D.Width \ 2, R.Top)
        gPath.AddArc(R.Right - D.Width, R.Top, D.Width, D.Height, 270, 90)
        gPath.AddLine(R.Right, R.Top + D.Height \ 2, R.Right, R.Bottom - D.Height \ 2)
        gPath.AddArc(R.Right - D.Width, R.Bottom - D.Height, D.Width, D.Height, 0, 90)
        gPath.AddLine(R.Right - D.Width \ 2, R.Bottom, R.Left + D.Width \ 2, R.Bottom)
        gPath.AddArc(R.Left, R.Bottom - D.Height, D.Width, D.Height, 90, 90)
        gPath.AddLine(R.Left, R.Bottom - D.Height \ 2, R.Left, R.Top + D.Height \ 2)
        gPath.AddArc(R.Left, R.Top, D.Width, D.Height, 180, 90)
        gPath.CloseFigure()
        g.FillPath(gBrush, gPath)
        gPath.Dispose()
    End Sub

    ''' <summary>
    ''' Same path as GFillRoundRect, but stroked with gPen instead of filled.
    ''' </summary>
    Private Sub GDrawRoundRect(ByVal g As Graphics, ByVal gPen As Pen, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal RoundX As Integer, ByVal RoundY As Integer)
        Dim R As New Rectangle(X, Y, nWidth, nHeight)
        Dim D As New Size(RoundX, RoundY)
        Dim gPath As New GraphicsPath
        If D.Width > nWidth Then D.Width = nWidth
        If D.Height > nHeight Then D.Height = nHeight
        gPath.AddLine(R.Left + D.Width \ 2, R.Top, R.Right - D.Width \ 2, R.Top)
        gPath.AddArc(R.Right - D.Width, R.Top, D.Width, D.Height, 270, 90)
        gPath.AddLine(R.Right, R.Top + D.Height \ 2, R.Right, R.Bottom - D.Height \ 2)
        gPath.AddArc(R.Right - D.Width, R.Bottom - D.Height, D.Width, D.Height, 0, 90)
        gPath.AddLine(R.Right - D.Width \ 2, R.Bottom, R.Left + D.Width \ 2, R.Bottom)
        gPath.AddArc(R.Left, R.Bottom - D.Height, D.Width, D.Height, 90, 90)
        gPath.AddLine(R.Left, R.Bottom - D.Height \ 2, R.Left, R.Top + D.Height \ 2)
        gPath.AddArc(R.Left, R.Top, D.Width, D.Height, 180, 90)
        gPath.CloseFigure()
        g.DrawPath(gPen, gPath)
        gPath.Dispose()
    End Sub

    ''' <summary>
    ''' Single overload: its values are converted to an integer Rectangle and Size, so fractional
    ''' positions are rounded before the path is built, while the caps still compare against the
    ''' unrounded width and height.
    ''' </summary>
    Private Sub GDrawRoundRect(ByVal g As Graphics, ByVal gPen As Pen, ByVal X As Single, ByVal Y As Single, ByVal nWidth As Single, ByVal nHeight As Single, ByVal RoundX As Single, ByVal RoundY As Single)
        Dim R As New Rectangle(X, Y, nWidth, nHeight)
        Dim D As New Size(RoundX, RoundY)
        Dim gPath As New GraphicsPath
        If D.Width > nWidth Then D.Width = nWidth
        If D.Height > nHeight Then D.Height = nHeight
        gPath.AddLine(R.Left + D.Width \ 2, R.Top, R.Right - D.Width \ 2, R.Top)
        gPath.AddArc(R.Right - D.Width, R.Top, D.Width, D.Height, 270, 90)
        gPath.AddLine(R.Right, R.Top + D.Height \ 2, R.Right, R.Bottom - D.Height \ 2)
        gPath.AddArc(R.Right - D.Width, R.Bottom - D.Height, D.Width, D.Height, 0, 90)
        gPath.AddLine(R.Right - D.Width \ 2, R.Bottom, R.Left + D.Width \ 2, R.Bottom)
        gPath.AddArc(R.Left, R.Bottom - D.Height, D.Width, D.Height, 90, 90)
        gPath.AddLine(R.Left, R.Bottom - D.Height \ 2, R.Left, R.Top + D.Height \ 2)
        gPath.AddArc(R.Left, R.Top, D.Width, D.Height, 180, 90)
        gPath.CloseFigure()
        g.DrawPath(gPen, gPath)
        gPath.Dispose()
    End Sub

End Class
