' Prints metafile pages through PrintDocument1. DoMenuPrint fills frmPrint from the saved prt_
' settings, stores the user's choices back, sets printer, copies, paper and orientation, then
' calls Print, which raises BeginPrint, PrintPage and EndPrint in that order. BeginPrint builds
' PrintPageList, a comma-wrapped list of 1-based page numbers, and the print target. PrintPage
' walks that list with GetPage, recording each page to a metafile and playing it into one cell of
' a layout that can hold several pages per sheet. EndPrint restores the page that was on screen;
' BkBmpRedraw copies background bitmap settings from frmBitmap and redraws.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Events of frmMain"
	' 印刷実行
	Public Sub DoMenuPrint(Optional ByVal sPageList As String = "")
		' Shows frmPrint preloaded with the prt_ values and, unless the dialog is cancelled,
		' writes the edited values back before starting the job. A non-empty sPageList preselects
		' the page-list option and fills its text, which BeginPrint later parses.
		Dim p As Printing.PrinterSettings
		Dim pst As Printing.PaperSize
		Dim frmPrint_Renamed As frmPrint
		
		' 印刷ページ数カウンタをゼロ・クリア
		pubPrintPage = 0
		
		' 初期設定
		p = New Printing.PrinterSettings
		pst = New Printing.PaperSize
		frmPrint_Renamed = frmPrint
		With frmPrint_Renamed
			.cmbDivision.SelectedIndex = PrintDivision '分割数
			' FirstTime is False only before the first showing, so the orientation default from
			' the canvas aspect is chosen once; later showings keep the last choice.
			If Not .FirstTime Then
				If CanvasHeight > CanvasWidth Then
					.cmbOrientation.SelectedIndex = 0
				Else
					.cmbOrientation.SelectedIndex = 1
				End If
				.FirstTime = True
			End If
			
			.txtWidth.Text = prt_Width
			.txtHeight.Text = prt_Height
			.txtLeftMargin.Text = prt_LeftMargin
			.txtTopMargin.Text = prt_TopMargin
			.txtRightMargin.Text = prt_RightMargin
			.txtBottomMargin.Text = prt_BottomMargin
			.txtHorzMargin.Text = prt_HorzMargin
			.txtVertMargin.Text = prt_VertMargin
			If prt_AutoHeight Then
				.optHeight(0).Checked = True
			Else
				.optHeight(1).Checked = True
			End If
			If prt_AutoWidth Then
				.optWidth(0).Checked = True
			Else
				.optWidth(1).Checked = True
			End If
			.chkBackground.CheckState = CCheck(prt_Background)
			.chkAllPresentation.CheckState = CCheck(prt_AllPresen)
			.chkEqMargin.CheckState = CCheck(prt_EqMargin)
			.cmbDivision.SelectedIndex = prt_Division
			.cmbHAlign.SelectedIndex = prt_HAlign
			.cmbVAlign.SelectedIndex = prt_VAlign
			
			.chkFrame.Checked = prt_DrawFrame
			.FrameWidth = prt_FrameWidth
			.FrameStyle = prt_FrameStyle
			.FramePitch = prt_FramePitch
			.FrameColor = prt_FrameColor
			
			If Len(sPageList) > 0 Then
				.optPages(2).Checked = True
				.txtPages.Text = sPageList
			End If
			
			' ダイアログ表示
			If .ShowDialog(Me) <> System.Windows.Forms.DialogResult.Cancel Then
				' 確定処理
				' 前回の設定を保存
				LetStringEdit(prt_Width, .txtWidth.Text)
				' The prt_ variables are updated before printing starts because PrintPage reads
				' them directly for margins, sizes, alignment, background and frame; check boxes
				' are stored as their CheckState number.
				LetStringEdit(prt_Height, .txtHeight.Text)
				LetStringEdit(prt_LeftMargin, .txtLeftMargin.Text)
				LetStringEdit(prt_TopMargin, .txtTopMargin.Text)
				LetStringEdit(prt_RightMargin, .txtRightMargin.Text)
				LetStringEdit(prt_BottomMargin, .txtBottomMargin.Text)
				LetStringEdit(prt_HorzMargin, .txtHorzMargin.Text)
				LetStringEdit(prt_VertMargin, .txtVertMargin.Text)
				LetBooleanEdit(prt_AutoHeight, .optHeight(0).Checked)
				LetBooleanEdit(prt_AutoWidth, .optWidth(0).Checked)
				LetIntegerEdit(prt_EqMargin, CInt(.chkEqMargin.CheckState))
				LetIntegerEdit(prt_Division, .cmbDivision.SelectedIndex)
				LetIntegerEdit(prt_HAlign, .cmbHAlign.SelectedIndex)
				LetIntegerEdit(prt_VAlign, .cmbVAlign.SelectedIndex)
				LetIntegerEdit(prt_AllPresen, CInt(.chkAllPresentation.CheckState))
				LetIntegerEdit(prt_Background, CInt(.chkBackground.CheckState))
				LetIntegerEdit(prt_DrawFrame, CInt(.chkFrame.CheckState))
				LetSingleEdit(prt_FrameWidth, .FrameWidth)
				LetIntegerEdit(prt_FrameStyle, .FrameStyle)
				LetSingleEdit(prt_FramePitch, .FramePitch)
				LetIntegerEdit(prt_FrameColor, .FrameColor)
				
				' PrintDivision selects the layout in PrintPage: 4 stacks two cells vertically, 5
				' uses two columns by four rows, and any other value gives a square grid of
				' PrintDivision + 1 cells per side.
				PrintDivision = .cmbDivision.SelectedIndex
				' プリンタ名
				p.PrinterName = .Combo1.Text
				' 印刷品質設定
				If .chkPrintFine.Checked Then
					' pubPrintAdobe is 0 for fine printing and 1 otherwise; PrintPage clears it
					' around each screen redraw and EndPrint resets it to 0.
					pubPrintAdobe = 0
				Else
					pubPrintAdobe = 1
				End If
				' 部数
				p.Copies = CShort(.txtCopies.Text)
				' 用紙の設定
				PrintDocument1.PrinterSettings = p
				
				' 用紙サイズの設定
				For Each pst In p.PaperSizes
					' Paper sizes are matched by display name; when no name matches, the paper
					' size already in the printer settings stays.
					If pst.PaperName = .cmbPaperSize.Text Then
						PrintDocument1.DefaultPageSettings.PaperSize = pst
						Exit For
					End If
				Next
				
				' 用紙の向きの設定
				If PrintDivision >= 4 Then
					' For division 4 and above the orientation choice is inverted, so index 0
					' gives landscape here but portrait in the grid layouts.
					If .cmbOrientation.SelectedIndex = 0 Then
						PrintDocument1.DefaultPageSettings.Landscape = True
					Else
						PrintDocument1.DefaultPageSettings.Landscape = False
					End If
				Else
					If .cmbOrientation.SelectedIndex = 0 Then
						PrintDocument1.DefaultPageSettings.Landscape = False
					Else
						PrintDocument1.DefaultPageSettings.Landscape = True
					End If
				End If
			Else
				' キャンセル処理
				Exit Sub
			End If
		End With
		
		' DocumentName is the job name shown by the print queue; GetTitle is used only when a file
		' name is known.
		If Len(pubCommonFileName) > 0 Then
			PrintDocument1.DocumentName = GetTitle(pubCommonFileName)
		Else
			PrintDocument1.DocumentName = "無題(メタファイルコンポーザ)"
		End If
		
		' 印刷開始
		PrintDocument1.Print()
	End Sub
	
	''' <summary>
	''' Decides which pages print before any page is rendered. PrintPageList takes the form ',1,3,'
	''' so GetPage and the header lookup can test membership by searching for ',n,'. Setting
	''' e.Cancel here stops the job before PrintPage runs.
	''' </summary>
	Private Sub PrintDocument1_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
		Dim i, j As Integer
		Dim LPageStr As String
		Dim bCurrentPageOK, bAllPageNG As Boolean
		
		' The page on screen is saved so EndPrint can restore it after PrintPage has moved MfPage
		' through the printed pages.
		CurrentPage = MfPage
		PrintingPage = 0
		PrintPageList = ""
		nPrintTarget = 0
		With frmPrint
			If .optPages(0).Checked Then '全てのページ
				PrintPageList = ","
				' Page i is 0-based but listed as i + 1, and masters are left out as well;
				' bAllPageNG turns True as soon as one page enters the list.
				For i = 0 To MfPageMax
					' 空白ページまたは印刷禁止属性のページは除外
					If (MfCollection(i).Count > 0) And (MfCollection(i).Printable) And (Not MfCollection(i).Master) Then
						PrintPageList = PrintPageList & CStr(i + 1) & ","
						bAllPageNG = True
					End If
				Next
			' Current page, selected objects and area objects all print only MfPage; a master page
			' is refused, and a non-printable page prints only after a Yes answer.
			ElseIf .optPages(1).Checked Or .optPages(3).Checked Or .optPages(4).Checked Then '現在のページor選択オブジェクトor領域オブジェクト
				' マスター表示している場合はキャンセル
				If MfCollection(MfPage).Master Then
					GMsgBox("現在のページはマスター表示になっているので印刷することはできません。<BR>" & "このページを印刷するには[ページ]メニューの[マスター設定]を「マスター表示しない」に変更してください。", MsgBoxStyle.Exclamation, "")
					e.Cancel = True
					Exit Sub
				End If
				
				' 印刷設定が「印刷しない」ページは確認
				If Not MfCollection(MfPage).Printable Then
					If GMsgBox("現在のページの[印刷設定]が「印刷しない」になっていますが、設定を無視して印刷することもできます。<BR>" & "印刷を続行しますか。", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
						e.Cancel = True
						Exit Sub
					End If
				End If
				
				' A blank current page leaves bCurrentPageOK False, which falls to the no-pages
				' message below.
				If MfCollection(MfPage).Count > 0 Then '空白ではない
					bCurrentPageOK = True
					PrintPageList = "," & CStr(MfPage + 1) & ","
				End If
			Else
				' The loop expects the AnalyzePage result, minus its first character, to be
				' numbers each ended by a comma; for '1,3,' the passes yield 1 and 3, then InStr
				' finds no comma in the empty rest and the loop ends.
				LPageStr = AnalyzePage(.txtPages.Text)
				LPageStr = Mid(LPageStr, 2)
				PrintPageList = ","
				Do
					j = InStr(LPageStr, ",")
					If j = 0 Then Exit Do
					' Numbers are 1-based, so page i is looked up at index i - 1; values of 0 or
					' less are skipped.
					i = CInt2(VB.Left(LPageStr, j - 1))
					If i > 0 Then
						' 空白ページまたは印刷禁止属性のページは除外
						If (MfCollection(i - 1).Count > 0) And (MfCollection(i - 1).Printable) And (Not MfCollection(i - 1).Master) Then
							PrintPageList = PrintPageList & CStr(i) & ","
							bAllPageNG = True
						End If
					End If
					LPageStr = Mid(LPageStr, j + 1)
				Loop
			End If
			' Selection and area printing need something to print; nPrintTarget becomes 1 or 2 and
			' is passed by PrintPage to GetCurrentSize and PrepareMf, while whole pages keep 0.
			If bCurrentPageOK Then
				If .optPages(3).Checked Then '選択オブジェクト
					If Not AnySelection() Then
						GMsgBox("選択されたオブジェクトがありません。", MsgBoxStyle.Exclamation, "")
						e.Cancel = True
						Exit Sub
					End If
					nPrintTarget = 1
				End If
				If .optPages(4).Checked Then '領域オブジェクト
					If Not AnyRectArea() Then
						GMsgBox("領域指定のオブジェクトがありません。", MsgBoxStyle.Exclamation, "")
						e.Cancel = True
						Exit Sub
					End If
					nPrintTarget = 2
				End If
			ElseIf bAllPageNG = False Then
				GMsgBox("印刷すべきページがありません。<BR>" & "空白のページおよび[ページ]メニューの[印刷設定]が「印刷しない」になっているページは印刷できません。", MsgBoxStyle.Exclamation, "")
				e.Cancel = True
				Exit Sub
			End If
		End With
	End Sub
	
	''' <summary>
	''' Runs after the last sheet or a cancellation and undoes the state PrintPage changed: escape
	''' flag, quality flag, status text and the page on screen, which is redrawn from CurrentPage.
	''' </summary>
	Private Sub PrintDocument1_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
		Cursor.Current = System.Windows.Forms.Cursors.Default
		pubPrintEscaped = 0
		pubPrintAdobe = 0
		StatusBarHelp("")
		MfPage = CurrentPage
		Redraw(False)
	End Sub
	
	''' <summary>
	''' Fills one printer sheet per call. iItem is local and starts at 0, so each call begins a new
	''' sheet; the loop then records pages from PrintPageList and plays each into the next cell,
	''' leaving with HasMorePages when the sheet is full and pages remain. Margins, scale and
	''' headers are computed only while iItem is 0 and reused for the other cells of the sheet.
	''' </summary>
	Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
		Dim mf As New MFDraw
		Dim tmpMf As MfMake
		Dim wDpi, hDpi As Single
		Dim pagePosLeft, pagePosTop, rightMargin, bottomMargin, horzMargin, vertMargin As Single
		Dim offX, offY As Integer
		Dim rwidth, rheight, bw, bh, headerX, headerY, titleW, titleH As Single
		Dim i, pageNo, ItemBlockSizeY, ItemBlockSizeX As Integer
		Dim posInfoW, posInfoH As Single
		Dim no_line As Integer
		Dim iItem As Integer
		Dim sRect(3) As Integer
		Dim pWidth, pHeight As Single
		Dim bSrcDIB(,) As Single
		Dim bDstData() As Byte
		Dim bmpWidth, sizeX, sizeY As Integer
		Dim hMetaBlock, hDC As Integer
		Dim TmpMfsizeScaling As Single
		Dim bAllMaster As Boolean = False
		Dim rcBounds As Rectangle
		
		Dim TmpFineScaling As Single = FineScaling
		
		' マウスを砂時計に
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' no_line is the cells per side of the square grid layouts; PrintDivision 2 gives 3, so
		' nine pages per sheet.
		no_line = PrintDivision + 1
		
		StatusBarHelp("印刷中...")
		' 印刷中断フラグを初期化
		pubPrintEscaped = 1
		
		' 印刷実行ループ
		nClickPrint = 0
		' The thumbnail quality setting is saved and restored before every return, since each page
		' is redrawn with fine thumbnails on.
		Dim bTmpShowFine As Boolean = bShowFineThumbnail
		' tmpMf0 is a transparent rectangle covering the whole canvas in the prt_Frame style; it
		' becomes a page item only while the metafile is recorded.
		Dim tmpMf0 As New MfMake
		With tmpMf0
			.FigType = FigTypeConstants.FIG_FUNDAMENTAL
			.FundType = "rect"
			.FillStyle = FillStyleConstants.FSTransparent
			.LineStyle = prt_FrameStyle
			.LineWidth = prt_FrameWidth
			.LinePitch = prt_FramePitch
			.LineColor = prt_FrameColor
			.SetDiagonal(0, 0, CanvasWidth, CanvasHeight, False)
			.CalcPoints(False)
		End With
		Do
			' 印刷中断の確認
			If pubPrintEscaped = 2 Then
				' pubPrintEscaped is set to 1 here, so a value of 2 comes from message handling
				' that DoEvents lets run; answering No returns it to 1 and printing goes on.
				If GMsgBox("印刷を中止しますか。", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
					e.Cancel = True
					Exit Do
				Else
					pubPrintEscaped = 1
				End If
			End If
			
			' 印刷すべきページを探す
			pageNo = GetPage(PrintPageList, PrintingPage)
			' pageNo is the 0-based page at position PrintingPage of the list; a negative value
			' means the list is used up.
			If pageNo < 0 Then Exit Do
			
			' 印刷中ページのステータス・バー表示
			StatusBarHelp("印刷中... " & pageNo + 1 & "ページ [ESC] 印刷中止")
			
			' 描画対象ページの変更
			MfPage = pageNo
			' The page is drawn on screen first with fine thumbnails and pubPrintAdobe at 0, then
			' the print-quality value is put back for the printer rendering below.
			bShowFineThumbnail = True
			Dim nTempAdobe As Integer = pubPrintAdobe '日付時刻の見栄えをサムネイル用に調整
			pubPrintAdobe = 0
			Redraw(False)
			pubPrintAdobe = nTempAdobe
			
			' 必要であればここでサムネイル生成
			If nShowThumbnail = 0 Then
				' With nShowThumbnail at 0 there is no thumbnail, so one is made for this page and
				' disposed again after the page is printed.
				ThumbnailRender(MfPage)
			End If
			
			' メッセージを処理（しないと印刷中断できない）
			My.Application.DoEvents()
			
			e.Graphics.PageUnit = Drawing.GraphicsUnit.Pixel
			wDpi = e.Graphics.DpiX / DisplayScaling() 'モニタはSystemDpiXだが印刷はDpiX
			hDpi = e.Graphics.DpiY / DisplayScaling()
			If hDpi = 0 Then hDpi = wDpi
			
			' ドキュメントのサイズ
			posInfoW = e.Graphics.VisibleClipBounds.Width
			posInfoH = e.Graphics.VisibleClipBounds.Height
			
			' PageBoundsボックス＝ページ実体     MarginBoundsボックス＝印刷領域(全ページで共通）
			rcBounds = e.PageBounds
			rcBounds.X = CInt2(rcBounds.X * wDpi / 100)
			rcBounds.Width = CInt2(rcBounds.Width * wDpi / 100)
			rcBounds.Y = CInt2(rcBounds.Y * hDpi / 100)
			rcBounds.Height = CInt2(rcBounds.Height * hDpi / 100)
			
			rcBounds = e.MarginBounds
			rcBounds.X = CInt2(rcBounds.X * wDpi / 100)
			rcBounds.Width = CInt2(rcBounds.Width * wDpi / 100)
			rcBounds.Y = CInt2(rcBounds.Y * hDpi / 100)
			rcBounds.Height = CInt2(rcBounds.Height * hDpi / 100)
			
			rcBounds.X = CInt2(e.Graphics.VisibleClipBounds.X)
			rcBounds.Y = CInt2(e.Graphics.VisibleClipBounds.Y)
			rcBounds.Width = CInt2(e.Graphics.VisibleClipBounds.Width)
			rcBounds.Height = CInt2(e.Graphics.VisibleClipBounds.Height)
			
			' 印刷開始
			If iItem = 0 Then
				' pubPrintPage counts sheets, not document pages, since it advances only when a
				' new sheet starts.
				pubPrintPage = pubPrintPage + 1
				
				' 左右・上下余白を得る
				pagePosLeft = Eval(prt_LeftMargin).Real / 2.54 * wDpi
				' Margins and gaps are stored in centimetres and converted as value / 2.54 * dpi;
				' 2 cm at 600 dpi gives about 472 pixels.
				horzMargin = Eval(prt_HorzMargin).Real / 2.54 * wDpi
				vertMargin = Eval(prt_VertMargin).Real / 2.54 * hDpi
				' With prt_EqMargin the left margin value is used for all four sides.
				If prt_EqMargin Then
					pagePosTop = Eval(prt_LeftMargin).Real / 2.54 * hDpi
					rightMargin = pagePosLeft
					bottomMargin = pagePosTop
				Else
					pagePosTop = Eval(prt_TopMargin).Real / 2.54 * hDpi
					rightMargin = Eval(prt_RightMargin).Real / 2.54 * wDpi
					bottomMargin = Eval(prt_BottomMargin).Real / 2.54 * hDpi
				End If
				
				' プリンタに指定された幅に合わせるスケーリング
				If Not prt_AutoWidth Then
					' A fixed width or height becomes a pixel size, and 0 marks the automatic
					' case, which fits the cells inside the margins instead.
					bw = CInt2(Eval(prt_Width).Real / 2.54 * wDpi)
				Else
					bw = 0
				End If
				If Not prt_AutoHeight Then
					bh = CInt2(Eval(prt_Height).Real / 2.54 * hDpi)
				Else
					bh = 0
				End If
				
				' pWidth and pHeight are the size of what is printed, which depends on
				' nPrintTarget; every scale below divides by them.
				GetCurrentSize(nPrintTarget, pWidth, pHeight)
				
				Dim TemplateW As String
				Dim TemplateH As String
				' 印刷幅および印刷高とそれに基づくスケーリングと余白を求める
				TemplateW = "印刷幅がプリンタの印刷可能幅の2倍以上に設定されています。<BR>" & "印刷を続行しますか。"
				TemplateH = "印刷高がプリンタの印刷可能高の2倍以上に設定されています。<BR>" & "印刷を続行しますか。"
				' Each layout sets rwidth and rheight as printer pixels per unit of content. A
				' fixed size is the size of one cell, giving size / content size; otherwise the
				' space left after margins and gaps is shared among the cells. For PrintDivision 1
				' on a 4800-pixel width with 472-pixel side margins, a 236-pixel gap and pWidth
				' 800, rwidth is (4800 - 944 - 236) / 1600, about 2.26. A No to the oversize
				' warning cancels the job.
				Select Case PrintDivision
					Case 4 ' 2分割 ---------------------------------------
						If bw > 0 Then
							If bw > (2 * posInfoW) Then
								If GMsgBox(TemplateW, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.No Then
									e.Cancel = True
									Exit Do
								End If
							End If
							rwidth = bw / pWidth
						Else
							rwidth = (posInfoW - pagePosLeft - rightMargin) / pWidth
						End If
						If bh > 0 Then
							If (bh / 2) > (2 * posInfoH) Then
								If GMsgBox(TemplateH, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.No Then
									e.Cancel = True
									Exit Do
								End If
							End If
							rheight = bh / pHeight
						Else
							rheight = (posInfoH - pagePosTop - bottomMargin - vertMargin) / (2 * pHeight)
						End If
					Case 5 ' 4分割 ---------------------------------------
						If bw > 0 Then
							If (bw / 2) > (2 * posInfoW) Then
								If GMsgBox(TemplateW, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.No Then
									e.Cancel = True
									Exit Do
								End If
							End If
							rwidth = bw / pWidth
						Else
							rwidth = (posInfoW - pagePosLeft - rightMargin - horzMargin) / (2 * pWidth)
						End If
						If bh > 0 Then
							If (bh / 4) > (2 * posInfoH) Then
								If GMsgBox(TemplateH, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.No Then
									e.Cancel = True
									Exit Do
								End If
							End If
							rheight = bh / pHeight
						Else
							rheight = (posInfoH - pagePosTop - bottomMargin - vertMargin * 3) / (4 * pHeight)
						End If
					Case Else
						If bw > 0 Then
							If (bw / no_line) > (2 * posInfoW) Then
								If GMsgBox(TemplateW, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.No Then
									e.Cancel = True
									Exit Do
								End If
							End If
							rwidth = bw / pWidth
						Else
							rwidth = (posInfoW - pagePosLeft - rightMargin - PrintDivision * horzMargin) / (no_line * pWidth)
						End If
						If bh > 0 Then
							If (bh / no_line) > (2 * posInfoH) Then
								If GMsgBox(TemplateH, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.No Then
									e.Cancel = True
									Exit Do
								End If
							End If
							rheight = bh / pHeight
						Else
							rheight = (posInfoH - pagePosTop - bottomMargin - PrintDivision * vertMargin) / (no_line * pHeight)
						End If
				End Select
				' Headers are drawn once per sheet, only while iItem is 0, and only when the
				' header's page list contains the 1-based number of the sheet's first page;
				' searching for ',n,' keeps 1 from matching 11.
				For i = 1 To SM_CYVSCROLL
					If Len(MenuHeaderFooters(i).Text) > 0 Then
						If InStr(AnalyzePage(PrtHeader(i).m.XFuncStr), "," & pageNo + 1 & ",") > 0 Then
							' ヘッダーデータの設定
							tmpMf = New MfMake
							PrtHeader(i).m.CopyObject(tmpMf, False, False)
							' 位置は文字列の左上で計算するので、文字列を図形の左上にそろえて描く
							tmpMf.TextAlign = TextAlignConstants.TA_LEFT Or TextAlignConstants.TA_TOP
							
							' スケーリング
							TmpMfsizeScaling = pubRenderScaling
							' Headers are measured at scale 1 and drawn at wDpi / 96, one figure
							' unit to a 96-dpi pixel of paper as titleW below takes it; the page
							' scale is put back after drawing.
							pubRenderScaling = wDpi / 96
							
							' タイトル文字列の大きさを得る
							tmpMf.TextSize(sizeX, sizeY, 1)
							' The size measured at scale 1 is taken as 96-dpi pixels and converted
							' to printer pixels for the alignment cases below.
							titleW = sizeX * wDpi / 96
							titleH = sizeY * hDpi / 96 * 0.75
							
							' タイトル文字列を印刷する位置の計算
							headerX = PrtHeader(i).HLength / 2.54 * wDpi
							' HAlign picks the reference: paper edge, left margin, paper centre,
							' centre between margins, right margin or right edge; HLength is the
							' distance from it in the cases that use headerX.
							Select Case (PrtHeader(i).HAlign)
								Case 0 '左端
									offX = CInt2(headerX)
								Case 1 '左マージン
									offX = CInt2(pagePosLeft + headerX)
								Case 2 '中央
									offX = CInt2(posInfoW / 2 - titleW / 2)
								Case 3 '中央(左-右ﾏｰｼﾞﾝ)
									offX = CInt2(pagePosLeft + (posInfoW - pagePosLeft - rightMargin) / 2 - titleW / 2)
								Case 4 '右マージン
									offX = CInt2(posInfoW - rightMargin - headerX - titleW)
								Case 5 '右端
									offX = CInt2(posInfoW - headerX - titleW)
							End Select
							headerY = PrtHeader(i).VLength / 2.54 * hDpi
							' VAlign 1 and 2 centre the text in the top or bottom margin, while 0
							' and 3 place it VLength from the top or bottom edge.
							Select Case (PrtHeader(i).VAlign)
								Case 0 '上下端
									offY = CInt2(headerY)
								Case 1 '上マージン/2
									offY = CInt2(pagePosTop / 2 - titleH / 2)
								Case 2 '下マージン/2
									offY = CInt2(posInfoH - bottomMargin + bottomMargin / 2 - titleH / 2)
								Case 3 '上下マージン
									offY = CInt2(posInfoH - headerY - titleH)
							End Select
							
							' ヘッダーを描画
							With tmpMf
								.Operated = False
								' OffsetData works in figure units, so the pixel offsets are
								' divided by the dpi and multiplied by MENU_LINESTYLE_WIDTH.
								.OffsetData(offX * MENU_LINESTYLE_WIDTH / wDpi, offY * MENU_LINESTYLE_WIDTH / hDpi)
								
								' 描画
								Using grp As Graphics = picWork.CreateGraphics
									' GetHdc locks a Graphics until ReleaseHdc, so each GetHdc
									' here is released before that Graphics is used again.
									.Render(grp.GetHdc.ToInt32, bSrcDIB, bDstData, bmpWidth, False)
									grp.ReleaseHdc()
								End Using
								
								.Render(e.Graphics.GetHdc.ToInt32, bSrcDIB, bDstData, bmpWidth, False)
								e.Graphics.ReleaseHdc()
							End With
							
							' レンダリングスケーリング
							pubRenderScaling = TmpMfsizeScaling
						End If
					End If
				Next
			End If
			
			' Only a fixed height uses rheight, only a fixed width uses rwidth, and otherwise the
			' smaller keeps the aspect ratio and fits both ways; for 2.26 and 1.9 the scale is
			' 1.9. The value stays for the other cells of the sheet.
			If bw = 0 And bh > 0 Then
				pubRenderScaling = rheight
			ElseIf bw > 0 And bh = 0 Then
				pubRenderScaling = rwidth
			Else
				pubRenderScaling = Smaller(rwidth, rheight)
			End If
			
			' offX and offY are the top-left of the whole block of cells, placed at the left or
			' top margin, centred between margins, or at the right or bottom margin; the block
			' size counts the cells and the gaps between them.
			Select Case PrintDivision
				Case 4 ' 2分割 ---------------------------------------
					Select Case (prt_HAlign)
						Case 0 ' 左マージン
							offX = CInt2(pagePosLeft)
						Case 1 ' 左右マージン
							offX = CInt2(pagePosLeft + (posInfoW - pWidth * pubRenderScaling - pagePosLeft - rightMargin) / 2)
						Case 2 ' 右マージン
							offX = CInt2(posInfoW - pWidth * pubRenderScaling - rightMargin)
					End Select
					Select Case (prt_VAlign)
						Case 0 ' 上マージン
							offY = CInt2(pagePosTop)
						Case 1 ' 上下マージン
							offY = CInt2(pagePosTop + (posInfoH - 2 * pHeight * pubRenderScaling - pagePosTop - bottomMargin - vertMargin) / 2)
						Case 2 ' 下マージン
							offY = CInt2(posInfoH - 2 * pHeight * pubRenderScaling - bottomMargin - vertMargin)
					End Select
				Case 5 ' 4分割 ---------------------------------------
					Select Case (prt_HAlign)
						Case 0 ' 左マージン
							offX = CInt2(pagePosLeft)
						Case 1 ' 左右マージン
							offX = CInt2(pagePosLeft + (posInfoW - 2 * pWidth * pubRenderScaling - pagePosLeft - rightMargin - horzMargin) / 2)
						Case 2 ' 右マージン
							offX = CInt2(posInfoW - 2 * pWidth * pubRenderScaling - rightMargin - horzMargin)
					End Select
					Select Case (prt_VAlign)
						Case 0 ' 上マージン
							offY = CInt2(pagePosTop)
						Case 1 ' 上下マージン
							offY = CInt2(pagePosTop + (posInfoH - 4 * pHeight * pubRenderScaling - pagePosTop - bottomMargin - 3 * vertMargin) / 2)
						Case 2 ' 下マージン
							offY = CInt2(posInfoH - 4 * pHeight * pubRenderScaling - bottomMargin - 3 * vertMargin)
					End Select
				Case Else
					Select Case prt_HAlign
						Case 0 ' 左マージン
							offX = CInt2(pagePosLeft)
						Case 1 ' 左右マージン
							offX = CInt2(pagePosLeft + (posInfoW - no_line * pWidth * pubRenderScaling - pagePosLeft - rightMargin - PrintDivision * horzMargin) / 2)
						Case 2 ' 右マージン
							offX = CInt2(posInfoW - no_line * pWidth * pubRenderScaling - rightMargin - PrintDivision * horzMargin)
					End Select
					Select Case prt_VAlign
						Case 0 ' 上マージン
							offY = CInt2(pagePosTop)
						Case 1 ' 上下マージン
							offY = CInt2(pagePosTop + (posInfoH - no_line * pHeight * pubRenderScaling - pagePosTop - bottomMargin - PrintDivision * vertMargin) / 2)
						Case 2 ' 下マージン
							offY = CInt2(posInfoH - no_line * pHeight * pubRenderScaling - bottomMargin - PrintDivision * vertMargin)
					End Select
			End Select
			
			' pubCopying and the frame item apply only while the metafile is recorded; both are
			' undone right after EndDrawToHandle.
			pubCopying = Not pubForceVisible
			If prt_DrawFrame Then
				AddMfItem(tmpMf0)
			End If
			If prt_AllPresen Then
				' Only PrepareMf2 reports back, and its result decides below whether the same page
				' is recorded again.
				bAllMaster = PrepareMf2(nPrintTarget, mf, e.Graphics.GetHdc.ToInt32) 'サムネイル・オブジェクトは描かない
			Else
				PrepareMf(nPrintTarget, mf, e.Graphics.GetHdc.ToInt32) 'メインのメタファイル記録(従来)
			End If
			e.Graphics.ReleaseHdc()
			
			' サムネイル・オブジェクトを描かないのは特に1頁20枚印刷時のメモリ使用量軽減のため
			With mf
				' The recorded metafile is closed into a handle that is played into the cell and
				' then freed with DeleteMetafileHandle.
				hMetaBlock = .EndDrawToHandle(10000, 10000) ' >スルー描画にしておくこと
				If prt_DrawFrame Then
					RemoveMfItem(tmpMf0, False)
				End If
				pubCopying = False
				hDC = e.Graphics.GetHdc.ToInt32
				' スケーリング値はここがベース
				ItemBlockSizeX = CInt2(pWidth * pubRenderScaling)
				ItemBlockSizeY = CInt2(pHeight * pubRenderScaling)
				' Each cell lies one cell size plus one gap further per column or row; in the
				' square grid the column is iItem Mod no_line and the row iItem \ no_line, so
				' no_line 3 and iItem 5 give column 2, row 1.
				Select Case PrintDivision
					Case 4 ' 2分割 ---------------------------------------
						' 背景色を指定された場合ページ全体に塗りつぶし
						If prt_Background Then
							' The cell rectangle is filled with the page background before the
							' metafile is played over it.
							BackgroundPaint(hDC, MfCollection(pageNo), _
								offX, CInt2(offY + iItem * (ItemBlockSizeY + vertMargin)), _
								offX + ItemBlockSizeX, CInt2(offY + iItem * (ItemBlockSizeY + vertMargin) + ItemBlockSizeY))
						End If
						' 作成したメタファイルをページ内に印刷
						If mf.Enhanced Then
							' sRect holds left, top, right and bottom of the cell and is passed
							' from its first element as the target rectangle.
							sRect(0) = offX
							sRect(1) = CInt2(offY + iItem * (ItemBlockSizeY + vertMargin))
							sRect(2) = sRect(0) + ItemBlockSizeX
							sRect(3) = sRect(1) + ItemBlockSizeY
							PlayEnhMetaFile(hDC, hMetaBlock, sRect(0))
						Else
							' The DC is switched to mapping mode 8 (MM_ANISOTROPIC) with the
							' viewport set to the cell, so the metafile is stretched into it;
							' RestoreDC(hDC, -1) brings back the state saved by SaveDC.
							SaveDC(hDC)
							SetMapMode(hDC, 8)
							SetViewportOrgEx(hDC, offX, CInt2(offY + iItem * (ItemBlockSizeY + vertMargin)), 0)
							SetViewportExtEx(hDC, ItemBlockSizeX, ItemBlockSizeY, 0)
							PlayMetaFile(hDC, hMetaBlock)
							RestoreDC(hDC, -1)
						End If
						' iItem wraps to 0 after the second cell, which marks the sheet as full.
						iItem = (iItem + 1) Mod 2
					Case 5 ' 4分割 ---------------------------------------
						' 背景色を指定された場合ページ全体に塗りつぶし
						If prt_Background Then
							BackgroundPaint(hDC, MfCollection(pageNo), _
								CInt2(offX + (iItem Mod 2) * (ItemBlockSizeX + horzMargin)), CInt2(offY + (iItem \ 2) * (ItemBlockSizeY + vertMargin)), _
								CInt2(offX + (iItem Mod 2) * (ItemBlockSizeX + horzMargin) + ItemBlockSizeX), CInt2(offY + (iItem \ 2) * (ItemBlockSizeY + vertMargin) + ItemBlockSizeY))
						End If
						' 作成したメタファイルをページ内に印刷
						If mf.Enhanced Then
							sRect(0) = CInt2(offX + (iItem Mod 2) * (ItemBlockSizeX + horzMargin))
							sRect(1) = CInt2(offY + (iItem \ 2) * (ItemBlockSizeY + vertMargin))
							sRect(2) = sRect(0) + ItemBlockSizeX
							sRect(3) = sRect(1) + ItemBlockSizeY
							PlayEnhMetaFile(hDC, hMetaBlock, sRect(0))
						Else
							SaveDC(hDC)
							SetMapMode(hDC, 8)
							SetViewportOrgEx(hDC, CInt2(offX + (iItem Mod 2) * (ItemBlockSizeX + horzMargin)), CInt2(offY + (iItem \ 2) * (ItemBlockSizeY + vertMargin)), 0)
							SetViewportExtEx(hDC, ItemBlockSizeX, ItemBlockSizeY, 0)
							PlayMetaFile(hDC, hMetaBlock)
							RestoreDC(hDC, -1)
						End If
						' Eight cells per sheet, two columns by four rows.
						iItem = (iItem + 1) Mod 8
					Case Else
						If prt_Background Then
							BackgroundPaint(hDC, MfCollection(pageNo), _
								CInt2(offX + (iItem Mod no_line) * (ItemBlockSizeX + horzMargin)), CInt2(offY + (iItem \ no_line) * (ItemBlockSizeY + vertMargin)), _
								CInt2(offX + (iItem Mod no_line) * (ItemBlockSizeX + horzMargin) + ItemBlockSizeX), CInt2(offY + (iItem \ no_line) * (ItemBlockSizeY + vertMargin) + ItemBlockSizeY))
						End If
						' 作成したメタファイルをページ内に印刷
						If mf.Enhanced Then
							sRect(0) = CInt2(offX + (iItem Mod no_line) * (ItemBlockSizeX + horzMargin))
							sRect(1) = CInt2(offY + (iItem \ no_line) * (ItemBlockSizeY + vertMargin))
							sRect(2) = sRect(0) + ItemBlockSizeX
							sRect(3) = sRect(1) + ItemBlockSizeY
							PlayEnhMetaFile(hDC, hMetaBlock, sRect(0))
						Else
							SaveDC(hDC)
							SetMapMode(hDC, 8)
							SetViewportOrgEx(hDC, CInt2(offX + (iItem Mod no_line) * (ItemBlockSizeX + horzMargin)), CInt2(offY + (iItem \ no_line) * (ItemBlockSizeY + vertMargin)), 0)
							SetViewportExtEx(hDC, ItemBlockSizeX, ItemBlockSizeY, 0)
							PlayMetaFile(hDC, hMetaBlock)
							RestoreDC(hDC, -1)
						End If
						' no_line squared cells per sheet, 9 for no_line 3.
						iItem = (iItem + 1) Mod (no_line * no_line)
				End Select
				
				e.Graphics.ReleaseHdc()
				' メタファイルを印刷出来るハンドルを削除
				.DeleteMetafileHandle(hMetaBlock)
			End With
			
			Dim bNext As Boolean = True
			
			' サムネイル再生成のため
			If nShowThumbnail > 0 Then
				' When thumbnails are shown, the thumbnail is rebuilt at the saved quality if it
				' was not fine; otherwise the temporary thumbnail made above is disposed.
				If Not bTmpShowFine Then
					bShowFineThumbnail = False
					ThumbnailRender(MfPage) 'スルー処理中の画面の乱れを一瞬で復旧するため
				End If
			Else
				bmpThumbnail(MfPage).Dispose()
				bmpThumbnail(MfPage) = Nothing
			End If
			
			' When bAllMaster is set, PrintingPage stays and nClickPrint rises, so the same page
			' is recorded again on the next pass; otherwise the list advances and nClickPrint
			' returns to 0.
			If bAllMaster Then
				nClickPrint += 1
			Else
				PrintingPage += 1
				nClickPrint = Nothing
			End If
			
			' ページオーバーの場合印刷終了
			If GetPage(PrintPageList, PrintingPage) >= 0 Then
				' A full sheet with pages left ends this call with HasMorePages, and the next call
				' starts a new sheet; a partly filled sheet keeps looping into its next cell. When
				' the list is used up the loop ends and the job finishes with this sheet.
				If bNext And iItem = 0 Then
					e.HasMorePages = True
					bShowFineThumbnail = bTmpShowFine
					Exit Sub
				End If
			Else
				Exit Do
			End If
		Loop
		' Reached on the last sheet or a cancel; the thumbnail setting is put back as on the early
		' return above.
		bShowFineThumbnail = bTmpShowFine
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Copies the frmBitmap settings into the bmp globals and redraws. Left and top are rounded
	''' through CInt2, and with chkFix checked the vertical zoom copies the horizontal one, so
	''' txtZoomH is not read.
	''' </summary>
	Public Sub BkBmpRedraw()
		With frmBitmap
			bmpIsotropic = .chkFix.Checked
			bmpAdjustCanvas = .chkAdjustCanvas.Checked
			bmpLeft = CInt2(Eval(.txtLeft.Text).Real)
			bmpTop = CInt2(Eval(.txtTop.Text).Real)
			bmpZoomW = Eval(.txtZoomW.Text).Real
			If bmpIsotropic Then
				bmpZoomH = bmpZoomW
			Else
				bmpZoomH = Eval(.txtZoomH.Text).Real
			End If
		End With
		Redraw(False) '再描画
	End Sub
#End Region
End Class
