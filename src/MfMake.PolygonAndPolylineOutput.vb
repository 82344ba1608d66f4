' Draws polygons and open polylines onto a device context handle, either through handle-based GDI
' calls or through a System.Drawing Graphics wrapped around the same handle, and repeats each
' shape into slide shapes and EPS text when those outputs are active. PolygonEx is the main entry
' point. It either appends the vertices to the shared poly-polygon buffers and returns, or it
' scales and offsets them, computes the area into m_Area, and draws the shadow, fill and outline
' in an order set by the line and fill styles. Pattern fills go through a clip region and
' DrawFill, and non-solid outlines are handed to PolylineEx. The Polyline overloads and
' PolylineTerm turn point-major arrays into Graphics.DrawLines calls, or fall back to the
' handle-based Polyline when no pen is given; i_EPSLine writes one EPS path token per vertex.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32

Partial Friend Class MfMake

    '作図するための各種オブジェクト定義
    'UPGRADE_NOTE: オブジェクト Invisible の宣言をアップグレードしました。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。

    'ポリゴン描画の多角形消去関数API

    Private Function PolygonEx _
                    (ByRef phdc As Integer, _
                     ByRef pts(,) As Single, _
                     ByRef ptp() As Byte, _
                     ByVal n As Integer, _
                     ByVal lw As Single, _
                     ByVal sc As Single _
                       ) As Integer
        Dim PolyFill As Integer
        Dim i As Integer
        Dim LineStyle, FillStyle As Short
        Dim PolyPolygon, hRgn As Integer
        Dim lpPen, oldPen, lpBrush, oldBrush As Integer

        ' Integer device-unit copy of the vertices, laid out point-major (pt(i,0)=x, pt(i,1)=y) so
        ' that each x,y pair sits side by side in memory and pt(0,0) can be handed over as the
        ' start of the sequence.
        Dim pt(,) As Integer
        ' Accumulated with the shoelace cross products in source units, before scale and offset
        ' are applied.
        Dim Area As Single

        ' Float copy of the same scaled vertices for the Graphics path, which avoids the flooring
        ' applied to pt.
        Dim gPointF As PointF()

        Dim gu As Single, gv As Single

        ' With zero or one vertex nothing is drawn or recorded, m_Area keeps its previous value,
        ' and 1 is still returned as success.
        If n <= 1 Then
            PolygonEx = 1
            Exit Function
        End If

        '開始
        If pubForPolyPolygon Then
            'ポリポリゴンの頂点数と格納位置
            If (numPolyPolygon Mod 10) = 0 Then
                ' The count array grows in blocks of ten: when numPolyPolygon is 0, 10, 20 and so
                ' on, the upper bound becomes numPolyPolygon+9, e.g. 10 gives bound 19, which is
                ' room for ten more ring counts.
                ReDim Preserve nptPolyPolygon(numPolyPolygon + 9)
            End If
            ' Stores this ring's vertex count. ntpPolyPolygon is the running total of stored
            ' vertices and serves as this ring's start offset in ptsPolyPolygon.
            nptPolyPolygon(numPolyPolygon) = n
            ' Vertices are stored here with x/y as the first index, because ReDim Preserve can
            ' only change the last dimension. The bound PolyPolygon+n leaves one spare slot: a
            ' first ring of 4 fills 0..3 with bound 4, and a following ring of 3 fills 4..6 with
            ' bound 7.
            PolyPolygon = ntpPolyPolygon
            'ポリポリゴン頂点保存用配列確保
            ReDim Preserve ptsPolyPolygon(1, PolyPolygon + n)
            'ポリポリゴン頂点保存
            For i = 0 To n - 1
                ptsPolyPolygon(0, PolyPolygon + i) = pts(0, i)
                ptsPolyPolygon(1, PolyPolygon + i) = pts(1, i)
            Next i
            '保存終了
            ntpPolyPolygon = PolyPolygon + n
            numPolyPolygon += 1
            ' In collecting mode the vertices are only buffered for a later combined draw, so
            ' scaling, area and all drawing are skipped.
            PolygonEx = 1
            Exit Function
        End If

        ' Both arrays hold exactly n points, indexed 0..n-1.
        ReDim pt(n - 1, 1)
        ReDim gPointF(n - 1)

        '面積を求める準備
        For i = 0 To n - 2
            ' Device coordinate = sc*(source+RenderOffset); e.g. sc=2, x=10 and RenderOffsetX=5
            ' give 30.
            gu = sc * (pts(0, i) + RenderOffsetX)
            gv = sc * (pts(1, i) + RenderOffsetY)
            gPointF(i).X = gu
            gPointF(i).Y = gv

            ' Int floors toward negative infinity before the conversion, so 2.7 becomes 2 and -0.5
            ' becomes -1.
            pt(i, 0) = CInt2(Int(gu))
            pt(i, 1) = CInt2(Int(gv))
            Area += pts(0, i) * pts(1, i + 1) - pts(1, i) * pts(0, i + 1)
        Next i
        ' Abs makes clockwise and counterclockwise vertex orders give the same positive area.
        Area = 0.5 * Math.Abs(Area)

        gu = sc * (pts(0, n - 1) + RenderOffsetX)
        gv = sc * (pts(1, n - 1) + RenderOffsetY)
        gPointF(n - 1).X = gu
        gPointF(n - 1).Y = gv

        pt(n - 1, 0) = CInt2(Int(gu))
        pt(n - 1, 1) = CInt2(Int(gv))

        LineStyle = CShort(Me.LineStyle)
        FillStyle = CShort(Me.FillStyle)

        ' With an invisible line and a transparent fill there is nothing to paint; only the area
        ' is published, and the drop shadow steps are skipped as well.
        If LineStyle = LineStyleConstants.Invisible AndAlso FillStyle = FillStyleConstants.FSTransparent Then
            m_Area = Area
            PolygonEx = 1
            Exit Function
        End If

        'ドロップ シャドウ
        If Me.DropShadowMode > 0 Then
            If Me.FillStyle <> FillStyleConstants.FSTransparent Then
                DropShadowPolygonBorder _
                        (phdc, _
                         pt, _
                         n, _
                         sc, _
                         lw, _
                         Me.DropShadowMode, _
                         Me.DropShadowWidth, _
                         Me.DropShadowColor, _
                         Me.DropShadowDistance, _
                         Me.DropShadowAngle, _
                         True, _
                         CType(Me.PolyFillMode, PolyFillConstants) _
                        )
            ElseIf Me.LineStyle <> LineStyleConstants.Invisible Then
                DropShadowPolygonBorder _
                        (phdc, _
                         pt, _
                         n, _
                         sc, _
                         lw, _
                         Me.DropShadowMode, _
                         Me.DropShadowWidth, _
                         Me.DropShadowColor, _
                         Me.DropShadowDistance, _
                         Me.DropShadowAngle, _
                         False, _
                         PolyFillConstants.PFM_WINDING _
                        )
            End If
        End If

        'グループ化中ドロップ シャドウ
        If hRgnDropShadowGroup = 0 Then
            If outPPT Then
                Dim PPTPolyline As Object
                Dim ptPPT(,) As Single

                ' One extra row repeats the first vertex at the end, so the slide polyline closes
                ' into a polygon. These coordinates stay unfloored floats.
                ReDim ptPPT(n, 1)
                For i = 0 To n - 1
                    ptPPT(i, 0) = sc * (pts(0, i) + RenderOffsetX)
                    ptPPT(i, 1) = sc * (pts(1, i) + RenderOffsetY)
                Next i
                ptPPT(n, 0) = ptPPT(0, 0)
                ptPPT(n, 1) = ptPPT(0, 1)

                PPTPolyline = outPPTSlide.Shapes.AddPolyline(ptPPT)
                SetPPTLineStyle(PPTPolyline, lw, LineStyle, LineColor, BkColor, LinePitch)
                SetPPTFillStyle(PPTPolyline, FillStyle, FillColor, BkColor, BkMode, FillWidth, FillAlpha)
            End If

            ' The first branch covers outlines the pen can draw in one call: solid, inside-solid
            ' or invisible styles, or any style when pubSWDottedLine is off. Other line styles
            ' fall to the later branches, which hand the outline to PolylineEx.
            If Not pubSWDottedLine OrElse LineStyle = LineStyleConstants.Solid _
                        OrElse LineStyle = LineStyleConstants.InsideSolid _
                        OrElse LineStyle = LineStyleConstants.Invisible Then
                ' Brush fills cover solid or transparent styles, or any style when pubSWFillStyle
                ' is off; other fill styles take the Else branch, which builds a clip region and
                ' pattern fill.
                If Not pubSWFillStyle OrElse FillStyle = FillStyleConstants.FSSolid _
                                OrElse FillStyle = FillStyleConstants.FSTransparent Then
                    If LineStyle <> LineStyleConstants.Invisible OrElse FillStyle <> FillStyleConstants.FSTransparent Then
                        'ポリゴン描画先と描画先が一致している場合イメージ
                        If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                            'ポリゴン多角形消去関数の設定:奇数偶数規則（ALTERNATE）
                            PolyFill = SetPolyFillMode(phdc, PolyFillMode)
                            ' The fill mode is switched before the draw and restored after it, and
                            ' each selected pen and brush is later restored with RestoreObjects,
                            ' so the device context is left with its previous objects.
                            SetBkMode(phdc, BkMode)
                            SetBkColor(phdc, BkColor)
                            '前景色描画
                            lpPen = SelectPen(phdc, lw, LineStyle, LineColor, oldPen)
                            lpBrush = SelectBrush(phdc, FillStyle, FillColor, oldBrush)
                            ' The GDI result is kept here, but the final assignment at the end of
                            ' the function sets PolygonEx to 1 on every path that reaches it.
                            PolygonEx = Polygon(phdc, pt(0, 0), n)
                            RestoreObjects(phdc, oldPen, lpPen)
                            RestoreObjects(phdc, oldBrush, lpBrush)
                            'ポリゴン多角形消去関数の解除
                            SetPolyFillMode(phdc, PolyFill)
                        Else
                            'System.Drawing.Graphicsオブジェクトの作成
                            Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                                '品質を最高にする
                                g.SmoothingMode = SmoothingMode.HighQuality
                                ' Fill is painted before the outline so that the border is drawn
                                ' on top.
                                If FillStyle <> FillStyleConstants.FSTransparent Then
                                    '前景色描画
                                    Dim gBrush As System.Drawing.Brush
                                    If FillStyle = FillStyleConstants.FSSolid Then
                                        gBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(FillColor))
                                    Else
                                        ' The hatch pattern index is FillStyle minus 2, e.g.
                                        ' FillStyle 2 gives HatchStyle.Horizontal (0) and 3 gives
                                        ' Vertical (1); BkColor fills the gaps between the hatch
                                        ' lines.
                                        gBrush = New System.Drawing.Drawing2D.HatchBrush _
                                                    (CType(FillStyle - 2, System.Drawing.Drawing2D.HatchStyle), _
                                                     ColorTranslator.FromOle(FillColor), _
                                                     ColorTranslator.FromOle(BkColor))
                                    End If
                                    'ポリゴンを描く
                                    If PolyFillMode = PolyFillConstants.PFM_ALTERNATE Then
                                        ' Only PFM_ALTERNATE maps to the even-odd rule; any other
                                        ' PolyFillMode value uses winding.
                                        g.FillPolygon(gBrush, gPointF, FillMode.Alternate)
                                    Else
                                        g.FillPolygon(gBrush, gPointF, FillMode.Winding)
                                    End If
                                    gBrush.Dispose()
                                End If
                                If LineStyle <> LineStyleConstants.Invisible Then
                                    'ペンの作成
                                    Dim gPen As System.Drawing.Pen
                                    ' Alpha is 255 minus LineAlphaInverse, so 0 means opaque and
                                    ' e.g. 64 gives alpha 191.
                                    If LineAlphaInverse > 0 Then
                                        gPen = New System.Drawing.Pen(Color.FromArgb(255 - LineAlphaInverse, ColorTranslator.FromOle(LineColor)), lw)
                                    Else
                                        gPen = New System.Drawing.Pen(ColorTranslator.FromOle(LineColor), lw)
                                    End If
                                    ' After the geometric pen setup, inside-solid keeps the
                                    ' default solid dash and insets the stroke so it stays inside
                                    ' the outline. Every other style number is used directly as a
                                    ' DashStyle value (0 Solid, 1 Dash, 2 Dot, and so on).
                                    SetGeometricPen(gPen)
                                    If LineStyle = LineStyleConstants.InsideSolid Then
                                        gPen.Alignment = PenAlignment.Inset
                                    Else
                                        gPen.DashStyle = LineStyle
                                    End If
                                    '外枠を描く
                                    g.DrawPolygon(gPen, gPointF)
                                    gPen.Dispose()
                                End If
                            End Using
                            PolygonEx = 1
                        End If
                        ' EPS receives the same floored integer vertices and the same fill and
                        ' line settings as the screen drawing.
                        If fidEPS Then
                            EPSNewPath(pt, n)
                            EPSDrawFigure(FillStyle, FillColor, lw, LineStyle, LineColor)
                        End If
                    End If
                Else
                    ' Pattern fill: with an opaque background and a fill style below 8, the
                    ' polygon is first painted solid in BkColor with an invisible pen, so the
                    ' pattern is laid over the background color.
                    If BkMode = BkModeConstants.BKM_OPAQUE And FillStyle < 8 Then
                        If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                            'ポリゴン多角形消去関数の設定:奇数偶数規則（ALTERNATE）
                            PolyFill = SetPolyFillMode(phdc, PolyFillMode)
                            'グレー描画
                            lpPen = SelectPen(phdc, 1, LineStyleConstants.Invisible, 0, oldPen)
                            lpBrush = SelectBrush(phdc, FillStyleConstants.FSSolid, BkColor, oldBrush)
                            Polygon(phdc, pt(0, 0), n)
                            RestoreObjects(phdc, oldPen, lpPen)
                            RestoreObjects(phdc, oldBrush, lpBrush)
                            'ポリゴン多角形消去関数の解除
                            SetPolyFillMode(phdc, PolyFill)
                        Else
                            'System.Drawing.Graphicsオブジェクトの作成
                            Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                                '品質を最高にする
                                g.SmoothingMode = SmoothingMode.HighQuality
                                'グレー描画
                                Using gBrush As System.Drawing.Brush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(BkColor))
                                    If PolyFillMode = PolyFillConstants.PFM_ALTERNATE Then
                                        'ポリゴンを描く
                                        g.FillPolygon(gBrush, gPointF, FillMode.Alternate)
                                    Else
                                        'ポリゴンを描く
                                        g.FillPolygon(gBrush, gPointF, FillMode.Winding)
                                    End If
                                End Using
                            End Using
                        End If
                        ' The EPS background is painted with m_BkColor, a solid brush and no
                        ' outline, matching the screen step above.
                        If fidEPS Then
                            EPSNewPath(pt, n)
                            EPSDrawFigure(FillStyleConstants.FSSolid, m_BkColor, 1, LineStyleConstants.Invisible, ColorTranslator.ToOle(System.Drawing.Color.Black))
                        End If
                    End If
                    ' The EPS path is emitted and then clipped, so the later EPS pattern output
                    ' stays inside the polygon.
                    If fidEPS Then
                        EPSNewPath(pt, n)
                        PrintLine(fidEPS, "clip")
                    End If
                    '描画先と描画先が一致している場合イメージ
                    If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                        '塗りつぶし
                        hRgn = CreatePolygonRgn(pt(0, 0), n, PolyFillMode)
                        ' The pattern is limited to a region built from the same integer vertices
                        ' and fill rule; DrawFill also receives the scale sc.
                        DrawFill(phdc, hRgn, sc)
                    Else
                        'System.Drawing.Graphicsオブジェクトの作成
                        Dim g2 As Region = CreatePolygonRegion(gPointF, PolyFillMode)
                        ' When no region can be built, the Graphics path skips the pattern fill
                        ' and goes on to the outline.
                        If g2 IsNot Nothing Then
                            Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                                '品質を最高にする
                                g.SmoothingMode = SmoothingMode.HighQuality
                                DrawFill(g, g2, sc)
                            End Using
                        End If
                    End If
                    '線を描く
                    If LineStyle <> LineStyleConstants.Invisible Then
                        ' The outline is drawn after the pattern so that it stays visible over it.
                        If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                            '前景色描画
                            lpPen = SelectPen(phdc, lw, LineStyle, LineColor, oldPen)
                            ' A transparent brush makes this Polygon call stroke only, so the
                            ' pattern just drawn is not painted over.
                            lpBrush = SelectBrush(phdc, FillStyleConstants.FSTransparent, 0, oldBrush)
                            Polygon(phdc, pt(0, 0), n)
                            RestoreObjects(phdc, oldPen, lpPen)
                            RestoreObjects(phdc, oldBrush, lpBrush)
                        Else
                            'System.Drawing.Graphicsオブジェクトの作成
                            Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                                '品質を最高にする
                                g.SmoothingMode = SmoothingMode.HighQuality
                                'ペンの作成
                                Dim gPen As System.Drawing.Pen
                                If LineAlphaInverse > 0 Then
                                    gPen = New System.Drawing.Pen(Color.FromArgb(255 - LineAlphaInverse, ColorTranslator.FromOle(LineColor)), lw)
                                Else
                                    gPen = New System.Drawing.Pen(ColorTranslator.FromOle(LineColor), lw)
                                End If
                                SetGeometricPen(gPen)
                                If LineStyle = LineStyleConstants.InsideSolid Then
                                    gPen.Alignment = PenAlignment.Inset
                                Else
                                    gPen.DashStyle = LineStyle
                                End If
                                '外枠を描く
                                g.DrawPolygon(gPen, gPointF)
                                gPen.Dispose()
                            End Using
                        End If
                        If fidEPS Then
                            EPSNewPath(pt, n)
                            EPSDrawFigure(FillStyleConstants.FSTransparent, 0, lw, LineStyle, LineColor)
                        End If
                    End If
                    ' Success is reported for the pattern branch whatever the individual GDI calls
                    ' returned.
                    PolygonEx = 1
                End If
            ElseIf Not pubSWFillStyle OrElse FillStyle = FillStyleConstants.FSSolid _
                            OrElse FillStyle = FillStyleConstants.FSTransparent Then
                ' Dotted outline with a plain fill: the fill is drawn with an invisible pen here,
                ' and the outline is left to PolylineEx below.
                If FillStyle <> FillStyleConstants.FSTransparent Then
                    '描画先と描画先が一致している場合イメージ
                    If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                        'ポリゴン多角形消去関数の設定:奇数偶数規則（ALTERNATE）
                        PolyFill = SetPolyFillMode(phdc, PolyFillMode)
                        ' Background mode and color are set so that hatched GDI brushes paint
                        ' their gaps in BkColor.
                        SetBkMode(phdc, BkMode)
                        SetBkColor(phdc, BkColor)
                        '黒なし描画
                        lpPen = SelectPen(phdc, 1, LineStyleConstants.Invisible, ColorTranslator.ToOle(Color.Black), oldPen)
                        lpBrush = SelectBrush(phdc, FillStyle, FillColor, oldBrush)
                        Polygon(phdc, pt(0, 0), n)
                        RestoreObjects(phdc, oldPen, lpPen)
                        RestoreObjects(phdc, oldBrush, lpBrush)
                        'ポリゴン多角形消去関数の解除
                        SetPolyFillMode(phdc, PolyFill)
                    Else
                        'System.Drawing.Graphicsオブジェクトの作成
                        Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                            '品質を最高にする
                            g.SmoothingMode = SmoothingMode.HighQuality
                            '前景色描画
                            Dim gBrush As System.Drawing.Brush
                            ' The brush type and hatch index (value minus 2) are taken from
                            ' m_FillStyle on this path.
                            If m_FillStyle = FillStyleConstants.FSSolid Then
                                gBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(FillColor))
                            Else
                                gBrush = New System.Drawing.Drawing2D.HatchBrush _
                                                (CType(m_FillStyle - 2, System.Drawing.Drawing2D.HatchStyle), _
                                                 ColorTranslator.FromOle(FillColor), _
                                                 ColorTranslator.FromOle(BkColor))
                            End If
                            'ポリゴンを描く
                            If PolyFillMode = PolyFillConstants.PFM_ALTERNATE Then
                                g.FillPolygon(gBrush, gPointF, FillMode.Alternate)
                            Else
                                g.FillPolygon(gBrush, gPointF, FillMode.Winding)
                            End If
                            gBrush.Dispose()
                        End Using
                    End If
                    ' The EPS fill is written without an outline; PolylineEx produces the dotted
                    ' border.
                    If fidEPS Then
                        EPSNewPath(pt, n)
                        EPSDrawFigure(FillStyle, FillColor, 1, LineStyleConstants.Invisible, ColorTranslator.ToOle(System.Drawing.Color.Black))
                    End If
                End If
                ' PolylineEx draws the border from the unscaled source points and the ptp array,
                ' starting at index 0 for n points, and its result becomes this branch's return
                ' value.
                PolygonEx = PolylineEx(phdc, pts, ptp, 0, n, lw, sc)
            Else
                ' Dotted outline with a pattern fill: the background, clip and pattern steps
                ' repeat the Else branch of the solid-outline case, then PolylineEx draws the
                ' border.
                If BkMode = BkModeConstants.BKM_OPAQUE And Me.FillStyle < 8 Then
                    If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
                        'ポリゴン多角形消去関数の設定:奇数偶数規則（ALTERNATE）
                        PolyFill = SetPolyFillMode(phdc, PolyFillMode)
                        'グレー描画
                        lpPen = SelectPen(phdc, 1, LineStyleConstants.Invisible, 0, oldPen)
                        lpBrush = SelectBrush(phdc, FillStyleConstants.FSSolid, BkColor, oldBrush)
                        Polygon(phdc, pt(0, 0), n)
                        RestoreObjects(phdc, oldPen, lpPen)
                        RestoreObjects(phdc, oldBrush, lpBrush)
                        'ポリゴン多角形消去関数の解除
                        SetPolyFillMode(phdc, PolyFill)
                    Else
                        'System.Drawing.Graphicsオブジェクトの作成
                        Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                            '品質を最高にする
                            g.SmoothingMode = SmoothingMode.HighQuality
                            'グレー描画
                            Using gBrush As System.Drawing.Brush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(BkColor))
                                'ポリゴンを描く
                                If PolyFillMode = PolyFillConstants.PFM_ALTERNATE Then
                                    g.FillPolygon(gBrush, gPointF, FillMode.Alternate)
                                Else
                                    g.FillPolygon(gBrush, gPointF, FillMode.Winding)
                                End If
                            End Using
                        End Using
                    End If
                    If fidEPS Then
                        EPSNewPath(pt, n)
                        EPSDrawFigure(FillStyleConstants.FSSolid, m_BkColor, 1, LineStyleConstants.Invisible, ColorTranslator.ToOle(System.Drawing.Color.Black))
                    End If
                End If
                ' The clip path is written even when no background was painted, so the EPS pattern
                ' is always confined to the polygon.
                If fidEPS Then
                    EPSNewPath(pt, n)
                    PrintLine(fidEPS, "clip")
                End If
                '描画先と描画先が一致している場合イメージ、又は描画先が非イメージでない場合
                If pubInConvertToLine OrElse pubRenderMetafile Or Not pubOutEMF Then
                    '塗りつぶし
                    hRgn = CreatePolygonRgn(pt(0, 0), n, PolyFillMode)
                    DrawFill(phdc, hRgn, sc)
                Else
                    'System.Drawing.Graphicsオブジェクトの作成
                    Dim gp As Region = CreatePolygonRegion(gPointF, PolyFillMode)
                    If gp IsNot Nothing Then
                        Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                            '品質を最高にする
                            g.SmoothingMode = SmoothingMode.HighQuality
                            DrawFill(g, gp, sc)
                        End Using
                    End If
                End If
                ' The outline is drawn last so that it sits over the pattern fill.
                PolygonEx = PolylineEx(phdc, pts, ptp, 0, n, lw, sc)
            End If

            ' The area is published only after a full drawing path; the poly-polygon, short-input
            ' and grouped-shadow cases leave m_Area unchanged.
            m_Area = Area
        End If

        'ドロップ シャドウ
        If Me.DropShadowMode < 0 Then
            ' A negative DropShadowMode paints the shadow after the shape, always in filled form
            ' with the shape's fill rule, whatever FillStyle is.
            DropShadowPolygonBorder _
                    (phdc, _
                     pt, _
                     n, _
                     sc, _
                     lw, _
                     Me.DropShadowMode, _
                     Me.DropShadowWidth, _
                     Me.DropShadowColor, _
                     Me.DropShadowDistance, _
                     Me.DropShadowAngle, _
                     True, _
                     CType(Me.PolyFillMode, PolyFillConstants) _
                    )
        End If

        '成功
        PolygonEx = 1

    End Function

    ''' <summary>
    ''' Writes one EPS path token for vertex k of a run whose last index is n. k=0 starts a subpath
    ''' with moveto, k=n ends the line, and other vertices add lineto on the same line. For n=2 this
    ''' gives "x y moveto x y lineto x y lineto" followed by a newline.
    ''' </summary>
    Private Sub i_EPSLine(ByVal k As Integer, ByVal n As Integer, ByVal X As Single, ByVal Y As Single)

        If k = 0 Then
            Print(fidEPS, (X & " " & Y & " moveto "))
        ElseIf k = n Then
            PrintLine(fidEPS, (X & " " & Y & " lineto"))
        Else
            Print(fidEPS, (X & " " & Y & " lineto "))
        End If

    End Sub

    ''' <summary>
    ''' Converts a point-major integer array to Points and fills it before stroking, so the outline
    ''' sits over the fill; the pen and brush must both be usable objects.
    ''' </summary>
    Private Sub Polygon(ByVal g As Graphics, ByVal gPen As Pen, ByVal gBrush As System.Drawing.Brush, ByRef pt(,) As Integer, ByVal nPoints As Integer)
        Dim gPoints(nPoints - 1) As System.Drawing.Point
        Dim i As Integer
        For i = 0 To nPoints - 1
            gPoints(i).X = pt(i, 0)
            gPoints(i).Y = pt(i, 1)
        Next i
        g.FillPolygon(gBrush, gPoints)
        g.DrawPolygon(gPen, gPoints)
    End Sub

    ''' <summary>
    ''' Draws an open line through the first nPoints rows of a point-major integer array; the shape
    ''' is not closed back to the first point.
    ''' </summary>
    Private Function Polyline(ByVal g As Graphics, ByVal gPen As System.Drawing.Pen, ByRef pt(,) As Integer, ByVal nPoints As Integer) As Integer
        Dim gPoints(nPoints - 1) As System.Drawing.Point
        Dim i As Integer

        For i = 0 To nPoints - 1
            gPoints(i).X = pt(i, 0)
            gPoints(i).Y = pt(i, 1)
        Next i

        g.DrawLines(gPen, gPoints)

        Polyline = 1

    End Function

    ''' <summary>
    ''' With no pen, the call falls back to the handle-based Polyline, passing pt(0,0) as the start
    ''' of the x,y sequence, and g is not touched, so it may be Nothing in that case.
    ''' </summary>
    Private Function Polyline _
                    (ByVal hdc As Integer, _
                     ByVal g As Graphics, _
                     ByVal gPen As System.Drawing.Pen, _
                     ByRef pt(,) As Integer, _
                     ByVal nPoints As Integer _
                    ) As Integer

        If gPen Is Nothing Then
            Polyline = Polyline(hdc, pt(0, 0), nPoints)
        Else
            Dim i As Integer
            Dim gPoints(nPoints - 1) As System.Drawing.Point
            For i = 0 To nPoints - 1
                gPoints(i).X = pt(i, 0)
                gPoints(i).Y = pt(i, 1)
            Next i
            g.DrawLines(gPen, gPoints)
            Polyline = 1
        End If

    End Function

    ''' <summary>
    ''' The pen path copies exactly nPoints floats, so gPointF may be longer than the run; pt is
    ''' only read when no pen is given.
    ''' </summary>
    Private Function Polyline _
                    (ByVal hdc As Integer, _
                     ByVal g As Graphics, _
                     ByVal gPen As Pen, _
                     ByRef pt(,) As Integer, _
                     ByRef gPointF() As PointF, _
                     ByVal nPoints As Integer _
                    ) As Integer

        If gPen Is Nothing Then
            Polyline = Polyline(hdc, pt(0, 0), nPoints)
        Else
            Dim gPoints(nPoints - 1) As PointF
            Array.Copy(gPointF, gPoints, nPoints)
            g.DrawLines(gPen, gPoints)
            Polyline = 1
        End If

    End Function

    ''' <summary>
    ''' Draws nPoints rows starting at row nBaseIndex, e.g. base 4 with 3 points uses rows 4, 5 and
    ''' 6; the handle fallback receives pt(nBaseIndex,0) as the start of that run.
    ''' </summary>
    Private Function Polyline _
                    (ByVal hdc As Integer, _
                     ByVal g As Graphics, _
                     ByVal gPen As Pen, _
                     ByRef pt(,) As Integer, _
                     ByVal nPoints As Integer, _
                     ByVal nBaseIndex As Integer _
                    ) As Integer

        If gPen Is Nothing Then
            Polyline = Polyline(hdc, pt(nBaseIndex, 0), nPoints)
        Else
            Dim gPoints(nPoints - 1) As Point
            Dim i As Integer
            For i = 0 To nPoints - 1
                gPoints(i).X = pt(nBaseIndex + i, 0)
                gPoints(i).Y = pt(nBaseIndex + i, 1)
            Next i
            g.DrawLines(gPen, gPoints)
            Polyline = 1
        End If

    End Function

    ''' <summary>
    ''' Array.Copy takes nPoints floats from position nBaseIndex, so gPointF must hold at least
    ''' nBaseIndex+nPoints entries.
    ''' </summary>
    Private Function Polyline _
                    (ByVal hdc As Integer, _
                     ByVal g As Graphics, _
                     ByVal gPen As Pen, _
                     ByRef pt(,) As Integer, _
                     ByRef gPointF() As PointF, _
                     ByVal nPoints As Integer, _
                     ByVal nBaseIndex As Integer _
                    ) As Integer

        If gPen Is Nothing Then
            Polyline = Polyline(hdc, pt(nBaseIndex, 0), nPoints)
        Else
            Dim gPoints(nPoints - 1) As PointF
            Array.Copy(gPointF, nBaseIndex, gPoints, 0, nPoints)
            g.DrawLines(gPen, gPoints)
            Polyline = 1
        End If

    End Function

    ''' <summary>
    ''' For FIG_LINE figures only the first and last points of the run are joined as a single
    ''' segment, e.g. base 2 with 5 points joins rows 2 and 6. Other figure types draw every point
    ''' of the run.
    ''' </summary>
    Private Function PolylineTerm _
                    (ByVal hdc As Integer, _
                     ByVal g As Graphics, _
                     ByVal gPen As Pen, _
                     ByRef pt(,) As Integer, _
                     ByVal nPoints As Integer, _
                     ByVal nBaseIndex As Integer _
                    ) As Integer

        If gPen Is Nothing Then
            If Me.FigType = FigTypeConstants.FIG_LINE Then
                ' A 2x2 point-major array, so gPts(0,0) starts the x1,y1,x2,y2 sequence for the
                ' two-point fallback.
                Dim gPts(1, 1) As Integer
                gPts(0, 0) = pt(nBaseIndex, 0)
                gPts(0, 1) = pt(nBaseIndex, 1)
                gPts(1, 0) = pt(nBaseIndex + nPoints - 1, 0)
                gPts(1, 1) = pt(nBaseIndex + nPoints - 1, 1)
                PolylineTerm = Polyline(hdc, gPts(0, 0), 2)

            Else
                PolylineTerm = Polyline(hdc, pt(nBaseIndex, 0), nPoints)
            End If
        Else
            If Me.FigType = FigTypeConstants.FIG_LINE Then
                ' Integer DrawLine overload from the run's first point to its last, matching the
                ' two-point handle fallback above.
                g.DrawLine(gPen, pt(nBaseIndex, 0), pt(nBaseIndex, 1), _
                                 pt(nBaseIndex + nPoints - 1, 0), pt(nBaseIndex + nPoints - 1, 1))
            Else
                Dim i As Integer
                Dim gPoints(nPoints - 1) As Point
                For i = 0 To nPoints - 1
                    gPoints(i).X = pt(nBaseIndex + i, 0)
                    gPoints(i).Y = pt(nBaseIndex + i, 1)
                Next i
                g.DrawLines(gPen, gPoints)
            End If
            PolylineTerm = 1
        End If

    End Function

End Class
