' Lets the user pick a font size from a measured drop-down list or type one in, applies it to the
' grouped selection, and nudges page objects with the move buttons. btnFontSize_Click fills
' lbFontSize with the point sizes the current font can actually render. A click or Enter on the
' list passes the chosen value to LetFontSize, which updates the objects and the template size.
' The four move buttons read the live modifier keys through ShiftMask and call the matching DoMove
' routine. Each DoMove routine starts with SetUndoMove, shifts a set of objects, then floors that
' set onto whole units when the canvas is at 1x zoom and bKeepFraction is False.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Imports SysInfo = System.Environment
Imports Log = System.Diagnostics.Trace

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While True, the DoMove routines keep fractional positions and skip the flooring pass. It
    ''' applies to all four directions.
    ''' </summary>
    Private bKeepFraction As Boolean


    ''' <summary>
    ''' Shows lbFontSize above ToolStrip2, lined up with this button's left edge. The list is
    ''' rebuilt only when the current font name differs from the cached one, then the entry nearest
    ''' the current size is selected.
    ''' </summary>
    Private Sub btnFontSize_Click(sender As Object, e As EventArgs) Handles btnFontSize.Click
        ' Static, so the Font survives between clicks. Its Name is compared with MfAttr.FontName
        ' to decide whether the list is stale. The old instance is disposed before it is replaced.
        Static listFont As Font
        Dim szf As Single, sz As Single, szLast As Single, idx As Integer, bUpdate As Boolean
        With lbFontSize
            If listFont Is Nothing Then
                bUpdate = True
            ElseIf listFont.Name <> MfAttr.FontName Then
                bUpdate = True
            End If

            If bUpdate Then
                If listFont IsNot Nothing Then listFont.Dispose()
                listFont = New Font(MfAttr.FontName, 10, FontStyle.Regular, GraphicsUnit.Point)
                .BeginUpdate()
                .Items.Clear()
                ' The loop adds to sz before measuring it, so the first size tried is 0.85 pt.
                ' Steps are 0.1 pt below 10 pt and 0.25 pt above, which keeps small sizes
                ' fine-grained without making the list huge.
                sz = 0.75
                szLast = 0
                idx = 0
                Dim h As Integer
                Do
                    If sz < 10 Then
                        sz += 0.1F
                    Else
                        sz += 0.25F
                    End If
                    ' Each trial size is turned into a GDI font handle so its real height can be
                    ' read. Pixels are converted to points as height × 72 / pubLogPixelsY. For
                    ' example, 16 px at 96 dpi gives 12 pt. The handle is deleted and the Font
                    ' disposed on every pass, so no GDI objects pile up.
                    With New Font(listFont.Name, sz, FontStyle.Regular, GraphicsUnit.Point)
                        h = .ToHfont.ToInt32
                        szf = Math.Abs(GetFontHeight(h)) * 72 / pubLogPixelsY
                        DeleteObject(h)
                        .Dispose()
                    End With
                    idx += 1
                    ' A size is listed only when its rounded value differs from the previous
                    ' entry. This drops the many trial sizes that render at the same height. The
                    ' 1000-attempt limit stops the loop if the sizes never reach 72.
                    If (RoundFontSize(szf) <> szLast) Or idx > 1000 Then
                        If idx > 1000 Then
                            Exit Do
                        End If
                        szLast = RoundFontSize(szf)
                        .Items.Add(szLast)
                        ' The list ends at the first entry of 72 or more, so that entry may be
                        ' larger than 72 (for example 72.5).
                        If szLast >= 72 Then
                            Exit Do
                        End If
                    End If
                Loop
                ' The ">72 ..." entry is appended only when the loop ended normally. Val of this
                ' text is 0, which later makes LetFontSize ask for a typed size.
                If idx <= 1000 Then .Items.Add(">72 ...")
                .EndUpdate()
            End If

            ' Selects the first entry at or above the current rounded size. If none qualifies, idx
            ' ends at Items.Count and nothing new is selected.
            szf = RoundFontSize(MfAttr.FontSize)
            For idx = 0 To .Items.Count - 1
                If Val(.Items(idx)) >= szf Then
                    .SelectedIndex = idx
                    Exit For
                End If
            Next
            ' Scrolls so the selected entry sits about seven rows below the top of the visible
            ' area. TopIndex is clamped at 0 for entries near the start of the list.
            idx = idx - 7
            If idx < 0 Then idx = 0
            .Location = New System.Drawing.Point(btnFontSize.Bounds.Left, ToolStrip2.Top - .Height)
            .BringToFront()
            .Show()
            .TopIndex = idx
        End With
    End Sub
    ''' <summary>
    ''' Snaps a size to a whole or half point. A fraction below 0.45 rounds down, above 0.55 rounds
    ''' up, and anything between becomes .5. For example, 10.3 → 10, 10.7 → 11, 10.52 → 10.5. Int
    ''' floors, so for negative input -0.3 has a fraction of 0.7 and yields 0.
    ''' </summary>
    Public Function RoundFontSize(sz As Single) As Single
        Dim dsz As Single

        dsz = sz - Int(sz)
        If dsz < 0.45F Then    'フォントサイズを均等に変化
            RoundFontSize = Int(sz)
        ElseIf dsz > 0.55F Then
            RoundFontSize = Int(sz) + 1
        Else
            RoundFontSize = Int(sz) + 0.5F
        End If

    End Function

    ''' <summary>
    ''' A click applies the selected entry and hides the list. Picking "&gt;72 ..." gives Val = 0,
    ''' so LetFontSize shows its input box instead.
    ''' </summary>
    Private Sub lbFontSize_Click(sender As Object, e As EventArgs) Handles lbFontSize.Click
        Dim ret As String
        With lbFontSize
            If .SelectedIndex >= 0 Then
                .Hide()
                ret = CStr(.SelectedItem)
                LetFontSize(Val(ret))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Enter applies the selection the same way a click does. Escape only hides the list and leaves
    ''' every size unchanged.
    ''' </summary>
    Private Sub lbFontSize_KeyDown(sender As Object, e As KeyEventArgs) Handles lbFontSize.KeyDown
        Dim ret As String
        If e.KeyCode = Keys.Enter Then
            With lbFontSize
                If .SelectedIndex >= 0 Then
                    .Hide()
                    ret = CStr(.SelectedItem)
                    LetFontSize(Val(ret))
                End If
            End With
        ElseIf e.KeyCode = Keys.Escape Then
            lbFontSize.Hide()
        End If
    End Sub
    ''' <summary>
    ''' sz = 0 means "ask the user". The typed text is narrowed, evaluated as an expression, and
    ''' must be positive. Objects change only if at least one group-selected object has a different
    ''' size, so reapplying the same size creates no undo step and no redraw.
    ''' </summary>
    Private Sub LetFontSize(sz As Single)
        Dim mg As MfMake
        Dim c As Boolean
        Dim M As MfPageObj
        Dim x As String

        If sz = 0 Then
            ' The prompt asks for a font size and suggests 10.5. Cancelling leaves everything
            ' unchanged.
            x = Narrow(GInputBox(Nothing, "フォントサイズを入力してください。", "", "10.5", "", "", False))
            If frmInput.ReturnCancel Then Exit Sub
            sz = CSng(Eval(x).Real)
            If sz <= 0 Then
                GMsgBox("フォントサイズは0よりも大きい値でなければなりません。", vbExclamation, "", Nothing, 0)
                Exit Sub
            End If
        End If

        ' The first group-selected object whose size differs is enough to decide that work is
        ' needed, so the scan stops there.
        For Each mg In MfCollection(MfPage)
            With mg
                If .GroupSelected AndAlso .FontSize <> sz Then
                    c = True
                    Exit For
                End If
            End With
        Next
        If c Then
            M = New MfPageObj
            ' An undo snapshot is taken before the change only when the undo level includes
            ' property changes.
            If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then SetUndo(Nothing)
            For Each mg In MfCollection(MfPage)
                With mg
                    If .GroupSelected Then
                        .FontSize = sz
                        .AutoCaptionSize()
                        ' Table objects are re-run through EditTable with no dialog after the size
                        ' change, so their layout follows the new font size.
                        If mg.FundType = "table" Then EditTable(mg, ConvertModeConstants.CONVERT_NODIALOG, 0, 0, 0) ' デフォルト条件
                    End If
                End With
            Next
            UpdateDrawPlots(M)
            bEditFlag = True
            Redraw(False)
        End If

        ' The template size is updated even when no object changed, so the new size still applies
        ' to whatever reads MfTemplate afterwards.
        MfTemplate.FontSize = sz
        picCanvas.Focus()
    End Sub

    ''' <summary>
    ''' Groups quick repeated moves into one undo step. A snapshot is taken only when more than 1000
    ''' ms have passed since the previous move recorded in n. n is then set to the current tick
    ''' count. Nothing happens unless the undo level includes moves.
    ''' </summary>
    Private Sub SetUndoMove(ByRef n As Integer)
        Dim dn As Integer
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE) > 0 Then
            dn = GetTickCount
            ' If the tick subtraction overflows, the exception is swallowed and no snapshot is
            ' taken for that press, but n is still updated.
            Try
                If Math.Abs(n - dn) > 1000 Then
                    SetUndo(Nothing)
                End If
            Catch ex As Exception

            End Try
            n = dn
        End If
    End Sub
    Private Sub DoMoveLeft(Shift As Integer)
        ' Each direction keeps its own timestamp, so switching direction within a second still
        ' starts a new undo step.
        Static lastTick As Integer
        Dim mg As MfMake, dx As Single, c As Boolean
        ' Shift multiplies the step by ten, for example a MoveStep of 1 becomes 10.
        If (Shift And vbShiftMask) > 0 Then 'shift
            dx = -10 * MoveStep
        Else
            dx = -MoveStep
        End If
        SetUndoMove(lastTick)
        ClearOperation()
        ' 1.0E+33 is a sentinel for "nothing moved". If no object qualifies, Int leaves it
        ' unchanged, so the flooring pass is skipped.
        Dim mx As Single, mmx As Single = 1.0E+33
        ' Alt works only while the guide is shown. It moves top-level objects lying wholly right
        ' of the vertical guide leftward, toward the guide.
        If (Shift And vbAltMask) > 0 Then 'with alt key
            If pubGuideShow Then
                ' Objects move toward the guide here and may cross it, so the guide test might no
                ' longer match after the move. The list remembers exactly which objects to
                ' correct.
                Dim moved As New System.Collections.Generic.List(Of MfMake)
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MinX >= pubGuideX And .NoParent Then
                            .OffsetData(dx, 0)
                            moved.Add(mg)
                            If .MinX < mmx Then mmx = .MinX
                            c = True
                        End If
                    End With
                Next mg
                ' Int floors the smallest MinX among the moved objects, and the same set is
                ' shifted by the difference. For example, a left edge at 12.3 gets an offset of
                ' -0.3 and lands on 12. The set is the objects recorded during the first move.
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    mx = Int(mmx)
                    If mx <> mmx Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If moved.Contains(mg) Then
                                    .OffsetData(mx - mmx, 0)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        ElseIf (Shift And vbCtrlMask) > 0 Then 'with Ctrl key
            ' Ctrl moves top-level objects lying wholly left of the guide further left, away from
            ' it. Moving away cannot break the MaxX test, so the same test is reused to find them
            ' again.
            If pubGuideShow Then
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MaxX <= pubGuideX And .NoParent Then
                            .OffsetData(dx, 0)
                            If .MinX < mmx Then mmx = .MinX
                            c = True
                        End If
                    End With
                Next mg
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    mx = Int(mmx)
                    If mx <> mmx Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If .MaxX <= pubGuideX And .NoParent Then
                                    .OffsetData(mx - mmx, 0)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        Else
            ' With no Alt or Ctrl, only the selected objects move. MinX is read after the offset,
            ' so the flooring uses the new position.
            For Each mg In MfCollection(MfPage)
                With mg
                    If .Selected Then
                        .OffsetData(dx, 0)
                        If .MinX < mmx Then mmx = .MinX
                        c = True
                    End If
                End With
            Next mg
            If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                mx = Int(mmx)
                If mx <> mmx Then
                    ClearOperation()
                    For Each mg In MfCollection(MfPage)
                        With mg
                            If .Selected Then
                                .OffsetData(mx - mmx, 0)

                            End If
                        End With
                    Next mg
                End If
            End If
        End If
        ' Redraws and marks the document edited only if something moved.
        If c Then
            Redraw(False)
            bEditFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Same scheme as DoMoveLeft, mirrored. Alt moves objects wholly left of the guide rightward
    ''' toward it. Ctrl moves objects at or right of the guide further right.
    ''' </summary>
    Private Sub DoMoveRight(Shift As Integer)
        Static lastTick As Integer
        Dim mg As MfMake, dx As Single, c As Boolean

        If (Shift And vbShiftMask) > 0 Then 'shift
            dx = 10 * MoveStep
        Else
            dx = MoveStep
        End If
        SetUndoMove(lastTick)
        ClearOperation()
        Dim mx As Single, mmx As Single = 1.0E+33
        If (Shift And vbAltMask) > 0 Then 'with alt key
            ' Objects moved right toward the guide can end up past it, so the moved list, not the
            ' guide test, picks the objects to correct.
            If pubGuideShow Then
                Dim moved As New System.Collections.Generic.List(Of MfMake)
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MaxX <= pubGuideX And .NoParent Then
                            .OffsetData(dx, 0)
                            moved.Add(mg)
                            If .MinX < mmx Then mmx = .MinX
                            c = True
                        End If
                    End With
                Next mg
                ' Flooring is always toward the smaller coordinate, whatever the move direction.
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    mx = Int(mmx)
                    If mx <> mmx Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If moved.Contains(mg) Then
                                    .OffsetData(mx - mmx, 0)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        ElseIf (Shift And vbCtrlMask) > 0 Then 'with Ctrl key
            ' Objects already at or right of the guide stay there after moving right, so the same
            ' MinX test finds the same set again.
            If pubGuideShow Then
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MinX >= pubGuideX And .NoParent Then
                            .OffsetData(dx, 0)
                            If .MinX < mmx Then mmx = .MinX
                            c = True
                        End If
                    End With
                Next mg
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    mx = Int(mmx)
                    If mx <> mmx Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If .MinX >= pubGuideX And .NoParent Then
                                    .OffsetData(mx - mmx, 0)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        Else
            For Each mg In MfCollection(MfPage)
                With mg
                    If .Selected Then
                        .OffsetData(dx, 0)
                        If .MinX < mmx Then mmx = .MinX
                        c = True
                    End If
                End With
            Next mg
            If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                mx = Int(mmx)
                If mx <> mmx Then
                    ClearOperation()
                    For Each mg In MfCollection(MfPage)
                        With mg
                            If .Selected Then
                                .OffsetData(mx - mmx, 0)

                            End If
                        End With
                    Next mg
                End If
            End If
        End If
        If c Then
            Redraw(False)
            bEditFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Vertical version with the horizontal guide. Alt moves objects wholly above the guide down
    ''' toward it. Ctrl moves objects at or below it further down.
    ''' </summary>
    Private Sub DoMoveDown(Shift As Integer)
        Static lastTick As Integer
        Dim mg As MfMake, dy As Single, c As Boolean

        If (Shift And vbShiftMask) > 0 Then 'shift
            dy = 10 * MoveStep
        Else
            dy = MoveStep
        End If
        SetUndoMove(lastTick)
        ClearOperation()
        Dim my As Single, mmy As Single = 1.0E+33
        If (Shift And vbAltMask) > 0 Then 'with alt key
            If pubGuideShow Then
                Dim moved As New System.Collections.Generic.List(Of MfMake)
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MaxY <= pubGuideY And .NoParent Then
                            .OffsetData(0, dy)
                            moved.Add(mg)
                            If .MinY < mmy Then mmy = .MinY
                            c = True
                        End If
                    End With
                Next mg
                ' The correction uses the smallest top edge of the moved set. For example, a top
                ' edge of 20.4 gives an offset of -0.4 to every moved object, landing it on 20.
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    my = Int(mmy)
                    If my <> mmy Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If moved.Contains(mg) Then
                                    .OffsetData(0, my - mmy)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If


        ElseIf (Shift And vbCtrlMask) > 0 Then 'with Ctrl key
            ' Moving down keeps MinY at or past the guide, so the set found again matches the set
            ' moved.
            If pubGuideShow Then
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MinY >= pubGuideY And .NoParent Then
                            .OffsetData(0, dy)
                            If .MinY < mmy Then mmy = .MinY
                            c = True
                        End If
                    End With
                Next mg
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    my = Int(mmy)
                    If my <> mmy Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If .MinY >= pubGuideY And .NoParent Then
                                    .OffsetData(0, my - mmy)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        Else
            For Each mg In MfCollection(MfPage)
                With mg
                    If .Selected Then
                        .OffsetData(0, dy)
                        If .MinY < mmy Then mmy = .MinY
                        c = True
                    End If
                End With
            Next mg
            If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                my = Int(mmy)
                If my <> mmy Then
                    ClearOperation()
                    For Each mg In MfCollection(MfPage)
                        With mg
                            If .Selected Then
                                .OffsetData(0, my - mmy)

                            End If
                        End With
                    Next mg
                End If
            End If
        End If
        If c Then
            Redraw(False)
            bEditFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Upward version. Alt moves objects at or below the guide up toward it. Ctrl moves objects
    ''' wholly above it further up.
    ''' </summary>
    Private Sub DoMoveUp(Shift As Integer)
        Static lastTick As Integer
        Dim mg As MfMake, dy As Single, c As Boolean

        If (Shift And vbShiftMask) > 0 Then 'shift
            dy = -10 * MoveStep
        Else
            dy = -MoveStep
        End If
        SetUndoMove(lastTick)
        ClearOperation()
        Dim my As Single, mmy As Single = 1.0E+33
        If (Shift And vbAltMask) > 0 Then 'with alt key
            If pubGuideShow Then
                Dim moved As New System.Collections.Generic.List(Of MfMake)
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MinY >= pubGuideY And .NoParent Then
                            .OffsetData(0, dy)
                            moved.Add(mg)
                            If .MinY < mmy Then mmy = .MinY
                            c = True
                        End If
                    End With
                Next mg
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    my = Int(mmy)
                    If my <> mmy Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If moved.Contains(mg) Then
                                    .OffsetData(0, my - mmy)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        ElseIf (Shift And vbCtrlMask) > 0 Then 'with Ctrl key
            ' Moving up keeps MaxY at or above the guide, so the same test identifies the moved
            ' objects a second time.
            If pubGuideShow Then
                For Each mg In MfCollection(MfPage)
                    With mg
                        If .MaxY <= pubGuideY And .NoParent Then
                            .OffsetData(0, dy)
                            If .MinY < mmy Then mmy = .MinY
                            c = True
                        End If
                    End With
                Next mg
                If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                    my = Int(mmy)
                    If my <> mmy Then
                        ClearOperation()
                        For Each mg In MfCollection(MfPage)
                            With mg
                                If .MaxY <= pubGuideY And .NoParent Then
                                    .OffsetData(0, my - mmy)

                                End If
                            End With
                        Next mg
                    End If
                End If
            End If
        Else
            For Each mg In MfCollection(MfPage)
                With mg
                    If .Selected Then
                        .OffsetData(0, dy)
                        If .MinY < mmy Then mmy = .MinY
                        c = True
                    End If
                End With
            Next mg
            If Not bKeepFraction And ZoomCanvas = 1 Then ' 等倍表示のときは整数位置にそろえる
                my = Int(mmy)
                If my <> mmy Then
                    ClearOperation()
                    For Each mg In MfCollection(MfPage)
                        With mg
                            If .Selected Then
                                .OffsetData(0, my - mmy)

                            End If
                        End With
                    Next mg
                End If
            End If
        End If
        If c Then
            Redraw(False)
            bEditFlag = True
        End If

    End Sub
    ''' <summary>
    ''' Builds the modifier mask from the live keyboard state, because a button Click carries no key
    ''' information. GetAsyncKeyState is negative while a key is held. Keys.Menu is the Alt key.
    ''' </summary>
    Private Function ShiftMask() As Integer
        ShiftMask = 0
        If GetAsyncKeyState(Keys.ShiftKey) < 0 Then ShiftMask = ShiftMask Or vbShiftMask
        If GetAsyncKeyState(Keys.Menu) < 0 Then ShiftMask = ShiftMask Or vbAltMask
        If GetAsyncKeyState(Keys.ControlKey) < 0 Then ShiftMask = ShiftMask Or vbCtrlMask
    End Function

    ''' <summary>
    ''' Each move button calls its direction with whatever modifiers are held when the click is
    ''' handled.
    ''' </summary>
    Private Sub btnMoveLeft_Click(sender As Object, e As EventArgs) Handles btnMoveLeft.Click

        DoMoveLeft(ShiftMask)
    End Sub

    Private Sub btnMoveRight_Click(sender As Object, e As EventArgs) Handles btnMoveRight.Click
        DoMoveRight(ShiftMask)
    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        DoMoveUp(ShiftMask)
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        DoMoveDown(ShiftMask)
    End Sub

    ''' <summary>
    ''' Any exception from DoMenuConvert is shown to the user, and EndMenu always runs.
    ''' </summary>
    Private Sub MenuConvert_Click(sender As Object, e As EventArgs) Handles MenuConvert.Click, PMenuConvert.Click
        Try
            DoMenuConvert()
        Catch ex As Exception
            GMsgBox(ex.Message, vbExclamation, "", Nothing, 0)
        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' Calls LinkRemove on every child of mg. The undo snapshot here is unconditional, unlike the
    ''' level-checked snapshots in the move and size code.
    ''' </summary>
    Private Sub DoGroupLinkRemove(mg As MfMake)
        Dim g As MfMake
        SetUndo(Nothing)

        For Each g In mg.Children
            g.LinkRemove()
        Next g

        bEditFlag = True
        Redraw(False)
    End Sub

End Class
