' Records page snapshots in a circular undo buffer, handles files dragged onto the window, opens
' .MFX documents after a save prompt, and shuts the application down. SetUndo and SetUndoBy copy a
' page's objects and page attributes into UndoCollection at UndoIndex. Each then advances the
' index with wraparound, caps UndoCount, clears RedoCount and syncs the Undo and Redo buttons.
' DragDrop sends .MFX files, and .MFD files that have a same-named .MFX sibling, to MFXFileOpen;
' other files go to DropOnCanvas if they land inside the canvas. FormClosing asks about unsaved
' edits, writes settings and the recent-file list, then releases collections, temporary files and
' the other forms.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Undoバッファに現在の状態を記録します
	''' </summary>
	Public Sub SetUndoBy(ByVal UndoPageObj As MfPageObj)

		' Snapshots the given page, not necessarily the current one. Its object under
		' ActiveObjectKey goes to CopyMfCollection as the second argument, the slot SetUndo fills
		' with mMustActive.
		Dim pPage As MfPageObj = UndoPageObj
		With pPage
			' An empty page records nothing, so the undo count and any redo history stay as they
			' were.
			If .Count > 0 Then
				' The slot about to be overwritten may still hold an older snapshot, which is the
				' oldest one once the buffer has wrapped. TerminateObjects is called on it before
				' it is replaced.
				If UndoCollection(UndoIndex) IsNot Nothing Then
					UndoCollection(UndoIndex).TerminateObjects
				End If
				UndoCollection(UndoIndex) = CopyMfCollection(UndoPageObj, UndoPageObj(UndoPageObj.ActiveObjectKey))
				' CopyMfCollection gets only the objects and the active one. Background colours,
				' gradation, printability, master settings and page name are copied here so an
				' undo restores the whole page state.
				UndoCollection(UndoIndex).BackColor = .BackColor
				UndoCollection(UndoIndex).BackColor2 = .BackColor2
				UndoCollection(UndoIndex).Gradation = .Gradation
				UndoCollection(UndoIndex).Printable = .Printable
				UndoCollection(UndoIndex).Master = .Master
				UndoCollection(UndoIndex).SkipMaster = .SkipMaster
				UndoCollection(UndoIndex).PageName = .PageName
				' The write position wraps to 0 after slot SM_CXHSCROLL - 1. UndoCount then grows
				' only while it is below SM_CYVSCROLL, so once the buffer is full new steps
				' overwrite old ones and the count stays put.
				UndoIndex = (UndoIndex + 1) Mod SM_CXHSCROLL
				'UPGRADE_WARNING: オブジェクト UndoCount の既定プロパティを解決できませんでした。
				If UndoCount < SM_CYVSCROLL Then UndoCount += 1
				' A new step invalidates everything that could have been redone, so Redo is
				' disabled and Undo is enabled.
				RedoCount = 0
				btnUndo.Enabled = (UndoCount > 0)
				btnRedo.Enabled = (RedoCount > 0)
			End If
		End With
	End Sub

	''' <summary>
	'''  mMustActiveを強制的にアクティブにしたものをUndoバッファに記録
	''' </summary>
	Public Sub SetUndo(Optional ByRef mMustActive As MfMake = Nothing)
		' While bXTransformBmp is set, nothing is recorded.
		If bXTransformBmp Then Return
		' Snapshots the current page MfCollection(MfPage). mMustActive is Nothing when omitted and
		' is passed on unchanged as the object CopyMfCollection should treat as active.
		Dim pPage As MfPageObj = MfCollection(MfPage)
		With pPage
			If .Count > 0 Then
				' Same ring-buffer steps as SetUndoBy: the old snapshot is terminated, the slot is
				' refilled, page attributes are copied, the index advances and redo is cleared.
				If UndoCollection(UndoIndex) IsNot Nothing Then
					UndoCollection(UndoIndex).TerminateObjects
				End If
				UndoCollection(UndoIndex) = CopyMfCollection(MfCollection(MfPage), mMustActive)
				UndoCollection(UndoIndex).BackColor = .BackColor
				UndoCollection(UndoIndex).BackColor2 = .BackColor2
				UndoCollection(UndoIndex).Gradation = .Gradation
				UndoCollection(UndoIndex).Printable = .Printable
				UndoCollection(UndoIndex).Master = .Master
				UndoCollection(UndoIndex).SkipMaster = .SkipMaster
				UndoCollection(UndoIndex).PageName = .PageName
				UndoIndex = (UndoIndex + 1) Mod SM_CXHSCROLL
				'UPGRADE_WARNING: オブジェクト UndoCount の既定プロパティを解決できませんでした。
				If UndoCount < SM_CYVSCROLL Then UndoCount += 1
				RedoCount = 0
				btnUndo.Enabled = (UndoCount > 0)
				btnRedo.Enabled = (RedoCount > 0)
			End If
		End With
	End Sub

	Private Sub frmMain_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated
		' The flag is cleared right after AlphaHide(handle, False), so this runs once for each
		' time bAlphaHide is set, not on every activation.
		If bAlphaHide Then modMain.AlphaHide(Me.Handle.ToInt32, False) : bAlphaHide = False
	End Sub

	Private Sub frmMain_DragDrop(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
		' Only the FileNameW format is read. If it is absent the array is Nothing and the drop is
		' ignored. When several files are dropped, only the first is used.
		Dim filename() As String = CType(eventArgs.Data.GetData("FileNameW"), String())
		If filename IsNot Nothing Then
			Dim fname As String = filename(0)
			' The extension test is case-insensitive because the last four characters are
			' upper-cased, so ".mfx" and ".MFX" both match.
			If Strings.Right(fname, 4).ToUpper = ".MFX" Then
				Call MFXFileOpen(fname)
				Exit Sub
			ElseIf Strings.Right(fname, 4).ToUpper = ".MFD" Then
				' InStrRev gives the 1-based position of the last separator, or 0 if there is
				' none. For "C:\a\b.mfd" it returns 5, giving pPath "C:\a" and pName "b.mfd".
				Dim i As Integer = InStrRev(fname, IO.Path.DirectorySeparatorChar)
				Dim pPath, pName As String
				' A name with no separator is taken to be relative to the current directory.
				If i = 0 Then
					pPath = My.Computer.FileSystem.CurrentDirectory
					pName = fname
				Else
					pPath = Strings.Left(fname, i - 1)
					pName = Mid(fname, i + 1)
				End If
				' Drops the four-character ".mfd" suffix and searches for "b.*" in the same
				' folder. The first match whose extension is .MFX is opened and the handler ends.
				Dim filenames() As String = IO.Directory.GetFiles(pPath, Strings.Left(pName, Len(pName) - 4) & ".*")
				' GetFiles returns an empty array when nothing matches, so UBound is -1 and the
				' loop is skipped. The .MFD name then falls through to the canvas drop below.
				If UBound(filenames) >= 0 Then
					For i = 0 To UBound(filenames)
						If Strings.Right(filenames(i), 4).ToUpper = ".MFX" Then Call MFXFileOpen(filenames(i)) : Exit Sub
					Next i
				End If
			End If
			' Drag coordinates are screen coordinates. They are converted to canvas client
			' coordinates and tested against the client rectangle. A drop outside the canvas, or
			' one DropOnCanvas rejects, gets the same "cannot open" message.
			Dim pp As New Point(eventArgs.X, eventArgs.Y)
			Dim pt As Point = picCanvas.PointToClient(pp)
			Dim rr As New Rectangle(0, 0, picCanvas.ClientSize.Width, picCanvas.ClientSize.Height)
			If rr.Contains(pt) Then
				If Not DropOnCanvas(fname, pt.X, pt.Y) Then
					Call GMsgBox(fname & "<BR 2>" & "このファイルはメタファイルコンポーザでは開けません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
				End If
			Else
				Call GMsgBox(fname & "<BR 2>" & "このファイルはメタファイルコンポーザでは開けません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			End If
		End If
	End Sub

	Private Sub MFXFileOpen(ByVal fullname As String)
		Dim pMsg As String
		Dim ans As MsgBoxResult
		' The prompt appears only when bEditFlag shows unsaved edits. The message starts with the
		' current file name when there is one.
		If bEditFlag Then
			If pubCommonFileName <> "" Then
				pMsg = pubCommonFileName & "<BR 2>"
			Else
				pMsg = ""
			End If
			pMsg = pMsg & "変更を保存しますか。"
			' Alpha(False) and Alpha(True) bracket the dialog in the same way FormClosing does.
			frmMsgBox.Alpha(False)
			'UPGRADE_WARNING: 既定のプロパティを解決できませんでした。 詳細についてはクリックしてください。
			'UPGRADE_WARNING: カスタム ResourceManager メンバーを解決できませんでした。
			ans = GMsgBox(pMsg, MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_DISK, 0)
			frmMsgBox.Alpha(True)
			If ans = MsgBoxResult.Cancel Then
				Exit Sub
			ElseIf ans = MsgBoxResult.Yes Then
				' The save runs through the menu item's click handler, and the item is enabled
				' first so PerformClick is not ignored. If bEditFlag is still set afterwards, the
				' save did not complete and the open is abandoned. Choosing No opens the file and
				' discards the edits.
				MenuSave.Enabled = True : MenuSave.PerformClick()
				If bEditFlag Then Exit Sub
			End If
		End If
		' OpenCollection takes no file name, so the name must be stored here before the call.
		pubCommonFileName = fullname
		'UPGRADE_WARNING: UseWaitCursor の設定は、新しい動作を生成します。
		Me.UseWaitCursor = True
		OpenCollection(False, False)
		'UPGRADE_WARNING: UseWaitCursor の設定は、新しい動作を生成します。
		Me.UseWaitCursor = False
	End Sub

	Private Sub frmMain_DragOver(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
		' Copy is offered only when FileNameW is among the formats, including convertible ones.
		' Otherwise Effect keeps its initial value and the drop is refused.
		Dim sFormats() As String = eventArgs.Data.GetFormats(True)
		For i As Integer = 0 To UBound(sFormats)
			If sFormats(i) = "FileNameW" Then eventArgs.Effect = DragDropEffects.Copy : Exit Sub
		Next i
	End Sub

	Private Sub frmMain_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Before loading finishes, the form closes without prompting or saving anything. A
		' minimized window is restored first so the bounds saved later come from a normal window.
		If Not pubFormLoaded Then Exit Sub
        'UPGRADE_WARNING: Form プロパティ frmMain.WindowState の既定プロパティを解決できませんでした。詳細についてはクリックしてください。
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
		Dim i As Integer
		' While a save is in progress the close is cancelled. bCloseAfterSaving records that a
		' close was requested.
		If bFileSaving Then
			bCloseAfterSaving = True
			eventArgs.Cancel = True
			Exit Sub
		End If
        ' From here on, any failing step, such as a registry write, file delete or form close, is
        ' skipped and the rest of shutdown still runs.
        On Error Resume Next
        Dim sMsg As String = ""
        Dim pKey, pKey2, pKey3 As String
        pKey = "Position"
        pKey2 = "Setting"
        pKey3 = "Template"

        Dim bMfAnyData As Boolean = False
        ' The save prompt needs three things: at least one page in 0..MfPageMax holding objects,
        ' bEditFlag set, and bFileOpening2 clear.
        For i = 0 To MfPageMax
            If MfCollection(i).Count > 0 Then bMfAnyData = True : Exit For
        Next
        If bEditFlag And bMfAnyData And Not bFileOpening2 Then
			If Len(pubCommonFileName) > 0 Then sMsg = pubCommonFileName & "<BR 2>"
			sMsg = sMsg & "変更を保存しますか。"
            frmMsgBox.Alpha(False)
            Dim ans As MsgBoxResult
			'UPGRADE_WARNING: 既定のプロパティを解決できませんでした。 詳細についてはクリックしてください。
			'UPGRADE_WARNING: カスタム ResourceManager メンバーを解決できませんでした。
			ans = GMsgBox(sMsg, MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_DISK, 0)
            frmMsgBox.Alpha(True)
            Select Case ans
				Case MsgBoxResult.Yes
					' Yes saves under the current name through the Save menu. If bEditFlag
					' survives the save, closing is cancelled just as with Cancel. No falls
					' through and closes without saving.
					pSaveName = pubCommonFileName
					MenuSave.Enabled = True : MenuSave.PerformClick()
                    If bEditFlag Then bFormUnloading = False : eventArgs.Cancel = True : Exit Sub
                Case MsgBoxResult.Cancel
                    bFormUnloading = False : eventArgs.Cancel = True : Exit Sub
            End Select
		End If
		' Teardown order: DDE is shut down and help is closed. The timer is stopped and DoEvents
		' lets pending messages run before the cached window handles are zeroed.
		Call DdeQuit()
		bFormUnloading = True
		Call CloseHelp()
        System.Windows.Forms.Application.DoEvents()
        Call UninitializeHelp()
		'UPGRADE_WARNING: UseWaitCursor の設定は、新しい動作を生成します。
		Me.UseWaitCursor = True
        Call StatusBarHelp("終了処理中...")
        Timer1.Enabled = False : System.Windows.Forms.Application.DoEvents()
		picCanvasHwnd = 0 : picHomeHwnd = 0 : picThumbnailHwnd = 0
        'UPGRADE_WARNING: Form プロパティ frmMain.WindowState の既定プロパティを解決できませんでした。詳細についてはクリックしてください。
        If Me.WindowState = FormWindowState.Normal Then Call SaveSetting("メタファイル コンポーザ", pKey, "Left", CStr(Me.Left * pubTwipX)) : Call SaveSetting("メタファイル コンポーザ", pKey, "Top", CStr(Me.Top * pubTwipY)) : Call SaveSetting("メタファイル コンポーザ", pKey, "Width", CStr(Me.Width * pubTwipX)) : Call SaveSetting("メタファイル コンポーザ", pKey, "Height", CStr(Me.Height * pubTwipY))
        ' Window bounds were written just above, scaled by pubTwipX and pubTwipY, only when the
        ' window is Normal. A maximized window leaves the earlier Position values unchanged.
        ' Options go under the Setting section as CStr text, so Booleans are stored as "True" or
        ' "False".
        Call SaveSetting("メタファイル コンポーザ", pKey2, "GridSize", CStr(nGridSize))
		' The grid state is stored two ways: nGridShow = 2 writes GridShow "True" and GridShow2
		' "2".
		Call SaveSetting("メタファイル コンポーザ", pKey2, "GridShow", CStr(nGridShow <> 0))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "GridShow2", CStr(nGridShow))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "bGridAlign", CStr(bGridAlign))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "GridColor", CStr(nGridColor))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "OffMarker", CStr(bOffMarker))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "CanvasW", CStr(CanvasWidth))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "CanvasH", CStr(CanvasHeight))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "Confirm", CStr(bBindConfirm))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "NoUpdatePos", CStr(bNoUpdatePos))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "ShowVector", CStr(pubShowVector))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "DelConfirm", CStr(DelConfirm))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "MoveStep", CStr(MoveStep))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "MousePoint", CStr(bMouseCoordinates))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "nDeformMode", CStr(nDeformMode))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "GuideShow", CStr(pubGuideShow))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "GuideColor", CStr(pubGuideColor))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "SWLine", CStr(pubSWDottedLine))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "SWFill", CStr(pubSWFillStyle))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "pubOutEMF", CStr(pubOutEMF))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "OFPage", CStr(bOpenFirstPage))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "nAlignMode", CStr(nAlignMode))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ArrowLength", CStr(pArrowLength))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ArrowAngle", CStr(pArrowAngle))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ArrowLineWidth", CStr(pArrowLineWidth))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "DisplayPointer", CStr(pubPointer))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "PanelFit", CStr(pubPanelFit))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "ScaleDPI", CStr(pubScaleDPI))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "WorkDir", pubWorkDir)
		Call SaveSetting("メタファイル コンポーザ", pKey2, "CoordFmtStr", CoordFmtStr)
		Call SaveSetting("メタファイル コンポーザ", pKey2, "WhiteHandle", CStr(bWhiteHandle))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ActiveName", CStr(bShowActiveName))
		' The name font size is stored in points, and the home background as an OLE colour
		' integer.
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ActiveNameSize", CStr(picName.Font.SizeInPoints))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "HomeBKColor", CStr(ColorTranslator.ToOle(picHome.BackColor)))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "UndoLevel", CStr(pubUndoLevel))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "DialogAlpha", CStr(pubDialogAlpha))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "MemoryControl", CStr(pubMemoryControl))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "Thumbnail", CStr(nShowThumbnail))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ColsThumbnail", CStr(nColsThumbnail))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "AutoSyncThumbnail", CStr(bAutoSyncThumbnail))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ShowFineThumbnail", CStr(bShowFineThumbnail))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "PreviewPicture", CStr(pubPreviewPicture))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "LastOpenDir", LastOpenDir)
        Call SaveSetting("メタファイル コンポーザ", pKey2, "SetFontWidth", CStr(bSetFontWidth))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "NumpadGuide", CStr(bNumpadGuide))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "StatusYellow", CStr(bStatusYellow))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "NoScaleDPI", CStr(bNoScaleDPI))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "TrpIfFilled", CStr(pubTransparentIfFilled))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "KeepFraction", CStr(bKeepFraction))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "GradientFill", CStr(pubUseGradientFillApi))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "CtrlLock", CStr(bCtrlLock))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "PlaceAlign", CStr(bPlaceAlign))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "FontCalc", CStr(pubFontCalcRotation))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "BitmapOverride", CStr(pubBmHeightOverride))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "XSheetNarrow", CStr(pubXSheetNarrow))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "TriangleMarker", CStr(pubTriangleMarker))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "SaveBitmapGDIP", CStr(pubSaveBitmapGDIP))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "CheckGraphAxis", CStr(pubCheckGraphAxis))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "OpenF8On", CStr(bOpenF8On))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "ClipCell", CStr(pubClipCell))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "Num2Func", CStr(bNum2FuncKey))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "CellsHilight", CStr(pubCellsHilight))
        Call SaveSetting("メタファイル コンポーザ", pKey2, "LinkedCellsHilight", CStr(pubLinkedCellsHilight))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "FillCommand", CStr(pubFillCommand))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "FormatSingle", CStr(pubTableFormatSingle))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ReturnInvalid", CStr(pubReturnInvalid))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "LinReg", CStr(pubSepEquParam))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "ZoomGrid", CStr(bZoomGrid))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "DelThousands", CStr(pubDelThousands))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "VStrips", CStr(pubVStrips))
		' The user dictionary path goes under its own SpellCheck section, not Setting.
		Call SaveSetting("メタファイル コンポーザ", "SpellCheck", "UserDic", pubSpellCheckDic)
		Call SaveSetting("メタファイル コンポーザ", pKey2, "SkipParentheses", CStr(MenuRead_5.Checked))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "SkipBrackets", CStr(MenuRead_6.Checked))
		' This value is written only when pubRegistered is True. Otherwise any stored value is
		' left as it is.
		If pubRegistered = True Then Call SaveSetting("メタファイル コンポーザ", pKey2, "Register", CStr(1375))
		Call SaveSetting("メタファイル コンポーザ", pKey2, "Count", CStr(pubCount))
		Call SaveCustColors()
		' The drawing template's line, fill, background and font defaults go under the Template
		' section.
		With MfTemplate
			Call SaveSetting("メタファイル コンポーザ", pKey3, "LineColor", CStr(.LineColor))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "LineWidth", CStr(.LineWidth))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "LinePitch", CStr(.LinePitch))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "BackMode", CStr(.BkMode))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "BackColor", CStr(.BkColor))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "FillColor", CStr(.FillColor))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "FillStyle", CStr(.FillStyle))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "FillPitch", CStr(.FillPitch))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "FillWidth", CStr(.FillWidth))
			Call SaveSetting("メタファイル コンポーザ", pKey3, "FontName", .FontName)
			Call SaveSetting("メタファイル コンポーザ", pKey3, "CharSet", CStr(.FontCharSet))
        End With
        Dim nUBound As Integer
        ' nUBound becomes the highest index from 1 to 5 whose menu Tag is non-empty, and 0 if none
        ' is. Entries 1..nUBound are written in order, so an empty Tag below the last filled one
        ' is stored as an empty string.
        For i = 1 To 5
            If Len(mnuRecentMfxList(i).Tag) > 0 Then nUBound = i
        Next i
        Call SaveSetting("メタファイル コンポーザ", "File", "UBound", CStr(nUBound))
        For i = 1 To nUBound
            Call SaveSetting("メタファイル コンポーザ", "File", CStr(i), mnuRecentMfxList(i).Tag)
        Next i

        ' Undo slots 0..SM_CYVSCROLL, the clip collection and every page are set to Nothing, with
        ' DoEvents between groups.
        pubCommonFileName = ""
		For i = 0 To SM_CYVSCROLL
			UndoCollection(i) = Nothing
		Next i
		System.Windows.Forms.Application.DoEvents()
		ClipCollection = Nothing
		System.Windows.Forms.Application.DoEvents()
		For i = 0 To MfPageMax
			MfCollection(i) = Nothing
		Next i
		System.Windows.Forms.Application.DoEvents()
        Call pubBitmap1x1.Dispose()
        Dim frm As Form
        ' The system clipboard is cleared only if it holds this form's DDE link (LinkInfo), so
        ' content from other programs is kept.
        If DdeModule.ClipboardGetLink(Me) = LinkInfo Then Call System.Windows.Forms.Clipboard.Clear()
        ' Each temporary file is deleted only if it exists.
        If System.IO.File.Exists(MF_TEMPX) Then System.IO.File.Delete(MF_TEMPX)
        If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
        If System.IO.File.Exists(MF_TEMPB) Then System.IO.File.Delete(MF_TEMPB)
        ' Every other open form is closed, with DoEvents after each one.
        For Each frm In System.Windows.Forms.Application.OpenForms
            If Not frm Is Me Then frm.Close() : System.Windows.Forms.Application.DoEvents()
        Next frm
        ' A non-zero canvas bitmap handle is released with DeleteObject and then cleared.
        If hbmCanvas Then DeleteObject(hbmCanvas) : hbmCanvas = Nothing
        'UPGRADE_WARNING: UseWaitCursor の設定は、新しい動作を生成します。
        Me.UseWaitCursor = False
    End Sub

    Private Sub SelectCurrentActive()
        ' The selection ends up holding only MfActive, and only when NoParent is True. With no
        ' active object, or one that has a parent, the selection stays empty.
        ClearSelection()
        If MfActive IsNot Nothing Then
            If MfActive.NoParent Then
                MfActive.Selected = True
            End If
        End If
    End Sub
End Class
