' Handles presses on the drawing canvas and carries out the vertex-level tools: drawing line and
' curve vertices, adding and deleting points, splitting objects and joining them.
' picCanvas_MouseDown converts the press to canvas units. Any pending rotate, shear, trapezoid or
' point-picking operation gets the click first; otherwise it dispatches on CurrentFigType to
' inline line/curve code or to AddPointTask, DelPointTask, SeparateTask and BindTask. The form
' fields below carry mode flags and reference points from one click to the next, so an operation
' started elsewhere sets them and this handler uses and clears them. The edit paths call SetUndo
' with an empty MfMake reference before changing points or MfPrev/MfNext links, and set bEditFlag
' and call Redraw afterwards.
Imports WForms = System.Windows.Forms
Imports Drawing = System.Drawing

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "メンバー"

    ''' <summary>
    ''' While set, each canvas press samples the pixel under the cursor into cGetColor as an OLE
    ''' colour and stores fTraceX/fTraceY in canvas units. The FIG_POINTER branch clears it.
    ''' </summary>
    Dim bGetColor As Boolean
    Dim cGetColor As Integer
    ''' <summary>
    ''' When set together with bGetColor, the pick ends in TraceLine instead of DoGetColor.
    ''' </summary>
    Dim bTracePoint As Boolean
    Dim fTraceX As Single
    Dim fTraceY As Single

    ''' <summary>
    ''' Selects which branch of the mouse-down dispatch runs.
    ''' </summary>
    Dim CurrentFigType As FigTypeConstants
    ''' <summary>
    ''' These flags, along with nRotateFlag, nXTransform and bDrawFlag, make a right click do
    ''' nothing while their operation is in progress. bMoveFlag is also set here when a shape tool
    ''' starts a drag.
    ''' </summary>
    Dim bMoveFlag As Boolean
    ''' <summary>
    ''' 1-based number of the point currently being picked for the point transform; 0 means no
    ''' picking is running.
    ''' </summary>
    Dim nXTransform As Integer
    ''' <summary>
    ''' Point count that ends picking: 3 calls EndXTransform, and any other value calls
    ''' EndXTransform4.
    ''' </summary>
    Dim nXTransformMax As Integer
    Dim bPointMove As Boolean
    Dim bColMove As Boolean
    Dim bRowMove As Boolean
    Dim bCellCopy As Boolean

    '　nRotateFlagで回転あり
    ' 　0：回転なし
    ' 　1：回転中
    Dim nRotateFlag As Integer

    ''' <summary>
    ''' When set, each new line/curve vertex is labelled with its formatted coordinates.
    ''' </summary>
    Dim bMouseCoordinates As Boolean
    Dim CanvasMouseShift As Integer
    ''' <summary>
    ''' Picked points in canvas units after grid snapping, indexed by nXTransform - 1.
    ''' </summary>
    Dim XTransformX() As Single
    Dim XTransformY() As Single
    ''' <summary>
    ''' Reference point in canvas units. It is the previous vertex while drawing a line or curve,
    ''' the base point for rotate, shear and trapezoid, and the drag anchor for shape tools.
    ''' </summary>
    Dim MoveX As Single
    Dim MoveY As Single
    ''' <summary>
    ''' Second reference used by the trapezoid modes; the click's offset from MoveX/MoveY is divided
    ''' by this point's offset.
    ''' </summary>
    Dim TrpzX As Single
    Dim TrpzY As Single
    Dim PrevX As Single
    Dim PrevY As Single
#End Region

#Region "図形座標のマウスによる直接指定"
    ''' <summary>
    ''' Order matters here. Pending rotate/shear/trapezoid and point-picking operations take the
    ''' click and exit before the tool dispatch, so one press never also counts as a tool click.
    ''' </summary>
    Private Sub picCanvas_MouseDown(sender As Object, e As WForms.MouseEventArgs) _
    Handles picCanvas.MouseDown
        '　作成中の図形座標の変更は図形作成専用

        If picColor.Visible Then picColor.Hide()
        picCanvas.Focus()

        Dim X, Y As Single
        Dim Button, Shift As Integer

        ' Dividing by &H100000 maps the MouseButtons flags to the classic button codes. Left
        ' (&H100000) gives 1, Right (&H200000) gives 2 and Middle (&H400000) gives 4, which is
        ' what vbRightButton is compared with below.
        Button = CInt(e.Button) \ &H100000
        ' Likewise, Keys.Shift (&H10000), Control (&H20000) and Alt (&H40000) become 1, 2 and 4.
        ' Shift is nonzero whenever any of them is held, and Shift+Ctrl gives 3.
        Shift = CInt(WForms.Control.ModifierKeys) \ &H10000

        X = e.X
        Y = e.Y
        ' From here on, a runtime error in any statement is skipped and execution continues with
        ' the next one.
        On Error Resume Next
        ' The side buttons only call SelectAlternate and return before CanvasMouseButton and
        ' CanvasMouseShift are updated.
        If e.Button = WForms.MouseButtons.XButton1 Then
            SelectAlternate(1)
            Return
        ElseIf e.Button = WForms.MouseButtons.XButton2 Then
            SelectAlternate(0)
            Return
        End If
        CanvasMouseButton = Button
        CanvasMouseShift = Shift

        ' This runs before the right-button checks and before the zoom division. The pixel is
        ' therefore read at the zoomed screen position, while fTraceX/fTraceY are divided down to
        ' canvas units.
        If bGetColor Then
            If picCanvas.Image IsNot Nothing Then
                cGetColor =
                    Drawing.ColorTranslator.ToOle(CType(picCanvas.Image, Drawing.Bitmap).GetPixel(CInt2(X), CInt2(Y)))
                fTraceX = X / ZoomCanvas
                fTraceY = Y / ZoomCanvas
            End If
        End If

        ' A right click is dropped while a move, point drag, rotate, transform, line drawing, row
        ' or column move, or cell copy is in progress.
        If Button = vbRightButton Then
            If bMoveFlag Then Exit Sub
            If bPointMove Then Exit Sub
            If nRotateFlag > 0 Then Exit Sub
            If nXTransform > 0 Then Exit Sub
            If bDrawFlag Then Exit Sub
            If bColMove Then Exit Sub
            If bRowMove Then Exit Sub
            If bCellCopy Then Exit Sub
        End If

        ' From here on X and Y are in canvas units: at ZoomCanvas 2, a press at (100, 50) becomes
        ' (50, 25).
        X = X / ZoomCanvas
        Y = Y / ZoomCanvas

        MouseX = X
        MouseY = Y

        ' A nonzero nRotateFlag means the base point MoveX/MoveY was set earlier and this click
        ' supplies the second point. The flag is copied and cleared first, so the operation runs
        ' once and the next click is handled normally.
        If nRotateFlag > 0 Then
            StatusBarHelp("")
            Dim RotateFlag As Integer = nRotateFlag
            nRotateFlag = 0
            picCanvas.Cursor = WForms.Cursors.Default
            AdjustToGrid(X, Y)

            Select Case RotateFlag
                Case 1
                    ' Y is negated because screen Y grows downward, and 57.29577951308232 is 180/π
                    ' to convert radians to degrees. With a base point of (0, 0), a click at (10,
                    ' -10) gives Atan2(10, 10), which is 45 degrees.
                    DoRotate(Math.Atan2(-(Y - MoveY), X - MoveX) * 57.29577951308232, True)
                Case 2
                    ' The shear factor is the horizontal offset per unit of vertical offset. The
                    ' check avoids dividing by zero when the click is level with the base point.
                    If Y <> MoveY Then DoMenuPlgHorz((X - MoveX) / (Y - MoveY), True)
                Case 4
                    ' The vertical counterpart is the negated vertical offset per unit of
                    ' horizontal offset, skipped when X equals MoveX.
                    If X <> MoveX Then DoMenuPlgVert(-(Y - MoveY) / (X - MoveX), True)
                Case 8
                    ' The percentage compares the click's offset with TrpzX's offset from the base
                    ' point: MoveX 0, TrpzX 200 and a click at X 100 give 50. Modes 8 and 16 pass
                    ' 0 and 1; modes 32 and 64 do the same along Y with 2 and 3.
                    If TrpzX <> MoveX Then DoMenuTrapezoids(0, (X - MoveX) / (TrpzX - MoveX) * 100, True)
                Case 16
                    If TrpzX <> MoveX Then DoMenuTrapezoids(1, (X - MoveX) / (TrpzX - MoveX) * 100, True)
                Case 32
                    If TrpzY <> MoveY Then DoMenuTrapezoids(2, (Y - MoveY) / (TrpzY - MoveY) * 100, True)
                Case 64
                    If TrpzY <> MoveY Then DoMenuTrapezoids(3, (Y - MoveY) / (TrpzY - MoveY) * 100, True)
            End Select
            Redraw(False)
            Exit Sub
        End If

        ' The click is stored at index nXTransform - 1. The points so far are then drawn as a
        ' polyline with dots directly on the control surface rather than into the canvas image.
        If nXTransform > 0 Then
            AdjustToGrid(X, Y)
            XTransformX(nXTransform - 1) = X
            XTransformY(nXTransform - 1) = Y
            Using g = picCanvas.CreateGraphics()
                Dim pen1 = New Drawing.Pen(Drawing.ColorTranslator.FromOle(DrawForeColor))
                Dim brush1 = New Drawing.SolidBrush(Drawing.ColorTranslator.FromOle(DrawForeColor))
                If nXTransform > 1 Then
                    For i1 = 0 To nXTransform - 2
                        g.DrawLine(pen1, ZoomCanvas * XTransformX(i1), ZoomCanvas * XTransformY(i1), ZoomCanvas * XTransformX(i1 + 1), ZoomCanvas * XTransformY(i1 + 1))
                    Next
                End If
                If nXTransform > 0 Then
                    For i1 = 0 To nXTransform - 1
                        g.FillEllipse(brush1, ZoomCanvas * XTransformX(i1) - 2, ZoomCanvas * XTransformY(i1) - 2, 4, 4)
                        g.DrawEllipse(pen1, ZoomCanvas * XTransformX(i1) - 2, ZoomCanvas * XTransformY(i1) - 2, 4, 4)
                    Next
                End If
                pen1.Dispose()
                brush1.Dispose()
            End Using
            ' When the last point arrives, picking ends and the matching finish routine runs.
            ' Otherwise the counter advances and the status bar asks for the next corner: point 2
            ' is lower left, 3 is lower right and 4 is upper right.
            If nXTransform = nXTransformMax Then
                nXTransform = 0
                If nXTransformMax = 3 Then
                    EndXTransform()
                Else
                    EndXTransform4()
                End If
                picCanvas.Cursor = WForms.Cursors.Default
                Redraw(False)
                Exit Sub
            End If
            nXTransform += 1
            Select Case nXTransform
                Case 2
                    StatusBarHelp("左下に対応する座標をクリック")
                Case 3
                    StatusBarHelp("右下に対応する座標をクリック")
                Case 4
                    StatusBarHelp("右上に対応する座標をクリック")
            End Select
            Exit Sub
        End If

        Dim wid, Hgt, Rto As Single
        Select Case CurrentFigType
            Case FigTypeConstants.FIG_POINTER
                ' Finishing a colour pick leaves the mode first, then runs either TraceLine (when
                ' bTracePoint was set) or DoGetColor, and the click does nothing else.
                If bGetColor Then
                    bGetColor = False
                    picCanvas.Cursor = WForms.Cursors.Default
                    StatusBarHelp("")
                    If bTracePoint Then
                        bTracePoint = False
                        TraceLine()
                        Exit Sub
                    End If
                    DoGetColor()
                    Exit Sub
                End If
                PointerTask(Button, Shift, X, Y)

            Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                ' The first click of a line or curve starts the figure at the snapped point. Each
                ' later click adds a vertex after the constraint and preview below.
                If Not bDrawFlag Then
                    Clip2Home()
                    AdjustToGrid(X, Y)
                    BeginDraw(X, Y)
                    Exit Sub
                End If
                ' With any modifier held, the new vertex is constrained relative to MoveX/MoveY. A
                ' height/width ratio between 0.8 and 1.2 snaps to 45 degrees by cutting the longer
                ' offset to the shorter: offsets (10, 11) give ratio 1.1 and Y = MoveY + 10.
                ' Otherwise the segment becomes horizontal or vertical along its larger offset,
                ' and a zero width with nonzero height gives a vertical one.
                If Shift <> 0 Then
                    wid = X - MoveX
                    Hgt = Y - MoveY
                    If wid Then
                        Rto = Math.Abs(Hgt) / Math.Abs(wid)
                        If 0.8 < Rto And Rto < 1.2 Then
                            Rto = 1
                        End If
                    Else
                        Rto = 0
                    End If
                    If Rto = 1 Then
                        If Math.Abs(wid) < System.Math.Abs(Hgt) Then
                            Y = MoveY + Math.Abs(wid) * Math.Sign(Hgt)
                        Else
                            X = MoveX + Math.Abs(Hgt) * Math.Sign(wid)
                        End If
                    Else
                        If Math.Abs(wid) < System.Math.Abs(Hgt) Then
                            X = MoveX
                        Else
                            Y = MoveY
                        End If
                    End If
                End If
                AdjustToGrid(X, Y)

                ' The rubber segment, markers and vertex dot are painted into the bitmap of
                ' picCanvas.Image, not onto the control surface.
                Using g = Drawing.Graphics.FromImage(picCanvas.Image)
                    Using RubberPen As New Drawing.Pen(Drawing.Color.Black, 1!)
                        ' An invisible line style still gets a black rubber line, so the segment
                        ' stays visible while drawing.
                        If MfTemplate.LineStyle <> LineStyleConstants.Invisible Then
                            RubberPen.Color = Drawing.ColorTranslator.FromOle(MfTemplate.LineColor)
                        End If
                        g.DrawLine(RubberPen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * X,
                               ZoomCanvas * Y)
                    End Using
                    ' LastIndex 0 means only the start point exists, so this first segment also
                    ' marks the start with a larger yellow dot.
                    If MfActive.LastIndex = 0 Then
                        g.FillEllipse(Drawing.Brushes.Yellow, ZoomCanvas * MfActive.StartX - 3, ZoomCanvas * MfActive.StartY - 3,
                                      6, 6)
                        g.DrawEllipse(Drawing.Pens.Black, ZoomCanvas * MfActive.StartX - 3, ZoomCanvas * MfActive.StartY - 3, 6, 6)
                    End If
                    Using brush1 As New Drawing.SolidBrush(Drawing.ColorTranslator.FromOle(pubActiveHandleColor))
                        g.FillEllipse(brush1, ZoomCanvas * X - 2, ZoomCanvas * Y - 2, 4, 4)
                    End Using
                    g.DrawEllipse(Drawing.Pens.Black, ZoomCanvas * X - 2, ZoomCanvas * Y - 2, 4, 4)
                End Using

                ' The label is drawn one text-line height above the vertex, measured from "A" in
                ' lblCanvas.Font, onto the control surface.
                If bMouseCoordinates Then
                    Using p1 = picCanvas.CreateGraphics()
                        Using brush1 As Drawing.Brush = New Drawing.SolidBrush(ColorFromRGB(DrawForeColor))
                            wid = p1.MeasureString("A", lblCanvas.Font).Height
                            p1.DrawString("  " & CoordFormat(X) & "," & CoordFormat(Y), lblCanvas.Font, brush1, ZoomCanvas * X,
                                          ZoomCanvas * Y - wid)
                        End Using
                    End Using
                End If
                ' The new vertex becomes the reference for the next click's constraint and rubber
                ' line, and is then appended to the active figure.
                MoveX = X
                MoveY = Y

                MfActive.AddData(X, Y)

            ' Shape, function and data tools start a drag. Clip2Home is called, the active object
            ' is cleared, bMoveFlag is set and the snapped press point becomes the anchor, with
            ' PrevX/PrevY reset to -1.
            Case FigTypeConstants.FIG_FUNDAMENTAL, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2, FigTypeConstants.FIG_DATA
                Clip2Home()
                Dim zActive As MfMake = Nothing
                SetMfActive(zActive, False)
                bMoveFlag = True
                MoveX = X
                MoveY = Y
                AdjustToGrid(MoveX, MoveY)
                PrevX = -1
                PrevY = -1

            Case FigTypeConstants.FIG_BIND
                BindTask(X, Y)

            Case FigTypeConstants.FIG_SEPARATE
                SeparateTask(X, Y)

            Case FigTypeConstants.FIG_DELPT
                DelPointTask(X, Y)

            Case FigTypeConstants.FIG_ADDPT
                AddPointTask(X, Y)

        End Select
    End Sub
#End Region

#Region "頂点追加、削除"
    ''' <summary>
    ''' Inserts a vertex on the active line or curve where the click touches it. With no active
    ''' object, a function-type object (FigType at or above FIG_FUNC1), or a click off its outline,
    ''' the click only selects an object.
    ''' </summary>
    Private Sub AddPointTask(X As Single, Y As Single)
        If MfActive Is Nothing Then
            SelectActive(X, Y)
            Exit Sub
        End If

        If MfActive.FigType >= FigTypeConstants.FIG_FUNC1 Then
            SelectActive(X, Y)
            Exit Sub
        End If

        Dim I As Integer
        I = MfActive.Online2(X, Y)

        If I >= 0 Then
            ' Undo and bEditFlag are recorded only when CanInsertData approves. Holding Shift
            ' picks InsertDataNoChange over InsertData.
            If MfActive.CanInsertData(I + 1, X, Y) Then
                Dim zdummy As MfMake = Nothing
                SetUndo(zdummy)
                bEditFlag = True
            End If
            If ShiftKeyDown() Then
                MfActive.InsertDataNoChange(I + 1, X, Y)
            Else
                MfActive.InsertData(I + 1, X, Y)
            End If
            MfActive.CalcPoints(False)
            Redraw(False)
        Else
            SelectActive(X, Y)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the vertex nearest the click on the active object. Without an active object, the
    ''' click selects instead.
    ''' </summary>
    Private Sub DelPointTask(X As Single, Y As Single)
        If MfActive Is Nothing Then
            SelectActive(X, Y)
            Exit Sub
        End If

        Dim I As Integer
        ' For a group of lines or curves, every child is tested and deletes its own near vertex
        ' where CanDeleteData allows. The flag b makes undo be saved once, before the first
        ' deletion, and makes redraw and bEditFlag happen only if something was removed.
        If MfActive.IsGroupLineOrCurve Then
            Dim b As Boolean
            For Each zp As MfMake In MfActive.Children
                I = zp.NearPoint(X, Y)
                If I >= 0 Then
                    If zp.CanDeleteData(I) Then
                        If b = False Then
                            Dim zdummy As MfMake = Nothing
                            SetUndo(zdummy)
                            b = True
                        End If
                        zp.DeleteData(I)
                    End If
                End If
            Next
            If b Then Redraw(False) : bEditFlag = True
        Else
            I = MfActive.NearPoint(X, Y)
            If I >= 0 Then
                ' When a near vertex exists but CanDeleteData refuses it, the click has no effect,
                ' not even selection.
                If MfActive.CanDeleteData(I) Then
                    Dim zdummy As MfMake = Nothing
                    SetUndo(zdummy)
                    MfActive.DeleteData(I)
                    Redraw(False)
                    bEditFlag = True
                End If
            Else
                SelectActive(X, Y)
            End If
        End If
    End Sub
