' Draws the current shape as an axis-aligned rectangle, either through a GDI device handle with
' whole-pixel coordinates or through a GDI+ Graphics with float coordinates. Both DrawRect
' overloads derive the box from the shape extents dxmin..dymax, the scale sc and the render
' offsets, optionally square it (Isotropic) or shrink it to half size. The box is then used in one
' of three ways: to set a clip, to hand four corners to DrawPolygon, or to draw a fill and outline
' between optional drop-shadow layers. When EPS or PowerPoint output is active, the same box is
' also written there. EPSRect and DXFRect write the path for file output, and the DrawEllipse
' overloads only forward default arguments.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D

Partial Friend Class MfMake

    ' Text and Symbol Properties
    ' Invisible Rectangle and Circle
    ' Isotropic Rectangle
    ' Rectangle Area
    ' Geometric Pen type
    ' DropShadow

    Private Sub DrawRect(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single, Optional ByVal bHalfSize As Boolean = False, Optional ByVal hRgn As Integer = 0)

        ' The box is held as origin (x1, y1) plus extent (x2, y2), not as two corners. The extent
        ' carries +1, so with sc=2, dxmin=10, dxmax=30 and no offset, x1=20, x2=41 and the right
        ' edge passed to GDI is 61.
        Dim a As Single
        Dim b As Single
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim hPen As Integer
        Dim hPenOld As Integer
        Dim hBrush As Integer
        Dim hBrushOld As Integer

        ' Isotropic makes a square whose side is the shape width; only its vertical placement
        ' depends on GVAlign. For dxmin=0, dxmax=40, dymin=0, dymax=100: a=20, b=50, so y1 is 30
        ' (centered), 0 (top) or 60 (bottom), each times sc.
        If Isotropic Then
            a = (dxmax - dxmin) / 2 ' semimajor axis
            b = (dymin + dymax) / 2
            x1 = Fix(sc * (dxmin + RenderOffsetX))
            x2 = Fix(sc * (dxmax - dxmin)) + 1
            y2 = x2
            ' Any other GVAlign value matches no case, so y1 keeps its default of 0.
            Select Case GVAlign
                Case GeometricVectorConstants.GV_VALIGN_CENTER
                    y1 = Fix(sc * (b - a + RenderOffsetY))
                Case GeometricVectorConstants.GV_VALIGN_TOP
                    y1 = Fix(sc * (dymin + RenderOffsetY))
                Case GeometricVectorConstants.GV_VALIGN_BOTTOM
                    y1 = Fix(sc * (dymax - 2 * a + RenderOffsetY))
            End Select
            ' In isotropic mode the area is the square of the width, which matches the drawn
            ' square. The half-size pass skips it, so m_Area keeps the value from the full-size
            ' call.
            If Not bHalfSize Then m_Area = System.Math.Abs((dxmax - dxmin) * (dxmax - dxmin))
        Else
            x1 = Fix(sc * (dxmin + RenderOffsetX))
            y1 = Fix(sc * (dymin + RenderOffsetY))
            x2 = Fix(sc * (dxmax - dxmin)) + 1
            y2 = Fix(sc * (dymax - dymin)) + 1
            If Not bHalfSize Then m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin))
        End If

        If bHalfSize Then
            ' The box is shrunk to half its extent and moved by a quarter, keeping the same
            ' center. With x1=20 and x2=41 it becomes x1=30.25 and x2=20.5; the Single values are
            ' rounded by CInt only when passed to GDI.
            x1 = x1 + x2 / 4
            x2 = x2 / 2
            y1 = y1 + y2 / 4
            y2 = y2 / 2
        End If

        ' EPS CLIP
        If lw = -1000 Then
            ' A caller-supplied region is reshaped and reused. Otherwise a temporary region is
            ' created, selected and deleted at once, so nothing is left for the caller to free.
            If hRgn Then
                SetRectRgn(hRgn, CInt(x1), CInt(y1), CInt(x1 + x2), CInt(y1 + y2))
                SelectClipRgnAPI(phdc, hRgn)
            Else
                hRgn = CreateRectRgn(CInt(x1), CInt(y1), CInt((x1 + x2)), CInt((y1 + y2)))
                SelectClipRgnAPI(phdc, hRgn)
                DeleteObject(hRgn)
            End If
            ' The EPS path is closed one unit short on the right and bottom, matching the +1
            ' folded into x2 and y2.
            If fidEPS Then
                EPSRect(x1, y1, x1 + x2 - 1, y1 + y2 - 1)
                EPSClip()
            End If
            Exit Sub
        End If

        ' EVEN-ODD CLIP
        If lw = -2000 Then
            ' The current clip is cleared first, so the intersection leaves exactly this rectangle
            ' as the clip instead of narrowing an earlier one.
            SelectClipRgnAPI(phdc, 0)
            IntersectClipRect(phdc, CInt(x1), CInt(y1), CInt(x1 + x2), CInt(y1 + y2))
            If fidEPS Then
                EPSRect(x1, y1, x1 + x2 - 1, y1 + y2 - 1)
                EPSClip()
            End If
            Exit Sub
        End If

        Dim points(3, 1) As Integer

        ' The corners go in the order top-left, bottom-left, bottom-right, top-right, and
        ' DrawPolygon then does all stroking and filling with the same sc and lw.
        If Convert2Line Then
            points(0, 0) = CInt(x1)
            points(0, 1) = CInt(y1)
            points(1, 0) = CInt(x1)
            points(1, 1) = CInt(y1 + y2)
            points(2, 0) = CInt(x1 + x2)
            points(2, 1) = CInt(y1 + y2)
            points(3, 0) = CInt(x1 + x2)
            points(3, 1) = CInt(y1)
            DrawPolygon(phdc, points, 4, sc, lw)
        Else

            ' Draw DropShadow Bottom Layer
            If DropShadowMode > 0 Then
                If FillStyle <> modMain.FillStyleConstants.FSTransparent Then
                    modGdip.DropShadowRectBorder(phdc, CInt(x1), CInt(y1), CInt(x2), CInt(y2), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
                ElseIf LineStyle <> modMain.LineStyleConstants.Invisible Then
                    modGdip.DropShadowRectBorder(phdc, CInt(x1), CInt(y1), CInt(x2), CInt(y2), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False)
                End If
            End If

            ' Shape drawing happens only while no drop-shadow group region is active; the shadow
            ' calls around it run either way.
            If hRgnDropShadowGroup = 0 Then

                ' PPT
                If outPPT Then
                    Dim oShape As Object = outPPTSlide.Shapes.AddShape(Type:=1, Left:=x1, Top:=y1, Width:=x2, Height:=y2)
                    Call SetPPTLineStyle(oShape, lw, LineStyle, LineColor, BkColor, LinePitch)
                    Call SetPPTFillStyle(oShape, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
                End If

                ' Plain GDI pen and brush handle solid and transparent fills, and every fill
                ' whenever pubSWFillStyle is off. The other branch fills the region through
                ' DrawFill and strokes the outline separately.
                If Not pubSWFillStyle OrElse FillStyle = FillStyleConstants.FSSolid OrElse FillStyle = modMain.FillStyleConstants.FSTransparent Then
                    SetBkMode(phdc, BkMode)
                    SetBkColor(phdc, BkColor)
                    hPen = SelectPen(phdc, lw, LineStyle, LineColor, hPenOld)
                    hBrush = SelectBrush(phdc, FillStyle, FillColor, hBrushOld)
                    Rectangle(phdc, CInt(x1), CInt(y1), CInt(x1 + x2), CInt(y1 + y2))
                    ' Pen and brush are restored to the ones selected before and handed back
                    ' through RestoreObjects, so the DC leaves this call with its original
                    ' objects.
                    RestoreObjects(phdc, hPenOld, hPen)
                    RestoreObjects(phdc, hBrushOld, hBrush)
                    If fidEPS Then
                        EPSRect(x1, y1, x1 + x2 - 1, y1 + y2 - 1)
                        EPSDrawFigure(FillStyle, FillColor, lw, LineStyle, LineColor)
                    End If
                Else
                    ' With an opaque background and FillStyle below 8, the box is first painted in
                    ' BkColor with a null pen, and DrawFill then draws over it.
                    If BkMode = BkModeConstants.BKM_OPAQUE Then
                        If FillStyle < 8 Then
                            ' DRAWS THE BACKGROUND OF HATCH BRUSHES ONLY
                            hPen = SelectPen(phdc, 1, 5, RGB(0, 0, 0), hPenOld) ' PoS_Null
                            hBrush = SelectBrush(phdc, 0, BkColor, hBrushOld)
                            Rectangle(phdc, CInt(x1), CInt(y1), CInt((x1 + x2)), CInt((y1 + y2)))
                            RestoreObjects(phdc, hPenOld, hPen)
                            RestoreObjects(phdc, hBrushOld, hBrush)
                            If fidEPS Then
                                EPSRect(x1, y1, x1 + x2 - 1, y1 + y2 - 1)
                                EPSDrawFigure(0, BkColor, 1, 5, RGB(0, 0, 0)) ' BS_SOLID=0,    PoS_Null=5
                            End If
                        End If
                    End If
                    ' Create a rectangular region
                    hRgn = CreateRectRgn(CInt(x1), CInt(y1), CInt(x1 + x2 - 1), CInt(y1 + y2 - 1))
                    If fidEPS Then
                        EPSRect(x1, y1, x1 + x2 - 1, y1 + y2 - 1)
                        PrintLine(fidEPS, "clip")
                    End If
                    ' bDrawRect is True only for the span of this DrawFill call and is reset to
                    ' False at once afterwards.
                    bDrawRect = True
                    DrawFill(phdc, hRgn, sc)
                    bDrawRect = False

                    ' The outline is stroked last with a transparent brush, so it lies on top of
                    ' the pattern without painting over it.
                    If Not LineStyle = modMain.LineStyleConstants.Invisible Then
                        hPen = SelectPen(phdc, lw, LineStyle, LineColor, hPenOld)
                        hBrush = SelectBrush(phdc, modMain.FillStyleConstants.FSTransparent, 0, hBrushOld)
                        Rectangle(phdc, CInt(x1), CInt(y1), CInt(x1 + x2), CInt(y1 + y2))
                        RestoreObjects(phdc, hPenOld, hPen)
                        RestoreObjects(phdc, hBrushOld, hBrush)
                        If fidEPS Then
                            EPSRect(x1, y1, x1 + x2 - 1, y1 + y2 - 1)
                            EPSDrawFigure(modMain.FillStyleConstants.FSTransparent, 0, lw, LineStyle, LineColor)
                        End If
                    End If
                End If

            End If

            ' Draw DropShadow Top Layer
            If DropShadowMode < 0 Then
                modGdip.DropShadowRectBorder(phdc, CInt(x1), CInt(y1), CInt(x2), CInt(y2), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same layout as the GDI overload but with float coordinates and no Fix, so the rectangle can
    ''' sit on sub-pixel positions. Each GetHdc is paired with ReleaseHdc before the Graphics is
    ''' used again.
    ''' </summary>
    Private Sub DrawRect(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single, Optional ByVal bHalfSize As Boolean = False)

        Dim a As Single
        Dim b As Single
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim x3 As Single
        Dim y3 As Single
        Dim hRgn As Integer
        Dim points(,) As Single

        x1 = sc * (dxmin + RenderOffsetX)
        x2 = sc * (dxmax - dxmin) + 1

        If Isotropic Then
            a = (dxmax - dxmin) / 2 ' semimajor axis
            b = (dymin + dymax) / 2
            y2 = x2
            Select Case GVAlign
                Case GeometricVectorConstants.GV_VALIGN_CENTER
                    y1 = sc * (b - a + RenderOffsetY)
                Case GeometricVectorConstants.GV_VALIGN_TOP
                    y1 = sc * (dymin + RenderOffsetY)
                Case GeometricVectorConstants.GV_VALIGN_BOTTOM
                    y1 = sc * (dymax - 2 * a + RenderOffsetY)
            End Select
            If Not bHalfSize Then m_Area = System.Math.Abs((dxmax - dxmin) * (dxmax - dxmin))
        Else
            y1 = sc * (dymin + RenderOffsetY)
            y2 = sc * (dymax - dymin) + 1
            If Not bHalfSize Then m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin))
        End If

        ' The quarter insets are taken from the extent without its +1. With x2=41, x3=10, so half
        ' size gives x2=21 and keeps the +1 for the later "x2 - 1" fills.
        x3 = 0.25 * (x2 - 1)
        y3 = 0.25 * (y2 - 1)

        If bHalfSize Then
            x1 = x1 + x3
            x2 = x2 - (x3 * 2)
            y1 = y1 + y3
            y2 = y2 - (y3 * 2)
        End If

        If lw = -1000 Then
            hRgn = CreateRectRgn(CInt(x1), CInt(y1), CInt((x1 + x2)), CInt((y1 + y2)))
            ' The DC is borrowed from the Graphics only long enough to select the clip, then
            ' handed back before the region is deleted.
            SelectClipRgnAPI(g.GetHdc().ToInt32(), hRgn)
            g.ReleaseHdc()
            DeleteObject(hRgn)
            Exit Sub
        End If

        ' EVEN-ODD CLIP
        If lw = -2000 Then
            Dim nhdc As Integer
            nhdc = g.GetHdc().ToInt32()
            SelectClipRgnAPI(nhdc, 0)
            ' This path has no EPS output; only the GDI handle overload writes the clip path to
            ' EPS.
            IntersectClipRect(nhdc, CInt(x1), CInt(y1), CInt(x1 + x2), CInt(y1 + y2))
            g.ReleaseHdc()
            Exit Sub
        End If

        ReDim points(3, 1)

        If Convert2Line Then
            points(0, 0) = x1
            points(0, 1) = y1
            points(1, 0) = x1
            points(1, 1) = y1 + y2
            points(2, 0) = x1 + x2
            points(2, 1) = y1 + y2
            points(3, 0) = x1 + x2
            points(3, 1) = y1
            DrawPolygon(g, points, 4, sc, lw)
            ' Returning here skips the shadow layers, which the GDI handle overload still draws
            ' after its polygon.
            Exit Sub
        End If

        ' Draw DropShadow Bottom Layer
        If DropShadowMode > 0 Then
            Dim nhdc As Integer
            nhdc = g.GetHdc().ToInt32()
            If FillStyle <> modMain.FillStyleConstants.FSTransparent Then
                modGdip.DropShadowRectBorder(nhdc, CInt(x1), CInt(y1), CInt(x2), CInt(y2), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            ElseIf LineStyle <> modMain.LineStyleConstants.Invisible Then
                modGdip.DropShadowRectBorder(nhdc, CInt(x1), CInt(y1), CInt(x2), CInt(y2), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False)
            End If
            g.ReleaseHdc()
        End If

        If hRgnDropShadowGroup = 0 Then

            ' PPT
            If outPPT Then
                Dim oShape As Object = outPPTSlide.Shapes.AddShape(Type:=1, Left:=x1, Top:=y1, Width:=x2, Height:=y2)
                Call SetPPTLineStyle(oShape, lw, LineStyle, LineColor, BkColor, LinePitch)
                Call SetPPTFillStyle(oShape, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
            End If

            If Not pubSWFillStyle OrElse FillStyle = FillStyleConstants.FSSolid OrElse FillStyle = modMain.FillStyleConstants.FSTransparent Then
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                ' Each Graphics call takes the extent minus 1, which removes the +1 added earlier
                ' and keeps the drawn size equal to sc times the shape extent.
                If FillStyle <> modMain.FillStyleConstants.FSTransparent Then
                    Dim b1 As System.Drawing.Brush
                    If FillStyle = FillStyleConstants.FSSolid Then
                        b1 = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(FillColor))
                    Else
                        ' Fill styles from 2 upward map onto HatchStyle by subtracting 2, so
                        ' FillStyle 2 gives HatchStyle 0 (Horizontal). FillColor is the hatch
                        ' color and BkColor the background.
                        b1 = New HatchBrush(CType(FillStyle - 2, HatchStyle), System.Drawing.ColorTranslator.FromOle(FillColor), System.Drawing.ColorTranslator.FromOle(BkColor))
                    End If
                    g.FillRectangle(b1, x1, y1, x2 - 1, y2 - 1)
                    b1.Dispose()
                End If
                If LineStyle <> modMain.LineStyleConstants.Invisible Then
                    Dim p1 As System.Drawing.Pen
                    ' m_LineAlphaInverse counts transparency down from opaque: a value of 55 gives
                    ' alpha 200, and 0 or less leaves the pen fully opaque.
                    If m_LineAlphaInverse > 0 Then
                        p1 = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255 - m_LineAlphaInverse, System.Drawing.ColorTranslator.FromOle(m_LineColor)), lw)
                    Else
                        p1 = New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(m_LineColor), lw)
                    End If
                    SetGeometricPen(p1)
                    ' InsideSolid keeps the stroke inside the box through Inset alignment. Every
                    ' other LineStyle value is taken directly as a DashStyle.
                    If LineStyle = modMain.LineStyleConstants.InsideSolid Then
                        p1.Alignment = System.Drawing.Drawing2D.PenAlignment.Inset
                    Else
                        p1.DashStyle = LineStyle
                    End If
                    g.DrawRectangle(p1, x1, y1, x2 - 1, y2 - 1)
                    p1.Dispose()
                End If
            Else
                ' As in the GDI overload, the opaque background is painted before the pattern, and
                ' only for FillStyle below 8.
                If BkMode = BkModeConstants.BKM_OPAQUE Then
                    If FillStyle < 8 Then
                        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                        Using b1 As System.Drawing.Brush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(BkColor))
                            g.FillRectangle(b1, x1, y1, x2 - 1, y2 - 1)
                        End Using
                    End If
                End If

                ' Create a rectangular region
                hRgn = CreateRectRgn(CInt(x1), CInt(y1), CInt((x1 + x2 - 1)), CInt((y1 + y2 - 1)))
                bDrawRect = True
                ' DrawFill needs a raw DC, so the HDC is held for the whole fill and released
                ' before the outline is drawn with GDI+.
                DrawFill(g.GetHdc().ToInt32(), hRgn, sc)
                g.ReleaseHdc()
                bDrawRect = False

                If LineStyle <> modMain.LineStyleConstants.Invisible Then
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    Dim p1 As System.Drawing.Pen
                    If m_LineAlphaInverse > 0 Then
                        p1 = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255 - m_LineAlphaInverse, System.Drawing.ColorTranslator.FromOle(m_LineColor)), lw)
                    Else
                        p1 = New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(m_LineColor), lw)
                    End If
                    SetGeometricPen(p1)
                    If LineStyle = modMain.LineStyleConstants.InsideSolid Then
                        p1.Alignment = System.Drawing.Drawing2D.PenAlignment.Inset
                    Else
                        p1.DashStyle = LineStyle
                    End If
                    g.DrawRectangle(p1, x1, y1, x2 - 1, y2 - 1)
                    p1.Dispose()
                End If
            End If
        End If

        ' Draw DropShadow Top Layer
        If DropShadowMode < 0 Then
            Dim nhdc As Integer
            nhdc = g.GetHdc().ToInt32()
            modGdip.DropShadowRectBorder(nhdc, CInt(x1), CInt(y1), CInt(x2), CInt(y2), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True)
            g.ReleaseHdc()
        End If

    End Sub

    ''' <summary>
    ''' Turns a box in drawing coordinates into a closed EPS path. x is shifted by xminEPS and y is
    ''' flipped against ymaxEPS, so with ymaxEPS=500 a y of 20 becomes 480. The caller then decides
    ''' whether the path is clipped, filled or stroked.
    ''' </summary>
    Private Sub EPSRect(ByVal ux1 As Single, ByVal uy1 As Single, ByVal ux2 As Single, ByVal uy2 As Single)
        PrintLine(fidEPS, "newpath")
        Print(fidEPS, (ux1 - xminEPS) & " " & (ymaxEPS - uy1) & " moveto ")
        Print(fidEPS, (ux2 - xminEPS) & " " & (ymaxEPS - uy1) & " lineto ")
        Print(fidEPS, (ux2 - xminEPS) & " " & (ymaxEPS - uy2) & " lineto ")
        PrintLine(fidEPS, (ux1 - xminEPS) & " " & (ymaxEPS - uy2) & " lineto")
        PrintLine(fidEPS, "closepath")
    End Sub

    ''' <summary>
    ''' Writes one DXF SOLID entity, its corners tagged with group codes 10/20 through 13/23, using
    ''' the same shift and flip as EPSRect.
    ''' </summary>
    Private Sub DXFRect(ByVal ux1 As Single, ByVal uy1 As Single, ByVal ux2 As Single, ByVal uy2 As Single)
        PrintLine(fidDXF, 0)
        PrintLine(fidDXF, "SOLID")
        PrintLine(fidDXF, 10)
        PrintLine(fidDXF, ux1 - xminEPS)
        PrintLine(fidDXF, 20)
        PrintLine(fidDXF, ymaxEPS - uy1)
        PrintLine(fidDXF, 11)
        PrintLine(fidDXF, ux2 - xminEPS)
        PrintLine(fidDXF, 21)
        PrintLine(fidDXF, ymaxEPS - uy1)
        PrintLine(fidDXF, 12)
        PrintLine(fidDXF, ux2 - xminEPS)
        PrintLine(fidDXF, 22)
        PrintLine(fidDXF, ymaxEPS - uy2)
        PrintLine(fidDXF, 13)
        PrintLine(fidDXF, ux1 - xminEPS)
        PrintLine(fidDXF, 23)
        PrintLine(fidDXF, ymaxEPS - uy2)
    End Sub

    ''' <summary>
    ''' Outlines the shape bounding box with a fixed one-unit red pen on a transparent background
    ''' and updates m_Area. It ignores the shape line, fill and isotropic settings.
    ''' </summary>
    Private Sub DrawRectArea(ByRef phdc As Integer, ByVal sc As Single)

        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim hPen As Integer
        Dim hPenOld As Integer
        Dim hBrush As Integer
        Dim hBrushOld As Integer

        x1 = Fix(sc * (dxmin + RenderOffsetX))
        y1 = Fix(sc * (dymin + RenderOffsetY))
        x2 = Fix(sc * (dxmax - dxmin)) + 1
        y2 = Fix(sc * (dymax - dymin)) + 1

        m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin))

        ' GeometricPen is reset before SelectPen runs, and it stays at GPEN_NONE after this call.
        GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
        SetBkMode(phdc, BkModeConstants.BKM_TRANSPARENT)
        SetBkColor(phdc, m_BkColor)
        hPen = SelectPen(phdc, 1, 2, RGB(255, 0, 0), hPenOld)
        hBrush = SelectBrush(phdc, 1, RGB(0, 0, 0), hBrushOld)
        Rectangle(phdc, CInt(x1), CInt(y1), CInt(x1 + x2), CInt(y1 + y2))
        RestoreObjects(phdc, hPenOld, hPen)
        RestoreObjects(phdc, hBrushOld, hBrush)

    End Sub

    ''' <summary>
    ''' The DrawEllipse overloads all forward to the nine-argument form. These two pass full size
    ''' with the box taken from the shape extents.
    ''' </summary>
    Private Sub DrawEllipse(ByVal phdc As Integer, ByVal sc As Single, ByVal lw As Single)
        DrawEllipse(phdc, sc, lw, False, False, 0, 0, 0, 0)
    End Sub
    Private Sub DrawEllipse(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single)
        DrawEllipse(g, sc, lw, False, False, 0, 0, 0, 0)
    End Sub

    Private Sub DrawEllipse(ByVal phdc As Integer, ByVal sc As Single, ByVal lw As Single, ByVal bHalfSize As Boolean)
        DrawEllipse(phdc, sc, lw, bHalfSize, False, 0, 0, 0, 0)
    End Sub
    Private Sub DrawEllipse(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single, ByVal bHalfSize As Boolean)
        DrawEllipse(g, sc, lw, bHalfSize, False, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' These forms draw an explicit box at scale 1, passing True in the fifth argument together
    ''' with the given origin and size.
    ''' </summary>
    Private Sub DrawEllipse(ByVal phdc As Integer, ByVal lw As Single, ByVal X1 As Integer, ByVal Y1 As Integer,
                            ByVal nWidth As Integer, ByVal nHeight As Integer)
        DrawEllipse(phdc, 1, lw, False, True, X1, Y1, nWidth, nHeight)
    End Sub
    Private Sub DrawEllipse(ByRef g As Graphics, ByVal lw As Single, ByVal X1 As Single, ByVal Y1 As Single,
                            ByVal nWidth As Single, ByVal nHeight As Single)
        DrawEllipse(g, 1, lw, False, True, X1, Y1, nWidth, nHeight)
    End Sub

    ''' <summary>
    ''' Intersects the current EPS clip with the path just written by EPSRect, so EPSRect has to be
    ''' called first.
    ''' </summary>
    Private Sub EPSClip()
        'clip operator
        PrintLine(fidEPS, "clip")
    End Sub

End Class
