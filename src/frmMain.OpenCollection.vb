' Loads a saved document from a text file with a matching binary picture file, either replacing
' the open document or appending its pages after the current ones. OpenCollection first resets the
' shared page, header, clipboard-picture and timekeeper state unless appending. It then reads the
' text file token by token, where each keyword is followed by its values, filling the pages in
' MfCollection. After that it reads every picture record into MfPicCollection. Finally it
' recomputes object geometry, rebuilds thumbnails and sets the view; the Finally block closes the
' files and clears the loading flags on every exit path.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	' The timekeeper's defaults for a new document or one opened without that section.
	Private Sub ResetTimeKeeper()
		' Called before parsing only when not appending, so a file without a BEGIN TIMEKEEPER
		' block keeps these values, and a file with one overwrites any subset of them.
		pubTimeKeeper = 0
		pubTimeKeeperStr = "■"
		pubTimeKeeperPos = 0
		pubTimeKeeperDir = 0
		pubTimeKeeperBkColor = &HC0C0C0
		pubTimeKeeperStrCol1 = &HE0E0E0
		pubTimeKeeperStrCol2 = &HC00000
		pubTimeKeeperStrCol3 = &HFF
	End Sub

	''' <summary>
	''' bAppend keeps the current pages and numbers the loaded ones from MfPageMax + 1;
	''' bInstanceChecked skips the CheckInstance prompt when the caller has already handled it. The
	''' file name comes from pubCommonFileName.
	''' </summary>
	Private Sub OpenCollection(Optional ByVal bAppend As Boolean = False, Optional ByVal bInstanceChecked As Boolean = False)

        Dim lTickCount As Integer '***0811
        lTickCount = GetTickCount() '***0811

		Dim MfObj As MfMake

		If bInstanceChecked = False Then
			' Result 1 continues only if the current document has content (more than one page, or
			' objects on the current page); with an empty document the form closes instead. Result
			' 2 abandons the open, and result 3 continues with bPreventOverwrite set.
			Select Case CheckInstance()
				Case 1
					If MfPageMax <> 0 OrElse MfCollection(MfPage).Count() <> 0 Then GoTo ContinueOpen
					Close()
					Exit Sub
				Case 2
					Exit Sub
				Case 3
					bPreventOverwrite = True
			End Select
		End If
		
ContinueOpen: 
		
		Dim i, j As Integer
		Dim ReturnVal As String
		Dim HeaderVal, Cmt As HeaderFooter
		Dim HeadFotIns As New HeaderFooter
		Dim a As Integer
		
		Dim FileNo As Integer
		Dim PicOpen As Integer
		Dim bPDat As Boolean
		Dim PageMax As Integer
		Dim PageBase As Integer
		Dim nPage As Integer
		Dim BaseX, BaseY, FlipMode As Integer
		Dim bPrintable As Boolean
		Dim PageName As String
		Dim Dependent, Independent, Child As Integer
		Dim PictureBackColor As Integer
		Dim ImgFile As String
		Dim TextFile As String
		Dim dt1, dt2 As Date
		Dim PrevCanvasWidth, PrevCanvasHeight As Integer
		Dim TmpCanvasWidth, TmpCanvasHeight As Integer
		Dim nCanvasSize As Integer
		Dim bOpenHeader As Boolean
		Dim AppVersion As String
		Dim sHeadLines As String
		Dim iLineNum As Integer
		Dim TmpStr As Object
		Dim nPageStart As Integer
		Dim m As MfMake
		Dim mParent As MfMake
		Dim f As frmPrint
		Dim frm As MfPageObj
		Dim picTmp As MfPicture
		Dim nNumber As Integer
		Dim iWidth, iHeight As Integer
		
		Try
			WaitCursor(True)
			
			' Undo history is cleared up front because the page collections it refers to are about
			' to be replaced or extended.
			ClearUndoBuffer(False)
			
			PictureBackColor = &HFFFFFF
			Call SetMfActive(Nothing, False)
			
			If bAppend = True Then
				' Example: with pages 0 to 3 open, PageBase is 4, so file page 2 lands in slot 6.
				PageBase = MfPageMax + 1
				MfPage = MfPageMax + 1
			Else
				' Kept so that declining the missing-picture-file prompt can put the old canvas
				' size back, after CANVASWIDTH/CANVASHEIGHT have already overwritten it.
				PrevCanvasWidth = CanvasWidth
				PrevCanvasHeight = CanvasHeight
				
				' All 502 page slots are rebuilt, and old objects are terminated before each slot
				' gets a new empty page.
				For i = 0 To 501
					If Not MfCollection(i) Is Nothing Then MfCollection(i).TerminateObjects()
					MfCollection(i) = New MfPageObj
				Next 
				
				If nShowThumbnail > 0 Then
					ReDim bmpThumbnail(0)
				End If
				
				For i = 1 To UBound(PrtHeader)
					PrtHeader(i) = New HeaderFooter
					MenuHeaderFooters(i).Text = ""
					MenuHeaderFooters(i).Visible = False
				Next 
				
				' Clipboard objects can refer to pictures by name in MfPicCollection, so replacing
				' that collection is only offered when such a reference exists. Answering No keeps
				' the collection, and pictures from the new file are added beside the old ones.
				For Each m In ClipCollection
					If Len(m.PictureName) > 0 Then
						bPDat = True
						Exit For
					End If
				Next m
				
				If bPDat = True Then
					If GMsgBox("メモリ上にコピーされているピクチャーを破棄しますか。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
						MfPicCollection = New Collection
						For Each m In ClipCollection
							If Len(m.PictureName) > 0 Then
								m.PictureName = vbNullString
								m.Caption = "ピクチャー破棄"
							End If
						Next 
					End If
				Else
					MfPicCollection = New Collection
				End If
				
				ResetTimeKeeper()
				MfPage = 0
			End If
			
			' Opening the picture file by mistake is redirected to its sibling text file, e.g.
			' "a.mfd" becomes "a.mfx" when that exists.
			If LCase(Microsoft.VisualBasic.Right(pubCommonFileName, 4)) = ".mfd" Then
				ImgFile = Microsoft.VisualBasic.Left(pubCommonFileName, Len(pubCommonFileName) - 3) & "mfx"
				If File.Exists(ImgFile) Then pubCommonFileName = ImgFile
			End If
			
			If LCase(Microsoft.VisualBasic.Right(pubCommonFileName, 4)) <> ".mfx" Then
				Me.Show()
				If GMsgBox(pubCommonFileName & "<BR 2>拡張子がmfxでないファイルを正常に開ける可能性はありません。" & "<BR 2>読み込みを続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
					WaitCursor(False)
					Exit Sub
				Else 
					Call SetForegroundWindow(Me.Handle.ToInt32())
				End If
			End If
			
			' Left drops the three-letter extension but keeps the dot, giving the companion
			' picture-file path.
			ImgFile = Microsoft.VisualBasic.Left(pubCommonFileName, Len(pubCommonFileName) - 3) & "mfd"
			If File.Exists(ImgFile) = True AndAlso Len(sOpeningFile) = 0 Then
				dt1 = FileDateTime(pubCommonFileName)
				dt2 = FileDateTime(ImgFile)
				' Warns when the two files' timestamps differ by more than 10 minutes in either
				' direction; the check is skipped when sOpeningFile is set.
				If System.Math.Abs(DateDiff(DateInterval.Minute, dt1, dt2)) > 10 Then
					Me.Show()
					If GMsgBox(pubCommonFileName & ", " & dt1 & "<BR>" & ImgFile & ", " & dt2 & "<BR 2>" & "これらのファイルの作成時刻に10分以上の差があります。" & "<BR>mfxファイルを移動したときは、移動元にmfdファイルがないか確認して一緒に移動してください。" & "<BR 2>このままファイルを開いて保存すると、mfxファイルとmfdファイルの整合性が失われる心配があります。" & "<BR>mfxファイルを移動していないならば、この警告は無視して大丈夫です。" & "<BR 2>読み込みを続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
						WaitCursor(False)
						Exit Sub
					Else 
						Call SetForegroundWindow(Me.Handle.ToInt32())
					End If
				End If
			End If
			
			' Set only for the duration of loading; the Finally block restores it to 0.
			StdPictureCreator.LoadPicErrorMode = 2
			
			FileNo = FreeFile()
			' The save writes Shift-JIS, but Mono's FileOpen reads text as UTF-8 only, so the text
			' is read from a UTF-8 copy, which the Finally block deletes.
			TextFile = Path.GetTempFileName()
			File.WriteAllText(TextFile, File.ReadAllText(pubCommonFileName, EncodingShiftJIS()))
			FileOpen(FileNo, TextFile, OpenMode.Input, OpenAccess.Read)
			If File.Exists(ImgFile) = True Then
				PicOpen = FreeFile()
				' PicOpen stays 0 when there is no picture file, and that 0 is what LoadObject
				' calls receive.
				FileOpen(PicOpen, ImgFile, OpenMode.Binary, OpenAccess.Read)
			End If
			
			' Both flags are cleared in Finally; bFileOpening is also cleared earlier, before the
			' final redraw.
			bFileOpening = True
			bFileOpening2 = True
			Do While Not EOF(FileNo) = True
				
				If bFormUnloading = True Then
					Exit Do
				End If
				
				' Each Input reads one comma- or line-delimited token; keyword cases below consume
				' their own values with further Input calls, so iLineNum counts only
				' keyword-position tokens.
				Input(FileNo, ReturnVal)
				iLineNum = iLineNum + 1
				
				If Len(sOpeningFile) = 0 Then
					If bOpenHeader = False Then
						' The version number is read from character 22 onward and compared
						' numerically with major.minor. For example, a file marked 3.5 opened by
						' 3.4 triggers the warning, but loading still continues.
						If Microsoft.VisualBasic.Left(ReturnVal, SM_CXHSCROLL) = "METAFILE COMPOSER VER" Then
							bOpenHeader = True
							AppVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
							If Val(Mid(ReturnVal, 22)) > Val(AppVersion) Then
								Me.Cursor = System.Windows.Forms.Cursors.Default
								Call GMsgBox("メタファイルコンポーザのバージョン:<ltext 30>" & AppVersion & "<BR>開こうとするファイルのバージョン:<ltext 30>" & Trim(Mid(ReturnVal, 22)) & "<BR+2>" & "このファイルは正常に開けない可能性があります。", MsgBoxStyle.Exclamation)
								
								WaitCursor(False)
							End If
						End If
					End If
				End If
				
				' A valid file has its header, CANVASWIDTH and CANVASHEIGHT as the first three
				' tokens. If both size keys have not been seen by the fourth token, the file is
				' rejected, and its first five lines are shown, each cut to 30 characters plus "
				' ...".
				If iLineNum = 4 Then
					If nCanvasSize < 2 Then
						FileClose(FileNo)
						If PicOpen Then
							FileClose(PicOpen)
						End If
						FileNo = FreeFile()
						FileOpen(FileNo, TextFile, OpenMode.Input, OpenAccess.Read)
						
						For i = 1 To 5
							If EOF(FileNo) = True Then Exit For
							ReturnVal = LineInput(FileNo)
							If Len(ReturnVal) > 30 Then ReturnVal = Microsoft.VisualBasic.Left(ReturnVal, 30) & " ..."
							sHeadLines = sHeadLines & ReturnVal & "<BR>"
						Next 
						If EOF(FileNo) = True Then sHeadLines = sHeadLines & "[EOF]<BR>"
						
						FileClose(FileNo)
						
						Call GMsgBox(pubCommonFileName & "<BR 2>" & "（このファイルの先頭5行）<BR>" & sHeadLines & "<BR 2>" & "このmfxファイルは壊れているか、" & "メタファイルコンポーザのファイルではありません。", MsgBoxStyle.OkOnly)
						WaitCursor(False)
						
						' Reset closes every file opened with FileOpen, including the picture
						' file. The user is then returned either to the caller, with sOpeningFile
						' cleared, or to a new document.
						Reset()
						If Len(sOpeningFile) > 0 Then
							sOpeningFile = ""
							Exit Sub
						Else 
							MenuNew.PerformClick()
							Exit Sub
						End If
					End If
				End If
				
				Select Case ReturnVal
					
					'================================================================================
					'   キャンバスのサイズ読み込み
					'================================================================================
					
					Case "CANVASWIDTH"
						' When appending, the file's canvas size is only kept for comparison at
						' the end, so the open document's size is untouched.
						If bAppend Then
							Input(FileNo, TmpCanvasWidth)
						Else 
							Input(FileNo, CanvasWidth)
						End If
						nCanvasSize = nCanvasSize + 1
						
					Case "CANVASHEIGHT"
						If bAppend Then
							Input(FileNo, TmpCanvasHeight)
						Else 
							Input(FileNo, CanvasHeight)
						End If
						nCanvasSize = nCanvasSize + 1
						
						'================================================================================
						'   ドキュメント ヘッダー、フッター、作成者情報読み込み
						'================================================================================
						
					Case "HASMFDFILE"
						Input(FileNo, ReturnVal)
						' A value of "1" means the document expects a picture file. Declining to
						' continue restores the previous canvas size, if there was one, and starts
						' a new document.
						If (ReturnVal = "1") And (PicOpen = 0) Then
							If GMsgBox(pubCommonFileName & "<BR 2>" & "このファイルに対応するmfdファイルがありません。" & "<BR>mfxファイルを移動したときは、移動元にmfdファイルがないか確認して一緒に移動してください。" & "<BR 2>このままファイルを開いて保存すると、mfxファイルとmfdファイルの整合性が失われる心配があります。" & "<BR 2>読み込みを続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
								If PrevCanvasWidth > 0 Then
									CanvasWidth = PrevCanvasWidth
									CanvasHeight = PrevCanvasHeight
								End If
								WaitCursor(False)
								Reset()
								MenuNew.PerformClick()
								Exit Sub
							End If
						End If
						
					Case "PRINTHEADER"
						Input(FileNo, ReturnVal)
						If bAppend = True Then
							' Appended files contribute no headers, but the header's object must
							' still be parsed so the token stream stays aligned; the result is
							' discarded.
							HeaderVal = HeadFotIns
							If ReturnVal <> "ALIGNMENT" Then
								If ReturnVal = "BEGIN OBJECT" Then
									HeaderVal.m = New MfMake
									Call HeaderVal.m.LoadObject(FileNo, PicOpen)
								End If
							Else 
								Input(FileNo, HeaderVal.HAlign)
								Input(FileNo, HeaderVal.HLength)
								Input(FileNo, HeaderVal.VAlign)
								Input(FileNo, HeaderVal.VLength)
								HeaderVal.m = New MfMake
								Call HeaderVal.m.LoadObject(FileNo, PicOpen)
							End If
							HeaderVal = Nothing
						Else 
							' Uses the first menu slot whose text is empty; earlier PRINTHEADER
							' entries in the same file filled the slots before it.
							For i = 1 To SM_CYVSCROLL
								If Len(MenuHeaderFooters(i).Text) = 0 Then Exit For
							Next 
							
							Cmt = PrtHeader(i)
							Cmt.m = New MfMake
							' The token after PRINTHEADER is either "ALIGNMENT" followed by four
							' layout values and an object, "BEGIN OBJECT" followed by an object,
							' or plain text. Plain text becomes the caption of a 100 by 100 square
							' with fixed bold italic font settings.
							If ReturnVal <> "ALIGNMENT" Then
								If ReturnVal = "BEGIN OBJECT" Then
									With Cmt.m
										Call .LoadObject(FileNo, PicOpen)
										Call .CalcPoints(False)
										.TextAlign = TA_MIDDLECENTER
									End With
								Else 
									With Cmt.m
										.Caption = ReturnVal
										Call .AddData(0, 0)
										Call .AddData(100, 0)
										Call .AddData(100, 100)
										Call .AddData(0, 100)
										.FontName = "Times New Roman"
										.FontSize = 12
										.FontBold = True
										.FontItalic = True
										.FigType = FigTypeConstants.FIG_FUNDAMENTAL
										.TextAlign = TA_MIDDLECENTER
										Call .CalcPoints(False)
									End With
								End If
							Else 
								Input(FileNo, Cmt.HAlign)
								Input(FileNo, Cmt.HLength)
								Input(FileNo, Cmt.VAlign)
								Input(FileNo, Cmt.VLength)
								With Cmt.m
									Call .LoadObject(FileNo, PicOpen)
									Call .CalcPoints(False)
									.TextAlign = TA_MIDDLECENTER
								End With
							End If
							ReturnVal = Cmt.m.Caption
							' Only captions longer than 32 characters are shortened, to 30 plus
							' "...", so a 40-character caption shows as 33 characters.
							If Len(ReturnVal) > 32 Then
								ReturnVal = Microsoft.VisualBasic.Left(ReturnVal, 30) & "..."
							End If
							MenuHeaderFooters(i).Text = ReturnVal
							MenuHeaderFooters(i).Visible = True
							Cmt = Nothing
						End If
						
						'================================================================================
						'   プリントセットアップパラメータ読み込み（前フォーマット版から有効）
						'================================================================================
					Case "BEGIN PRINT"
						' In append mode the block is not consumed here; its entries are then read
						' one token at a time by the outer loop, where unmatched keywords fall to
						' Case Else.
						If bAppend = True Then
							Exit Select
						End If
						' Each print setting is stored in its global and mirrored into the print
						' dialog's controls, so the dialog opens showing the file's values.
						f = frmPrint
						Do 
							Input(FileNo, ReturnVal)
							Select Case ReturnVal
								Case "PRINTMARGIN"
									Input(FileNo, prt_LeftMargin)
									f.txtLeftMargin.Text = prt_LeftMargin
									Input(FileNo, prt_TopMargin)
									f.txtTopMargin.Text = prt_TopMargin
									Input(FileNo, prt_RightMargin)
									f.txtRightMargin.Text = prt_RightMargin
									Input(FileNo, prt_BottomMargin)
									f.txtBottomMargin.Text = prt_BottomMargin
								Case "PRINTMARGINEX"
									Input(FileNo, prt_HorzMargin)
									f.txtHorzMargin.Text = prt_HorzMargin
									Input(FileNo, prt_VertMargin)
									f.txtVertMargin.Text = prt_VertMargin
								Case "PRINTEQMARGIN"
									Input(FileNo, TmpStr)
									' Read as an Object and converted with Val, and any positive
									' value ticks the equal-margin box.
									prt_EqMargin = CInt2(Val(TmpStr))
									f.chkEqMargin.Checked = prt_EqMargin > 0
								Case "PRINTWIDTH"
									Input(FileNo, prt_Width)
									f.txtWidth.Text = prt_Width
								Case "PRINTAUTOWIDTH"
									Input(FileNo, prt_AutoWidth)
									f.optWidth_0.Checked = prt_AutoWidth
									f.optWidth_1.Checked = Not prt_AutoWidth
								Case "PRINTHEIGHT"
									Input(FileNo, prt_Height)
									f.txtHeight.Text = prt_Height
								Case "PRINTAUTOHEIGHT"
									Input(FileNo, prt_AutoHeight)
									f.optHeight_0.Checked = prt_AutoHeight
									f.optHeight_1.Checked = Not prt_AutoHeight
								Case "PRINTHALIGN"
									Input(FileNo, prt_HAlign)
									f.cmbHAlign.SelectedIndex = prt_HAlign
								Case "PRINTVALIGN"
									Input(FileNo, prt_VAlign)
									f.cmbVAlign.SelectedIndex = prt_VAlign
								Case "PRINTDIVISION"
									Input(FileNo, prt_Division)
									' An index beyond the combo's items leaves its selection
									' unchanged while the global still holds the file's value.
									If prt_Division < f.cmbDivision.Items.Count Then f.cmbDivision.SelectedIndex = prt_Division
								Case "PRINTFRAME"
									Input(FileNo, prt_DrawFrame)
								Case "PRINTFRAMESTYLE"
									Input(FileNo, prt_FrameStyle)
								Case "PRINTFRAMEWIDTH"
									Input(FileNo, prt_FrameWidth)
								Case "PRINTFRAMEPITCH"
									Input(FileNo, prt_FramePitch)
								Case "PRINTFRAMECOLOR"
									Input(FileNo, prt_FrameColor)
								Case "END PRINT"
									Exit Do
							End Select
						Loop 
						f = Nothing
						
						'================================================================================
						'   タイムキーパー文字列、表示位置、表示方向
						'================================================================================
						
					Case "BEGIN TIMEKEEPER"
						If bAppend = True Then
							Exit Select
						End If
						Do 
							Input(FileNo, ReturnVal)
							Select Case ReturnVal
								Case "TIMEKEEPER"
									' Entries may appear in any order and any may be absent;
									' missing ones keep their values from ResetTimeKeeper.
									Input(FileNo, pubTimeKeeper)
								Case "TIMEKEEPERPOS"
									Input(FileNo, pubTimeKeeperPos)
								Case "TIMEKEEPERDIR"
									Input(FileNo, pubTimeKeeperDir)
								Case "TIMEKEEPERSTR"
									Input(FileNo, pubTimeKeeperStr)
								Case "TIMEKEEPERCOLORS"
									Input(FileNo, pubTimeKeeperBkColor)
									Input(FileNo, pubTimeKeeperStrCol1)
									Input(FileNo, pubTimeKeeperStrCol2)
									Input(FileNo, pubTimeKeeperStrCol3)
								Case "END TIMEKEEPER"
									Exit Do
							End Select
						Loop 
						
					Case "LASTEDITPAGE"
						If bAppend = True Then
							Exit Select
						End If
						' Remembered and applied at the end as the page to show, unless
						' bOpenFirstPage is set.
						Input(FileNo, nPageStart)
						
					Case "GRIDSIZE"
						If bAppend = True Then
							Exit Select
						End If
						Input(FileNo, nGridSize)
						
					' PAGE sets MfPage, so every following page property and object applies to
					' that page until the next PAGE token.
					Case "PAGE"
						If bAppend = True Then
							Input(FileNo, nPage)
							' Pages 500 and above are refused; Exit Do stops parsing here but
							' still goes on to load pictures and finish the open.
							If PageBase + nPage >= 500 Then
								Call GMsgBox("これ以上はページを読み込めません。", MsgBoxStyle.Exclamation)
								Exit Do
							End If
							MfPage = PageBase + nPage
						Else 
							Input(FileNo, nPage)
							If nPage >= 500 Then
								Call GMsgBox("これ以上はページを読み込めません。", MsgBoxStyle.Exclamation)
								Exit Do
							End If
							MfPage = nPage
						End If
						
						Call StatusBarHelp(sOpeningFile & String.Format("読み込み中... {0}ページ", MfPage + 1))
						System.Windows.Forms.Application.DoEvents()
						
					Case "BACKGROUNDCOLOR"
						Input(FileNo, PictureBackColor)
						MfCollection(MfPage).BackColor = PictureBackColor
					Case "BACKGROUNDCOLOR2"
						' BaseX and BaseY are used only as scratch integers for these two page
						' properties.
						Input(FileNo, BaseX)
						MfCollection(MfPage).BackColor2 = BaseX
					Case "GRADATION"
						Input(FileNo, BaseY)
						MfCollection(MfPage).Gradation = BaseY
					Case "FLIPMODE"        'フリップモード（左右反転、上下反転、そのまま）を読み込む
						Input(FileNo, FlipMode)
						MfCollection(MfPage).FlipMode = FlipMode
						
					Case "PAGEPRINTABLE"
						Input(FileNo, bPrintable)
						MfCollection(MfPage).Printable = bPrintable
						
					Case "PAGEMASTER"
						Input(FileNo, bPrintable)
						MfCollection(MfPage).Master = bPrintable
						
					Case "PAGESKIPMASTER"
						Input(FileNo, bPrintable)
						MfCollection(MfPage).SkipMaster = bPrintable
						
					Case "PAGENAME"
						Input(FileNo, PageName)
						MfCollection(MfPage).PageName = PageName
						
						'================================================================================
						'   イメージオブジェクト
						'================================================================================
						
					Case "BEGIN OBJECT"
						MfObj = New MfMake
						' The object reads its own fields from the text stream and any image data
						' through PicOpen. RELATION and GROUP later address objects by their
						' 1-based position on the current page.
						Call MfObj.LoadObject(FileNo, PicOpen)
						Call AddMfItem(MfObj)
						
						'================================================================================
						'   依存関係設定
						'================================================================================
						
					Case "RELATION"
						' Each object reads a pair of indices, previous then next, where 0 or
						' out-of-range means none. The pair is always consumed, but a link is made
						' only when neither end is a caption or has a type at or above FIG_LINE.
						With MfCollection(MfPage)
							PageMax = .Count()
							For i = 1 To PageMax
								Input(FileNo, Independent)
								Input(FileNo, Dependent)
								Select Case .Item(i).FigType
									Case FigTypeConstants.FIG_CAPTION
									Case Is >= FigTypeConstants.FIG_LINE
									Case Else
										If Independent > 0 And Independent <= PageMax Then
											Select Case .Item(Independent).FigType
												Case FigTypeConstants.FIG_CAPTION
												Case Is >= FigTypeConstants.FIG_LINE
												Case Else
													.Item(i).MfPrev = .Item(Independent)
											End Select
										End If
										If Dependent > 0 And Dependent <= PageMax Then
											Select Case .Item(Dependent).FigType
												Case FigTypeConstants.FIG_CAPTION
												Case Is >= FigTypeConstants.FIG_LINE
												Case Else
													.Item(i).MfNext = .Item(Dependent)
											End Select
										End If
								End Select
							Next
						End With
						
						' A link survives only if the other end points back. For example, if item
						' 2 names 3 as next but item 3 names 1 as previous, item 2's MfNext is
						' cleared.
						For Each m In MfCollection(MfPage)
							If (m.HasNext) Then
								If Not (m.MfNext.MfPrev Is m) Then
									m.MfNext = Nothing
								End If
							End If
							If (m.HasPrev) Then
								If Not (m.MfPrev.MfNext Is m) Then
									m.MfPrev = Nothing
								End If
							End If
						Next m
						
						For Each m In MfCollection(MfPage)
							If (m.HasNext) Then
								If Not (m.MfNext.MfPrev Is m) Then
									m.MfNext = Nothing
								End If
							End If
							If (m.HasPrev) Then
								If Not (m.MfPrev.MfNext Is m) Then
									m.MfPrev = Nothing
								End If
							End If
						Next m
						
					Case "GROUP"
						frm = MfCollection(MfPage)
						' For each object the file gives a parent index and a child count,
						' followed by that many child indices.
						PageMax = frm.Count()
						For i = 1 To PageMax
							m = frm.Item(i)
							Input(FileNo, Independent)
							Input(FileNo, Dependent)
							If (Independent > 0 AndAlso Independent <= PageMax AndAlso Independent <> i) Then
								mParent = frm.Item(Independent)
								' A curve, line or data-source parent accepts only line-marker
								' objects as children; any other parent is assigned as long as it
								' is in range and is not the object itself.
								If (mParent.FigType = FigTypeConstants.FIG_CURVE OrElse mParent.FigType = FigTypeConstants.FIG_LINE OrElse mParent.FigType = FigTypeConstants.FIG_DATASOURCE) Then
									If (m.IsLineMarker) Then
										m.MfParent = mParent
									End If
								Else
									m.MfParent = mParent
								End If
							End If
							If Dependent > 0 Then
								' A curve, line or data-source object keeps a child only when
								' exactly one index is given and it points to a line marker.
								' Otherwise the indices are read and dropped so the stream stays
								' aligned.
								If m.FigType = FigTypeConstants.FIG_CURVE OrElse m.FigType = FigTypeConstants.FIG_LINE OrElse m.FigType = FigTypeConstants.FIG_DATASOURCE Then
									If Dependent = 1 Then
										Input(FileNo, Child)
										If Child > 0 AndAlso Child <= PageMax AndAlso Child <> i AndAlso Child <> Independent Then
											If (frm.Item(Child).IsLineMarker = True) Then m.Children.Add(frm.Item(Child))
										End If
									Else
										For j = 1 To Dependent
											Input(FileNo, Child)
										Next 
									End If
								Else
									For j = 1 To Dependent
										Input(FileNo, Child)
										' Children must be in range and be neither the object
										' itself nor its parent. For example, object 3 listing 5
										' and 3 gets only 5.
										If Child > 0 AndAlso Child <= PageMax AndAlso Child <> i AndAlso Child <> Independent Then
											m.Children.Add(frm.Item(Child))
										End If
									Next 
								End If
							End If
						Next 
						frm = Nothing
						'=================================================================================
						
					Case Else
				End Select
				
				' Esc is polled after every token; a confirmed cancel closes both files and
				' discards the partial load by starting a new document.
				If EscKeyDown() Then
					System.Windows.Forms.Application.DoEvents()
					If CancelOpening() = True Then
						FileClose(FileNo)
						FileNo = 0
						If PicOpen Then
							FileClose(PicOpen)
						End If
						PicOpen = 0
						Reset()
						WaitCursor(False)
						MenuNew.PerformClick()
						Exit Sub
					End If
				End If
			Loop 
			
			FileClose(FileNo)
			FileNo = 0
			
			'------------- 画像ファイルの読み込み

			a = 1
			If PicOpen Then
				Do While True
					
					' Status and unload checks run on pictures 1, 11, 21 and so on, to limit
					' repainting cost.
					If a Mod 10 = 1 Then
						StatusBarHelp(sOpeningFile & String.Format("ピクチャー読み込み中... {0}", (a)))
						System.Windows.Forms.Application.DoEvents()
						If bFormUnloading = True Then
							GoTo CloseFile
						End If
					End If
					
					picTmp = New MfPicture
					' Records are read until one fails to load or has an empty name. A name
					' already in the collection keeps its first picture, which preserves pictures
					' retained from the clipboard.
					If picTmp.LoadObject(PicOpen) Then
						If Len(picTmp.PictureName) > 0 Then
							If Not MfPicCollection.Contains(picTmp.PictureName) Then Call MfPicCollection.Add(picTmp, picTmp.PictureName)
						Else
							GoTo CloseFile
						End If
					Else
						GoTo CloseFile
					End If
					
					a = a + 1
					If EscKeyDown() Then
						System.Windows.Forms.Application.DoEvents()
						If CancelOpening() = True Then
							FileClose(PicOpen)
							PicOpen = 0
							Reset()
							WaitCursor(False)
							MenuNew.PerformClick()
							Exit Sub
						End If
					End If
				Loop 
			End If
			
CloseFile: 
			If PicOpen Then
				FileClose(PicOpen)
				PicOpen = 0
			End If
			
			' The last page referenced by a PAGE token becomes the page count, even if the file
			' listed a higher page earlier.
			MfPageMax = MfPage
			
			If bFormUnloading = True Then Exit Sub
			
			Call StatusBarHelp(sOpeningFile & "オブジェクト構成中...")
			' Geometry is recomputed only for the pages just loaded; PageBase is 0 when not
			' appending.
			For i = PageBase To MfPageMax
				If i Mod 10 = 0 Then
					System.Windows.Forms.Application.DoEvents()
					If bFormUnloading = True Then Exit For
				End If
				
				For Each m In MfCollection(i)
					Call m.CalcPoints(False)
				Next 
			Next 
			If bFormUnloading = True Then Exit Sub
			Call RefreshTables(1)
			
			bFileOpening = False
			If bAppend = True Then
				' The file's canvas size is compared with the current one; accepting resizes only
				' from PageBase, otherwise everything is simply redrawn.
				If (CanvasWidth <> TmpCanvasWidth) Or (CanvasHeight <> TmpCanvasHeight) Then
					If GMsgBox("現在のキャンバスのサイズ:<ltext 35>" & CanvasWidth & "×" & CanvasHeight & "<BR>" & "読み込んだファイルのキャンバスのサイズ:<ltext 35>" & TmpCanvasWidth & "×" & TmpCanvasHeight & "<BR 2>" & "キャンバスのサイズを読み込んだファイルに合わせて変更しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
						Call ReSizeCanvas(TmpCanvasWidth, TmpCanvasHeight, PageBase)
					Else
						Call Redraw(False)
					End If
				Else
					Call Redraw(False)
				End If
			End If
			
			If Len(sOpeningFile) = 0 Then
				
				If nShowThumbnail > 0 Then
					' サムネイルビューの作成
					Call GetTickCount()
					
					' Set while the array is rebuilt and cleared only on completion; an unload
					' exits before clearing it.
					bSkipShowThumbnail = True
					' Example: with nShowThumbnail 2 and a 800 by 600 canvas, thumbnails are 150
					' wide and 112.5 before CInt2 rounds the height.
					iWidth = 50 + 50 * nShowThumbnail
					iHeight = CInt2(iWidth * CanvasHeight / CanvasWidth)
					
					ReDim bmpThumbnail(MfPageMax)
					
					For nNumber = 0 To MfPageMax
						Call StatusBarHelp(String.Format("サムネイル作成中... {0}ページ", (nNumber + 1)))
						bmpThumbnail(nNumber) = MfCollection(nNumber).Thumbnail(iWidth, iHeight, bShowFineThumbnail)
						
						System.Windows.Forms.Application.DoEvents()
						If bFormUnloading = True Then Exit For
						
						If EscKeyDown() Then
							System.Windows.Forms.Application.DoEvents()
							If CancelOpening() = True Then
								WaitCursor(False)
								MenuNew.PerformClick()
								Exit Sub
							End If
						End If
					Next 
					If bFormUnloading = True Then Exit Sub
					bSkipShowThumbnail = False
					Call SetTScrollRange()
				End If
				
				If Not bAppend Then
					If bOpenFirstPage Then
						MfPage = 0
					Else
						MfPage = nPageStart
					End If
					
					frmPrint.FirstTime = False
					Me.Text = GetTitle((pubCommonFileName)) & " - " & My.Application.Info.Title
					
					' ファイルリストに追加
					Call AddFileList(pubCommonFileName)
					
					' Resizing to the canvas size just loaded applies it from page 0, and the 100%
					' zoom item is clicked to reset the view.
					Call ReSizeCanvas(CanvasWidth, CanvasHeight, 0)
					PopupMenuZoom_100.PerformClick()
				End If

				If nShowThumbnail > 0 Then
					Call ThumbnailFocus(MfPage)
				End If
				
			End If
		Finally
			' Handles closed earlier were set to 0, so only files still open at an exit are closed
			' here, and the temporary text copy is always removed.
			If FileNo Then FileClose(FileNo)
			If PicOpen Then FileClose(PicOpen)
			If Len(TextFile) Then File.Delete(TextFile)
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Call StatusBarHelp("")
			
			StdPictureCreator.LoadPicErrorMode = 0
			bFileOpening = False
			bFileOpening2 = False
			' A freshly opened document starts unmodified even though loading changed the page
			' data.
			bEditFlag = False
			' When loading was started in F8 mode, grid alignment is switched on and both the menu
			' item and the button are updated to match.
			If bOpenF8On Then  ' F8を押して読み込みモードになっているならば
				bGridAlign = True
				MenuGridAlign.Checked = bGridAlign
				btnGridAlign.Checked = bGridAlign
			End If
		End Try
		
		' Reached only when the body finishes without Exit Sub or an exception, since Finally runs
		' first and no Catch stops an exception.
		Call ErrBox(Err)
	End Sub
End Class
