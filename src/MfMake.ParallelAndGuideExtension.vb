' Adds geometry edits and queries to the figure class: an offset copy of polylines, tests for
' which edit commands apply, snapping chain endpoints onto horizontal or vertical guides,
' remapping points between rectangles, hit-testing lines and curves, and releasing links and GDI
' handles. Figures form a tree through Children and MfParent. At each level they also form a
' doubly linked chain through MfPrev and MfNext, running from MfHead to MfTail, and several
' methods walk these links instead of their own data. Points live in the parallel arrays dx and dy
' with dn used entries, and methods that change coordinates finish by calling CalcPoints or
' CalcPointsAll.
Partial Friend Class MfMake

    ''' <summary>
    ''' Builds a new line offset by distance d to the left of the direction of travel, along the
    ''' normal (-dy, dx), and hands it to AddMfItem. Groups recurse into their children, while data
    ''' sources and d = 0 do nothing. Most output vertices are where the two neighbouring edges meet
    ''' after each edge is shifted sideways. A shifted edge with slope a keeps that slope, and its
    ''' intercept moves by d * length / (x extent).
    ''' </summary>
    Public Sub CreateParallel(ByVal d As Single)
        Dim m As MfMake
        Dim i, ix, nv As Integer
        Dim c1, d1, c2, d2, v1, v2 As Single
        Dim c3, d3, v3 As Single
        Dim a0, b0, a1, b1 As Single
        Dim ds, dss As Single
        If FigType = FigTypeConstants.FIG_DATASOURCE OrElse d = 0 Then Exit Sub
        ' A group falls through after recursing, but its own type is not FIG_LINE, so only its
        ' line descendants get offset copies.
        If FigType = FigTypeConstants.FIG_GROUP Then
            Dim child As MfMake
            For Each child In Children
                child.CreateParallel(d)
            Next
        End If
        If FigType = FigTypeConstants.FIG_LINE Then
            m = New MfMake
            ' The copy takes this figure's style, and its points are added below, one output point
            ' per input vertex.
            CopyStyle(m, Me)
            With m
                .FigType = FigTypeConstants.FIG_LINE
                If Closed Then
                    .Closed = True
                    ' The last stored point is left out and indices wrap modulo nv, so each of the
                    ' nv remaining vertices gets one offset corner; e.g. dn = 5 gives nv = 4, and
                    ' i = -1..2 visits vertices 0..3.
                    nv = dn - 1
                    For i = -1 To nv - 1
                        ' d is the previous vertex (wrapping to nv - 1 for vertex 0), c is the
                        ' current vertex and v is the next one.
                        ix = i
                        If ix < 0 Then ix = nv - 1
                        d1 = dx(ix)
                        d2 = dy(ix)
                        ix = i + 1
                        If ix >= nv Then ix = ix - nv
                        c1 = dx(ix)
                        c2 = dy(ix)
                        ix = i + 2
                        If ix >= nv Then ix = ix - nv
                        v1 = dx(ix)
                        v2 = dy(ix)
                        ' When both adjacent edges are vertical, the corner just moves sideways by
                        ' d to the left of the travel direction and keeps its y.
                        If c1 = d1 And v1 = c1 Then
                            ' 一点
                            c3 = c1 - Math.Sign(c2 - d2) * d
                            d3 = c2
                        ElseIf c1 = d1 Then
                            ' 交わった直線
                            c3 = c1 - Math.Sign(c2 - d2) * d
                            ' The incoming edge is vertical, so its offset is the line x = c3, and
                            ' the corner lies where that meets the shifted outgoing edge y = b1 *
                            ' x + a1 + dss; note that b1 is the slope and a1 the intercept.
                            b1 = (v2 - c2) / (v1 - c1)
                            a1 = c2 - b1 * c1
                            dss = d * Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2) / (v1 - c1)
                            d3 = b1 * c3 + a1 + dss
                        ElseIf v1 = c1 Then
                            ' 交わった直線
                            c3 = c1 - Math.Sign(v2 - c2) * d
                            a0 = (c2 - d2) / (c1 - d1)
                            b0 = d2 - a0 * d1
                            ds = d * Math.Sqrt((c1 - d1) ^ 2 + (c2 - d2) ^ 2) / (c1 - d1)
                            d3 = a0 * c3 + b0 + ds
                        Else
                            ' General case: a0 and b1 are the slopes and b0 and a1 the intercepts
                            ' of the incoming and outgoing edges; ds and dss turn the
                            ' perpendicular distance d into vertical intercept shifts.
                            a0 = (c2 - d2) / (c1 - d1) : b0 = d2 - a0 * d1
                            ds = d * Math.Sqrt((c1 - d1) ^ 2 + (c2 - d2) ^ 2) / (c1 - d1)
                            b1 = (v2 - c2) / (v1 - c1) : a1 = c2 - b1 * c1
                            dss = d * Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2) / (v1 - c1)

                            ' Equal slopes mean the edges are collinear and the shifted lines
                            ' never cross, so the vertex is pushed along the outgoing edge's left
                            ' normal instead.
                            If a0 = b1 Then
                                ' 延長線
                                v3 = d / Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2)
                                c3 = c1 - v3 * (v2 - c2)
                                d3 = c2 + v3 * (v1 - c1)
                            Else
                                ' 交点計算
                                c3 = -(b0 - a1 + ds - dss) / (a0 - b1)
                                d3 = a0 * c3 + b0 + ds
                            End If
                        End If
                        .AddData(c3, d3)
                    Next
                Else
                    ' For an open line, the first endpoint moves along the first edge's left
                    ' normal; e.g. (0,0) to (10,0) with d = 1 gives v3 = 0.1 and the point (0,1).
                    ' At least two points are required.
                    d1 = dx(0) : d2 = dy(0) : c1 = dx(1) : c2 = dy(1)
                    v3 = d / Math.Sqrt((c1 - d1) ^ 2 + (c2 - d2) ^ 2)
                    .AddData(d1 - v3 * (c2 - d2), d2 + v3 * (c1 - d1))
                    ' Interior vertices 1 to dn - 2 use the same corner rules as the closed case,
                    ' without wrap-around.
                    For i = 0 To dn - 3
                        d1 = dx(i) : d2 = dy(i) : c1 = dx(i + 1) : c2 = dy(i + 1)
                        v1 = dx(i + 2) : v2 = dy(i + 2)
                        If c1 = d1 And v1 = c1 Then
                            ' 一点
                            c3 = c1 - Math.Sign(c2 - d2) * d
                            d3 = c2
                        ElseIf c1 = d1 Then
                            ' 交わった直線
                            c3 = c1 - Math.Sign(c2 - d2) * d
                            b1 = (v2 - c2) / (v1 - c1)
                            a1 = c2 - b1 * c1
                            dss = d * Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2) / (v1 - c1)
                            d3 = b1 * c3 + a1 + dss
                        ElseIf v1 = c1 Then
                            ' 交わった直線
                            c3 = c1 - Math.Sign(v2 - c2) * d
                            a0 = (c2 - d2) / (c1 - d1)
                            b0 = d2 - a0 * d1
                            ds = d * Math.Sqrt((c1 - d1) ^ 2 + (c2 - d2) ^ 2) / (c1 - d1)
                            d3 = a0 * c3 + b0 + ds
                        Else
                            a0 = (c2 - d2) / (c1 - d1) : b0 = d2 - a0 * d1
                            ds = d * Math.Sqrt((c1 - d1) ^ 2 + (c2 - d2) ^ 2) / (c1 - d1)
                            b1 = (v2 - c2) / (v1 - c1) : a1 = c2 - b1 * c1
                            dss = d * Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2) / (v1 - c1)

                            If a0 = b1 Then
                                ' 延長線
                                v3 = d / Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2)
                                c3 = c1 - v3 * (v2 - c2)
                                d3 = c2 + v3 * (v1 - c1)
                            Else
                                ' 交点計算
                                c3 = -(b0 - a1 + ds - dss) / (a0 - b1)
                                d3 = a0 * c3 + b0 + ds
                            End If
                        End If
                        m.AddData(c3, d3)
                    Next
                    ' The last endpoint is offset along the last edge's normal, so an open result
                    ' has exactly dn points.
                    i = dn - 2 : c1 = dx(i) : c2 = dy(i) : v1 = dx(i + 1) : v2 = dy(i + 1)
                    v3 = d / Math.Sqrt((v1 - c1) ^ 2 + (v2 - c2) ^ 2)
                    .AddData(v1 - v3 * (v2 - c2), v2 + v3 * (v1 - c1))
                End If

                ' The copy is recalculated only after all its points are in, and only then passed
                ' to AddMfItem.
                .CalcPoints(False)
            End With
            AddMfItem(m)
        End If
    End Sub

    ''' <summary>
    ''' For a group only direct children are checked, unlike CanAlignPoints, so a line inside a
    ''' nested group does not count; other types return False.
    ''' </summary>
    Public Function CanCreateParallel() As Boolean
        If FigType = FigTypeConstants.FIG_LINE Then CanCreateParallel = True : Exit Function
        If FigType = FigTypeConstants.FIG_GROUP Then
            Dim child As MfMake
            For Each child In Children
                If child.FigType = FigTypeConstants.FIG_LINE Then CanCreateParallel = True : Exit Function
            Next
        End If
    End Function

    ''' <summary>
    ''' Lines and curves qualify, and a group qualifies when any descendant does, found by
    ''' recursion.
    ''' </summary>
    Public Function CanAlignPoints() As Boolean
        If FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then CanAlignPoints = True : Exit Function
        If FigType = FigTypeConstants.FIG_GROUP Then
            Dim child As MfMake
            For Each child In Children
                If child.CanAlignPoints Then CanAlignPoints = True : Exit Function
            Next
        End If
    End Function

    ''' <summary>
    ''' Cutting needs a figure outside any chain with more than two points. For a plain group (empty
    ''' FundType), one line or curve child with more than two points is enough, but the chain test
    ''' is made on the group itself.
    ''' </summary>
    Public Function CanCut() As Boolean
        If FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
            If MfPrev Is Nothing And MfNext Is Nothing Then
                CanCut = dn > 2
            End If
        ElseIf FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                Dim child As MfMake
                For Each child In Children
                    If child.FigType = FigTypeConstants.FIG_LINE Or child.FigType = FigTypeConstants.FIG_CURVE Then
                        If MfPrev Is Nothing And MfNext Is Nothing Then
                            If child.DataCount > 2 Then CanCut = True : Exit Function
                        End If
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Bezier data stores one vertex plus three points per cubic piece, so 7 points give (7 - 1) \
    ''' 3 + 1 = 3 vertices; every other kind counts each stored point.
    ''' </summary>
    Public Function VertexCount() As Integer
        If FigType = FigTypeConstants.FIG_CURVE AndAlso FundType = "bezier" Then
            VertexCount = (dn - 1) \ 3 + 1
        Else
            VertexCount = dn
        End If
    End Function

    ''' <summary>
    ''' Single figures follow the same rules as CanCut. A plain group qualifies only when it holds
    ''' exactly one child and that child can be divided.
    ''' </summary>
    Public Function CanDivide() As Boolean
        If FigType = FigTypeConstants.FIG_LINE OrElse _
                FigType = FigTypeConstants.FIG_CURVE Then
            If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
                CanDivide = dn > 2
            End If
        ElseIf FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" AndAlso ChildrenCount() = 1 Then
                ' Children is indexed from 1 here.
                CanDivide = Children(1).CanDivide
            End If
        End If
    End Function

    ''' <summary>
    ''' Whether the figure is closed is read from the chain head. When the last point differs from
    ''' the first, as judged by IsZero on each coordinate, a copy of the first point is appended and
    ''' points are recalculated. dn must be at least 1.
    ''' </summary>
    Public Sub CloseIfNecessary()
        If MfHead.Closed Then
            If Not (IsZero(dx(0), dx(dn - 1)) And IsZero(dy(0), dy(dn - 1))) Then
                AddData(dx(0), dy(0)) : CalcPoints(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A curve with no FundType counts as a spline, while IsBezier checks for the named bezier
    ''' kind.
    ''' </summary>
    Public Function IsSpline() As Boolean
        IsSpline = (FigType = FigTypeConstants.FIG_CURVE And Len(FundType) = 0)
    End Function

    ''' <summary>
    ''' Searches the whole subtree: groups recurse and return True at the first spline found.
    ''' </summary>
    Public Function ContainSpline() As Boolean
        If FigType = FigTypeConstants.FIG_GROUP Then
            Dim child As MfMake
            For Each child In Children
                If child.ContainSpline Then ContainSpline = True : Exit Function
            Next
        Else
            ContainSpline = FigType = FigTypeConstants.FIG_CURVE And Len(FundType) = 0
        End If
    End Function

    Public Function IsBezier() As Boolean
        IsBezier = (FigType = FigTypeConstants.FIG_CURVE And FundType = "bezier")
    End Function

    ''' <summary>
    ''' Returns the y of the first point whose segment covers X in [dx(i), dx(i+1)), without
    ''' interpolation; e.g. dx = 0,5,10 and dy = 3,7,9 give 7 for X = 6. Segments that run toward
    ''' smaller x never match, and no match returns 0.
    ''' </summary>
    Public Function CrossX(ByVal X As Single) As Single
        Dim i As Integer
        For i = 0 To dn - 2
            If dx(i) <= X And X < dx(i + 1) Then
                CrossX = dy(i) : Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Tests whether the bounding box overlaps the rectangle (lx,ly)-(ux,uy): boxes that only touch
    ''' still count, and any fully separating side returns False.
    ''' </summary>
    Public Function FitInArea(ByVal lx As Single, ByVal ly As Single, ByVal ux As Single, ByVal uy As Single) As Boolean
        If dxmax < lx Then Exit Function
        If ux < dxmin Then Exit Function
        If dymax < ly Then Exit Function
        If uy < dymin Then Exit Function
        FitInArea = True
    End Function

    ''' <summary>
    ''' Climbs to the topmost parent first, then walks that level's chain from MfHead through
    ''' MfNext, so the answer covers every linked figure at the top of the tree, not only this one.
    ''' </summary>
    Public Function FitInAreaRelatives(ByVal lx As Single, ByVal ly As Single, _
                        ByVal ux As Single, ByVal uy As Single) As Boolean
        Dim m As MfMake
        If MfParent Is Nothing Then
            m = MfHead
            Do
                If m.FitInArea(lx, ly, ux, uy) Then
                    FitInAreaRelatives = True : Exit Function
                End If
                m = m.MfNext
            Loop Until m Is Nothing
        Else
            FitInAreaRelatives = MfParent.FitInAreaRelatives(lx, ly, ux, uy)
        End If
    End Function

    Public Sub ExtendToGuideY(ByVal ToY As Single)
        ' ガイドの水平線に両端点を補正する。
        Dim c1, d1, c2, d2, v1, v2, w1, w2 As Single
        Dim n As Integer, bExtendHead As Boolean, bExtendTail As Boolean
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        With MfHead
            ' Only the first two points of the head and the last two of the tail are read, so each
            ' of them must hold at least two points.
            c1 = .DataX(0) : d1 = .DataY(0) : c2 = .DataX(1) : d2 = .DataY(1)
            ' The head qualifies only when it is a line and point 0 lies between point 1 and the
            ' guide in y; an end already past the guide or pointing away is left alone.
            bExtendHead = (.FigType = FigTypeConstants.FIG_LINE And ((d1 < ToY And d2 < d1) Or (d1 > ToY And d2 > d1)))
        End With
        With MfTail
            n = .DataCount
            v1 = .DataX(n - 1) : v2 = .DataY(n - 1)
            w1 = .DataX(n - 2) : w2 = .DataY(n - 2)
            bExtendTail = (.FigType = FigTypeConstants.FIG_LINE And ((v2 < ToY And w2 < v2) Or (v2 > ToY And w2 > v2)))
        End With
        ' When this figure is the chain head, only its own first point moves; the tail branch
        ' below mirrors this for the chain's last figure.
        If MfPrev Is Nothing And MfNext IsNot Nothing Then
            If bExtendHead Then
                ' The point is extended linearly along the first segment; e.g. point 0 at (2,2),
                ' point 1 at (0,0) and ToY = 4 give x = 0 + 2 * 4 / 2 = 4.
                dx(0) = c2 + (c1 - c2) * (ToY - d2) / (d1 - d2) : dy(0) = ToY
                CalcPointsAll() : Exit Sub
            End If
        End If
        If MfPrev IsNot Nothing And MfNext Is Nothing Then
            If bExtendTail Then
                dx(n - 1) = w1 + (v1 - w1) * (ToY - w2) / (v2 - w2) : dy(n - 1) = ToY
                CalcPointsAll() : Exit Sub
            End If
        End If
        ' For a standalone or middle figure with both ends eligible, only the end nearer the guide
        ' in y moves, and a tie goes to the tail because the comparison is strict.
        If bExtendHead And bExtendTail Then
            If Math.Abs(d1 - ToY) < Math.Abs(v2 - ToY) Then
                MfHead.DataX(0) = c2 + (c1 - c2) * (ToY - d2) / (d1 - d2) : MfHead.DataY(0) = ToY
                MfHead.CalcPointsAll()
            Else
                MfTail.DataX(n - 1) = w1 + (v1 - w1) * (ToY - w2) / (v2 - w2) : MfTail.DataY(n - 1) = ToY
                MfTail.CalcPointsAll()
            End If
            Exit Sub
        End If
        If bExtendHead Then
            MfHead.DataX(0) = c2 + (c1 - c2) * (ToY - d2) / (d1 - d2) : MfHead.DataY(0) = ToY
            MfHead.CalcPointsAll() : Exit Sub
        End If
        If bExtendTail Then
            MfTail.DataX(n - 1) = w1 + (v1 - w1) * (ToY - w2) / (v2 - w2) : MfTail.DataY(n - 1) = ToY
            MfTail.CalcPointsAll()
        End If
    End Sub

    ''' <summary>
    ''' Makes the same eligibility tests as ExtendToGuideY without changing anything; d1 and d2 are
    ''' reused for the tail's second-to-last point once the head test is done.
    ''' </summary>
    Public Function CanExtendToGuideY(ByVal ToY As Single) As Boolean
        Dim c1, d1, c2, d2, v1, v2 As Single
        Dim n As Integer, bExtendHead As Boolean, bExtendTail As Boolean
        With MfHead
            c1 = .DataX(0) : d1 = .DataY(0) : c2 = .DataX(1) : d2 = .DataY(1)
            bExtendHead = (.FigType = FigTypeConstants.FIG_LINE And ((d1 < ToY And d2 < d1) Or (d1 > ToY And d2 > d1)))
        End With
        With MfTail
            n = .DataCount
            v1 = .DataX(n - 1) : v2 = .DataY(n - 1)
            d1 = .DataX(n - 2) : d2 = .DataY(n - 2)
            bExtendTail = (.FigType = FigTypeConstants.FIG_LINE And ((v2 < ToY And d2 < v2) Or (v2 > ToY And d2 > v2)))
        End With
        CanExtendToGuideY = bExtendHead Or bExtendTail
    End Function

    ''' <summary>
    ''' Counterpart of ExtendToGuideY for a vertical guide: the same head, tail and chain-position
    ''' rules apply, with x compared against ToX and y interpolated.
    ''' </summary>
    Public Sub ExtendToGuideX(ByVal ToX As Single)
        Dim c1, d1, c2, d2, v1, v2, w1, w2 As Single
        Dim n As Integer, bExtendHead As Boolean, bExtendTail As Boolean
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        With MfHead
            c1 = .DataX(0) : d1 = .DataY(0) : c2 = .DataX(1) : d2 = .DataY(1)
            bExtendHead = (.FigType = FigTypeConstants.FIG_LINE And ((c1 < ToX And c2 < c1) Or (c1 > ToX And c2 > c1)))
        End With
        With MfTail
            n = .DataCount
            v1 = .DataX(n - 1) : v2 = .DataY(n - 1)
            w1 = .DataX(n - 2) : w2 = .DataY(n - 2)
            bExtendTail = (.FigType = FigTypeConstants.FIG_LINE And ((v1 < ToX And w1 < v1) Or (v1 > ToX And w1 > v1)))
        End With
        If MfPrev Is Nothing And MfNext IsNot Nothing Then
            If bExtendHead Then
                ' e.g. point 0 at (2,1), point 1 at (0,0) and ToX = 4 give y = 0 + 1 * (4 - 0) /
                ' (2 - 0) = 2.
                dx(0) = ToX : dy(0) = d2 + (d1 - d2) * (ToX - c2) / (c1 - c2)
                CalcPointsAll() : Exit Sub
            End If
        End If
        If MfPrev IsNot Nothing And MfNext Is Nothing Then
            If bExtendTail Then
                dx(n - 1) = ToX : dy(n - 1) = w2 + (v2 - w2) * (ToX - w1) / (v1 - w1)
                CalcPointsAll() : Exit Sub
            End If
        End If
        If bExtendHead And bExtendTail Then
            ' When both ends qualify, the end nearer ToX in x wins, and a tie goes to the tail.
            If Math.Abs(c1 - ToX) < Math.Abs(v1 - ToX) Then
                MfHead.DataX(0) = ToX : MfHead.DataY(0) = d2 + (d1 - d2) * (ToX - c2) / (c1 - c2)
                MfHead.CalcPointsAll()
            Else
                MfTail.DataX(n - 1) = ToX : MfTail.DataY(n - 1) = w2 + (v2 - w2) * (ToX - w1) / (v1 - w1)
                MfTail.CalcPointsAll()
            End If
            Exit Sub
        End If
        If bExtendHead Then
            MfHead.DataX(0) = ToX : MfHead.DataY(0) = d2 + (d1 - d2) * (ToX - c2) / (c1 - c2)
            MfHead.CalcPointsAll() : Exit Sub
        End If
        If bExtendTail Then
            MfTail.DataX(n - 1) = ToX : MfTail.DataY(n - 1) = w2 + (v2 - w2) * (ToX - w1) / (v1 - w1)
            MfTail.CalcPointsAll()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same tests as ExtendToGuideX without moving any point.
    ''' </summary>
    Public Function CanExtendToGuideX(ByVal ToX As Single) As Boolean
        Dim c1, d1, c2, d2, v1, v2 As Single
        Dim n As Integer, bExtendHead As Boolean, bExtendTail As Boolean
        With MfHead
            c1 = .DataX(0) : d1 = .DataY(0) : c2 = .DataX(1) : d2 = .DataY(1)
            bExtendHead = (.FigType = FigTypeConstants.FIG_LINE And ((c1 < ToX And c2 < c1) Or (c1 > ToX And c2 > c1)))
        End With
        With MfTail
            n = .DataCount
            v1 = .DataX(n - 1) : v2 = .DataY(n - 1)
            d1 = .DataX(n - 2) : d2 = .DataY(n - 2)
            bExtendTail = (.FigType = FigTypeConstants.FIG_LINE And ((v1 < ToX And d1 < v1) Or (v1 > ToX And d1 > v1)))
        End With
        CanExtendToGuideX = bExtendHead Or bExtendTail
    End Function

    ''' <summary>
    ''' Paints the figure's bounding box, scaled by ZoomCanvas, with a pattern brush made from
    ''' frmMain.imgPat, in two PatBlt passes with different raster operations; data sources and axis
    ''' groups are skipped.
    ''' </summary>
    Public Sub Shadow(ByVal hdc As Integer)
        Dim hBr, hBrOld As Integer
        Dim hBit As Integer

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "axis" Then Exit Sub
        End If

        ' 背景
        hBit = CInt(CType(frmMain.imgPat.Image, Bitmap).GetHbitmap)

        hBr = CreatePatternBrush(hBit)
        ' If the brush cannot be created, the bitmap handle from GetHbitmap is still freed before
        ' leaving.
        If hBr = 0 Then
            DeleteObject(hBit)
            Exit Sub
        End If

        hBrOld = SelectObject(hdc, hBr)
        PatBlt(hdc, ZoomCanvas * dxmin, ZoomCanvas * dymin, _
            ZoomCanvas * (dxmax - dxmin), ZoomCanvas * (dymax - dymin), _
            &H550009)
        PatBlt(hdc, ZoomCanvas * dxmin, ZoomCanvas * dymin, _
            ZoomCanvas * (dxmax - dxmin), ZoomCanvas * (dymax - dymin), _
            &H5A0049)
        ' The previous brush is selected back before the new one is deleted, because GDI objects
        ' must not be deleted while selected into a device context.
        SelectObject(hdc, hBrOld)
        DeleteObject(hBr)
        DeleteObject(hBit)
    End Sub

    ''' <summary>
    ''' Draws the scaled bounding box with whatever pen and brush the device context currently
    ''' holds.
    ''' </summary>
    Public Sub Frame(ByVal hdc As Integer)
        Rectangle(hdc, dxmin * ZoomCanvas, dymin * ZoomCanvas, dxmax * ZoomCanvas, dymax * ZoomCanvas)
    End Sub

    ''' <summary>
    ''' True only for a closed figure that is not part of a chain.
    ''' </summary>
    Private Function ThisClosed() As Boolean
        If Closed Then
            If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
                ThisClosed = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Hands back the stored fx and fy range fields as they are, without recomputing them.
    ''' </summary>
    Public Sub GetRangeXY(ByRef RangeX1 As Single, ByRef RangeX2 As Single, ByRef RangeY1 As Single, ByRef RangeY2 As Single)
        RangeX1 = fxMin : RangeX2 = fxMax : RangeY1 = fyMin : RangeY2 = fyMax
    End Sub

    Public Sub GetRangeXYZ(ByRef RangeX1 As Single, ByRef RangeX2 As Single, _
                            ByRef RangeY1 As Single, ByRef RangeY2 As Single, _
                            ByRef RangeZ1 As Single, ByRef RangeZ2 As Single)
        RangeX1 = fxMin : RangeX2 = fxMax : RangeY1 = fyMin : RangeY2 = fyMax
        RangeZ1 = fzMin : RangeZ2 = fzMax
    End Sub

    ''' <summary>
    ''' Maps each point from the rectangle (sx1,sy1)-(sx2,sy2) onto (dx1,dy1)-(dx2,dy2) axis by
    ''' axis; e.g. sx1 = 0, sx2 = 10, dx1 = 100 and dx2 = 120 give wt = 2, so x = 5 becomes 110.
    ''' </summary>
    Public Sub TransformAllPoints(ByVal sx1 As Single, ByVal sy1 As Single, ByVal sx2 As Single, ByVal sy2 As Single, _
                                    ByVal dx1 As Single, ByVal dy1 As Single, ByVal dx2 As Single, ByVal dy2 As Single)
        Dim i As Integer
        Dim wt, ht As Single
        Dim ax As Single, ay As Single
        Dim vd, vp As Single
        ' 4点の(横１，縦１)-(横２，縦２)から(横１，縦１)-(横２，縦２)へ
        ' 座標の変形
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        ' Fundamental figures keep their size, so vd and vp save the width and height before the
        ' mapping.
        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            vd = dx(1) - dx(0)
            vp = dy(2) - dy(0)
        End If
        ' データ選択
        wt = (dx2 - dx1) / (sx2 - sx1) : ht = (dy2 - dy1) / (sy2 - sy1)
        For i = 0 To dn - 1
            dx(i) = dx1 + wt * (dx(i) - sx1)
            dy(i) = dy1 + ht * (dy(i) - sy1)
        Next
        ' The mapping moves only the anchor chosen by the text alignment, and the box is rebuilt
        ' at its saved size around it: points 0 and 1 share one y, points 2 and 3 the other, and 3
        ' shares x with 0 while 2 shares x with 1.
        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            Select Case m_TextAlign And TextAlignConstants.TA_HORZ_MASK
                Case TextAlignConstants.TA_HCENTER
                    ax = (dx(0) + dx(1)) / 2 : dx(0) = ax - vd / 2 : dx(1) = ax + vd / 2
                Case TextAlignConstants.TA_LEFT
                    dx(1) = dx(0) + vd
                Case TextAlignConstants.TA_RIGHT
                    dx(0) = dx(1) - vd
            End Select
            ' StartVector and EndVector are applied once, as x and y offsets, and then reset to
            ' zero.
            If StartVector <> 0 Then dx(0) = dx(0) + StartVector : dx(1) = dx(1) + StartVector : StartVector = 0
            dx(2) = dx(1)
            dx(3) = dx(0)
            Select Case m_TextAlign And TextAlignConstants.TA_VERT_MASK
                Case TextAlignConstants.TA_VCENTER
                    ay = (dy(0) + dy(2)) / 2 : dy(0) = ay - vp / 2 : dy(2) = ay + vp / 2
                Case TextAlignConstants.TA_TOP
                    ' The mapped dy(0) is kept, and only the opposite edge is set from the saved
                    ' height.
                    dy(0) = dy(0) : dy(2) = dy(0) + vp
                Case TextAlignConstants.TA_BOTTOM
                    dy(2) = dy(2) : dy(0) = dy(2) - vp
            End Select
            If EndVector <> 0 Then dy(0) = dy(0) + EndVector : dy(2) = dy(2) + EndVector : EndVector = 0
            dy(1) = dy(0)
            dy(3) = dy(2)
        End If
        CalcPoints(False)
    End Sub

    ''' <summary>
    ''' Copies this figure's point arrays, counts and bounds into mDestination through CopyData,
    ''' along with ThreeDDistance.
    ''' </summary>
    Public Sub ThreeDMoveData(ByRef mDestination As MfMake)
        mDestination.CopyData(dn, dnn, dx, dy, UBound(dx), dxmin, dymin, dxmax, dymax)
        mDestination.ThreeDDistance = ThreeDDistance
    End Sub

    ''' <summary>
    ''' Exchanges only the first two points, so dn must be at least 2.
    ''' </summary>
    Public Sub SwapPoints()
        Dim ax As Single
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        ax = dx(0) : dx(0) = dx(1) : dx(1) = ax
        ax = dy(0) : dy(0) = dy(1) : dy(1) = ax
    End Sub

    ''' <summary>
    ''' Mirrors every point across the line y = x; the bounds fields are not updated here.
    ''' </summary>
    Public Sub SwapDataXY()
        Dim i As Integer, ax As Single
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        For i = 0 To dn - 1
            ax = dx(i) : dx(i) = dy(i) : dy(i) = ax
        Next
    End Sub

    ''' <summary>
    ''' Raw copy of 4 bytes per Single from dx(0) into the caller's buffer starting at lpArray.
    ''' lpArray must be the first element of an array with room for nElements values, and nElements
    ''' must not exceed the stored points.
    ''' </summary>
    Public Sub GetXData(ByRef lpArray As Single, ByVal nElements As Integer)
        RtlMoveMemorySS(lpArray, dx(0), 4 * nElements)
    End Sub

    Public Sub SetLineProps(ByVal nLineStyle As LineStyleConstants, ByVal vLineWidth As Single, ByVal cLineColor As Integer)
        LineStyle = nLineStyle : LineWidth = vLineWidth : LineColor = cLineColor
    End Sub

    ''' <summary>
    ''' Double overload that makes the same assignments.
    ''' </summary>
    Public Sub SetLineProps(ByVal nLineStyle As LineStyleConstants, ByVal vLineWidth As Double, ByVal cLineColor As Integer)
        LineStyle = nLineStyle : LineWidth = vLineWidth : LineColor = cLineColor
    End Sub

    ''' <summary>
    ''' Returns the index of the segment closest to (X,Y), found by sampling 1000 positions per
    ''' segment, or -1. Only squared distances under 100 (within 10 units) count, and ties keep the
    ''' earlier segment.
    ''' </summary>
    Public Function Online2(ByVal X As Single, ByVal Y As Single) As Integer
        Dim i As Integer, j As Integer
        Dim dsx As Double = X, dsy As Double = Y
        Dim dlong1 As Double, dlong2 As Double
        Dim ax, ay As Double
        Dim vt() As Single
        Dim vu() As Single, vv() As Single
        Online2 = -1
        If FigType = FigTypeConstants.FIG_LINE Then
            dlong1 = 100
            For i = 0 To dn - 2
                For j = 0 To 999
                    ax = (dx(i) * (1000 - j) + dx(i + 1) * j) / 1000 - dsx
                    ay = (dy(i) * (1000 - j) + dy(i + 1) * j) / 1000 - dsy
                    dlong2 = ax * ax + ay * ay
                    If dlong2 < dlong1 Then
                        dlong1 = dlong2 : Online2 = i
                    End If
                Next
            Next
        ElseIf FigType = FigTypeConstants.FIG_CURVE Then
            If FundType = "bezier" Then
                dlong1 = 100
                ' Bezier pieces start every third point, so the index returned is the first
                ' control point of the nearest cubic piece.
                For i = 0 To dn - 4 Step 3
                    For j = 0 To 999
                        ax = Bezier(dx, i, j / 1000#) - dsx
                        ay = Bezier(dy, i, j / 1000#) - dsy
                        dlong2 = ax * ax + ay * ay
                        If dlong2 < dlong1 Then
                            dlong1 = dlong2 : Online2 = i
                        End If
                    Next
                Next
            Else
                dlong1 = 100
                ' SplineSub fills the parameter and coefficient arrays that SplInt2 then
                ' evaluates, separately for x and y.
                SplineSub(vt, vv, vu)
                For i = 0 To dn - 2
                    For j = 0 To 999
                        ax = SplInt2(vt, dx, vv, i, j / 1000#) - dsx
                        ay = SplInt2(vt, dy, vu, i, j / 1000#) - dsy
                        dlong2 = ax * ax + ay * ay
                        If dlong2 < dlong1 Then
                            dlong1 = dlong2 : Online2 = i
                        End If
                    Next
                Next
            End If
        End If
        ' The last point is checked on its own and wins with index dn - 1 when it is nearer. For
        ' other figure types dlong1 is still 0, so nothing beats it and -1 is returned.
        ax = dx(dn - 1) - dsx : ay = dy(dn - 1) - dsy
        dlong2 = ax * ax + ay * ay
        If dlong2 < dlong1 Then
            dlong1 = dlong2 : Online2 = dn - 1
        End If
    End Function

    ''' <summary>
    ''' True when m is anywhere in this figure's chain, this figure included, compared by reference.
    ''' </summary>
    Public Function IsConnectedWith(ByRef m As MfMake) As Boolean
        Dim MfTra As MfMake
        MfTra = MfHead
        Do
            If m Is MfTra Then
                IsConnectedWith = True : Exit Function
            End If
            MfTra = MfTra.MfNext
        Loop Until MfTra Is Nothing
    End Function

    Public Function IsConnected() As Boolean
        If MfNext IsNot Nothing Then
            IsConnected = True
        ElseIf MfPrev IsNot Nothing Then
            IsConnected = True
        End If
    End Function

    Private Sub Class_Terminate_Renamed()
        Terminate()
    End Sub

    ''' <summary>
    ''' Breaks every link so figures no longer refer to each other: neighbours' back-pointers are
    ''' cleared, children that point here lose their parent, and the GDI bitmap is deleted. On Error
    ''' Resume Next keeps later steps running if one fails.
    ''' </summary>
    Public Sub Terminate()
        On Error Resume Next
        If hBitmap <> 0 Then DeleteObject(hBitmap) : hBitmap = 0
        If MfPrev IsNot Nothing Then MfPrev.MfNext = Nothing : MfPrev = Nothing
        If MfNext IsNot Nothing Then MfNext.MfPrev = Nothing : MfNext = Nothing
        If MfParent IsNot Nothing Then MfParent = Nothing
        If MfOldParent IsNot Nothing Then MfOldParent = Nothing
        If Children IsNot Nothing Then
            ' ChildrenCount is used as a Boolean, so any nonzero count enters.
            If ChildrenCount() Then
                Dim m As MfMake
                For Each m In Children
                    If m.MfParent Is Me Then
                        m.MfParent = Nothing
                    End If
                Next
                Children = Nothing
            End If
        End If
        If sctl IsNot Nothing Then sctl = Nothing
    End Sub

    ''' <summary>
    ''' True when every child is a line, which includes an empty group.
    ''' </summary>
    Public Function IsChildrenLine() As Boolean
        Dim child As MfMake
        For Each child In Children
            If child.FigType <> FigTypeConstants.FIG_LINE Then
                Exit Function
            End If
        Next
        IsChildrenLine = True
    End Function

    ''' <summary>
    ''' Maps the figure type to a short name: pointers get no name, and any error leaves whatever
    ''' name has been set so far.
    ''' </summary>
    Public Function GetName() As String
        On Error GoTo L0
        Select Case FigType
            Case FigTypeConstants.FIG_POINTER
            Case FigTypeConstants.FIG_LINE
                GetName = "line"
            Case FigTypeConstants.FIG_CURVE
                GetName = "curve"
            Case FigTypeConstants.FIG_FUNDAMENTAL
                Select Case FundType
                    Case "table"
                        GetName = "table"
                    Case Else
                        GetName = "fund"
                End Select
            Case FigTypeConstants.FIG_FUNC1
                GetName = "func1"
            Case FigTypeConstants.FIG_FUNC2
                GetName = "func2"
            Case FigTypeConstants.FIG_GROUP
                Dim ft As Integer, p As Boolean, f As Boolean
                Select Case FundType
                    ' These group kinds are named by their FundType directly.
                    Case "bargraph", "bunpu", "axis", "parenthesis", "threed", "draw"
                        GetName = FundType
                        Exit Function
                End Select
                ' Other groups are named after their children's common type, and the first
                ' mismatch makes the name a plain "group".
                For Each m As MfMake In Children
                    If p = False Then
                        ft = m.FigType : p = True
                    Else
                        If m.FigType <> ft Then
                            f = True : Exit For
                        End If
                    End If
                Next
                If f Then
                    GetName = "group" : Exit Function
                End If
                Select Case ft
                    Case FigTypeConstants.FIG_LINE
                        GetName = "gline"
                    Case FigTypeConstants.FIG_CURVE
                        GetName = "gcurve"
                    Case FigTypeConstants.FIG_FUNDAMENTAL
                        GetName = "gfund"
                    Case FigTypeConstants.FIG_FUNC1
                        GetName = "gfunc1"
                    Case FigTypeConstants.FIG_FUNC2
                        GetName = "gfunc2"
                    Case Else
                        GetName = "group"
                End Select
        End Select
L0:
    End Function

End Class
