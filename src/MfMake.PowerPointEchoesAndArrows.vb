' Draws the decorative extras of a figure: copies of its polygon that are shifted, recoloured and
' resized ("echoes"), and the markers at the ends of lines. RenderPPEchos first works out the
' offset and colours of every echo. It then overwrites the shared m_FillColor, m_LineColor,
' m_TextColor and m_LineStyle fields for each echo before calling RenderPolyPolygon, and puts them
' back at the end. DrawArrow builds a small point array around the tip (X1, Y1), turned toward
' (X2, Y2), and passes it to PolylineEx, PolygonEx or DrawEllipse with a solid pen that is forced
' only while it draws. ArrowFlip maps each one-sided arrow style to its mirror image.
Imports System.Math

Partial Friend Class MfMake
    ''' <summary>
    ''' Percent scale for echo colour channels, where 255 maps to 100.
    ''' </summary>
    ''' <summary>
    ''' Перерисовка отрисованного полигона - "эха"
    ''' </summary>
    ''' <param name="phdc">Выходной хедж, если он задействован</param>
    Public Sub RenderPPEchos(ByRef phdc As Int32, lw As Single, sc As Single, en As Int32, _
                             esx As Single, esy As Single, esz As Single, _
                             ered As Single, egreen As Single, eblue As Single, _
                             emode As EchoLineStyleConstants, eszmode As EchoSizeModeConstants)
        ' Runs only when MfHead is this very instance and the figure is not FIG_DATASOURCE;
        ' otherwise no state is touched. This method makes one RenderPolyPolygon call per echo and
        ' none for the unshifted figure.
        If (MfHead Is Me) AndAlso (FigType <> FigTypeConstants.FIG_DATASOURCE) Then
            Dim i As Int32
            Dim curdx As Single, curdy As Single, curdz As Single
            Dim curddx() As Single, curddy() As Single, curddz() As Single, curdred() As Single, curdgreen() As Single, curdblue() As Single, curdred2() As Single, curdgreen2() As Single, curdblue2() As Single, curdred3() As Single, curdgreen3() As Single, curdblue3() As Single
            Dim r As Single, g As Single, b As Single, r2 As Single, g2 As Single, b2 As Single, r3 As Single, g3 As Single, b3 As Single
            Dim ecnt As Int32
            Dim ecx As Single, ecy As Single
            Dim lw_mx As Single, lw_my As Single
            Dim ey1 As Single, ey2 As Single
            Dim bRGBa(3) As Byte
            Dim bckm As Int32 '///< Цвет заливки
            Dim bclm As Int32 '///< Цвет линии
            Dim bctm As Int32 '///< Цвет текста
            Dim oStyle As Int32 '///< Стиль линии
            ' The originals are saved so they can be restored at the end. The loops below
            ' overwrite these shared fields for every echo, and without the restore the figure
            ' would keep the last echo's colours and style.
            bckm = m_FillColor
            bclm = m_LineColor
            bctm = m_TextColor
            oStyle = m_LineStyle
            ' Copies the four bytes of the Int32 colour into bRGBa; in the RGB() layout byte 0 is
            ' red, 1 green and 2 blue, and the fourth byte is not read. Each channel becomes a
            ' percentage so that the per-echo steps ered, egreen and eblue can be added to it.
            RtlMoveMemoryBI(bRGBa(0), m_FillColor, 4)
            r = CSng((BIN100 * bRGBa(0)) / 255) : g = CSng((BIN100 * bRGBa(1)) / 255) : b = CSng((BIN100 * bRGBa(2)) / 255)
            RtlMoveMemoryBI(bRGBa(0), m_LineColor, 4)
            r2 = CSng((BIN100 * bRGBa(0)) / 255) : g2 = CSng((BIN100 * bRGBa(1)) / 255) : b2 = CSng((BIN100 * bRGBa(2)) / 255)
            RtlMoveMemoryBI(bRGBa(0), m_TextColor, 4)
            r3 = CSng((BIN100 * bRGBa(0)) / 255) : g3 = CSng((BIN100 * bRGBa(1)) / 255) : b3 = CSng((BIN100 * bRGBa(2)) / 255)
            ' The sign of en picks the drawing order below, and its magnitude is the echo count.
            ' The arrays run from 0 to ecnt and index 0 is never filled, so echo i lives at index
            ' i. With en = 0 the loops run zero times and only the save and restore happen.
            ecnt = Abs(en)
            ReDim curddx(ecnt), curddy(ecnt), curddz(ecnt), curdred(ecnt), curdgreen(ecnt), curdblue(ecnt)
            ReDim curdred2(ecnt), curdgreen2(ecnt), curdblue2(ecnt)
            ReDim curdred3(ecnt), curdgreen3(ecnt), curdblue3(ecnt)
            curdx = 0 : curdy = 0 : curdz = 0
            ' Offsets and colours build up: echo i is moved by i*esx and i*esy and gets a size
            ' delta of i*esz, while each colour channel has its step added i times and passes
            ' through LimitPercent at each step. For example, esx = 5 and three echoes give x
            ' offsets of 5, 10 and 15.
            For i = 1 To ecnt
                curdx += esx : curdy += esy : curdz += esz
                r = LimitPercent(r + ered) : g = LimitPercent(g + egreen) : b = LimitPercent(b + eblue)
                r2 = LimitPercent(r2 + ered) : g2 = LimitPercent(g2 + egreen) : b2 = LimitPercent(b2 + eblue)
                r3 = LimitPercent(r3 + ered) : g3 = LimitPercent(g3 + egreen) : b3 = LimitPercent(b3 + eblue)
                curddx(i) = curdx : curddy(i) = curdy : curddz(i) = curdz
                curdred(i) = r : curdgreen(i) = g : curdblue(i) = b
                curdred2(i) = r2 : curdgreen2(i) = g2 : curdblue2(i) = b2
                curdred3(i) = r3 : curdgreen3(i) = g3 : curdblue3(i) = b3
            Next
            ' A For counter ends one past its last value, so this gives ecnt again, or 0 when the
            ' loop never ran.
            ecnt = i - 1
            ' The centre and size of the figure's bounding box are taken once, before any echo is
            ' drawn; they drive the size factors and the recentring offset.
            ecx = (MinX() + MaxX()) / 2 : ecy = (MinY() + MaxY()) / 2
            lw_mx = MaxX() - MinX() : lw_my = MaxY() - MinY()
            ' A positive en draws echoes from nearest to farthest, so farther copies are painted
            ' over nearer ones; a negative en runs the same body backwards, so the nearest copy
            ' ends up on top.
            If en > 0 Then
                For i = 1 To ecnt
                    ' Percentages return to 0..255 by multiplying by 2.55 and truncating with Int;
                    ' for example, 50 becomes Int(127.5) = 127.
                    m_FillColor = RGB(CInt(Int(2.55 * curdred(i))), CInt(Int(2.55 * curdgreen(i))), CInt(Int(2.55 * curdblue(i))))
                    m_TextColor = RGB(CInt(Int(2.55 * curdred3(i))), CInt(Int(2.55 * curdgreen3(i))), CInt(Int(2.55 * curdblue3(i))))
                    ' elInvisible hides the outline with PS_NULL. elIndependent gives the line its
                    ' own stepped colour, built from the original line colour. elFillColor makes
                    ' the outline match this echo's fill. Any other mode leaves line colour and
                    ' style as they are.
                    Select Case emode
                        Case EchoLineStyleConstants.elInvisible : m_LineStyle = PS.PS_NULL
                        Case EchoLineStyleConstants.elIndependent : m_LineColor = RGB(CInt(Int(2.55 * curdred2(i))), CInt(Int(2.55 * curdgreen2(i))), CInt(Int(2.55 * curdblue2(i))))
                        Case EchoLineStyleConstants.elFillColor : m_LineColor = m_FillColor
                    End Select
                    ' In percent mode the size delta is a percentage growth applied to both axes:
                    ' a delta of 20 gives (100 + 20) / 100 = 1.2. Otherwise the delta is absolute
                    ' and is added on each side, so each axis gets its own factor: width 50 with
                    ' delta 5 gives (50 + 10) / 50 = 1.2. A zero width or height keeps a factor of
                    ' 1, which avoids dividing by zero.
                    If eszmode = EchoSizeModeConstants.esBoundLimitsPercent Then
                        ey1 = (100 + curddz(i)) / 100 : ey2 = ey1
                    Else
                        If lw_mx <> 0 Then ey1 = (lw_mx + 2 * curddz(i)) / lw_mx Else ey1 = 1#
                        If lw_my <> 0 Then ey2 = (lw_my + 2 * curddz(i)) / lw_my Else ey2 = 1#
                    End If
                    ' The offset adds (1 - ey) * centre so that the echo grows about the
                    ' bounding-box centre rather than the origin. With ecx = 100 and ey1 = 1.2
                    ' this term is -20, so a centre scaled to 120 lands back on 100 before the
                    ' echo shift curddx(i) is added.
                    RenderPolyPolygon(phdc, lw, sc, ey1, ey2, (curddx(i) + (1 - ey1) * ecx), (curddy(i) + (1 - ey2) * ecy))
                Next
            Else
                ' This branch repeats the one above line for line, and only the iteration order
                ' differs, so a change to one body must also be made to the other.
                For i = ecnt To 1 Step -1
                    m_FillColor = RGB(CInt(Int(2.55 * curdred(i))), CInt(Int(2.55 * curdgreen(i))), CInt(Int(2.55 * curdblue(i))))
                    m_TextColor = RGB(CInt(Int(2.55 * curdred3(i))), CInt(Int(2.55 * curdgreen3(i))), CInt(Int(2.55 * curdblue3(i))))
                    Select Case emode
                        Case EchoLineStyleConstants.elInvisible : m_LineStyle = PS.PS_NULL
                        Case EchoLineStyleConstants.elIndependent : m_LineColor = RGB(CInt(Int(2.55 * curdred2(i))), CInt(Int(2.55 * curdgreen2(i))), CInt(Int(2.55 * curdblue2(i))))
                        Case EchoLineStyleConstants.elFillColor : m_LineColor = m_FillColor
                    End Select
                    If eszmode = EchoSizeModeConstants.esBoundLimitsPercent Then
                        ey1 = (100 + curddz(i)) / 100 : ey2 = ey1
                    Else
                        If lw_mx <> 0 Then ey1 = (lw_mx + 2 * curddz(i)) / lw_mx Else ey1 = 1#
                        If lw_my <> 0 Then ey2 = (lw_my + 2 * curddz(i)) / lw_my Else ey2 = 1#
                    End If
                    RenderPolyPolygon(phdc, lw, sc, ey1, ey2, (curddx(i) + (1 - ey1) * ecx), (curddy(i) + (1 - ey2) * ecy))
                Next
            End If
            ' Puts back the saved fields, including m_LineStyle, which elInvisible set to PS_NULL.
            m_FillColor = bckm
            m_LineColor = bclm
            m_TextColor = bctm
            m_LineStyle = oStyle
        End If
    End Sub
    ''' <summary>
    ''' Returns the stored m_Area value without recomputing it.
    ''' </summary>
    Public Function Area() As Single
        Area = m_Area
    End Function
    ''' <summary>
    ''' Draws one arrow end whose tip is at (X1, Y1). Nothing is drawn when ArrowLength is not
    ''' positive or the figure is a data source. bs scales ArrowLineWidth up by sc, while lw2 = lw /
    ''' sc brings the line width into the same units as the coordinates.
    ''' </summary>
    Private Sub DrawArrow(ByRef phdc As Int32, Style As Int32, X1 As Single, Y1 As Single, X2 As Single, Y2 As Single, lw As Single, sc As Single)
        If ArrowLength <= 0 OrElse FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        Dim p(,) As Single, fx(4) As Byte, a As Single, aa As Single, bs As Single, lw2 As Single, bmout As Int32, ph As Single, pw As Single
        ReDim p(1, 4)
        ' Atan2 gives the direction from the tip toward the other end, so barbs at a ± aa lie back
        ' along the line; subtracting ArrowRotation, converted from degrees, turns the whole
        ' marker.
        a = Atan2(Y2 - Y1, X2 - X1) - (ArrowRotation * (Pi / 180))
        aa = ArrowAngle * (Pi / 180)
        ' This is the outline width for the closed markers, scaled by sc and never below 1.
        bs = ArrowLineWidth * sc : If bs <= 1 Then bs = 1
        ' A solid pen is forced so that dashed figures still get solid markers; the original style
        ' is kept in bmout and restored at the end of the method.
        bmout = m_LineStyle : m_LineStyle = PS.PS_SOLID
        lw2 = lw / sc
        Select Case Style
            Case ArrowStyleConstants.ARROW_LINE
                ' An open V: two barbs of length ArrowLength at a + aa and a - aa, joined through
                ' the tip.
                p(0, 0) = X1 + ArrowLength * Cos(a + aa)
                p(1, 0) = Y1 + ArrowLength * Sin(a + aa)
                p(0, 1) = X1
                p(1, 1) = Y1
                p(0, 2) = X1 + ArrowLength * Cos(a - aa)
                p(1, 2) = Y1 + ArrowLength * Sin(a - aa)
                PolylineEx(phdc, p, fx, 0, 3, lw, sc)
            Case ArrowStyleConstants.ARROW_SEMILINE_A
                ' When the figure is FIG_LINE and its saved style is 0, the half arrow is a
                ' three-point polyline whose first point lies on the shaft at ArrowLength *
                ' Cos(aa) from the tip, level with the barb's end. For example, ArrowLength 10 and
                ' a 30° angle put it 8.66 along the shaft. Otherwise only the segment from tip to
                ' barb is drawn.
                If FigType = FigTypeConstants.FIG_LINE And bmout = 0 Then
                    p(0, 0) = X1 + ArrowLength * Cos(a) * Cos(aa)
                    p(1, 0) = Y1 + ArrowLength * Sin(a) * Cos(aa)
                    p(0, 1) = X1
                    p(1, 1) = Y1
                    p(0, 2) = X1 + ArrowLength * Cos(a - aa)
                    p(1, 2) = Y1 + ArrowLength * Sin(a - aa)
                    PolylineEx(phdc, p, fx, 0, 3, lw, sc)
                Else
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a - aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a - aa)
                    PolylineEx(phdc, p, fx, 0, 2, lw, sc)
                End If
            Case ArrowStyleConstants.ARROW_SEMILINE_B
                ' Mirror of ARROW_SEMILINE_A with the barb at a + aa. The points are assigned in a
                ' different line order but end in the same sequence: shaft point, tip, barb.
                If FigType = FigTypeConstants.FIG_LINE And bmout = 0 Then
                    p(0, 2) = X1 + ArrowLength * Cos(a + aa)
                    p(1, 2) = Y1 + ArrowLength * Sin(a + aa)
                    p(0, 1) = X1
                    p(1, 1) = Y1
                    p(0, 0) = X1 + ArrowLength * Cos(a) * Cos(aa)
                    p(1, 0) = Y1 + ArrowLength * Sin(a) * Cos(aa)
                    PolylineEx(phdc, p, fx, 0, 3, lw, sc)
                Else
                    p(0, 1) = X1 + ArrowLength * Cos(a + aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a + aa)
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    PolylineEx(phdc, p, fx, 0, 2, lw, sc)
                End If
            Case ArrowStyleConstants.ARROW_TRIANGLE, ArrowStyleConstants.ARROW_TRIANGLE2
                ' Thin lines and the style without the 2 use a plain triangle whose apex is on the
                ' tip. For the 2 style with lw > 1 the triangle is enlarged so that a wide line
                ' fits inside it: the apex moves past the tip by pw and the sides grow to ph.
                If (lw <= 1) Or (Style = ArrowStyleConstants.ARROW_TRIANGLE) Then
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a + aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a + aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a - aa)
                    p(1, 2) = Y1 + ArrowLength * Sin(a - aa)
                Else
                    ' pw = (lw2 / 2) / |Sin(aa)|, with the reciprocal capped at 100 so that
                    ' near-zero angles stay bounded. ph = ArrowLength + lw2 * (1 + Sin(aa)) /
                    ' (Cos(aa) * Sin(aa)) / 2. With aa = 30°, lw2 = 4 and ArrowLength = 10, pw = 4
                    ' and the extra term is 4 * 1.5 / 0.433 / 2 ≈ 6.93, so ph ≈ 16.93.
                    pw = Abs(Sin(aa))
                    If pw = 0 Then pw = 100 Else pw = 1 / pw : If pw > 100 Then pw = 100
                    pw = lw2 * pw / 2
                    ph = Cos(aa) * Sin(aa)
                    ' When Cos(aa) * Sin(aa) is 0, at an angle of 0 or 90°, ph becomes ArrowLength
                    ' + 100 to avoid dividing by zero.
                    If ph = 0 Then ph = ArrowLength + 100 Else ph = ArrowLength + lw2 * (1 + Sin(aa)) / ph / 2
                    ' Subtracting along a moves the apex outward, away from the shaft and beyond
                    ' the real tip.
                    p(0, 0) = X1 - pw * Cos(a) : p(1, 0) = Y1 - pw * Sin(a)
                    p(0, 1) = p(0, 0) + ph * Cos(a + aa) : p(1, 1) = p(1, 0) + ph * Sin(a + aa)
                    p(0, 2) = p(0, 0) + ph * Cos(a - aa) : p(1, 2) = p(1, 0) + ph * Sin(a - aa)
                End If
                ' PolygonEx gets the outline width bs, not the figure's line width lw.
                PolygonEx(phdc, p, fx, 3, bs, sc)
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_A, ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
                ' A half triangle made of the tip, the shaft point at ArrowLength * Cos(aa) and
                ' the barb at a - aa. The wide variant uses the same pw and ph enlargement as the
                ' full triangle.
                If (lw <= 1) Or (Style = ArrowStyleConstants.ARROW_SEMITRIANGLE_A) Then
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a) * Cos(aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a) * Cos(aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a - aa)
                    p(1, 2) = Y1 + ArrowLength * Sin(a - aa)
                Else
                    pw = Abs(Sin(aa))
                    If pw = 0 Then pw = 100 Else pw = 1 / pw : If pw > 100 Then pw = 100
                    pw = lw2 * pw / 2
                    ph = Cos(aa) * Sin(aa)
                    If ph = 0 Then ph = ArrowLength + 100 Else ph = ArrowLength + lw2 * (1 + Sin(aa)) / ph / 2
                    p(0, 0) = X1 - pw * Cos(a) : p(1, 0) = Y1 - pw * Sin(a)
                    p(0, 1) = p(0, 0) + ph * Cos(a) * Cos(aa) : p(1, 1) = p(1, 0) + ph * Sin(a) * Cos(aa)
                    p(0, 2) = p(0, 0) + ph * Cos(a - aa) : p(1, 2) = p(1, 0) + ph * Sin(a - aa)
                End If
                PolygonEx(phdc, p, fx, 3, bs, sc)
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_B, ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                ' Mirror of the A half triangle, with the barb at a + aa.
                If (lw <= 1) Or (Style = ArrowStyleConstants.ARROW_SEMITRIANGLE_B) Then
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a + aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a + aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a) * Cos(aa)
                    p(1, 2) = Y1 + ArrowLength * Sin(a) * Cos(aa)
                Else
                    pw = Abs(Sin(aa))
                    If pw = 0 Then pw = 100 Else pw = 1 / pw : If pw > 100 Then pw = 100
                    pw = lw2 * pw / 2
                    ph = Cos(aa) * Sin(aa)
                    If ph = 0 Then ph = ArrowLength + 100 Else ph = ArrowLength + lw2 * (1 + Sin(aa)) / ph / 2
                    p(0, 0) = X1 - pw * Cos(a) : p(1, 0) = Y1 - pw * Sin(a)
                    p(0, 1) = p(0, 0) + ph * Cos(a + aa) : p(1, 1) = p(1, 0) + ph * Sin(a + aa)
                    p(0, 2) = p(0, 0) + ph * Cos(a) * Cos(aa) : p(1, 2) = p(1, 0) + ph * Sin(a) * Cos(aa)
                End If
                PolygonEx(phdc, p, fx, 3, bs, sc)
            Case ArrowStyleConstants.ARROW_SHARP, ArrowStyleConstants.ARROW_SHARP2
                ' A four-point arrow with a notch: the third vertex sits on the shaft at half
                ' ArrowLength, so the back edge is cut in toward the tip. The wide variant moves
                ' only the apex and the barbs, and the notch stays where it is for thin lines.
                If (lw <= 1) Or (Style = ArrowStyleConstants.ARROW_SHARP) Then 'если ширина линии = 1, то НЕ рисуем широкий наконечник
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a + aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a + aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a) / 2
                    p(1, 2) = Y1 + ArrowLength * Sin(a) / 2
                    p(0, 3) = X1 + ArrowLength * Cos(a - aa)
                    p(1, 3) = Y1 + ArrowLength * Sin(a - aa)
                Else 'если ширина линии > 1, то рисуем широкий наконечник
                    pw = Abs(Sin(aa))
                    If pw = 0 Then pw = 100 Else pw = 1 / pw : If pw > 100 Then pw = 100
                    pw = lw2 * pw / 2
                    ph = Cos(aa) * Sin(aa)
                    If ph = 0 Then ph = ArrowLength + 100 Else ph = ArrowLength + lw2 * (1 + Sin(aa)) / ph / 2
                    p(0, 0) = X1 - pw * Cos(a) : p(1, 0) = Y1 - pw * Sin(a)
                    p(0, 1) = p(0, 0) + ph * Cos(a + aa) : p(1, 1) = p(1, 0) + ph * Sin(a + aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a) / 2 : p(1, 2) = Y1 + ArrowLength * Sin(a) / 2
                    p(0, 3) = p(0, 0) + ph * Cos(a - aa) : p(1, 3) = p(1, 0) + ph * Sin(a - aa)
                End If
                PolygonEx(phdc, p, fx, 4, bs, sc)
            Case ArrowStyleConstants.ARROW_SEMISHARP_A, ArrowStyleConstants.ARROW_SEMISHARP_A2
                ' Half of the notched arrow: tip, notch, then the barb at a - aa.
                If (lw <= 1) Or (Style = ArrowStyleConstants.ARROW_SEMISHARP_A) Then 'если ширина линии = 1, то НЕ рисуем широкий наконечник
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a) / 2
                    p(1, 1) = Y1 + ArrowLength * Sin(a) / 2
                    p(0, 2) = X1 + ArrowLength * Cos(a - aa)
                    p(1, 2) = Y1 + ArrowLength * Sin(a - aa)
                Else 'если ширина линии > 1, то рисуем широкий наконечник
                    pw = Abs(Sin(aa))
                    If pw = 0 Then pw = 100 Else pw = 1 / pw : If pw > 100 Then pw = 100
                    pw = lw2 * pw / 2
                    ph = Cos(aa) * Sin(aa)
                    If ph = 0 Then ph = ArrowLength + 100 Else ph = ArrowLength + lw2 * (1 + Sin(aa)) / ph / 2
                    p(0, 0) = X1 - pw * Cos(a) : p(1, 0) = Y1 - pw * Sin(a)
                    p(0, 1) = X1 + ArrowLength * Cos(a) / 2 : p(1, 1) = Y1 + ArrowLength * Sin(a) / 2
                    p(0, 2) = p(0, 0) + ph * Cos(a - aa) : p(1, 2) = p(1, 0) + ph * Sin(a - aa)
                End If
                PolygonEx(phdc, p, fx, 3, bs, sc)
            Case ArrowStyleConstants.ARROW_SEMISHARP_B, ArrowStyleConstants.ARROW_SEMISHARP_B2
                ' Mirror of the A variant, with the barb at a + aa and the notch as the last
                ' vertex.
                If (lw <= 1) Or (Style = ArrowStyleConstants.ARROW_SEMISHARP_B) Then
                    p(0, 0) = X1
                    p(1, 0) = Y1
                    p(0, 1) = X1 + ArrowLength * Cos(a + aa)
                    p(1, 1) = Y1 + ArrowLength * Sin(a + aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a) / 2
                    p(1, 2) = Y1 + ArrowLength * Sin(a) / 2
                Else
                    pw = Abs(Sin(aa))
                    If pw = 0 Then pw = 100 Else pw = 1 / pw : If pw > 100 Then pw = 100
                    pw = lw2 * pw / 2
                    ph = Cos(aa) * Sin(aa)
                    If ph = 0 Then ph = ArrowLength + 100 Else ph = ArrowLength + lw2 * (1 + Sin(aa)) / ph / 2
                    p(0, 0) = X1 - pw * Cos(a) : p(1, 0) = Y1 - pw * Sin(a)
                    p(0, 1) = p(0, 0) + ph * Cos(a + aa) : p(1, 1) = p(1, 0) + ph * Sin(a + aa)
                    p(0, 2) = X1 + ArrowLength * Cos(a) / 2 : p(1, 2) = Y1 + ArrowLength * Sin(a) / 2
                End If
                PolygonEx(phdc, p, fx, 3, bs, sc)
            Case ArrowStyleConstants.ARROW_CIRCLE, ArrowStyleConstants.ARROW_CIRCLE2
                ' Here a is reused as the circle's radius, since the angle is not needed for a
                ' circle. The radius is ArrowLength / 4, plus half of lw2 for the 2 style when lw2
                ' > 1; for example, ArrowLength 12 gives a radius of 3. This test uses lw2, while
                ' the polygon styles test lw.
                If (lw2 <= 1) Or (Style = ArrowStyleConstants.ARROW_CIRCLE) Then
                    a = ArrowLength / 4
                Else
                    a = ArrowLength / 4 + lw2 / 2
                End If
                ' The bounding box is centred on the tip and shifted by RenderOffsetX and
                ' RenderOffsetY; after multiplying by sc, Sng2Int turns each value into an
                ' integer. Width and height are both the diameter, 2 * a * sc.
                DrawEllipse(phdc, bs, Sng2Int(sc * (RenderOffsetX + X1 - a)), Sng2Int(sc * (RenderOffsetY + Y1 - a)), Sng2Int(sc * 2 * a), Sng2Int(sc * 2 * a))
            Case ArrowStyleConstants.ARROW_SMALLCIRCLE, ArrowStyleConstants.ARROW_SMALLCIRCLE2
                ' Same as ARROW_CIRCLE but with radius ArrowLength / 3.
                If (lw2 <= 1) Or (Style = ArrowStyleConstants.ARROW_SMALLCIRCLE) Then
                    a = ArrowLength / 3
                Else
                    a = ArrowLength / 3 + lw2 / 2
                End If
                DrawEllipse(phdc, bs, Sng2Int(sc * (RenderOffsetX + X1 - a)), Sng2Int(sc * (RenderOffsetY + Y1 - a)), Sng2Int(sc * 2 * a), Sng2Int(sc * 2 * a))
            Case ArrowStyleConstants.ARROW_RMBS, ArrowStyleConstants.ARROW_RMBS2
                ' A diamond centred on the tip whose half-diagonal is ph. Its four vertices are at
                ' a, a + 90°, a + 180° and a + 270°, so one corner points along the shaft. PI and
                ' Pi are the same System.Math constant.
                If (lw2 <= 1) Or (Style = ArrowStyleConstants.ARROW_RMBS) Then
                    ph = ArrowLength / 3
                Else
                    ph = ArrowLength / 3 + lw2 / 2
                End If
                p(0, 0) = X1 + ph * Cos(a)
                p(1, 0) = Y1 + ph * Sin(a)
                p(0, 1) = X1 + ph * Cos(a + PI / 2)
                p(1, 1) = Y1 + ph * Sin(a + PI / 2)
                p(0, 2) = X1 + ph * Cos(a + PI)
                p(1, 2) = Y1 + ph * Sin(a + PI)
                p(0, 3) = X1 + ph * Cos(a + 3 * PI / 2)
                p(1, 3) = Y1 + ph * Sin(a + 3 * PI / 2)
                PolygonEx(phdc, p, fx, 4, bs, sc)
            Case ArrowStyleConstants.ARROW_SMALLRMBS, ArrowStyleConstants.ARROW_SMALLRMBS2
                ' The same diamond with half-diagonal ArrowLength / 4.
                If (lw2 <= 1) Or (Style = ArrowStyleConstants.ARROW_SMALLRMBS) Then
                    ph = ArrowLength / 4
                Else
                    ph = ArrowLength / 4 + lw2 / 2
                End If
                p(0, 0) = X1 + ph * Cos(a)
                p(1, 0) = Y1 + ph * Sin(a)
                p(0, 1) = X1 + ph * Cos(a + PI / 2)
                p(1, 1) = Y1 + ph * Sin(a + PI / 2)
                p(0, 2) = X1 + ph * Cos(a + PI)
                p(1, 2) = Y1 + ph * Sin(a + PI)
                p(0, 3) = X1 + ph * Cos(a + 3 * PI / 2)
                p(1, 3) = Y1 + ph * Sin(a + 3 * PI / 2)
                PolygonEx(phdc, p, fx, 4, bs, sc)
            Case ArrowStyleConstants.ARROW_STOP
                ' A bar across the shaft, centred on the tip, with total length ArrowLength, drawn
                ' with the line width lw.
                p(0, 0) = X1 + 0.5 * ArrowLength * Cos(a + PI / 2)
                p(1, 0) = Y1 + 0.5 * ArrowLength * Sin(a + PI / 2)
                p(0, 1) = X1 + 0.5 * ArrowLength * Cos(a - PI / 2)
                p(1, 1) = Y1 + 0.5 * ArrowLength * Sin(a - PI / 2)
                PolylineEx(phdc, p, fx, 0, 2, lw, sc)
            Case ArrowStyleConstants.ARROW_SEMISTOP_A
                ' Only the half of the bar on the a - 90° side, running from the tip outward.
                p(0, 0) = X1
                p(1, 0) = Y1
                p(0, 1) = X1 + 0.5 * ArrowLength * Cos(a - PI / 2)
                p(1, 1) = Y1 + 0.5 * ArrowLength * Sin(a - PI / 2)
                PolylineEx(phdc, p, fx, 0, 2, lw, sc)
            Case ArrowStyleConstants.ARROW_SEMISTOP_B
                ' The other half of the bar, on the a + 90° side.
                p(0, 0) = X1
                p(1, 0) = Y1
                p(0, 1) = X1 + 0.5 * ArrowLength * Cos(a + PI / 2)
                p(1, 1) = Y1 + 0.5 * ArrowLength * Sin(a + PI / 2)
                PolylineEx(phdc, p, fx, 0, 2, lw, sc)
        End Select
        ' Restores the style saved at the start; no path returns early after the style change, so
        ' every path reaches this line.
        m_LineStyle = bmout
    End Sub
    ''' <summary>
    ''' Returns the mirror image of a one-sided style by swapping each A variant with its B
    ''' counterpart of the same kind. In DrawArrow, A variants put their single barb at a - aa and B
    ''' variants at a + aa. Styles without a counterpart, including every symmetric one, come back
    ''' unchanged.
    ''' </summary>
    Private Function ArrowFlip(ByVal a As ArrowStyleConstants) As ArrowStyleConstants
        Select Case a
            Case ArrowStyleConstants.ARROW_SEMILINE_A
                ArrowFlip = ArrowStyleConstants.ARROW_SEMILINE_B
            Case ArrowStyleConstants.ARROW_SEMILINE_B
                ArrowFlip = ArrowStyleConstants.ARROW_SEMILINE_A
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_A
                ArrowFlip = ArrowStyleConstants.ARROW_SEMITRIANGLE_B
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_B
                ArrowFlip = ArrowStyleConstants.ARROW_SEMITRIANGLE_A
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
                ArrowFlip = ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                ArrowFlip = ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
            Case ArrowStyleConstants.ARROW_SEMISHARP_A
                ArrowFlip = ArrowStyleConstants.ARROW_SEMISHARP_B
            Case ArrowStyleConstants.ARROW_SEMISHARP_B
                ArrowFlip = ArrowStyleConstants.ARROW_SEMISHARP_A
            Case ArrowStyleConstants.ARROW_SEMISHARP_A2
                ArrowFlip = ArrowStyleConstants.ARROW_SEMISHARP_B2
            Case ArrowStyleConstants.ARROW_SEMISHARP_B2
                ArrowFlip = ArrowStyleConstants.ARROW_SEMISHARP_A2
            Case ArrowStyleConstants.ARROW_SEMISTOP_A
                ArrowFlip = ArrowStyleConstants.ARROW_SEMISTOP_B
            Case ArrowStyleConstants.ARROW_SEMISTOP_B
                ArrowFlip = ArrowStyleConstants.ARROW_SEMISTOP_A
            Case Else
                ArrowFlip = a
        End Select
    End Function
End Class
