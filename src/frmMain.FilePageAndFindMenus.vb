Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' ファイル／ページメニュー：ページごとの保存、EPS、ページ移動、ページリスト
	'----------------------------------------------------------------------

	Private Sub MenuSaveMetafile_Pages_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveMetafile_Pages.Click
		pubDialogTitle = "メタファイルに保存"
		On Error Resume Next
		' Index 4 writes one file per chosen page (page selection dialog first).
		DoMenuSaveMf(4)
		EndMenu()
	End Sub
	Private Sub MenuSaveBitmap_Pages_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveBitmap_Pages.Click
		pubDialogTitle = "ビットマップに保存"
		On Error Resume Next
		DoMenuSaveBm(4)
		EndMenu()
	End Sub
	Private Sub MenuSaveEPS_Canvas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveEPS_Canvas.Click
		pubDialogTitle = "EPSファイルに保存"
		On Error Resume Next
		DoMenuSaveEPS(0)
		EndMenu()
	End Sub
	Private Sub MenuSaveEPS_Objects_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveEPS_Objects.Click
		pubDialogTitle = "EPSファイルに保存"
		On Error Resume Next
		DoMenuSaveEPS(1)
		EndMenu()
	End Sub
	Private Sub MenuSaveEPS_Rectarea_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveEPS_Rectarea.Click
		pubDialogTitle = "EPSファイルに保存"
		On Error Resume Next
		DoMenuSaveEPS(2)
		EndMenu()
	End Sub

	' The save sub-menus enable their items on opening like MenuFile_DropDownOpening, and give
	' them back on closing so their shortcut keys keep working.
	Private Sub MenuSaveSub_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSaveMetafile.DropDownOpening, MenuSaveBitmap.DropDownOpening, MenuSaveEPS.DropDownOpening
		Dim bp As Boolean = MfActive IsNot Nothing
		Dim bPages As Boolean = MfPageMax > 0
		If sender Is MenuSaveMetafile Then
			MenuSaveMetafile_Objects.Enabled = bp
			MenuSaveMetafile_Pages.Enabled = bPages
		ElseIf sender Is MenuSaveBitmap Then
			MenuSaveBitmap_Objects.Enabled = bp
			MenuSaveBitmap_Pages.Enabled = bPages
		Else
			MenuSaveEPS_Objects.Enabled = bp
		End If
	End Sub
	Private Sub MenuSaveSub_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSaveMetafile.DropDownClosed, MenuSaveBitmap.DropDownClosed, MenuSaveEPS.DropDownClosed, MenuMovePage.DropDownClosed
		ReEnableDropDown(CType(sender, ToolStripMenuItem))
	End Sub

	Private Sub MenuLoadMetafile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuLoadMetafile.Click
		pubDialogTitle = "メタファイルの読み込み"
		Try
			DoMenuLoadMetafile()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Reads an EMF/WMF file and puts it on the current page as a metafile group, through the
	''' clipboard path that "メタファイルをグループとして貼り付け" uses.
	''' </summary>
	Private Sub DoMenuLoadMetafile()
		Dim dlg As New OpenFileDialog
		dlg.Filter = "メタファイル (*.emf;*.wmf)|*.emf;*.wmf|すべてのファイル (*.*)|*.*"
		dlg.Title = pubDialogTitle
		If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
		Dim im As System.Drawing.Imaging.Metafile
		Try
			im = New System.Drawing.Imaging.Metafile(dlg.FileName)
		Catch ex As Exception
			GMsgBox("メタファイルを読み込めませんでした。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			Exit Sub
		End Try
		SetClipboardMetafile(im)
		DoMenuPasteEMF()
	End Sub

	Private Sub MenuMovePage_To_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMovePage_To.Click
		Static sLast As String
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		Dim s As String = Narrow(GInputBox(Nothing, "このページの移動先のページ番号（1～" & (MfPageMax + 1) & "）を入力してください。", "", sLast))
		If Len(s) > 0 Then
			sLast = s
			' Page numbers shown to the user are 1-based, DoPageMoveTo takes the zero-based index.
			DoPageMoveTo(CInt2(Val(s)) - 1)
		End If
		EndMenu()
	End Sub
	Private Sub MenuMovePage_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMovePage.DropDownOpening
		MenuMovePage_Top.Enabled = MfPage > 0
		MenuMovePage_Prev.Enabled = MfPage > 0
		MenuMovePage_Next.Enabled = MfPage < MfPageMax
		MenuMovePage_Last.Enabled = MfPage < MfPageMax
		MenuMovePage_To.Enabled = MfPageMax > 0
	End Sub

	' ページリスト（印刷などに使う、1 から始まるページ番号の並び）
	Private Sub MenuPageListAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPageListAdd.Click, PopupMenuAddPageList.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		PageListAdd(MfPage, Keys.None)
		ShowThumbnailPages()
		EndMenu()
	End Sub
	Private Sub MenuPageListDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPageListDelete.Click, PopupMenuDelPageList.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		PageListDelete(MfPage)
		ShowThumbnailPages()
		EndMenu()
	End Sub
	Private Sub MenuPageListClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPageListClear.Click, PopupMenuClearPageList.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		ClearPageList()
		EndMenu()
	End Sub

	Private Sub PopupMenuThumbnail_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopupMenuThumbnail.Opening
		' Same conditions as the Page menu (MenuPage_DropDownOpening).
		PopupMenuClearPageList.Enabled = Len(sGetPageList) > 0
		PopupMenuAddPageList.Enabled = InStr(AnalyzePage(sGetPageList), "," & CStr(MfPage + 1) & ",") = 0
		PopupMenuDelPageList.Enabled = Not PopupMenuAddPageList.Enabled
		PMenuMovePage_Top.Enabled = MfPage > 0
		PMenuMovePage_Last.Enabled = MfPage < MfPageMax
		PMenuPastePage.Enabled = CanPasteFromClipboard()
	End Sub

	Private Sub MenuGotoMaster_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuGotoMaster.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		Dim p As Integer
		' The first master page before the current one is shown; without one, the first master page
		' of the document.
		For p = MfPage To 0 Step -1
			If MfCollection(p).Master Then Exit For
		Next p
		If p < 0 Then
			For p = 0 To MfPageMax
				If MfCollection(p).Master Then Exit For
			Next p
		End If
		If p >= 0 And p <= MfPageMax Then
			If p <> MfPage Then PageTo(p)
		Else
			GMsgBox("マスターページがありません。", MsgBoxStyle.Information, "", Nothing, 0)
		End If
		EndMenu()
	End Sub

	Private Sub MenuPageView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPageView.Click
		pubDialogTitle = GetMenuName(eventSender)
		Try
			DoMenuPages()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	' DoMenuPages starts the timer once the page view closes; its changes are applied here, out of
	' the dialog's own events.
	Private Sub timPageView_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timPageView.Tick
		timPageView.Enabled = False
		Try
			frmPageView.AfterHideWindow()
		Catch ex As Exception
		End Try
	End Sub

	'----------------------------------------------------------------------
	' 編集メニュー
	'----------------------------------------------------------------------
	Private Sub MenuSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSelectAll.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		Dim ms As MfMake
		Dim mLast As MfMake = Nothing
		If bDrawFlag Then picCanvas_DoubleClick(picCanvas, New System.EventArgs())
		If CurrentFigType Then FigTypeTask(FigTypeConstants.FIG_POINTER)
		For Each ms In MfCollection(MfPage)
			If ms.NoParent Then
				ms.Selected = True
				mLast = ms
			End If
		Next ms
		If mLast IsNot Nothing Then
			If MfActive Is Nothing Then SetMfActive(mLast, False)
			Redraw(False)
		End If
		EndMenu()
	End Sub
	Private Sub MenuSelectPickup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSelectPickup.Click
		pubDialogTitle = GetMenuName(eventSender)
		On Error Resume Next
		DoMenuPickup()
		EndMenu()
	End Sub

	Private Sub MenuFind_Find_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuFind_Find.Click
		pubDialogTitle = GetMenuName(eventSender)
		Try
			DoMenuFindText(0)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuFind_FindNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuFind_FindNext.Click
		pubDialogTitle = GetMenuName(eventSender)
		Try
			DoMenuFindText(1)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub MenuFind_Replace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuFind_Replace.Click
		pubDialogTitle = GetMenuName(eventSender)
		Try
			DoMenuFindText(2)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' 検索条件（次を検索で再利用する）
	Private sFindText As String
	Private bFindCompare As Boolean
	Private bFindComplete As Boolean
	Private bFindAllPages As Boolean
	Private bFindEval As Boolean

	''' <summary>
	''' True when the text s meets the current search: the whole text or a part of it, case and
	''' width folded unless bFindCompare.
	''' </summary>
	Private Function FindMatch(ByVal s As String) As Boolean
		If Len(s) = 0 Then Return False
		s = ToTaglessText(s)
		Dim t As String = sFindText
		If Not bFindCompare Then
			s = UCase(Narrow(s))
			t = UCase(Narrow(t))
		End If
		If bFindComplete Then Return s = t
		Return InStr(s, t) > 0
	End Function

	''' <summary>
	''' nMode 0 asks for a text and finds its first match from the active object on, 1 finds the
	''' next match with the last text, 2 asks for a text and a replacement and replaces it in every
	''' matching object of the page (or of all pages).
	''' </summary>
	Private Sub DoMenuFindText(ByVal nMode As Integer)
		Dim f As frmFind = frmFind
		If nMode <> 1 Or Len(sFindText) = 0 Then
			If nMode = 2 Then f.SetAsReplaceDialog() Else f.SetAsFindDialog()
			If Len(sFindText) > 0 Then f.txtFind.Text = sFindText
			CenterAlign(f, DLG_VERTPOS.DVP_Center)
			If f.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
			sFindText = f.txtFind.Text
			bFindCompare = f.chkCompare.Checked
			bFindComplete = f.chkComplete.Checked
			bFindAllPages = f.chkFindAll.Checked
			bFindEval = f.chkEval.Checked
			If Len(sFindText) = 0 Then Exit Sub
		End If
		Dim p As Integer, ms As MfMake
		Dim pEnd As Integer = MfPage
		If bFindAllPages Then pEnd = MfPageMax
		If nMode = 2 Then
			Dim sRep As String = f.txtReplace.Text
			Dim n As Integer
			SetUndo()
			For p = MfPage To pEnd
				For Each ms In MfCollection(p)
					If Len(ms.Caption) > 0 Then
						If FindMatch(ms.Caption) Then
							If bFindComplete Or bFindEval Then
								ms.Caption = sRep
							Else
								ms.Caption = Replace(ms.Caption, sFindText, sRep, 1, -1, IIf(bFindCompare, CompareMethod.Binary, CompareMethod.Text))
							End If
							ms.CalcPoints(False)
							n = n + 1
						End If
					End If
				Next ms
			Next p
			If n > 0 Then
				bEditFlag = True
				Redraw(False)
			End If
			GMsgBox(n & " 個のオブジェクトの文字列を置換しました。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		' Search from just after the active object (FindNext) or from the top of the page.
		Dim bStarted As Boolean = (nMode = 0 Or MfActive Is Nothing)
		For p = MfPage To pEnd
			For Each ms In MfCollection(p)
				If Not bStarted Then
					If ms Is MfActive Then bStarted = True
				ElseIf FindMatch(ms.Caption) Then
					If p <> MfPage Then PageTo(p)
					ClearSelection()
					If ms.NoParent Then ms.Selected = True
					SetMfActive(ms, False)
					Redraw(False)
					Exit Sub
				End If
			Next ms
			bStarted = True
		Next p
		GMsgBox("「" & sFindText & "」は見つかりませんでした。", MsgBoxStyle.Information, "", Nothing, 0)
	End Sub

	Private Sub MenuFontResize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFontResize.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		' DoMenuCase index 8 scales the font size by a percentage.
		DoMenuCase(8)
		EndMenu()
	End Sub

	' クリップボードにメタファイル／ビットマップをコピー（Index 0 キャンバス, 1 選択オブジェクト, 2 指定領域）
	Private Sub MenuCopyMetafile_Canvas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyMetafile_Canvas.Click
		pubDialogTitle = "メタファイルのコピー"
		On Error Resume Next
		DoMenuCopyPicture(0, False)
		EndMenu()
	End Sub
	Private Sub MenuCopyMetafile_Objects_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyMetafile_Objects.Click
		pubDialogTitle = "メタファイルのコピー"
		On Error Resume Next
		DoMenuCopyPicture(1, False)
		EndMenu()
	End Sub
	Private Sub MenuCopyMetafile_Rectarea_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyMetafile_Rectarea.Click
		pubDialogTitle = "メタファイルのコピー"
		On Error Resume Next
		DoMenuCopyPicture(2, False)
		EndMenu()
	End Sub
	Private Sub MenuCopyBitmap_Canvas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyBitmap_Canvas.Click
		pubDialogTitle = "ビットマップのコピー"
		On Error Resume Next
		DoMenuCopyPicture(0, True)
		EndMenu()
	End Sub
	Private Sub MenuCopyBitmap_Objects_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyBitmap_Objects.Click
		pubDialogTitle = "ビットマップのコピー"
		On Error Resume Next
		DoMenuCopyPicture(1, True)
		EndMenu()
	End Sub
	Private Sub MenuCopyBitmap_Rectarea_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyBitmap_Rectarea.Click
		pubDialogTitle = "ビットマップのコピー"
		On Error Resume Next
		DoMenuCopyPicture(2, True)
		EndMenu()
	End Sub

	''' <summary>
	''' Draws the canvas (0), the selected objects (1) or the marked rectangle area (2) into a
	''' metafile the way DoMenuSaveMf does, and puts it on the clipboard; with bBitmap the same range
	''' is drawn into a bitmap of its size the way DoMenuSaveBm draws, which goes to the clipboard instead.
	''' </summary>
	Private Sub DoMenuCopyPicture(ByVal Index As Integer, ByVal bBitmap As Boolean)
		Dim cMf As MFDraw = New MFDraw
		Dim sngWidth, sngHeight As Single
		Select Case Index
			Case 1
				If AnySelection2() = 0 Then Exit Sub
			Case 2
				If Not AnyRectArea() Then Exit Sub
		End Select
		If Not GetMfOut(Index) Then Exit Sub
		pubRenderMetafile = True
		pubCopying = Not pubForceVisible
		Try
			PrepareMf(Index, cMf, 0)
			Dim grp As System.Drawing.Graphics = picWork.CreateGraphics()
			Dim hdc As IntPtr = grp.GetHdc()
			Pixel2Himetric(hdc.ToInt32, sngWidth, sngHeight)
			grp.ReleaseHdc()
			grp.Dispose()
			If Not bBitmap Then
				cMf.EndDrawToClipboard(CInt2(sngWidth * nCopyWidth), CInt2(sngHeight * nCopyHeight))
			Else
				' The recording is only closed: the bitmap is drawn as the bitmap export draws it,
				' the figures straight into a white bitmap's DC.
				cMf.DeleteMetafileHandle(cMf.EndDrawToHandle())
				Dim w As Integer = Math.Max(1, nCopyWidth), h As Integer = Math.Max(1, nCopyHeight)
				Dim hdcBm As Integer = CreateCompatibleDC(0)
				Dim hBm As Integer = StdPictureCreator.CreateBitmap24(w, h)
				Dim hOld As Integer = SelectObject(hdcBm, hBm)
				BitBlt(hdcBm, 0, 0, w, h, 0, 0, 0, &HFF0062)
				DrawBm(hdcBm, Index, 1)
				SelectObject(hdcBm, hOld)
				DeleteDC(hdcBm)
				' The clipboard keeps the bitmap itself (Mono hands it out later), so it is not disposed.
				Clipboard.SetImage(Image.FromHbitmap(New IntPtr(hBm)))
				DeleteObject(hBm)
			End If
		Finally
			pubRenderMetafile = False
			pubCopying = False
		End Try
	End Sub

	' 文字列中の図形（基本図形の子として文字列に埋め込まれた図形）
	Private Sub MenuStringFigure_Cut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStringFigure_Cut.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuStringFigure(2)
		EndMenu()
	End Sub
	Private Sub MenuStringFigure_Copy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStringFigure_Copy.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuStringFigure(1)
		EndMenu()
	End Sub
	Private Sub MenuStringFigure_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStringFigure_Delete.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuStringFigure(0)
		EndMenu()
	End Sub
	Private Sub MenuStringFigure_Paste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStringFigure_Paste.Click
		pubDialogTitle = GetMenuName(sender)
		On Error Resume Next
		DoMenuStringFigure(3)
		EndMenu()
	End Sub

	''' <summary>
	''' Figures in the text of the active fundamental object are its children. Index 0 deletes
	''' them, 1 copies them, 2 cuts them, 3 pastes the clipboard's objects as its children.
	''' </summary>
	Private Sub DoMenuStringFigure(ByVal Index As Integer)
		If MfActive Is Nothing Then Exit Sub
		Dim mfFund As MfMake = MfActive
		If mfFund.FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then Exit Sub
		Dim mc As MfMake
		If Index = 3 Then
			If Not CanPasteFromClipboard() Then Exit Sub
			SetUndo(mfFund)
			ClearSelection()
			' With no active object the paste adds the clipboard's objects rather than one per selected object.
			SetMfActive(Nothing, True)
			DoMenuPaste()
			' The pasted top-level objects (selected by the paste) become children of the text.
			Dim col As New MfPageObj
			For Each mc In MfCollection(MfPage)
				If mc.Selected And mc.NoParent And Not (mc Is mfFund) Then col.Add(mc, Nothing, Nothing, Nothing)
			Next mc
			For Each mc In col
				mc.Selected = False
				Family(mfFund, mc)
			Next mc
			mfFund.CalcPoints(False)
			SetMfActive(mfFund, False)
		Else
			If mfFund.ChildrenCount = 0 Then Exit Sub
			If Index >= 1 Then
				' The children are copied by selecting them as the only selection.
				Dim col As New MfPageObj
				For Each mc In mfFund.Children
					col.Add(mc, Nothing, Nothing, Nothing)
				Next mc
				ClearSelection()
				For Each mc In col
					mc.Selected = True
				Next mc
				DoMenuCopy()
				For Each mc In col
					mc.Selected = False
				Next mc
				SetMfActive(mfFund, False)
			End If
			If Index <> 1 Then
				SetUndo(mfFund)
				mfFund.DeleteChildren(False)
				mfFund.CalcPoints(False)
			End If
		End If
		bEditFlag = True
		Redraw(False)
	End Sub

	Private Sub PopupMenuPasteAtGuide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuPasteAtGuide.Click
		' Same command as 編集 > ガイド線の位置に貼り付け.
		MenuPasteGuideline_Click(sender, e)
	End Sub
End Class
