Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' 接続オブジェクト、グループ、順序、位置とサイズ、変形、キャンバス周りのコントロール
	'----------------------------------------------------------------------

	' 選択されている最上位のオブジェクト（ページ内の順）
	Private Function SelectedTopObjects() As MfPageObj
		Dim p As New MfPageObj
		For Each m As MfMake In MfCollection(MfPage)
			If m.NoParent AndAlso m.Selected Then p.Add(m, Nothing, Nothing, Nothing)
		Next m
		Return p
	End Function

	' 接続オブジェクト（MfPrev / MfNext でつながった線）
	Private Sub MenuConnectedObject_Prev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectedObject_Prev.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		If MfActive IsNot Nothing Then
			If MfActive.MfPrev IsNot Nothing Then SelectConnected(MfActive.MfPrev)
		End If
		EndMenu()
	End Sub
	Private Sub MenuConnectedObject_Next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectedObject_Next.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		If MfActive IsNot Nothing Then
			If MfActive.MfNext IsNot Nothing Then SelectConnected(MfActive.MfNext)
		End If
		EndMenu()
	End Sub
	Private Sub SelectConnected(ByVal m As MfMake)
		ClearSelection()
		m.Selected = True
		SetMfActive(m, False)
		Redraw(False)
	End Sub
	Private Sub MenuConnectedObject_All_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectedObject_All.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		If MfActive IsNot Nothing Then
			Dim m As MfMake = MfActive.MfHead
			Dim mLast As MfMake = MfActive
			Do While m IsNot Nothing
				m.Selected = True
				m = m.MfNext
				If m Is MfActive.MfHead Then Exit Do
			Loop
			SetMfActive(mLast, False)
			Redraw(False)
		End If
		EndMenu()
	End Sub
	Private Sub MenuConnectedObject_Unify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectedObject_Unify.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoConnectedUnify()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Replaces the chain of connected lines holding the active object by one line object with
	''' all their vertices in chain order (a vertex shared by two neighbours is kept once) and the
	''' style of the chain's head.
	''' </summary>
	Private Sub DoConnectedUnify()
		If MfActive Is Nothing Then Exit Sub
		If Not MfActive.IsConnected Then Exit Sub
		Dim chain As New MfPageObj
		Dim m As MfMake = MfActive.MfHead
		Do While m IsNot Nothing
			If m.FigType <> FigTypeConstants.FIG_LINE And m.FigType <> FigTypeConstants.FIG_CURVE Then
				GMsgBox("直線・曲線以外のオブジェクトが接続されているので単一化できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
				Exit Sub
			End If
			chain.Add(m, Nothing, Nothing, Nothing)
			m = m.MfNext
			If m Is MfActive.MfHead Then Exit Do
		Loop
		If chain.Count() < 2 Then Exit Sub
		SetUndo(Nothing)
		Dim mNew As New MfMake
		CopyStyle(mNew, chain.First)
		Dim i As Integer
		Dim px As Single, py As Single
		Dim bAny As Boolean
		For Each m In chain
			For i = 0 To m.DataCount - 1
				' The first vertex of a segment repeats the last vertex of the one before.
				If bAny AndAlso i = 0 AndAlso m(i) = px AndAlso m.DataY(i) = py Then Continue For
				mNew.AddData(m(i), m.DataY(i))
				px = m(i) : py = m.DataY(i)
				bAny = True
			Next i
		Next m
		mNew.FigType = FigTypeConstants.FIG_LINE
		mNew.CalcPoints(False)
		AddMfItemAfter(mNew, chain.Last)
		For Each m In chain
			m.MfPrev = Nothing
			m.MfNext = Nothing
			RemoveMfItem(m, True)
		Next m
		mNew.Selected = True
		SetMfActive(mNew, False)
		bEditFlag = True
		Redraw(False)
	End Sub

	' グループ
	Private Sub MenuGroup_Separate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_Separate.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuSeparate()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Ungroups the selected groups down to single objects: nested plain groups are ungrouped as
	''' well, with one undo step for the whole command.
	''' </summary>
	Private Sub DoMenuSeparate()
		Dim n As Integer
		Dim bFirst As Boolean = True
		For n = 1 To 100
			Dim bAny As Boolean = False
			For Each m As MfMake In MfCollection(MfPage)
				If m.NoParent And m.Selected And m.FigType = FigTypeConstants.FIG_GROUP Then
					If bFirst Or m.FundType = "" Then bAny = True : Exit For
				End If
			Next m
			If Not bAny Then Exit For
			If bFirst Then SetUndo(Nothing)
			' After the first pass only plain groups are taken apart; special groups (axes, tables…)
			' keep their children.
			If Not bFirst Then
				For Each m As MfMake In MfCollection(MfPage)
					If m.NoParent And m.Selected And m.FigType = FigTypeConstants.FIG_GROUP And m.FundType <> "" Then m.Selected = False
				Next m
			End If
			DoUngroup(True)
			bFirst = False
		Next n
		If Not bFirst Then
			bEditFlag = True
			Redraw(False)
		End If
	End Sub

	Private Sub MenuGroup_StretchLFix_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_StretchLFix.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupStretch(0)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuGroup_StretchRFix_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_StretchRFix.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupStretch(1)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuGroup_StretchTFix_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_StretchTFix.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupStretch(2)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuGroup_StretchBFix_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_StretchBFix.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupStretch(3)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Stretches the contents of the active group by a percentage, keeping its left (0), right
	''' (1), top (2) or bottom (3) edge; the group's own border stays where it is.
	''' </summary>
	Private Sub DoMenuGroupStretch(ByVal Index As Integer)
		Static sPercent As String
		If MfActive Is Nothing Then Exit Sub
		Dim g As MfMake = MfActive
		If g.FigType <> FigTypeConstants.FIG_GROUP Or g.ChildrenCount = 0 Then Exit Sub
		If Len(sPercent) = 0 Then sPercent = "100"
		Dim s As String = Narrow(GInputBox(Nothing, "グループ内のオブジェクトを" & IIf(Index <= 1, "横", "縦") & "に伸縮する割合をパーセントで入力してください。", "", sPercent))
		If Len(s) = 0 Then Exit Sub
		Dim k As Single = CSng(Eval(s).Real) / 100.0!
		If k <= 0 Then Exit Sub
		sPercent = s
		SetUndo(Nothing)
		ClearOperation()
		For Each c As MfMake In g.Children
			Select Case Index
				Case 0 : c.ZoomX(g.MinX2, k)
				Case 1 : c.ZoomX(g.MaxX2, k)
				Case 2 : c.ZoomY(g.MinY2, k)
				Case Else : c.ZoomY(g.MaxY2, k)
			End Select
			c.CalcPoints(False)
		Next c
		bEditFlag = True
		Redraw(False)
	End Sub

	Private Sub MenuGroup_Move_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_Move.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupMove(False)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuGroup_Offset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_Offset.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupMove(True)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Moves the contents of the active group by "dx,dy" inside its border; with bStep the n-th
	''' child (from 0) moves n times that distance, so the children are shifted in turn.
	''' </summary>
	Private Sub DoMenuGroupMove(ByVal bStep As Boolean)
		Static sMove As String
		If MfActive Is Nothing Then Exit Sub
		Dim g As MfMake = MfActive
		If g.FigType <> FigTypeConstants.FIG_GROUP Or g.ChildrenCount = 0 Then Exit Sub
		If Len(sMove) = 0 Then sMove = "10,0"
		Dim s As String = Narrow(GInputBox(Nothing, IIf(bStep, "グループ内のオブジェクトを順にずらせる量", "グループ内のオブジェクトを移動する量").ToString & "を X,Y の形で入力してください。", "", sMove))
		If Len(s) = 0 Then Exit Sub
		Dim dx As Single, dy As Single
		Dim p As Integer = InStr(s, ",")
		If p > 0 Then
			dx = CSng(Eval(Strings.Left(s, p - 1)).Real)
			dy = CSng(Eval(Mid(s, p + 1)).Real)
		Else
			dx = CSng(Eval(s).Real)
		End If
		sMove = s
		SetUndo(Nothing)
		ClearOperation()
		Dim n As Integer = 0
		For Each c As MfMake In g.Children
			Dim k As Single = 1
			If bStep Then k = n
			If k <> 0 Then
				c.OffsetData(dx * k, dy * k)
				c.CalcPoints(False)
			End If
			n = n + 1
		Next c
		bEditFlag = True
		Redraw(False)
	End Sub

	' 順序
	Private Sub MenuOrder_BackGrid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuOrder_BackGrid.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			If MfActive IsNot Nothing Then
				' Moved to the back first, then pinned there (Backmost) so it is drawn below the grid.
				DoMenuBackMost()
				For Each m As MfMake In MfCollection(MfPage)
					If m.SelectedRelatives Then m.Backmost = True
				Next m
				bEditFlag = True
				Redraw(False)
			End If
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuOrder_Reverse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuOrder_Reverse.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuOrderReverse()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' Takes m and its members off the page; AddGroup/AddGroupBefore put them back in order.
	Private Sub RemoveUnit(ByVal m As MfMake)
		If m.ChildrenCount > 0 Then
			For Each c As MfMake In m.Children
				RemoveUnit(c)
			Next c
		End If
		RemoveMfItem(m, False)
	End Sub

	''' <summary>
	''' Reverses the stacking order of the selected top-level objects. They are put back as one
	''' block, in reverse order, where the first of them was; a group keeps its members with it.
	''' </summary>
	Private Sub DoMenuOrderReverse()
		Dim sel As MfPageObj = SelectedTopObjects()
		If sel.Count() < 2 Then Exit Sub
		' The first object after the first selected one that is not part of the selection is where
		' the block goes back.
		Dim anchor As MfMake = Nothing
		Dim bPast As Boolean = False
		FullSelection()
		For Each m As MfMake In MfCollection(MfPage)
			If m Is sel.First Then
				bPast = True
			ElseIf bPast AndAlso Not m.SelectedRelatives Then
				anchor = m
				Exit For
			End If
		Next m
		SetUndo(Nothing)
		For Each m As MfMake In sel
			RemoveUnit(m)
		Next m
		Dim i As Integer
		For i = sel.Count() To 1 Step -1
			If anchor Is Nothing Then
				AddGroup(sel(i))
			Else
				AddGroupBefore(sel(i), anchor)
			End If
		Next i
		bEditFlag = True
		Redraw(False)
	End Sub

	' 位置とサイズの記録と適用（記録は vPosSize* と MenuCopyPosSize.Tag）
	Private Sub MenuCopyPosSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyPosSize.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		If MfActive IsNot Nothing Then
			With MfActive
				vPosSizeLeft = .MinX2
				vPosSizeTop = .MinY2
				vPosSizeWidth = .MaxX2 - .MinX2
				vPosSizeHeight = .MaxY2 - .MinY2
			End With
			MenuCopyPosSize.Tag = CStr(vPosSizeLeft) & "," & CStr(vPosSizeTop) & "," & CStr(vPosSizeWidth) & "," & CStr(vPosSizeHeight)
			PosSize(vPosSizeLeft, vPosSizeTop, vPosSizeLeft + vPosSizeWidth, vPosSizeTop + vPosSizeHeight)
		End If
		EndMenu()
	End Sub
	Private Sub MenuPastePosSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPastePosSize.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoPastePosSize(True, True)
		EndMenu()
	End Sub
	Private Sub MenuPastePos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPastePos.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoPastePosSize(True, False)
		EndMenu()
	End Sub
	Private Sub MenuPasteSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPasteSize.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoPastePosSize(False, True)
		EndMenu()
	End Sub

	''' <summary>
	''' Gives every selected top-level object the recorded size (scaled about its top-left
	''' corner) and/or moves its top-left corner to the recorded position.
	''' </summary>
	Private Sub DoPastePosSize(ByVal bPos As Boolean, ByVal bSize As Boolean)
		If Len(MenuCopyPosSize.Tag) = 0 Then Exit Sub
		Dim sel As MfPageObj = SelectedTopObjects()
		If sel.Count() = 0 Then Exit Sub
		SetUndo(Nothing)
		For Each m As MfMake In sel
			Dim x1 As Single = m.MinX2, y1 As Single = m.MinY2
			Dim w As Single = m.MaxX2 - m.MinX2, h As Single = m.MaxY2 - m.MinY2
			If bSize Then
				Dim kx As Single = 1, ky As Single = 1
				If w <> 0 Then kx = vPosSizeWidth / w
				If h <> 0 Then ky = vPosSizeHeight / h
				ClearOperation()
				m.Zoom(x1, y1, kx, ky)
				m.CalcPoints(False)
			End If
			If bPos Then
				ClearOperation()
				m.OffsetData(vPosSizeLeft - m.MinX2, vPosSizeTop - m.MinY2)
				m.CalcPoints(False)
			End If
		Next m
		bEditFlag = True
		Redraw(False)
	End Sub

	Private Sub MenuSwapPos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSwapPos.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuSwapPos()
		EndMenu()
	End Sub

	''' <summary>
	''' Exchanges the positions of the selected top-level objects: each one moves its centre to
	''' the centre of the next one in page order, the last to the first (two objects swap).
	''' </summary>
	Private Sub DoMenuSwapPos()
		Dim sel As MfPageObj = SelectedTopObjects()
		Dim n As Integer = sel.Count()
		If n < 2 Then
			GMsgBox("位置を交換するオブジェクトを2つ以上選択してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim cx(n), cy(n) As Single
		Dim i As Integer
		For i = 1 To n
			cx(i) = (sel(i).MinX2 + sel(i).MaxX2) / 2
			cy(i) = (sel(i).MinY2 + sel(i).MaxY2) / 2
		Next i
		SetUndo(Nothing)
		ClearOperation()
		For i = 1 To n
			Dim j As Integer = (i Mod n) + 1
			sel(i).OffsetData(cx(j) - cx(i), cy(j) - cy(i))
			sel(i).CalcPoints(False)
		Next i
		bEditFlag = True
		Redraw(False)
	End Sub

	' 変形 > 拡大／縮小、サイズ設定（基準は変形メニューの nDeformMode）
	Private Sub MenuScale_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuScale.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuScaleSize(False)
		EndMenu()
	End Sub
	Private Sub MenuSetSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSetSize.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuScaleSize(True)
		EndMenu()
	End Sub

	''' <summary>
	''' Scales the selected top-level objects as one block: by a percentage ("120" or "150,80" for
	''' X,Y), or with bSize to a width,height given for the whole selection. The fixed point is the
	''' block's top-left corner, its centre or the guide intersection (nDeformMode).
	''' </summary>
	Private Sub DoMenuScaleSize(ByVal bSize As Boolean)
		Static sScale As String
		Dim sel As MfPageObj = SelectedTopObjects()
		If sel.Count() = 0 Then Exit Sub
		Dim x1 As Single = 1.0E+33, y1 As Single = 1.0E+33, x2 As Single = -1.0E+33, y2 As Single = -1.0E+33
		For Each m As MfMake In sel
			If m.MinX2 < x1 Then x1 = m.MinX2
			If m.MinY2 < y1 Then y1 = m.MinY2
			If m.MaxX2 > x2 Then x2 = m.MaxX2
			If m.MaxY2 > y2 Then y2 = m.MaxY2
		Next m
		Dim s As String
		If bSize Then
			s = Narrow(GInputBox(Nothing, "選択オブジェクト全体の幅と高さを 幅,高さ の形で入力してください。<BR>現在は " & CoordFormat(x2 - x1) & "," & CoordFormat(y2 - y1) & " です。", "", CoordFormat(x2 - x1) & "," & CoordFormat(y2 - y1)))
		Else
			If Len(sScale) = 0 Then sScale = "100"
			s = Narrow(GInputBox(Nothing, "拡大／縮小の倍率をパーセントで入力してください。<BR>縦横別にするときは X,Y の形で入力します。", "", sScale))
		End If
		If Len(s) = 0 Then Exit Sub
		Dim a As Single, b As Single
		Dim p As Integer = InStr(s, ",")
		If p > 0 Then
			a = CSng(Eval(Strings.Left(s, p - 1)).Real)
			b = CSng(Eval(Mid(s, p + 1)).Real)
		Else
			a = CSng(Eval(s).Real)
			b = a
		End If
		Dim kx As Single, ky As Single
		If bSize Then
			If x2 - x1 = 0 Or y2 - y1 = 0 Then Exit Sub
			kx = a / (x2 - x1)
			ky = b / (y2 - y1)
			If p = 0 Then ky = kx
		Else
			sScale = s
			kx = a / 100.0!
			ky = b / 100.0!
		End If
		If kx <= 0 Or ky <= 0 Then Exit Sub
		Dim cx As Single, cy As Single
		Select Case nDeformMode
			Case DeformModeConstants.DEFORMMODE_CENTER
				cx = (x1 + x2) / 2 : cy = (y1 + y2) / 2
			Case DeformModeConstants.DEFORMMODE_GUIDE
				If Not pubGuideShow Then
					NeedGuide()
					Exit Sub
				End If
				cx = pubGuideX : cy = pubGuideY
			Case Else
				cx = x1 : cy = y1
		End Select
		SetUndo(Nothing)
		ClearOperation()
		For Each m As MfMake In sel
			m.Zoom(cx, cy, kx, ky)
			m.CalcPoints(False)
		Next m
		bEditFlag = True
		Redraw(False)
	End Sub

	'----------------------------------------------------------------------
	' キャンバス周りのコントロール
	'----------------------------------------------------------------------
	Private Sub PopupMenuGuideB_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopupMenuGuideB.Opening
		' Pasting at the guide needs something on the clipboard, as MenuEdit_DropDownOpening sets
		' for the Edit menu's twin.
		PopupMenuPasteAtGuide.Enabled = CanPasteFromClipboard()
		MenuPasteGuideline.Enabled = PopupMenuPasteAtGuide.Enabled
	End Sub

	Private Sub btnLineWidth_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles btnLineWidth.DropDownOpening
		Dim lw As Single = MfAttr().LineWidth
		Dim items() As ToolStripMenuItem = {PopupMenuLineWidth_05, PopupMenuLineWidth_1, PopupMenuLineWidth_15, PopupMenuLineWidth_2, PopupMenuLineWidth_25, PopupMenuLineWidth_3, PopupMenuLineWidth_4, PopupMenuLineWidth_5, PopupMenuLineWidth_6, PopupMenuLineWidth_7, PopupMenuLineWidth_8}
		Dim widths() As Single = {0.5!, 1, 1.5!, 2, 2.5!, 3, 4, 5, 6, 7, 8}
		Dim i As Integer
		Dim bAny As Boolean
		For i = 0 To items.Length - 1
			items(i).Checked = (lw = widths(i))
			If items(i).Checked Then bAny = True
		Next i
		' Any other width was typed in through 指定....
		PopupMenuLineWidth_User.Checked = Not bAny
	End Sub

	' picCanvas2 stands in for the canvas while it is resized (DoMenuZoom); it shows the last
	' drawn picture of the canvas stretched to the new size.
	Private Sub picCanvas2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picCanvas2.Paint
		Try
			If picCanvas.Image IsNot Nothing Then
				e.Graphics.DrawImage(picCanvas.Image, 0, 0, picCanvas2.ClientSize.Width, picCanvas2.ClientSize.Height)
			Else
				e.Graphics.Clear(picCanvas.BackColor)
			End If
		Catch ex As Exception
		End Try
	End Sub

	' A click on the grey area around the canvas drops the selection, as a click on an empty
	' part of the canvas does.
	Private Sub picHome_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picHome.MouseClick
		If e.Button <> MouseButtons.Left Then Exit Sub
		If bDrawFlag Then Exit Sub
		If MfActive Is Nothing And SelectedNum = 0 Then Exit Sub
		ClearSelection()
		ClearAnySelection()
		Redraw(False)
	End Sub

	' The guide panel of the status bar: left button types the guide position, right button
	' opens the guide menu.
	Private Sub pnlGuide_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlGuide.MouseDown
		If e.Button = MouseButtons.Right Then
			PopupMenuGuide.Show(Control.MousePosition)
		ElseIf e.Button = MouseButtons.Left Then
			PopupMenuGuide_Position_Click(sender, e)
		End If
	End Sub
	Private Sub pnlGuide_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlGuide.MouseMove
		If pubGuideShow Then
			pnlGuide.ToolTipText = "ガイド線の位置  クリック:位置の入力  右クリック:ガイド線の設定"
		Else
			pnlGuide.ToolTipText = "ガイド線は非表示です  右クリック:ガイド線の設定"
		End If
	End Sub

	' WaitCursor(True) only records the cursor and starts this timer, so a short command never
	' flashes the wait cursor; if it is still wanted when the timer fires, it is shown.
	Private Sub timWaitCursor_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timWaitCursor.Tick
		timWaitCursor.Enabled = False
		System.Windows.Forms.Cursor.Current = myWaitCursor
	End Sub
End Class
