Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' 図形／変形／整列／移動／設定／その他メニューのうち、既存の処理を呼ぶもの
	'----------------------------------------------------------------------

	' 特殊ツール（括弧や分布グラフと同じく基本図形ツールの一種として描く）
	Private Sub MenuToolFuncImp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuToolFuncImp.Click
		' FundExtra is set before FigTypeTask runs, so the value is already in place when the
		' fundamental-figure tool is chosen. The three tool items differ only in this value.
		FundExtra = FundExtraConstants.FUND_EX_IMPLICIT
		FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
	End Sub
	Private Sub MenuToolTable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuToolTable.Click
		FundExtra = FundExtraConstants.FUND_EX_TABLE
		FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
	End Sub
	Private Sub MenuCmdPlot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCmdPlot.Click
		FundExtra = FundExtraConstants.FUND_EX_DRAW
		FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
	End Sub

	Private Sub MenuData_CopyComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuData_CopyComment.Click
		pubDialogTitle = GetMenuName(sender)
		' Any exception from the action is discarded, so EndMenu below still runs. The same Try,
		' empty Catch and EndMenu pattern repeats in the handlers that follow.
		Try
			DoCopyComment()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuCalcTF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCalcTF.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			CopyCalcTF()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuPeriodicDivide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPeriodicDivide.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuPeriodicDivide()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuFundLines_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFundLines.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoFundLines()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuFundUnify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFundUnify.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoFundUnify()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuCanvasSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCanvasSize.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuCanvasSize()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuNewComposer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNewComposer.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			OpenNewComposer()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' 整列（右揃えは既存の DoMenuRightAlign、左揃え・左右中央揃えは同じ形で）
	Private Sub MenuAlignRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignRight.Click
		' StartMenuF2 comes before On Error Resume Next, so an error inside it is not suppressed.
		' Errors in the align call are, and EndMenu still runs.
		StartMenuF2(sender, "")
		On Error Resume Next
		DoMenuRightAlign()
		EndMenu()
	End Sub
	Private Sub MenuAlignLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignLeft.Click
		StartMenuF2(sender, "")
		On Error Resume Next
		' Argument 0 selects left-edge alignment and 1 selects centre alignment in
		' DoMenuHorzAlign.
		DoMenuHorzAlign(0)
		EndMenu()
	End Sub
	Private Sub MenuAlignHorzCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignHorzCenter.Click
		StartMenuF2(sender, "")
		On Error Resume Next
		DoMenuHorzAlign(1)
		EndMenu()
	End Sub

	''' <summary>
	''' Index 0 aligns the left edges, 1 the horizontal centres, against the reference that
	''' nAlignMode names, as DoMenuRightAlign does for the right edges.
	''' </summary>
	Private Sub DoMenuHorzAlign(ByVal Index As Integer)
		Dim MyMf As MfMake
		Dim tx As Single
		Dim x1 As Single, x2 As Single
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT
				' The sentinels let the first selected object replace both bounds. For example,
				' selected objects spanning 10..50 and 30..80 give x1 = 10 and x2 = 80, so tx is
				' 10 for left alignment or 45 for centres.
				x1 = 1.0E+33 : x2 = -1.0E+33
				For Each MyMf In MfCollection(MfPage)
					' This is the same selected-and-NoParent test the moving loop uses, so the
					' measured objects and the moved objects are the same set.
					If MyMf.Selected And MyMf.NoParent Then
						If MyMf.MinX2 < x1 Then x1 = MyMf.MinX2
						If MyMf.MaxX2 > x2 Then x2 = MyMf.MaxX2
					End If
				Next MyMf
				' With no qualifying object, x1 is still above x2, so the method leaves before any
				' undo point or redraw.
				If x1 > x2 Then Exit Sub
				If Index = 0 Then tx = x1 Else tx = (x1 + x2) / 2
			Case AlignModeConstants.ALIGNMODE_ACTIVE
				' Without an active object the method reports it and returns before SetUndo, so
				' nothing is recorded or changed.
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				If Index = 0 Then tx = MfActive.MinX2 Else tx = (MfActive.MinX2 + MfActive.MaxX2) / 2
			Case AlignModeConstants.ALIGNMODE_GUIDE
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				' The vertical guide is highlighted through GuideYFlag and a redraw while the
				' confirmation is shown. On Cancel the flag is cleared and redrawn at once. On OK
				' only the flag is cleared, and the final Redraw repaints. The dialog's check box
				' is saved in bNoConfirmAlign, so once set, later guide alignments skip this
				' prompt.
				If bNoConfirmAlign = False Then
					GuideYFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("垂直ガイド線を基準にオブジェクトを" & IIf(Index = 0, "左揃え", "左右中央揃え") & "します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then
						GuideYFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideYFlag = 0
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				tx = pubGuideX
		End Select
		' The undo point is taken only after a reference x has been found. Every early exit above
		' leaves the undo history untouched.
		SetUndo(Nothing)
		ClearOperation()
		' In active and guide modes the reference is fixed, but only selected top-level objects
		' move. bEditFlag is set only if at least one of them was moved.
		For Each MyMf In MfCollection(MfPage)
			If MyMf.Selected And MyMf.NoParent Then
				If Index = 0 Then MyMf.LeftAlign(tx) Else MyMf.CenterAlign(tx)
				bEditFlag = True
			End If
		Next MyMf
		Redraw((False))
	End Sub

	' 移動 > ガイド線の交点へ（ポップアップ版）：DoMenuMoveObject の 10 + テンキー番号
	Private Sub PMenuMoveToGuideCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuMoveToGuideCenter.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			' Following the numbering in the comment above, 15 is 10 plus key 5. Start and End
			' below pass 17 (10 + 7) and 13 (10 + 3).
			DoMenuMoveObject(15)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub PMenuMoveToGuideStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuMoveToGuideStart.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuMoveObject(17)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub PMenuMoveToGuideEnd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuMoveToGuideEnd.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuMoveObject(13)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' テキストの配置（ポップアップ版は btnTextAlign のドロップダウンと同じ処理）
	Private Sub PMenuTextAlign_Left_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Left.Click
		' sender and e are passed through unchanged, so the target handler sees the popup item as
		' its sender. Center maps to HCenter and Middle to VCenter.
		PopupMenuTextAlign_Left_Click(sender, e)
	End Sub
	Private Sub PMenuTextAlign_Center_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Center.Click
		PopupMenuTextAlign_HCenter_Click(sender, e)
	End Sub
	Private Sub PMenuTextAlign_Right_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Right.Click
		PopupMenuTextAlign_Right_Click(sender, e)
	End Sub
	Private Sub PMenuTextAlign_Both_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Both.Click
		PopupMenuTextAlign_Both_Click(sender, e)
	End Sub
	Private Sub PMenuTextAlign_Top_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Top.Click
		PopupMenuTextAlign_Top_Click(sender, e)
	End Sub
	Private Sub PMenuTextAlign_Middle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Middle.Click
		PopupMenuTextAlign_VCenter_Click(sender, e)
	End Sub
	Private Sub PMenuTextAlign_Bottom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PMenuTextAlign_Bottom.Click
		PopupMenuTextAlign_Bottom_Click(sender, e)
	End Sub

	' 点線のピッチ：広く 3, 標準 2, やや狭く 1.5, 狭く 1, もっと狭く 0.5
	Private Sub PopupMenuLinePitch_Narrow15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Narrow15.Click
		' The ! suffix makes the literal a Single. These two handlers cover the 1.5 and 0.5
		' pitches from the list above.
		LetLinePicth(1.5!)
	End Sub
	Private Sub PopupMenuLinePitch_Narrow05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Narrow05.Click
		LetLinePicth(0.5!)
	End Sub

	' 変形の基準
	Private Sub MenuDeformMode_LeftTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDeformMode_LeftTop.Click
		' Only the mode variable changes here; nothing is redrawn and no menu check mark is set.
		nDeformMode = DeformModeConstants.DEFORMMODE_LEFTTOP
	End Sub
	Private Sub MenuDeformMode_Center_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDeformMode_Center.Click
		nDeformMode = DeformModeConstants.DEFORMMODE_CENTER
	End Sub
	Private Sub MenuDeformMode_Guide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDeformMode_Guide.Click
		nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE
	End Sub

	' マウスポインタの設定：項目の順番が PointerSelType（MenuPointerType の 0～6）
	Private Sub MenuPointer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPointer_Front.Click, MenuPointer_NoGroup.Click, MenuPointer_Group.Click, MenuPointer_Special.Click, MenuPointer_LineAndCurve.Click, MenuPointer_Fundamental.Click, MenuPointer_Func.Click
		' The sender is matched by reference against MenuPointerType(0) to (6), and its index
		' becomes PointerSelType. A sender outside that array leaves PointerSelType unchanged.
		Dim i As Integer
		For i = 0 To 6
			If MenuPointerType(i) Is sender Then PointerSelType = i
		Next i
	End Sub

	' 全画面表示のポインタ（pubPointer 0 既定, 1 レッド, 2 指）
	Private Sub MenuFullScreenPointer_Mouse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFullScreenPointer_Mouse.Click
		pubPointer = 0
	End Sub
	Private Sub MenuFullScreenPointer_Laser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFullScreenPointer_Laser.Click
		pubPointer = 1
	End Sub
	Private Sub MenuFullScreenPointer_Finger_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFullScreenPointer_Finger.Click
		pubPointer = 2
	End Sub

	Private Sub MenuMetafile_Enhanced_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuMetafile_Enhanced.Click
		' MenuMetafileOption_DropDownOpening shows pubOutEMF as the check mark.
		pubOutEMF = Not pubOutEMF
		' The check mark is updated immediately, so it is correct before the menu is next opened.
		MenuMetafile_Enhanced.Checked = pubOutEMF
	End Sub

	' 図形をロック：選択した図形の位置と頂点のロックを切り替える
	Private Sub MenuLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLock.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		If MfActive IsNot Nothing Then
			' The new state is the opposite of "either lock on". An active object with only
			' VertexLocked set gives bLock = False, which unlocks everything. The value is applied
			' to both locks, so mixed states become uniform.
			Dim bLock As Boolean = Not (MfActive.VertexLocked Or MfActive.PosLocked)
			Dim ms As MfMake
			' The undo point is taken only when there is an active object. Without one, nothing
			' changes, including the check mark.
			SetUndo()
			For Each ms In MfCollection(MfPage)
				' MfActive is included even when it is not selected or has a parent, so the object
				' whose state decided bLock always receives it.
				If (ms.Selected And ms.NoParent) Or ms Is MfActive Then
					ms.PosLocked = bLock
					ms.VertexLocked = bLock
				End If
			Next ms
			MenuLock.Checked = bLock
			bEditFlag = True
			Redraw(False)
		End If
		EndMenu()
	End Sub

	' グループの縦横比を保つ
	Private Sub MenuGroup_Isotropic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_Isotropic.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		If MfActive IsNot Nothing Then
			' For a non-group active object the click has no effect and takes no undo point.
			If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
				SetUndo()
				MfActive.Isotropic = Not MfActive.Isotropic
				MenuGroup_Isotropic.Checked = MfActive.Isotropic
				bEditFlag = True
			End If
		End If
		EndMenu()
	End Sub

	' 直線オブジェクトに変換
	Private Sub MenuConvertToLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConvertToLine.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		' Candidates are gathered first and converted in a second loop. The undo point is
		' therefore taken only when at least one object can be converted, and no conversion runs
		' while MfCollection(MfPage) is being enumerated.
		Dim col As New MfPageObj
		Dim ms As MfMake
		For Each ms In MfCollection(MfPage)
			If ms.Selected And ms.NoParent Then
				If ms.CanConvertToLine Then col.Add(ms, Nothing, Nothing, Nothing)
			End If
		Next ms
		If col.Count() > 0 Then
			SetUndo()
			For Each ms In col
				ms.ConvertToLine(False)
			Next ms
			bEditFlag = True
			Redraw(False)
		End If
		EndMenu()
	End Sub

	' 電卓・ハイライト・色の調整のダイアログ
	Private Sub MenuCalculator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCalculator.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			' The calculator is a tool window that stays open beside the canvas.
			If Not frmCalc.Visible Then
				' The window is centred only when it is first shown. An already open calculator
				' keeps its position and is just brought forward.
				CenterAlign(frmCalc, DLG_VERTPOS.DVP_Center)
				frmCalc.Show(Me)
			Else
				frmCalc.Activate()
			End If
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuHilight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuHilight.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			CenterAlign(frmHilight, DLG_VERTPOS.DVP_Center)
			' The highlight is applied only when the dialog returns OK.
			If frmHilight.ShowDialog(Me) = DialogResult.OK Then ShowBorderHilight()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	'----------------------------------------------------------------------
	' サブメニューの開閉（開くときに項目の状態を設定し、閉じたら有効に戻す）
	'----------------------------------------------------------------------
	Private Sub MenuGraphicsSub_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectedObject.DropDownClosed, MenuGroup.DropDownClosed, MenuZOrder.DropDownClosed, MenuMoveObjectToGuide.DropDownClosed
		' One handler serves four submenus. The cast holds because only ToolStripMenuItem events
		' are wired here.
		ReEnableDropDown(CType(sender, ToolStripMenuItem))
	End Sub
	Private Sub MenuConnectedObject_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectedObject.DropDownOpening
		Dim b As Boolean
		' With no active object b stays False. AndAlso then stops before MfActive.MfPrev and
		' MfNext would be read.
		If MfActive IsNot Nothing Then b = MfActive.IsConnected
		MenuConnectedObject_Prev.Enabled = b AndAlso MfActive.MfPrev IsNot Nothing
		MenuConnectedObject_Next.Enabled = b AndAlso MfActive.MfNext IsNot Nothing
		MenuConnectedObject_All.Enabled = b
		MenuConnectedObject_Unify.Enabled = b
	End Sub
	Private Sub MenuGroup_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup.DropDownOpening
		Dim n As Integer
		Dim ms As MfMake
		' Counting stops at two, because Group only needs to know whether more than one top-level
		' object is selected.
		For Each ms In MfCollection(MfPage)
			If ms.Selected And ms.NoParent Then
				n = n + 1
				If n > 1 Then Exit For
			End If
		Next ms
		Dim bGroup As Boolean = False
		If MfActive IsNot Nothing Then bGroup = (MfActive.FigType = FigTypeConstants.FIG_GROUP)
		MenuGroup_Group.Enabled = n > 1
		MenuGroup_Ungroup.Enabled = bGroup
		MenuGroup_Separate.Enabled = bGroup
		MenuGroup_Isotropic.Enabled = bGroup
		' The check mark mirrors the group's Isotropic flag and is cleared when the active object
		' is not a group.
		If bGroup Then MenuGroup_Isotropic.Checked = MfActive.Isotropic Else MenuGroup_Isotropic.Checked = False
		MenuGroup_Clipping.Enabled = bGroup
		MenuGroup_StretchLFix.Enabled = bGroup
		MenuGroup_StretchRFix.Enabled = bGroup
		MenuGroup_StretchTFix.Enabled = bGroup
		MenuGroup_StretchBFix.Enabled = bGroup
		MenuGroup_Move.Enabled = bGroup
		MenuGroup_Offset.Enabled = bGroup
	End Sub
	Private Sub MenuZOrder_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MenuZOrder.DropDownOpening
		Dim b As Boolean = MfActive IsNot Nothing
		MenuOrder_FrontMost.Enabled = b
		MenuOrder_Front.Enabled = b
		MenuOrder_Back.Enabled = b
		MenuOrder_BackMost.Enabled = b
		MenuOrder_BackGrid.Enabled = b
	End Sub
	Private Sub MenuMoveObjectToGuide_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MenuMoveObjectToGuide.DropDownOpening
		' Every item moves the selection onto a guide line or intersection.
		Dim b As Boolean = (MfActive IsNot Nothing) And pubGuideShow
		Dim it As ToolStripItem
		For Each it In MenuMoveObjectToGuide.DropDownItems
			If TypeOf it Is ToolStripMenuItem Then it.Enabled = b
		Next
	End Sub

	' 表示／消去までのキー押下回数：開くときに 1 回以降の項目を足し、閉じたら外す
	Private Sub MenuShowHideCount_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MenuShowCount.DropDownOpening, MenuHideCount.DropDownOpening
		' The same handler serves both submenus, and the sender decides whether ClickCount or
		' HideCount is read.
		Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
		Dim bShow As Boolean = (m Is MenuShowCount)
		' The list reaches at least 9 and one above the highest count on the page. For example, a
		' highest ClickCount of 12 gives nMax = 13.
		Dim nMax As Integer = 9
		Dim nNow As Integer
		Dim ms As MfMake
		For Each ms In MfCollection(MfPage)
			If bShow Then nNow = ms.ClickCount Else nNow = ms.HideCount
			If nNow + 1 > nMax Then nMax = nNow + 1
		Next ms
		Dim i As Integer
		' Items are added from the current count upward, so each new item's index equals its label
		' and Tag. If earlier items were not yet removed, only the missing ones are added.
		For i = m.DropDownItems.Count To nMax
			Dim it As New ToolStripMenuItem(CStr(i) & "回")
			it.Tag = CStr(i)
			If bShow Then
				AddHandler it.Click, AddressOf MenuShowCountItem_Click
			Else
				AddHandler it.Click, AddressOf MenuHideCountItem_Click
			End If
			m.DropDownItems.Add(it)
		Next i
		If MfActive IsNot Nothing Then
			If bShow Then nNow = MfActive.ClickCount Else nNow = MfActive.HideCount
			' The item whose index equals the active object's count gets the radio check. Without
			' an active object, the checks are left as they are.
			For i = 0 To m.DropDownItems.Count - 1
				MenuRadioCheck(m.DropDownItems.Item(i), i = nNow)
			Next i
		End If
	End Sub
	Private Sub MenuShowHideCount_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles MenuShowCount.DropDownClosed, MenuHideCount.DropDownClosed
		' The drop-down closes before the clicked item raises Click, so the added items are taken
		' off only after the pending events have run.
		Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
		Me.BeginInvoke(New MethodInvoker(Sub() RemoveCountItems(m)))
	End Sub
	Private Sub RemoveCountItems(ByVal m As ToolStripMenuItem)
		Dim bShow As Boolean = (m Is MenuShowCount)
		' The drop-down may have been opened again meanwhile; its items stay then.
		If m.DropDown.Visible Then Exit Sub
		' Items are removed from the end until only the first item is left. That item was not
		' added by the opening handler. Each handler is detached with the same bShow test used to
		' attach it, and the item is then disposed.
		Do While m.DropDownItems.Count > 1
			Dim it As ToolStripItem = m.DropDownItems.Item(m.DropDownItems.Count - 1)
			If bShow Then
				RemoveHandler it.Click, AddressOf MenuShowCountItem_Click
			Else
				RemoveHandler it.Click, AddressOf MenuHideCountItem_Click
			End If
			m.DropDownItems.Remove(it)
			it.Dispose()
		Loop
	End Sub
End Class