#End Region

#Region "オブジェクトの分割"
    ''' <summary>
    ''' Splits MfItem at vertex pIndex into two open objects and returns the second one. It returns
    ''' Nothing when pIndex is not an interior vertex or when the spline question is cancelled.
    ''' </summary>
    Private Function SeparateObject(ByRef MfItem As MfMake, pIndex As Integer) As MfMake
        ' These statics keep their values between calls on this form. Once the dialog's check box
        ' is ticked, the question is not asked again and the last Yes/No answer in
        ' bSplineSeparatedHasVector is reused.
        Static bNoConfirmSplineSeparate As Boolean
        Static bSplineSeparatedHasVector As Boolean
        Dim NewLen As Single
        Dim NewVec As Single
        Dim mfitm As MfMake
        Dim z As MfMake
        Dim I As Integer

        ' Only interior vertices split: with DataCount 5 (indices 0 to 4), pIndex must be 1, 2 or
        ' 3.
        If pIndex <= 0 Or pIndex >= MfItem.DataCount - 1 Then Return Nothing

        If MfItem.IsSpline AndAlso Not bNoConfirmSplineSeparate Then
            frmMsgBox.SetFeedback()
            Dim resp = GMsgBox("分離したスプライン曲線の形状が変わらないように、始点ベクトルと終点ベクトルを設定しますか。", vbYesNoCancel Or vbQuestion, "", Nothing, 0)
            If resp = vbYes Then
                bSplineSeparatedHasVector = True
            ElseIf resp = vbNo Then
                bSplineSeparatedHasVector = False
            ElseIf resp = vbCancel Then
                ' Cancel returns before MfItem is changed in any way.
                Return Nothing
            End If
            bNoConfirmSplineSeparate = frmMsgBox.Checked()
        End If

        ' The new object copies the drawing attributes and takes over MfItem's MfNext link and its
        ' parent membership, so it continues where MfItem did.
        MfItem.Closed = False
        mfitm = New MfMake()
        With mfitm
            .FigType = MfItem.FigType
            .FundType = MfItem.FundType
            .BkColor = MfItem.BkColor
            .BkMode = MfItem.BkMode
            .DistanceStr = MfItem.DistanceStr
            .FillColor = MfItem.FillColor
            .FillStyle = MfItem.FillStyle
            .FillPitch = MfItem.FillPitch
            .FillWidth = MfItem.FillWidth
            .LineColor = MfItem.LineColor
            .LineStyle = MfItem.LineStyle
            .LineWidth = MfItem.LineWidth
            .LinePitch = MfItem.LinePitch
            .NoPeriodic = MfItem.NoPeriodic
            .LogX = MfItem.LogX
            .LogY = MfItem.LogY
            .PointMode = MfItem.PointMode
            .PointStr = MfItem.PointStr
            .PolyFillMode = MfItem.PolyFillMode
            .GeometricPen = MfItem.GeometricPen
            If MfItem.HasNext Then
                .MfNext = MfItem.MfNext
                .MfNext.MfPrev = mfitm
                MfItem.MfNext = Nothing
            End If
            If MfItem.HasParent Then
                .MfParent = MfItem.MfParent
                MfItem.MfParent.Children.Add(mfitm, Nothing, Nothing, Nothing)
            End If
            ' Only the first child is copied (Children is indexed from 1 here), as a group or as a
            ' plain object, and it is attached to the new object. It is handed to AddGroupBefore
            ' once the new object is in the collection.
            If MfItem.ChildrenCount > 0 Then
                Dim zg As MfMake = MfItem.Children(1)
                z = New MfMake()
                If zg.ChildrenCount > 0 Then
                    zg.CopyGroup(z)
                Else
                    zg.CopyObject(z, False, False)
                End If
                mfitm.Children.Add(z, Nothing, Nothing, Nothing)
                z.MfParent = mfitm
            End If
            ' The split vertex is shared by both pieces. The new object takes points pIndex
            ' through LastIndex, and SetLastIndex(pIndex) trims MfItem; with 5 points and pIndex
            ' 2, MfItem keeps 0–2 and the new object gets 2–4.
            For I = pIndex To MfItem.LastIndex
                .AddData(MfItem(I), MfItem.DataY(I))
            Next
            ' SplineVectors returns the length and direction at pIndex. The new object starts with
            ' that vector and keeps only VECTOR_END_TOLINE from its flags; MfItem ends with it and
            ' keeps only VECTOR_START_FROMLINE.
            If bSplineSeparatedHasVector Then
                MfItem.SplineVectors(pIndex, NewLen, NewVec)
                .StartVecLength = NewLen
                .StartVector = NewVec
                .UseVector = MfMake.VectorStyleConstants.VECTOR_START Or
                             (.UseVector And MfMake.VectorStyleConstants.VECTOR_END_TOLINE)
            End If
            .CalcPoints(False)
        End With
        With MfItem
            If bSplineSeparatedHasVector Then
                .EndVecLength = NewLen
                .EndVector = NewVec
                .UseVector = (.UseVector And MfMake.VectorStyleConstants.VECTOR_START_FROMLINE) Or
                             MfMake.VectorStyleConstants.VECTOR_END
            End If
            .SetLastIndex(pIndex)
        End With
        AddMfItemAfter(mfitm, MfItem)
        If mfitm.ChildrenCount > 0 Then
            Dim zg As MfMake = mfitm.Children(1)
            AddGroupBefore(zg, mfitm)
        End If
        bEditFlag = True
        Redraw(False)
        Return mfitm
    End Function
    ''' <summary>
    ''' Cuts a chain of joined objects at a joint near the click. With no joint nearby, it instead
    ''' splits the active line or curve at a vertex after confirmation.
    ''' </summary>
    Private Sub SeparateTask(X As Single, Y As Single)
        Dim MfFound As MfMake = Nothing
        Dim DistMin As Single = 10
        Dim Dist As Single
        Dim MfItem As MfMake
        Dim znear As Integer

        ' Looks for the top-level line, curve or function object whose start point is closest to
        ' the click, within 10 canvas units; DistMin shrinks as closer ones are found. An object
        ' with a predecessor marks a joint, and a head counts only when its chain is closed.
        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .MfParent Is Nothing Then
                    If .FigType = FigTypeConstants.FIG_LINE Or _
                       .FigType = FigTypeConstants.FIG_CURVE Or _
                       .FigType = FigTypeConstants.FIG_FUNC1 Or _
                       .FigType = FigTypeConstants.FIG_FUNC2 Then
                        Dist = modMain.Dist(.StartX - X, .StartY - Y)
                        If Dist <= DistMin Then
                            If .MfPrev Is Nothing Then
                                If .IsClosed Then
                                    DistMin = Dist
                                    MfFound = MfItem
                                End If
                            Else
                                DistMin = Dist
                                MfFound = MfItem
                            End If
                        End If
                    End If
                End If
            End With
        Next

        ' Without a joint, the active line or curve is split at the vertex NearPoint2 returns,
        ' provided CanSeparateAt agrees and OK is chosen. Without an active object, the click
        ' selects.
        If MfFound Is Nothing Then
            If MfActive Is Nothing Then
                SelectActive(X, Y)
            Else
                With MfActive
                    If .FigType = FigTypeConstants.FIG_LINE Or .FigType = FigTypeConstants.FIG_CURVE Then
                        znear = .NearPoint2(X, Y)
                        If .CanSeparateAt(znear) Then
                            If modMain.GMsgBox("この点でオブジェクトを分割します。", vbOKCancel, "", Nothing, 0) = vbOK Then
                                Dim zdummy As MfMake = Nothing
                                SetUndo(zdummy)
                                SeparateObject(MfActive, znear)
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                            End If
                        End If
                    End If
                End With
            End If
            Exit Sub
        End If

        Dim zdummy2 As MfMake = Nothing
        SetUndo(zdummy2)
        With MfFound
            ' For a closed chain, head and tail are first linked into a ring, so cutting before
            ' MfFound leaves one open chain starting at MfFound. For an open chain, the cut leaves
            ' two chains.
            If .MfPrev IsNot Nothing Then
                If .IsClosed Then
                    MfItem = .MfHead
                    MfItem.MfPrev = .MfTail
                    .MfTail.MfNext = MfItem
                End If
                .MfPrev.MfNext = Nothing
                .MfPrev = Nothing
            End If
            ' Closed is cleared on each object from .MfHead along MfNext; the Do loop needs
            ' .MfHead to be non-null.
            MfItem = .MfHead
            Do
                MfItem.Closed = False
                MfItem = MfItem.MfNext
            Loop Until MfItem Is Nothing
            .CalcPoints(False)
        End With
        Redraw(False)
        FigTypeTask(FigTypeConstants.FIG_POINTER)
    End Sub
