' Hit-tests and previews one figure together with the figures linked to it. HitRect, HitCaption
' and HitRhombus test a mouse point against temporary GDI regions. Hit2 is the public test: it
' recurses into group children and otherwise uses either an outline test through OnLine or a
' bounding-box test. ShowOffset and ShowRotate draw a moved or rotated preview with point markers,
' and OffsetData, ZoomMark and ScaleAndOffsetData rewrite the stored coordinates. ShowOffset,
' ShowRotate, OffsetData and ZoomMark follow the MfPrev/MfNext links and set Operated on each
' figure they visit; OffsetData and ZoomMark also recurse into Children, and ShowRotate does so
' for groups.
Partial Friend Class MfMake
    '''図形がマウスヒット
    '''--- 2005/08/08 作成
    Private Function HitRect(ByVal X As Single,
                             ByVal Y As Single,
                             ByVal bFilled As Boolean) As Boolean
        ' Each region handle from hRgnRect is released with DeleteObject right after its single
        ' PtInRegion test, so a call leaves no GDI region behind.
        Dim hR As Integer
        ' A filled shape hits anywhere inside hRgnRect(1). An outline-only shape hits only in the
        ' band that lies inside hRgnRect(2) but outside hRgnRect(-2).
        If bFilled Then
            hR = hRgnRect(1)
            HitRect = CBool(PtInRegion(hR, X, Y))
            DeleteObject(hR)
        Else
            hR = hRgnRect(2)
            HitRect = CBool(PtInRegion(hR, X, Y))
            DeleteObject(hR)
            '枠内にマウスが入っている場合は
            '内枠にもマウスが入っていないかを調べる
            If HitRect Then
                ' The inner region is built only after an outer hit, which saves a region
                ' allocation for most misses.
                hR = hRgnRect(-2)
                If CBool(PtInRegion(hR, X, Y)) Then
                    HitRect = False
                End If
                DeleteObject(hR)
            End If
        End If
    End Function
    ''' <summary>
    ''' Tests the caption's text box rather than the whole figure. The four corners start as the
    ''' bounding box and are then narrowed to CaptionWidth by CaptionHeight according to TextAlign
    ''' and FontEscapement.
    ''' </summary>
    Private Function HitCaption(ByVal X As Single,
                                ByVal Y As Single) As Boolean
        ' v holds four corners, with v(i,0) = x and v(i,1) = y. .NET stores the array row by row,
        ' so passing v(0,0) gives CreatePolygonRgn consecutive x,y pairs. Because v is Integer,
        ' halved values are rounded on assignment.
        Dim v(3, 1) As Integer
        Dim hR As Integer
        v(0, 0) = dxmin : v(0, 1) = dymin
        v(1, 0) = dxmax : v(1, 1) = dymin
        v(2, 0) = dxmax : v(2, 1) = dymax
        v(3, 0) = dxmin : v(3, 1) = dymax
        ' Only the four right angles and their negative or 360 equivalents are matched. Any other
        ' escapement leaves the full bounding box as the hit area.
        Select Case FontEscapement
            Case 0.0!, 360.0!, -360.0!
                ' Horizontal text: width spans x and height spans y. In the centred case, dxmin 0,
                ' dxmax 100 and CaptionWidth 40 give x from 30 to 70.
                If (TextAlign And TextAlignConstants.TA_LEFT) Then
                    v(1, 0) = dxmin + CaptionWidth
                    v(2, 0) = dxmin + CaptionWidth
                ElseIf (TextAlign And TextAlignConstants.TA_RIGHT) Then
                    v(0, 0) = dxmax - CaptionWidth
                    v(3, 0) = dxmax - CaptionWidth
                Else
                    v(0, 0) = (dxmin + dxmax - CaptionWidth) / 2
                    v(1, 0) = (dxmin + dxmax + CaptionWidth) / 2
                    v(2, 0) = (dxmin + dxmax + CaptionWidth) / 2
                    v(3, 0) = (dxmin + dxmax - CaptionWidth) / 2
                End If
                If (TextAlign And TextAlignConstants.TA_TOP) Then
                    v(2, 1) = dymin + CaptionHeight
                    v(3, 1) = dymin + CaptionHeight
                ElseIf (TextAlign And TextAlignConstants.TA_BOTTOM) Then
                    v(0, 1) = dymax - CaptionHeight
                    v(1, 1) = dymax - CaptionHeight
                Else
                    v(0, 1) = (dymin + dymax - CaptionHeight) / 2
                    v(1, 1) = (dymin + dymax - CaptionHeight) / 2
                    v(2, 1) = (dymin + dymax + CaptionHeight) / 2
                    v(3, 1) = (dymin + dymax + CaptionHeight) / 2
                End If
            ' At 90 degrees the axes swap. For left alignment CaptionWidth is measured along y up
            ' from dymax; for top alignment CaptionHeight is measured along x from dxmin.
            Case 90.0!, -270.0!
                If (TextAlign And TextAlignConstants.TA_LEFT) Then
                    v(0, 1) = dymax - CaptionWidth
                    v(1, 1) = dymax - CaptionWidth
                ElseIf (TextAlign And TextAlignConstants.TA_RIGHT) Then
                    v(2, 1) = dymin + CaptionWidth
                    v(3, 1) = dymin + CaptionWidth
                Else
                    v(0, 1) = (dymin + dymax - CaptionWidth) / 2
                    v(1, 1) = (dymin + dymax - CaptionWidth) / 2
                    v(2, 1) = (dymin + dymax + CaptionWidth) / 2
                    v(3, 1) = (dymin + dymax + CaptionWidth) / 2
                End If
                If (TextAlign And TextAlignConstants.TA_TOP) Then
                    v(1, 0) = dxmin + CaptionHeight
                    v(2, 0) = dxmin + CaptionHeight
                ElseIf (TextAlign And TextAlignConstants.TA_BOTTOM) Then
                    v(0, 0) = dxmax - CaptionHeight
                    v(3, 0) = dxmax - CaptionHeight
                Else
                    v(0, 0) = (dxmin + dxmax - CaptionHeight) / 2
                    v(1, 0) = (dxmin + dxmax + CaptionHeight) / 2
                    v(2, 0) = (dxmin + dxmax + CaptionHeight) / 2
                    v(3, 0) = (dxmin + dxmax - CaptionHeight) / 2
                End If
            ' At 180 degrees the 0-degree case is mirrored: left alignment anchors at dxmax and
            ' top alignment at dymax.
            Case 180.0!, -180.0!
                If (TextAlign And TextAlignConstants.TA_LEFT) Then
                    v(0, 0) = dxmax - CaptionWidth
                    v(3, 0) = dxmax - CaptionWidth
                ElseIf (TextAlign And TextAlignConstants.TA_RIGHT) Then
                    v(1, 0) = dxmin + CaptionWidth
                    v(2, 0) = dxmin + CaptionWidth
                Else
                    v(0, 0) = (dxmin + dxmax - CaptionWidth) / 2
                    v(1, 0) = (dxmin + dxmax + CaptionWidth) / 2
                    v(2, 0) = (dxmin + dxmax + CaptionWidth) / 2
                    v(3, 0) = (dxmin + dxmax - CaptionWidth) / 2
                End If
                If (TextAlign And TextAlignConstants.TA_TOP) Then
                    v(0, 1) = dymax - CaptionHeight
                    v(1, 1) = dymax - CaptionHeight
                ElseIf (TextAlign And TextAlignConstants.TA_BOTTOM) Then
                    v(2, 1) = dymin + CaptionHeight
                    v(3, 1) = dymin + CaptionHeight
                Else
                    v(0, 1) = (dymin + dymax - CaptionHeight) / 2
                    v(1, 1) = (dymin + dymax - CaptionHeight) / 2
                    v(2, 1) = (dymin + dymax + CaptionHeight) / 2
                    v(3, 1) = (dymin + dymax + CaptionHeight) / 2
                End If
            ' At 270 degrees the width runs along y from dymin for left alignment, and top
            ' alignment anchors the height at dxmax.
            Case 270.0!, -90.0!
                If (TextAlign And TextAlignConstants.TA_LEFT) Then
                    v(2, 1) = dymin + CaptionWidth
                    v(3, 1) = dymin + CaptionWidth
                ElseIf (TextAlign And TextAlignConstants.TA_RIGHT) Then
                    v(0, 1) = dymax - CaptionWidth
                    v(1, 1) = dymax - CaptionWidth
                Else
                    v(0, 1) = (dymin + dymax - CaptionWidth) / 2
                    v(1, 1) = (dymin + dymax - CaptionWidth) / 2
                    v(2, 1) = (dymin + dymax + CaptionWidth) / 2
                    v(3, 1) = (dymin + dymax + CaptionWidth) / 2
                End If
                If (TextAlign And TextAlignConstants.TA_TOP) Then
                    v(0, 0) = dxmax - CaptionHeight
                    v(3, 0) = dxmax - CaptionHeight
                ElseIf (TextAlign And TextAlignConstants.TA_BOTTOM) Then
                    v(1, 0) = dxmin + CaptionHeight
                    v(2, 0) = dxmin + CaptionHeight
                Else
                    v(0, 0) = (dxmin + dxmax - CaptionHeight) / 2
                    v(1, 0) = (dxmin + dxmax + CaptionHeight) / 2
                    v(2, 0) = (dxmin + dxmax + CaptionHeight) / 2
                    v(3, 0) = (dxmin + dxmax - CaptionHeight) / 2
                End If
        End Select
        '領域作成
        hR = CreatePolygonRgn(v(0, 0), 4, 2)
        ' The polygon region is freed right after the test, as in HitRect.
        HitCaption = CBool(PtInRegion(hR, X, Y))
        DeleteObject(hR)
    End Function
    ''' <summary>
    ''' Uses the same filled-versus-band logic as HitRect, with regions from hRgnRhombus.
    ''' </summary>
    Private Function HitRhombus(ByVal X As Single,
                                ByVal Y As Single,
                                ByVal bFilled As Boolean) As Boolean
        Dim hR As Integer
        If bFilled Then
            '内部が塗りつぶされている場合
            hR = hRgnRhombus(1)
            HitRhombus = CBool(PtInRegion(hR, X, Y))
            DeleteObject(hR)
        Else
            '内部が塗りつぶされていない場合
            '外枠
            hR = hRgnRhombus(2)
            HitRhombus = CBool(PtInRegion(hR, X, Y))
            DeleteObject(hR)
            '枠内にマウスが入っている場合は
            '内枠にもマウスが入っていないかを調べる
            If HitRhombus Then
                hR = hRgnRhombus(-2)
                If CBool(PtInRegion(hR, X, Y)) Then
                    HitRhombus = False
                End If
                DeleteObject(hR)
            End If
        End If
    End Function
    ''' <summary>
    ''' Public hit test. A group hits when any child hits. Other figures choose between an outline
    ''' test and a bounding-box test, depending on whether they count as linear.
    ''' </summary>
    Public Function Hit2(ByVal X As Single,
                         ByVal Y As Single) As Boolean

        If FigType = FigTypeConstants.FIG_GROUP Then

            ' グループ

            For Each it As MfMake In Children
                ' Children are checked in collection order, and the first hit ends the search.
                If it.Hit2(X, Y) Then
                    '内部が選択された場合
                    Hit2 = True
                    Exit Function
                End If
            Next
            Hit2 = False
            Exit Function

        Else

            ' bLinear starts False, so a figure not flagged by the checks below uses the box test.
            Dim bLinear As Boolean
            If FigType = FigTypeConstants.FIG_LINE OrElse
               FigType = FigTypeConstants.FIG_CURVE Then
                '線と呼べるもの

                If FillStyle = FillStyleConstants.FSTransparent Then
                    bLinear = True
                ElseIf Not MfHead.Closed Then
                    bLinear = True
                Else
                    ' A closed, filled line or curve still counts as linear unless IsZero returns
                    ' True for both the X pair and the Y pair of MfHead's start and MfTail's end.
                    If Not IsZero(MfHead.StartX, MfTail.TermX) Then
                        bLinear = True
                    ElseIf Not IsZero(MfHead.StartY, MfTail.TermY) Then
                        bLinear = True
                    End If
                End If
            Else
                '面と呼べるもの
                If FillStyle = FillStyleConstants.FSTransparent _
                   AndAlso Len(Caption) = 0 Then
                    ' A shape counts as linear only when it is transparent and has no caption. A
                    ' caption keeps the box test, so clicking anywhere in the box selects the
                    ' figure.
                    bLinear = True
                End If
            End If

            If bLinear Then

                ' When OnLine returns a negative value, this branch falls through and the function
                ' ends with its default result, False.
                If OnLine(X, Y) >= 0 Then
                    '境界線に乗っていたら
                    Hit2 = True
                    Exit Function
                End If

            Else

                '内部が選択された場合
                If X < (dxmin) OrElse (dxmax) < X Then
                    Hit2 = False
                    Exit Function
                End If
                ' Edges count as inside on both axes, so X equal to dxmax or Y equal to dymin
                ' still hits.
                If Y < (dymin) OrElse (dymax) < Y Then
                    Hit2 = False
                    Exit Function
                End If
                Hit2 = True
                Exit Function

            End If

        End If

    End Function
    '''オフセットを表示する
    '''--- 2001/08/29 作成
    Public Overloads Sub ShowOffset(ByVal phdc As Integer,
                                    ByVal X As Single,
                                    ByVal Y As Single)

        ' Draws the figure moved by (X, Y) into a device context. It draws an optional full render
        ' at the offset, a box and point markers, records the moved bounds, and then repeats for
        ' the linked figures.
        Dim i As Integer
        Dim k As Integer
        Dim dmX As Single
        Dim dmY As Single
        Dim zz(,) As Single
        Dim zzz() As Byte

        ' Operated is set before any other check, and nothing here clears it. Each figure is
        ' therefore drawn once per pass even though MfPrev and MfNext point both ways. It must be
        ' reset on every figure before the next pass.
        If Operated Then Exit Sub
        Operated = True

        ' A data-source figure returns before the link recursion below, so figures reachable only
        ' through it are not drawn.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        ' RenderOffsetX/Y are swapped to (X, Y) only for the Render call and then restored, so the
        ' stored offset is unchanged when this returns.
        If pubMoveQuality Then

            dmX = RenderOffsetX
            dmY = RenderOffsetY
            RenderOffsetX = X
            RenderOffsetY = Y
            Render(phdc, zz, zzz, 0, 0)
            RenderOffsetX = dmX
            RenderOffsetY = dmY

        End If

        ' k is the last marker index. With dnn 10, a curve gets 9 for VECTOR_START_END, 8 for
        ' VECTOR_START or VECTOR_END, and 7 for anything else or when vectors are hidden. Other
        ' figures mark up to dnn - 1.
        If FigType = FigTypeConstants.FIG_CURVE Then
            If pubShowVector Then
                Select Case UseVector
                    Case VectorStyleConstants.VECTOR_START_END
                        k = dnn - 1
                    Case VectorStyleConstants.VECTOR_START,
                         VectorStyleConstants.VECTOR_END
                        k = dnn - 2
                    Case Else
                        k = dnn - 3
                End Select

            Else
                k = dnn - 3
            End If
        Else
            k = dnn - 1
        End If

        ' FigType values of 3 and above also get their bounding box outlined at the offset.
        If 3 <= FigType Then   '四角
            Box(phdc,
                ZoomCanvas * (dxmin + X),
                ZoomCanvas * (dymin + Y),
                ZoomCanvas * (dxmax + X),
                ZoomCanvas * (dymax + Y))
        End If
        ' Marker density drops with size: every point below k 1000, every 10th below 10000, and
        ' otherwise every BIN100-th. The extra call after each loop always marks index k, which
        ' the step may skip. For example, k 1234 with step 10 ends the loop at 1230, and then 1234
        ' is marked.
        If k < 1000 Then
            For i = 0 To k
                Circ(phdc, CInt(ZoomCanvas * (dx(i) + X)), CInt(ZoomCanvas * (dy(i) + Y)), 2)
            Next
            '２度処理するとかえって見づらい
            Circ(phdc, CInt(ZoomCanvas * (dx(k) + X)), CInt(ZoomCanvas * (dy(k) + Y)), 2)
        ElseIf k < 10000 Then
            For i = 0 To k Step 10
                Circ(phdc, CInt(ZoomCanvas * (dx(i) + X)), CInt(ZoomCanvas * (dy(i) + Y)), 2)
            Next
            '２度処理するとかえって見づらい
            Circ(phdc, CInt(ZoomCanvas * (dx(k) + X)), CInt(ZoomCanvas * (dy(k) + Y)), 2)
        Else
            For i = 0 To k Step BIN100
                Circ(phdc, CInt(ZoomCanvas * (dx(i) + X)), CInt(ZoomCanvas * (dy(i) + Y)), 2)
            Next
            '２度処理するとかえって見づらい
            Circ(phdc, CInt(ZoomCanvas * (dx(k) + X)), CInt(ZoomCanvas * (dy(k) + Y)), 2)
        End If

        ' PosX1 to PosY2 keep the moved bounds. dx, dy and dxmin..dymax themselves are not changed
        ' here.
        PosX1 = dxmin + X
        PosY1 = dymin + Y
        PosX2 = dxmax + X
        PosY2 = dymax + Y

        '前後にリンクしているオフセット処理を行う
        If Not MfPrev Is Nothing Then
            MfPrev.ShowOffset(phdc, X, Y)
        End If
        If Not MfNext Is Nothing Then
            MfNext.ShowOffset(phdc, X, Y)
        End If

    End Sub
    '2009/04/22 拡張
    Public Overloads Sub ShowOffset(ByVal g As Graphics,
                                    ByVal gPen As Pen,
                                    ByVal gBrush As Brush,
                                    ByVal X As Single,
                                    ByVal Y As Single)

        ' GDI+ form of the same preview, with the same guards, last-index rule and density rule,
        ' drawing through gPen and gBrush.
        Dim i As Integer
        Dim k As Integer
        Dim dmX As Single
        Dim dmY As Single
        Dim zz(,) As Single
        Dim zzz() As Byte

        If Operated Then Exit Sub
        Operated = True

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If pubMoveQuality Then
            ' GetHdc locks g for GDI use. ReleaseHdc has to run before Box and Circ draw on g,
            ' because g cannot be used while its HDC is held.
            Dim phdc As Integer = g.GetHdc.ToInt32
            dmX = RenderOffsetX
            dmY = RenderOffsetY
            RenderOffsetX = X
            RenderOffsetY = Y
            Render(phdc, zz, zzz, 0, False)
            RenderOffsetX = dmX
            RenderOffsetY = dmY
            g.ReleaseHdc()        '+++ VER.0.0.1 追加
        End If

        If FigType = FigTypeConstants.FIG_CURVE Then
            If pubShowVector Then
                Select Case UseVector
                    Case VectorStyleConstants.VECTOR_START_END
                        k = dnn - 1
                    Case VectorStyleConstants.VECTOR_START,
                        VectorStyleConstants.VECTOR_END
                        k = dnn - 2
                    Case Else
                        k = dnn - 3
                End Select

            Else
                k = dnn - 3
            End If
        Else
            k = dnn - 1
        End If

        If 3 <= FigType Then   '四角
            Box(g,
                gPen,
                ZoomCanvas * (dxmin + X),
                ZoomCanvas * (dymin + Y),
                ZoomCanvas * (dxmax + X),
                ZoomCanvas * (dymax + Y))
        End If
        If k < 1000 Then
            For i = 0 To k
                Circ(g, gPen, gBrush, CInt(ZoomCanvas * (dx(i) + X)), CInt(ZoomCanvas * (dy(i) + Y)), 2)
            Next
            '２度処理するとかえって見づらい
            Circ(g, gPen, gBrush, CInt(ZoomCanvas * (dx(k) + X)), CInt(ZoomCanvas * (dy(k) + Y)), 2)
        ElseIf k < 10000 Then
            For i = 0 To k Step 10
                Circ(g, gPen, gBrush, CInt(ZoomCanvas * (dx(i) + X)), CInt(ZoomCanvas * (dy(i) + Y)), 2)
            Next
            '２度処理するとかえって見づらい
            Circ(g, gPen, gBrush, CInt(ZoomCanvas * (dx(k) + X)), CInt(ZoomCanvas * (dy(k) + Y)), 2)
        Else
            For i = 0 To k Step BIN100
                Circ(g, gPen, gBrush, CInt(ZoomCanvas * (dx(i) + X)), CInt(ZoomCanvas * (dy(i) + Y)), 2)
            Next
            '２度処理するとかえって見づらい
            Circ(g, gPen, gBrush, CInt(ZoomCanvas * (dx(k) + X)), CInt(ZoomCanvas * (dy(k) + Y)), 2)
        End If

        PosX1 = dxmin + X
        PosY1 = dymin + Y
        PosX2 = dxmax + X
        PosY2 = dymax + Y

        '前後にリンクしているオフセット処理を行う
        If Not MfPrev Is Nothing Then
            MfPrev.ShowOffset(g, gPen, gBrush, X, Y)
        End If
        If Not MfNext Is Nothing Then
            MfNext.ShowOffset(g, gPen, gBrush, X, Y)
        End If

    End Sub
    '''デフォルメをして線を表示する
    '''--- 2005/07/31 作成
    Public Sub ShowRotate(ByVal phdc As Integer,
                          ByVal CosR As Single,
                          ByVal SinR As Single,
                          ByVal nDeformMode As DeformModeConstants,
                          Optional ByVal ValueX As Single = 0,
                          Optional ByVal ValueY As Single = 0,
                          Optional ByVal bNoMarker As Boolean = False)
        ' Draws the figure rotated by the angle whose cosine and sine are given, around a pivot
        ' chosen by nDeformMode. It uses a one-pixel solid pen in LineColor, then draws rotated
        ' markers unless bNoMarker is set, then handles the linked figures.
        Dim i As Integer
        Dim k As Integer
        Dim x3 As Single
        Dim y3 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim hPn As Integer
        Dim hPnOld As Integer

        If Operated Then Exit Sub
        Operated = True

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        ' If nDeformMode matches none of these cases, x3 and y3 stay 0 and the rotation is about
        ' the origin.
        Select Case nDeformMode
            Case DeformModeConstants.DEFORMMODE_CENTER
                x3 = (MinX2() + MaxX2()) / 2
                y3 = (MinY2() + MaxY2()) / 2
            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                x3 = MinX2()
                y3 = MinY2()
            Case DeformModeConstants.DEFORMMODE_GUIDE
                x3 = pubGuideX
                y3 = pubGuideY
            Case DeformModeConstants.DEFORMMODE_VALUE
                x3 = ValueX
                y3 = ValueY
        End Select

        ' The previous pen is saved so that the final SelectObject restores it and returns this
        ' pen for DeleteObject.
        hPn = CreatePen(PS_SOLID, 1, LineColor) : hPnOld = SelectObject(phdc, hPn)

        Select Case FigType

            Case FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                '描画開始
                x2 = zpx(0) - x3
                y2 = zpy(0) - y3

                ' Each point is shifted to the pivot, rotated, shifted back and multiplied by
                ' ZoomCanvas. For example, pivot (10,10) and point (20,10) with CosR 0 and SinR 1
                ' give x2 10, y2 0, and the result (10,20) before zoom.
                MoveToEx(phdc,
                         CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                         CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)), 0)
                For i = 1 To zn - 1
                    x2 = zpx(i) - x3
                    y2 = zpy(i) - y3

                    LineTo(phdc,
                           CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                           CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)))
                Next
            ' A line draws an open path over the dn entries of dx/dy, just as curves and function
            ' figures do over the zn entries of zpx/zpy.
            Case FigTypeConstants.FIG_LINE

                x2 = dx(0) - x3
                y2 = dy(0) - y3

                MoveToEx(phdc,
                         CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                         CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)), 0)

                For i = 1 To dn - 1
                    x2 = dx(i) - x3
                    y2 = dy(i) - y3

                    LineTo(phdc,
                           CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                           CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)))
                Next
            ' Children rotate about this group's pivot, passed in as a fixed value, so the whole
            ' group turns as one unit; their markers are suppressed.
            Case FigTypeConstants.FIG_GROUP

                For Each it As MfMake In Children
                    Dim it2 As MfMake = CType(it, MfMake)
                    it2.ShowRotate(phdc, CosR, SinR, DeformModeConstants.DEFORMMODE_VALUE, x3, y3, True)
                Next

            ' Other figures draw the dx/dy path and then a final LineTo back to dx(0), which
            ' closes the outline.
            Case Else
                '通常の描画
                x2 = dx(0) - x3
                y2 = dy(0) - y3

                MoveToEx(phdc,
                         CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                         CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)), 0)

                For i = 1 To dn - 1
                    x2 = dx(i) - x3
                    y2 = dy(i) - y3

                    LineTo(phdc,
                           CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                           CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)))
                Next

                x2 = dx(0) - x3
                y2 = dy(0) - y3

                LineTo(phdc,
                       CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                       CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)))

        End Select

        ' Restores the old pen and deletes the one created above in a single step.
        DeleteObject(SelectObject(phdc, hPnOld))

        ' Markers use the same last-index rule as ShowOffset but are not thinned out, so every
        ' index up to k is drawn.
        If Not bNoMarker Then

            If FigType = FigTypeConstants.FIG_CURVE Then
                If pubShowVector Then
                    Select Case UseVector
                        Case VectorStyleConstants.VECTOR_START_END
                            k = dnn - 1
                        Case VectorStyleConstants.VECTOR_START,
                             VectorStyleConstants.VECTOR_END
                            k = dnn - 2
                        Case Else
                            k = dnn - 3
                    End Select
                Else
                    k = dnn - 3
                End If
            Else
                k = dnn - 1
            End If

            For i = 0 To k
                x2 = dx(i) - x3
                y2 = dy(i) - y3

                Circ(phdc,
                     CInt(ZoomCanvas * (x3 + CosR * x2 - SinR * y2)),
                     CInt(ZoomCanvas * (y3 + SinR * x2 + CosR * y2)), 2)
            Next

        End If

        If Not MfPrev Is Nothing Then
            ' Linked figures work out their own pivot from the mode and the given value.
            MfPrev.ShowRotate(phdc, CosR, SinR, nDeformMode, ValueX, ValueY, False)
        End If

        If Not MfNext Is Nothing Then
            MfNext.ShowRotate(phdc, CosR, SinR, nDeformMode, ValueX, ValueY, False)
        End If

    End Sub
    ''' <summary>
    ''' Moves the stored coordinates of this figure, its children and its linked figures by (X, Y).
    ''' </summary>
    Public Sub OffsetData(ByVal X As Single, ByVal Y As Single)
        Dim i As Integer

        ' Operated is set before the PosLocked and data-source exits. Such a figure is marked as
        ' visited but neither moves nor passes the move on to its links.
        If Operated Then Exit Sub
        Operated = True

        If PosLocked Then Exit Sub
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If ChildrenCount() > 0 Then
            For Each it As MfMake In Children
                it.OffsetData(X, Y)
            Next
        End If

        ' dx/dy are shifted over dnn entries and zpx/zpy over zn. The bounds are shifted too, so
        ' Hit2's box test stays aligned with the moved points.
        For i = 0 To dnn - 1
            dx(i) += X
            dy(i) += Y
        Next
        If Not MfPrev Is Nothing Then
            MfPrev.OffsetData(X, Y)
        End If
        If Not MfNext Is Nothing Then
            MfNext.OffsetData(X, Y)
        End If
        dxmin += X : dxmax += X : dymin += Y : dymax += Y
        For i = 0 To zn - 1
            zpx(i) += X
            zpy(i) += Y
        Next i
    End Sub
    ''' <summary>
    ''' Scales the figure by kx and ky about the centre of its MinX2..MaxX2 and MinY2..MaxY2 range,
    ''' together with the start and end vectors, children and linked figures.
    ''' </summary>
    Public Sub ZoomMark(ByVal kx As Single, ByVal ky As Single)
        Dim i As Integer
        Dim x2 As Single
        Dim y2 As Single
        Dim rad As Single
        Dim xx As Single
        Dim yy As Single

        If Operated Then Exit Sub
        Operated = True

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        ' Children scale first, each about its own centre computed inside its own call, not about
        ' this figure's centre.
        If ChildrenCount() > 0 Then
            For Each it As MfMake In Children
                it.ZoomMark(kx, ky)
            Next
        End If

        ' For a range 0..100 the centre is 50; with kx 2, a point at 60 moves to 50 + 10 * 2 = 70.
        ' A negative factor mirrors points about the centre.
        x2 = (MinX2() + MaxX2()) / 2
        y2 = (MinY2() + MaxY2()) / 2
        For i = 0 To dn - 1
            dx(i) = x2 + (dx(i) - x2) * kx
            dy(i) = y2 + (dy(i) - y2) * ky
        Next i
        ' Each vector is stored as a length and an angle in degrees. It is split into components,
        ' each component is scaled, and the result is rejoined. For example, length 10 at 45
        ' degrees with kx 2 and ky 1 becomes about 15.81 at 26.57 degrees. A zero length is
        ' skipped so its angle survives, since Atan2(0, 0) returns 0.
        If Not StartVecLength = 0 Then
            rad = StartVector * 0.017453292519943295
            xx = StartVecLength * Math.Cos(rad) * kx
            yy = StartVecLength * Math.Sin(rad) * ky
            StartVecLength = CSng(Math.Sqrt(CDbl(xx * xx + yy * yy)))
            StartVector = CSng(Math.Atan2(yy, xx) * 57.29577951308232)
        End If
        If Not EndVecLength = 0 Then
            rad = EndVector * 0.017453292519943295
            xx = EndVecLength * Math.Cos(rad) * kx
            yy = EndVecLength * Math.Sin(rad) * ky
            EndVecLength = CSng(Math.Sqrt(CDbl(xx * xx + yy * yy)))
            EndVector = CSng(Math.Atan2(yy, xx) * 57.29577951308232)
        End If
        If Not MfPrev Is Nothing Then
            MfPrev.ZoomMark(kx, ky)
        End If
        If Not MfNext Is Nothing Then
            MfNext.ZoomMark(kx, ky)
        End If

        ' The bounds use the centre taken before the point loop, so they stay consistent with the
        ' scaled points.
        dxmin = x2 + (dxmin - x2) * kx
        dxmax = x2 + (dxmax - x2) * kx
        dymin = y2 + (dymin - y2) * ky
        dymax = y2 + (dymax - y2) * ky
        For i = 0 To zn - 1
            zpx(i) = x2 + (zpx(i) - x2) * kx
            zpy(i) = y2 + (zpy(i) - y2) * ky
        Next i
    End Sub
    '''オフセット追加
    '''--- 2011/08/26 作成
    Public Sub ScaleAndOffsetData(ByVal k As Single,
                                  ByVal kx As Single,
                                  ByVal ky As Single)
        ' Applies k * value + offset to dx/dy over dn entries; here kx and ky are added offsets,
        ' not factors. For example, k 2 and kx 5 turn x 3 into 11. There is no Operated guard and
        ' no recursion, and the bounds and zpx/zpy are left unchanged.
        Dim i As Integer
        If Not FigType = FigTypeConstants.FIG_DATASOURCE Then
            For i = 0 To dn - 1
                dx(i) = k * dx(i) + kx
                dy(i) = k * dy(i) + ky
            Next
        End If
    End Sub
End Class
