' Handles mouse movement in pointer mode on the drawing canvas, plus helpers for starting a new
' figure and picking the figure under the pointer. PointerTaskMove checks shared state flags in a
' fixed order: bMoveFlag, bRangeFlag, bPointMove, then the guide flags, and otherwise the
' plain-hover case. The active branch calls picCanvas.Refresh and then draws temporary feedback
' over the repainted canvas through CreateGraphics, so that feedback lasts only until the next
' repaint. In the hover case it sets the cursor and the flags bPointFlag, bColMove, bRowMove and
' nPointIndex, which the later drag branches read. GetHitItem scans the current page from its last
' item back to its first and uses FigTypeMatch to filter by PointerSelType.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Vars Section"

#End Region

#Region "Methods Declaration Section"

    ''' <summary>
    ''' Only the first flag that is set (bMoveFlag, bRangeFlag, bPointMove, GuideXFlag = 5,
    ''' GuideYFlag = 5) picks the branch, and the final Else handles hovering. X and Y are in canvas
    ''' units, and each screen position is that value times ZoomCanvas.
    ''' </summary>
    Private Sub PointerTaskMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Single, ByVal Y As Single)
        'Pointer Mode for Canvas_MouseMove Event

        On Error Resume Next

            ' Static pens are built once and reused on every call. The white and black dash
            ' patterns are shifted by one dash length (offset 3), so the rubber band shows
            ' alternating white and black dashes on any background.
            Static penRangeWhite As New Pen(Color.White) With {.DashPattern = New Single() {3, 3}}
            Static penRangeBlack As New Pen(Color.Black) With {.DashPattern = New Single() {3, 3}, .DashOffset = 3}


        Dim m As MfMake
        Dim MoveNewX As Single, MoveNewY As Single
        Dim KyoriX As Single, KyoriY As Single
        Dim GetStr As String
        Dim gx, gy As Single
        Dim AxisX, AxisY As Single
        Dim DirectDraffing As Boolean = False
        Dim isLocked As Boolean

        ' Dragging the selection: KyoriX and KyoriY are the offset from the drag start (MoveX,
        ' MoveY). For example, MoveX = 10 and X = 25 give KyoriX = 15.
        If bMoveFlag Then
            'Move Active Object
            MoveNewX = MoveX
            MoveNewY = MoveY
            KyoriX = X - MoveNewX
            KyoriY = Y - MoveNewY

            Using g As Graphics = picCanvas.CreateGraphics

                If (Not MfActive Is Nothing) Then
                    isLocked = MfActive.PosLocked
                    ' A position-locked object still follows the drag while Ctrl is held, which
                    ' matches the copy cursor set below.
                    If (isLocked = False OrElse (Shift And vbCtrlMask) = vbCtrlMask) Then
                        ' Only the first move of a drag replaces the canvas image with a bitmap
                        ' built from hbmCanvas. The old image is disposed first so its bitmap is
                        ' released, and the guidelines are drawn once when they are shown.
                        If (bFirstMove = True) Then
                            bFirstMove = False
                            If Not picCanvas.Image Is Nothing Then picCanvas.Image.Dispose()
                            picCanvas.Image = Image.FromHbitmap(hbmCanvas)
                            If pubGuideShow Then
                                DrawGuidelines()
                            End If
                        End If
                        picCanvas.Refresh()
                        ShowAlignment2(KyoriX, KyoriY)
                        ShowActiveObjectName(KyoriX, KyoriY, g)
                    Else
                        ' Locked without Ctrl: the flag is still cleared, but no alignment marks
                        ' or object name are shown.
                        bFirstMove = False
                        picCanvas.Refresh()
                    End If
                End If

                Using pen As New Pen(ColorFromRGB(DrawForeColor))
                    Using br As New SolidBrush(ColorFromRGB(pubActiveHandleColor))
                        ClearOperation()
                        ' Every selected object on the page is drawn at the drag offset, except
                        ' locked ones unless Ctrl is held, which is the same rule applied to the
                        ' active object.
                        For Each m In MfCollection(MfPage)
                            If m.Selected = True Then
                                If (m.PosLocked = False) OrElse (Shift And vbCtrlMask) = vbCtrlMask Then
                                    m.ShowOffset(g, pen, br, KyoriX, KyoriY)
                                End If
                            End If
                        Next
                    End Using
                End Using

                ' The offset label floors both values with Int and adds an explicit plus sign only
                ' to non-negative values. For example, KyoriX = 15.7 and KyoriY = -3.2 become 15
                ' and -4, take the branch at 81, and only X gets the plus sign.
                If bMouseCoordinates Then
                    KyoriX = Int(KyoriX)
                    KyoriY = Int(KyoriY)
                    If KyoriX >= 0 Then
                        If KyoriY >= 0 Then
                            GetStr = " +" & CoordFormat(KyoriX) & ",+" & CoordFormat(KyoriY)
                        Else
                            GetStr = " +" & CoordFormat(KyoriX) & "," & CoordFormat(KyoriY)
                        End If
                    Else
                        If KyoriY >= 0 Then
                            GetStr = " " & CoordFormat(KyoriX) & ",+" & CoordFormat(KyoriY)
                        Else
                            GetStr = " " & CoordFormat(KyoriX) & "," & CoordFormat(KyoriY)
                        End If
                    End If
                    ' The height of "A" serves as a line-height unit, and the label is placed half
                    ' a line right of and below the pointer in pixels.
                    gy = g.MeasureString("A", lblCanvas.Font).Height
                    Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                        g.DrawString(GetStr, lblCanvas.Font, br, ZoomCanvas * X + 0.5F * gy, ZoomCanvas * Y + 0.5F * gy)
                    End Using
                End If

            End Using

            ' Cursor priority is Ctrl (copy), then locked, then pointer inside the canvas client
            ' area (move), and outside it the trash cursor. The IsNot reference checks avoid
            ' reassigning the same cursor on every move.
            With picCanvas
                If Shift And vbCtrlMask Then
                    If .Cursor IsNot curCopy(nCursorMode) Then
                        .Cursor = curCopy(nCursorMode)
                    End If
                ElseIf isLocked Then
                    ' If the point-locked cursor is already showing, it is kept instead of being
                    ' swapped for the move-locked cursor.
                    If .Cursor IsNot curMoveLocked(nCursorMode) AndAlso .Cursor IsNot curPointMoveLocked(nCursorMode) Then
                        .Cursor = curMoveLocked(nCursorMode)
                    End If
                ' The client rectangle is in pixels, so the canvas coordinates are scaled by
                ' ZoomCanvas before the containment test.
                ElseIf .ClientRectangle.Contains(CInt2(X * ZoomCanvas), CInt2(Y * ZoomCanvas)) Then
                    If .Cursor IsNot curMove(nCursorMode) Then
                        .Cursor = curMove(nCursorMode)
                    End If
                ElseIf .Cursor IsNot curTrash Then
                    .Cursor = curTrash
                End If
            End With

        ElseIf bRangeFlag Then

            'select Range for active area
            If X <> PrevX OrElse Y <> PrevY Then

                ' PrevX and PrevY remember the last drawn corner, so an unchanged position skips
                ' the refresh and redraw.
                PrevX = X
                PrevY = Y
                picCanvas.Refresh()

                Using g As Graphics = picCanvas.CreateGraphics

                    'Draw Line
                    Dim pts() As Point = {New Point(CInt2(ZoomCanvas * MoveX), CInt2(ZoomCanvas * MoveY)), New Point(CInt2(ZoomCanvas * X), CInt2(ZoomCanvas * MoveY)), New Point(CInt2(ZoomCanvas * X), CInt2(ZoomCanvas * Y))}
                    ' pts and pts2 are two L-shaped polylines between the anchor (MoveX, MoveY)
                    ' and the pointer, and together they outline the selection rectangle.
                    Dim pts2() As Point = {New Point(CInt2(ZoomCanvas * MoveX), CInt2(ZoomCanvas * MoveY)), New Point(CInt2(ZoomCanvas * MoveX), CInt2(ZoomCanvas * Y)), New Point(CInt2(ZoomCanvas * X), CInt2(ZoomCanvas * Y))}
                    ' The dashed band appears only once the pointer is at least 10 pixels
                    ' (horizontal plus vertical distance) from MouseX/MouseY. For example, at zoom
                    ' 2 a move of 3 and 2 units gives 10, which draws the dashes. Below that, the
                    ' outline uses a solid pen in the colour derived from the page background.
                    If ZoomCanvas * (Math.Abs(X - MouseX) + Math.Abs(Y - MouseY)) >= 10 Then
                        g.DrawLines(penRangeWhite, pts)
                        g.DrawLines(penRangeWhite, pts2)
                        g.DrawLines(penRangeBlack, pts)
                        g.DrawLines(penRangeBlack, pts2)
                    Else
                        Dim col As Color = ColorTranslator.FromOle(ColorVisible(MfCollection(MfPage).BackColor))
                        Using p As New Pen(col)
                            g.DrawLines(p, pts)
                            g.DrawLines(p, pts2)
                        End Using
                    End If

                    'show how far from the start point
                    If bMouseCoordinates Then
                        gy = g.MeasureString("A", lblCanvas.Font).Height
                        Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                            ' Absolute canvas coordinates are drawn one text line above the
                            ' pointer.
                            g.DrawString(" " & CoordFormat(X) & "," & CoordFormat(Y), lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y - gy)
                        End Using
                    End If

                End Using

            End If

        ElseIf bPointMove Then

            'Pointer for Move Vertex(Begin or Terminate) point and Column I,J or Row P,Q

            If bColMove Then

                'Column Move
                With MfActive
                    ' A column of a vertex-locked object is not dragged, and nothing is drawn.
                    ' Otherwise, the pointer position is stored in XWhenMove/YWhenMove with
                    ' bWhenMove set, and the preview uses only X.
                    If .VertexLocked = False Then
                        bWhenMove = True
                        XWhenMove = X
                        YWhenMove = Y
                        picCanvas.Refresh()

                        Using g As Graphics = picCanvas.CreateGraphics
                            Using pen As New Pen(ColorTranslator.FromOle(DrawForeColor))
                                .ShowColPoint(g, pen, nPointIndex, X)
                            End Using
                        End Using
                    End If
                End With

            ElseIf bRowMove Then

                'Row Move
                With MfActive
                    ' Same as the column case, but the row preview uses only Y.
                    If .VertexLocked = False Then
                        bWhenMove = True
                        XWhenMove = X
                        YWhenMove = Y
                        picCanvas.Refresh()

                        Using g As Graphics = picCanvas.CreateGraphics
                            Using pen As New Pen(ColorTranslator.FromOle(DrawForeColor))
                                .ShowRowPoint(g, pen, nPointIndex, Y)
                            End Using
                        End Using
                    End If
                End With

            Else
                ' Function and axis figures, FigType at or above FIG_FUNDAMENTAL except tables, go
                ' through AlignPoint and ShowAlignment before the handle preview.
                If MfActive.FigType >= FigTypeConstants.FIG_FUNDAMENTAL Then 'function,table,axis
                    If MfActive.FundType <> "table" Then
                        MfActive.AlignPoint(nPointIndex, X, Y)
                        picCanvas.Refresh()
                        ShowAlignment(X, Y)

                        Using g As Graphics = picCanvas.CreateGraphics
                            Using pen As New Pen(ColorFromRGB(DrawForeColor))
                                Using br As Brush = New SolidBrush(ColorFromRGB(pubActiveHandleColor))
                                    ' DirectDraffing is set back to False right before each
                                    ' ShowMovePoint call.
                                    DirectDraffing = False
                                    MfActive.ShowMovePoint(g, pen, br, nPointIndex, X, Y, DirectDraffing)
                                End Using
                            End Using
                            If bMouseCoordinates Then
                                gy = g.MeasureString("A", lblCanvas.Font).Height
                                Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                                    g.DrawString(" " & CoordFormat(X) & "," & CoordFormat(Y), lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y - gy)
                                    ' The width label, |PosX2 - PosX1|, is centred horizontally on
                                    ' the edge farther from the pointer. If the pointer is nearer
                                    ' PosY2, the label goes above the PosY1 edge; otherwise it
                                    ' goes just below PosY2.
                                    gx = Math.Abs(MfActive.PosX2 - MfActive.PosX1)
                                    GetStr = CoordFormat(gx)
                                    Dim strSize As SizeF = g.MeasureString(GetStr, lblCanvas.Font)
                                    If (Math.Abs(MfActive.PosY2 - Y) < Math.Abs(MfActive.PosY1 - Y)) Then
                                        g.DrawString(GetStr, lblCanvas.Font, br, (ZoomCanvas * (MfActive.PosX1 + MfActive.PosX2) - strSize.Width) / 2, ZoomCanvas * MfActive.PosY1 - strSize.Height)
                                    Else
                                        g.DrawString(GetStr, lblCanvas.Font, br, (ZoomCanvas * (MfActive.PosX1 + MfActive.PosX2) - strSize.Width) / 2, ZoomCanvas * MfActive.PosY2)
                                    End If

                                    ' The height label, |PosY2 - PosY1|, is centred vertically
                                    ' beside the edge farther from the pointer. Near PosX2, it is
                                    ' right-aligned left of PosX1, measured with a trailing space
                                    ' as a gap; otherwise it starts right of PosX2 with a leading
                                    ' space.
                                    gx = Math.Abs(MfActive.PosY2 - MfActive.PosY1)
                                    GetStr = CoordFormat(gx)
                                    strSize = g.MeasureString(GetStr & " ", lblCanvas.Font)
                                    If (Math.Abs(MfActive.PosX2 - X) < Math.Abs(MfActive.PosX1 - X)) Then
                                        g.DrawString(GetStr, lblCanvas.Font, br, ZoomCanvas * MfActive.PosX1 - strSize.Width, (ZoomCanvas * (MfActive.PosY1 + MfActive.PosY2) - strSize.Height) / 2)
                                    Else
                                        g.DrawString(" " & GetStr, lblCanvas.Font, br, ZoomCanvas * MfActive.PosX2, (ZoomCanvas * (MfActive.PosY1 + MfActive.PosY2) - strSize.Height) / 2)
                                    End If
                                End Using
                            End If
                        End Using
                    End If
                Else
                    ' Ordinary figures: X and Y pass through AdjustToGrid before the preview.
                    AdjustToGrid(X, Y)
                    picCanvas.Refresh()
                    'If in MoveNS or MoveEW status the value is fixed except for PointMoveDirection
                    If (PointMoveDirection And 1) > 0 Then X = MfActive.DataX(nPointIndex)
                    If (PointMoveDirection And 2) > 0 Then Y = MfActive.DataY(nPointIndex)

                    Using g As Graphics = picCanvas.CreateGraphics
                        Using pen As New Pen(ColorFromRGB(DrawForeColor))
                            Using br As Brush = New SolidBrush(ColorFromRGB(pubActiveHandleColor))
                                DirectDraffing = False
                                MfActive.ShowMovePoint(g, pen, br, nPointIndex, X, Y, DirectDraffing)
                            End Using
                        End Using
                        If bMouseCoordinates Then
                            gy = g.MeasureString("A", lblCanvas.Font).Height
                            Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                                g.DrawString("  " & CoordFormat(X) & "," & CoordFormat(Y), lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y - gy)
                            End Using
                        End If
                    End Using
                End If
            End If

        ElseIf GuideXFlag = 5 Then

            Dim Prec, Tall As Integer
            ' Prec and Tall are the canvas width and height in pixels, and they set the length of
            ' the guide lines.
            Prec = CInt2(CanvasWidth * ZoomCanvas)
            Tall = CInt2(CanvasHeight * ZoomCanvas)
            picCanvas.Refresh()
            Dim m2 As MfMake

            ' With both guide flags at 5, both guides follow the pointer and form a dashed
            ' crosshair.
            If GuideYFlag = 5 Then

                pubGuideX = X
                pubGuideY = Y

                Using g As Graphics = picCanvas.CreateGraphics
                    Using pen As New Pen(ColorFromRGB(pubGuideColor))
                        pen.DashPattern = New Single() {2, 2}
                        g.DrawLine(pen, ZoomCanvas * pubGuideX, 0, ZoomCanvas * pubGuideX, Tall)
                        g.DrawLine(pen, 0, ZoomCanvas * pubGuideY, Prec, ZoomCanvas * pubGuideY)
                    End Using

                    If bMouseCoordinates Then
                        ' The label switches to axis coordinates only when the active object is a
                        ' group. An untyped group uses FindAxis to find its axis, and an "axis"
                        ' group is used directly. Any other case leaves m2 as Nothing, which gives
                        ' plain canvas coordinates.
                        If (MfActive IsNot Nothing AndAlso MfActive.FigType = FigTypeConstants.FIG_GROUP) Then
                            If (MfActive.FundType = "") Then
                                m2 = FindAxis(MfActive)
                            ElseIf (MfActive.FundType = "axis") Then
                                m2 = MfActive
                            End If
                        End If

                        gy = g.MeasureString("A", lblCanvas.Font).Height
                        Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                            If m2 Is Nothing Then
                                g.DrawString("  " & CoordFormat(X) & "," & CoordFormat(Y), lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y + gy / 3)
                            Else
                                AxisX = X
                                AxisY = Y
                                ' AxisX and AxisY start as the pointer position and go to
                                ' GetCoordinate with m2. The values printed afterwards are tagged
                                ' "(Axis)".
                                GetCoordinate(m2, AxisX, AxisY, "", "")
                                g.DrawString("  " & CoordFormat(AxisX) & "," & CoordFormat(AxisY) & " (Axis)", lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y + gy / 3)
                            End If
                        End Using
                    End If

                End Using
            Else
                ' Only the vertical guide follows the pointer, and its label shows just the X
                ' value.
                pubGuideX = X

                Using g As Graphics = picCanvas.CreateGraphics
                    Using pen As New Pen(ColorFromRGB(pubGuideColor))
                        pen.DashPattern = New Single() {2, 2}
                        g.DrawLine(pen, ZoomCanvas * pubGuideX, 0, ZoomCanvas * pubGuideX, Tall)
                    End Using

                    If bMouseCoordinates Then
                        If (MfActive IsNot Nothing AndAlso MfActive.FigType = FigTypeConstants.FIG_GROUP) Then
                            If (MfActive.FundType = "") Then
                                m2 = FindAxis(MfActive)
                            ElseIf (MfActive.FundType = "axis") Then
                                m2 = MfActive
                            End If
                        End If

                        gy = g.MeasureString("A", lblCanvas.Font).Height
                        Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                            If (m2 Is Nothing) Then
                                g.DrawString("  " & CoordFormat(X), lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y + gy / 3)
                            Else
                                AxisX = X
                                AxisY = Y
                                GetCoordinate(m2, AxisX, AxisY, Nothing, Nothing)
                                g.DrawString("  " & CoordFormat(AxisX) & " (Axis)", lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y + gy / 3)
                            End If
                        End Using
                    End If

                End Using
            End If


        ElseIf GuideYFlag = 5 Then

            Dim Prec, Tall As Integer
            Prec = CInt2(CanvasWidth * ZoomCanvas)
            Tall = CInt2(CanvasHeight * ZoomCanvas)
            picCanvas.Refresh()
            ' Only the horizontal guide follows the pointer. Its label shows just the Y value,
            ' drawn at the pointer itself rather than below it.
            pubGuideY = Y
            Dim m2 As MfMake

            Using g As Graphics = picCanvas.CreateGraphics
                Using pen As New Pen(ColorFromRGB(pubGuideColor))
                    pen.DashPattern = New Single() {2, 2}
                    g.DrawLine(pen, 0, ZoomCanvas * pubGuideY, Prec, ZoomCanvas * pubGuideY)
                End Using

                If bMouseCoordinates Then
                    If (MfActive IsNot Nothing AndAlso MfActive.FigType = FigTypeConstants.FIG_GROUP) Then
                        If (MfActive.FundType = "") Then
                            m2 = FindAxis(MfActive)
                        ElseIf (MfActive.FundType = "axis") Then
                            m2 = MfActive
                        End If
                    End If

                    gy = g.MeasureString("A", lblCanvas.Font).Height
                    Using br As New SolidBrush(ColorFromRGB(DrawForeColor))
                        If (m2 Is Nothing) Then
                            g.DrawString("  " & CoordFormat(Y), lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y)
                        Else
                            AxisX = X
                            AxisY = Y
                            GetCoordinate(m2, AxisX, AxisY, "", "")
                            g.DrawString("  " & CoordFormat(AxisY) & " (Axis)", lblCanvas.Font, br, ZoomCanvas * X, ZoomCanvas * Y)
                        End If
                    End Using
                End If
            End Using


        Else

            'Arrange for Move Point if CursorMod=0

            bColMove = False : bRowMove = False

            ' Hover case: bColMove and bRowMove were cleared above. A mouse-down relies on the
            ' flags and nPointIndex set here.
            If Not MfActive Is Nothing Then
                ' Table handling needs FigType to equal FIG_FUNDAMENTAL exactly, unlike the
                ' at-or-above test used for handle cursors.
                If MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    If MfActive.FundType = "table" Then
                        'Column and Row move
                        If bCellCopy Then
                            'Table Cell Copy Mode
                            nCellColIndex = MfActive.NearCellCol(X, Y)
                            ' In cell-copy mode, the cells from (nCellColStart, nCellRowStart) to
                            ' the nearest cell are selected. A negative column index leaves
                            ' without selecting, and a negative row index skips selection. Either
                            ' way, handle detection below is skipped.
                            nCellRowIndex = MfActive.NearCellRow(X, Y)
                            If nCellColIndex < 0 Then Exit Sub
                            If nCellRowIndex > -1 Then
                                CellSelect(MfActive, nCellColStart, nCellRowStart, nCellColIndex, nCellRowIndex)
                            End If
                            Exit Sub
                        ElseIf Shift = vbShiftMask Then
                            'Table Cell Copy Mode
                            If MfActive.Hit(X, Y, False, False) Then
                                If picCanvas.Cursor Is Cursors.Default Then
                                    picCanvas.Cursor = Me.curPointTblCopy(nCursorMode)
                                End If
                            Else
                                If (picCanvas.Cursor IsNot Cursors.Default) Then
                                    picCanvas.Cursor = Cursors.Default
                                End If
                            End If
                            Exit Sub
                        Else
                            'Column
                            nPointIndex = MfActive.NearCol(X, Y)
                            ' A nearby column wins over a nearby row. bPointFlag marks that a
                            ' press should start a column or row drag.
                            If nPointIndex >= 0 Then
                                picCanvas.Cursor = curPointMoveCol(nCursorMode)
                                bColMove = True : bPointFlag = True
                                Exit Sub
                            End If
                            'Row
                            nPointIndex = MfActive.NearRow(X, Y)
                            If nPointIndex >= 0 Then
                                picCanvas.Cursor = curPointMoveRow(nCursorMode)
                                bRowMove = True : bPointFlag = True
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' The rest runs only when the pointer is near a handle and the cursor is still
                ' Default, so a cursor set earlier is not overridden and bPointFlag stays
                ' unchanged.
                nPointIndex = MfActive.NearPoint2(X, Y)
                If nPointIndex >= 0 Then
                    If (picCanvas.Cursor = Cursors.Default) Then
                        If MfActive.VertexLocked Then
                            picCanvas.Cursor = curPointMoveLocked(nCursorMode)
                        Else
                            If MfActive.FigType >= FigTypeConstants.FIG_FUNDAMENTAL Then 'function,table,axis
                                ' For function, table and axis figures, handles 4 and 5 get the
                                ' vertical cursor, handles 6 and 7 the horizontal one, and all
                                ' other handles the free-move cursor.
                                Select Case nPointIndex
                                    Case 4, 5
                                        picCanvas.Cursor = curPointMoveNS(nCursorMode)
                                    Case 6, 7
                                        picCanvas.Cursor = curPointMoveEW(nCursorMode)
                                    Case Else
                                        picCanvas.Cursor = curPointMove(nCursorMode)
                                End Select
                            Else
                                ' Other figures take the cursor from PointMoveDirection, which
                                ' matches the axis lock applied while dragging.
                                Select Case PointMoveDirection
                                    Case 1
                                        picCanvas.Cursor = curPointMoveNS(nCursorMode)
                                    Case 2
                                        picCanvas.Cursor = curPointMoveEW(nCursorMode)
                                    Case Else
                                        picCanvas.Cursor = curPointMove(nCursorMode)
                                End Select
                            End If
                            bPointFlag = True
                        End If
                    End If
                ElseIf Not bGetColor Then
                    If (picCanvas.Cursor IsNot Cursors.Default) Then
                        picCanvas.Cursor = Cursors.Default
                    End If
                    bPointFlag = False
                End If
            ElseIf Not bGetColor Then
                If (picCanvas.Cursor IsNot Cursors.Default) Then
                    picCanvas.Cursor = Cursors.Default
                End If
                bPointFlag = False
            End If

        End If

    End Sub


    Private Sub Clip2Home()

        ' The four screen-coordinate values are put in RECT order (left, top, right, bottom), and
        ' the first element is passed to ClipCursor, limiting the pointer to picHome.
        Dim CliRect As Rectangle = picHome.RectangleToScreen(picHome.ClientRectangle)
        Dim Rect As Integer() = {CliRect.Left, CliRect.Top, CliRect.Right, CliRect.Bottom}
        ClipCursor(Rect(0))

    End Sub

    ''' <summary>
    ''' Starts a new figure at (X, Y): the selection is cleared, and a new active object takes the
    ''' template style and the current figure type. It may attach to an existing open figure before
    ''' its first data point is added.
    ''' </summary>
    Private Sub BeginDraw(ByVal X As Single, ByVal Y As Single)
        Dim m As MfMake
        bDrawFlag = True
        ClearSelection()
        Redraw(False)

        Dim add_m As New MfMake
        SetMfActive(add_m, False)

        CopyStyle(MfActive, MfTemplate)
        MfActive.FigType = CurrentFigType

        ' The new figure chains to the first figure in collection order that has no successor, has
        ' data, and whose terminal point lies within 5 units by Dist. The start point then snaps
        ' to that terminal. For example, a terminal at (100, 50) and a click at (103, 52) start
        ' the new figure at (100, 50).
        For Each m In MfCollection(MfPage)
            With m
                If (.MfNext Is Nothing) AndAlso (.DataCount > 0) AndAlso (Dist(.TermX - X, .TermY - Y) < 5) Then

                    ' Figures with a parent, figures whose type is beyond FIG_FUNC2, and closed
                    ' figures are never extended.
                    If Not ((.HasParent) OrElse (.FigType > FigTypeConstants.FIG_FUNC2) OrElse (.IsClosed())) Then
                        X = .TermX : Y = .TermY
                        MfActive.MfPrev = m
                        .MfNext = MfActive
                        Exit For
                    End If

                End If
            End With
        Next

        'insert new
        AddMfItem(MfActive)
        ' The new figure is added to the page and selected before its first point is marked.
        MfActive.Selected = True
        'add datapoint

        Using g As Graphics = Graphics.FromImage(picCanvas.Image)
            Using pen As New Pen(Color.Black)
                Using br As Brush = New SolidBrush(Color.Yellow)
                    ' The start marker is drawn into picCanvas.Image, so it stays in the bitmap,
                    ' unlike the CreateGraphics overlays.
                    CanvasCirc(g, pen, br, ZoomCanvas * X, ZoomCanvas * Y, 3)
                End Using
            End Using
        End Using

        CanvasAutoRedraw = False 'set off the auto re-draw flag
        picName.Visible = False

        ' MoveX and MoveY record the start for later moves. AddData comes last so the first point
        ' uses the possibly snapped coordinates.
        MoveX = X : MoveY = Y
        MfActive.AddData(X, Y)
    End Sub

    ''' <summary>
    ''' Returns the figure hit at (X, Y), scanning from the last page item back to the first. It
    ''' prefers a figure that passes the filter and otherwise falls back to the first unfiltered hit
    ''' found, or Nothing if nothing is hit.
    ''' </summary>
    Private Function GetHitItem(ByVal X As Single, ByVal Y As Single, ByVal bForceHit As Boolean, Optional ByVal bAdd As Boolean = False) As MfMake
        'bForceHit=False 0=Typical 1=When Copy
        'bAdd=False 
        Dim n As Integer
        Dim m, last_m As MfMake
        Dim bHit As Boolean
        last_m = Nothing
        ' Without an active object there is nothing to compare against, so the add-mode passes are
        ' turned off.
        If (MfActive Is Nothing) Then bAdd = False
        Dim mPage As MfPageObj
        If bAdd Then
            'mpageはMfcollection(MfPage)ともとができたから
            'ここじゃないとリンクされない？
            mPage = MfCollection(MfPage)
            n = mPage.Count
            Do While n >= 1
                m = mPage(n)
                ' In the first add-mode pass, a hit must match the active object's FigType,
                ' FundType and LineColor and must not be the active object itself. Backmost
                ' unselected figures are ignored while bNoBackGrid is set.
                If m.Hit(X, Y, bForceHit, False) AndAlso
                    Not (m.Backmost And bNoBackGrid And Not m.Selected) AndAlso
                    (Not MfActive Is m) AndAlso (m.FigType = MfActive.FigType) AndAlso
                    (m.FundType = MfActive.FundType) AndAlso (m.LineColor = MfActive.LineColor) Then
                    bHit = True
                    Exit Do
                End If
                n = n - 1
            Loop
            mPage = Nothing
            If bHit = True Then
                GetHitItem = m
                Exit Function
            End If
        End If

        '----------------------------------

        mPage = MfCollection(MfPage)
        n = mPage.Count
        Do While n >= 1
            m = mPage(n)

            ' The second pass uses the same backmost rule. In add mode it drops the colour
            ' requirement, and otherwise it filters with FigTypeMatch.
            If m.Hit(X, Y, bForceHit, False) Then
                If Not (m.Backmost And bNoBackGrid And Not m.Selected) Then

                    If bAdd Then
                        If (Not MfActive Is m) AndAlso
                        (m.FigType = MfActive.FigType) AndAlso (m.FundType = MfActive.FundType) Then
                            bHit = True
                            Exit Do
                        End If
                    Else
                        If FigTypeMatch(m) = True Then
                            bHit = True
                            Exit Do
                        End If
                    End If

                    ' last_m keeps the first hit from the end that failed the filter. For example,
                    ' with a group at the end and a line below it, and PointerSelType 4, the line
                    ' is returned. If only the group were hit, the group is returned.
                    If last_m Is Nothing Then last_m = m

                End If
            End If

            n = n - 1

        Loop

        mPage = Nothing

        '----------------------------------

        If bHit Then GetHitItem = m Else GetHitItem = last_m

    End Function

    ''' <summary>
    ''' Applies the PointerSelType filter. 0 accepts anything, 1 accepts non-groups, 2 groups with
    ''' empty FundType, 3 typed groups, 4 lines and curves, 5 fundamental figures, and 6 either
    ''' function type. Any other value returns False.
    ''' </summary>
    Private Function FigTypeMatch(ByRef m As MfMake) As Boolean
        Select Case PointerSelType

            Case 0
                FigTypeMatch = True

            Case 1
                FigTypeMatch = (m.FigType <> FigTypeConstants.FIG_GROUP)

            Case 2
                If m.FigType = FigTypeConstants.FIG_GROUP AndAlso (m.FundType = "") Then
                    FigTypeMatch = True
                End If

            Case 3
                If m.FigType = FigTypeConstants.FIG_GROUP AndAlso (m.FundType <> "") Then
                    FigTypeMatch = True
                End If

            Case 4
                If m.FigType = FigTypeConstants.FIG_LINE OrElse m.FigType = FigTypeConstants.FIG_CURVE Then
                    FigTypeMatch = True
                End If

            Case 5
                If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    FigTypeMatch = True
                End If

            Case 6
                If m.FigType = FigTypeConstants.FIG_FUNC1 OrElse m.FigType = FigTypeConstants.FIG_FUNC2 Then
                    FigTypeMatch = True
                End If

        End Select
    End Function

#End Region

End Class