#End Region

#Region "オブジェクトの結合"
    ''' <summary>
    ''' Joins the end of MfFirst to the start of MfSecond. A line or curve endpoint is moved to meet
    ''' the other object, with MfSecond tried first, and a pair of non-line, non-curve objects is
    ''' refused.
    ''' </summary>
    Private Sub BindObject(ByRef MfFirst As MfMake, ByRef MfSecond As MfMake)
        If MfSecond.FigType = FigTypeConstants.FIG_LINE Or _
            MfSecond.FigType = FigTypeConstants.FIG_CURVE Then
            '　MfSecondの始点座標をMfFirstの終点座標に移動
            MfSecond.StartX = MfFirst.TermX
            MfSecond.StartY = MfFirst.TermY
        ElseIf MfFirst.FigType = FigTypeConstants.FIG_LINE Or _
               MfFirst.FigType = FigTypeConstants.FIG_CURVE Then
            '　MfFirstの終点座標をMfSecondの始点座標に移動
            MfFirst.TermX = MfSecond.StartX
            MfFirst.TermY = MfSecond.StartY
        Else
            modMain.GMsgBox("基本図形や関数オブジェクトどうしの頂点は接続できません。", vbExclamation, "", Nothing, 0)
            Exit Sub
        End If

        '　オブジェクトの連結
        If MfSecond.MfTail Is MfFirst Then
            MfFirst.Closed = True
            MfFirst.NoPeriodic = False
            MfSecond.Closed = True
            MfSecond.NoPeriodic = False
        Else
            MfFirst.MfNext = MfSecond
            MfSecond.MfPrev = MfFirst
        End If

        ' ArrowStyle is handled as two parts, the value Mod 100 and the hundreds (\ 100), and each
        ' zero part of MfFirst is filled from MfSecond. MfFirst 0 with MfSecond 203 gives 3, then
        ' 203; MfFirst 100 with MfSecond 5 gives 105.
        If MfFirst.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_NONE And
       MfSecond.ArrowStyle > 0 Then
            MfFirst.ArrowLength = MfSecond.ArrowLength
            MfFirst.ArrowAngle = MfSecond.ArrowAngle
        End If
        If MfFirst.ArrowStyle Mod 100 = 0 Then MfFirst.ArrowStyle = MfSecond.ArrowStyle Mod 100 + MfFirst.ArrowStyle
        If MfFirst.ArrowStyle \ 100 = 0 Then _
            MfFirst.ArrowStyle = 100 * (MfSecond.ArrowStyle \ 100) + MfFirst.ArrowStyle
        MfFirst.CalcPointsAll()
        Redraw(False)
        bEditFlag = True
    End Sub
    ''' <summary>
    ''' Finds the start and end points nearest the click, then closes one object, joins a tail to a
    ''' head, or merges an object into its predecessor.
    ''' </summary>
    Private Sub BindTask(X As Single, Y As Single)
        Dim MfItem As MfMake
        Dim MfSecond As MfMake = Nothing, MfFirst As MfMake = Nothing
        Dim DistMin As Single = 10, DistMin2 As Single = 10
        Dim Dist As Single
        Dim zdummy As MfMake

        ' First pass, top-level objects only. MfFirst is the head with the nearest start point and
        ' MfSecond the tail with the nearest end point, each strictly under 10 with its own
        ' minimum.
        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .NoParent Then
                    If .IsHead Then
                        Dist = modMain.Dist(.StartX - X, .StartY - Y)
                        If Dist < DistMin Then
                            DistMin = Dist
                            MfFirst = MfItem
                        End If
                    End If
                    If .IsTail Then
                        Dist = modMain.Dist(.TermX - X, .TermY - Y)
                        If Dist < DistMin2 Then
                            DistMin2 = Dist
                            MfSecond = MfItem
                        End If
                    End If
                End If
            End With
        Next

        ' When neither was found, the start search widens to any top-level object, while end
        ' points still require IsTail.
        If MfSecond Is Nothing And MfFirst Is Nothing Then
            DistMin = 10
            DistMin2 = 10
            For Each MfItem In MfCollection(MfPage)
                With MfItem
                    If .NoParent Then
                        Dist = modMain.Dist(.StartX - X, .StartY - Y)
                        If Dist < DistMin Then
                            DistMin = Dist
                            MfFirst = MfItem
                        End If
                        Dist = modMain.Dist(.TermX - X, .TermY - Y)
                        If Dist < DistMin2 Then
                            If .IsTail Then
                                DistMin2 = Dist
                                MfSecond = MfItem
                            End If
                        End If
                    End If
                End With
            Next
        End If

        If MfFirst Is Nothing Then
            modMain.GMsgBox("指定された座標の近くに接続すべき始点（<YELLOW>●</COL>）がありません。", vbOKOnly, "", Nothing, 0)
        Else
            ' A head with no predecessor that is also MfSecond gets closed unless it already is.
            ' An open head is joined after MfSecond by BindObject(MfSecond, MfFirst), so
            ' MfSecond's end meets MfFirst's start.
            If MfFirst.MfPrev Is Nothing Then
                If MfSecond Is Nothing Then
                    modMain.GMsgBox("指定された座標の近くに接続すべき終点（<RED>●</COL>）がありません。", vbOKOnly, "", Nothing, 0)
                    Return
                Else
                    If MfSecond Is MfFirst Then
                        If MfSecond.Closed Then
                            modMain.GMsgBox("すでに単一オブジェクトになっています。", vbInformation, "", Nothing, 0)
                        Else
                            zdummy = Nothing
                            SetUndo(zdummy)
                            MfSecond.Closed = True
                            MfSecond.CalcPointsAll()
                            Redraw(False)
                            bEditFlag = True
                        End If
                        Return
                    End If
                    If Not MfFirst.Closed Then
                        zdummy = Nothing
                        SetUndo(zdummy)
                        BindObject(MfSecond, MfFirst)
                        FigTypeTask(FigTypeConstants.FIG_POINTER)
                        Exit Sub
                    End If
                End If
            End If
            ' Otherwise MfFirst is merged into the object before it; a closed head falls through
            ' with the MfSecond found above. Function objects and mixed line/curve pairs are
            ' refused, and OK must be confirmed.
            If MfFirst.MfPrev IsNot Nothing Then
                MfSecond = MfFirst.MfPrev
            End If
            If MfSecond.FigType >= FigTypeConstants.FIG_FUNC1 Or _
               MfFirst.FigType >= FigTypeConstants.FIG_FUNC1 Then
                modMain.GMsgBox("関数オブジェクトは単一オブジェクト化できません。", vbExclamation, "", Nothing, 0)
            Else
                If MfSecond.FigType <> MfFirst.FigType Then
                    modMain.GMsgBox("直線オブジェクトと曲線オブジェクトは単一オブジェクト化できません。", vbExclamation, "", Nothing, 0)
                Else
                    If modMain.GMsgBox("オブジェクトを単一化します。", vbOKCancel, "", Nothing, 0) = vbOK Then
                        zdummy = Nothing
                        SetUndo(zdummy)
                        ' A closed head cannot link as it is. Its next object, if any (a closed single
                        ' object has none), is detached and marked Closed, and MfFirst is hung after
                        ' MfSecond so that UnionPrev can merge them. This is done only now, so a
                        ' refusal or Cancel leaves the chain as it was.
                        If MfFirst.MfPrev Is Nothing Then
                            If MfFirst.MfNext IsNot Nothing Then
                                MfFirst.MfNext.MfPrev = Nothing
                                MfFirst.MfNext.Closed = True
                                MfFirst.MfNext = Nothing
                            End If
                            MfFirst.MfPrev = MfSecond
                            MfSecond.MfNext = MfFirst
                        End If
                        ' After UnionPrev, MfSecond is recalculated, MfFirst is removed, and
                        ' MfSecond is selected, made active and shown with the pointer tool.
                        MfFirst.UnionPrev()
                        MfSecond.CalcPointsAll()
                        RemoveMfItem(MfFirst, False)
                        MfSecond.Selected = True
                        SetMfActive(MfSecond, False)
                        Redraw(False)
                        bEditFlag = True
                        FigTypeTask(FigTypeConstants.FIG_POINTER)
                    End If
                End If
            End If
        End If
    End Sub
#End Region

End Class
