' Draws filled and outlined polygons, and a box marked by its two diagonals, to several outputs at
' once: a GDI device context, a GDI+ Graphics, optional PowerPoint shapes and an optional EPS
' stream. DrawPolygon sorts each call into clip-only, direct fill, or background plus region-based
' pattern fill (through DrawFill). It brackets the drawing with drop shadows: a positive
' DropShadowMode is drawn before the shape and a negative one after it. The two EPSNewPath
' overloads turn a point array into a closed PostScript path for the EPS calls to fill, stroke or
' clip. All routines read shared pen, fill and background settings kept as class fields.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D

Partial Friend Class MfMake

    ''' <summary>
    ''' trg holds ntrg points as (x, y) rows, and trg(0, 0) is passed by reference as the start of
    ''' the point buffer for the GDI calls. sc is a scale handed on to shadows and pattern fills,
    ''' and lw is the line width.
    ''' </summary>
    Private Sub DrawPolygon(ByRef phdc As Integer, ByRef trg(,) As Integer, ByVal ntrg As Integer, ByVal sc As Single, ByVal lw As Single)
        Dim hpen As Integer
        Dim hbr As Integer
        Dim hgdiobj1 As Integer
        Dim hgdiobj2 As Integer
        Dim hrgn As Integer
        Dim action As Integer

        'if line width is set to -1000 - set clip rgn without drawing and return
        If lw = -1000 Then
            hrgn = CreatePolygonRgn(trg(0, 0), ntrg, 2)

            action = SelectClipRgn(phdc, hrgn)

            ' The region can be deleted right after selection because the device keeps its own
            ' copy of the clip region.
            DeleteObject(hrgn)
            If fidEPS Then
                EPSNewPath(trg, ntrg)
                EPSClip()
            End If
            Exit Sub
        End If

        '----Drop Shadow----vvv
        If DropShadowMode > 0 Then
            If FillStyle <> FillStyleConstants.FSTransparent Then
                DropShadowPolygonBorder(phdc, trg, ntrg, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True, CType(PolyFillMode, PolyFillConstants))
            ElseIf LineStyle <> LineStyleConstants.Invisible Then
                DropShadowPolygonBorder(phdc, trg, ntrg, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False, PolyFillConstants.PFM_WINDING)
            End If
        End If
        '----Drop Shadow----^^^

        If hRgnDropShadowGroup Then GoTo Finish

        If outPPT Then
            ' The PowerPoint polyline array has ntrg + 1 rows so the last row can repeat the first
            ' point and close the outline. For example, with ntrg = 3, rows 0 to 2 are copied and
            ' row 3 repeats row 0.
            Dim p(,) As Single
            ReDim p(ntrg, 1)
            Dim j As Integer
            For j = 0 To ntrg - 1
                p(j, 0) = trg(j, 0)
                p(j, 1) = trg(j, 1)
            Next j
            p(ntrg, 0) = p(0, 0)
            p(ntrg, 1) = p(0, 1)
            Dim o1 As Object = outPPTSlide.Shapes.AddPolyline(p)
            SetPPTLineStyle(o1, lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
            SetPPTFillStyle(o1, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
        End If

        ' Solid and transparent fills, or any fill when pubSWFillStyle is off, are drawn directly.
        ' Other fills go to the Else branch, which paints the pattern through a clipping region.
        If pubSWFillStyle = False Or m_FillStyle = FillStyleConstants.FSSolid Or m_FillStyle = FillStyleConstants.FSTransparent Then
            ' GDI is used while converting to lines, while rendering a metafile, or whenever EMF
            ' output is off. Otherwise the polygon is drawn with anti-aliased GDI+ on the same
            ' device context.
            If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
                SetBkMode(phdc, m_BkMode)
                SetBkColor(phdc, m_BkColor)

                hpen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, hgdiobj1)
                hbr = SelectBrush(phdc, m_FillStyle, m_FillColor, hgdiobj2)

                Polygon(phdc, trg(0, 0), ntrg)
                RestoreObjects(phdc, hgdiobj1, hpen)
                RestoreObjects(phdc, hgdiobj2, hbr)
            Else
                Dim pts(ntrg - 1) As Point
                Dim j As Integer
                For j = 0 To ntrg - 1
                    pts(j) = New Point(trg(j, 0), trg(j, 1))
                Next j

                Dim g As Graphics = Graphics.FromHdc(phdc)
                g.SmoothingMode = SmoothingMode.HighQuality

                If m_FillStyle <> FillStyleConstants.FSTransparent Then
                    Dim br As Brush
                    If m_FillStyle = FillStyleConstants.FSSolid Then 'fsSolid
                        br = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                    Else
                        ' Hatched fills map onto the GDI+ HatchStyle enum by subtracting 2, so
                        ' fill style 2 becomes HatchStyle 0 (Horizontal) and 3 becomes 1
                        ' (Vertical). The background color fills the gaps between the hatch lines.
                        br = New HatchBrush(CType(m_FillStyle - 2, HatchStyle), ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                    End If
                    g.FillPolygon(br, pts)
                    br.Dispose()
                End If

                If m_LineStyle <> LineStyleConstants.Invisible Then 'psInvisible
                    Dim p As Pen
                    p = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                    SetGeometricPen(p)
                    ' An inside-frame style keeps the whole pen width inside the outline. Every
                    ' other style is cast directly to a DashStyle value.
                    If m_LineStyle = LineStyleConstants.InsideSolid Then 'psInsideFrame
                        p.Alignment = PenAlignment.Inset
                    Else
                        p.DashStyle = CType(m_LineStyle, DashStyle)
                    End If
                    g.DrawPolygon(p, pts)
                    p.Dispose()
                End If

                g.Dispose()
            End If

            If fidEPS Then
                EPSNewPath(trg, ntrg)
                EPSDrawFigure(m_FillStyle, m_FillColor, lw, m_LineStyle, m_LineColor)
            End If
        Else
            ' With an opaque background and a fill style below 8, the polygon is first flooded
            ' with the background color so that the pattern drawn next sits on it.
            If BkMode = BkModeConstants.BKM_OPAQUE And FillStyle < 8 Then

                If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
                    ' The same pen style 5, brush style 0 and background color are repeated for
                    ' the EPS figure below, so both outputs paint the background the same way.
                    hpen = SelectPen(phdc, 1, 5, ColorTranslator.ToOle(Color.Black), hgdiobj1)
                    hbr = SelectBrush(phdc, 0, m_BkColor, hgdiobj2)
                    Polygon(phdc, trg(0, 0), ntrg)
                    RestoreObjects(phdc, hgdiobj1, hpen)
                    RestoreObjects(phdc, hgdiobj2, hbr)
                Else
                    Dim pts(ntrg - 1) As Point
                    Dim j As Integer
                    For j = 0 To ntrg - 1
                        pts(j).X = trg(j, 0)
                        pts(j).Y = trg(j, 1)
                    Next j

                    Dim g As Graphics = Graphics.FromHdc(phdc)
                    g.SmoothingMode = SmoothingMode.HighQuality

                    Dim br As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                    g.FillPolygon(br, pts)
                    br.Dispose()
                    g.Dispose()
                End If

                If fidEPS Then
                    EPSNewPath(trg, ntrg)
                    EPSDrawFigure(0, m_BkColor, 1, 5, ColorTranslator.ToOle(Color.Black))
                End If
            End If

            '-create polygon rgn from points
            hrgn = CreatePolygonRgn(trg(0, 0), ntrg, 2)

            ' In EPS the path becomes the clip for the fill commands that DrawFill writes
            ' afterwards.
            If fidEPS Then
                EPSNewPath(trg, ntrg)
                PrintLine(fidEPS, "clip")
            End If

            '-draw fill
            DrawFill(phdc, hrgn, sc)

            ' The outline is drawn after the pattern so the fill cannot cover it. Brush style 1 is
            ' passed here (and to EPSDrawFigure) to stroke the border without filling it again.
            If m_LineStyle <> LineStyleConstants.Invisible Then 'psInvisible
                If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
                    hpen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, hgdiobj1)
                    hbr = SelectBrush(phdc, 1, 0, hgdiobj2)

                    Polygon(phdc, trg(0, 0), ntrg)
                    RestoreObjects(phdc, hgdiobj1, hpen)
                    RestoreObjects(phdc, hgdiobj2, hbr)
                Else
                    Dim pts(ntrg - 1) As Point
                    Dim j As Integer
                    For j = 0 To ntrg - 1
                        pts(j).X = trg(j, 0)
                        pts(j).Y = trg(j, 1)
                    Next j

                    Dim g As Graphics = Graphics.FromHdc(phdc)
                    g.SmoothingMode = SmoothingMode.HighQuality

                    Dim p As Pen
                    p = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                    SetGeometricPen(p)
                    If m_LineStyle = LineStyleConstants.InsideSolid Then 'psInsideFrame
                        p.Alignment = PenAlignment.Inset
                    Else
                        p.DashStyle = CType(m_LineStyle, DashStyle)
                    End If
                    g.DrawPolygon(p, pts)
                    p.Dispose()
                    g.Dispose()
                End If

                If fidEPS Then
                    EPSNewPath(trg, ntrg)
                    EPSDrawFigure(1, 0, lw, m_LineStyle, m_LineColor)
                End If
            End If
        End If
' Reached by normal flow or by the shadow-group jump. A negative shadow mode is drawn last, over
' the shape.
Finish:
        '----Drop Shadow----vvv
        If DropShadowMode < 0 Then
            DropShadowPolygonBorder(phdc, trg, ntrg, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True, CType(PolyFillMode, PolyFillConstants))
        End If
        '----Drop Shadow----^^^

    End Sub

    ''' <summary>
    ''' This overload is the GDI+ counterpart and takes floating-point points. Wherever a raw device
    ''' context is needed, it borrows one with GetHdc and gives it back with ReleaseHdc, and the
    ''' Graphics must not be used in between.
    ''' </summary>
    Private Sub DrawPolygon(ByRef g As Graphics, ByRef trg(,) As Single, ByVal ntrg As Integer, ByVal sc As Single, ByVal lw As Single)
        Dim hrgn As Integer
        Dim action As Integer

        'if line width is set to -1000 - set clip rgn without drawing and return
        If lw = -1000 Then
            ' CreatePolygonRgn needs integer points, so each coordinate is rounded with CInt; for
            ' example, 10.5 becomes 10 and 11.5 becomes 12.
            Dim ipts(ntrg - 1, 1) As Integer
            Dim i As Integer
            For i = 0 To ntrg - 1
                ipts(i, 0) = CInt(trg(i, 0))
                ipts(i, 1) = CInt(trg(i, 1))
            Next i

            hrgn = CreatePolygonRgn(ipts(0, 0), ntrg, 2)
            action = SelectClipRgn(g.GetHdc.ToInt32, hrgn)
            g.ReleaseHdc()
            DeleteObject(hrgn)
            Exit Sub
        End If

        '----Drop Shadow----vvv
        If DropShadowMode > 0 Then
            ' The handle is taken once for both shadow branches and released after them, whichever
            ' branch runs.
            Dim hdc As Integer = g.GetHdc.ToInt32
            If FillStyle <> FillStyleConstants.FSTransparent Then
                DropShadowPolygonBorder(hdc, trg, ntrg, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True, CType(PolyFillMode, PolyFillConstants))
            ElseIf LineStyle <> LineStyleConstants.Invisible Then
                DropShadowPolygonBorder(hdc, trg, ntrg, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False, PolyFillConstants.PFM_WINDING)
            End If
            g.ReleaseHdc()
        End If
        '----Drop Shadow----^^^

        If hRgnDropShadowGroup Then GoTo Finish

        If outPPT Then
            Dim p(,) As Single
            ReDim p(ntrg, 1)
            Dim k As Integer
            For k = 0 To ntrg - 1
                p(k, 0) = trg(k, 0)
                p(k, 1) = trg(k, 1)
            Next k
            p(ntrg, 0) = p(0, 0)
            p(ntrg, 1) = p(0, 1)
            Dim o1 As Object = outPPTSlide.Shapes.AddPolyline(p)
            SetPPTLineStyle(o1, lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
            SetPPTFillStyle(o1, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
        End If

        ' The points are converted to PointF once and shared by the fill, outline and region code
        ' below.
        Dim pts(ntrg - 1) As PointF
        Dim j As Integer
        For j = 0 To ntrg - 1
            pts(j) = New PointF(trg(j, 0), trg(j, 1))
        Next j

        If pubSWFillStyle = False OrElse m_FillStyle = FillStyleConstants.FSSolid OrElse m_FillStyle = FillStyleConstants.FSTransparent Then
            g.SmoothingMode = SmoothingMode.HighQuality

            If m_FillStyle <> FillStyleConstants.FSTransparent Then
                Dim br As Brush
                If m_FillStyle = FillStyleConstants.FSSolid Then 'fsSolid
                    br = New SolidBrush(ColorTranslator.FromOle(m_FillColor))
                Else
                    br = New HatchBrush(CType(m_FillStyle - 2, HatchStyle), ColorTranslator.FromOle(m_FillColor), ColorTranslator.FromOle(m_BkColor))
                End If
                g.FillPolygon(br, pts)
                br.Dispose()
            End If

            If m_LineStyle <> LineStyleConstants.Invisible Then 'psInvisible
                Dim p As Pen
                ' m_LineAlphaInverse counts transparency upward from 0, so a value of 55 gives an
                ' alpha of 200. At 0 or below, the pen keeps the color's own alpha.
                If m_LineAlphaInverse > 0 Then
                    p = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                Else
                    p = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                End If
                SetGeometricPen(p)
                If m_LineStyle = LineStyleConstants.InsideSolid Then 'psInsideFrame
                    p.Alignment = PenAlignment.Inset
                Else
                    p.DashStyle = CType(m_LineStyle, DashStyle)
                End If
                g.DrawPolygon(p, pts)
                p.Dispose()
            End If
        Else
            ' The same opaque-background rule as the GDI overload applies, but only the background
            ' is painted, with no EPS or pen work.
            If BkMode = BkModeConstants.BKM_OPAQUE AndAlso FillStyle < 8 Then
                g.SmoothingMode = SmoothingMode.HighQuality
                Using br As Brush = New SolidBrush(ColorTranslator.FromOle(m_BkColor))
                    g.FillPolygon(br, pts)
                End Using
            End If

            '-create polygon rgn from points
            Dim rgn As Region
            ' The region always uses winding fill here, independent of PolyFillMode.
            rgn = CreatePolygonRegion(pts, PolyFillConstants.PFM_WINDING)

            '-draw fill
            DrawFill(g, rgn, sc)

            If m_LineStyle <> LineStyleConstants.Invisible Then 'psInvisible
                g.SmoothingMode = SmoothingMode.HighQuality
                Dim p As Pen
                If m_LineAlphaInverse > 0 Then
                    p = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
                Else
                    p = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
                End If
                SetGeometricPen(p)
                If m_LineStyle = LineStyleConstants.InsideSolid Then 'psInsideFrame
                    p.Alignment = PenAlignment.Inset
                Else
                    p.DashStyle = CType(m_LineStyle, DashStyle)
                End If
                g.DrawPolygon(p, pts)
                p.Dispose()
            End If
        End If
Finish:
        '----Drop Shadow----vvv
        If DropShadowMode < 0 Then
            ' The handle is obtained inline for the call and released straight afterwards.
            DropShadowPolygonBorder(g.GetHdc.ToInt32, trg, ntrg, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True, CType(PolyFillMode, PolyFillConstants))
            g.ReleaseHdc()
        End If
        '----Drop Shadow----^^^
    End Sub

    ''' <summary>
    ''' Coordinates are shifted left by xminEPS and flipped against ymaxEPS because PostScript's y
    ''' axis grows upward. With ymaxEPS = 500, a point at y = 100 is written as 400. Only the last
    ''' lineto ends its text line, and closepath joins the end back to the first point.
    ''' </summary>
    Private Sub EPSNewPath(ByRef trg(,) As Integer, ByVal ntrg As Integer)
        Dim j As Integer
        PrintLine(fidEPS, "newpath")

        Print(fidEPS, CStr(trg(0, 0) - xminEPS) & " " & CStr(ymaxEPS - trg(0, 1)) & " moveto ")
        For j = 1 To ntrg - 1
            If j = ntrg - 1 Then
                PrintLine(fidEPS, CStr(trg(j, 0) - xminEPS) & " " & CStr(ymaxEPS - trg(j, 1)) & " lineto")
            Else
                Print(fidEPS, CStr(trg(j, 0) - xminEPS) & " " & CStr(ymaxEPS - trg(j, 1)) & " lineto ")
            End If
        Next j
        PrintLine(fidEPS, "closepath")
    End Sub

    ''' <summary>
    ''' This is the same as the Integer overload, but the Single coordinates are printed with their
    ''' fractional digits.
    ''' </summary>
    Private Sub EPSNewPath(ByRef trg(,) As Single, ByVal ntrg As Integer)
        Dim j As Integer
        PrintLine(fidEPS, "newpath")

        Print(fidEPS, CStr(trg(0, 0) - xminEPS) & " " & CStr(ymaxEPS - trg(0, 1)) & " moveto ")
        For j = 1 To ntrg - 1
            If j = ntrg - 1 Then
                PrintLine(fidEPS, CStr(trg(j, 0) - xminEPS) & " " & CStr(ymaxEPS - trg(j, 1)) & " lineto")
            Else
                Print(fidEPS, CStr(trg(j, 0) - xminEPS) & " " & CStr(ymaxEPS - trg(j, 1)) & " lineto ")
            End If
        Next j
        PrintLine(fidEPS, "closepath")
    End Sub

    ''' <summary>
    ''' Draws an X across a box spanning the shape's extents, with drop shadows, PowerPoint, GDI or
    ''' GDI+, and EPS output. bInside keeps m_Area unchanged, and bInEllipse shrinks the box to fit
    ''' within an ellipse.
    ''' </summary>
    Private Sub DrawProduct(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single, Optional ByVal bInside As Boolean = False, Optional ByVal bInEllipse As Boolean = False)
        Dim x1 As Single
        Dim y1 As Single
        Dim dx As Single
        Dim dy As Single
        Dim asx As Single
        Dim phpen As Integer
        Dim hgdiobj As Integer


        ' Fix truncates the scaled corner and size toward zero, so every output uses the same
        ' whole-number box.
        x1 = Fix(sc * (dxmin + RenderOffsetX))
        dx = Fix(sc * (dxmax - dxmin))
        ' In isotropic mode the box becomes a square as wide as the extents, and GVAlign places it
        ' vertically. Middle centers it, Top puts its top at dymin, and Bottom puts its bottom at
        ' dymax. For example, with x from 0 to 10 and y from 0 to 30, Bottom gives asx = 5,
        ' baseline = 25 and a square from y = 20 to 30. Any other GVAlign leaves baseline at 0.
        If Isotropic Then
            asx = (dxmax - dxmin) / 2
            Dim baseline As Single
            Select Case GVAlign
                Case 0 'Middle
                    baseline = (dymin + dymax) / 2
                Case 1 'Top
                    baseline = dymin + asx
                Case 2 'Bottom
                    baseline = dymax - asx
            End Select
            y1 = Fix(sc * (baseline - asx + RenderOffsetY))
            dy = dx

        Else
            y1 = Fix(sc * (dymin + RenderOffsetY))
            dy = Fix(sc * (dymax - dymin))
        End If

        If bInEllipse Then
            ' The side is divided by 1.42, and the offset (1 - 1/1.42) / 2 keeps the smaller box
            ' centered. For example, dx = 142 becomes 100 with a shift of 21 on each side.
            x1 += 0.14788732394366194 * dx
            dx /= 1.42
            y1 += 0.14788732394366194 * dy
            dy /= 1.42
        End If

        ' m_Area is cleared only for a standalone product.
        If bInside = False Then m_Area = 0

        '----Drop Shadow----vvv
        If DropShadowMode > 0 Then
            DropShadowProduct(phdc, x1, y1, x1 + dx, y1 + dy, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
        End If
        '----Drop Shadow----^^^

        If outPPT Then
            Dim o1 As Object
            ' PowerPoint receives the two diagonals as separate lines: top-left to bottom-right,
            ' then top-right to bottom-left.
            o1 = outPPTSlide.Shapes.AddLine(BeginX:=x1, BeginY:=y1, EndX:=x1 + dx, EndY:=y1 + dy)
            SetPPTLineStyle(o1, lw, LineStyle, LineColor, BkColor, CInt(LinePitch))

            o1 = outPPTSlide.Shapes.AddLine(BeginX:=x1 + dx, BeginY:=y1, EndX:=x1, EndY:=y1 + dy)
            SetPPTLineStyle(o1, lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
        End If

        If pubInConvertToLine Or pubRenderMetafile Or pubOutEMF = False Then
            phpen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, hgdiobj)
            Product(phdc, x1, y1, x1 + dx, y1 + dy)
            RestoreObjects(phdc, hgdiobj, phpen)
        Else
            Dim g As Graphics = Graphics.FromHdc(phdc)
            g.SmoothingMode = SmoothingMode.HighQuality

            Dim p As Pen
            If m_LineAlphaInverse > 0 Then
                p = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
            Else
                p = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
            End If
            ' Line styles 5 and above keep the pen's default solid dash style, since only styles 0
            ' to 4 are cast to DashStyle.
            If m_LineStyle < 5 Then
                p.DashStyle = CType(m_LineStyle, DashStyle)
            End If
            Product(g, p, x1, y1, x1 + dx, y1 + dy)
            p.Dispose()

            g.Dispose()
        End If


        If fidEPS Then
            ' The two diagonals are written as two moveto/lineto subpaths with y flipped against
            ' ymaxEPS, then stroked together by EPSDrawLine.
            Print(fidEPS, CStr(x1 - xminEPS) & " " & CStr(ymaxEPS - y1) & " moveto ")
            Print(fidEPS, CStr(x1 + dx - xminEPS) & " " & CStr(ymaxEPS - y1 - dy) & " lineto ")
            Print(fidEPS, CStr(x1 - xminEPS) & " " & CStr(ymaxEPS - y1 - dy) & " moveto ")
            PrintLine(fidEPS, CStr(x1 + dx - xminEPS) & " " & CStr(ymaxEPS - y1) & " lineto")
            EPSDrawLine(lw, m_LineStyle, m_LineColor)
        End If

        '----Drop Shadow----vvv
        If DropShadowMode < 0 Then
            DropShadowProduct(phdc, x1, y1, x1 + dx, y1 + dy, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
        End If
        '----Drop Shadow----^^^
    End Sub


End Class
