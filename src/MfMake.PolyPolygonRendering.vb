' Renders a multi-ring polygon figure onto a GDI device context and, when an EPS file is open,
' writes the same path there as PostScript. RenderPolyPolygon first maps the shared ptsPolyPolygon
' source points into integer device points. It then picks a route from the line style, the fill
' style and the pubSW flags: direct pen and brush, a region-clipped DrawFill with a separate
' outline, or per-ring PolylineEx outlines. Each route draws with native GDI or GDI+ depending on
' the output flags. EPSNewPolyPath turns the mapped points into the PostScript path used for both
' EPS drawing and clipping. ConvertToClockwise reorders a line figure's dx/dy points by the sign
' of their cross-product sum and then calls CalcPoints.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Friend Class MfMake 'Figure Make

    ''' <summary>
    ''' Returns 1 when only a null pen with fill style 1 and no shadow is asked for. It returns 0
    ''' when pubForPolyPolygon is off or any GDI PolyPolygon call reports failure, and -1 otherwise.
    ''' sc scales the source points, kxe/kye stretch them and sxe/sye shift them before rendering.
    ''' </summary>
    Private Function RenderPolyPolygon(ByRef phdc As Integer, ByVal lw As Single, ByVal sc As Single, Optional ByVal kxe As Single = 1, Optional ByVal kye As Single = 1, Optional ByVal sxe As Single = 0, Optional ByVal sye As Single = 0) As Integer

        Dim hL, L, hB, B, hR, ll, kousT As Integer
        'hL - Handle Lisk, hR - Handle Rgn
        'дескриптор текущего пера (этот дескриптор должен быть выбран) & 
        'наименьший номер пера, не выбранного объектом (этот объект должен быть уничтожен)
        'дескриптор объекта Region

        Dim ppt(,) As Integer
        ' ReDim gives one zeroed byte per point, and the array is handed to PolylineEx for each
        ' ring; nothing in this method writes to it.
        Dim Bpoi() As Byte  'Boundary point
        ' Set when a GDI PolyPolygon call returns 0; only those calls decide the failure result,
        ' so the GDI+ and PolylineEx routes always count as success.
        Dim Satype As Boolean
        Dim lnStyle, flStyle As Short

        If pubForPolyPolygon Then
            m_Area = -1.0!
            lnStyle = CShort(LineStyle)
            flStyle = CShort(FillStyle)
            ' Per the inline "5 - PSNULL" notes, line style 5 is the null pen, and fill style 1 is
            ' the brush the outline-only passes select, so this combination draws nothing. With a
            ' drop shadow active the call goes on so that the shadow is still drawn.
            If (lnStyle = 5) And flStyle = 1 And DropShadowMode = 0 Then
                RenderPolyPolygon = 1
            Else

                ' .NET rectangular arrays are row-major, so ppt(ll,0) and ppt(ll,1) sit side by
                ' side. That lets ppt(0,0) be passed by reference as a packed array of x,y point
                ' pairs.
                ReDim ppt(ntpPolyPolygon - 1, 1)
                ReDim Bpoi(ntpPolyPolygon - 1)

                For ll = 0 To ntpPolyPolygon - 1
                    ' Example: sc = 2, kxe = 1, sxe = 0, RenderOffsetX = 10 and a source x of 5
                    ' give 2 * (5 + 0 + 10) = 30. Storing the Single into an Integer rounds it to
                    ' the nearest device unit.
                    ppt(ll, 0) = sc * (kxe * ptsPolyPolygon(0, ll) + sxe + RenderOffsetX)
                    ppt(ll, 1) = sc * (kye * ptsPolyPolygon(1, ll) + sye + RenderOffsetY)
                Next

                ' A positive DropShadowMode paints the shadow before the figure; a negative one is
                ' handled after it. With fill style 8 the call passes False and winding mode
                ' instead of PolyFillMode, and it is skipped entirely when the line is invisible.
                If DropShadowMode > 0 Then
                    If FillStyle <> 8 Then
                        DropShadowPolyPolygonBorder(phdc, ppt, nptPolyPolygon, numPolyPolygon, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True, PolyFillMode)
                    ElseIf LineStyle <> LineStyleConstants.Invisible Then
                        DropShadowPolyPolygonBorder(phdc, ppt, nptPolyPolygon, numPolyPolygon, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, False, PolyFillConstants.PFM_WINDING)
                    End If
                End If
                ' The line can go straight to a pen when software dotted lines are off or the
                ' style is 0, 5 or 6; otherwise the Else branch traces each ring with PolylineEx.
                If (Not pubSWDottedLine) Or lnStyle = 0 Or lnStyle = 6 Or lnStyle = 5 Then
                    ' The fill can go straight to a brush when pubSWFillStyle is off or the fill
                    ' style is 0 or 1; other styles are filled through a region by DrawFill.
                    If (Not pubSWFillStyle) Or flStyle = 0 Or flStyle = 1 Then

                        ' This test is false only when a drop shadow is active with a null pen and
                        ' fill style 1, so in that case only the shadow is drawn.
                        If (Not ((lnStyle = 5) And flStyle = 1)) Then

                            ' Native GDI is used while converting to lines, while rendering a
                            ' metafile, or when EMF output is off. Otherwise drawing goes through
                            ' GDI+ with high-quality smoothing.
                            If pubInConvertToLine Or pubRenderMetafile Or (Not pubOutEMF) Then

                                ' SetPolyFillMode returns the previous mode, which kousT holds
                                ' until it is put back after drawing. The pen and brush are
                                ' likewise restored through RestoreObjects, using the handles that
                                ' SelectPen and SelectBrush return.
                                kousT = SetPolyFillMode(phdc, PolyFillMode)
                                SetBkMode(phdc, BkMode)
                                SetBkColor(phdc, BkColor)
                                hL = SelectPen(phdc, lw, lnStyle, LineColor, L)
                                hB = SelectBrush(phdc, flStyle, FillColor, B)

                                ' nptPolyPolygon(0) is passed by reference as the per-ring count
                                ' array and numPolyPolygon as the ring count, so the counts must
                                ' sum to no more than the ntpPolyPolygon rows in ppt.
                                If PolyPolygon(phdc, ppt(0, 0), nptPolyPolygon(0), numPolyPolygon) = 0 Then Satype = True
                                RestoreObjects(phdc, L, hL)
                                RestoreObjects(phdc, B, hB)
                                SetPolyFillMode(phdc, kousT)

                            Else

                                Using g As Graphics = Graphics.FromHdc(phdc)
                                    g.SmoothingMode = SmoothingMode.HighQuality

                                    Dim p As Pen = Nothing
                                    Dim ba As Brush = Nothing

                                    If FillStyle <> 8 Then
                                        If FillStyle = FillStyleConstants.FSSolid Then
                                            ba = New SolidBrush(ColorTranslator.FromOle(FillColor))
                                        ElseIf FillStyle <> FillStyleConstants.FSTransparent Then
                                            ' Fill styles above 1 map to a HatchStyle by
                                            ' subtracting 2, so fill style 2 becomes hatch style
                                            ' 0, with BkColor between the hatch lines.
                                            ba = New HatchBrush(FillStyle - 2, ColorTranslator.FromOle(FillColor), ColorTranslator.FromOle(BkColor))
                                        End If
                                    End If
                                    If LineStyle <> LineStyleConstants.Invisible Then
                                        p = New Pen(ColorTranslator.FromOle(LineColor), lw) 'LineWidth
                                        SetGeometricPen(p)
                                        ' Style 6 keeps the stroke inside the outline instead of
                                        ' dashing it. Other styles are used directly as a
                                        ' DashStyle.
                                        If LineStyle = LineStyleConstants.InsideSolid Then
                                            p.Alignment = PenAlignment.Inset
                                        Else
                                            p.DashStyle = LineStyle
                                        End If
                                    End If
                                    ' GPolyFill receives the scale and offsets rather than ppt;
                                    ' Nothing is passed where no pen or brush applies.
                                    GPolyFill(g, p, ba, sc, kxe, sxe, kye, sye)

                                    ' The pen and brush are created outside a Using block, so they
                                    ' are disposed here once GPolyFill returns.
                                    If Not p Is Nothing Then p.Dispose()
                                    If Not ba Is Nothing Then ba.Dispose()

                                End Using
                            End If
                            ' When the EPS file number is nonzero, the same mapped path is written
                            ' there and drawn with the matching fill and line settings.
                            If fidEPS Then
                                EPSNewPolyPath(ppt)
                                EPSDrawFigure(flStyle, FillColor, lw, lnStyle, LineColor)
                            End If
                        End If
                    Else

                        ' With an opaque background and a fill style below 8, the figure is first
                        ' painted solid in BkColor under a null pen, so the background color is
                        ' down before DrawFill fills the region.
                        If BkMode = BkModeConstants.BKM_OPAQUE And FillStyle < 8 Then

                            If pubInConvertToLine Or pubRenderMetafile Or (Not pubOutEMF) Then

                                kousT = SetPolyFillMode(phdc, PolyFillMode)
                                hL = SelectPen(phdc, 1, 5, 0, L) '5 - PSNULL
                                hB = SelectBrush(phdc, 0, BkColor, B) '0 - SOLID FillStyle

                                If PolyPolygon(phdc, ppt(0, 0), nptPolyPolygon(0), numPolyPolygon) = 0 Then Satype = True
                                RestoreObjects(phdc, L, hL)
                                RestoreObjects(phdc, B, hB)
                                SetPolyFillMode(phdc, kousT)

                            Else

                                Using g As Graphics = Graphics.FromHdc(phdc)
                                    g.SmoothingMode = SmoothingMode.HighQuality

                                    Using br As Brush = New SolidBrush(ColorTranslator.FromOle(BkColor))
                                        GPolyFill(g, Nothing, br, sc, kxe, sxe, kye, sye)
                                    End Using
                                End Using
                            End If
                            If fidEPS Then
                                EPSNewPolyPath(ppt)
                                EPSDrawFigure(0, m_BkColor, 1, 5, ColorTranslator.ToOle(System.Drawing.Color.Black))
                            End If
                        End If

                        'Создать регион

                        hR = CreatePolyPolygonRgn(ppt(0, 0), nptPolyPolygon(0), numPolyPolygon, PolyFillMode)
                        ' The EPS path becomes the clip before DrawFill, mirroring the region that
                        ' bounds the device fill.
                        If fidEPS Then
                            EPSNewPolyPath(ppt)
                            PrintLine(fidEPS, "clip")
                        End If
                        'Установить регион как область вывода, Заливка региона
                        DrawFill(phdc, hR, sc)

                        ' The outline comes last, over the region fill, and is skipped for the
                        ' null pen. It uses brush style 1 on the GDI route and no brush on the
                        ' GDI+ route.
                        If (lnStyle <> 5) Then
                            'Контур Polygon
                            If pubInConvertToLine Or pubRenderMetafile Or (Not pubOutEMF) Then

                                hL = SelectPen(phdc, lw, lnStyle, LineColor, L)
                                hB = SelectBrush(phdc, 1, 0, B)

                                If PolyPolygon(phdc, ppt(0, 0), nptPolyPolygon(0), numPolyPolygon) = 0 Then Satype = True
                                RestoreObjects(phdc, L, hL)
                                RestoreObjects(phdc, B, hB)

                            Else
                                Using g As Graphics = Graphics.FromHdc(phdc)
                                    g.SmoothingMode = SmoothingMode.HighQuality
                                    Using p As Pen = New Pen(ColorTranslator.FromOle(LineColor), lw)
                                        SetGeometricPen(p)
                                        If LineStyle = LineStyleConstants.InsideSolid Then
                                            p.Alignment = PenAlignment.Inset
                                        Else
                                            p.DashStyle = LineStyle
                                        End If
                                        GPolyFill(g, p, Nothing, sc, kxe, sxe, kye, sye)

                                    End Using
                                End Using
                            End If
                            If fidEPS Then

                                EPSNewPolyPath(ppt)
                                EPSDrawFigure(1, 0, lw, lnStyle, LineColor)

                            End If
                        End If
                    End If
                Else
                    ' Here the outline is traced per ring by PolylineEx, so any fill is drawn
                    ' first under a null pen; fill style 1 skips the fill pass.
                    If (Not pubSWFillStyle) Or flStyle = 0 Or flStyle = 1 Then

                        If flStyle <> 1 Then
                            If pubInConvertToLine Or pubRenderMetafile Or (Not pubOutEMF) Then

                                kousT = SetPolyFillMode(phdc, PolyFillMode)
                                SetBkMode(phdc, BkMode)
                                SetBkColor(phdc, BkColor)
                                hL = SelectPen(phdc, 1, 5, 0, L) '5 - PSNULL
                                hB = SelectBrush(phdc, flStyle, FillColor, B)

                                If PolyPolygon(phdc, ppt(0, 0), nptPolyPolygon(0), numPolyPolygon) = 0 Then Satype = True
                                RestoreObjects(phdc, L, hL)
                                RestoreObjects(phdc, B, hB)
                                SetPolyFillMode(phdc, kousT)

                            Else

                                Using g As Graphics = Graphics.FromHdc(phdc)
                                    g.SmoothingMode = SmoothingMode.HighQuality

                                    If flStyle = 0 Then
                                        Using br As Brush = New SolidBrush(ColorTranslator.FromOle(FillColor))
                                            GPolyFill(g, Nothing, br, sc, kxe, sxe, kye, sye)
                                        End Using
                                    Else

                                        ' As above, the fill style minus 2 gives the HatchStyle.
                                        Using br As Brush = New HatchBrush(flStyle - 2, ColorTranslator.FromOle(FillColor), ColorTranslator.FromOle(BkColor)) 'HatchStyle
                                            GPolyFill(g, Nothing, br, sc, kxe, sxe, kye, sye)
                                        End Using
                                    End If
                                End Using
                            End If
                            If fidEPS Then
                                EPSNewPolyPath(ppt)
                                EPSDrawFigure(flStyle, FillColor, 1, 5, ColorTranslator.ToOle(System.Drawing.Color.Black))
                            End If
                        End If
                        'Контур Polygon
                        kousT = 0
                        ' kousT now holds the first point index of each ring rather than a saved
                        ' fill mode. For rings of 4 and 3 points the calls cover 0 to 4 and 4 to
                        ' 7. PolylineEx gets the raw ptsPolyPolygon with sc, not the mapped ppt.
                        For ll = 0 To numPolyPolygon - 1
                            PolylineEx(phdc, ptsPolyPolygon, Bpoi, kousT, kousT + nptPolyPolygon(ll), lw, sc)
                            kousT = kousT + nptPolyPolygon(ll)
                        Next
                    Else
                        'Заливка PolyPolygon (заливка внутрь+контур)
                        If BkMode = BkModeConstants.BKM_OPAQUE And FillStyle < 8 Then

                            If pubInConvertToLine Or pubRenderMetafile Or (Not pubOutEMF) Then

                                kousT = SetPolyFillMode(phdc, PolyFillMode)
                                hL = SelectPen(phdc, 1, 5, 0, L) '5 - PSNULL
                                hB = SelectBrush(phdc, 0, BkColor, B) '0 - SOLID FillStyle

                                If PolyPolygon(phdc, ppt(0, 0), nptPolyPolygon(0), numPolyPolygon) = 0 Then Satype = True
                                RestoreObjects(phdc, L, hL)
                                RestoreObjects(phdc, B, hB)
                                SetPolyFillMode(phdc, kousT)

                            Else

                                Using g As Graphics = Graphics.FromHdc(phdc)
                                    g.SmoothingMode = SmoothingMode.HighQuality

                                    Using br As Brush = New SolidBrush(ColorTranslator.FromOle(BkColor))
                                        GPolyFill(g, Nothing, br, sc, kxe, sxe, kye, sye)
                                    End Using
                                End Using
                            End If
                            If fidEPS Then
                                EPSNewPolyPath(ppt)
                                EPSDrawFigure(0, m_BkColor, 1, 5, ColorTranslator.ToOle(System.Drawing.Color.Black))
                            End If
                        End If

                        'Создать регион
                        hR = CreatePolyPolygonRgn(ppt(0, 0), nptPolyPolygon(0), numPolyPolygon, PolyFillMode)
                        If fidEPS Then
                            EPSNewPolyPath(ppt)
                            PrintLine(fidEPS, "clip")
                        End If
                        'Установить регион как область вывода, Заливка региона
                        DrawFill(phdc, hR, sc)
                        'Контур Polygon
                        kousT = 0
                        For ll = 0 To numPolyPolygon - 1
                            PolylineEx(phdc, ptsPolyPolygon, Bpoi, kousT, kousT + nptPolyPolygon(ll), lw, sc)
                            kousT = kousT + nptPolyPolygon(ll)
                        Next
                    End If
                End If
                If DropShadowMode < 0 Then
                    DropShadowPolyPolygonBorder(phdc, ppt, nptPolyPolygon, numPolyPolygon, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, True, PolyFillMode)
                End If
                RenderPolyPolygon = Not Satype
            End If
        End If 'If (pubForPolyPolygon) Then
    End Function

    ''' <summary>
    ''' Writes one PostScript subpath per ring: a moveto for the ring's first point, a lineto for
    ''' each following point, then closepath. ntmp walks the flat point index across rings, so the
    ''' rows of pt must follow the ring order of nptPolyPolygon.
    ''' </summary>
    Private Sub EPSNewPolyPath(ByRef pt(,) As Integer)

        Dim ntmp, kk, k As Integer

        ntmp = 0

        PrintLine(fidEPS, "newpath")
        For kk = 0 To numPolyPolygon - 1
            ' X is shifted by xminEPS, and y is flipped against ymaxEPS because the PostScript y
            ' axis points up. With xminEPS = 100 and ymaxEPS = 500, the point (130, 420) is
            ' written as "30 80 moveto".
            Print(fidEPS, CStr(pt(ntmp, 0) - xminEPS) & " " & CStr(ymaxEPS - pt(ntmp, 1)) & " moveto ")

            ntmp = ntmp + 1
            For k = 1 To nptPolyPolygon(kk) - 1
                ' Only a ring's last lineto ends the text line; earlier ones stay on it, separated
                ' by spaces. A one-point ring writes no lineto, so its closepath lands on the
                ' moveto line.
                If (k = nptPolyPolygon(kk) - 1) Then
                    PrintLine(fidEPS, CStr(pt(ntmp, 0) - xminEPS) & " " & CStr(ymaxEPS - pt(ntmp, 1)) & " lineto")
                Else
                    Print(fidEPS, CStr(pt(ntmp, 0) - xminEPS) & " " & CStr(ymaxEPS - pt(ntmp, 1)) & " lineto ")
                End If
                ntmp = ntmp + 1
            Next 'k
            PrintLine(fidEPS, "closepath")
        Next 'kk
    End Sub

    ''' <summary>
    ''' Acts only on line figures. It sums the cross products of consecutive dx/dy pairs, leaving
    ''' out the pair from the last point back to the first, and reverses the point order when the
    ''' sum is negative, which flips its sign. Example: (0,0),(1,0),(0,1) sums 0 + 1 = 1 and is
    ''' kept; the reverse order sums -1 + 0 = -1 and would be reversed.
    ''' </summary>
    Public Sub ConvertToClockwise()

        Dim k, kk As Integer
        Dim Area2 As Double

        If FigType = FigTypeConstants.FIG_LINE Then
            Area2 = 0.0#
            For k = 0 To dn - 2
                Area2 = Area2 + (dx(k) * dy(k + 1) - dx(k + 1) * dy(k))
            Next 'k
            ' With fewer than two points the sum stays 0, so the reversal never runs on an empty
            ' list.
            If Area2 < 0.0# Then
                Dim tdx(), tdy() As Single 'Clockwise to Counterclock - окружение не по часовой стрелке >> в обратную
                ReDim tdx(dn - 1), tdy(dn - 1)
                ' The copies take 4 * dn bytes because each Single is four bytes. The temporary
                ' arrays let the loop read the original order while dx and dy are overwritten.
                RtlMoveMemorySS(tdx(0), dx(0), 4 * dn)
                RtlMoveMemorySS(tdy(0), dy(0), 4 * dn)
                kk = dn - 1
                For k = 0 To dn - 1
                    dx(k) = tdx(kk)
                    dy(k) = tdy(kk)
                    kk = kk - 1
                Next 'k
                ' CalcPoints runs only after a reversal, so it works from the new point order.
                CalcPoints(False)
            End If
        End If 'FigType = FIG_LINE Then
    End Sub


End Class
