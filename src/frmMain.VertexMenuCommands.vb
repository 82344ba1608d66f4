Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' 頂点メニュー：ツール、ガイド線を基準にした整列・削除、始点・終点、交換、延長
	'----------------------------------------------------------------------

	' 頂点ツール（メニューとツールボタン）
	Private Sub MenuTool_VertexAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTool_VertexAdd.Click
		' Each tool handler stores the clicked item's caption in the shared dialog title, switches
		' the edit tool through FigTypeTask and then closes the menu with EndMenu; the other three
		' tool handlers keep the same order.
		pubDialogTitle = GetMenuName(eventSender)
		FigTypeTask(FigTypeConstants.FIG_ADDPT)
		EndMenu()
	End Sub
	Private Sub MenuTool_VertexDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTool_VertexDelete.Click
		pubDialogTitle = GetMenuName(eventSender)
		FigTypeTask(FigTypeConstants.FIG_DELPT)
		EndMenu()
	End Sub
	Private Sub MenuTool_VertexBind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTool_VertexBind.Click
		pubDialogTitle = GetMenuName(eventSender)
		FigTypeTask(FigTypeConstants.FIG_BIND)
		EndMenu()
	End Sub
	Private Sub MenuTool_VertexSeparate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTool_VertexSeparate.Click
		pubDialogTitle = GetMenuName(eventSender)
		FigTypeTask(FigTypeConstants.FIG_SEPARATE)
		EndMenu()
	End Sub
	' Toolbar buttons go through the menu items, as btnPointer does.
	Private Sub btnVertexAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnVertexAdd.Click
		' PerformClick raises the menu item's own Click, so eventSender there is the menu item and
		' GetMenuName takes the title from the menu rather than from the button.
		MenuTool_VertexAdd.PerformClick()
	End Sub
	Private Sub btnVertexRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnVertexRemove.Click
		MenuTool_VertexDelete.PerformClick()
	End Sub
	Private Sub btnVertexBind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnVertexBind.Click
		MenuTool_VertexBind.PerformClick()
	End Sub
	Private Sub btnVertexDivide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnVertexDivide.Click
		MenuTool_VertexSeparate.PerformClick()
	End Sub

	' ガイド線を基準に削除（0 上, 1 下, 2 左, 3 右）
	Private Sub MenuVertexRemove_Top_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexRemove_Top.Click
		' The guide-based remove and align handlers use a fixed title instead of GetMenuName, so
		' every direction shows the same dialog title.
		pubDialogTitle = "頂点の削除"
		' An error raised inside DoMenuVertexRemove resumes at the next statement, which keeps
		' EndMenu running after a failure.
		On Error Resume Next
		DoMenuVertexRemove(0)
		Call EndMenu()
	End Sub
	Private Sub MenuVertexRemove_Bottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexRemove_Bottom.Click
		pubDialogTitle = "頂点の削除"
		On Error Resume Next
		DoMenuVertexRemove(1)
		Call EndMenu()
	End Sub
	Private Sub MenuVertexRemove_Left_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexRemove_Left.Click
		pubDialogTitle = "頂点の削除"
		On Error Resume Next
		DoMenuVertexRemove(2)
		Call EndMenu()
	End Sub
	Private Sub MenuVertexRemove_Right_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexRemove_Right.Click
		pubDialogTitle = "頂点の削除"
		On Error Resume Next
		DoMenuVertexRemove(3)
		Call EndMenu()
	End Sub

	' ガイド線を基準に整列（0 上, 1 下, 2 左, 3 右）
	Private Sub MenuVertexAlign_Top_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexAlign_Top.Click
		pubDialogTitle = "頂点の整列"
		On Error Resume Next
		DoMenuVertexAlign(0)
		Call EndMenu()
	End Sub
	Private Sub MenuVertexAlign_Bottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexAlign_Bottom.Click
		pubDialogTitle = "頂点の整列"
		On Error Resume Next
		DoMenuVertexAlign(1)
		Call EndMenu()
	End Sub
	Private Sub MenuVertexAlign_Left_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexAlign_Left.Click
		pubDialogTitle = "頂点の整列"
		On Error Resume Next
		DoMenuVertexAlign(2)
		Call EndMenu()
	End Sub
	Private Sub MenuVertexAlign_Right_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexAlign_Right.Click
		pubDialogTitle = "頂点の整列"
		On Error Resume Next
		DoMenuVertexAlign(3)
		Call EndMenu()
	End Sub

	''' <summary>
	''' Vertices beyond the guide are pulled onto it: 0 those above the horizontal guide, 1 those
	''' below it, 2 those left of the vertical guide, 3 those right of it.
	''' </summary>
	Private Sub DoMenuVertexAlign(ByVal Index As Short)
		Dim MfItemCol As New MfPageObj
		Dim Mf As MfMake

		' Every mode measures against the guide, so without it the user is prompted by NeedGuide
		' and no shape changes.
		If Not pubGuideShow Then
			Call NeedGuide()
			Exit Sub
		End If
		If MfActive Is Nothing Then Exit Sub
		For Each Mf In MfCollection(MfPage)
			' Only selected top-level shapes are considered, and each must report CanAlignPoints
			' itself; the menu state only checks the active shape.
			If Mf.Selected = True And Mf.NoParent = True Then
				If Mf.CanAlignPoints() Then MfItemCol.Add(Mf, Nothing, Nothing, Nothing)
			End If
		Next
		' Leaving before SetUndo means an empty selection records no undo step.
		If MfItemCol.Count() = 0 Then Exit Sub

		' One undo snapshot is taken before the loop, so a single undo restores every aligned
		' shape together.
		Call SetUndo(Nothing)
		For Each Mf In MfItemCol
			Select Case Index
				Case 0
					' Top and bottom pass the horizontal guide Y as the limit and the guide X as
					' the second coordinate; left and right swap the two.
					Mf.TopAlignPoints(pubGuideY, 0, pubGuideX, 0)
				Case 1
					Mf.BottomAlignPoints(pubGuideY, 0, pubGuideX, 0)
				Case 2
					Mf.LeftAlignPoints(pubGuideX, 0, pubGuideY, 0)
				Case 3
					Mf.RightAlignPoints(pubGuideX, 0, pubGuideY, 0)
			End Select
			' Each changed shape is recalculated inside the loop, and the screen is redrawn only
			' once after all of them.
			Mf.CalcPointsAll()
		Next Mf
		bEditFlag = True
		Call Redraw(False)
	End Sub

	' 始点・終点をガイド線へ（Index 0 交点, 1 X のみ, 2 Y のみ）
	Private Sub MenuVertexStart_Guide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexStart_Guide.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuEndPointToGuide(True, 0)
		EndMenu()
	End Sub
	Private Sub MenuVertexStart_GuideX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexStart_GuideX.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuEndPointToGuide(True, 1)
		EndMenu()
	End Sub
	Private Sub MenuVertexStart_GuideY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexStart_GuideY.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuEndPointToGuide(True, 2)
		EndMenu()
	End Sub
	Private Sub MenuVertexEnd_Guide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexEnd_Guide.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuEndPointToGuide(False, 0)
		EndMenu()
	End Sub
	Private Sub MenuVertexEnd_GuideX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexEnd_GuideX.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuEndPointToGuide(False, 1)
		EndMenu()
	End Sub
	Private Sub MenuVertexEnd_GuideY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexEnd_GuideY.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuEndPointToGuide(False, 2)
		EndMenu()
	End Sub

	''' <summary>
	''' Moves the start (bStart) or end point of every selected line or curve contour onto the
	''' guide: Index 0 to the intersection, 1 only X to the vertical guide, 2 only Y to the
	''' horizontal guide. Works like DoMenuStartToEnd, with the guide as the target.
	''' </summary>
	Private Sub DoMenuEndPointToGuide(ByVal bStart As Boolean, ByVal Index As Short)
		If Not pubGuideShow Then
			Call NeedGuide()
			Exit Sub
		End If
		If MfActive Is Nothing Then Exit Sub
		Dim objops As New MfPageObj
		Dim mfw As MfMake
		Dim cx As MfMake
		Dim bRefused As Boolean
		Dim bDone As Boolean

		' The Operated flag is what stops a contour from being collected twice, so it is cleared
		' before the scan.
		ClearOperation()
		For Each mfw In MfCollection(MfPage)
			If mfw.Selected And mfw.NoParent Then
				If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
					' Selected members of one chain share the same MfHead, so the chain is added
					' once through its head and flagged.
					cx = mfw.MfHead
					If Not cx.Operated Then
						objops.Add(cx)
						cx.Operated = True
					End If
				End If
			End If
		Next mfw
		' With no line or curve selected, the method leaves before SetUndo and records no undo
		' step.
		If objops.Count() = 0 Then Exit Sub

		SetUndo()
		For Each cx In objops
			Dim bRet As Boolean
			If bStart Then
				Select Case Index
					' A True result from the Set methods means that contour refused the change; it
					' is left as it was and is not recalculated.
					Case 0 : bRet = cx.SetStartXY(pubGuideX, pubGuideY)
					Case 1 : bRet = cx.SetStartX(pubGuideX)
					Case Else : bRet = cx.SetStartY(pubGuideY)
				End Select
			Else
				Select Case Index
					' The end point belongs to the last member of the chain, so the end cases go
					' through MfTail, while the start is set on the head.
					Case 0 : bRet = cx.MfTail.SetTermXY(pubGuideX, pubGuideY)
					Case 1 : bRet = cx.MfTail.SetTermX(pubGuideX)
					Case Else : bRet = cx.MfTail.SetTermY(pubGuideY)
				End Select
			End If
			If bRet Then
				bRefused = True
			Else
				cx.CalcPointsAll()
				bDone = True
			End If
		Next cx
		' If at least one contour moved, the page is redrawn and marked edited. If every contour
		' refused, DoMenuUndo is called to return to the state SetUndo saved.
		If bDone Then
			Redraw()
			bEditFlag = True
		Else
			DoMenuUndo()
		End If
		' One refusal message covers all refused contours, and it is shown after the successful
		' ones have already been applied.
		If bRefused Then ErrorStartAndEnd()
	End Sub

	' ガイド線の交点に新しく始点／終点を追加
	Private Sub MenuAddNewStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddNewStart.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuAddNewEndPoint(True)
		EndMenu()
	End Sub
	Private Sub MenuAddNewTerm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddNewTerm.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuAddNewEndPoint(False)
		EndMenu()
	End Sub

	''' <summary>
	''' Adds the guide intersection as a new first (bStart) or last vertex of every selected line or
	''' curve contour.
	''' </summary>
	Private Sub DoMenuAddNewEndPoint(ByVal bStart As Boolean)
		If Not pubGuideShow Then
			Call NeedGuide()
			Exit Sub
		End If
		If MfActive Is Nothing Then Exit Sub
		Dim objops As New MfPageObj
		Dim mfw As MfMake
		Dim cx As MfMake
		ClearOperation()
		For Each mfw In MfCollection(MfPage)
			If mfw.Selected And mfw.NoParent Then
				If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
					cx = mfw.MfHead
					If Not cx.Operated Then
						objops.Add(cx)
						cx.Operated = True
					End If
				End If
			End If
		Next mfw
		If objops.Count() = 0 Then Exit Sub
		SetUndo()
		For Each cx In objops
			If bStart Then
				' Inserting at index 0 on the head makes the guide intersection the new first
				' vertex, and the head is then recalculated.
				cx.InsertData(0, pubGuideX, pubGuideY)
				cx.CalcPointsAll()
			Else
				' Appending on MfTail places the intersection after the chain's last vertex, and
				' only that tail member is recalculated.
				cx.MfTail.AddData(pubGuideX, pubGuideY)
				cx.MfTail.CalcPointsAll()
			End If
		Next cx
		bEditFlag = True
		Redraw()
	End Sub

	' 終点と始点を結ぶ
	Private Sub MenuVertexBindStartEnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexBindStartEnd.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuBindStartEnd()
		EndMenu()
	End Sub

	''' <summary>
	''' Closes every selected line or curve contour: either a vertex equal to the start is added
	''' after the end, or the end vertex is moved onto the start.
	''' </summary>
	Private Sub DoMenuBindStartEnd()
		' Static, so the option chosen last time is offered as the default on the next call.
		Static nLast As Integer
		If MfActive Is Nothing Then Exit Sub
		Dim objops As New MfPageObj
		Dim mfw As MfMake
		Dim cx As MfMake
		Dim bRefused As Boolean
		ClearOperation()
		For Each mfw In MfCollection(MfPage)
			If mfw.Selected And mfw.NoParent Then
				' A group with an empty FundType and exactly one child is treated as that child;
				' Children is indexed from 1.
				If mfw.FigType = FigTypeConstants.FIG_GROUP And mfw.FundType = "" And mfw.ChildrenCount = 1 Then mfw = mfw.Children.Item(1)
				If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
					cx = mfw.MfHead
					If Not cx.Operated Then
						' Chains that are already closed are flagged but not collected. The test
						' is exact equality, so start (0, 0) with end (0, 0) is skipped, while end
						' (0, 0.001) is still closed.
						If cx.StartX <> cx.MfTail.TermX Or cx.StartY <> cx.MfTail.TermY Then objops.Add(cx)
						cx.Operated = True
					End If
				End If
			End If
		Next mfw
		If objops.Count() = 0 Then Exit Sub
		Dim n As Integer
		' The chooser returns 0 to append a copy of the start after the end or 1 to move the end
		' onto the start; cancel or any other value leaves before SetUndo.
		n = ChooseBoxEx2(nLast, "", "終点と始点を結びます。", New Object() {"終点の後に始点と同じ頂点を追加する(&A)", "終点を始点の位置に移動する(&M)", "キャンセル#"})
		If n < 0 Or n > 1 Then Exit Sub
		' The choice is stored only after it passes the range check, so a cancelled dialog keeps
		' the previous default.
		nLast = n
		SetUndo()
		For Each cx In objops
			If n = 0 Then
				cx.MfTail.AddData(cx.StartX, cx.StartY)
				cx.MfTail.CalcPointsAll()
			Else
				' A True result from SetTermXY means the move was refused, and that contour is not
				' recalculated.
				If cx.MfTail.SetTermXY(cx.StartX, cx.StartY) Then
					bRefused = True
				Else
					cx.CalcPointsAll()
				End If
			End If
		Next cx
		bEditFlag = True
		Redraw()
		If bRefused Then ErrorStartAndEnd()
	End Sub

	' 始点と終点の交換（0 そのまま交換, 1 X の小さい側, 2 X の大きい側, 3 Y の小さい側, 4 Y の大きい側を始点に）
	Private Sub MenuVertexSwapNormal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexSwapNormal.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexSwap(0)
		EndMenu()
	End Sub
	Private Sub MenuVertexSwapLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexSwapLeft.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexSwap(1)
		EndMenu()
	End Sub
	Private Sub MenuVertexSwapRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexSwapRight.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexSwap(2)
		EndMenu()
	End Sub
	Private Sub MenuVertexSwapTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexSwapTop.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexSwap(3)
		EndMenu()
	End Sub
	Private Sub MenuVertexSwapBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexSwapBottom.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexSwap(4)
		EndMenu()
	End Sub

	''' <summary>
	''' Reverses the direction of every selected chain (SwapEx walks the whole chain). Index 0
	''' always reverses; 1 to 4 reverse only chains whose start is not already on the wanted side.
	''' </summary>
	Private Sub DoMenuVertexSwap(ByVal Index As Integer)
		If MfActive Is Nothing Then Exit Sub
		Dim objops As New MfPageObj
		Dim mfw As MfMake
		Dim cx As MfMake
		Dim b As Boolean
		ClearOperation()
		For Each mfw In MfCollection(MfPage)
			If mfw.Selected And mfw.NoParent Then
				If mfw.FigType = FigTypeConstants.FIG_GROUP And mfw.FundType = "" And mfw.ChildrenCount = 1 Then mfw = mfw.Children.Item(1)
				' This comparison relies on the numeric order of FigTypeConstants: a shape
				' qualifies when its type value is at most FIG_CURVE or when it reports CanSwapEx.
				If mfw.FigType <= FigTypeConstants.FIG_CURVE Or mfw.CanSwapEx() Then
					cx = mfw.MfHead
					If Not cx.Operated Then
						cx.Operated = True
						Select Case Index
							' For modes 1 to 4, a chain is collected only when its start lies on
							' the wrong side of its end. In mode 1, start X 50 with end X 10 is
							' reversed, while 10 with 50 is left alone; equal values are never
							' reversed.
							Case 1 : b = cx.StartX > cx.MfTail.TermX
							Case 2 : b = cx.StartX < cx.MfTail.TermX
							Case 3 : b = cx.StartY > cx.MfTail.TermY
							Case 4 : b = cx.StartY < cx.MfTail.TermY
							' Mode 0 collects every qualifying chain regardless of its
							' coordinates.
							Case Else : b = True
						End Select
						If b Then objops.Add(cx)
					End If
				End If
			End If
		Next mfw
		If objops.Count() = 0 Then Exit Sub
		SetUndo()
		' SwapEx marks the members it reversed through Operated, so the flags are cleared first.
		ClearOperation()
		For Each cx In objops
			' A single member with no MfNext is reversed with Swap, and a member of a chain is
			' reversed with SwapEx.
			If cx.MfNext Is Nothing Then
				cx.Swap()
			Else
				cx.SwapEx()
			End If
			cx.CalcPointsAll()
		Next cx
		bEditFlag = True
		Redraw()
	End Sub

	' 直線の延長
	Private Sub MenuVertexExtend_Horz_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexExtend_Horz.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		' DoMenuMoveToGuide extends the selected ends: 0 to the horizontal guide, 1 to the vertical.
		DoMenuMoveToGuide(0)
		EndMenu()
	End Sub
	Private Sub MenuVertexExtend_Vert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexExtend_Vert.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuMoveToGuide(1)
		EndMenu()
	End Sub
	Private Sub MenuVertexExtend_ByLength_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexExtend_ByLength.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexExtend(2)
		EndMenu()
	End Sub
	Private Sub MenuVertexExtend_ByScale_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexExtend_ByScale.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexExtend(3)
		EndMenu()
	End Sub

	''' <summary>
	''' Extends the selected lines: 0 to the horizontal guide, 1 to the vertical guide, 2 by a
	''' length added at the end segment, 3 by a scale of the end segment.
	''' </summary>
	Private Sub DoMenuVertexExtend(ByVal Index As Integer)
		' Static, so the last length and scale expressions are offered again; the first defaults
		' are 10 and 2.
		Static sLen As String
		Static sScale As String
		Dim objops As New MfPageObj
		Dim mfw As MfMake
		Dim v As Single
		If MfActive Is Nothing Then Exit Sub
		' Only the guide modes need the guide; the length and scale modes run without it.
		If Index <= 1 And Not pubGuideShow Then
			Call NeedGuide()
			Exit Sub
		End If
		For Each mfw In MfCollection(MfPage)
			If mfw.Selected And mfw.NoParent And mfw.FigType = FigTypeConstants.FIG_LINE Then
				' At least two vertices are needed, because the length and scale modes work on the
				' segment between the last two.
				If mfw.DataCount >= 2 Then objops.Add(mfw)
			End If
		Next mfw
		If objops.Count() = 0 Then Exit Sub
		Select Case Index
			Case 2
				If Len(sLen) = 0 Then sLen = "10"
				' An empty result, including a cancelled input box, leaves before any change.
				Dim s As String = Narrow(GInputBox(Nothing, "終点側に延長する長さを入力してください。<BR>負の値で短くなります。", "", sLen))
				If Len(s) = 0 Then Exit Sub
				' The raw text is stored before evaluation, so the same expression is offered next
				' time.
				sLen = s
				v = CSng(Eval(s).Real)
			Case 3
				If Len(sScale) = 0 Then sScale = "2"
				Dim s As String = Narrow(GInputBox(Nothing, "終点側の線分の長さを何倍にするか入力してください。", "", sScale))
				If Len(s) = 0 Then Exit Sub
				sScale = s
				v = CSng(Eval(s).Real)
				' A scale of zero or less leaves before SetUndo. The length mode accepts negative
				' values, which shorten the line.
				If v <= 0 Then Exit Sub
		End Select
		SetUndo()
		For Each mfw In objops
			Select Case Index
				Case 0
					mfw.ExtendToGuideY(pubGuideY)
				Case 1
					mfw.ExtendToGuideX(pubGuideX)
				Case Else
					Dim n As Integer = mfw.DataCount
					Dim x0 As Single = mfw.DataX(n - 2), y0 As Single = mfw.DataY(n - 2)
					Dim x1 As Single = mfw.DataX(n - 1), y1 As Single = mfw.DataY(n - 1)
					' d is the length of the last segment, from vertex n-2 to vertex n-1.
					Dim d As Single = CSng(Math.Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2))
					Dim k As Single
					' A zero-length end segment has no direction to extend along, so that line is
					' skipped and the other lines are still processed.
					If d = 0 Then Continue For
					' k scales the last segment from its first vertex. From (0, 0) to (3, 4), d is
					' 5; a length of 10 gives k = 15 / 5 = 3 and a new end of (9, 12). A scale of
					' 2 gives (6, 8). A length of -2.5 gives k = 0.5 and (1.5, 2).
					If Index = 2 Then k = (d + v) / d Else k = v
					mfw.DataX(n - 1) = x0 + (x1 - x0) * k
					mfw.DataY(n - 1) = y0 + (y1 - y0) * k
			End Select
			mfw.CalcPointsAll()
		Next mfw
		bEditFlag = True
		Redraw()
	End Sub

	' 頂点の数を指定してX方向に左シフト
	Private Sub MenuVertexLeftShift_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexLeftShift.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuVertexLeftShift()
		EndMenu()
	End Sub

	''' <summary>
	''' Shifts the Y values of the selected lines n vertices towards the start, keeping each X;
	''' the last n vertices, which have no value left to take, are removed.
	''' </summary>
	Private Sub DoMenuVertexLeftShift()
		' Static, so the last shift count is offered again; the first default is 1.
		Static sShift As String
		Dim objops As New MfPageObj
		Dim mfw As MfMake
		Dim i As Integer, n As Integer, dn As Integer
		If MfActive Is Nothing Then Exit Sub
		For Each mfw In MfCollection(MfPage)
			If mfw.Selected And mfw.NoParent And mfw.CanCut Then
				' Any selected group is replaced by its first child here, with no check on
				' FundType or child count.
				If mfw.FigType = FigTypeConstants.FIG_GROUP Then mfw = mfw.Children.Item(1)
				If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then objops.Add(mfw)
			End If
		Next mfw
		If objops.Count() = 0 Then Exit Sub
		If Len(sShift) = 0 Then sShift = "1"
		Dim s As String = Narrow(GInputBox(Nothing, "Y値を始点側にずらす頂点の数を入力してください。<BR>X座標はそのままで、終点側の頂点はその数だけ削除されます。", "", sShift))
		If Len(s) = 0 Then Exit Sub
		' The count is stored only after it proves positive, so a zero or negative entry keeps the
		' previous default.
		n = CInt2(Eval(s).Real)
		If n <= 0 Then Exit Sub
		sShift = s
		SetUndo()
		For Each mfw In objops
			dn = mfw.DataCount
			' At least two vertices must remain, otherwise the line is left untouched. With dn = 5
			' and n = 2, Y(0..2) take Y(2..4), indexes 4 and 3 are deleted, and three vertices
			' remain with their original X values.
			If dn - n >= 2 Then
				For i = 0 To dn - n - 1
					mfw.DataY(i) = mfw.DataY(i + n)
				Next i
				' Deleting from the highest index down keeps the lower indexes valid while the
				' line shrinks.
				For i = dn - 1 To dn - n Step -1
					mfw.DeleteData(i)
				Next i
				mfw.CalcPointsAll()
			End If
		Next mfw
		bEditFlag = True
		Redraw()
	End Sub

	' 頂点の数を指定してY値のコピー
	Private Sub MenuCopyVertexData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCopyVertexData.Click
		pubDialogTitle = GetMenuName(eventSender)
		' Any exception from CopyVertexData is discarded so that EndMenu still runs.
		Try
			CopyVertexData()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	'----------------------------------------------------------------------
	' 頂点メニューのサブメニュー：開くときに項目の状態を設定し、閉じるときに戻す
	' (無効な項目はショートカットキーが効かないため、閉じたらすべて有効に戻す)
	'----------------------------------------------------------------------
	Private Sub ReEnableDropDown(ByVal m As ToolStripMenuItem)
		Dim it As ToolStripItem
		For Each it In m.DropDownItems
			' Only menu items are re-enabled; separators and other strip items keep their state.
			If TypeOf it Is ToolStripMenuItem Then it.Enabled = True
		Next
	End Sub

	Private Sub MenuVertexGuideSub_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexAlign.DropDownOpening, MenuVertexRemove.DropDownOpening, MenuVertexTrim.DropDownOpening
		Dim b As Boolean
		b = False
		' The state comes from the active shape alone, while the commands check each selected
		' shape again when they run.
		If MfActive IsNot Nothing Then b = MfActive.CanAlignPoints()
		' The top/bottom items need the horizontal guide, the left/right items the vertical one;
		' both come with the guide display.
		Dim it As ToolStripItem
		' One handler serves the align, remove and trim submenus, so every item in the opened
		' submenu is switched on or off together.
		For Each it In CType(eventSender, ToolStripMenuItem).DropDownItems
			it.Enabled = b And pubGuideShow
		Next
	End Sub
	''' <summary>
	''' Every submenu whose items are disabled by an opening handler is listed here, so all of them
	''' are re-enabled on closing.
	''' </summary>
	Private Sub MenuVertexSub_DropDownClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexAlign.DropDownClosed, MenuVertexRemove.DropDownClosed, MenuVertexTrim.DropDownClosed, MenuVertexDivide.DropDownClosed, MenuVertexDivideByNum.DropDownClosed, MenuVertexExtractByNum.DropDownClosed, MenuVertexStart.DropDownClosed, MenuVertexEnd.DropDownClosed, MenuVertexExtend.DropDownClosed
		ReEnableDropDown(CType(eventSender, ToolStripMenuItem))
	End Sub
	Private Sub MenuVertexDivide_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexDivide.DropDownOpening
		' Without an active shape or the guide, both divide items are disabled; otherwise each
		' follows the active shape's own capability.
		If MfActive Is Nothing Or Not pubGuideShow Then
			MenuVertexDivide_UpDown.Enabled = False
			MenuVertexDivide_LeftRight.Enabled = False
			Exit Sub
		End If
		MenuVertexDivide_UpDown.Enabled = MfActive.CanDivGuideUpDown
		MenuVertexDivide_LeftRight.Enabled = MfActive.CanDivGuideLeftRight
	End Sub
	Private Sub MenuVertexDivideByNum_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexDivideByNum.DropDownOpening
		Dim b As Boolean
		' b stays False when there is no active shape, so the items are disabled.
		If MfActive IsNot Nothing Then b = MfActive.CanDivide
		MenuVertexDivideByNum_Start.Enabled = b
		MenuVertexDivideByNum_End.Enabled = b
	End Sub
	Private Sub MenuVertexExtractByNum_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexExtractByNum.DropDownOpening
		Dim b As Boolean
		If MfActive IsNot Nothing Then b = MfActive.CanCut
		MenuVertexExtractByNum_Start.Enabled = b
		MenuVertexExtractByNum_End.Enabled = b
		MenuVertexExtractByNum_Middle.Enabled = b
	End Sub
	Private Sub MenuVertexStartEnd_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexStart.DropDownOpening, MenuVertexEnd.DropDownOpening
		Dim bLine As Boolean, bGuide As Boolean
		' bLine needs an active line or curve, and bGuide additionally needs the guide to be
		' shown.
		If MfActive IsNot Nothing Then bLine = (MfActive.FigType = FigTypeConstants.FIG_LINE Or MfActive.FigType = FigTypeConstants.FIG_CURVE)
		bGuide = bLine And pubGuideShow
		' One handler serves both submenus, and the sender decides whether the start or the end
		' items are set.
		If eventSender Is MenuVertexStart Then
			MenuVertexStart_Guide.Enabled = bGuide
			MenuVertexStart_GuideX.Enabled = bGuide
			MenuVertexStart_GuideY.Enabled = bGuide
			MenuAddNewStart.Enabled = bGuide
			MenuVertexStart_ToEndX.Enabled = bLine
			MenuVertexStart_ToEndY.Enabled = bLine
		Else
			MenuVertexEnd_Guide.Enabled = bGuide
			MenuVertexEnd_GuideX.Enabled = bGuide
			MenuVertexEnd_GuideY.Enabled = bGuide
			MenuAddNewTerm.Enabled = bGuide
			MenuVertexEnd_ToStartX.Enabled = bLine
		End If
	End Sub
	Private Sub MenuVertexExtend_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexExtend.DropDownOpening
		Dim b As Boolean
		' Only lines qualify, matching the FIG_LINE filter in DoMenuVertexExtend; curves disable
		' every extend item.
		If MfActive IsNot Nothing Then b = (MfActive.FigType = FigTypeConstants.FIG_LINE)
		' The horizontal and vertical items also need the guide, while the length and scale items
		' do not.
		MenuVertexExtend_Horz.Enabled = b And pubGuideShow
		MenuVertexExtend_Vert.Enabled = b And pubGuideShow
		MenuVertexExtend_ByLength.Enabled = b
		MenuVertexExtend_ByScale.Enabled = b
	End Sub
End Class
