' Turns, groups and reshapes drawing objects, and turns their rendering into GDI regions or plain
' polyline data. The rotation and the group-status queries walk the object tree: rotation goes
' through children and the MfPrev/MfNext chain, and the queries climb to the topmost MfParent. The
' region and line conversions work the same way. Each one saves some style and render globals and
' points Render at a GDI path. It then reads or converts the path and puts the saved values back.
' GroupComplete and IsGroupBounded find the union of the children's bounds in the same way, with
' the same widening for zero-size boxes.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Friend Class MfMake

    '--------------------------------------------------
    '背景及び寸法線等専用
    '--------------------------------------------------
    '--------------------------------------------------
    '集合オブジェクト専用
    '--------------------------------------------------

    Public Sub RotateRight(lx As Single, ly As Single, uy As Single)
        ' Operated marks objects already turned in this pass, so that the recursion through
        ' children and neighbours reaches each one only once. Nothing in this method clears the
        ' flag, so it has to be cleared before the next rotation.
        If Operated Then Exit Sub
        Operated = True
        ' Data-source objects are marked as visited but left unturned, and their children are not
        ' visited.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If ChildrenCount() > 0 Then
            For Each child As MfMake In Children
                child.RotateRight(lx, ly, uy)
            Next
        End If
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        '--------------------------------------------------
        'データレコード回転
        Dim i, j As Integer
        ' Bits 4–7 of PicDirection hold a quarter-turn count, which steps by one modulo 4; the low
        ' four bits are kept. Example: &H35 gives w=3, the new w is 0, and PicDirection becomes
        ' &H05.
        Dim w As Integer = (PicDirection And 240) \ 16
        w = (w + 1) Mod 4
        PicDirection = (PicDirection And 15) Or (16 * w)
        '--------------------------------------------------
        FontEscapement = LimitAngle(FontEscapement - 90)

        Dim cx As Single
        Dim w1(3), w2(3) As Single
        ' Each point maps (x, y) to (lx+uy−y, ly−lx+x), a quarter turn that sends (lx, uy) to (lx,
        ' ly). Example: lx=0, ly=0, uy=10 sends (2, 3) to (7, 2).
        Dim sx As Single = ly - lx
        Dim sy As Single = lx + uy
        ' Types below FIG_FUNDAMENTAL keep a free list of dn points, and every point is mapped.
        ' Arrow-head angles turn with the shape.
        If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then
            For i = 0 To dn - 1
                cx = dx(i)
                dx(i) = sy - dy(i)
                dy(i) = sx + cx
            Next
            If UseVector And VectorStyleConstants.VECTOR_START Then StartVector = LimitAngle(StartVector - 90)
            If UseVector And VectorStyleConstants.VECTOR_END Then EndVector = LimitAngle(EndVector - 90)
        Else
            ' Fundamental shapes and higher types are defined by four corner points only. The
            ' corners are copied first because the permuted reads below would otherwise see values
            ' that were already overwritten.
            For i = 0 To 3
                w1(i) = dx(i)
                w2(i) = dy(i)
            Next
            ' Bar graphs and other shapes reorder their corners differently after turning,
            ' (2,1,0,3) against (0,3,2,1), so that each index again names the same corner role.
            If FundType = "bargraph" Then
                For i = 0 To 3
                    j = CInt(Choose(i + 1, 2, 1, 0, 3))
                    dx(i) = sy - w2(j)
                    dy(i) = sx + w1(j)
                Next
            Else
                'V5.13
                For i = 0 To 3
                    j = CInt(Choose(i + 1, 0, 3, 2, 1))
                    dx(i) = sy - w2(j)
                    dy(i) = sx + w1(j)
                Next
            End If
            ' Width and height swap places after a quarter turn, so the axis-exchange flag flips.
            ExchangeXY = Not ExchangeXY
        End If

        ' The four triangle kinds follow the turn in a cycle: up→right→down→left→up.
        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

            Select Case FundType
                Case "triup" : FundType = "triright"
                Case "trileft" : FundType = "triup"
                Case "tridown"
                    FundType = "trileft"
                Case "triright"
                    FundType = "tridown"
            End Select

        End If
        ' Hatch styles swap horizontal with vertical and one diagonal with the other. Gradient
        ' directions step one quarter turn, for example right→down→left→up→right, and the
        ' two-sided and corner gradients cycle in the same way.
        Select Case FillStyle
            Case FillStyleConstants.FSHorizontal : FillStyle = FillStyleConstants.FSVertical
            Case FillStyleConstants.FSVertical : FillStyle = FillStyleConstants.FSHorizontal
            Case FillStyleConstants.FSLeftDiagonal : FillStyle = FillStyleConstants.FSRightDiagonal
            Case FillStyleConstants.FSRightDiagonal : FillStyle = FillStyleConstants.FSLeftDiagonal
            Case FillStyleConstants.FSGradationRight : FillStyle = FillStyleConstants.FSGradationDown
            Case FillStyleConstants.FSGradationDown : FillStyle = FillStyleConstants.FSGradationLeft
            Case FillStyleConstants.FSGradationLeft : FillStyle = FillStyleConstants.FSGradationUp
            Case FillStyleConstants.FSGradationUp : FillStyle = FillStyleConstants.FSGradationRight
            Case FillStyleConstants.FSGradationLeftRight : FillStyle = FillStyleConstants.FSGradationUpDown
            Case FillStyleConstants.FSGradationUpDown : FillStyle = FillStyleConstants.FSGradationLeftRight
            Case FillStyleConstants.FSGradationRightDown : FillStyle = FillStyleConstants.FSGradationLeftDown
            Case FillStyleConstants.FSGradationLeftDown : FillStyle = FillStyleConstants.FSGradationLeftUp
            Case FillStyleConstants.FSGradationLeftUp : FillStyle = FillStyleConstants.FSGradationRightUp
            Case FillStyleConstants.FSGradationRightUp : FillStyle = FillStyleConstants.FSGradationRightDown
        End Select
        ' The alpha style lives in the part of FillAlpha above the low 16 bits, and the low 16
        ' bits are kept unchanged. A style of zero means no alpha style, so nothing is remapped.
        Dim c As AlphaStyleConstants = CType(FillAlpha \ &H10000, AlphaStyleConstants)
        If c Then
            Select Case c
                Case AlphaStyleConstants.AlphaDown : c = AlphaStyleConstants.AlphaLeft
                Case AlphaStyleConstants.AlphaLeft : c = AlphaStyleConstants.AlphaUp
                Case AlphaStyleConstants.AlphaUp : c = AlphaStyleConstants.AlphaRight
                Case AlphaStyleConstants.AlphaRight : c = AlphaStyleConstants.AlphaDown
                Case AlphaStyleConstants.AlphaRightDown : c = AlphaStyleConstants.AlphaLeftDown
                Case AlphaStyleConstants.AlphaLeftDown : c = AlphaStyleConstants.AlphaLeftUp
                Case AlphaStyleConstants.AlphaLeftUp : c = AlphaStyleConstants.AlphaRightUp
                Case AlphaStyleConstants.AlphaRightUp : c = AlphaStyleConstants.AlphaRightDown
                Case AlphaStyleConstants.AlphaHorzOuter : c = AlphaStyleConstants.AlphaVertOuter
                Case AlphaStyleConstants.AlphaHorzCenter : c = AlphaStyleConstants.AlphaVertCenter
                Case AlphaStyleConstants.AlphaVertOuter : c = AlphaStyleConstants.AlphaHorzOuter
                Case AlphaStyleConstants.AlphaVertCenter : c = AlphaStyleConstants.AlphaHorzCenter
            End Select
            ' The value is rebuilt as c·&H10000 plus the old low 16 bits. With low bits v, a new
            ' style c' gives c'·&H10000+v.
            FillAlpha = (c * &H10000) + (FillAlpha And &HFFFF)
        End If
        '--------------------------------------------------

        c = CType(AlphaInverse \ &H10000, AlphaStyleConstants)
        If c Then
            Select Case c
                Case AlphaStyleConstants.AlphaDown : c = AlphaStyleConstants.AlphaLeft
                Case AlphaStyleConstants.AlphaLeft : c = AlphaStyleConstants.AlphaUp
                Case AlphaStyleConstants.AlphaUp : c = AlphaStyleConstants.AlphaRight
                Case AlphaStyleConstants.AlphaRight : c = AlphaStyleConstants.AlphaDown
                Case AlphaStyleConstants.AlphaRightDown : c = AlphaStyleConstants.AlphaLeftDown
                Case AlphaStyleConstants.AlphaLeftDown : c = AlphaStyleConstants.AlphaLeftUp
                Case AlphaStyleConstants.AlphaLeftUp : c = AlphaStyleConstants.AlphaRightUp
                Case AlphaStyleConstants.AlphaRightUp : c = AlphaStyleConstants.AlphaRightDown
                Case AlphaStyleConstants.AlphaHorzOuter : c = AlphaStyleConstants.AlphaVertOuter
                Case AlphaStyleConstants.AlphaHorzCenter : c = AlphaStyleConstants.AlphaVertCenter
                Case AlphaStyleConstants.AlphaVertOuter : c = AlphaStyleConstants.AlphaHorzOuter
                Case AlphaStyleConstants.AlphaVertCenter : c = AlphaStyleConstants.AlphaHorzCenter
            End Select
            AlphaInverse = (c * &H10000) + (AlphaInverse And &HFFFF)
        End If

        ' Derived geometry is rebuilt from the turned points before moving on to the neighbours.
        CalcPoints(True)
        ' The rotation spreads along both directions of the MfPrev/MfNext chain. The Operated
        ' check at the top stops two neighbours from calling each other without end.
        If Not (MfPrev Is Nothing) Then MfPrev.RotateRight(lx, ly, uy)
        If Not (MfNext Is Nothing) Then MfNext.RotateRight(lx, ly, uy)
    End Sub
    Public Function GroupSelected() As Boolean
        ' Line markers never count as group-selected. For everything else, the selection of the
        ' topmost ancestor decides.
        If IsLineMarker Then Return False 'V5.2
        If MfParent Is Nothing Then
            GroupSelected = Selected
        Else
            GroupSelected = MfParent.GroupSelected
        End If
    End Function
    'V3.0
    ''' <summary>
    ''' グループ取得時に選択されていなくてもグループに属していていれば有効とする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GroupSelectedDontCare() As Boolean
        ' Same climb as GroupSelected, but line markers are not excluded.
        If MfParent Is Nothing Then
            GroupSelectedDontCare = Selected
        Else
            GroupSelectedDontCare = MfParent.GroupSelectedDontCare
        End If
    End Function
    '選択ステータスはリセットされる
    Public Sub GroupComplete(Optional ByVal lx1 As Single = 0, Optional ByVal ly1 As Single = 0, Optional ByVal ux1 As Single = 0, Optional ByVal uy1 As Single = 0)
        ' Turns this object into a group frame. Its own point data is replaced by a rectangle, and
        ' every child is given this object as MfParent and is deselected.
        FigType = FigTypeConstants.FIG_GROUP
        Dim lx, ux, ly, uy As Single
        ' When explicit bounds are passed (lx1 ≠ ux1), they are used as they are. With the default
        ' zeros, the bounds come from the children.
        If lx1 <> ux1 Then
            lx = lx1 : ux = ux1 : ly = ly1 : uy = uy1
            For Each mf As MfMake In Children
                mf.MfParent = Me
                mf.Selected = False
            Next
        Else
            ' The ±1e33 starting values make sure the first child's extents always replace them.
            ' If there are no children, these extreme values become the rectangle.
            lx = 1.0E+33 : ux = -1.0E+33 : ly = 1.0E+33 : uy = -1.0E+33
            Dim t As Single
            For Each mf As MfMake In Children
                t = mf.MinX
                If lx > t Then lx = t
                t = mf.MaxX
                If ux < t Then ux = t
                t = mf.MinY
                If ly > t Then ly = t
                t = mf.MaxY
                If uy < t Then uy = t
                mf.MfParent = Me
                mf.Selected = False
            Next
            '--------------------------------------------------
            '全てのオブジェクトがそれぞれ線に縮退している場合
            If ux = lx Then ux = lx + 1
            If uy = ly Then uy = ly + 1
            '--------------------------------------------------
        End If
        ' The four corners are stored as (lx,uy), (ux,uy), (ux,ly), (lx,ly). RotateRight and
        ' AlignPoint rely on dx(0)/dy(0) and dx(2)/dy(2) being opposite corners.
        ClearData()

        AddData(lx, uy)
        AddData(ux, uy)
        AddData(ux, ly)
        AddData(lx, ly)

        CalcPoints(False)
    End Sub
    '#V6.13
    Public Function IsGroupBounded() As Boolean
        ' Only plain groups, with an empty FundType, are checked. Any other object returns the
        ' default False.
        If FigType = FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            Dim lx, ly, ux, uy As Single
            lx = 1.0E+33 : ux = -1.0E+33 : ly = 1.0E+33 : uy = -1.0E+33
            Dim t As Single
            For Each mf As MfMake In Children
                t = mf.MinX
                If lx > t Then lx = t
                t = mf.MaxX
                If ux < t Then ux = t
                t = mf.MinY
                If ly > t Then ly = t
                t = mf.MaxY
                If uy < t Then uy = t
            Next
            '--------------------------------------------------
            '全てのオブジェクトがそれぞれ線に縮退している場合
            If ux = lx Then ux = lx + 1
            If uy = ly Then uy = ly + 1
            '--------------------------------------------------
            If lx = dxmin And ux = dxmax AndAlso (ly = dymin And uy = dymax) Then
                Return True
            End If
        End If
    End Function

    Public Function SelectedRelatives() As Boolean
        ' The head/tail selection state of the topmost ancestor decides.
        If MfParent Is Nothing Then
            SelectedRelatives = SelectedHeadOrTail
        Else
            SelectedRelatives = MfParent.SelectedRelatives
        End If
    End Function
    'V6.11
    Public Sub AlignPoint(ByVal I As Integer, ByRef X As Single, ByRef Y As Single)
        ' Adjusts a dragged handle position in place. I=0–3 are corner handles with the opposite
        ' corner at index (2,3,0,1); I=4–7 fix Y or X to an edge of the box.
        If FigType <> FigTypeConstants.FIG_DATASOURCE Then
            ' For isotropic groups, a corner is held on the diagonal through the opposite corner,
            ' so the aspect ratio is kept. Example: corners (0,0) and (10,5), handle 0, X=−2 gives
            ' t=−1.2 and Y=5−6=−1, which lies on the slope-0.5 line through (10,5).
            If FigType = FigTypeConstants.FIG_GROUP AndAlso Isotropic Then
                Select Case I
                    Case 0
                        Dim t As Single = (X - dx(2)) / (dx(2) - dx(0))
                        Y = dy(2) + t * (dy(2) - dy(0))
                    Case 1
                        Dim t As Single = (X - dx(0)) / (dx(2) - dx(0))
                        Y = dy(2) - t * (dy(2) - dy(0))
                    Case 2
                        Dim t As Single = (X - dx(0)) / (dx(2) - dx(0))
                        Y = dy(0) + t * (dy(2) - dy(0))
                    Case 3
                        Dim t As Single = (X - dx(2)) / (dx(2) - dx(0))
                        Y = dy(0) - t * (dy(2) - dy(0))
                    Case 4
                        Y = dy(0)
                    Case 5
                        Y = dy(2)
                    Case 6
                        X = dx(0)
                    Case 7
                        X = dx(2)
                End Select
            Else
                If I <= 3 Then
                    ' With Shift, offsets from the anchor corner are taken as fractions of the
                    ' current size. The smaller fraction is used on both axes, so the proportions
                    ' stay the same. Example: box 10×5, anchor (0,0), drag to (6,4) gives
                    ' fractions 0.6 and 0.8, and the result is (6,3).
                    If ShiftKeyDown() Then
                        Dim n As Integer = CInt(Choose(I + 1, 2, 3, 0, 1))
                        Dim xd As Single = (X - dx(n)) / (dx(2) - dx(0))
                        Dim yd As Single = (Y - dy(n)) / (dy(2) - dy(0))
                        Dim dx1 As Single = Math.Abs(xd)
                        Dim dy1 As Single = Math.Abs(yd)
                        If dx1 < dy1 Then
                            X = dx(n) + dx1 * Math.Sign(xd) * (dx(2) - dx(0))
                            Y = dy(n) + dx1 * Math.Sign(yd) * (dy(2) - dy(0))
                        Else
                            X = dx(n) + dy1 * Math.Sign(xd) * (dx(2) - dx(0))
                            Y = dy(n) + dy1 * Math.Sign(yd) * (dy(2) - dy(0))
                        End If
                    ElseIf CtrlKeyDown() Then
                        Dim n As Integer = CInt(Choose(I + 1, 2, 3, 0, 1))
                        Dim dx1 As Single = X - dx(n)
                        Dim dy1 As Single = Y - dy(n)
                        Dim dx2 As Single = Math.Abs(dx1)
                        Dim dy2 As Single = Math.Abs(dy1)
                        If dx2 < dy2 Then
                            Y = dy(n) + dx2 * Math.Sign(dy1)
                        Else
                            X = dx(n) + dy2 * Math.Sign(dx1)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a GDI region from the object's outline. Rendering is recorded into a path on a memory
    ''' DC, with a solid fill forced and pubRenderMetafile set. CloseFigure makes sure the last
    ''' figure is closed before PathToRegion.
    ''' </summary>
    Public Function MakeRegion(ByVal hdcRef As Integer) As Integer
        Dim hdc As Integer = CreateCompatibleDC(hdcRef)
        Dim tFillStyle As FillStyleConstants = FillStyle
        Dim tMetafile As Boolean = pubRenderMetafile
        pubRenderMetafile = True
        FillStyle = FillStyleConstants.FSSolid

        BeginPath(hdc)
        Render(hdc, Nothing, Nothing, Nothing, False)
        '--------------------------------------------------
        '新方式
        CloseFigure(hdc)
        '----------
        EndPath(hdc)
        ' The region handle returned belongs to the caller, and this method does not delete it.
        ' FillStyle and the metafile flag are put back afterwards.
        MakeRegion = PathToRegion(hdc)
        DeleteDC(hdc)
        FillStyle = tFillStyle
        pubRenderMetafile = tMetafile
        Exit Function
    End Function
    ''' <summary>
    ''' Same as MakeRegion, but it neither closes the last figure nor forces the fill style, so the
    ''' path keeps exactly what Render emitted.
    ''' </summary>
    Public Function MakeRegionNoClose(ByRef hdcRef As Integer) As Integer
        Dim hdc As Integer = CreateCompatibleDC(hdcRef)
        Dim tMetafile As Boolean = pubRenderMetafile
        pubRenderMetafile = True
        BeginPath(hdc)
        Render(hdc, Nothing, Nothing, Nothing, False)
        EndPath(hdc)
        MakeRegionNoClose = PathToRegion(hdc)
        DeleteDC(hdc)
        pubRenderMetafile = tMetafile
    End Function
    'V5.59
    Public Function FundamentalToLineObject() As Boolean
        ' Replaces this object with flattened polyline geometry taken from its own rendering: one
        ' line object, or a group of line objects, one per figure in the path.
        Dim w As MfPageObj
        Dim buf As MfMake
        With Me
            If .FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Function
            w = New MfPageObj
            Dim tLineStyle As Short = CShort(.m_LineStyle)
            Dim tFillStyle As Short = CShort(.m_FillStyle)
            Dim tLineWidth As Single = .m_LineWidth
            ' Rendering is done as a thin solid outline with no fill, so the path records only the
            ' shape's edges. The original styles are put back after the path is captured.
            .m_LineStyle = LineStyleConstants.Solid
            .m_FillStyle = FillStyleConstants.FSTransparent
            .m_LineWidth = 1
            Dim tScale As Single = pubRenderScaling
            Dim tMetafile As Boolean = pubRenderMetafile
            ' The scale is chosen so that the larger extent maps to about 32000 device units, with
            ' a cap of 10×. Example: sizes 8000×2000 give min(4, 16)=4, and a 100×100 object gives
            ' 320, which is cut to 10.
            Dim xScale As Single = 32000 / .SizeX
            If xScale > 32000 / .SizeY Then xScale = 32000 / .SizeY
            If xScale > 10 Then xScale = 10
            pubRenderScaling = xScale
            pubRenderMetafile = False
            Dim g As Graphics = frmMain.picWork.CreateGraphics
            Dim hdc As Integer = CreateCompatibleDC(g.GetHdc.ToInt32)
            g.ReleaseHdc()
            g.Dispose()

            BeginPath(hdc)
            If IsWin9x() Then Convert2Line = True
            Dim orgX As Single = .MinX
            Dim orgY As Single = .MinY
            Dim tRenderOffsetX As Single = .RenderOffsetX
            Dim tRenderOffsetY As Single = .RenderOffsetY
            ' The object is drawn shifted by −MinX/−MinY, so the path starts near the origin.
            ' Points are later divided by xScale and shifted back by orgX/orgY.
            .RenderOffsetX = -orgX
            .RenderOffsetY = -orgY
            Render(hdc, Nothing, Nothing, Nothing, False)
            .RenderOffsetX = tRenderOffsetX
            .RenderOffsetY = tRenderOffsetY
            Convert2Line = False
            EndPath(hdc)
            ' Flattening turns any curves in the path into line segments, so that only line points
            ' remain.
            FlattenPath(hdc)
            pubRenderScaling = tScale
            pubRenderMetafile = tMetafile
            .m_LineStyle = tLineStyle
            .m_FillStyle = tFillStyle
            .m_LineWidth = tLineWidth
            '--------------------------------------------------
            Dim cpt As Integer = GetPathN(hdc, 0, 0, 0)
            If cpt = 0 Then
                DeleteDC(hdc)
                Return False
            End If
            Dim dpt(,) As Integer = New Integer(cpt - 1, 1) {}
            Dim dty() As Byte = New Byte(cpt - 1) {}
            GetPath(hdc, dpt(0, 0), dty(0), cpt)
            DeleteDC(hdc)
            Dim n As Integer = 0
            For i As Integer = 0 To cpt - 1
                ' A type byte of PT_MOVETO (6) starts a new figure, so n counts figures after
                ' the first. The PT_CLOSEFIGURE bit (1) marks the last point of a closed figure.
                If i > 0 AndAlso (dty(i) And &H6) = &H6 Then n += 1
            Next
            .Caption = ""
            If .FundType <> "string" Then
                ' A single figure turns this object itself into a line. A point flagged as closing
                ' a figure gets the first point appended again, and Closed is set.
                If n = 0 Then
                    .FigType = FigTypeConstants.FIG_LINE
                    .FundType = vbNullString
                    .ClearData()
                    For j As Integer = 0 To cpt - 1
                        .AddData(orgX + dpt(j, 0) / xScale, orgY + dpt(j, 1) / xScale)
                        If dty(j) And &H1 Then
                            .AddData(.dx(0), .dy(0))
                            .Closed = True
                        End If
                    Next
                    .CalcPoints(False)
                Else
                    ' Several figures turn this object into a plain group. Each MOVETO starts a
                    ' new child, made as a copy of this object whose data is then cleared, and
                    ' each child is finished when the next figure begins. The last child is added
                    ' after the loop.
                    .FigType = FigTypeConstants.FIG_GROUP
                    .FundType = ""
                    For j As Integer = 0 To cpt - 1
                        If (dty(j) And &H6) = &H6 Then
                            If j > 0 Then
                                buf.CalcPoints(False)
                                AddMfChild(Me, buf)
                            End If
                            buf = New MfMake
                            Dim B As MfMake = buf
                            CopyObject(buf, False, False)
                            B.FigType = FigTypeConstants.FIG_LINE
                            B.FundType = vbNullString
                            B.ClearData()
                        End If
                        buf.AddData(orgX + dpt(j, 0) / xScale, orgY + dpt(j, 1) / xScale)
                        If dty(j) And &H1 Then
                            buf.AddData(buf.DataX(0), buf.DataY(0))
                            buf.Closed = True
                        End If
                    Next
                    buf.CalcPoints(False)
                    AddMfChild(Me, buf)
                End If
                Return True
            Else
                ' Text outlines become filled shapes in the text colour, with a hairline edge and
                ' a transparent background, so they look like the glyphs.
                .LineWidth = 0.01
                .LineStyle = LineStyleConstants.Solid
                .LineColor = .TextColor
                .FillStyle = FillStyleConstants.FSSolid
                .FillColor = .TextColor
                Dim tBkMode As Integer = CInt(.BkMode)
                .BkMode = BkModeConstants.BKM_TRANSPARENT
                If n = 0 Then
                    .FigType = FigTypeConstants.FIG_LINE
                    .FundType = vbNullString
                    .ClearData()
                    For j As Integer = 0 To cpt - 1
                        .AddData(orgX + dpt(j, 0) / xScale, orgY + dpt(j, 1) / xScale)
                        If dty(j) And &H1 Then
                            .AddData(.dx(0), .dy(0))
                            .Closed = True
                        End If
                    Next
                    .CalcPoints(False)
                    Return True
                Else
                    ' Several text figures become a polypolygon group. Before the first figure is
                    ' finished, head is this object, so by default every figure becomes a direct
                    ' child.
                    .FigType = FigTypeConstants.FIG_GROUP
                    .FundType = "polypolygon"
                    .Children.Clear()
                    Dim head As MfMake = Me
                    Dim cnt As Integer = 0
                    For j As Integer = 0 To cpt - 1
                        If (dty(j) And &H6) = &H6 Then
                            If j > 0 Then
                                buf.CalcPoints(False)
                                cnt += 1
                                If cnt = 1 Then
                                    ' With an opaque background, the first figure becomes a direct
                                    ' child drawn in the background colour with no line. A new
                                    ' copy, head, then takes every figure that follows. Example:
                                    ' three figures give child 1 in the background colour and
                                    ' figures 2 and 3 under head.
                                    If tBkMode = BkModeConstants.BKM_TRANSPARENT Then
                                        AddMfChild(head, buf)
                                    Else
                                        '最初のポリゴンだけ2色目と線色を背景色
                                        buf.LineStyle = LineStyleConstants.Invisible
                                        buf.LineColor = .BkColor
                                        buf.FillColor = .BkColor
                                        AddMfChild(Me, buf)
                                        head = New MfMake
                                        CopyObject(head, False, False)
                                        AddMfChild(Me, head)
                                    End If
                                Else
                                    AddMfChild(head, buf)
                                End If
                            End If
                            buf = New MfMake
                            Dim B As MfMake = buf
                            CopyObject(buf, False, False)
                            B.FigType = FigTypeConstants.FIG_LINE
                            B.FundType = vbNullString
                            B.ClearData()
                        End If
                        With buf
                            .AddData(orgX + dpt(j, 0) / xScale, orgY + dpt(j, 1) / xScale)
                            If dty(j) And &H1 Then
                                .AddData(.DataX(0), .DataY(0))
                                .Closed = True
                            End If
                        End With
                    Next
                    buf.CalcPoints(False)
                    AddMfChild(head, buf)
                    'V6.65c
                    If tBkMode <> BkModeConstants.BKM_TRANSPARENT Then .FundType = vbNullString
                End If
            End If
            Return True
        End With
    End Function
    'V6.05
    Public Function RenderAsLineObject(ByRef phdc As Integer) As Boolean
        If FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then Exit Function
        Dim buf As MfPageObj
        Dim w As MfMake
        buf = New MfPageObj
        Dim tLineStyle As Integer = m_LineStyle
        Dim tFillStyle As Integer = m_FillStyle
        Dim tLineWidth As Single = m_LineWidth
        Dim tCaption As String = Caption
        Dim tEchoNumEchos As Integer = EchoNumEchos
        m_LineStyle = LineStyleConstants.Solid
        m_FillStyle = FillStyleConstants.FSTransparent
        m_LineWidth = 0
        Caption = ""
        EchoNumEchos = 0
        Dim tScale As Single = pubRenderScaling
        Dim tRenderOffsetX As Single = RenderOffsetX
        Dim tRenderOffsetY As Single = RenderOffsetY
        ' With the render offset set to zero, the scale is based on MaxX/MaxY rather than on the
        ' sizes. It uses the same 32000 limit and the same 10× cap as the conversion above.
        Dim xScale As Single = 32000 / MaxX
        If xScale > 32000 / MaxY Then xScale = 32000 / MaxY
        If xScale > 10 Then xScale = 10
        pubRenderScaling = xScale
        RenderOffsetX = 0 : RenderOffsetY = 0
        Dim g As Graphics = frmMain.picWork.CreateGraphics
        ' The path is recorded directly on the work picture's own DC, and that DC is released only
        ' after the points have been read.
        Dim hdc As Integer = (g.GetHdc()).ToInt32
        BeginPath(hdc)
        If IsWin9x() Then Convert2Line = True
        pubInConvertToLine = True
        Render(hdc, Nothing, Nothing, Nothing, False)
        pubInConvertToLine = False
        Convert2Line = False
        EndPath(hdc)
        FlattenPath(hdc)
        pubRenderScaling = tScale
        RenderOffsetX = tRenderOffsetX
        RenderOffsetY = tRenderOffsetY
        m_LineStyle = tLineStyle
        m_FillStyle = tFillStyle
        m_LineWidth = tLineWidth
        '--------------------------------------------------
        Dim cpt As Integer = GetPathN(hdc, 0, 0, 0)
        ' An empty path draws nothing and still returns True.
        If cpt = 0 Then
            g.ReleaseHdc()
            g.Dispose()
            Caption = tCaption
            EchoNumEchos = tEchoNumEchos
            Return True
        End If
        Dim dpt(,) As Integer = New Integer(cpt - 1, 1) {}
        Dim dty() As Byte = New Byte(cpt - 1) {}
        GetPath(hdc, dpt(0, 0), dty(0), cpt)
        g.ReleaseHdc()
        g.Dispose()
        '--------------------------------------------------
        For i As Integer = 0 To cpt - 1
            ' Each MOVETO finishes the figure before it. If drawing that figure returns True, the
            ' method stops there and returns True. Otherwise, the result is the result of drawing
            ' the last figure.
            If (dty(i) And &H6) = &H6 Then
                If i > 0 Then
                    w.CalcPoints(False)
                    If w.Render(phdc, Nothing, Nothing, Nothing, False) Then
                        RenderAsLineObject = True
                        Caption = tCaption
                        EchoNumEchos = tEchoNumEchos
                        Exit Function
                    End If
                End If
                w = New MfMake
                With w
                    .SetRenderOffset(RenderOffsetX, RenderOffsetY)
                    ' Each piece copies this object's attributes and the current render offset,
                    ' with echoes turned off. Ellipse kinds become curve objects, and every other
                    ' kind becomes a line object.
                    CopyObject(w, True, False)
                    w.EchoNumEchos = 0
                    'V6.48
                    Select Case FundType
                        Case "ellipse", "oellipse", "dbl_ellipse"
                            .FigType = FigTypeConstants.FIG_CURVE
                        Case Else
                            .FigType = FigTypeConstants.FIG_LINE
                    End Select
                    .FundType = ""
                    .ClearData()
                End With
            End If
            ' The path points are divided by xScale only. Because the offset was zero while
            ' rendering, they are already in object coordinates.
            w.AddData(dpt(i, 0) / xScale, dpt(i, 1) / xScale)
            If dty(i) And &H1 Then
                w.AddData(w.DataX(0), w.DataY(0))
                w.Closed = True
            End If
        Next
        w.CalcPoints(False)
        RenderAsLineObject = w.Render(phdc, Nothing, Nothing, Nothing, False)
        Caption = tCaption
        EchoNumEchos = tEchoNumEchos
        Exit Function
    End Function
    Public Function GetRegion() As Integer
        '1995.8.24 パス記録で指定できるのは単純なポリゴンのみ
        '          よってdx()で定義されたポリゴンを直接呼び出して代用する
        '現状;    指定範囲がX方向、Y方向に平行な矩形である場合にうまく動作しない
        Dim i As Integer
        ' Points are rounded to integers for the polygon region. With fewer than two points, the
        ' function returns its default of zero.
        If dn >= 2 Then
            Dim ipt(0 To dn - 1, 1) As Integer
            For i = 0 To dn - 1
                ipt(i, 0) = CInt(dx(i))
                ipt(i, 1) = CInt(dy(i))
            Next
            GetRegion = CreatePolygonRgn(ipt(0, 0), dn, 2) 'Alternate = &H1&   'WINDING = &H2&
        End If

    End Function
    'V5.94
    Public Function GetArea() As Single
        Dim cnt As Integer
        Dim dd As Single

        ' Shoelace sum over the edges from point 0 to point dn−1. The edge from the last point
        ' back to the first is not added, so the full area needs the first point repeated at the
        ' end, as the conversions above do when they close a figure. Example:
        ' (0,0),(1,0),(1,1),(0,1),(0,0) sums to 2 and gives area 1.
        For cnt = 0 To dn - 2
            dd = dd + dx(cnt) * dy(cnt + 1) - dy(cnt) * dx(cnt + 1)
        Next
        GetArea = Math.Abs(dd) / 2
    End Function

End Class
