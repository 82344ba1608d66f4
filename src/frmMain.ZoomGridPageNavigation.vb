' Handles the drawing form's canvas view: rubber-band selection, scrolling and zooming of the
' canvas inside its host picture box, grid and guide settings, page navigation, and owner-drawn
' line-style menu items. The view state is shared across these members: ZoomCanvas scales canvas
' units to pixels, picCanvas is moved inside picHome to scroll, and MfPage picks which collection
' in MfCollection is shown. Most handlers change one setting and then call Redraw(False). Grid
' handlers go through CheckGrid so that the cached grid line arrays match the current zoom and
' grid size before redrawing. Page and zoom changes also reset or recompute the scroll position
' through SetScrollPos.
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Ends a rubber-band drag that started at (MoveX, MoveY) and stops at (X, Y). A drag shorter
	''' than 10 units counts as a plain click and clears the active object. Otherwise the two
	''' corners are swapped into order so that MoveX &lt;= X and MoveY &lt;= Y, and only top-level
	''' objects (NoParent) lying strictly inside the rectangle are selected. With Shift held, the
	''' new objects are added to the existing selection and objects already selected are counted.
	''' Without Shift, the selection is replaced.
	''' </summary>
	Private Sub RangeEnd(ByVal X As Single, ByVal Y As Single)
		
		Dim n As Integer
		Dim i As Integer
		
		bRangeFlag = False
		' A drag this short is taken as a click on empty space rather than as a selection
		' rectangle.
		If Dist(X - MoveX, Y - MoveY) < 10 Then
			SetMfActive(Nothing, False)
			ActiveObjectSelection()
			Redraw(False)
			Exit Sub
		End If
		' FSwap is used so the containment tests below can assume MoveX is the left edge and X the
		' right edge, whichever way the user dragged.
		If X < MoveX Then
			FSwap(X, MoveX)
		End If
		If Y < MoveY Then
			FSwap(Y, MoveY)
		End If
		If ShiftKeyDown() Then
			For Each mf As MfMake In MfCollection(MfPage)
				If mf.Selected Then 
					n += 1
				ElseIf mf.NoParent Then 
					' The containment test is strict on every side, so an object touching the
					' rectangle edge exactly is not picked.
					If MoveX < mf.MinX2() And mf.MaxX2() < X Then 
						If MoveY < mf.MinY2() And mf.MaxY2() < Y Then 
							mf.Selected = True
							n += 1
						End If
					End If
				End If
			Next mf
		Else
			For Each mf As MfMake In MfCollection(MfPage)
				If mf.NoParent Then 
					If MoveX < mf.MinX2() And mf.MaxX2() < X Then 
						If MoveY < mf.MinY2() And mf.MaxY2() < Y Then 
							mf.Selected = True
							n += 1
						Else
							mf.Selected = False
						End If
					Else
						mf.Selected = False
					End If
				Else
					mf.Selected = False
				End If
			Next mf
		End If
		' An empty result clears the active object, so no object stays active without being
		' selected.
		If n = 0 Then 
			SetMfActive(Nothing, False)
			Redraw(False)
			Exit Sub
		End If
		' If the current active object is still selected, it stays active rather than moving to
		' another object.
		If MfActive IsNot Nothing AndAlso MfActive.Selected Then 
			Redraw(False)
			Exit Sub
		End If
		' The scan runs backwards from Count to 1 over the one-based collection, so the last
		' selected object in collection order becomes active. When n > 0 at least one object is
		' selected, so this loop always finds one.
		For i = MfCollection(MfPage).Count() To 1 Step -1
			If MfCollection(MfPage)(i).Selected Then 
				SetMfActive(MfCollection(MfPage)(i), False)
				Redraw(False)
				Exit Sub
			End If
		Next 
		
	End Sub
	
	''' <summary>
	''' Any mouse press on the host area closes the colour picker. A right press opens the
	''' background-colour menu at the cursor. Focus always returns to the canvas so keyboard
	''' handling keeps working.
	''' </summary>
	Private Sub picHome_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picHome.MouseDown
		
		If picColor.Visible Then
			picColor.Hide()
		End If
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then 
			PopupMenuBackColor.Show(picHome, New System.Drawing.Point(eventArgs.X, eventArgs.Y))
		End If
		picCanvas.Focus()
		
	End Sub
	
	Private Sub picHome_MouseWheel(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picHome.MouseWheel
		
		Dim nTemp As Integer
		Dim bk As Integer
		
		' bInMouseWheel is a re-entrancy guard. A wheel event arriving while one is being handled
		' is dropped.
		If bInMouseWheel Then Exit Sub
		bInMouseWheel = True
		
		' Ctrl+wheel zooms, Shift+wheel scrolls horizontally, and a plain wheel scrolls
		' vertically. A negative Delta (wheel toward the user) zooms out or moves the position
		' forward.
		If CtrlKeyDown() Then 
			If eventArgs.Delta < 0 Then 
				ZoomDown()
			Else
				ZoomUp()
			End If
		ElseIf ShiftKeyDown() Then 
			If bCanHScroll Then
				With iHScroll
					.cbSize = Len(iHScroll)
					.fMask = 30
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					' The step is one sixteenth of the visible page minus one, with a floor of 1.
					' For example, nPage 400 gives 25 - 1 = 24 per notch, and nPage 20 gives 0,
					' which is raised to 1.
					nTemp = CInt2(.nPage / 16) - 1
					If nTemp < 1 Then
						nTemp = 1
					End If
					If eventArgs.Delta < 0 Then
						.nPos += nTemp
					Else
						.nPos -= nTemp
					End If
					' The position is written and then read back, so nPos holds the value Windows
					' accepted after clamping to the scroll range. The canvas is then placed at
					' minus that value.
					SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					' The name label keeps its offset from the canvas, so it moves by the same
					' amount as the canvas.
					bk = picName.Left - picCanvas.Left
					picCanvas.Left = -.nPos
					If picName.Visible Then
						picName.Left = picCanvas.Left + bk
					End If
				End With
			End If
		Else
			If bCanVScroll Then
				With iVScroll
					.cbSize = Len(iVScroll)
					.fMask = 30
					GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
					nTemp = CInt2(.nPage / 16) - 1
					If nTemp < 1 Then
						nTemp = 1
					End If
					If eventArgs.Delta < 0 Then
						.nPos += nTemp
					Else
						.nPos -= nTemp
					End If
					SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
					GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
					bk = picName.Top - picCanvas.Top
					picCanvas.Top = -.nPos
					If picName.Visible Then
						picName.Top = picCanvas.Top + bk
					End If
				End With
			End If
		End If
		
		bInMouseWheel = False
		
	End Sub
	
	''' <summary>
	''' When bZoomAdjust is set, the zoom is refit so the canvas fills the client width and keeps
	''' its aspect ratio. After that, any axis where the canvas is smaller than the client area is
	''' centred. For example, a client width of 800 and a canvas width of 600 give X = 100. An axis
	''' where the canvas is larger keeps its current scrolled offset.
	''' </summary>
	Private Sub picHome_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picHome.Resize
		
		Dim X As Integer
		Dim Y As Integer
		
		If bZoomAdjust Then
			ZoomCanvas = CSng(picHome.ClientSize.Width / CanvasWidth)
			picCanvas.Size = New System.Drawing.Size(picHome.ClientSize.Width, CInt2(picHome.ClientSize.Width * CanvasHeight / CanvasWidth))
		End If
		If picCanvas.Width < picHome.ClientSize.Width Then 
			X = CInt2((picHome.ClientSize.Width - picCanvas.Width) / 2)
		Else
			X = picCanvas.Left
		End If
		If picCanvas.Height < picHome.ClientSize.Height Then 
			Y = CInt2((picHome.ClientSize.Height - picCanvas.Height) / 2)
		Else
			Y = picCanvas.Top
		End If
		picCanvas.Location = New System.Drawing.Point(X, Y)
		
	End Sub
	
	''' <summary>
	''' Rebuilds the grid line endpoints for the current canvas size, zoom and grid size, and
	''' updates the canvas-size status text. Each line in lpGrid takes two rows of (x, y) pixel
	''' coordinates, and lppt holds a point count of 2 per line. nGrid ends up as the number of
	''' lines actually filled. UpdateMoveStep runs last, so the move step follows the new grid size.
	''' </summary>
	Private Sub SetGridLine()
		
		Dim i As Integer
		Dim j As Integer
		Dim sName As String
		
		Dim cw As Integer = CanvasWidth
		Dim ch As Integer = CanvasHeight
		
		sName = CStr(cw) & "×" & CStr(ch) & " "
		' The first call switches the status bar from the hint panel to the canvas-size and guide
		' panels. Later calls only refresh the size text.
		If Not pnlCanvas.Visible Then
			pnlHint.Text = ""
			pnlHint.Visible = False
			pnlCanvas.Text = sName
			pnlCanvas.Visible = True
			pnlGuide.Visible = True
		Else
			pnlCanvas.Text = sName
		End If
		
		Dim zw As Integer = CInt2(ZoomCanvas * cw)
		Dim zh As Integer = CInt2(ZoomCanvas * ch)
		
		' CShort(True) is -1, so subtracting it adds one when there is a remainder. The result is
		' the ceiling of cw / nGridSize. For example, 1000 with grid 40 gives 25, and 1010 gives
		' 25 + 1 = 26. W + H + 2 therefore bounds the lines that the two loops below can write.
		Dim W As Integer = cw \ nGridSize - CShort(cw Mod nGridSize > 0)
		Dim H As Integer = ch \ nGridSize - CShort(ch Mod nGridSize > 0)
		
		Dim a As Integer = W + H + 2
		ReDim lpGrid(2 * a, 1)
		ReDim lppt(a)
		For i = 0 To a - 1
			lppt(i) = 2
		Next i
		
		' 垂直線
		i = 0
		' Vertical lines run from -10 to the zoomed height. The start above the top edge makes
		' each line cover the top row of the canvas. The loop makes floor(cw / nGridSize) lines,
		' and this is never more than W.
		For j = nGridSize To cw Step nGridSize
			lpGrid(i, 0) = CInt2(ZoomCanvas * j)
			lpGrid(i, 1) = -10
			
			lpGrid(i + 1, 0) = CInt2(ZoomCanvas * j)
			lpGrid(i + 1, 1) = zh
			i = i + 2
		Next j
		
		' 水平線
		For j = nGridSize To ch Step nGridSize
			' Horizontal lines run from -10 to the zoomed width, the same way as the vertical
			' lines.
			lpGrid(i, 0) = -10
			lpGrid(i, 1) = CInt2(ZoomCanvas * j)
			lpGrid(i + 1, 0) = zw
			lpGrid(i + 1, 1) = CInt2(ZoomCanvas * j)
			i = i + 2
		Next j
		
		nGrid = CInt2(i / 2)
		
		UpdateMoveStep()
	End Sub
	
	''' <summary>
	''' Turning the wait cursor on only records it and starts timWaitCursor, which applies it later.
	''' Turning it off resets both the stored cursor and the current cursor at once.
	''' </summary>
	Public Sub WaitCursor(ByVal bValue As Boolean)
		If bValue Then
			myWaitCursor = System.Windows.Forms.Cursors.WaitCursor
			timWaitCursor.Enabled = True
		Else
			myWaitCursor = System.Windows.Forms.Cursors.Default
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	''' <summary>
	''' Sets the zoom from a percentage. A negative nZoom fits the whole page and zero fits the page
	''' width. The view point is kept: the canvas point at the window centre is recorded before the
	''' resize and scrolled back to the centre afterwards. If an object is active, the view is
	''' centred on that object instead.
	''' </summary>
	Private Sub DoMenuZoom(ByVal nZoom As Integer)
		
		Dim X As Integer
		Dim Y As Integer
		Dim nWidth As Single
		Dim nHeight As Single
		
		pubDialogTitle = "表示倍率の設定"
		nZoomBak = nZoom
		WaitCursor(True)
		' This guard avoids dividing by a zero zoom. When the zoom is zero, the centre point stays
		' at (0, 0).
		If ZoomCanvas <> 0 Then 
			X = CInt2(((picHome.ClientRectangle.Width \ 2) - picCanvas.Left) / ZoomCanvas)
			Y = CInt2(((picHome.ClientRectangle.Height \ 2) - picCanvas.Top) / ZoomCanvas)
		End If
		If nZoom < 0 Then 
			' For a whole-page fit, the horizontal scroll range is collapsed to less than one
			' page, so no horizontal scrolling remains.
			With iHScroll
				.cbSize = Len(iHScroll)
				.fMask = SIF_RANGE Or SIF_PAGE
				.nMin = 0
				.nMax = 1
				.nPage = 2
				SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
			End With
			' Each axis keeps a 4-pixel margin, and the smaller of the two ratios is used so that
			' both dimensions fit.
			nWidth = CSng((picHome.ClientSize.Width - 4) / CanvasWidth)
			nHeight = CSng((picHome.ClientSize.Height - 4) / CanvasHeight)
			If nWidth < nHeight Then
				ZoomCanvas = nWidth
			Else
				ZoomCanvas = nHeight
			End If
		ElseIf nZoom = 0 Then 
			ZoomCanvas = CSng((picHome.ClientSize.Width - 4) / CanvasWidth)
		Else
			' Percentages are turned into a scale factor. For example, 150 becomes 1.5.
			ZoomCanvas = CSng(0.01 * nZoom)
		End If
		btnZoom.ToolTipText = String.Format("表示倍率:{0}%", CInt2(100 * ZoomCanvas))
		
		' picCanvas2 is placed over the canvas at the same size and position and shown while the
		' real canvas is hidden and resized. DoEvents lets it paint first, so the user does not
		' see the canvas half-updated.
		picCanvas2.Size = picCanvas.Size
		picCanvas2.Location = picCanvas.Location
		picCanvas2.BringToFront()
		picCanvas2.Visible = True
		picCanvas.Visible = False
		
		Application.DoEvents()
		
		picCanvas.Size = New System.Drawing.Size(CInt2(CanvasWidth * ZoomCanvas), CInt2(CanvasHeight * ZoomCanvas))
		
		' The active-name display is switched off during ResizeTask and its previous setting is
		' restored afterwards.
		Dim fResize As Boolean = bShowActiveName
		bShowActiveName = False
		
		ResizeTask()
		
		bShowActiveName = fResize
		
		If MfActive IsNot Nothing Then 
			With MfActive
				X = CInt2((.MinX() + .MaxX()) / 2)
				Y = CInt2((.MinY() + .MaxY()) / 2)
			End With
		End If
		' Converts the centre point to a scroll offset that puts it in the middle of the client
		' area. For example, zoom 2, X 300 and client width 800 give 600 - 400 = 200.
		Dim ScrollX As Integer = CInt2((ZoomCanvas * X) - (picHome.ClientSize.Width / 2))
		Dim ScrollY As Integer = CInt2((ZoomCanvas * Y) - (picHome.ClientSize.Height / 2))
		SetScrollPos(ScrollX, ScrollY)
		
		picCanvas2.Visible = False
		picCanvas.Visible = True
		ShowActiveObjectName(0, 0, Nothing)
		EndMenu()
		WaitCursor(False)
	End Sub
	
	''' <summary>
	''' Returns the check-mark bitmap for a checked state and Nothing otherwise, for use as a menu
	''' item image.
	''' </summary>
	Private Function CheckImage(ByVal bCheck As Boolean) As System.Drawing.Image
		If bCheck Then
			Return My.Resources.CHECKMARK
		Else
			Return Nothing
		End If
	End Function
	
	''' <summary>
	''' Grid menu handlers all go through this so that a change in size or visibility always
	''' rebuilds the grid arrays.
	''' </summary>
	Private Sub CheckGrid()
		SetGridLine()
	End Sub
	
	Private Sub PopupMenuGrid_Normal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_Normal.Click
		
		' The grid colour handlers also switch on a hidden grid, so that choosing a colour has a
		' visible effect.
		nGridColor = 1
		CheckGrid()
		If nGridShow = 0 Then nGridShow = 1
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_Light_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_Light.Click
		
		nGridColor = 2
		CheckGrid()
		If nGridShow = 0 Then nGridShow = 1
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_5.Click
		
		' The explanation box is shown before the grid arrays are rebuilt. The arrays are rebuilt
		' by CheckGrid after the box closes.
		nGridSize = 5
		If Me.Visible Then 
			' The grid-size-5 explanation is shown only while the form is visible, and not once
			' bNoConfGridSize5 has been set from the message box check.
			If Not bNoConfGridSize5 Then 
				' The check-box result of the message box is stored in bNoConfGridSize5. Once that
				' is set, the box is not shown again.
				frmMsgBox.SetFeedback()
				GMsgBox("グリッドサイズが5単位のとき、微調整を可能にするためにカーソルキーによるオブジェクトの移動は1ピクセル（画面表示倍率がn倍のときは1/nピクセル）になります。<BR>グリッドサイズが10単位以上のときは、カーソルキーによるオブジェクトの移動はグリッドサイズの1/2になります。<BR>なお、オブジェクトをドラッグしたときはグリッドに合わせて整列されます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
				bNoConfGridSize5 = frmMsgBox.Checked()
			End If
		End If
		If nGridShow = 0 Then nGridShow = 1
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_10.Click
		
		nGridSize = 10
		If nGridShow = 0 Then nGridShow = 1
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_20.Click
		
		nGridSize = 20
		If nGridShow = 0 Then nGridShow = 1
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_40_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_40.Click
		
		nGridSize = 40
		If nGridShow = 0 Then nGridShow = 1
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_50_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_50.Click
		
		nGridSize = 50
		If nGridShow = 0 Then nGridShow = 1
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_Line_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_Line.Click
		
		nGridShow = 1
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_Point_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_Point.Click
		
		nGridShow = 2
		CheckGrid()
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGrid_Invisible_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_Invisible.Click
		
		nGridShow = 0
		CheckGrid()
		Redraw(False)
	End Sub
	
	''' <summary>
	''' Switches the shown page. When thumbnails are shown, the page being left is rendered to its
	''' thumbnail before MfPage changes, so the thumbnail shows its last edits. Undo history is
	''' cleared on every page change, so undo cannot reach across pages. bThumbnail leaves focus
	''' where it is when a thumbnail started the switch. The scroll resets to the top-left corner
	''' unless bNoUpdatePos is set.
	''' </summary>
	Public Sub PageTo(ByVal nPageIndex As Integer, Optional ByVal bThumbnail As Boolean = False)
		
		If nShowThumbnail > 0 Then
			ThumbnailRender(MfPage)
			MfPage = nPageIndex
			ShowThumbnails()
		Else
			MfPage = nPageIndex
		End If
		ClearUndoBuffer(False)
		Redraw(False)
		If Not bThumbnail Then
			picCanvas.Focus()
		End If
		If nShowThumbnail > 0 Then
			ThumbnailFocus(MfPage)
		End If
		If Not bNoUpdatePos Then
			SetScrollPos(0, 0)
		End If
		' An index past MfPageMax shows only the page number, without a total.
		If MfPage <= MfPageMax Then
			pnlPage.Text = CStr(MfPage + 1) & "/" & CStr(MfPageMax + 1) & "ページ "
		Else
			pnlPage.Text = CStr(MfPage + 1) & "ページ "
		End If
		' Navigation buttons are enabled from the new index. First and previous need MfPage > 0;
		' next and last need MfPage < MfPageMax.
		btnPageTop.Enabled = (MfPage > 0)
		btnPagePrev.Enabled = (MfPage > 0)
		btnPageNext.Enabled = (MfPage < MfPageMax)
		btnPageLast.Enabled = (MfPage < MfPageMax)
		
	End Sub
	
	Private Sub MenuTopPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTopPage.Click
		
		pubDialogTitle = GetMenuName(eventSender)
		
		' With On Error Resume Next, an error inside PageTo does not stop EndMenu from running.
		' The same pattern is used by the other page menu handlers.
		On Error Resume Next
		PageTo(0)
		
		EndMenu()
		
	End Sub
	
	Private Sub MenuPrevPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPrevPage.Click
		
		pubDialogTitle = GetMenuName(eventSender)
		
		On Error Resume Next
		' The bounds check keeps the page index from going below 0. The next handler uses the same
		' check so the index does not go past MfPageMax.
		If MfPage > 0 Then 
			PageTo(MfPage - 1)
		End If
		
		EndMenu()
		
	End Sub
	
	Private Sub MenuNextPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuNextPage.Click
		
		pubDialogTitle = GetMenuName(eventSender)
		
		On Error Resume Next
		If MfPage < MfPageMax Then 
			PageTo(MfPage + 1)
		End If
		
		EndMenu()
		
	End Sub
	
	Private Sub MenuLastPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuLastPage.Click
		
		pubDialogTitle = GetMenuName(eventSender)
		
		On Error Resume Next
		PageTo(MfPageMax)
		
		EndMenu()
		
	End Sub
	
	Private Sub btnPageTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPageTop.Click
		
		' PerformClick raises Click only for an enabled item, so the menu item is enabled first
		' and all page logic stays in the menu handlers.
		MenuTopPage.Enabled = True
		MenuTopPage.PerformClick()
		
	End Sub
	
	Private Sub btnPagePrev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPagePrev.Click
		
		MenuPrevPage.Enabled = True
		MenuPrevPage.PerformClick()
		
	End Sub
	
	Private Sub btnPageNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPageNext.Click
		
		MenuNextPage.Enabled = True
		MenuNextPage.PerformClick()
		
	End Sub
	
	Private Sub btnPageLast_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPageLast.Click
		
		MenuLastPage.Enabled = True
		MenuLastPage.PerformClick()
		
	End Sub
	
	Private Sub btnOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOpen.Click
		
		MenuOpen.Enabled = True
		MenuOpen.PerformClick()
		
	End Sub
	
	Private Sub PopupMenuZoom_10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_10.Click
		' Each zoom menu item passes its own percentage to DoMenuZoom.
		DoMenuZoom(10)
	End Sub
	
	Private Sub PopupMenuZoom_25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_25.Click
		DoMenuZoom(25)
	End Sub
	
	Private Sub PopupMenuZoom_50_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_50.Click
		DoMenuZoom(50)
	End Sub
	
	Private Sub PopupMenuZoom_75_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_75.Click
		DoMenuZoom(75)
	End Sub
	
	Private Sub PopupMenuZoom_100_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_100.Click
		DoMenuZoom(100)
	End Sub
	
	Private Sub PopupMenuZoom_150_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_150.Click
		DoMenuZoom(150)
	End Sub
	
	Private Sub PopupMenuZoom_200_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_200.Click
		DoMenuZoom(200)
	End Sub
	
	Private Sub PopupMenuZoom_300_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_300.Click
		DoMenuZoom(300)
	End Sub
	
	Private Sub PopupMenuZoom_400_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_400.Click
		DoMenuZoom(400)
	End Sub
	
	Private Sub PopupMenuZoom_500_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_500.Click
		DoMenuZoom(500)
	End Sub
	
	Private Sub PopupMenuZoom_600_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_600.Click
		DoMenuZoom(600)
	End Sub
	
	Private Sub PopupMenuZoom_800_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_800.Click
		DoMenuZoom(800)
	End Sub
	
	Private Sub PopupMenuGrid_Dark_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGrid_Dark.Click
		
		nGridColor = 0
		CheckGrid()
		If nGridShow = 0 Then nGridShow = 1
		Redraw(False)
	End Sub
	
	''' <summary>
	''' Each guide colour handler is wired to both the guide menu and the guide-colour menu. Each
	''' one also makes the guide visible.
	''' </summary>
	Private Sub PopupMenuGuide_Black_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuide_Black.Click, PopupMenuGuideColor_Black.Click
		pubGuideColor = 0
		pubGuideShow = True
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGuide_Blue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuide_Blue.Click, PopupMenuGuideColor_Blue.Click
		pubGuideColor = &HFF0000
		pubGuideShow = True
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGuide_Green_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuide_Green.Click, PopupMenuGuideColor_Green.Click
		pubGuideColor = &HFF00
		pubGuideShow = True
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGuide_Red_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuide_Red.Click, PopupMenuGuideColor_Red.Click
		pubGuideColor = &HFF
		pubGuideShow = True
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGuide_Invisible_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuide_Invisible.Click, PopupMenuGuideColor_Invisible.Click
		pubGuideShow = False
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGuide_Canvas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuideMove_Canvas.Click, PopupMenuGuide_Canvas.Click
		pubGuideShow = True
		' Places the guide at the canvas centre in canvas units, using integer division.
		pubGuideX = CanvasWidth \ 2
		pubGuideY = CanvasHeight \ 2
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuGuide_Window_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGuide_Window.Click, PopupMenuGuideMove_Window.Click
		pubGuideShow = True
		' Converts the window-centre pixel into canvas units by removing the canvas offset and
		' dividing by the zoom. This is the same conversion DoMenuZoom uses.
		pubGuideX = ((picHome.ClientRectangle.Width \ 2) - picCanvas.Left) / ZoomCanvas
		pubGuideY = ((picHome.ClientRectangle.Height \ 2) - picCanvas.Top) / ZoomCanvas
		Redraw(False)
	End Sub
	
	Private Sub PopupMenuLineSolid_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineSolid.Paint
		' Each line-style menu item paints its own sample bitmap through DrawBitmapMenu.
		DrawBitmapMenu(My.Resources.LS_SOLID, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineDash_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineDash.Paint
		DrawBitmapMenu(My.Resources.LS_DASH, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineDot_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineDot.Paint
		DrawBitmapMenu(My.Resources.LS_DOT, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineDashDot_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineDashDot.Paint
		DrawBitmapMenu(My.Resources.LS_DASHDOT, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineDashDotDot_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineDashDotDot.Paint
		DrawBitmapMenu(My.Resources.LS_DASHDOTDOT, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineInsideSolid_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineInsideSolid.Paint
		DrawBitmapMenu(My.Resources.LS_INSIDESOLID, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineCircle_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineCircle.Paint
		DrawBitmapMenu(My.Resources.LS_CIRCLE, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineBox_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineBox.Paint
		DrawBitmapMenu(My.Resources.LS_BOX, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineTriangle_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineTriangle.Paint
		DrawBitmapMenu(My.Resources.LS_TRIANGLE, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineRhombus_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineRhombus.Paint
		DrawBitmapMenu(My.Resources.LS_RHOMBUS, eventArgs)
	End Sub
	
	Private Sub PopupMenuLineCross_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLineCross.Paint
		DrawBitmapMenu(My.Resources.LS_CROSS, eventArgs)
	End Sub
	
	Private Sub PopupMenuLinePlus_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PopupMenuLinePlus.Paint
		DrawBitmapMenu(My.Resources.LS_PLUS, eventArgs)
	End Sub
	
	''' <summary>
	''' Draws a menu-item bitmap with white treated as transparent. The bitmap sits at
	''' MENU_LINESTYLE_LEFT and is centred vertically in the clip height; for example, height 22 and
	''' bitmap height 10 give an offset of 6. bFlip mirrors the image horizontally by giving the
	''' source a negative width that starts at its right edge. bRadioChecked adds the check mark,
	''' with lime as its transparent colour, centred in a 26-pixel column.
	''' </summary>
	Private Sub DrawBitmapMenu(ByVal im As System.Drawing.Image, ByVal e As System.Windows.Forms.PaintEventArgs, Optional ByVal bFlip As Boolean = False, Optional ByVal bRadioChecked As Boolean = False)
		
		Dim g As System.Drawing.Graphics = e.Graphics
		Dim h2 As Integer = e.ClipRectangle.Height
		
		Dim b As New System.Drawing.Imaging.ImageAttributes()
		b.SetColorKey(System.Drawing.Color.White, System.Drawing.Color.White)
		
		Dim rImage As New System.Drawing.Rectangle(0, 0, im.Width, im.Height)
		Dim rPaint As System.Drawing.Rectangle = rImage
		rPaint.Offset(MENU_LINESTYLE_LEFT, CInt2((h2 - im.Height) / 2))
		
		If bFlip Then
			g.DrawImage(im, rPaint, rImage.Right, rImage.Top, -rImage.Width, rImage.Height, System.Drawing.GraphicsUnit.Pixel, b)
		Else
			g.DrawImage(im, rPaint, rImage.Left, rImage.Top, rImage.Width, rImage.Height, System.Drawing.GraphicsUnit.Pixel, b)
		End If
		
		If bRadioChecked Then
			b.SetColorKey(System.Drawing.Color.Lime, System.Drawing.Color.Lime)
			
			Dim cx As Integer = My.Resources.CHECKMARK.Width
			Dim cy As Integer = My.Resources.CHECKMARK.Height
			Dim rImage2 As New System.Drawing.Rectangle(0, 0, cx, cy)
			Dim rPaint2 As System.Drawing.Rectangle = rImage2
			rPaint2.Offset(CInt2(((26 - cx) / 2)), CInt2(((h2 - cy) / 2)))
			
			g.DrawImage(My.Resources.CHECKMARK, rPaint2, rImage2.Left, rImage2.Top, rImage2.Width, rImage2.Height, System.Drawing.GraphicsUnit.Pixel, b)
		End If
		
		' The ImageAttributes object is disposed here. The Graphics object belongs to the paint
		' event, so it is only released, not disposed.
		b.Dispose()
		g = Nothing
		
	End Sub
	
	
	''' <summary>
	''' Returns the object whose attributes menus should show. With no active object this is
	''' MfTemplate. For a group with an empty FundType, it is the group's first child (the
	''' collection starts at 1), or the group itself when it has no children. Otherwise it is the
	''' active object. Any exception falls back to MfTemplate.
	''' </summary>
	Private Function MfAttr() As MfMake
		Try
			If MfActive Is Nothing Then 
				Return MfTemplate
			ElseIf MfActive.FigType = FigTypeConstants.FIG_GROUP Then 
				If MfActive.FundType = "" Then 
					If MfActive.ChildrenCount() > 0 Then 
						Return MfActive.Children(1)
					End If
					Return MfActive
				Else
					Return MfActive
				End If
			Else
				Return MfActive
			End If
		Catch ex As System.Exception
		End Try
		
		Return MfTemplate
	End Function
	
	''' <summary>
	''' Maps a line-style code to its menu item. Codes 0–4 and 6 are line patterns and 100–105 are
	''' the shape styles. Any other code, including 5, returns Nothing, so callers must allow for a
	''' missing item.
	''' </summary>
	Private ReadOnly Property PopupMenuLineStyles(ByVal nIndex As Integer) As System.Windows.Forms.ToolStripMenuItem
		Get
			Select Case nIndex
				Case 0
					Return PopupMenuLineSolid
				Case 1
					Return PopupMenuLineDash
				Case 2
					Return PopupMenuLineDot
				Case 3
					Return PopupMenuLineDashDot
				Case 4
					Return PopupMenuLineDashDotDot
				Case 6
					Return PopupMenuLineInsideSolid
				Case 100
					Return PopupMenuLineCircle
				Case 101
					Return PopupMenuLineBox
				Case 102
					Return PopupMenuLineTriangle
				Case 103
					Return PopupMenuLineRhombus
				Case 104
					Return PopupMenuLineCross
				Case 105
					Return PopupMenuLinePlus
			End Select
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' Maps pitch indexes 0 to 6 to their menu items. Any other index returns Nothing.
	''' </summary>
	Private ReadOnly Property PopupMenuLinePitches(ByVal nIndex As Integer) As System.Windows.Forms.ToolStripMenuItem
		Get
			Select Case nIndex
				Case 0
					Return PopupMenuLinePitch_Narrow05
				Case 1
					Return PopupMenuLinePitch_Narrow
				Case 2
					Return PopupMenuLinePitch_Narrow15
				Case 3
					Return PopupMenuLinePitch_Normal
				Case 4
					Return PopupMenuLinePitch_Wide
				Case 5
					Return PopupMenuLinePitch_Position
				Case 6
					Return PopupMenuLinePitch_Interval
			End Select
			Return Nothing
		End Get
	End Property
	
End Class
