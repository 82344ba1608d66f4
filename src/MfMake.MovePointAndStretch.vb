' Edits and deforms a figure's vertex arrays dx/dy, which hold dn points, and passes the change on
' to linked figures. MovePoint moves one vertex. Rectangle-like types keep their four corners
' aligned and stretch their children. Chained figures drag the shared endpoint of MfPrev or
' MfNext, or of the head or tail of a closed chain. Bezier curves move or mirror their control
' points, and other polylines drop a vertex that lands on a neighbour. StretchGroup and
' StretchGroupNocalc map coordinates linearly from an old box to a new one down the Children tree.
' PlgHorz applies a shear, while ShowPlgHorz and ShowPlgVert only draw a sheared preview; all
' three walk the chain through MfPrev and MfNext and skip any figure whose Operated flag is
' already set, so that flag has to be cleared before a new pass.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Math

Partial Class MfMake

    ''' <summary>
    ''' Moves vertex nIndex to (X, Y). An index of -99 means the last vertex, and dn or dn+1 address
    ''' vector handles. Internal is True when a neighbour forwards its move here; it skips vector
    ''' handling, joint propagation and the chain-wide CalcPoints. When a move is refused, a message
    ''' is shown, pubErrorOccurred is set and the coordinates stay unchanged.
    ''' </summary>
    Public Sub MovePoint(nIndex As Integer, X As Single, Y As Single, Optional ByRef Internal As Boolean = False)

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If nIndex = -99 Then nIndex = dn - 1
        If dx(nIndex) = X And dy(nIndex) = Y Then Exit Sub
        ' For rectangle-like types, corners 0 to 3 run (lx,ly), (ux,ly), (ux,uy), (lx,uy), and
        ' indices 4 to 7 move a whole edge. Any such edit also turns WRAP_AUTOSIZE into
        ' WRAP_NOFOLD.
        If FigType >= FigTypeConstants.FIG_FUNDAMENTAL Then        ' 矩形系
            If WrapMode = WrapModeConstants.WRAP_AUTOSIZE Then WrapMode = WrapModeConstants.WRAP_NOFOLD
            Dim lx, ux, ly, uy As Single
            ' The old bounds are kept for two uses: to undo an edit that collapses the box, and as
            ' the source box when stretching children.
            lx = dx(0) : ly = dy(0) : ux = dx(2) : uy = dy(2)
            ' Each corner also updates its two neighbours so the box stays axis-aligned. Example:
            ' on box (0,0)-(10,10), moving corner 0 to (5,5) sets dx(0)=dx(3)=5 and dy(0)=dy(1)=5,
            ' giving (5,5)-(10,10).
            Select Case nIndex
                Case 0
                    dx(0) = X : dy(0) = Y : dy(1) = Y : dx(3) = X
                Case 1
                    dx(1) = X : dy(1) = Y : dy(0) = Y : dx(2) = X
                Case 2
                    dx(2) = X : dy(2) = Y : dx(1) = X : dy(3) = Y
                Case 3
                    dx(3) = X : dy(3) = Y : dx(0) = X : dy(2) = Y
                Case 4
                    dy(0) = Y : dy(1) = Y
                Case 5
                    dy(2) = Y : dy(3) = Y
                Case 6
                    dx(0) = X : dx(3) = X
                Case 7
                    dx(1) = X : dx(2) = X
            End Select
            ' Only zero width or zero height is rejected; an edge dragged past its opposite edge
            ' is accepted.
            If dx(0) = dx(1) Or dy(1) = dy(2) Then         '　押しつぶし
                dx(0) = lx : dy(0) = ly : dx(1) = ux : dy(1) = ly
                dx(2) = ux : dy(2) = uy : dx(3) = lx : dy(3) = uy
                GMsgBox("このオブジェクトの左端と右端、上端と下端に同じ座標は指定できません。", MsgBoxStyle.Information, "", Nothing, 0)
                pubErrorOccurred = True         ' Add 24.04.06
                Exit Sub
            End If
            CalcPoints(False)
            ' Children are mapped from the saved old box to the new one, and their arrow lengths
            ' are scaled as well.
            If FigType = FigTypeConstants.FIG_GROUP Then      ' グループの場合
                Dim mm As MfMake
                For Each mm In Children
                    mm.StretchGroup(lx, ux, ly, uy, dx(0), dx(2), dy(0), dy(2), False)
                Next
            End If
            Exit Sub
        End If
        If Not Internal Then    ' 全体を移動する場合は以下の処理を省略する
            ' ベクトルがかかるとき
            If nIndex >= dn Then
                If nIndex = dn Then
                    ' Index dn is the end handle when only VECTOR_END is set in UseVector;
                    ' otherwise it is the start handle. Index dn+1 always sets the end handle.
                    If (UseVector And VectorStyleConstants.VECTOR_START_END) = VectorStyleConstants.VECTOR_END Then
                        EndVecLength = (Int(Sqrt((dx(dn - 1) - X) ^ 2 + (dy(dn - 1) - Y) ^ 2) * 5) / 10) '小数点1の位以降を切り捨て
                        EndVector = (Int(Atan2((dy(dn - 1) - Y), (X - dx(dn - 1))) * 1800 / PI) / 10)    '小数点2以降を切り捨て
                    Else
                        StartVecLength = (Int(Sqrt((dx(0) - X) ^ 2 + (dy(0) - Y) ^ 2) * 5) / 10)
                        StartVector = (Int(Atan2((dy(0) - Y), (X - dx(0))) * 1800 / PI) / 10)
                    End If
                ElseIf nIndex = dn + 1 Then
                    EndVecLength = (Int(Sqrt((dx(dn - 1) - X) ^ 2 + (dy(dn - 1) - Y) ^ 2) * 5) / 10)
                    EndVector = (Int(Atan2((dy(dn - 1) - Y), (X - dx(dn - 1))) * 1800 / PI) / 10)
                End If

            End If
            ' 2点を結び付ける場合

            If nIndex = 0 Then  ' 始点

                ' A start vertex with no predecessor only joins something when the chain is
                ' closed; then MfTail's last vertex follows it. A lone two-vertex figure may not
                ' have both of its ends on the same point.
                If MfPrev Is Nothing Then
                    If dn = 2 AndAlso dx(dn - 1) = X AndAlso dy(dn - 1) = Y AndAlso MfNext Is Nothing Then
                        GMsgBox("頂点数が2個のときは、始点と終点を同一にすることはできません。", MsgBoxStyle.Information, "", Nothing, 0)
                        pubErrorOccurred = True     ' Add 24.04.06
                        Exit Sub
                    End If
                    If MfHead.Closed Then
                        ' The neighbour is moved first, with Internal set to True. A neighbour of
                        ' type FIG_FUNDAMENTAL or higher cannot follow, so the move is refused
                        ' before this figure changes.
                        If (MfTail.FigType < FigTypeConstants.FIG_FUNDAMENTAL) Then MfTail.MovePoint(-99, X, Y, True) Else _
                            GMsgBox("この点は関数の端点と結合されているので移動できません。", MsgBoxStyle.Information, "", Nothing, 0) : pubErrorOccurred = True : Exit Sub ' Add 24.04.06
                    End If
                Else
                    If (MfPrev.FigType < FigTypeConstants.FIG_FUNDAMENTAL) Then MfPrev.MovePoint(-99, X, Y, True) Else _
                        GMsgBox("この点は関数の端点と結合されているので移動できません。", MsgBoxStyle.Information, "", Nothing, 0) : pubErrorOccurred = True : Exit Sub ' Add 24.04.06
                End If
            End If
            ' This mirrors the start case. The end vertex drags MfNext's first vertex, or, in a
            ' closed chain with no MfNext, MfHead's first vertex.
            If nIndex = dn - 1 Then  ' 終点
                If MfNext Is Nothing Then
                    If dn = 2 AndAlso dx(0) = X AndAlso dy(0) = Y AndAlso MfPrev Is Nothing Then
                        GMsgBox("頂点数が2個のときは、始点と終点を同一にすることはできません。", MsgBoxStyle.Information, "", Nothing, 0)
                        pubErrorOccurred = True     ' Add 24.04.06
                        Exit Sub
                    End If
                    If MfHead.Closed Then
                        If (MfHead.FigType < FigTypeConstants.FIG_FUNDAMENTAL) Then MfHead.MovePoint(0, X, Y, True) Else _
                            GMsgBox("この点は関数の端点と結合されているので移動できません。", MsgBoxStyle.Information, "", Nothing, 0) : pubErrorOccurred = True : Exit Sub    ' Add 24.04.06
                    End If
                Else
                    If (MfNext.FigType < FigTypeConstants.FIG_FUNDAMENTAL) Then MfNext.MovePoint(0, X, Y, True) Else _
                        GMsgBox("この点は関数の端点と結合されているので移動できません。", MsgBoxStyle.Information, "", Nothing, 0) : pubErrorOccurred = True : Exit Sub    ' Add 24.04.06
                End If
            End If
        End If
        ' Set when the moved vertex is dropped, so that the final assignment of X and Y is
        ' skipped.
        Dim bMerged As Boolean
        ' Bezier 曲線の場合 V14->V15
        If FigType = FigTypeConstants.FIG_CURVE AndAlso _
                FundType = "bezier" Then
            Dim lx As Single = X - dx(nIndex)
            Dim ly As Single = Y - dy(nIndex)
            dx(nIndex) = X : dy(nIndex) = Y
            If (nIndex Mod 3) = 0 Then
                If nIndex < dn - 1 Then
                    dx(nIndex + 1) += lx : dy(nIndex + 1) += ly
                End If
                If nIndex > 0 Then
                    dx(nIndex - 1) += lx : dy(nIndex - 1) += ly
                End If
            End If
            ' Unless pubBezierAsymmetric is set, and only when there is more than one segment, the
            ' partner control point on the other side of the shared anchor is mirrored through it:
            ' partner = 2*anchor - moved. Example: with anchor 3 at (10,0), moving point 4 to
            ' (12,3) puts point 2 at (8,-3).
            If Not pubBezierAsymmetric AndAlso dn > 4 Then    ' 調整点のセンタリング
                Select Case nIndex Mod 3
                    Case 1
                        If nIndex > 1 Then
                            dx(nIndex - 2) = 2 * dx(nIndex - 1) - dx(nIndex)
                            dy(nIndex - 2) = 2 * dy(nIndex - 1) - dy(nIndex)
                        Else
                            ' Control point 1 has no partner inside the array. For a single closed
                            ' figure without NoPeriodic, the curve is treated as periodic, and
                            ' point dn-2 is mirrored through anchor 0.
                            If MfHead.Closed AndAlso MfPrev Is Nothing AndAlso MfNext Is Nothing AndAlso Not NoPeriodic Then    ' 周期性を仮定する
                                dx(dn - 2) = 2 * dx(nIndex - 1) - dx(nIndex)
                                dy(dn - 2) = 2 * dy(nIndex - 1) - dy(nIndex)
                            End If
                        End If
                    Case 2
                        If nIndex < dn - 2 Then
                            dx(nIndex + 2) = 2 * dx(nIndex + 1) - dx(nIndex)
                            dy(nIndex + 2) = 2 * dy(nIndex + 1) - dy(nIndex)
                        Else
                            ' In the same way, the last control point dn-2 wraps around to point
                            ' 1, which is mirrored through the last anchor.
                            If MfHead.Closed AndAlso MfPrev Is Nothing AndAlso MfNext Is Nothing AndAlso Not NoPeriodic Then    ' 周期性を仮定する
                                dx(1) = 2 * dx(nIndex + 1) - dx(nIndex)
                                dy(1) = 2 * dy(nIndex + 1) - dy(nIndex)
                            End If
                        End If
                End Select
            End If
        Else
            ' 隣接点と重なる場合、変数を削除する
            If nIndex > 0 AndAlso X = dx(nIndex - 1) AndAlso Y = dy(nIndex - 1) Then
                ' Landing exactly on the previous vertex removes the moved vertex by shifting the
                ' later vertices down one place. Example: with dn=4, moving vertex 2 onto vertex 1
                ' makes old vertex 3 the new vertex 2, and dn becomes 3. With only two vertices
                ' nothing is removed, but the flag still leaves the vertex where it was.
                If dn > 2 Then
                    For i As Integer = nIndex To dn - 2
                        dx(i) = dx(i + 1) : dy(i) = dy(i + 1)
                    Next
                    dn -= 1
                End If
                bMerged = True
            End If
            ' The same removal applies when the vertex lands on the following vertex. This test
            ' sees dn and the arrays as the previous test left them.
            If nIndex < dn - 1 AndAlso X = dx(nIndex + 1) AndAlso Y = dy(nIndex + 1) Then
                If dn > 2 Then
                    For i As Integer = nIndex To dn - 2
                        dx(i) = dx(i + 1) : dy(i) = dy(i + 1)
                    Next
                    dn -= 1
                End If
                bMerged = True
            End If
        End If
        If Not bMerged Then
            dx(nIndex) = X : dy(nIndex) = Y
        End If
        ' Neighbouring figures may have changed too, so every figure from MfHead along MfNext
        ' recomputes its display points.
        If Not Internal Then
            Dim m As MfMake = MfHead
            While Not m Is Nothing
                m.CalcPoints(False)
                m = m.MfNext
            End While
        End If

    End Sub

    ''' <summary>
    ''' Multiplies the font size by k through the whole Children tree. A zero or negative factor is
    ''' ignored.
    ''' </summary>
    Public Sub ScaleFontSize(k As Single)
        If k <= 0 Then Exit Sub
        FontSize *= k
        If ChildrenCount() > 0 Then

            For Each mm As MfMake In Children
                mm.ScaleFontSize(k)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Multiplies the line width by k through the whole Children tree. A zero or negative factor is
    ''' ignored.
    ''' </summary>
    Public Sub ScaleLineWidth(k As Single)
        If k <= 0 Then Exit Sub
        LineWidth *= k
        If ChildrenCount() > 0 Then

            For Each mm As MfMake In Children
                mm.ScaleLineWidth(k)
            Next
        End If

    End Sub
    ''' <summary>
    ''' グループ全体をある軸に関して拡大する。 V14.0 calc修正
    ''' </summary>
    ''' <param name="lx0">X座標の左側</param>
    ''' <param name="ux0">X座標の右側</param>
    ''' <param name="ly0">Y座標の左側</param>
    ''' <param name="uy0">Y座標の右側</param>
    ''' <param name="lx">拡大後のX座標の左側</param>
    ''' <param name="ux">拡大後のX座標の右側</param>
    ''' <param name="ly">拡大後のY座標の左側</param>
    ''' <param name="uy">拡大後のY座標の右側</param>
    ''' <param name="NoArrowScaling">真の場合、矢印・寸法線の縮小を全体の縮小比で行わない。</param>
    Public Sub StretchGroup(lx0 As Single, ux0 As Single, ly0 As Single, uy0 As Single, lx As Single, ux As Single, ly As Single, uy As Single, Optional ByRef NoArrowScaling As Boolean = False)

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        Dim kx As Double, ky As Double
        ' A source range of zero width keeps a factor of 1, which avoids division by zero.
        ' Example: old x 0..10 and new x 5..25 give kx = 2, so x = 4 maps to 5 + 2*4 = 13.
        If ux0 = lx0 Then kx = 1 Else kx = (ux - lx) / (ux0 - lx0)
        If uy0 = ly0 Then ky = 1 Else ky = (uy - ly) / (uy0 - ly0)
        For i As Integer = 0 To dn - 1
            ' A point exactly on the old upper bound is set straight to the new upper bound, so it
            ' lands on it exactly instead of through the rounded formula.
            If dx(i) = ux0 Then dx(i) = ux Else _
            dx(i) = lx + kx * (dx(i) - lx0)
            If dy(i) = uy0 Then dy(i) = uy Else _
                dy(i) = ly + ky * (dy(i) - ly0)
        Next
        '     01.2.9 ベクトルについては倍率を打ち切る。
        If Not NoArrowScaling Then
            ' ArrowLength does not follow the coordinate map. Its factor depends on the direction
            ' of the segment the arrow sits on.
            If ArrowStyle <> 0 Then
                Dim conn As Boolean = False
                ' When ArrowStyle Mod BIN100 is 6, the first segment of MfHead decides: a vertical
                ' segment uses kx and a horizontal one uses ky.
                If ArrowStyle Mod BIN100 = 6 Then
                    ' 矢印に結び付けられている場合
                    Dim x1 As Double = MfHead(0)
                    Dim y1 As Double = MfHead.DataY(0)
                    Dim x2 As Double = MfHead(1)
                    Dim y2 As Double = MfHead.DataY(1)
                    If x1 = x2 Then        ' added 09.08.26
                        ArrowLength = ArrowLength * kx
                    ElseIf y1 = y2 Then
                        ArrowLength = ArrowLength * ky
                    Else
                        If ky = 1 Then
                            ArrowLength = ArrowLength * kx
                        ElseIf kx = 1 Then        ' added 15.01.06
                            ArrowLength = ArrowLength * ky
                        Else
                            ' This branch handles a slanted segment with both axes scaled.
                            ' Example: kx=2 and ky=4 give sqrt(20)/sqrt(2), about 3.16.
                            ArrowLength = ArrowLength * Sqrt(kx ^ 2 + ky ^ 2) / Sqrt(2)
                        End If
                    End If
                    conn = True
                End If
                ' If the first test did not match and ArrowStyle \ BIN100 is 6, the last segment
                ' of MfTail decides in the same way.
                If Not conn And ArrowStyle \ BIN100 = 6 Then
                    ' 矢印に結び付けられている場合
                    Dim n As Integer = MfTail.DataCount()
                    Dim x1 As Double = MfTail(n - 1)
                    Dim y1 As Double = MfTail.DataY(n - 1)
                    Dim x2 As Double = MfTail(n - 2)
                    Dim y2 As Double = MfTail.DataY(n - 2)
                    If x1 = x2 Then
                        ArrowLength = ArrowLength * kx
                    ElseIf y1 = y2 Then
                        ArrowLength = ArrowLength * ky
                    Else
                        If ky = 1 Then
                            ArrowLength = ArrowLength * kx
                        ElseIf kx = 1 Then        ' added 15.01.06
                            ArrowLength = ArrowLength * ky
                        Else
                            ArrowLength = ArrowLength * Sqrt(kx ^ 2 + ky ^ 2) / Sqrt(2)
                        End If
                    End If
                    conn = True
                End If
                ' When neither test matched, only the two factors decide.
                If Not conn Then
                    If ky = 1 Then
                        ArrowLength = ArrowLength * kx
                    ElseIf kx = 1 Then        ' added 15.01.06
                        ArrowLength = ArrowLength * ky
                    Else
                        ArrowLength = ArrowLength * Sqrt(kx ^ 2 + ky ^ 2) / Sqrt(2)
                        ' 2.2 とりあえず矢印長さを対角線の
                    End If
                End If
            End If

        End If

        ' Children receive the same boxes, so every nested figure is mapped relative to the outer
        ' box, not its own.
        CalcPoints(False)
        If ChildrenCount() > 0 Then
            For Each mm As MfMake In Children
                mm.StretchGroup(lx0, ux0, ly0, uy0, lx, ux, ly, uy, NoArrowScaling)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Applies the same linear map, but without the upper-bound snap, arrow scaling or CalcPoints,
    ''' and with Single factors. Display points stay stale until CalcPoints runs, for example
    ''' through CalcPointsAfter.
    ''' </summary>
    Public Sub StretchGroupNocalc(lx0 As Single, ux0 As Single, ly0 As Single, uy0 As Single, lx As Single, ux As Single, ly As Single, uy As Single)
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        Dim kx As Single, ky As Single

        If ux0 = lx0 Then kx = 1 Else kx = (ux - lx) / (ux0 - lx0)
        If uy0 = ly0 Then ky = 1 Else ky = (uy - ly) / (uy0 - ly0)
        For i As Integer = 0 To dn - 1
            dx(i) = lx + kx * (dx(i) - lx0)
            dy(i) = ly + ky * (dy(i) - ly0)
        Next
        If ChildrenCount() > 0 Then
            For Each mm As MfMake In Children
                mm.StretchGroupNocalc(lx0, ux0, ly0, uy0, lx, ux, ly, uy)
            Next
        End If

    End Sub
    ' 表示のための座標データ計算ルーチン
    Public Sub CalcPointsAfter()
        ' Recomputes display points for this figure and then, depth first, for every descendant.
        CalcPoints(False)
        If ChildrenCount() = 0 Then Exit Sub
        For Each mf As MfMake In Children
            mf.CalcPointsAfter()
        Next

    End Sub

    ''' <summary>
    ''' Shears horizontally about the line y = Y, so x gains TanR*(y - Y). Example: with TanR 0.5
    ''' and Y 10, the point (4, 20) becomes (9, 20). Operated is set before anything else, so each
    ''' figure, data sources included, is handled once while the walk spreads through MfPrev and
    ''' MfNext.
    ''' </summary>
    Public Sub PlgHorz(Y As Single, TanR As Single)
        If Operated Then Exit Sub
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        Select Case FigType
            ' Only types 1 and 2 have their own vertices sheared here. Other non-group types are
            ' only recomputed and passed on.
            Case 1, 2
                For i As Integer = 0 To dn - 1
                    dx(i) = dx(i) + TanR * (dy(i) - Y)
                Next
            Case FigTypeConstants.FIG_GROUP
                ' Plain and polypolygon groups shear their children and refresh their range. Other
                ' groups end at once, skipping CalcPoints and the neighbours.
                If FundType = "" Or FundType = "polypolygon" Then
                    For Each mm As MfMake In Children
                        mm.PlgHorz(Y, TanR)
                    Next
                    GetChildrenRange()
                Else
                    GoTo L100
                End If
        End Select
        CalcPoints(True)
        If Not MfPrev Is Nothing Then MfPrev.PlgHorz(Y, TanR)
        If Not MfNext Is Nothing Then MfNext.PlgHorz(Y, TanR)
L100:
    End Sub

    ''' <summary>
    ''' Draws a preview of the horizontal shear on phdc without changing the data. The reference
    ''' line vy is the middle of MinY2 and MaxY2, MinY2 itself, pubGuideY, or ValueY.
    ''' </summary>
    Public Sub ShowPlgHorz(phdc As Integer, TanR As Single, nDeformMode As DeformModeConstants, Optional ValueY As Single = 0, Optional bNoMarker As Boolean = False)
        If Operated Then Exit Sub
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        Dim vy As Single
        Select Case nDeformMode
            Case DeformModeConstants.DEFORMMODE_CENTER
                vy = (MinY2() + MaxY2()) / 2
            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                vy = MinY2()
            Case DeformModeConstants.DEFORMMODE_GUIDE
                vy = pubGuideY
            Case DeformModeConstants.DEFORMMODE_VALUE
                vy = ValueY
        End Select

        ' Selects a one-pixel pen in LineColor. DeleteObject(SelectObject(...)) later restores the
        ' old pen and deletes this one, and the group branch does the same before jumping out.
        Dim MyPen As Integer = CreatePen(PS_SOLID, 1, LineColor)
        Dim hOldPen As Integer = SelectObject(phdc, MyPen)
        Select Case FigType
            ' Curves and functions draw their computed zpx/zpy points, and lines draw an open
            ' polyline of their vertices. Other types draw a closed outline back to vertex 0. All
            ' coordinates are scaled by ZoomCanvas.
            Case FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                Dim x1 As Single = zpx(0) + TanR * (zpy(0) - vy) : Dim y1 As Single = zpy(0)
                MoveToEx(phdc, ZoomCanvas * x1, ZoomCanvas * y1, 0)
                For i As Integer = 1 To zn - 1
                    Dim x2 As Single = zpx(i) + TanR * (zpy(i) - vy) : Dim y2 As Single = zpy(i)
                    LineTo(phdc, ZoomCanvas * x2, ZoomCanvas * y2)
                Next
            Case FigTypeConstants.FIG_LINE
                Dim x1 As Single = dx(0) + TanR * (dy(0) - vy) : Dim y1 As Single = dy(0)
                MoveToEx(phdc, ZoomCanvas * x1, ZoomCanvas * y1, 0)
                For i As Integer = 1 To dn - 1
                    Dim x2 As Single = dx(i) + TanR * (dy(i) - vy) : Dim y2 As Single = dy(i)
                    LineTo(phdc, ZoomCanvas * x2, ZoomCanvas * y2)
                Next
            Case FigTypeConstants.FIG_GROUP
                If FundType = "" Or FundType = "polypolygon" Then
                    For Each mf As MfMake In Children
                        ' Children share this figure's vy through DEFORMMODE_VALUE, so the whole
                        ' group shears about one line. Their markers are suppressed.
                        mf.ShowPlgHorz(phdc, TanR, DeformModeConstants.DEFORMMODE_VALUE, vy, True)
                    Next
                Else
                    DeleteObject(SelectObject(phdc, hOldPen))
                    GoTo L100
                End If
            Case Else
                Dim x1 As Single = dx(0) + TanR * (dy(0) - vy) : Dim y1 As Single = dy(0)
                MoveToEx(phdc, ZoomCanvas * x1, ZoomCanvas * y1, 0)
                For i As Integer = 1 To dn - 1
                    Dim x2 As Single = dx(i) + TanR * (dy(i) - vy) : Dim y2 As Single = dy(i)
                    LineTo(phdc, ZoomCanvas * x2, ZoomCanvas * y2)
                Next
                Dim x0 As Single = dx(0) + TanR * (dy(0) - vy) : Dim y0 As Single = dy(0)
                LineTo(phdc, ZoomCanvas * x0, ZoomCanvas * y0)
        End Select
        DeleteObject(SelectObject(phdc, hOldPen))
        ' Vertex markers are circles of radius 2. For curves, the last marker index n is dnn-1,
        ' dnn-2 or dnn-3, depending on pubShowVector and UseVector.
        If Not bNoMarker Then
            Dim n As Integer
            If FigType = FigTypeConstants.FIG_CURVE Then
                If pubShowVector Then
                    Select Case UseVector
                        Case VectorStyleConstants.VECTOR_START_END
                            n = dnn - 1
                        Case VectorStyleConstants.VECTOR_START, VectorStyleConstants.VECTOR_END
                            n = dnn - 2
                        Case Else
                            n = dnn - 3
                    End Select
                Else
                    n = dnn - 3
                End If
            Else
                n = dnn - 1
            End If
            For i As Integer = 0 To n
                Dim xx As Single = dx(i) + TanR * (dy(i) - vy) : Dim yy As Single = dy(i)
                Circ(phdc, ZoomCanvas * xx, ZoomCanvas * yy, 2)
            Next
        End If
        ' Neighbours get the original mode and value, so in CENTER or LEFTTOP mode each neighbour
        ' computes its own reference line.
        If Not MfPrev Is Nothing Then MfPrev.ShowPlgHorz(phdc, TanR, nDeformMode, ValueY, False)
        If Not MfNext Is Nothing Then MfNext.ShowPlgHorz(phdc, TanR, nDeformMode, ValueY, False)
L100:
    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of ShowPlgHorz: y gains TanR*(x - vx). vx is the middle of
    ''' MinX2 and MaxX2, MinX2 itself, pubGuideX, or ValueX.
    ''' </summary>
    Public Sub ShowPlgVert(phdc As Integer, TanR As Single, nDeformMode As DeformModeConstants, Optional ValueX As Single = 0, Optional bNoMarker As Boolean = False)
        If Operated Then Exit Sub
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        Dim vx As Single
        Select Case nDeformMode
            Case DeformModeConstants.DEFORMMODE_CENTER
                vx = (MinX2() + MaxX2()) / 2
            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                vx = MinX2()
            Case DeformModeConstants.DEFORMMODE_GUIDE
                vx = pubGuideX
            Case DeformModeConstants.DEFORMMODE_VALUE
                vx = ValueX
        End Select


        Dim MyPen As Integer = CreatePen(PS_SOLID, 1, LineColor)
        Dim hOldPen As Integer = SelectObject(phdc, MyPen)
        Select Case FigType
            Case FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                Dim x1 As Single = zpx(0) : Dim y1 As Single = zpy(0) + TanR * (zpx(0) - vx)
                MoveToEx(phdc, ZoomCanvas * x1, ZoomCanvas * y1, 0)
                For i As Integer = 1 To zn - 1
                    Dim x2 As Single = zpx(i) : Dim y2 As Single = zpy(i) + TanR * (zpx(i) - vx)
                    LineTo(phdc, ZoomCanvas * x2, ZoomCanvas * y2)
                Next
            Case FigTypeConstants.FIG_LINE
                Dim x1 As Single = dx(0) : Dim y1 As Single = dy(0) + TanR * (dx(0) - vx)
                MoveToEx(phdc, ZoomCanvas * x1, ZoomCanvas * y1, 0)
                For i As Integer = 1 To dn - 1
                    Dim x2 As Single = dx(i) : Dim y2 As Single = dy(i) + TanR * (dx(i) - vx)
                    LineTo(phdc, ZoomCanvas * x2, ZoomCanvas * y2)
                Next
            Case FigTypeConstants.FIG_GROUP
                If FundType = "" Or FundType = "polypolygon" Then
                    For Each mf As MfMake In Children
                        ' Children share vx and have their markers suppressed, so the group shears
                        ' about one vertical line.
                        mf.ShowPlgVert(phdc, TanR, DeformModeConstants.DEFORMMODE_VALUE, vx, True)
                    Next
                Else
                    DeleteObject(SelectObject(phdc, hOldPen))
                    GoTo L100
                End If
            Case Else
                Dim x1 As Single = dx(0) : Dim y1 As Single = dy(0) + TanR * (dx(0) - vx)
                MoveToEx(phdc, ZoomCanvas * x1, ZoomCanvas * y1, 0)
                For i As Integer = 1 To dn - 1
                    Dim x2 As Single = dx(i) : Dim y2 As Single = dy(i) + TanR * (dx(i) - vx)
                    LineTo(phdc, ZoomCanvas * x2, ZoomCanvas * y2)
                Next
                Dim x0 As Single = dx(0) : Dim y0 As Single = dy(0) + TanR * (dx(0) - vx)
                LineTo(phdc, ZoomCanvas * x0, ZoomCanvas * y0)
        End Select

        DeleteObject(SelectObject(phdc, hOldPen))
        If Not bNoMarker Then
            Dim n As Integer
            If FigType = FigTypeConstants.FIG_CURVE Then
                If pubShowVector Then
                    Select Case UseVector
                        Case VectorStyleConstants.VECTOR_START_END
                            n = dnn - 1
                        Case VectorStyleConstants.VECTOR_START, VectorStyleConstants.VECTOR_END
                            n = dnn - 2
                        Case Else
                            n = dnn - 3
                    End Select
                Else
                    n = dnn - 3
                End If
            Else
                n = dnn - 1
            End If
            ' Markers get the same vertical shear as the outline, so they sit on the previewed
            ' vertices.
            For i As Integer = 0 To n
                Dim xx As Single = dx(i)
                Dim yy As Single = dy(i) + TanR * (dx(i) - vx)
                Circ(phdc, ZoomCanvas * xx, ZoomCanvas * yy, 2)
            Next
        End If
        If Not MfPrev Is Nothing Then MfPrev.ShowPlgVert(phdc, TanR, nDeformMode, ValueX, False)
        If Not MfNext Is Nothing Then MfNext.ShowPlgVert(phdc, TanR, nDeformMode, ValueX, False)
L100:
    End Sub

End Class
