' Adds triangle-center constructions to the main form: for a selected triangle it draws segments
' to the circumcenter, the orthocenter, the centroid or a user-chosen excenter, or it adds the
' nine-point circle. Every command follows the same path. It takes MfActive, looking through a
' plain group with exactly one child, and accepts only a tri* fundamental shape or a closed
' four-point line. It reads the three vertices and computes the point, and only then calls
' SetUndo, inserts the new items with AddMfItemAfter, calls Redraw and sets bEditFlag. New
' segments copy MfTemplate's style, with an invisible line style turned solid. The orthocenter is
' found as the circumcenter of the triangle with vertices P1+P2-P3, P2+P3-P1 and P3+P1-P2, so the
' same circumcenter formula is reused.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Menu items declared WithEvents so the Handles clauses below can route their clicks to the
    ''' centroid, excenter and nine-point commands.
    ''' </summary>
    Friend WithEvents MenuDrawGravitationalCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDrawSideCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDrawNinePoints As System.Windows.Forms.ToolStripMenuItem

    '作図メニューコマンド：直線の直交
    Private Sub DoMenuPlaceRightLines()
        ' Draws three segments, each from the midpoint of a side to the circumcenter, where the
        ' perpendicular bisectors meet. bInappropriate starts False, so only the failing branches
        ' below set it, and a valid closed line passes without touching it.
        Dim bInappropriate As Boolean
        Dim MfTri As MfMake
        Dim P1X, P1Y As Double
        Dim TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y As Double
        Dim a, b, Men1, Men2, Men3 As Double

        '対象となる要素を取り出す

        If MfActive Is Nothing Then
            bInappropriate = True
        Else
            With MfActive

                '現在アクティブな要素の状態によって、選択されるオブジェクトは異なる
                If (.FigType = FigTypeConstants.FIG_GROUP) And (.FundType = "") Then
                    ' A plain group (empty FundType) holding exactly one child is looked through
                    ' to that child, indexed from 1. Any other group stays the target and is
                    ' rejected below because its FigType is FIG_GROUP.
                    If .ChildrenCount() = 1 Then
                        MfTri = .Children(1)
                    Else
                        MfTri = MfActive
                    End If
                Else
                    MfTri = MfActive
                End If

                With MfTri
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

                        Select Case .FundType
                            ' Only the four fundamental triangle shapes qualify; the matching
                            ' GetTriangle* call below supplies their vertices.
                            Case "triup", "tridown", "trileft", "triright"
                                bInappropriate = False
                            Case Else
                                bInappropriate = True
                        End Select

                    ' A line counts as a triangle only with exactly four points whose first and
                    ' last are exactly equal, with no tolerance, e.g. (0,0),(4,0),(1,3),(0,0); the
                    ' closing point is then ignored.
                    ElseIf .FigType = FigTypeConstants.FIG_LINE Then
                        '閉じた図形で、始点と終点が等しいか

                        If .DataCount <> 4 Then
                            bInappropriate = True
                        ElseIf (.DataX(0) <> .DataX(3)) Or (.DataY(0) <> .DataY(3)) Then
                            bInappropriate = True
                        End If
                    Else

                        ' Any other figure type is rejected, including a group that was not looked
                        ' through.
                        bInappropriate = True

                    End If
                End With

            End With
        End If

        ' Rejection only shows the usage message; nothing has been changed or recorded at this
        ' point.
        If bInappropriate = True Then

            GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に外心（辺の垂直二等分線の交点）を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub

        End If

        '直線を三角形の図形に変換する

        With MfTri
            ' Validation guarantees that exactly one of these four cases matches a fundamental
            ' shape, so the vertices are always set.
            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                Select Case .FundType
                    Case "triup"

                        .GetTriangleUp(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "tridown"

                        .GetTriangleDown(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "trileft"

                        .GetTriangleLeft(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "triright"

                        .GetTriangleRight(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                End Select
            Else
                '実際にデータが設定されている点を求める。

                TriP1X = .DataX(0)
                ' Points 0 to 2 are the distinct vertices; point 3 repeats point 0.
                TriP1Y = .DataY(0)
                TriP2X = .DataX(1)
                TriP2Y = .DataY(1)
                TriP3X = .DataX(2)
                TriP3Y = .DataY(2)

            End If
        End With

        '正しく描けるかどうかを調べる
        Men1 = Math.Sqrt((TriP2X - TriP3X) * (TriP2X - TriP3X) + (TriP2Y - TriP3Y) * (TriP2Y - TriP3Y))
        Men2 = Math.Sqrt((TriP3X - TriP1X) * (TriP3X - TriP1X) + (TriP3Y - TriP1Y) * (TriP3Y - TriP1Y))
        Men3 = Math.Sqrt((TriP1X - TriP2X) * (TriP1X - TriP2X) + (TriP1Y - TriP2Y) * (TriP1Y - TriP2Y))

        ' a is twice the signed area and b always equals -a, since both expand to the same six
        ' products with opposite signs. Either being zero therefore means the vertices are
        ' collinear and no circumcenter exists. Example (0,0),(4,0),(1,3): a = 12, b = -12.
        a = (TriP2X - TriP1X) * (TriP3Y - TriP2Y) - (TriP2X - TriP3X) * (TriP1Y - TriP2Y)
        b = (TriP2Y - TriP1Y) * (TriP3X - TriP2X) - (TriP2Y - TriP3Y) * (TriP1X - TriP2X)

        '垂直二等分線の交点を求める

        Men1 = TriP1X * TriP1X + TriP1Y * TriP1Y
        ' Men1 to Men3 now hold each vertex's squared distance from the origin, the only form in
        ' which they enter the formula below.
        Men2 = TriP2X * TriP2X + TriP2Y * TriP2Y
        Men3 = TriP3X * TriP3X + TriP3Y * TriP3Y

        ' Only an exact zero is rejected; nearly collinear vertices pass and put the center very
        ' far away.
        If a = 0 Or b = 0 Then
            GMsgBox("外心は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
            Exit Sub
        Else

            ' Solves the two perpendicular-bisector equations directly. Example (0,0),(4,0),(1,3)
            ' with Men = 0, 16, 10: P1X = (3*16 - 0*6)/2/12 = 2 and P1Y = ((1-4)*16 -
            ' (0-4)*6)/2/(-12) = 1, so the center (2,1) is √5 from every vertex.
            P1X = ((TriP3Y - TriP2Y) * (Men2 - Men1) - (TriP1Y - TriP2Y) * (Men2 - Men3)) / 2 / a
            P1Y = ((TriP3X - TriP2X) * (Men2 - Men1) - (TriP1X - TriP2X) * (Men2 - Men3)) / 2 / b

        End If

        ' SetUndo comes after every check has passed and before the first item is added.
        SetUndo(Nothing)

        Dim MfNew As New MfMake


        ' Each segment takes the template's style; an invisible template line style is switched to
        ' solid.
        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' Runs from the midpoint of side 1-2 to the circumcenter, both narrowed to Single:
            ' (2,0) to (2,1) in the example. Each segment is handed to AddMfItemAfter with MfTri
            ' as the anchor.
            .AddData(CType((TriP1X + TriP2X) / 2, Single), CType((TriP1Y + TriP2Y) / 2, Single))
            .AddData(CType(P1X, Single), CType(P1Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake


        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' Starts at the midpoint of side 2-3. In a right triangle this midpoint is the
            ' circumcenter itself, e.g. (1,1) for (0,0),(2,0),(0,2), so the segment has zero
            ' length.
            .AddData(CType((TriP2X + TriP3X) / 2, Single), CType((TriP2Y + TriP3Y) / 2, Single))
            .AddData(CType(P1X, Single), CType(P1Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' Runs from the midpoint of side 3-1 to the circumcenter.
            .AddData(CType((TriP3X + TriP1X) / 2, Single), CType((TriP3Y + TriP1Y) / 2, Single))
            .AddData(CType(P1X, Single), CType(P1Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        ' A single Redraw follows all three insertions; bEditFlag is set only on this successful
        ' path.
        Redraw(False)
        bEditFlag = True

    End Sub


    ''' <summary>
    ''' The menu name from GetMenuName is placed in the shared pubDialogTitle only while the command
    ''' runs and is cleared afterwards, so it does not carry over into later commands.
    ''' </summary>
    Private Sub MenuDrawPerpendicularCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawPerpendicularCenter.Click

        '20040825 追加
        pubDialogTitle = GetMenuName(MenuDrawPerpendicularCenter)
        DoMenuPlacePerpendiculars()
        pubDialogTitle = ""

    End Sub

    '作図メニューコマンド：垂心
    Private Sub DoMenuPlacePerpendiculars()
        ' Draws a segment from each vertex to the orthocenter, where the altitudes meet.
        Dim bInappropriate As Boolean
        Dim MfTri As MfMake
        Dim P1X, P1Y, P2X, P2Y As Double
        Dim TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y As Double
        Dim FootX1, FootY1, FootX2, FootY2, FootX3, FootY3 As Double
        Dim a, b, Men1, Men2, Men3 As Double

        '対象となる要素を取り出す

        If MfActive Is Nothing Then
            bInappropriate = True
        Else
            ' Target selection, validation and vertex reading below match the circumcenter
            ' command.
            With MfActive

                '現在アクティブな要素の状態によって、選択されるオブジェクトは異なる
                If (.FigType = FigTypeConstants.FIG_GROUP) And (.FundType = "") Then
                    If .ChildrenCount() = 1 Then
                        MfTri = .Children(1)
                    Else
                        MfTri = MfActive
                    End If
                Else
                    MfTri = MfActive
                End If

                With MfTri
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

                        Select Case .FundType
                            Case "triup", "tridown", "trileft", "triright"
                                bInappropriate = False
                            Case Else
                                bInappropriate = True
                        End Select

                    ElseIf .FigType = FigTypeConstants.FIG_LINE Then
                        '閉じた図形で、始点と終点が等しいか

                        If .DataCount <> 4 Then
                            bInappropriate = True
                        ElseIf (.DataX(0) <> .DataX(3)) Or (.DataY(0) <> .DataY(3)) Then
                            bInappropriate = True
                        End If
                    Else

                        bInappropriate = True

                    End If
                End With

            End With
        End If

        If bInappropriate = True Then

            GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に垂心（頂点から辺への垂線の交点）を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub

        End If

        '直線を三角形の図形に変換する

        With MfTri
            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                Select Case .FundType
                    Case "triup"

                        .GetTriangleUp(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "tridown"

                        .GetTriangleDown(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "trileft"

                        .GetTriangleLeft(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "triright"

                        .GetTriangleRight(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                End Select
            Else
                '実際にデータが設定されている点を求める。

                TriP1X = .DataX(0)
                TriP1Y = .DataY(0)
                TriP2X = .DataX(1)
                TriP2Y = .DataY(1)
                TriP3X = .DataX(2)
                TriP3Y = .DataY(2)

            End If
        End With

        '辺の中点と、中点から延長した点を求める

        '辺１－２
        P1X = (TriP1X + TriP2X) / 2
        P1Y = (TriP1Y + TriP2Y) / 2
        ' Reflecting each vertex through the midpoint of the opposite side gives a triangle twice
        ' the size, whose sides pass through the original vertices parallel to the opposite sides.
        ' Its perpendicular bisectors are therefore the original altitudes, and its circumcenter
        ' is the orthocenter. Example (0,0),(4,0),(1,3): Foot1 = (5,3), Foot2 = (-3,3), Foot3 =
        ' (3,-3).
        FootX3 = 2 * P1X - TriP3X
        FootY3 = 2 * P1Y - TriP3Y
        P1X = (TriP2X + TriP3X) / 2
        P1Y = (TriP2Y + TriP3Y) / 2
        FootX1 = 2 * P1X - TriP1X
        FootY1 = 2 * P1Y - TriP1Y
        P1X = (TriP3X + TriP1X) / 2
        P1Y = (TriP3Y + TriP1Y) / 2
        FootX2 = 2 * P1X - TriP2X
        FootY2 = 2 * P1Y - TriP2Y

        '正しく描けるかどうかを調べる
        Men1 = Math.Sqrt((FootX2 - FootX3) * (FootX2 - FootX3) + (FootY2 - FootY3) * (FootY2 - FootY3))
        Men2 = Math.Sqrt((FootX3 - FootX1) * (FootX3 - FootX1) + (FootY3 - FootY1) * (FootY3 - FootY1))
        Men3 = Math.Sqrt((FootX1 - FootX2) * (FootX1 - FootX2) + (FootY1 - FootY2) * (FootY1 - FootY2))

        ' The enlarged triangle has four times the original area, so this test fails exactly when
        ' the original vertices are collinear; it is the only such test in this command.
        a = (FootX2 - FootX1) * (FootY3 - FootY2) - (FootX2 - FootX3) * (FootY1 - FootY2)
        b = (FootY2 - FootY1) * (FootX3 - FootX2) - (FootY2 - FootY3) * (FootX1 - FootX2)

        '垂直二等分線の交点を求める

        Men1 = FootX1 * FootX1 + FootY1 * FootY1
        Men2 = FootX2 * FootX2 + FootY2 * FootY2
        Men3 = FootX3 * FootX3 + FootY3 * FootY3

        If a = 0 Or b = 0 Then
            GMsgBox("垂心は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
            Exit Sub
        Else

            ' Computes the circumcenter of the enlarged triangle, i.e. the orthocenter: (1,1) in
            ' the example, where the altitude x = 1 from (1,3) meets the altitude y = x from
            ' (0,0).
            P2X = ((FootY3 - FootY2) * (Men2 - Men1) - (FootY1 - FootY2) * (Men2 - Men3)) / 2 / a
            P2Y = ((FootX3 - FootX2) * (Men2 - Men1) - (FootX1 - FootX2) * (Men2 - Men3)) / 2 / b

        End If

        SetUndo(Nothing)

        Dim MfNew As New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' Segments run from each vertex to the orthocenter. In a right triangle the
            ' orthocenter is the right-angle vertex, so one of them has zero length.
            .AddData(TriP1X, TriP1Y)
            .AddData(CType(P2X, Single), CType(P2Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            .AddData(TriP2X, TriP2Y)
            .AddData(CType(P2X, Single), CType(P2Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            .AddData(TriP3X, TriP3Y)
            .AddData(CType(P2X, Single), CType(P2Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        ' The segments end at the orthocenter rather than at the sides; the hint shown after
        ' redrawing points to the command that extends them.
        Redraw(False)
        bEditFlag = True

        '20020227追加
        GMsgBox("垂線を三角形の辺まで延長するには、延長したい線と三角形を選択して、メニューの<Blue>[頂点]→[直線の延長]→[閉鎖図形の境界線まで延長]</Col>コマンドを実行してください。", MsgBoxStyle.Information, "", Nothing, 0)

    End Sub

    ''' <summary>
    ''' Uses the same pubDialogTitle bracketing as the other handlers, here around the centroid
    ''' command.
    ''' </summary>
    Private Sub MenuDrawGravitationalCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawGravitationalCenter.Click

        '20040825 追加
        pubDialogTitle = GetMenuName(MenuDrawGravitationalCenter)
        DoMenuPlaceGCenter()
        pubDialogTitle = ""

    End Sub

    '作図メニューコマンド：重心
    Private Sub DoMenuPlaceGCenter()
        ' Draws a segment from each vertex to the centroid, found as the intersection of two
        ' medians in slope-intercept form. a1 serves first as the collinearity test and is then
        ' reused as the first median's slope.
        Dim bInappropriate As Boolean
        Dim MfTri As MfMake
        Dim P1X, P1Y As Double
        Dim TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y As Double
        Dim a1, b1, a2, b2 As Double

        '対象となる要素を取り出す

        If MfActive Is Nothing Then
            bInappropriate = True
        Else
            ' Same selection and validation as the circumcenter command.
            With MfActive

                '現在アクティブな要素の状態によって、選択されるオブジェクトは異なる
                If (.FigType = FigTypeConstants.FIG_GROUP) And (.FundType = "") Then
                    If .ChildrenCount() = 1 Then
                        MfTri = .Children(1)
                    Else
                        MfTri = MfActive
                    End If
                Else
                    MfTri = MfActive
                End If

                With MfTri
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

                        Select Case .FundType
                            Case "triup", "tridown", "trileft", "triright"
                                bInappropriate = False
                            Case Else
                                bInappropriate = True
                        End Select

                    ElseIf .FigType = FigTypeConstants.FIG_LINE Then
                        '閉じた図形で、始点と終点が等しいか

                        If .DataCount <> 4 Then
                            bInappropriate = True
                        ElseIf (.DataX(0) <> .DataX(3)) Or (.DataY(0) <> .DataY(3)) Then
                            bInappropriate = True
                        End If
                    Else

                        bInappropriate = True

                    End If
                End With

            End With
        End If

        If bInappropriate = True Then

            GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に重心（頂点から辺への中線の交点）を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub

        End If

        '直線を三角形の図形に変換する

        With MfTri
            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                Select Case .FundType
                    Case "triup"

                        .GetTriangleUp(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "tridown"

                        .GetTriangleDown(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "trileft"

                        .GetTriangleLeft(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "triright"

                        .GetTriangleRight(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                End Select
            Else
                '実際にデータが設定されている点を求める。

                TriP1X = .DataX(0)
                TriP1Y = .DataY(0)
                TriP2X = .DataX(1)
                TriP2Y = .DataY(1)
                TriP3X = .DataX(2)
                TriP3Y = .DataY(2)

            End If
        End With

        ' Twice the signed area; zero means the vertices are collinear and the medians would all
        ' lie on one line. Example (0,0),(4,0),(1,3): 12.
        a1 = (TriP2X - TriP1X) * (TriP3Y - TriP1Y) - (TriP2Y - TriP1Y) * (TriP3X - TriP1X)
        If a1 = 0 Then
            GMsgBox("重心は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
            Exit Sub
        End If

        '片方の直線を求める

        If (TriP2X + TriP3X) / 2 <> TriP1X Then
            ' Writes the median from vertex 1 to the midpoint of side 2-3 as y = a1*x + b1, used
            ' only when it is not vertical. Example: midpoint (2.5,1.5) gives a1 = 0.6, b1 = 0.
            a1 = (((TriP2Y + TriP3Y) / 2 - TriP1Y) / ((TriP2X + TriP3X) / 2 - TriP1X))
            b1 = TriP1Y - a1 * TriP1X
            ' The second median comes from vertex 2, or from vertex 3 when vertex 2's median is
            ' vertical. Example: midpoint (0.5,1.5) gives a2 = -3/7, b2 = 12/7.
            If (TriP3X + TriP1X) / 2 <> TriP2X Then
                a2 = (((TriP3Y + TriP1Y) / 2 - TriP2Y) / ((TriP3X + TriP1X) / 2 - TriP2X))
                b2 = TriP2Y - a2 * TriP2X
            Else
                a2 = (((TriP1Y + TriP2Y) / 2 - TriP3Y) / ((TriP1X + TriP2X) / 2 - TriP3X))
                b2 = TriP3Y - a2 * TriP3X
            End If
        Else
            ' With vertex 1's median vertical, the medians from vertices 2 and 3 are used instead.
            ' No two medians can be vertical together, since that forces x1 = x2 = x3, which was
            ' rejected above, so no denominator here is zero.
            a1 = (((TriP3Y + TriP1Y) / 2 - TriP2Y) / ((TriP3X + TriP1X) / 2 - TriP2X))
            b1 = TriP2Y - a1 * TriP2X
            a2 = (((TriP1Y + TriP2Y) / 2 - TriP3Y) / ((TriP1X + TriP2X) / 2 - TriP3X))
            b2 = TriP3Y - a2 * TriP3X
        End If

        ' Distinct medians of a non-degenerate triangle meet in one point, so a1 <> a2. Example: x
        ' = (12/7)/(0.6 + 3/7) = 5/3 and y = 0.6*5/3 = 1, the vertex average (5/3, 1).
        P1X = -(b1 - b2) / (a1 - a2)
        P1Y = a1 * P1X + b1

        SetUndo(Nothing)

        Dim MfNew As New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' Each segment runs from a vertex to the centroid, covering two thirds of that
            ' vertex's median.
            .AddData(TriP1X, TriP1Y)
            .AddData(CType(P1X, Single), CType(P1Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake


        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            .AddData(TriP2X, TriP2Y)
            .AddData(CType(P1X, Single), CType(P1Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake


        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            .AddData(TriP3X, TriP3Y)
            .AddData(CType(P1X, Single), CType(P1Y, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        Redraw(False)
        bEditFlag = True

        ' The segments end at the centroid, so this hint points to the command that extends them
        ' to the opposite sides.
        GMsgBox("中線を三角形の辺まで延長するには、延長したい線と三角形を選択して、メニューの<Blue>[頂点]→[直線の延長]→[閉鎖図形の境界線まで延長]</Col>コマンドを実行してください。", MsgBoxStyle.Information, "", Nothing, 0)

    End Sub

    '傍心
    Private Sub MenuDrawSideCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawSideCenter.Click

        '20040825 追加
        pubDialogTitle = GetMenuName(MenuDrawSideCenter)
        DoMenuPlaceExtLines()
        pubDialogTitle = ""

    End Sub

    '作図メニューコマンド：外接線
    Private Sub DoMenuPlaceExtLines()
        ' Draws segments from all three vertices to the excenter opposite the vertex the user
        ' picks: the point on that vertex's internal angle bisector where the external bisectors
        ' at the other two vertices meet.
        Dim bInappropriate As Boolean
        Dim MfTri As MfMake
        Dim TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y As Double
        Dim P4X, P4Y As Double
        Dim A, B, C, C1, C2, a1, b1 As Double
        Dim Menu As Integer

        '対象となる要素を取り出す

        If MfActive Is Nothing Then
            bInappropriate = True
        Else
            ' Same selection and validation as the circumcenter command.
            With MfActive

                '現在アクティブな要素の状態によって、選択されるオブジェクトは異なる
                If (.FigType = FigTypeConstants.FIG_GROUP) And (.FundType = "") Then
                    If .ChildrenCount() = 1 Then
                        MfTri = .Children(1)
                    Else
                        MfTri = MfActive
                    End If
                Else
                    MfTri = MfActive
                End If

                With MfTri
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

                        Select Case .FundType
                            Case "triup", "tridown", "trileft", "triright"
                                bInappropriate = False
                            Case Else
                                bInappropriate = True
                        End Select

                    ElseIf .FigType = FigTypeConstants.FIG_LINE Then
                        '閉じた図形で、始点と終点が等しいか

                        If .DataCount <> 4 Then
                            bInappropriate = True
                        ElseIf (.DataX(0) <> .DataX(3)) Or (.DataY(0) <> .DataY(3)) Then
                            bInappropriate = True
                        End If
                    Else

                        bInappropriate = True

                    End If
                End With

            End With
        End If

        If bInappropriate = True Then

            GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に傍心（内角の二等分線と外角の二等分線の交点）を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub

        End If

        '直線を三角形の図形に変換する

        With MfTri
            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                Select Case .FundType
                    Case "triup"

                        .GetTriangleUp(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "tridown"

                        .GetTriangleDown(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "trileft"

                        .GetTriangleLeft(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "triright"

                        .GetTriangleRight(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                End Select
            Else
                '実際にデータが設定されている点を求める。

                TriP1X = .DataX(0)
                TriP1Y = .DataY(0)
                TriP2X = .DataX(1)
                TriP2Y = .DataY(1)
                TriP3X = .DataX(2)
                TriP3Y = .DataY(2)

            End If
        End With

        ' Collinear vertices are rejected before the user is asked to choose a vertex.
        C1 = (TriP2X - TriP1X) * (TriP3Y - TriP1Y) - (TriP2Y - TriP1Y) * (TriP3X - TriP1X)
        If C1 = 0 Then
            GMsgBox("傍心は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
            Exit Sub
        End If

        'どの点に対する傍心を描くかを指定する
        Menu = ChooseBox(Nothing, "1つめの点に対する傍心を描画(&1)*", "2つめの点に対する傍心を描画(&2)", _
                                "3つめの点に対する傍心を描画(&3)", "キャンセル#")

        ' Rotates the vertices so the chosen one lands in slot 3 with the cyclic order kept.
        ' Choice 0 maps (1,2,3) to (2,3,1), choice 1 maps it to (3,1,2) and choice 2 leaves it
        ' unchanged; any other result exits without drawing.
        Select Case Menu
            Case 0
                P4X = TriP3X
                P4Y = TriP3Y
                TriP3X = TriP1X
                TriP3Y = TriP1Y
                TriP1X = TriP2X
                TriP1Y = TriP2Y
                TriP2X = P4X
                TriP2Y = P4Y
            Case 1
                P4X = TriP3X
                P4Y = TriP3Y
                TriP3X = TriP2X
                TriP3Y = TriP2Y
                TriP2X = TriP1X
                TriP2Y = TriP1Y
                TriP1X = P4X
                TriP1Y = P4Y
            Case 2
            Case Else

                Exit Sub

        End Select

        '一般化した直線の交点を求める計算

        TriP1X = TriP1X - TriP3X
        ' Moves vertex 3 to the origin. TriP1 and TriP2 become edge vectors from it and P4 the
        ' vector from vertex 1 to vertex 2, while TriP3 keeps the absolute position used when
        ' drawing.
        TriP1Y = TriP1Y - TriP3Y
        TriP2X = TriP2X - TriP3X
        TriP2Y = TriP2Y - TriP3Y

        P4X = TriP2X - TriP1X
        P4Y = TriP2Y - TriP1Y

        '辺の長さを求める

        C = Math.Sqrt(TriP1X * TriP1X + TriP1Y * TriP1Y)
        ' C, B and A are the lengths from vertex 3 to 1, from vertex 3 to 2 and from vertex 1 to
        ' 2.
        B = Math.Sqrt(TriP2X * TriP2X + TriP2Y * TriP2Y)
        A = Math.Sqrt(P4X * P4X + P4Y * P4Y)

        '正しく描けるかどうかを調べる
        C1 = C * TriP2Y - B * TriP1Y

        ' The excenter (a1,b1), relative to vertex 3, solves two lines. The first is the internal
        ' bisector at vertex 3, (C*P2y - B*P1y)*y = (B*P1x - C*P2x)*x, which is perpendicular to
        ' B*P1 - C*P2, a scaled difference of the unit edge vectors. The second is the external
        ' bisector at vertex 1, (C*P4 - A*P1)·(X - P1) = 0. C1 is the first line's y coefficient,
        ' so C1 = 0 makes that bisector the vertical axis, with x = 0.
        If C1 = 0 Then
            a1 = 0
            b1 = (-A * TriP1X * TriP1X - A * TriP1Y * TriP1Y + C * P4X * TriP1X + C * P4Y * TriP1Y) / (C * P4Y - A * TriP1Y)
        Else

            ' C2 is the determinant of the system, giving a1 by Cramer's rule and b1 from the
            ' bisector. Example with vertex 3 at (0,0), P1 = (3,0) and P2 = (0,4): C = 3, B = 4, A
            ' = 5, C1 = 12 and C2 = 144 - 288 = -144. Then a1 = (-27 - 45)*12/(-144) = 6 and b1 =
            ' 12*6/12 = 6, and (6,6) is 6 from all three side lines.
            C2 = (B * TriP1X - C * TriP2X) * (C * P4Y - A * TriP1Y) - (A * TriP1X - C * P4X) * (C * TriP2Y - B * TriP1Y)

            a1 = (C * TriP1X * P4X + C * TriP1Y * P4Y - A * TriP1X * TriP1X - A * TriP1Y * TriP1Y) * (C * TriP2Y - B * TriP1Y) / C2
            b1 = (B * TriP1X - C * TriP2X) * a1 / C1

        End If

        ' Reached only after a vertex was chosen, so the cancel path exits before any undo state
        ' is taken.
        SetUndo(Nothing)

        Dim MfNew As New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' Runs from the chosen vertex, still absolute in TriP3, to the excenter, which is
            ' shifted back by adding TriP3.
            .AddData(TriP3X, TriP3Y)
            .AddData(CType(TriP3X + a1, Single), CType(TriP3Y + b1, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake


        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            ' TriP3 + TriP1 restores vertex 1's absolute position; the next segment does the same
            ' for vertex 2.
            .AddData(CType(TriP3X + TriP1X, Single), CType(TriP3Y + TriP1Y, Single))
            .AddData(CType(TriP3X + a1, Single), CType(TriP3Y + b1, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        MfNew = New MfMake

        CopyStyle(MfNew, MfTemplate)

        With MfNew
            .FigType = FigTypeConstants.FIG_LINE
            If .LineStyle = LineStyleConstants.Invisible Then
                MfNew.LineStyle = LineStyleConstants.Solid
            End If
            .AddData(CType(TriP3X + TriP2X, Single), CType(TriP3Y + TriP2Y, Single))
            .AddData(CType(TriP3X + a1, Single), CType(TriP3Y + b1, Single))

            .CalcPoints(False)

            '20020512修正
            AddMfItemAfter(MfNew, MfTri)

        End With

        Redraw(False)
        bEditFlag = True

    End Sub

    '九点円
    Private Sub MenuDrawNinePoints_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawNinePoints.Click

        '20040825 追加
        pubDialogTitle = GetMenuName(MenuDrawNinePoints)
        DoMenuPlaceNinePointCircle()
        pubDialogTitle = ""

    End Sub

    '作図メニューコマンド：九点円
    Private Sub DoMenuPlaceNinePointCircle()
        ' Adds the nine-point circle: its center lies halfway between the circumcenter and the
        ' orthocenter, and its radius is half the circumradius. It passes through the side
        ' midpoints, the feet of the altitudes and the midpoints between the orthocenter and each
        ' vertex.
        Dim bInappropriate As Boolean
        Dim MfTri, MfItem As MfMake
        Dim P1X, P1Y As Double
        Dim TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y As Double
        Dim FootX1, FootY1, FootX2, FootY2, FootX3, FootY3 As Double
        Dim a, b, MenTri1, MenTri2, MenTri3 As Double
        ' O1X and O2X hold the circumcenter's x and y, and O3X and O4X hold the orthocenter's and
        ' then the circle's center; li1 is the radius.
        Dim O1X, li1 As Double
        Dim O2X, O3X, O4X As Double

        '対象となる要素を取り出す

        If MfActive Is Nothing Then
            bInappropriate = True
        Else
            ' Same selection and validation as the circumcenter command.
            With MfActive

                '現在アクティブな要素の状態によって、選択されるオブジェクトは異なる
                If (.FigType = FigTypeConstants.FIG_GROUP) And (.FundType = "") Then
                    If .ChildrenCount() = 1 Then
                        MfTri = .Children(1)
                    Else
                        MfTri = MfActive
                    End If
                Else
                    MfTri = MfActive
                End If

                With MfTri
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

                        Select Case .FundType
                            Case "triup", "tridown", "trileft", "triright"
                                bInappropriate = False
                            Case Else
                                bInappropriate = True
                        End Select

                    ElseIf .FigType = FigTypeConstants.FIG_LINE Then
                        '閉じた図形で、始点と終点が等しいか

                        If .DataCount <> 4 Then
                            bInappropriate = True
                        ElseIf (.DataX(0) <> .DataX(3)) Or (.DataY(0) <> .DataY(3)) Then
                            bInappropriate = True
                        End If
                    Else

                        bInappropriate = True

                    End If
                End With

            End With
        End If

        If bInappropriate = True Then

            GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に九点円を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub

        End If

        '直線を三角形の図形に変換する

        With MfTri
            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                Select Case .FundType
                    Case "triup"

                        .GetTriangleUp(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "tridown"

                        .GetTriangleDown(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "trileft"

                        .GetTriangleLeft(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                    Case "triright"

                        .GetTriangleRight(TriP1X, TriP1Y, TriP2X, TriP2Y, TriP3X, TriP3Y)

                End Select
            Else
                '実際にデータが設定されている点を求める。

                TriP1X = .DataX(0)
                TriP1Y = .DataY(0)
                TriP2X = .DataX(1)
                TriP2Y = .DataY(1)
                TriP3X = .DataX(2)
                TriP3Y = .DataY(2)

            End If
        End With

        '外接円の中心を求める

        MenTri1 = Math.Sqrt((TriP2X - TriP3X) * (TriP2X - TriP3X) + (TriP2Y - TriP3Y) * (TriP2Y - TriP3Y))
        MenTri2 = Math.Sqrt((TriP3X - TriP1X) * (TriP3X - TriP1X) + (TriP3Y - TriP1Y) * (TriP3Y - TriP1Y))
        MenTri3 = Math.Sqrt((TriP1X - TriP2X) * (TriP1X - TriP2X) + (TriP1Y - TriP2Y) * (TriP1Y - TriP2Y))

        ' Same area test and circumcenter formula as the circumcenter command.
        a = (TriP2X - TriP1X) * (TriP3Y - TriP2Y) - (TriP2X - TriP3X) * (TriP1Y - TriP2Y)
        b = (TriP2Y - TriP1Y) * (TriP3X - TriP2X) - (TriP2Y - TriP3Y) * (TriP1X - TriP2X)

        '垂直二等分線の交点を求める

        MenTri1 = TriP1X * TriP1X + TriP1Y * TriP1Y
        MenTri2 = TriP2X * TriP2X + TriP2Y * TriP2Y
        MenTri3 = TriP3X * TriP3X + TriP3Y * TriP3Y

        If a = 0 Or b = 0 Then
            GMsgBox("九点円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
            Exit Sub
        Else

            ' Gives the circumcenter, (2,1) for (0,0),(4,0),(1,3); halving its distance to vertex
            ' 1 gives the radius, √5/2 ≈ 1.118 there.
            O1X = ((TriP3Y - TriP2Y) * (MenTri2 - MenTri1) - (TriP1Y - TriP2Y) * (MenTri2 - MenTri3)) / 2 / a
            O2X = ((TriP3X - TriP2X) * (MenTri2 - MenTri1) - (TriP1X - TriP2X) * (MenTri2 - MenTri3)) / 2 / b

        End If

        '半径を求める
        li1 = Math.Sqrt((TriP1X - O1X) * (TriP1X - O1X) + (TriP1Y - O2X) * (TriP1Y - O2X)) / 2

        '各辺の中点と、中点から延長した点を求める

        '辺１－２
        P1X = (TriP1X + TriP2X) / 2
        ' Builds the same reflected triangle as the orthocenter command; its circumcenter is the
        ' orthocenter.
        P1Y = (TriP1Y + TriP2Y) / 2
        FootX3 = 2 * P1X - TriP3X
        FootY3 = 2 * P1Y - TriP3Y
        '辺２－３
        P1X = (TriP2X + TriP3X) / 2
        P1Y = (TriP2Y + TriP3Y) / 2
        FootX1 = 2 * P1X - TriP1X
        FootY1 = 2 * P1Y - TriP1Y
        '辺３－１
        P1X = (TriP3X + TriP1X) / 2
        P1Y = (TriP3Y + TriP1Y) / 2
        FootX2 = 2 * P1X - TriP2X
        FootY2 = 2 * P1Y - TriP2Y

        '外接円の中心を求める
        MenTri1 = Math.Sqrt((FootX2 - FootX3) * (FootX2 - FootX3) + (FootY2 - FootY3) * (FootY2 - FootY3))
        MenTri2 = Math.Sqrt((FootX3 - FootX1) * (FootX3 - FootX1) + (FootY3 - FootY1) * (FootY3 - FootY1))
        MenTri3 = Math.Sqrt((FootX1 - FootX2) * (FootX1 - FootX2) + (FootY1 - FootY2) * (FootY1 - FootY2))

        a = (FootX2 - FootX1) * (FootY3 - FootY2) - (FootX2 - FootX3) * (FootY1 - FootY2)
        b = (FootY2 - FootY1) * (FootX3 - FootX2) - (FootY2 - FootY3) * (FootX1 - FootX2)

        '垂直二等分線の交点を求める

        MenTri1 = FootX1 * FootX1 + FootY1 * FootY1
        MenTri2 = FootX2 * FootX2 + FootY2 * FootY2
        MenTri3 = FootX3 * FootX3 + FootY3 * FootY3

        ' The reflected triangle has four times the original area, so on exact input this test
        ' agrees with the first one.
        If a = 0 Or b = 0 Then
            GMsgBox("九点円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
            Exit Sub
        Else

            ' Gives the orthocenter, (1,1) in the example. Averaging it with the circumcenter
            ' below gives the center (1.5,1), which is √5/2 from the midpoint (2,0) of side 1-2,
            ' matching the radius.
            O3X = ((FootY3 - FootY2) * (MenTri2 - MenTri1) - (FootY1 - FootY2) * (MenTri2 - MenTri3)) / 2 / a
            O4X = ((FootX3 - FootX2) * (MenTri2 - MenTri1) - (FootX1 - FootX2) * (MenTri2 - MenTri3)) / 2 / b

        End If

        '中央に描く円の中心を求める
        O3X = (O3X + O1X) / 2
        O4X = (O4X + O2X) / 2

        '円を作成する
        MfItem = MakeCircle(O3X, O4X, li1)

        '円が作成できたら、追加する
        If Not MfItem Is Nothing Then

            ' Runs only when MakeCircle returned an item; otherwise nothing is recorded or
            ' changed.
            SetUndo(Nothing)

            ' The circle is anchored on MfActive, not on MfTri as in the segment commands, so
            ' after looking through a single-child group it is placed relative to the group.
            AddMfItemAfter(MfItem, MfActive)
            Redraw(False)

            bEditFlag = True
        End If

    End Sub

End Class
