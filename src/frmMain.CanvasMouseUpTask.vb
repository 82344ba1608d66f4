' Finishes a mouse-up on the drawing canvas. It first converts the pointer position to unzoomed
' canvas units and clears status help for a figure under construction. Then, for rectangle tools,
' it takes the press point in MoveX and MoveY and this release point as two corners and hands them
' to a figure dialog or to the special tool chosen by FundExtra. For other tools it ends a pending
' drag-move, point move, range selection or guide placement. Most rectangle branches reset
' FundExtra to FUND_EX_NONE and switch back to the pointer tool before returning, so the next
' press starts from a plain pointer state.
Option Strict Off
Option Explicit On
Partial Friend Class frmMain
    Inherits Form

#Region "マウスアップ処理"
    '----------------------------------------------------------
    ' キャンバス上でマウスボタン解放時
    '----------------------------------------------------------
    Private Sub CanvasMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Single, ByVal Y As Single)

        X = X / ZoomCanvas
        Y = Y / ZoomCanvas

        '新規作成中
        If Not MfActive Is Nothing Then
            ' For a figure already under construction, this only clears the status bar help. The
            ' exception is a fundamental figure with a pending multi-cell copy, which is completed
            ' here and ends the handler.
            Select Case MfActive.FigType
                Case FigTypeConstants.FIG_CURVE
                    ' Only bezier curves clear the help text here; other curve kinds keep their
                    ' current message.
                    If MfActive.FundType = "bezier" Then
                        StatusBarHelp("")
                    End If
                Case FigTypeConstants.FIG_FUNDAMENTAL
                    If bCellCopy Then '複数のセルをコピー
                        ' The flag is cleared before copying so that a repeated mouse-up cannot
                        ' start the copy again.
                        bCellCopy = False
                        ' The copy runs only when both a target column and a target row index were
                        ' recorded (neither negative). Otherwise the pending copy is simply
                        ' dropped and the tool returns to the pointer.
                        If nCellColIndex >= 0 And nCellRowIndex >= 0 Then
                            CellCopy(MfActive, nCellColStart, nCellRowStart, nCellColIndex, nCellRowIndex)
                        End If
                        picCanvas.Refresh()
                        FigTypeTask(FigTypeConstants.FIG_POINTER)
                        Exit Sub
                    ElseIf MfActive.ObjectName = "$bmpcut" Then
                    Else
                        StatusBarHelp("")
                    End If
                Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2, FigTypeConstants.FIG_GROUP, FigTypeConstants.FIG_DATA
                    StatusBarHelp("")
            End Select
        End If

        '長方形描画開始完了後
        Select Case CurrentFigType
            ' Rectangle-drawing tools: the press point (MoveX, MoveY) and the release point span
            ' the area handed to the chosen creation path.
            Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2, FigTypeConstants.FIG_FUNDAMENTAL, FigTypeConstants.FIG_DATA
                If pnlHint.Visible = False Then StatusBarHelp("")
                ClipCursor0(0)
                bMoveFlag = False
                ' Holding any modifier (Shift greater than zero) turns the drag into a square: the
                ' shorter span wins and the other coordinate keeps its direction. Example: press
                ' at (10,10), release at (50,30) gives DX=40 and DY=20, so X becomes 10+20=30, a
                ' 20 by 20 square.
                If Shift > 0 Then
                    Dim DX As Single, DY As Single
                    DX = X - MoveX
                    DY = Y - MoveY
                    If Math.Abs(DX) < Math.Abs(DY) Then
                        Y = MoveY + Math.Abs(DX) * Math.Sign(DY)
                    Else
                        X = MoveX + Math.Abs(DY) * Math.Sign(DX)
                    End If
                End If
                ' Grid snapping is applied after the square constraint, so the snapped release
                ' point is what all later branches receive.
                AdjustToGrid(X, Y)
                ' A zero width or zero height after snapping means a click without a drag. The
                ' user is told to drag a rectangle with the left button, and the tool reverts to
                ' the pointer without creating anything.
                If X = MoveX Or Y = MoveY Then
                    GMsgBox("左ボタンでドラッグして描画範囲(長方形)を指定してください。", MsgBoxStyle.Information)
                    Redraw()
                    FigTypeTask(FigTypeConstants.FIG_POINTER)
                    Exit Sub
                End If
                StatusBarHelp("")
                'ラバーバンド用長方形のクリア
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(picCanvas.Image)
                    Using pen As New Pen(ColorTranslator.FromOle(DrawForeColor)) With {.DashStyle = Drawing2D.DashStyle.Dot}
                        ' IRect is given the two corners scaled back to screen pixels, matching
                        ' the zoomed image the rubber band was drawn on.
                        g.DrawRectangle(pen, IRect(ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * MoveX, ZoomCanvas * MoveY))
                    End Using
                End Using

                ' bCreate stays False unless the function dialog or the fundamental dialog
                ' succeeds. Only then does the block after this Select give MfActive the four
                ' rectangle corners and add it to the page.
                Dim bCreate As Boolean
                Select Case CurrentFigType
                    Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                        ' The corners are ordered so that MoveX and MoveY hold the minimum and X
                        ' and Y the maximum before they are stored as uxmin to uymax. FSwap
                        ' changes MoveX and MoveY themselves, so the later corner code sees the
                        ' ordered values.
                        If MoveX > X Then FSwap(X, MoveX)
                        If MoveY > Y Then FSwap(Y, MoveY)
                        With frmFunc2
                            .uxmin = MoveX
                            .uxmax = X
                            .uymin = MoveY
                            .uymax = Y
                            ' CopyAxis fills the limit boxes from the rectangle. When it reports
                            ' success, the user-axis box is checked so that the dialog starts from
                            ' the copied limits.
                            .AxisCopied = CopyAxis(MoveX, MoveY, X, Y, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, .chkLogX, .chkLogY)
                            If .AxisCopied Then .chkUserAxis.Checked = True
                        End With
                        bCreate = GetFunctionData(CurrentFigType, False)
                    Case FigTypeConstants.FIG_FUNDAMENTAL
                        Select Case FundExtra
                            Case FundExtraConstants.FUND_EX_NONE
                                With frmFund
                                    ' The shape of the rectangle picks the text direction. Width
                                    ' more than 1.5 times height means horizontal, so an
                                    ' escapement of 90 is reset to 0. Height more than 1.5 times
                                    ' width means vertical, so 0 becomes 90. Example: 100 by 20
                                    ' gives 100 > 30, so it is horizontal. 60 by 50 matches
                                    ' neither test and leaves both controls unchanged.
                                    If Math.Abs(MoveX - X) > 1.5 * Math.Abs(MoveY - Y) Then
                                        If Val(.txtEscapement.Text) = 90 Then .txtEscapement.Text = "0"
                                        .chkNormal.Checked = False
                                    ElseIf Math.Abs(MoveY - Y) > 1.5 * Math.Abs(MoveX - X) Then
                                        If Val(.txtEscapement.Text) = 0 Then .txtEscapement.Text = "90"
                                        .chkNormal.Checked = False
                                    End If
                                    ' These corners are not ordered here, so ToBeMinX can be
                                    ' larger than ToBeMaxX when the drag went left or up.
                                    .ToBeMinX = MoveX
                                    .ToBeMinY = MoveY
                                    .ToBeMaxX = X
                                    .ToBeMaxY = Y
                                End With
                                frmFund.chkImmediate.Visible = False
                                bCreate = FundData()
                                ' LineStyle is tested as a Boolean, so any nonzero style counts as
                                ' not solid. The prompt covers only shapes with no caption and both
                                ' sides at most 40 units.
                                If bCreate AndAlso
                                   Math.Abs(MoveX - X) <= 40 AndAlso
                                   Math.Abs(MoveY - Y) <= 40 AndAlso
                                   Len(MfActive.Caption) = 0 AndAlso MfActive.LineStyle Then
                                    If GMsgBox("輪郭線のスタイルが実線ではありません。<BR>実線にしますか。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                        MfActive.LineStyle = LineStyleConstants.Solid
                                    End If
                                End If
                            ' Each special graph tool builds its own figure from the release point
                            ' and the current press point. On success, SetMfActive is applied
                            ' again to whatever MfActive the tool left. The same pattern repeats
                            ' for the next four tools.
                            Case FundExtraConstants.FUND_EX_BARGRAPH
                                If BarGraph(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_BUNPU
                                If BunpuGraph(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_AXIS
                                If GraphAxis(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_PARENTHESIS
                                If Parenthesis(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_PLOT3D
                                If ThreeDPlot(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_TABLE
                                ' The table gets its four corners in order, starting at the press
                                ' point. Line and font styles come from MfTemplate, with a
                                ' transparent background and text centred both ways.
                                Dim mm As New MfMake
                                With mm
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                    .FundType = "table"
                                    CopyStyle(mm, MfTemplate)
                                    CopyFontStyle(mm, MfTemplate)
                                    .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                                    .AddData(MoveX, MoveY)
                                    .AddData(X, MoveY)
                                    .AddData(X, Y)
                                    .AddData(MoveX, Y)
                                    .CalcPoints()
                                    .TextAlign = TextAlignConstants.TA_HCENTER Or TextAlignConstants.TA_VCENTER
                                End With
                                ' The previous active figure is kept so that cancelling EditTable
                                ' restores it instead of leaving the unsaved table active.
                                Dim mmCurrent = MfActive
                                SetMfActive(mm)
                                ' While the pending flag is set, pubCopySource may carry the
                                ' "|PENDING|" marker. After editing, that marker is replaced by
                                ' the new table's key. The marker is 9 characters long, so the
                                ' length test skips strings no longer than the marker alone.
                                pubCopySourcePending = True
                                If EditTable(mm, ConvertModeConstants.CONVERT_NEW) = True Then
                                    AddMfItem(mm)
                                Else
                                    SetMfActive(mmCurrent)
                                End If
                                pubCopySourcePending = False
                                If Len(pubCopySource) > 9 Then pubCopySource = Replace(pubCopySource, "|PENDING|", "|" & mm.Key & "|")
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_DRAW
                                ' The drawing plot receives the unordered corners. CopyAxis2 fills
                                ' the dialog's limit boxes and writes its log settings into nLogX
                                ' and nLogY.
                                CenterAlign(frmDrawPlot)
                                Dim nLogX As Integer, nLogY As Integer
                                With frmDrawPlot
                                    CopyAxis2(MoveX, MoveY, X, Y, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, nLogX, nLogY)
                                End With
                                If EditDraw(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_IMPLICIT
                                ' Implicit functions order the corners and copy axis limits
                                ' exactly like the function figures above, and then let
                                ' ImplicitFunc build the figure.
                                If MoveX > X Then FSwap(X, MoveX)
                                If MoveY > Y Then FSwap(Y, MoveY)
                                With frmFuncImp
                                    .AxisCopied = CopyAxis(MoveX, MoveY, X, Y, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, .chkLogX, .chkLogY)
                                    If .AxisCopied Then .chkUserAxis.Checked = True
                                End With
                                If ImplicitFunc(ConvertModeConstants.CONVERT_NEW, X, Y) = True Then SetMfActive(MfActive)
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            ' Three extraction tools share one axis dialog. Each passes a
                            ' pipe-separated string of min X, max X, max Y and min Y (ordered just
                            ' before) followed by the four limit texts and the log flags. An undo
                            ' snapshot of mmExtract is taken only when the dialog returns OK.
                            Case FundExtraConstants.FUND_EX_SHOWGUIDE, FundExtraConstants.FUND_EX_FILE, FundExtraConstants.FUND_EX_DATASHEET
                                With frmSetAxis
                                    If MoveX > X Then FSwap(X, MoveX)
                                    If MoveY > Y Then FSwap(Y, MoveY)
                                    CopyAxis(MoveX, MoveY, X, Y, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, .chkLogX, .chkLogY)
                                    If .ShowDialog = DialogResult.OK Then
                                        SetUndo(mmExtract)
                                        Select Case FundExtra
                                            Case FundExtraConstants.FUND_EX_SHOWGUIDE
                                                mmExtract.ExtractToCB(MoveX & "|" & X & "|" & Y & "|" & MoveY & "|" & .txtLimX1.Text & "|" & .txtLimX2.Text & "|" & .txtLimY1.Text & "|" & .txtLimY2.Text, .chkLogX.Checked, .chkLogY.Checked)
                                            Case FundExtraConstants.FUND_EX_FILE
                                                mmExtract.ExtractToFile(ExtractFile, ExtractIndex, MoveX & "|" & X & "|" & Y & "|" & MoveY & "|" & .txtLimX1.Text & "|" & .txtLimX2.Text & "|" & .txtLimY1.Text & "|" & .txtLimY2.Text, .chkLogX.Checked, .chkLogY.Checked)
                                            Case FundExtraConstants.FUND_EX_DATASHEET
                                                mmExtract.ShowDataSheet(MoveX & "|" & X & "|" & Y & "|" & MoveY & "|" & .txtLimX1.Text & "|" & .txtLimX2.Text & "|" & .txtLimY1.Text & "|" & .txtLimY2.Text, .chkLogX.Checked, .chkLogY.Checked)
                                        End Select
                                    End If
                                End With
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                ' mmExtract becomes active and is then released, whether or not
                                ' the dialog was accepted.
                                SetMfActive(mmExtract)
                                mmExtract = Nothing
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_MAPDATA
                                CenterAlign(frmMapData)
                                With frmMapData
                                    If MoveX > X Then FSwap(X, MoveX)
                                    If MoveY > Y Then FSwap(Y, MoveY)
                                    ' Map data uses two sets of limits and log flags: the plain
                                    ' boxes and the ones ending in A. Eval(...).Real turns each
                                    ' text expression into a number before MapData2 maps the
                                    ' rectangle.
                                    CopyAxis(MoveX, MoveY, X, Y, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, .chkLogX1, .chkLogY1)
                                    If .ShowDialog = DialogResult.OK Then
                                        SetUndo(mmExtract)
                                        mmExtract.MapData2(MoveX, MoveY, X, Y, Eval(.txtLimX1.Text).Real, Eval(.txtLimY1.Text).Real, Eval(.txtLimX2.Text).Real, Eval(.txtLimY2.Text).Real, .chkLogX1.Checked, .chkLogY1.Checked, Eval(.txtLimX1A.Text).Real, Eval(.txtLimY1A.Text).Real, Eval(.txtLimX2A.Text).Real, Eval(.txtLimY2A.Text).Real, .chkLogX2.Checked, .chkLogY2.Checked)
                                    End If
                                End With
                                Redraw()
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                SetMfActive(mmExtract)
                                mmExtract = Nothing
                                ' A second redraw follows SetMfActive so that the newly active
                                ' figure is shown in its selected state.
                                Redraw()
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_TRACEDATA
                                ' Unlike its neighbours, this case does not exit. It falls through
                                ' to the bCreate test with bCreate False, so only Redraw and
                                ' another switch to the pointer tool follow TraceData.
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                TraceData(MoveX, MoveY, X, Y)
                            Case FundExtraConstants.FUND_EX_CUTBITMAP
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                ' EndCutBmp gets the corners unordered, in press-then-release
                                ' order.
                                EndCutBmp(MoveX, MoveY, X, Y)
                                mmExtract = Nothing
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_MAKEGROUP
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                ' The corners are ordered into local copies, leaving MoveX and
                                ' MoveY as they were. The first four data points of mmExtract are
                                ' then overwritten with the rectangle, starting at the smaller
                                ' corner, before CalcPoints recomputes its shape.
                                Dim nx1 As Single, ny1 As Single
                                Dim nx2 As Single, ny2 As Single
                                nx1 = MoveX : ny1 = MoveY
                                nx2 = X : ny2 = Y
                                If nx1 > nx2 Then FSwap(nx1, nx2)
                                If ny1 > ny2 Then FSwap(ny1, ny2)
                                With mmExtract
                                    .DataX(0) = nx1 : .DataY(0) = ny1
                                    .DataX(1) = nx2 : .DataY(1) = ny1
                                    .DataX(2) = nx2 : .DataY(2) = ny2
                                    .DataX(3) = nx1 : .DataY(3) = ny2
                                    .CalcPoints()
                                End With
                                SetMfActive(mmExtract)
                                mmExtract = Nothing
                                Redraw()
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_TRIMCANVAS
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                ' CInt2 turns the corners into integers before the canvas is
                                ' trimmed to the dragged area.
                                TrimCanvas(CInt2(MoveX), CInt2(MoveY), CInt2(X), CInt2(Y))
                                Exit Sub
                            Case FundExtraConstants.FUND_EX_DELVERTEX
                                FundExtra = FundExtraConstants.FUND_EX_NONE
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                ' The unordered corners go to EndDelVertex, and mmExtract is
                                ' released afterwards.
                                EndDelVertex(MoveX, MoveY, X, Y)
                                mmExtract = Nothing
                                Exit Sub
                        End Select
                    Case FigTypeConstants.FIG_DATA
                        ' The data reader gets ordered corners. Series X offsets are cleared
                        ' before the file dialog is positioned.
                        If MoveX > X Then FSwap(X, MoveX)
                        If MoveY > Y Then FSwap(Y, MoveY)
                        frmSeries.XOffsetClear()
                        CenterAlign(frmFile)
                        Dim i As Integer, j As Integer
                        With frmFile
                            ' CopyAxis2 returns axis modifier indices in i and j, which select the
                            ' X and Y modifier combos. When no axis was copied, the dialog's
                            ' limits are reset instead.
                            .AxisCopied = CopyAxis2(MoveX, MoveY, X, Y, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, i, j)
                            If .AxisCopied Then
                                .cmbXModify.SelectedIndex = i
                                .cmbYModify.SelectedIndex = j
                                .CheckLogX()
                                .chkUserAxis.CheckState = CheckState.Checked
                            Else
                                .InitializeLimits()
                            End If
                            ' A zero nReadFromFlag reads from a file; any other value reads from
                            ' the clipboard. frmFile.DialogResult then tells whether the read was
                            ' accepted.
                            If nReadFromFlag = 0 Then
                                ReadFromFile(MoveX, MoveY, X, Y)
                            Else
                                ReadFromClipboard(MoveX, MoveY, X, Y)
                            End If
                            If .DialogResult = DialogResult.OK Then
                                SetMfActive(MfActive)
                                Redraw()
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            Else
                                FigTypeTask(FigTypeConstants.FIG_POINTER)
                                Exit Sub
                            End If
                        End With
                End Select

                ' Corners are added in the order (MoveX,Y), (X,Y), (X,MoveY), (MoveX,MoveY). For
                ' function figures these are the ordered values. The range, points and caption
                ' size are computed before the figure is added to the page and made active.
                If bCreate Then
                    With MfActive
                        .AddData(MoveX, Y)
                        .AddData(X, Y)
                        .AddData(X, MoveY)
                        .AddData(MoveX, MoveY)
                        .FuncRange()
                        .CalcPoints()
                        .AutoCaptionSize()
                        .Selected = True
                    End With
                    AddMfItem(MfActive)
                    SetMfActive(MfActive)
                End If
                Redraw()
                FigTypeTask(FigTypeConstants.FIG_POINTER)

            ' Any other tool reaches these checks in order: drag-move, point move, range
            ' selection, then guide placement. The first that applies ends the handler.
            Case Else
                'オブジェクトの移動中にマウスアップ
                If bMoveFlag = True Then
                    bMoveFlag = False
                    bFirstMove = False
                    ' A position-locked active figure does not move unless Ctrl is held. The
                    ' canvas is redrawn with True and the cursor is reset.
                    If Not MfActive Is Nothing AndAlso MfActive.PosLocked AndAlso
                       (Shift And VbShiftConstants.vbCtrlMask) = 0 Then
                        Redraw(True)
                        picCanvas.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' Releasing while the trash cursor is shown deletes the selection instead of
                    ' moving it.
                    If picCanvas.Cursor Is curTrash Then
                        picCanvas.Cursor = Cursors.Default
                        DoMenuDelete()
                        Exit Sub
                    End If
                    ' A release at the exact press point changes nothing, so the figures are not
                    ' moved.
                    If X = MoveX AndAlso Y = MoveY Then
                        Redraw(True)
                        picCanvas.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim mmUndo As MfMake = Nothing
                    ' The undo snapshot is taken before any duplication or offset, so one undo
                    ' step covers the whole move.
                    SetUndo(mmUndo)
                    ' Ctrl in either the current Shift or the stored CanvasMouseShift duplicates
                    ' the selection before the offset is applied.
                    If (Shift And VbShiftConstants.vbCtrlMask) = VbShiftConstants.vbCtrlMask Or (CanvasMouseShift And VbShiftConstants.vbCtrlMask) = VbShiftConstants.vbCtrlMask Then
                        Duplicate()
                    End If
                    Dim MinX As Single, MinY As Single
                    ' 1.0E+33 is a starting value that any real coordinate beats. The loop finds
                    ' the smallest MinX and MinY over the selected figures on the current page.
                    MinX = 1.0E+33
                    MinY = 1.0E+33
                    For Each mm As MfMake In MfCollection(MfPage)
                        With mm
                            If .Selected Then
                                If .MinX < MinX Then MinX = .MinX
                                If .MinY < MinY Then MinY = .MinY
                            End If
                        End With
                    Next
                    ' The selection's corner is moved by the drag and then snapped, and the snap
                    ' correction is added to the drag offset. This lands the corner on the grid
                    ' instead of the pointer. Example at zoom 1 with no grid and no fraction
                    ' keeping: a corner of 12.3 dragged by +10 gives 22.3, Int makes it 22, and
                    ' the applied offset becomes 9.7.
                    MinX = MinX + (X - MoveX)
                    MinY = MinY + (Y - MoveY)
                    Dim nsx As Single, nsy As Single
                    nsx = MinX : nsy = MinY
                    If bGridAlign = True Then
                        AdjustToGrid(MinX, MinY)
                    ElseIf bKeepFraction = False AndAlso ZoomCanvas = 1.0F Then
                        MinX = Int(nsx)
                        MinY = Int(nsy)
                    End If
                    X = X - MoveX + (MinX - nsx)
                    Y = Y - MoveY + (MinY - nsy)
                    ' Under Option Strict Off, a nonzero Single counts as True. The selected
                    ' figures are offset only when the corrected X or Y offset is nonzero;
                    ' otherwise the canvas is redrawn with True and nothing moves.
                    If X OrElse Y Then
                        ClearOperation()
                        For Each mm As MfMake In MfCollection(MfPage)
                            With mm
                                If .Selected Then
                                    .OffsetData(X, Y)
                                End If
                            End With
                        Next
                        Redraw()
                    Else
                        Redraw(True)
                    End If
                    picCanvas.Cursor = Cursors.Default
                    Exit Sub
                End If
                'ポイントの移動の完了
                If bPointMove Then
                    ' The point move and the range selection each finish in their own routine with
                    ' the unsnapped release point.
                    PointMoveEnd(X, Y)
                    Exit Sub
                End If
                If bRangeFlag Then
                    RangeEnd(X, Y)
                    Exit Sub
                End If

                '補助線の設定終了
                If GuideXFlag = 5 Then
                    If GuideYFlag = 5 Then
                        GuideXFlag = 0
                        GuideYFlag = 0
                        AdjustToGrid(X, Y)
                        pubGuideX = X
                        pubGuideY = Y
                        picCanvas.Cursor = Cursors.Default
                        Redraw()
                        Exit Sub
                    Else
                        GuideXFlag = 0
                        AdjustToGrid(X, Y)
                        pubGuideX = X
                        picCanvas.Cursor = Cursors.Default
                        Redraw()
                        Exit Sub
                    End If
                ElseIf GuideYFlag = 5 Then
                    GuideYFlag = 0
                    AdjustToGrid(X, Y)
                    pubGuideY = Y
                    picCanvas.Cursor = Cursors.Default
                    Redraw()
                    Exit Sub
                End If
        End Select

    End Sub
#End Region

End Class
