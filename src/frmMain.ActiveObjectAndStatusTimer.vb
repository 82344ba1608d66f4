' Tracks the active drawing object, picks and fills the canvas right-click menus, and keeps the
' status panels, toolbar buttons and menus in step with the page, the selection and the clipboard.
' SetMfActive is the one place that changes MfActive and clears pending point, row, column and
' cell-copy modes. SelectActive hit-tests a click, passes the result to SetMfActive, and then lets
' ActiveObjectSelection make that object the only selected one. RightButtonTask chooses between
' the guide, page, point and object menus, and PopupMenuMouseShow builds the object menu.
' Timer1_Tick polls shared module state on each tick and is guarded against re-entry by
' bTimerBusy.
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    Public Sub SetMfActive(ByRef m As MfMake, Optional ByVal bNoRefresh As Boolean = False)

        ' Reassigning the current object returns at once, so the menu state, the icon and the
        ' pending-mode flags below stay untouched and no refresh happens.
        If m Is MfActive Then Exit Sub

        If m Is Nothing Then

            Me.MenuConvert.Enabled = False

            ' With no object to show, the line-width tooltip falls back to the width from MfAttr()
            ' and drops the number if that is Nothing too.
            If MfAttr() Is Nothing Then
                Me.btnLineWidth.ToolTipText = "線の幅"
            Else
                Me.btnLineWidth.ToolTipText = "線の幅:" & MfAttr.LineWidth
            End If

        Else
            Me.MenuConvert.Enabled = True
            Me.btnLineWidth.ToolTipText = "線の幅:" & m.LineWidth
        End If

        Const sHeader As String = "アクティブオブジェクト:"

        MfActive = m

        If MfActive IsNot Nothing Then

            ' The lock menu shows checked if either the vertex lock or the position lock is set,
            ' so one check mark stands for both flags.
            MenuLock.Checked = m.VertexLocked Or m.PosLocked
            MenuLock.Enabled = True

            MenuFigInvisible.Checked = m.Invisible
            MenuFigInvisible.Enabled = True

        Else
            MenuLock.Checked = False
            MenuLock.Enabled = False

            MenuFigInvisible.Checked = False
            MenuFigInvisible.Enabled = False
        End If

        If MfActive IsNot Nothing Then

            ' Only the new object is flagged as selected here. The previous object's Selected flag
            ' is left alone; SelectActive clears it afterwards through ActiveObjectSelection.
            m.Selected = True

            Dim sName As String = m.GetName

            ' An empty name gives neither an icon nor a tooltip. A name that is not in the list
            ' below still gets the tooltip but no icon.
            If Len(sName) = 0 Then
                Me.pnlActive.Image = Nothing
                Me.pnlActive.ToolTipText = ""
            Else
                Select Case sName
					Case "axis" : Me.pnlActive.Image = My.Resources.AO_AXIS
					Case "bargraph" : Me.pnlActive.Image = My.Resources.AO_BARGRAPH
					Case "curve" : Me.pnlActive.Image = My.Resources.AO_CURVE
					Case "func1" : Me.pnlActive.Image = My.Resources.AO_FUNC1
					Case "func2" : Me.pnlActive.Image = My.Resources.AO_FUNC2
					Case "fund" : Me.pnlActive.Image = My.Resources.AO_FUND
					Case "gcurve" : Me.pnlActive.Image = My.Resources.AO_GCURVE
					Case "gfunc1" : Me.pnlActive.Image = My.Resources.AO_GFUNC1
					Case "gfunc2" : Me.pnlActive.Image = My.Resources.AO_GFUNC2
					Case "gfund" : Me.pnlActive.Image = My.Resources.AO_GFUND
					Case "gline" : Me.pnlActive.Image = My.Resources.AO_GLINE
					Case "group" : Me.pnlActive.Image = My.Resources.AO_GROUP
					Case "implicit" : Me.pnlActive.Image = My.Resources.AO_IMPLICIT
					Case "line" : Me.pnlActive.Image = My.Resources.AO_LINE
					Case "par" : Me.pnlActive.Image = My.Resources.AO_PAR
					Case "table" : Me.pnlActive.Image = My.Resources.AO_TABLE
					Case "threed" : Me.pnlActive.Image = My.Resources.AO_THREED
					Case Else : Me.pnlActive.Image = Nothing
                End Select

                Me.pnlActive.ToolTipText = sHeader & m.GetNameJ
            End If

        Else
            Me.pnlActive.Image = Nothing
            Me.pnlActive.ToolTipText = sHeader & "なし"
        End If

        ' These pending point-edit, column/row drag and cell-copy modes belong to the old object,
        ' so they are reset to keep them from acting on the new one.
        bPointFlag = False

        bPointMove = False
        bColMove = False
        bRowMove = False

        bCellCopy = False

        ' Callers that change the active object several times can pass bNoRefresh = True and
        ' repaint once themselves.
        If Not bNoRefresh Then
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Handles a right click at canvas coordinates. The first matching case wins: near a guide
    ''' line, then empty selection (page menu), then a pending vertex pick on a line or curve (point
    ''' menu), else the object menu.
    ''' </summary>
    Private Sub RightButtonTask(ByVal X As Single, ByVal Y As Single)

        If pubGuideShow = True Then
            ' Distances are scaled into screen pixels, so the hit zone is 4 pixels at any zoom.
            ' For example, at ZoomCanvas 2 a click 1.5 units from pubGuideX gives 3 < 4 and opens
            ' the guide menu. Or lets either the vertical or the horizontal guide match.
            If 4 > Math.Abs(X - pubGuideX) * ZoomCanvas Or 4 > Math.Abs(Y - pubGuideY) * ZoomCanvas Then
                Me.PopupMenuGuideB.Show(Me.picCanvas, New Point(CInt2(X * ZoomCanvas), CInt2(Y * ZoomCanvas)))
                Exit Sub
            End If
        End If

        If MfActive Is Nothing Then

            ' The click point is saved so a later "paste here" from the page menu can put the
            ' pasted items at this spot.
            ClipPasteX = X
            ClipPasteY = Y

            Me.PMenuPrintable.Checked = MfCollection(MfPage).Printable
            Me.PMenuMaster.Checked = MfCollection(MfPage).Master

            Me.PMenuPasteHere.Enabled = CanPasteFromClipboard()

            Me.PopupMenuPage.Show(MousePosition)

            Exit Sub

        End If

        If bPointFlag = True Then
            If MfActive.FigType = FigTypeConstants.FIG_LINE Or MfActive.FigType = FigTypeConstants.FIG_CURVE Then
                ' The vertex index must lie inside the active figure's data, so a stale
                ' nPointIndex falls through to the object menu.
                If nPointIndex >= 0 AndAlso nPointIndex < MfActive.DataCount Then

                    bPointFlag = False

                    ' Half the marker size in canvas units, sized so the circle always spans 10
                    ' screen pixels. At zoom 2, d = 2.5 and the box is 5 units wide. The
                    ' 1/ZoomCanvas line width likewise keeps the outline at one pixel.
                    Dim d As Single = 5 / ZoomCanvas

                    Dim pm As New MfMake

                    With pm
                        .SetDiagonal(MfActive(nPointIndex) - d, MfActive.DataY(nPointIndex) - d, MfActive(nPointIndex) + d, MfActive.DataY(nPointIndex) + d)
                        .CalcPoints()
                        .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                        .FundType = "ellipse"
                        .FillStyle = FillStyleConstants.FSTransparent
                        .LineWidth = 1 / ZoomCanvas
                        .LineColor = 255
                        .LineStyle = LineStyleConstants.Solid
                    End With

                    ' The marker ellipse is added to the page as an ordinary item so Redraw paints
                    ' it. It is also stored in the menu's Tag below, so the point-menu handlers
                    ' can reach it.
                    AddMfItem(pm)

                    Me.Redraw(False)


                    Me.PMenuPointToGuideI.Enabled = pubGuideShow
                    Me.PMenuPointToGuideV.Enabled = pubGuideShow
                    Me.PMenuPointToGuideH.Enabled = pubGuideShow

                    With MfActive
                        ' Splitting at an end vertex is offered only if that end joins a neighbour
                        ' or the figure is closed. Interior vertices can always be split. With
                        ' DataCount 4, indexes 1 and 2 qualify without conditions.
                        Me.PMenuPointDivide.Enabled = (nPointIndex = 0 AndAlso (.HasPrev OrElse .Closed)) OrElse
                                                      (nPointIndex = .DataCount - 1 AndAlso (.HasNext OrElse .Closed)) OrElse
                                                      (0 < nPointIndex AndAlso nPointIndex < .DataCount - 1)
                        ' Deleting needs at least three points, so at least two remain after the
                        ' deletion.
                        Me.PMenuPointDelete.Enabled = (.DataCount > 2)
                    End With

                    Me.PopupMenuPoint.Tag = pm

                    Me.picCanvas.Cursor = System.Windows.Forms.Cursors.Default

                    bPointFlag = False

                    Me.PopupMenuPoint.Show(MousePosition)

                    Exit Sub

                End If
            End If
        End If

        ' Any other right click cancels a pending vertex pick and resets the index to -1 before
        ' the object menu opens.
        Me.picCanvas.Cursor = System.Windows.Forms.Cursors.Default

        bPointFlag = False

        nPointIndex = -1

        PopupMenuMouseShow(MousePosition)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Needs MfActive to be set, since the With block reads its members. RightButtonTask only gets
    ''' here after its empty-selection case has returned.
    ''' </summary>
    Private Sub PopupMenuMouseShow(ByVal pt As Point)

        With MfActive

            PMenuGroup.Enabled = CanMakeGroup()

            PMenuUngroup.Enabled = (.FigType = FigTypeConstants.FIG_GROUP)

            ' Regroup applies only to an object that still remembers the group it was taken out
            ' of.
            PMenuRegroup.Enabled = (MfActive.MfOldParent IsNot Nothing)

            PMenuPaste.Enabled = CanPasteFromClipboard()

            PMenuPasteStyle.Enabled = PMenuPaste.Enabled

            ' Paste falls back in order: clipboard figures first, then plain text for a captioned
            ' fundamental that is not a table, then whatever the object itself can take in through
            ' CanPaste.
            If PMenuPaste.Enabled = False Then
                If .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso
                    .FundType <> "table" AndAlso
                    Len(.Caption) > 0 Then
                    Me.PMenuPaste.Enabled = Clipboard.ContainsText
                End If
            End If

            If Me.PMenuPaste.Enabled = False Then
                Me.PMenuPaste.Enabled = .CanPaste
            End If

            ' Text alignment items appear only for objects with a caption. Horizontal and vertical
            ' alignment are separate bit fields of TextAlign, picked out by their masks, so one
            ' item from each row is checked.
            If Len(.Caption) > 0 Then
                Me.PMenuTextAlign_Bar.Visible = True
                Me.PMenuTextAlign.Visible = True

                Me.PMenuTextAlign_Left.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_LEFT
                Me.PMenuTextAlign_Center.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_HCENTER
                Me.PMenuTextAlign_Right.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_RIGHT
                Me.PMenuTextAlign_Both.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_BOTH

                Me.PMenuTextAlign_Top.Checked = (.TextAlign And TextAlignConstants.TA_VERT_MASK) = TextAlignConstants.TA_TOP
                Me.PMenuTextAlign_Middle.Checked = (.TextAlign And TextAlignConstants.TA_VERT_MASK) = TextAlignConstants.TA_VCENTER
                Me.PMenuTextAlign_Bottom.Checked = (.TextAlign And TextAlignConstants.TA_VERT_MASK) = TextAlignConstants.TA_BOTTOM
            Else
                Me.PMenuTextAlign_Bar.Visible = False
                Me.PMenuTextAlign.Visible = False
            End If

        End With

        Me.PopupMenuMouse.Show(pt)

    End Sub

    ''' <summary>
    ''' Makes the active object the only selected item on the current page and returns True only if
    ''' a Selected flag actually changed, so callers can skip a redraw. With Shift held it does
    ''' nothing and returns False, which keeps a multi-selection.
    ''' </summary>
    Private Function ActiveObjectSelection() As Boolean

        Dim bSelected As Boolean
        Dim bActive As Boolean

        If modMain.ShiftKeyDown Then
            Exit Function
        End If

        For Each mi As MfMake In MfCollection(MfPage)

            bActive = (mi Is MfActive)
            bSelected = mi.Selected

            If bSelected <> bActive Then
                mi.Selected = bActive
                ActiveObjectSelection = True
            End If

        Next mi

    End Function

    ''' <summary>
    ''' Gives an empty string for any mode other than the three listed. Otherwise the text comes
    ''' with two line-break tags in front, ready to be appended to a GMsgBox message.
    ''' </summary>
    Private Function DeformInfo() As String

        DeformInfo = ""

        Select Case nDeformMode

            Case DeformModeConstants.DEFORMMODE_CENTER
                DeformInfo = "オブジェクトの中心"

            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                DeformInfo = "オブジェクトの左上端"

            Case DeformModeConstants.DEFORMMODE_GUIDE
                DeformInfo = "ガイド線"

        End Select

        If DeformInfo.Length > 0 Then
            DeformInfo = "<BR><BR>現在の変形の基準: " & DeformInfo
        End If

    End Function

    Private Sub MsgNoGuide(Optional ByVal what As String = "")

        Dim w As String

        ' A numeric argument picks a preset phrase: 1 or 2 choose the two texts. For any other
        ' number, Choose returns Nothing and CStr turns that into an empty prefix.
        If IsNumeric(what) Then

            w = CStr(Choose(Val(what), "整列の基準となる", "変形の基準となる"))

        Else
            w = what
        End If

        GMsgBox(w & "ガイド線が表示されていません。<BR 2>メニューの<Blue>[設定]→[ガイド線の設定]</Col>を使って、ガイド線を表示してください。", MsgBoxStyle.Exclamation)

    End Sub

    ''' <summary>
    ''' Tries three hit tests in turn: hit-line mode 0, then mode 1, then the call with True. The
    ''' first object found wins. pubHitLineMode keeps the value of the last pass that was tried.
    ''' </summary>
    Private Sub SelectActive(ByVal X As Single, ByVal Y As Single)

        pubHitLineMode = 0

        Dim mm As MfMake = GetHitItem(X, Y, False)

        If mm Is Nothing Then
            pubHitLineMode = 1
            mm = GetHitItem(X, Y, False)
        End If

        If mm Is Nothing Then
            mm = GetHitItem(X, Y, True)
        End If

        If mm Is Nothing Then

            If MfActive IsNot Nothing Then

                ' SetMfActive takes its argument ByRef, so Nothing is passed through a variable
                ' rather than as a literal.
                Dim m2 As MfMake = Nothing
                SetMfActive(m2)
                ' When deselecting, the canvas is redrawn only if some object's selected state
                ' changed. Selecting a hit always redraws.
                If ActiveObjectSelection() Then
                    Me.Redraw(False)
                End If

            End If

        Else
            SetMfActive(mm)
            ActiveObjectSelection()
            Me.Redraw()

        End If

    End Sub

    ''' <summary>
    ''' True when the selected top-level objects are enough to form a group: one line or curve is
    ''' enough by itself, while other figures need at least two. One ellipse and one rectangle give
    ''' iFigs 2, so the result is True; a single ellipse gives False.
    ''' </summary>
    Private Function CanMakeGroup() As Boolean

        Dim iFigs As Integer

        For Each mi As MfMake In modMain.MfCollection(MfPage)

            If mi.NoParent AndAlso mi.Selected Then

                Select Case mi.FigType

                    Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                        CanMakeGroup = True
                        Exit For

                    Case Else
                        iFigs = iFigs + 1

                        If iFigs > 1 Then
                            CanMakeGroup = True
                            Exit For
                        End If

                End Select

            End If

        Next mi

    End Function

    ''' <summary>
    ''' Polled from the timer to close a floating list: it hides on Escape, or when a mouse button
    ''' is down while the pointer is outside the control's client rectangle.
    ''' </summary>
    Private Sub HideCheck(ByVal c As System.Windows.Forms.Control)

        With c

            If .Visible Then
                If EscKeyDown() Then
                    .Hide()
                Else
                    If MouseButtons <> System.Windows.Forms.MouseButtons.None Then

                        Dim p As Point = .PointToClient(MousePosition)

                        If p.X < 0 Then
                            .Hide()
                        ElseIf p.X > .Width Then
                            .Hide()
                        ElseIf p.Y < 0 Then
                            .Hide()
                        ElseIf p.Y > .Height Then
                            .Hide()
                        End If
                    End If
                End If
            End If

        End With

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Runs only while this form is the foreground window, so the status polling and the prompt
        ' below stay quiet while another window is in front.
        If GetForegroundWindow() <> Me.Handle.ToInt32 Then
            Exit Sub
        End If

        ' The flag keeps a tick from re-entering while a modal message box pumps messages. It is
        ' cleared after the outer Try, so an exception inside cannot leave it stuck.
        If bTimerBusy Then Exit Sub

        Try

            bTimerBusy = True

            If MfActive Is Nothing Then
                ' A pending bitmap-extraction action is finished once no object is active. The
                ' user is asked whether to cut out the bitmap. On No, the saved object becomes
                ' MfActive again (set directly, without SetMfActive) and the range item is removed
                ' from the page.
                If bXTransformBmp Then
                    bNoMouseMove = True
                    StatusBarHelp()
                    bXTransformBmp = False
                    If MfActive Is Nothing Then
                        If GMsgBox("ビットマップの切り出しを実行しますか。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            Me.EndXTransformBmp()
                        Else
                            If mmExtract IsNot Nothing Then
                                MfActive = mmExtract
                                mmExtract = Nothing
                            End If
                            If mmRange IsNot Nothing Then
                                RemoveMfItem(mmRange, False)
                                mmRange = Nothing
                            End If
                            Me.Redraw()
                        End If
                    End If
                    bNoMouseMove = False
                End If
            End If

            ' キャッチチェック

            If Me.picColor.Visible Then
                ' カラーキャッチリスト表示中

                HideCheck(Me.picColor)

            End If

            ' ページキャッチチェック

            If Me.lbPage.Visible Then
                ' ページキャッチリスト表示中

                HideCheck(Me.lbPage)

            End If

            ' フォントサイズキャッチチェック

            If Me.lbFontSize.Visible Then
                ' フォントキャッチリスト表示中


                HideCheck(Me.lbFontSize)

            End If

            ' キャッチチェック終了

            Dim CliText As Boolean

            ' ペースト

            Try
                ' If reading the clipboard text fails, CliText keeps the ContainsText result. If
                ' the clipboard cannot be opened at all, it stays False.
                CliText = Clipboard.ContainsText

                If CliText Then

                    Try
                        ' Large clipboard text is costly to fetch, so once the last length was
                        ' above 60000 it is measured again only when the skip counter passes 50,
                        ' that is on every 51st tick. Smaller texts are measured on every tick.
                        If nClipTextLength > 60000 Then
                            nClipCheckSkip += 1
                            If nClipCheckSkip > 50 Then
                                nClipTextLength = Len(Clipboard.GetText)
                                nClipCheckSkip = 0
                            End If
                        Else
                            nClipTextLength = Len(Clipboard.GetText)
                        End If

                        CliText = (nClipTextLength > 0)

                    Catch ex As Exception

                        ' 450=Member of the clipboard is too large for allocation 
                        '          クリップボードのメンバーが大き過ぎるため割り当てられません。 

                    End Try
                End If
            Catch ex As Exception

                ' 'ComponentModel.Win32Exception'.
                ' クリップボードを他プログラムが使用中のためクリップボードにアクセスできません。

            End Try

            ' クリップボード対策終了

            If MfPage <= MfPageMax Then
                ' Pages are zero-based inside and shown one-based. MfPage 2 with MfPageMax 4 shows
                ' 3/5.
                Me.pnlPage.Text = CStr(MfPage + 1) & "/" & CStr(MfPageMax + 1) & "ページ "
            Else
                Me.pnlPage.Text = CStr(MfPage + 1) & "ページ "
            End If

            ' Xor is true only when the page flag differs from the cached panel state, so the
            ' image is swapped only when that state changes, not on every tick.
            If MfCollection(MfPage).Printable Xor bPanelPrintChecked Then
                bPanelPrintChecked = Not bPanelPrintChecked
                If bPanelPrintChecked Then
                    Me.pnlPrint.Image = My.Resources.STATUS_CHECK
                Else
                    Me.pnlPrint.Image = My.Resources.STATUS_UNCHECK
                End If
            End If

            If MfCollection(MfPage).Master Xor bPanelMasterChecked Then
                bPanelMasterChecked = Not bPanelMasterChecked
                If bPanelMasterChecked Then
                    Me.pnlMaster.Image = My.Resources.STATUS_CHECK
                Else
                    Me.pnlMaster.Image = My.Resources.STATUS_UNCHECK
                End If
            End If

            ' ガイド座標
            ' ガイド線座標表示変更
            If pubGuideShow Then
                ' The guide coordinates are shown only while the guide is visible and are cleared
                ' otherwise.
                Me.pnlGuide.Text = CoordFormat(pubGuideX) & ", " & CoordFormat(pubGuideY)
            Else
                Me.pnlGuide.Text = ""
            End If

            Dim dArea As Single

            ' 図形座標（選択座標）

            If MfActive Is Nothing Then

                ' アクティブオブジェクトがない場合

                If (bDrawFlag Or bMoveFlag) = False Then
                    ' 描画中や移動中でない場合

                    Me.pnlPos.Text = ""
                    ' While an object is being drawn or moved, the position and size panels are
                    ' left as they are, presumably because the drawing and moving code fills them.
                    Me.pnlSize.Text = ""

                End If

                ' 面積
                Me.pnlArea.Text = ""

                ' With nothing active, the font buttons show the template's font.
                sButtonFontName = MfTemplate.FontName
                vButtonFontSize = MfTemplate.FontSize

            Else

                ' アクティブオブジェクトがある場合

                With MfActive

                    PosSize(.PosX1, .PosY1, .PosX2, .PosY2)

                    ' A negative area from the object is shown as question marks rather than as a
                    ' number.
                    dArea = .MfHead.Area

                    sButtonFontName = .FontName
                    vButtonFontSize = .FontSize

                    ' For a group, the font buttons take the font of the first child that is a
                    ' captioned string shape. If no child is, they take the first captioned
                    ' fundamental child of any kind.
                    If .FigType = FigTypeConstants.FIG_GROUP Then

                        Dim bFound As Boolean = False

                        For Each m2 As MfMake In .Children

                            If m2.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso
                            Len(m2.Caption) > 0 AndAlso
                            m2.FundType = "string" Then
                                ' 対象が1つの場合のフォント情報取得
                                sButtonFontName = m2.FontName
                                vButtonFontSize = m2.FontSize
                                bFound = True
                                Exit For
                            End If
                        Next

                        If bFound = False Then

                            For Each m2 As MfMake In .Children
                                If m2.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso
                                    Len(m2.Caption) > 0 Then

                                    sButtonFontName = m2.FontName
                                    vButtonFontSize = m2.FontSize

                                    Exit For
                                End If
                            Next
                        End If

                    End If

                End With

                If dArea < 0 Then
                    Me.pnlArea.Text = "???"
                Else
                    Me.pnlArea.Text = CoordFormat(dArea)
                End If

            End If

            cButtonFontNameColor = System.Drawing.Color.Black
            cButtonFontSizeColor = System.Drawing.Color.Black

            Dim b_NotEmpty As Boolean
            Dim bCanBind As Boolean
            Dim bCanDelete As Boolean
            Dim b2 As Boolean
            Dim bCanMove As Boolean
            Dim bCanPaste As Boolean

            ' A single pass over the page collects the enable flags. bCanBind is set if any
            ' figure's type value is at or below FIG_CURVE. bCanDelete is set if any top-level
            ' item is selected. A selected item whose font name or size differs from the buttons
            ' recolours that button text, once for each.
            If MfCollection(MfPage).Count > 0 Then

                b_NotEmpty = True

                For Each m2 As MfMake In MfCollection(MfPage)

                    Select Case m2.FigType
                        Case Is <= FigTypeConstants.FIG_CURVE
                            bCanBind = True
                    End Select

                    If m2.NoParent AndAlso m2.Selected Then

                        bCanDelete = True

                        If b2 = False Then
                            If m2.FontName <> Me.sButtonFontName Then
                                cButtonFontNameColor = System.Drawing.ColorTranslator.FromOle(RGB(128, 128, 255))
                                b2 = True
                            End If
                        End If

                        If bCanMove = False Then
                            If m2.FontSize = vButtonFontSize Then
                            Else
                                cButtonFontSizeColor = System.Drawing.ColorTranslator.FromOle(RGB(128, 128, 255))
                                bCanMove = True
                            End If
                        End If

                    End If

                Next

                ' bCanMove served above only as the "size already recoloured" marker. It now takes
                ' its real meaning: moving is allowed when something is selected, or whenever Ctrl
                ' or Alt is held.
                bCanMove = bCanDelete

                If CtrlKeyDown() Or AltKeyDown() Then
                    bCanMove = True
                End If

            Else
                b_NotEmpty = False
                bCanBind = False
                bCanDelete = False
                bCanMove = False
            End If

            ' Each group of related controls is switched together, and only the first one's state
            ' is compared, so the others are expected to match it.
            If Me.btnVertexBind.Enabled <> bCanBind Then

                Me.btnVertexBind.Enabled = bCanBind
                Me.btnVertexDivide.Enabled = bCanBind
                Me.btnVertexAdd.Enabled = bCanBind
                Me.btnVertexRemove.Enabled = bCanBind

            End If

            If Me.MenuTool_VertexBind.Enabled <> bCanBind Then

                Me.MenuTool_VertexBind.Enabled = bCanBind
                Me.MenuTool_VertexSeparate.Enabled = bCanBind
                Me.MenuTool_VertexAdd.Enabled = bCanBind
                Me.MenuTool_VertexDelete.Enabled = bCanBind

                Me.MenuDeleteByRange.Enabled = bCanBind

            End If

            Me.btnPageTop.Enabled = MfPage > 0
            Me.btnPagePrev.Enabled = MfPage > 0
            Me.btnPageNext.Enabled = MfPage < MfPageMax
            Me.btnPageLast.Enabled = MfPage < MfPageMax

            ' From here on, b_NotEmpty means that an object is active rather than that the page
            ' has items.
            b_NotEmpty = (MfActive IsNot Nothing)

            Me.btnToolEdit.Enabled = b_NotEmpty

            If Me.btnMoveLeft.Enabled <> bCanMove Then
                Me.btnMoveLeft.Enabled = bCanMove
                Me.btnMoveRight.Enabled = bCanMove
                Me.btnMoveUp.Enabled = bCanMove
                Me.btnMoveDown.Enabled = bCanMove
            End If

            If Me.btnCut.Enabled <> bCanDelete Then
                Me.btnCut.Enabled = bCanDelete
                Me.btnCopy.Enabled = bCanDelete
                Me.btnDelete.Enabled = bCanDelete
            End If

            If MfActive IsNot Nothing Then
                bCanPaste = MfActive.CanPaste
            End If

            Me.btnPaste.Enabled = CanPasteFromClipboard() Or bCanPaste
            ' Paste-data is offered whenever the clipboard has text, or while Shift is held.
            Me.btnPasteData.Enabled = CliText Or ShiftKeyDown()

            Me.btnUndo.Enabled = UndoCount > 0
            Me.btnRedo.Enabled = RedoCount > 0

            ' グループ化ボタン
            bCanMove = CanMakeGroup()
            ' bCanMove is reused for whether a new group can be formed. Without an active object,
            ' the border menus depend on that result alone.
            Me.MenuGroup_Group.Enabled = bCanMove
            Me.btnGroup.Enabled = bCanMove

            Dim bIsGroup As Boolean
            Dim bIsRegroup As Boolean
            Dim bIsClip As Boolean

            If MfActive Is Nothing Then

                bIsGroup = False

                bIsRegroup = False

                bIsClip = False

                Me.MenuGroup_Border.Enabled = bCanMove
                Me.MenuGroup_ApplyBorder.Enabled = bCanMove

            Else

                ' グループ図形かどうか
                bIsGroup = (MfActive.FigType = FigTypeConstants.FIG_GROUP)

                ' 再グループ化
                bIsRegroup = (MfActive.MfOldParent IsNot Nothing)

                ' グループ作成
                bCanMove = bCanMove OrElse bIsGroup AndAlso MfActive.FundType = ""

                Me.MenuGroup_Border.Enabled = True
                Me.MenuGroup_ApplyBorder.Enabled = True

                ' クリッピング＝テキストマスク作成
                bIsClip = (bIsGroup OrElse
                            MfActive.FigType = FigTypeConstants.FIG_FUNC1 OrElse
                            MfActive.FigType = FigTypeConstants.FIG_FUNC2 OrElse
                            MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso Len(MfActive.PictureName) > 0)

            End If

            ' クリッピング＝テキストマスク作成
            Me.MenuGroup_Clipping.Enabled = bIsClip

            ' 再グループ化
            Me.MenuGroup_Regroup.Enabled = bIsRegroup
            Me.btnRegroup.Enabled = bIsRegroup

            ' The ungroup and related group-only menus are updated as a block, only when the
            ' ungroup state changes.
            If Me.MenuGroup_Ungroup.Enabled <> bIsGroup Then
                ' グループ化解除
                Me.MenuGroup_Ungroup.Enabled = bIsGroup
                Me.btnUngroup.Enabled = bIsGroup

                ' グループ作成
                Me.MenuGroup_Separate.Enabled = bIsGroup

                ' 端点固定延長
                Me.MenuGroup_StretchLFix.Enabled = bIsGroup
                Me.MenuGroup_StretchRFix.Enabled = bIsGroup
                Me.MenuGroup_StretchTFix.Enabled = bIsGroup
                Me.MenuGroup_StretchBFix.Enabled = bIsGroup

                ' オブジェクトの移動
                Me.MenuGroup_Move.Enabled = bIsGroup

                ' 平行移動量指定
                Me.MenuGroup_Offset.Enabled = bIsGroup

                ' アスペクト比を常に保持
                Me.MenuGroup_Isotropic.Enabled = bIsGroup

            End If

            If bIsGroup Then
                ' The isotropic check mirrors the active group's own setting and is cleared for
                ' anything that is not a group.
                Me.MenuGroup_Isotropic.Checked = MfActive.Isotropic
            Else
                Me.MenuGroup_Isotropic.Checked = False
            End If


            Dim d As MfMake = MfAttr()

            ' Bold and italic buttons follow the attribute source from MfAttr(). If it returns
            ' Nothing they keep their last state.
            If d IsNot Nothing Then
                Me.btnBold.Checked = d.FontBold
                Me.btnItalic.Checked = d.FontItalic
            End If

            ' The font name and size buttons are invalidated so they repaint with the font values
            ' and colours chosen above.
            Me.btnFontName.Invalidate()
            Me.btnFontSize.Invalidate()

            d = Nothing

            ' ツールバー
            If btnFrontMost.Enabled <> b_NotEmpty Then
                Me.btnSelectAlternate.Enabled = b_NotEmpty
                Me.btnFrontMost.Enabled = b_NotEmpty
                Me.btnBackMost.Enabled = b_NotEmpty
                Me.btnFlipLR.Enabled = b_NotEmpty
                Me.btnFlipUD.Enabled = b_NotEmpty
                Me.btnRotateR.Enabled = b_NotEmpty
                Me.btnRotateL.Enabled = b_NotEmpty
            End If

            ' Save stays disabled while overwriting is blocked.
            Me.btnSave.Enabled = Not bPreventOverwrite


        Catch ex As Exception

        End Try

        bTimerBusy = False

    End Sub

    Private Sub btnBold_Click(sender As Object, e As EventArgs) Handles btnBold.Click

        DoBold()

    End Sub

End Class
