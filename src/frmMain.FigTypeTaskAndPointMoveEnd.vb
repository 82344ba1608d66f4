' Holds the editing-mode logic of the main drawing form: copying the shape dialog's settings onto
' a figure, switching the current drawing tool with its toolbar state, cursor and status text,
' rebuilding graph groups, joining open lines end to end, and finishing a vertex drag. FigTypeTask
' is the entry point for tool changes. For the function tools it first lets FunctionOnAxis offer
' to place the function inside the active axis group, and FunctionOnAxis calls back into
' FigTypeTask to return to the pointer. PointMoveEnd reads drag state set elsewhere (nPointIndex,
' PointMoveDirection, the row and column flags) and moves the vertex. It may call Bind to link a
' nearby end point, then resizes selected companion figures whose edges or sizes matched the
' active figure before the move, rebuilding groups through UpdateGroup or RecalcGroup.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "宣言"

    Private GuideXFlag As Integer
    Private GuideYFlag As Integer

    ''' <summary>
    ''' Cleared together with bRangeFlag whenever the pointer tool is chosen with Index 0, and at
    ''' the end of every vertex drag.
    ''' </summary>
    Private bPointFlag As Boolean
    Private bRangeFlag As Boolean
    ''' <summary>
    ''' Index of the vertex being dragged; for a table it is instead the column or row index passed
    ''' to MoveColPoint or MoveRowPoint.
    ''' </summary>
    Private nPointIndex As Integer
    ''' <summary>
    ''' Bit flags read in PointMoveEnd for lines and curves: bit 1 keeps the vertex's X, bit 2 keeps
    ''' its Y, so 3 leaves the point where it was.
    ''' </summary>
    Private PointMoveDirection As Integer
    ''' <summary>
    ''' While True, ToolCheck leaves every toolbar button's checked state untouched.
    ''' </summary>
    Private bSuppressButtonDraw As Boolean

    'layout option
    Private nAxisOptionMode As Integer

    ''' <summary>
    ''' Both arrays are indexed by nCursorMode; curRange is shown while a drawing range is dragged,
    ''' and curSpuit while picking a colour.
    ''' </summary>
    Private curRange() As Cursor
    Private curSpuit() As Cursor

#End Region

#Region "#ClipCursor*"
    ''' <summary>
    ''' Declared with an Integer argument so that passing 0 hands ClipCursor a null rectangle, which
    ''' releases any confinement of the mouse cursor.
    ''' </summary>
    Private Declare Function ClipCursor0 Lib "user32" Alias "ClipCursor" (ByVal nZero As Integer) As Integer

#End Region

#Region "関数の設定"
    ''' <summary>
    ''' Copies every setting of the default frmFund instance onto m. When nMulti is above 1, an
    ''' empty caption field leaves the existing caption as it is, and the picture and page names are
    ''' not copied at all.
    ''' </summary>
    Private Sub FundDataSub(ByVal m As MfMake, ByVal nMulti As Integer)
        Dim fund As frmFund
        fund = frmFund

        m.FundType = fund.GetFundType()

        m.MinStr = fund.MinStr
        ' MaxStr is copied only for "rrect"; the block at the end clears both strings for any type
        ' other than "rrect" and "pagearea", so a "pagearea" keeps whatever MaxStr it already had.
        If m.FundType = "rrect" Then
            m.MaxStr = fund.MaxStr
        End If
        If nMulti <= 1 Then
            m.Caption = fund.TextString
            If Len(fund.PictureName) > 0 Then
                m.PictureName = fund.PictureName
            End If
            If m.FundType = "pagearea" Then
                m.PageName = fund.PageName
            End If
        ElseIf Len(fund.TextString) > 0 Then
            m.Caption = fund.TextString
        End If

        ' Numeric fields are read as text and run through Eval, and only the Real part of the
        ' result is kept.
        m.FontEscapement = CSng(Eval(fund.txtEscapement.Text).Real)
        m.FontBaseline = CSng(Eval(fund.txtBaseline.Text).Real)
        m.TextColor = fund.TextColor
        m.TextAlign = fund.TextAlign
        m.TextCharacterExtra = CInt2(Eval(fund.txtExtra.Text).Real)

        m.AllowSWBorder = fund.chkSWBorder.Checked
        m.Invisible = fund.chkInvisible.Checked
        m.Isotropic = fund.chkNormal.Checked
        m.GVAlign = fund.GetGVAlign()
        m.BreakHeight = CSng(Eval(fund.cmbBreakHeight.Text).Real)

        ' A percent of exactly zero turns picture sizing off; otherwise the mode is 100 plus the
        ' alignment, so an alignment of 2 gives mode 102.
        If fund.PicSizePercent = CSng(0.0#) Then
            m.PicSizeMode = 0
            m.PicSizePercent = 0
            m.PicSizeClip = 0
        Else
            m.PicSizePercent = fund.PicSizePercent
            m.PicSizeMode = 100 + fund.PicSizeAlign
            m.PicSizeClip = fund.PicSizeClip
        End If

        m.UseTrpColor = fund.UseTransparent
        m.TrpColor = fund.TransparentColor

        m.AlphaInverse = fund.AlphaInverse
        m.WrapMode = fund.GetWrapMode()
        If m.WrapMode = MfMake.WrapModeConstants.WRAP_FOLD Then
            If fund.chkParNextLine.Checked Then
                m.WrapOption = m.WrapOption Or &H1
            Else
                ' Or binds tighter than Xor here, so this is (WrapOption Or 1) Xor 1, which clears
                ' only bit 1: a WrapOption of 3 becomes 2 and higher bits survive.
                m.WrapOption = m.WrapOption Or &H1 Xor &H1
            End If
        Else
            ' Any wrap mode other than folding drops all wrap option bits.
            m.WrapOption = 0
        End If
        ' The dialog's font is cloned so that m does not share the same Font object with the
        ' dialog.
        m.m_Font = CType(fund.FontInUse.Clone, System.Drawing.Font)

        With m
            If .FundType <> "rrect" And .FundType <> "pagearea" Then
                .MinStr = ""
                .MaxStr = ""
            End If
            ' Range-type areas always get a plain 1-wide solid line of colour 0 with a transparent
            ' fill, whatever the dialog held.
            If .FundType = "rectarea" Or .FundType = "pagearea" Then
                .LineStyle = modMain.LineStyleConstants.Solid
                .LineWidth = CSng(1.0#)
                .LineColor = 0
                .FillStyle = modMain.FillStyleConstants.FSTransparent
            End If
        End With

        fund = Nothing
    End Sub

    ''' <summary>
    ''' Makes the toolbar behave like a radio group: only the button that is the same object as btn
    ''' stays checked. Passing Nothing or any other button unchecks all eleven.
    ''' </summary>
    Private Sub ToolCheck(ByVal btn As System.Windows.Forms.ToolStripButton)
        If bSuppressButtonDraw = True Then Exit Sub

        btnPointer.Checked = (btnPointer Is btn)
        btnLine.Checked = (btnLine Is btn)
        btnCurve.Checked = (btnCurve Is btn)
        btnFundamental.Checked = (btnFundamental Is btn)
        btnFunc1.Checked = (btnFunc1 Is btn)
        btnFunc2.Checked = (btnFunc2 Is btn)
        btnPasteData.Checked = (btnPasteData Is btn)
        btnVertexBind.Checked = (btnVertexBind Is btn)
        btnVertexDivide.Checked = (btnVertexDivide Is btn)
        btnVertexAdd.Checked = (btnVertexAdd Is btn)
        btnVertexRemove.Checked = (btnVertexRemove Is btn)

    End Sub

    ''' <summary>
    ''' Returns True when the tool change has been fully handled here, including cancellation, so
    ''' FigTypeTask must not go on to set up range dragging. It returns False when the tool is not a
    ''' function tool, the active figure is not an "axis" group, or the user chose to mark the range
    ''' with the mouse.
    ''' </summary>
    Private Function FunctionOnAxis(ByVal Index As modMain.FigTypeConstants) As Boolean

        ' if the figure index is FIG_FUNC1 or FIG_FUNC2, then
        ' it'll try to ask user for how to draw
        If Index <> modMain.FigTypeConstants.FIG_FUNC1 And Index <> modMain.FigTypeConstants.FIG_FUNC2 Then
            Return False
        End If
        If MfActive Is Nothing Then
            Return False
        End If
        If MfActive.FigType <> modMain.FigTypeConstants.FIG_GROUP Then
            Return False
        End If
        If MfActive.FundType <> "axis" Then
            Return False
        End If
        Dim resp As Integer
        Dim m As MfMake
        m = MfActive

        ' From here on, a run-time error skips to the next statement rather than leaving the
        ' method.
        On Error Resume Next

        ' ask user for how to draw the funtion
        If nAxisOptionMode > 0 Then
            nAxisOptionMode = 0
            resp = 0
        Else
            ' The statics keep the user's answer for the rest of the session: once sState is
            ' nonzero the box is not shown again and the stored sResp is reused.
            Static sState As Integer
            Static sResp As Integer
            If sState = 0 Then
                sResp = ChooseBoxCheck(Nothing, _
                           "この確認を表示しない|再起動するまで同じ設定を使います。", _
                           sState, _
                           New Object() {"アクティブな座標軸上に関数を表示(&A)*", _
                                 "マウスで別の描画範囲を指定(&M)", _
                                 "キャンセル#"})
                ' An answer other than 0 or 1, such as cancel, resets sState so the question comes
                ' back next time even if "do not show" was ticked.
                If sResp < 0 Or sResp > 1 Then
                    sState = 0
                End If
            End If
            resp = sResp
        End If

        Select Case resp
            Case 0  '座標軸上に描画
                ' The function dialog is preloaded with the axis limits and log settings, and
                ' marked as using copied user axes.
                CenterAlign(frmFunc2, DLG_VERTPOS.DVP_Center)
                With frmFunc2
                    ' set the limits in the form
                    .txtLimX1.Text = m.LimX1Str
                    .txtLimX2.Text = m.LimX2Str
                    .chkLogX.Checked = m.LogX
                    .txtLimY1.Text = m.LimY1Str
                    .txtLimY2.Text = m.LimY2Str
                    .chkLogY.Checked = m.LogY
                    .chkUserAxis.Checked = True
                    .AxisCopied = True
                End With

                ' if the data for the user function exists then recalculate
                ' and add the function at the region for axis
                If GetFunctionData(Index, False) Then
                    ' m still refers to the axis group; after a successful GetFunctionData,
                    ' MfActive is compared with m and filled as the new figure, so the two are
                    ' treated as different objects here.
                    m.Selected = False
                    With MfActive
                        ' The four points are the corners of the axis group's bounds, so the
                        ' function figure covers exactly the axis area before FuncRange and
                        ' CalcPoints build its curve.
                        .AddData(m.MinX, m.MaxY)
                        .AddData(m.MaxX, m.MaxY)
                        .AddData(m.MaxX, m.MinY)
                        .AddData(m.MinX, m.MinY)
                        .FuncRange()
                        .CalcPoints(False)
                        .Selected = True
                    End With
                    AddMfItem(MfActive)
                    SetMfActive(MfActive, False)
                    Redraw(False)
                    ' Returning to the pointer re-enters FigTypeTask; it returns here and the
                    ' outer FigTypeTask skips range setup because True is returned.
                    FigTypeTask(modMain.FigTypeConstants.FIG_POINTER)
                    FunctionOnAxis = True

                Else
                    ' cancelled
                    If MfActive Is m = False Then
                        SetMfActive(m, False)
                        Redraw(False)
                    End If
                    FigTypeTask(modMain.FigTypeConstants.FIG_POINTER)
                    FunctionOnAxis = True
                End If

            ' Choosing to mark the range by mouse returns the default False, so FigTypeTask
            ' continues into range dragging.
            Case 1  'マウスで指定

            Case Else
                FigTypeTask(modMain.FigTypeConstants.FIG_POINTER)
                FunctionOnAxis = True
        End Select
    End Function

#End Region

#Region "線種・文字種の設定"
    ''' <summary>
    ''' Switches the current tool, updating CurrentFigType, the toolbar, the canvas cursor and the
    ''' status hint. Index 0 aborts every in-progress mouse operation and releases the cursor clip.
    ''' Any other index first records an undo point through SetUndo with no figure.
    ''' </summary>
    Private Sub FigTypeTask(ByVal Index As modMain.FigTypeConstants)
        ' set the operation for new figure drawn next time
        ' Index: the drawing mode.
        Dim m As MfMake

        If Index = 0 Then
            ClipCursor0(0)
            bMoveFlag = False
            bRangeFlag = False
            bPointFlag = False
            bPointMove = False
            bColMove = False
            bRowMove = False
            bCellCopy = False
            nXTransform = 0
            GuideXFlag = 0
            GuideYFlag = 0
        Else
            m = Nothing
            SetUndo(m)
        End If

        ' Tool indexes 1 to 5 put vertex moving back to its free mode by clicking that menu item,
        ' which runs its own handler.
        If (1 <= Index And Index <= 5) Then
            MenuVertexMove_Free.PerformClick()
        End If

        ' Set before the Select, so both the nested ToolCheck selection below and the reentrant
        ' call from FunctionOnAxis see the new value.
        CurrentFigType = Index
        Select Case Index
            Case modMain.FigTypeConstants.FIG_POINTER   '選択
                If pnlHint.Visible = True Then
                    StatusBarHelp("")
                End If

                ' if the mouse state is in the process of 
                ' drawing a 3D plot grid then stop
                If nRotateFlag > 0 Then
                    nRotateFlag = 0
                    Redraw(False)
                End If

                ' the pointer is drawing the figure then end with removing 
                ' the last line connecting to the pointer
                If bDrawFlag = True Then
                    If MfActive Is Nothing = False Then
                        If MfActive.HasPrev = True Then
                            MfActive.MfPrev.MfNext = Nothing
                            MfActive.MfPrev = Nothing
                        End If
                        RemoveMfItem(MfActive, False)
                        m = Nothing
                        SetMfActive(m, False)
                    End If
                    bDrawFlag = False
                    Redraw(False)
                End If

                ' If a colour pick is pending, the pointer tool shows the eyedropper cursor and
                ' its hint rather than the default cursor.
                If bGetColor = True Then
                    picCanvas.Cursor = curSpuit(nCursorMode)
                    StatusBarHelp("色を取得する点をクリック")
                Else
                    picCanvas.Cursor = Cursors.Default
                End If

                ToolCheck(btnPointer)

            Case modMain.FigTypeConstants.FIG_LINE '直線
                m = Nothing
                SetMfActive(m, False)
                ToolCheck(btnLine)
                picCanvas.Cursor = curLine(nCursorMode)
                StatusBarHelp("")

            Case modMain.FigTypeConstants.FIG_CURVE '曲線
                m = Nothing
                SetMfActive(m, False)
                ToolCheck(btnCurve)
                picCanvas.Cursor = curLine(nCursorMode)
                StatusBarHelp("クリック-頂点指定, ダブルクリック-描画完了, ESC-中止")

            ' One branch serves the range-based tools; the nested Select only picks which toolbar
            ' button to check.
            Case modMain.FigTypeConstants.FIG_FUNDAMENTAL, modMain.FigTypeConstants.FIG_FUNC1, modMain.FigTypeConstants.FIG_FUNC2
                Select Case CurrentFigType
                Case modMain.FigTypeConstants.FIG_FUNC1
                    ToolCheck(btnFunc1)
                Case modMain.FigTypeConstants.FIG_FUNC2
                    ToolCheck(btnFunc2)
                Case modMain.FigTypeConstants.FIG_FUNDAMENTAL
                    ToolCheck(btnFundamental)
                End Select

                ' When FunctionOnAxis did not handle the tool, the selection is cleared and the
                ' canvas waits for a left-button drag to define the drawing range.
                If FunctionOnAxis(Index) = False Then
                    m = Nothing
                    SetMfActive(m, False)
                    ClearSelection()
                    Redraw(False)
                    bMoveFlag = False
                    DrawAxisArea()
                    picCanvas.Cursor = curRange(nCursorMode)
                    StatusBarHelp("左ボタンでドラッグして描画範囲を指定")
                End If
        End Select
    End Sub

#End Region

#Region "グループの更新"
    ''' <summary>
    ''' Rebuilds a graph group's contents from its own settings, choosing the update routine by
    ''' FundType; a FundType not listed leaves m unchanged.
    ''' </summary>
    Private Sub UpdateGroup(ByRef m As MfMake)
        With m
            Select Case .FundType
                Case "bargraph"
                    UpdateBarGraph(m)
                Case "axis"
                    UpdateGraphAxis(m, False)
                Case "bunpu"
                    UpdateBunpuGraph(m, False, 0, 0)
                Case "parenthesis"
                    UpdateParenthesis(m, True)
                Case "draw"
                    ' For an exchanged-axes plot the group is turned with RotateLeft before
                    ' UpdateDrawPlot and turned back with RotateRight after, calling
                    ' ClearOperation before each turn.
                    If m.ExchangeXY Then
                        ClearOperation()
                        m.RotateLeft(m.MinX, m.MinY, m.MaxX)
                        UpdateDrawPlot(m, True)
                        ClearOperation()
                        m.RotateRight(m.MinX, m.MinY, m.MaxY)
                    Else
                        UpdateDrawPlot(m, True)
                    End If
                Case "threed"
                    UpdateThreeDPlot(m)
            End Select
        End With
    End Sub

#End Region

#Region "グループの再計算（３次元プロットの調整）"
    ''' <summary>
    ''' Works like UpdateGroup for the known graph types. For any other FundType it descends into
    ''' child groups, so a plain group holding graphs rebuilds every nested graph at any depth.
    ''' </summary>
    Private Sub RecalcGroup(ByRef m As MfMake, ByVal kx As Single, ByVal ky As Single)
        With m
            Select Case .FundType
                Case "bargraph"
                    UpdateBarGraph(m)
                Case "axis"
                    UpdateGraphAxis(m, False)
                Case "bunpu"
                    UpdateBunpuGraph(m, False, 0, 0)
                Case "parenthesis"
                    UpdateParenthesis(m, True)
                Case "draw"
                    If m.ExchangeXY Then
                        ClearOperation()
                        m.RotateLeft(m.MinX, m.MinY, m.MaxX)
                        UpdateDrawPlot(m, True)
                        ClearOperation()
                        m.RotateRight(m.MinX, m.MinY, m.MaxY)
                    Else
                        UpdateDrawPlot(m, True)
                    End If
                Case "threed"
                    UpdateThreeDPlot(m)
                Case Else
                    For Each m3 As MfMake In m.Children
                        If m3.FigType = modMain.FigTypeConstants.FIG_GROUP Then
                            RecalcGroup(m3, kx, ky)
                        End If
                    Next m3
            End Select
        End With
    End Sub

#End Region

#Region "ベジエ曲線の頂点をドラッグしてるときに呼ばれる"
    ''' <summary>
    ''' Joins the start of m1 to the end of m2. MoveWhich 1 moves m1's start onto m2's end, any
    ''' other value moves m2's end onto m1's start. Afterwards the two are linked as neighbours, or
    ''' m1 is closed when m2 is m1's own tail.
    ''' </summary>
    Private Sub Bind(ByRef m1 As MfMake, ByRef m2 As MfMake, ByVal MoveWhich As Integer)
        If MoveWhich = 1 Then
            m1.StartX = m2.TermX
            m1.StartY = m2.TermY
        Else
            m2.TermX = m1.StartX
            m2.TermY = m1.StartY
        End If
        ' m2 inherits the arrow size only when it has no arrow of its own and m1's arrow has a
        ' positive angle.
        If m2.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_NONE And m1.ArrowAngle > 0.0# Then
            m2.ArrowLength = m1.ArrowLength
            m2.ArrowAngle = m1.ArrowAngle
        End If
        ' ArrowStyle is handled as two parts, the value Mod 100 and the value \ 100, and each part
        ' of m2 that is zero takes m1's part. With m1 = 201 and m2 = 0, the first step gives 1 and
        ' the second gives 201; with m2 = 3 the result is 203.
        If (CInt(m2.ArrowStyle) Mod 100) = 0 Then
            m2.ArrowStyle = (CInt(m1.ArrowStyle) Mod 100 + CInt(m2.ArrowStyle))
        End If
        If (CInt(m2.ArrowStyle) \ 100) = 0 Then
            m2.ArrowStyle = (100 * (CInt(m1.ArrowStyle) \ 100) + CInt(m2.ArrowStyle))
        End If
        ' When m2 is the last segment of m1's own chain, joining would form a loop, so the chain
        ' is closed and recalculated as a whole.
        If m2 Is m1.MfTail Then
            m1.Closed = True
            m1.CalcPointsAll()
        Else
            m2.MfNext = m1
            m1.MfPrev = m2
            m2.CalcPointsAll()
        End If
    End Sub
#End Region

#Region "頂点の移動終了"
    ''' <summary>
    ''' Finishes a vertex drag at canvas point (X, Y). Tables move a column or row boundary instead
    ''' of a vertex. Other figures move the vertex and may join a nearby free end, then resize
    ''' selected companion figures that lined up with the active figure before the move.
    ''' </summary>
    Private Sub PointMoveEnd(ByVal X As Single, ByVal Y As Single)
        Dim m As MfMake
        Dim sizx As Single, sizy As Single
        Dim vx As Single, vy As Single
        Dim Bound As Boolean

        ' Drag flags are cleared first so that every exit path, including the early ones, leaves
        ' no drag running.
        bPointMove = False
        bPointFlag = False
        If MfActive Is Nothing Then
            bColMove = False
            bRowMove = False
            Exit Sub
        End If

        If MfActive.FundType = "table" Then
            If bColMove = True Then
                bColMove = False
                ' A locked table shows the message and exits before SetUndo, so nothing is moved
                ' and no undo point is stored.
                If MfActive.VertexLocked = True Then
                    picCanvas.Cursor = System.Windows.Forms.Cursors.Default
                    GMsgBox("テーブルのサイズを変更するには、[図形]メニューの[図形をロック]を解除してください。", vbOKOnly, "", Nothing, 0)
                    Exit Sub
                End If
                SetUndo(Nothing)
                AdjustToGrid(X, Y)
                ' The grid-snapped X becomes the new position of column boundary nPointIndex;
                ' EditTable then rebuilds the table without opening a dialog.
                MfActive.MoveColPoint(nPointIndex, X, False)
                EditTable(MfActive, ConvertModeConstants.CONVERT_NODIALOG, -1, 0, 0)
                Redraw(False)
                bEditFlag = True
                picCanvas.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf bRowMove = True Then
                bRowMove = False
                If MfActive.VertexLocked = True Then
                    picCanvas.Cursor = System.Windows.Forms.Cursors.Default
                    GMsgBox("テーブルのサイズを変更するには、[図形]メニューの[図形をロック]を解除してください。", vbOKOnly, "", Nothing, 0)
                    Exit Sub
                End If
                SetUndo(Nothing)
                AdjustToGrid(X, Y)
                MfActive.MoveRowPoint(nPointIndex, Y)
                EditTable(MfActive, ConvertModeConstants.CONVERT_NODIALOG, -1, 0, 0)
                Redraw(False)
                bEditFlag = True
                picCanvas.Cursor = System.Windows.Forms.Cursors.Default
            Else
                picCanvas.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Else
            bColMove = False
            bRowMove = False
            Dim VerticalLine As New MfPageObj
            Dim HorizontalLine As New MfPageObj
            Dim HorizontalVirtualLine As New MfPageObj
            Dim VerticalVirtualLine As New MfPageObj
            With MfActive
                ' These bounds are taken before the move. They are used both to find companion
                ' figures now and, after MovePoint, to tell which edge actually moved.
                vx = .MinX()
                vy = .MinY()
                sizx = .MaxX()
                sizy = .MaxY()
                Dim Vwidth As Single = .SizeX()
                Dim Vheight As Single = .SizeY()
                ' When the active figure is a line, a selected top-level line sharing its old left
                ' or right edge is queued to follow in X, and one sharing its old top or bottom is
                ' queued to follow in Y. A shape of equal width beside a horizontal line, or of
                ' equal height beside a vertical line, is queued for resizing.
                If .FigType = FigTypeConstants.FIG_LINE Then
                    For Each m In MfCollection(MfPage)
                        ' Only selected top-level figures other than the active one are considered
                        ' as companions.
                        If Not m.NoParent Then
                            Continue For
                        End If
                        If Not m.Selected Then
                            Continue For
                        End If
                        If m Is MfActive Then
                            Continue For
                        End If
                        With m
                            Select Case .FigType
                                Case FigTypeConstants.FIG_LINE
                                    If .MinX = vx Or .MaxX = sizx Then
                                        VerticalLine.Add(m, Nothing, Nothing, Nothing)
                                    End If
                                    If .MinY = vy Or .MaxY = sizy Then
                                        HorizontalLine.Add(m, Nothing, Nothing, Nothing)
                                    End If
                                Case Is >= FigTypeConstants.FIG_FUNDAMENTAL  '問題あり
                                    If Vheight = 0 Then
                                        If .SizeX = Vwidth Then
                                            HorizontalVirtualLine.Add(m, Nothing, Nothing, Nothing)
                                        End If
                                    End If
                                    If Vwidth = 0 Then
                                        If .SizeY = Vheight Then
                                            VerticalVirtualLine.Add(m, Nothing, Nothing, Nothing)
                                        End If
                                    End If
                            End Select
                        End With
                    Next m
                ' When the active figure is a shape, a horizontal line of the same width or a
                ' vertical line of the same height is queued, as is any shape with the same width
                ' or height.
                ElseIf .FigType >= FigTypeConstants.FIG_FUNDAMENTAL Then
                    For Each m In MfCollection(MfPage)
                        If Not m.NoParent Then
                            Continue For
                        End If
                        If Not m.Selected Then
                            Continue For
                        End If
                        If m Is MfActive Then
                            Continue For
                        End If
                        With m
                            Select Case .FigType
                                Case FigTypeConstants.FIG_LINE
                                    If .SizeY = 0 Then
                                        If .SizeX = Vwidth Then
                                            HorizontalVirtualLine.Add(m, Nothing, Nothing, Nothing)
                                        End If
                                    Else
                                        If .SizeX = 0 Then
                                            If .SizeY = Vheight Then
                                                VerticalVirtualLine.Add(m, Nothing, Nothing, Nothing)
                                            End If
                                        End If
                                    End If
                                Case Is >= FigTypeConstants.FIG_FUNDAMENTAL
                                    If .SizeX = Vwidth Then
                                        HorizontalVirtualLine.Add(m, Nothing, Nothing, Nothing)
                                    End If
                                    If .SizeY = Vheight Then
                                        VerticalVirtualLine.Add(m, Nothing, Nothing, Nothing)
                                    End If
                            End Select
                        End With
                    Next m
                End If


                ' For groups and shapes the order of snapping and AlignPoint differs: isotropic
                ' groups, or a held Shift or Ctrl, snap to the grid before AlignPoint; otherwise
                ' AlignPoint runs first.
                If .FigType = FigTypeConstants.FIG_GROUP Then
                    If .Isotropic Then
                        AdjustToGrid(X, Y)
                        .AlignPoint(nPointIndex, X, Y)
                    Else
                        If ShiftKeyDown() Or CtrlKeyDown() Then
                            AdjustToGrid(X, Y)
                            .AlignPoint(nPointIndex, X, Y)
                        Else
                            .AlignPoint(nPointIndex, X, Y)
                            AdjustToGrid(X, Y)
                        End If
                    End If
                ElseIf .FigType >= FigTypeConstants.FIG_FUNDAMENTAL Then
                    If ShiftKeyDown() Or CtrlKeyDown() Then
                        AdjustToGrid(X, Y)
                        .AlignPoint(nPointIndex, X, Y)
                    Else
                        .AlignPoint(nPointIndex, X, Y)
                        AdjustToGrid(X, Y)
                    End If
                Else
                    AdjustToGrid(X, Y)
                    ' A locked axis discards the snapped value and keeps the vertex's current
                    ' coordinate, for example X stays at DataX(nPointIndex) when bit 1 is set.
                    If PointMoveDirection And 1 Then      '横方向には動かせない
                        X = .DataX(nPointIndex)
                    End If
                    If PointMoveDirection And 2 Then      '縦方向には動かせない
                        Y = .DataY(nPointIndex)
                    End If
                End If
                ' An undo point is recorded only when move undo is enabled and the vertex really
                ' changes position, so a click without movement adds no undo step.
                If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE Then
                    If nPointIndex >= 0 Then
                        If Not (.DataX(nPointIndex) = X) Or Not (.DataY(nPointIndex) = Y) Then
                            SetUndo(Nothing)
                        End If
                    End If
                End If
                ' Sizes and the old vertex position are saved before MovePoint; the group is
                ' rescaled by new size over old, and companion lines move their points from oldX
                ' and oldY.
                Dim oldSizeX As Single = .SizeX
                Dim oldSizeY As Single = .SizeY
                Dim oldX As Single = .DataX(nPointIndex)
                Dim oldY As Single = .DataY(nPointIndex)
                Bound = False
                .MovePoint(nPointIndex, X, Y, False)
                If .FigType = FigTypeConstants.FIG_GROUP Then
                    m = MfActive
                    RecalcGroup(MfActive, MfActive.SizeX / oldSizeX, MfActive.SizeY / oldSizeY)
                    SetMfActive(m, False)
                ElseIf Not .IsClosed Then
                    ' 直線か曲線の場合
                    'Bind check
                    If nPointIndex = 0 And .IsHead Then
                        For Each m In MfCollection(MfPage)
                            With m
                                If .NoParent Then
                                    If .IsTail Then
                                        If Not .Closed Then
                                            If Dist(.TermX - X, .TermY - Y) < 5.0# Then
                                                ' The active figure may join its own other end only
                                                ' when it has at least three points, which is enough
                                                ' to close a shape.
                                                If (m Is MfActive = False) Or (.DataCount >= 3) Then
                                                    ' With bBindConfirm set the user is asked; answering
                                                    ' No ends the search, so no later candidate is
                                                    ' tried.
                                                    If bBindConfirm = True Then
                                                        If GMsgBox("点を接続しますか", vbQuestion + vbYesNo, "", Nothing, 0) = vbYes Then
                                                            Bind(MfActive, m, 1)
                                                            Bound = True
                                                            Exit For
                                                        Else
                                                            Exit For
                                                        End If
                                                    Else
                                                        Bind(MfActive, m, 1)
                                                        Bound = True
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next m
                    End If
                    ' Mirror case for the last vertex of a tail figure: it is joined to the start
                    ' of a nearby open head figure, so the active figure's end moves onto that
                    ' start.
                    If nPointIndex = .LastIndex And .IsTail Then
                        For Each m In MfCollection(MfPage)
                            With m
                                If .NoParent Then
                                    If .IsHead Then
                                        If Not .Closed Then
                                            If Dist(.StartX - X, .StartY - Y) < 5.0# Then
                                                If (m Is MfActive = False) Or (.DataCount >= 3) Then
                                                    If bBindConfirm = True Then
                                                        If GMsgBox("点を接続しますか", vbQuestion + vbYesNo, "", Nothing, 0) = vbYes Then
                                                            Bind(m, MfActive, 2)
                                                            Bound = True
                                                            Exit For
                                                        Else
                                                            Exit For
                                                        End If
                                                    Else
                                                        Bind(m, MfActive, 2)
                                                        Bound = True
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next m
                    End If
                End If

                ' Companion lines follow only when no join took place: each vertical companion
                ' moves its points at oldX to X, and each horizontal one moves its points at oldY
                ' to Y.
                If .FigType = FigTypeConstants.FIG_LINE Then
                    If Not Bound Then
                        If VerticalLine.Count() > 0 Then
                            For Each m In VerticalLine
                                m.MovePointX(oldX, X)
                            Next m
                        End If
                        If HorizontalLine.Count > 0 Then
                            For Each m In HorizontalLine
                                m.MovePointY(oldY, Y)
                            Next m
                        End If
                    End If
                End If
                If HorizontalVirtualLine.Count > 0 Then
                    ' Width companions are resized when the active figure is a shape, or a line
                    ' that is still horizontal after the move.
                    If .FigType <> FigTypeConstants.FIG_LINE OrElse .SizeY = 0 Then
                        For Each m In HorizontalVirtualLine
                            ' Comparing the new bounds with the saved ones shows which edge moved:
                            ' a changed right edge calls AlignWidth and a changed left edge calls
                            ' AlignWidthRight, and both run if both edges changed.
                            If Not (.MaxX = sizx) Then
                                ClearOperation()
                                m.AlignWidth(.SizeX)
                                ' A resized group is rebuilt so its graph content matches the new
                                ' size.
                                If m.FigType = FigTypeConstants.FIG_GROUP Then
                                    UpdateGroup(m)
                                End If
                            End If

                            If Not .MinX = vx Then
                                ClearOperation()
                                m.AlignWidthRight(.SizeX)
                                If m.FigType = FigTypeConstants.FIG_GROUP Then
                                    UpdateGroup(m)
                                End If
                            End If
                        Next m
                    End If
                End If
                If VerticalVirtualLine.Count > 0 Then
                    If .FigType <> FigTypeConstants.FIG_LINE OrElse .SizeX = 0 Then
                        For Each m In VerticalVirtualLine
                            ' Same rule for heights: a changed bottom (MaxY) calls AlignHeight, a
                            ' changed top (MinY) calls AlignHeightBottom, and resized groups are
                            ' rebuilt.
                            If Not .MaxY = sizy Then
                                ClearOperation()
                                m.AlignHeight(.SizeY)
                                If m.FigType = FigTypeConstants.FIG_GROUP Then
                                    UpdateGroup(m)
                                End If
                            End If

                            If Not (.MinY = vy) Then
                                ClearOperation()
                                m.AlignHeightBottom(.SizeY)
                                If m.FigType = FigTypeConstants.FIG_GROUP Then
                                    UpdateGroup(m)
                                End If
                            End If
                        Next m
                    End If
                End If
            End With
            ' One redraw covers the moved vertex, any join and every resized companion.
            Redraw(False)
            picCanvas.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
#End Region

End Class
