' Handles scrolling and layout of the main drawing window. The canvas inside picHome is scrolled
' through Win32 scroll info kept in iHScroll and iVScroll, and picName is moved with it so that
' its offset from the canvas stays the same. Resize events only arm timResize, and its tick lays
' out picHome and the thumbnail pane through ResizeTask, which sets scroll ranges, centres a small
' canvas and hides toolbar groups as the window narrows. The thumbnail pane keeps its own
' row-based scroll state in iTScroll, which SetTScrollRange, SetTScrollPos and picThumbnail_Scroll
' all share, and each of them updates nThumbnailInnerTop and calls ShowThumbnails. The file also
' holds the page menu, a page-list parser, a command that gathers matching objects from many pages
' into ClipCollection, and colour-tracing helpers.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
	
	'スクロールイベントで呼び出される
    Private Sub picHome_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles picHome.Scroll
		Dim nDiffScroll As Integer, nDiff As Integer
		' Both orientations follow the same steps: read the window's scroll info into the shared
		' structure, derive a new position from e.Type, write it back, read it again, then shift
		' picCanvas to minus that position.
		If e.ScrollOrientation = System.Windows.Forms.ScrollOrientation.HorizontalScroll Then
			If bCanHScroll Then
				With iHScroll
					' cbSize must be filled in before GetScrollInfo because the call uses it to
					' know the structure size. The mask value is kept as written.
					.cbSize = Len(iHScroll)
					.fMask = 22
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					
					Select Case e.Type
						Case System.Windows.Forms.ScrollEventType.First
							.nPos = .nMin
						Case System.Windows.Forms.ScrollEventType.Last
							.nPos = .nMax
						Case System.Windows.Forms.ScrollEventType.SmallDecrement
							' An arrow click moves the view by 10 scroll units.
							.nPos = .nPos - 10
						Case System.Windows.Forms.ScrollEventType.SmallIncrement
							.nPos = .nPos + 10
						Case System.Windows.Forms.ScrollEventType.LargeDecrement
							' A page click moves a quarter of the visible page minus one, and at
							' least one unit. For example, nPage 200 gives 50 - 1 = 49, and nPage
							' 4 gives 0, which is raised to 1.
							nDiffScroll = CInt2(.nPage / 4) - 1
							If nDiffScroll < 1 Then nDiffScroll = 1
							.nPos = .nPos - nDiffScroll
						Case System.Windows.Forms.ScrollEventType.LargeIncrement
							nDiffScroll = CInt2(.nPage / 4) - 1
							If nDiffScroll < 1 Then nDiffScroll = 1
							.nPos = .nPos + nDiffScroll
						Case System.Windows.Forms.ScrollEventType.ThumbPosition, System.Windows.Forms.ScrollEventType.ThumbTrack
							' A thumb drag uses the track position that GetScrollInfo has just
							' read.
							.nPos = .nTrackPos
					End Select
					
					' Reading back after the write leaves in nPos the position the window actually
					' kept. A step that went past nMin or nMax is therefore clamped before the
					' canvas moves.
					SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					
					' picName's offset from the canvas is taken before the canvas moves. For
					' example, a name at 30 and a canvas at -100 give 130, so scrolling to 150
					' puts the canvas at -150 and the name at -20.
					nDiff = picName.Left - picCanvas.Left
					picCanvas.Left = -.nPos
					
					If picName.Visible Then
						picName.Left = picCanvas.Left + nDiff
					End If
				End With
			End If
		Else
			If e.ScrollOrientation = System.Windows.Forms.ScrollOrientation.VerticalScroll Then
				If bCanVScroll Then
					With iVScroll
						.cbSize = Len(iVScroll)
						.fMask = 30
						GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
						
						Select Case e.Type
							Case System.Windows.Forms.ScrollEventType.First
								.nPos = .nMin
							Case System.Windows.Forms.ScrollEventType.Last
								.nPos = .nMax
							Case System.Windows.Forms.ScrollEventType.SmallDecrement
								.nPos = .nPos - 10
							Case System.Windows.Forms.ScrollEventType.SmallIncrement
								.nPos = .nPos + 10
							Case System.Windows.Forms.ScrollEventType.LargeDecrement
								nDiffScroll = CInt2(.nPage / 4) - 1
								If nDiffScroll < 1 Then nDiffScroll = 1
								.nPos = .nPos - nDiffScroll
							Case System.Windows.Forms.ScrollEventType.LargeIncrement
								nDiffScroll = CInt2(.nPage / 4) - 1
								If nDiffScroll < 1 Then nDiffScroll = 1
								.nPos = .nPos + nDiffScroll
							Case System.Windows.Forms.ScrollEventType.ThumbPosition, System.Windows.Forms.ScrollEventType.ThumbTrack
								.nPos = .nTrackPos
						End Select
						
						SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
						GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
						
						' This is the same offset keeping as in the horizontal branch, applied to
						' Top instead of Left.
						nDiff = picName.Top - picCanvas.Top
						picCanvas.Top = -.nPos
						
						If picName.Visible Then
							picName.Top = picCanvas.Top + nDiff
						End If
					End With
				End If
			End If
		End If
	End Sub
	
	'スクロールボタンを上下にドラッグした場合に呼び出される
	Private Sub ScrollUpDown(ByVal nDir As Integer)
		Dim nDiff As Integer
		
		' nDir gives both the direction and the number of steps, each worth 10 units: -1 scrolls
		' up by 10 and 2 scrolls down by 20. Nothing happens while ResizeTask has turned vertical
		' scrolling off.
		If bCanVScroll Then
			With iVScroll
				.cbSize = Len(iVScroll)
				.fMask = 30
				GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
				.nPos = .nPos + 10 * nDir
				SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
				' The value is read back so that the clamped position drives the canvas and
				' picName, in the same way as picHome_Scroll.
				GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
				nDiff = picName.Top - picCanvas.Top
				picCanvas.Top = -.nPos
				If picName.Visible Then picName.Top = picCanvas.Top + nDiff
			End With
		End If
	End Sub
	
	Private Sub ScrollLeftRight(ByVal nDir As Integer)
		Dim nDiff As Integer
		
		' This is the horizontal twin of ScrollUpDown and is gated by bCanHScroll.
		If bCanHScroll Then
			With iHScroll
				.cbSize = Len(iHScroll)
				.fMask = 22
				GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
				.nPos = .nPos + 10 * nDir
				SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
				GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
				
				nDiff = picName.Left - picCanvas.Left
				picCanvas.Left = -.nPos
				If picName.Visible Then
					picName.Left = picCanvas.Left + nDiff
				End If
			End With
		End If
	End Sub
	
	
    ''' <summary>
    ''' Fits picHome and picThumbnail between the top menu and tool strips and the bottom strips. It
    ''' then sets the scroll ranges and the scroll flags, places picCanvas and shows toolbar groups
    ''' by width. timResize_Tick calls it twice in a row.
    ''' </summary>
    Private Sub ResizeTask()
        Dim pic_w As Integer
        Dim pic_h As Integer
        Dim home_w As Integer
        Dim home_h As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim newL As Integer
        Dim newT As Integer
        Dim home_top As Integer
        Dim nThumbWidth As Integer

        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

        home_top = MenuStrip1.Height + ToolStrip1.Height

        home_h = ClientSize.Height - home_top - ToolStrip2.Height - StatusStrip1.Height

        ' With thumbnails on, the pane width grows with nShowThumbnail and the column count. For
        ' example, nShowThumbnail 1 with 2 columns gives (50 + 50 + 2) * 2 + 4 = 208, plus the
        ' system vertical scrollbar width.
        If nShowThumbnail > 0 Then
            ThumbnailRender(MfPage)
            nThumbWidth = (50 + 50 * nShowThumbnail + 2) * nColsThumbnail + 4 + GetSystemMetrics(SM_CXVSCROLL)
            picHome.SetBounds(nThumbWidth, home_top, ClientSize.Width - nThumbWidth, home_h)
            picThumbnail.SetBounds(0, home_top, nThumbWidth, home_h)
            SetTScrollRange()
        Else
            picHome.SetBounds(0, home_top, ClientSize.Width, home_h)
            picThumbnail.Visible = False
        End If

        ' From here on, home_w and home_h hold the canvas size. X and Y are never assigned and
        ' stay 0, so newT and newL are just how far the canvas exceeds the viewport.
        pic_w = picHome.ClientSize.Width
        pic_h = picHome.ClientSize.Height

        home_w = picCanvas.ClientSize.Width
        home_h = picCanvas.ClientSize.Height

        newT = home_h - (pic_h - Y)

        ' A negative excess means the canvas fits on that axis. Clamping it to 0 also turns
        ' scrolling off for that axis through bCanVScroll and bCanHScroll.
        If newT < 0 Then newT = 0
        newL = home_w - (pic_w - X)
        If newL < 0 Then newL = 0

        SetVScrollRange()
        SetHScrollRange()

        bCanHScroll = newL > 0
        bCanVScroll = newT > 0

        ' An axis where the canvas fits is centred. For example, a canvas 400 high in a 600
        ' viewport gives an excess of -200, so Top becomes -(-200)/2 = 100. An axis that overflows
        ' starts at 0.
        If newT = 0 And newL = 0 Then
            picCanvas.Location = New Point(CInt2((-(home_w - (pic_w - X))) / 2), CInt2((-(home_h - (pic_h - Y))) / 2))
        Else
            If newT = 0 Then
                picCanvas.Location = New Point(0, CInt2((-(home_h - (pic_h - Y))) / 2))
            ElseIf newL = 0 Then
                picCanvas.Location = New Point(CInt2((-(home_w - (pic_w - X))) / 2), 0)
            Else
                picCanvas.Location = New Point(0, 0)
            End If
        End If


        ' Four toolbar groups and their separators are hidden in steps as the client width drops
        ' to or below nWindowWidth1 through nWindowWidth4. The redraw and the canvas focus happen
        ' only while the form is visible.
        If Me.Visible Then
            'ツールアイコン
            Dim bVisible As Boolean
            Dim nWidth As Integer = Me.ClientSize.Width
            bVisible = nWidth > nWindowWidth1
            btnMoveLeft.Visible = bVisible
            btnMoveRight.Visible = bVisible
            btnMoveUp.Visible = bVisible
            btnMoveDown.Visible = bVisible
            Me.ToolStripSeparator71.Visible = bVisible

            bVisible = nWidth > nWindowWidth2
            btnVertexAdd.Visible = bVisible
            btnVertexBind.Visible = bVisible
            btnVertexDivide.Visible = bVisible
            btnVertexRemove.Visible = bVisible
            Me.ToolStripSeparator72.Visible = bVisible

            bVisible = nWidth > nWindowWidth3
            btnFlipLR.Visible = bVisible
            btnFlipUD.Visible = bVisible
            btnRotateL.Visible = bVisible
            btnRotateR.Visible = bVisible
            Me.ToolStripSeparator77.Visible = bVisible

            bVisible = nWidth > nWindowWidth4
            btnSelectAlternate.Visible = bVisible
            btnFrontMost.Visible = bVisible
            btnBackMost.Visible = bVisible
            btnGroup.Visible = bVisible
            btnUngroup.Visible = bVisible
            btnRegroup.Visible = bVisible
            Me.ToolStripSeparator76.Visible = bVisible

            Redraw(False)
            picCanvas.Focus()
        End If
    End Sub
	
	''' <summary>
	''' Returns the zero-based page for the nIndex-th entry (counting from 0) of a comma list. It
	''' returns -1 when the list runs out or when the number is below 1 or above MfPageMax + 1.
	''' Leading commas are stripped on each round, so empty entries are skipped: "3,,5" with nIndex
	''' 1 drops "3,", then the stray comma, and reads 5, giving 4.
	''' </summary>
	Private Function GetPage(ByVal plist As String, ByVal nIndex As Integer) As Integer
		Dim nPage As Integer
		Dim nPos As Integer
		
		Do 
			plist = LTrim(plist)
			If VB.Left(plist, 1) = "," Then
				plist = Mid(plist, 2)
			Else
				If nIndex = 0 Then
					' Val reads only the leading number, so an entry such as "3-5" yields 3.
					nPage = CInt2(Val(plist))
					If 0 < nPage And nPage - 1 <= MfPageMax Then
						GetPage = nPage - 1
					Else
						GetPage = -1
					End If
					Exit Function
				Else
					nPos = InStr(plist, ",")
					If nPos = 0 Then
						GetPage = -1
						Exit Function
					Else
						plist = Mid(plist, nPos + 1)
						nIndex = nIndex - 1
					End If
				End If
			End If
		Loop 
	End Function
	
    'メニュー項目
    Private Sub MenuPage_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPage.DropDownOpening

        ' Errors in the body are ignored so that the menu still opens.
        On Error Resume Next

        Dim bPage1 As Boolean

        ' An unfinished drawing is ended through the canvas double-click handler, and the pointer
        ' tool is selected, before any menu state is computed.
        If bDrawFlag Then picCanvas_DoubleClick(Nothing, Nothing)

        FigTypeTask(FigTypeConstants.FIG_POINTER)

        '先頭ページ
        MenuTopPage.Enabled = MfPage > 0
        MenuPrevPage.Enabled = MfPage > 0

        '次ページ
        MenuNextPage.Enabled = MfPage < MfPageMax
        MenuLastPage.Enabled = MfPage < MfPageMax
        MenuMovePage.Enabled = MfPageMax > 0

        MenuMovePage_Top.Enabled = MfPage > 0
        MenuMovePage_Prev.Enabled = MfPage > 0

        '次ページ
        MenuMovePage_Next.Enabled = MfPage < MfPageMax
        MenuMovePage_Last.Enabled = MfPage < MfPageMax
        MenuUpdateThumbnail.Enabled = nShowThumbnail > 0

        MenuThisPagePrintable.Checked = MfCollection(MfPage).Printable
        MenuThisPageMaster.Checked = MfCollection(MfPage).Master

        'ページ削除

        bPage1 = MfCollection(MfPage).Count > 0

        ' Deleting is offered when there is more than one page or the current page holds objects.
        ' The copy commands below need a non-empty page.
        MenuDeletePage.Enabled = MfPageMax > 0 Or bPage1
        'ページコピー
        MenuAddPageCopy.Enabled = bPage1

        '複数ページ編集
        MenuMultiPageEdit.Enabled = MfPageMax > 0
        'ページ集約
        MenuCombinePages.Enabled = MfPageMax > 0
        '複数ページから選択したオブジェクトを集める
        MenuMultiCopy.Enabled = bPage1 And MfPageMax > 0

        'ページコピー
        MenuCopyPage.Enabled = bPage1

        'ページ貼付けはデータが取り込めている場合のみ有効になる
        MenuPastePage.Enabled = CanPasteFromClipboard()

        '複数ページ選択メニュー
        MenuPageListClear.Enabled = Len(sGetPageList) > 0
        ' The page number is wrapped in commas so that page 1 does not match inside ",11,". This
        ' expects AnalyzePage to put commas on both sides of each number. Removal is offered
        ' exactly when adding is not.
        MenuPageListAdd.Enabled = InStr(AnalyzePage(sGetPageList), "," & CStr(MfPage + 1) & ",") = 0
        MenuPageListDelete.Enabled = Not MenuPageListAdd.Enabled

    End Sub
	
	
	''' <summary>
	''' Copies every top-level object with the same kind and bounds as the active object, from each
	''' listed page, into a fresh ClipCollection, then hands that collection to the clipboard. A
	''' first pass only checks that such an object exists. The second pass applies the colour, style
	''' and marker filters chosen in frmMultiCopy.
	''' </summary>
	Private Sub DoGetPageObject()
		
		Dim mNewGroup As MfMake
		Dim plist As String
		Dim mf As MfMake
		Dim mgsub As MfMake
		Dim n As Integer
		Dim l As Integer
		Dim m As Integer
		Dim fLineColor, fLineStyle, fMarker, fMColor As Boolean
		Dim nLeft, nTop, nRight, nBottom As Single
		Dim bfMatch, bFound As Boolean
		Dim nColor, nStyle As Integer
		Dim bfMarker As Boolean
		Dim nmColor As Integer
		Dim sFund As String
		Dim sMarkerFund As String
		Dim nmfm As Integer
		
		' Without an active object there is nothing to match against, so a usage message is shown
		' instead.
		If MfActive Is Nothing Then
			GMsgBox("このコマンドはアクティブオブジェクトと同じ種類、同じ配置のオブジェクトを複数のページからコピーします。" & "<BR>" & "主に複数のページに描画した直線オブジェクトのグループなどをコピーしてまとめるときに使います。" & "<BR 2>" & "オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		plist = sGetPageList
		' An empty stored list defaults to all pages; with MfPageMax 4 it becomes "1-5".
		If Len(plist) = 0 Then
			plist = "1-" & CStr(MfPageMax + 1)
		End If
		
		With frmMultiCopy
			CenterAlign(frmMultiCopy, DLG_VERTPOS.DVP_Center)
            .txtPages.Text = plist
            ' Cancel or blank text ends the command. Otherwise the normalized text is kept in
            ' sGetPageList, which is reused next time and by the page menu.
            If .ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
			If Len(Trim(.txtPages.Text)) = 0 Then Exit Sub
			sGetPageList = Narrow(.txtPages.Text)
			fLineColor = .chkLColorMatch.Checked
			fLineStyle = .chkLStyleMatch.Checked
			fMarker = .chkMarkerMatch.Checked
			fMColor = .chkMColorMatch.Checked
		End With
		Application.DoEvents()
		
		'指定したオブジェクトと同じ種類・同じ配置の存在するページがあるか調べます。
		With MfActive
            ' The reference bounds, name, colour and style come from the active object. For a
            ' "gline" with children, the colour and style come from its first child instead. A
            ' marker is recorded only when that child's own first child is a line marker.
            nLeft = .MinX
            nRight = .MaxX
            nTop = .MinY
            nBottom = .MaxY
            sFund = .GetName()
            nStyle = .LineStyle
            nColor = .LineColor
            If sFund = "gline" Then
                If .ChildrenCount > 0 Then
                    mgsub = .Children.Item(1)
                    nStyle = mgsub.LineStyle
                    nColor = mgsub.LineColor
                    If mgsub.ChildrenCount > 0 Then
                        If mgsub.Children.Item(1).IsLineMarker Then
                            nmColor = mgsub.Children.Item(1).LineColor
                            nmfm = mgsub.Children.Item(1).FillColor
                            bfMarker = True
                            If mgsub.Children.Item(1).FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                sMarkerFund = mgsub.Children.Item(1).FundType
                            End If
                        End If
                    End If
                    mgsub = Nothing
                End If
            End If
		End With
		
		plist = sGetPageList
		' The first character of the AnalyzePage result is dropped, and each number is then read
		' up to the next comma. The loop ends when no comma remains, so a number is read only if a
		' comma follows it. Out-of-range page numbers are skipped.
		Dim pli As String = Mid(AnalyzePage(plist), 2)
		Do While True
			n = InStr(pli, ",")
			If n = 0 Then Exit Do
			l = CInt2(Val(VB.Left(pli, n - 1))) - 1
			pli = Mid(pli, n + 1)
			' m counts matches on one page. The scan stops early once a page has two or more
			' matches and otherwise runs through the whole list, while bFound records whether any
			' match was seen.
			If 0 <= l And l <= MfPageMax Then
                '指定されたページにアクティブオブジェクトと同じ
                '種類、同じ配置のMf1オブジェクトがあればよい。
				m = 0
                For Each mf In MfCollection(l)
                    With mf
                        'アクティブオブジェクトと同じ種類同じ配置。
                        If .NoParent AndAlso .PosSizeMatch(nLeft, nTop, nRight, nBottom, False) AndAlso .GetName() = sFund Then
                            bFound = True
                            m = m + 1
                        End If
                    End With
                Next mf
				If m >= 2 Then
					Exit Do
				End If
			End If
		Loop 
		If Not bFound Then
			GMsgBox("アクティブオブジェクトと同じ種類、同じ配置のオブジェクトはありません。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		' Previously held clip pages are erased and ClipCollection is replaced before the second
		' pass fills it.
		If pubClipPageCount > 0 Then EraseClipPageCollection()
		'最初に解空間をつくります。
		ClipCollection = New MfPageObj
		
        pli = Mid(AnalyzePage(plist), 2)
        Do While True
            n = InStr(pli, ",")
            If n = 0 Then Exit Do
            l = CInt2(Val(VB.Left(pli, n - 1))) - 1
            pli = Mid(pli, n + 1)
            If 0 <= l And l <= MfPageMax Then
                For Each mf In MfCollection(l)
                    '指定されたページにアクティブオブジェクトと同じ
                    '種類、同じ配置のMf1オブジェクトがあればよい。
                    'bfMatchは所定のマッチングを取ったか否か。
                    With mf
                        'アクティブオブジェクトと同じ種類同じ配置。
                        If .NoParent AndAlso .PosSizeMatch(nLeft, nTop, nRight, nBottom, False) AndAlso .GetName() = sFund Then
                            'マッチング。
                            bfMatch = True
                            ' For a gline, the filters compare its first child's line colour and
                            ' style. Marker checks run only when the active object had a marker,
                            ' and in that case a candidate without a line-marker child fails.
                            If .GetName() = "gline" Then
                                If .ChildrenCount > 0 Then
                                    mgsub = .Children.Item(1)
                                    If fLineColor Then
                                        If mgsub.LineColor <> nColor Then
                                            bfMatch = False
                                        End If
                                    End If
                                    If fLineStyle Then
                                        If CInt(mgsub.LineStyle) <> nStyle Then
                                            bfMatch = False
                                        End If
                                    End If
                                    If bfMarker Then
                                        If mgsub.ChildrenCount > 0 Then
                                            If mgsub.Children.Item(1).IsLineMarker Then
                                                ' fMarker requires a fundamental figure with the
                                                ' same FundType. fMColor requires the same marker
                                                ' line colour and fill colour.
                                                If fMarker Then
                                                    If mgsub.Children.Item(1).FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then
                                                        bfMatch = False
                                                    End If
                                                    If mgsub.Children.Item(1).FundType <> sMarkerFund Then
                                                        bfMatch = False
                                                    End If
                                                End If
                                                If fMColor Then
                                                    If mgsub.Children.Item(1).LineColor <> nmColor Then
                                                        bfMatch = False
                                                    End If
                                                    If mgsub.Children.Item(1).FillColor <> nmfm Then
                                                        bfMatch = False
                                                    End If
                                                End If
                                            Else
                                                bfMatch = False
                                            End If
                                        Else
                                            bfMatch = False
                                        End If
                                    End If
                                    mgsub = Nothing
                                Else
                                    ' A gline with no children never matches.
                                    bfMatch = False
                                End If
                            Else
                                ' Other kinds compare their own colour and style against the
                                ' reference.
                                If fLineColor Then
                                    If .LineColor <> nColor Then
                                        bfMatch = False
                                    End If
                                End If
                                If fLineStyle Then
                                    If CInt(.LineStyle) <> nStyle Then
                                        bfMatch = False
                                    End If
                                End If
                            End If
                            If bfMatch Then
                                '解空間へコピー。
                                mNewGroup = New MfMake
                                ' Each copy is selected, and only the copy of MfActive itself is
                                ' marked active.
                                .CopyGroup(mNewGroup)
                                mNewGroup.Selected = True
                                If mf Is MfActive Then
                                    mNewGroup.Activate = True
                                Else
                                    mNewGroup.Activate = False
                                End If
                                ClipCollectionAddGroup(mNewGroup)
                            End If
                        End If
                    End With
                Next mf
            End If
        Loop

        '解空間を渡す処理。
        If ClipCollection.Count > 0 Then
            ClipboardSetLink(Me, LinkInfo)
            CopyFromNowhere = True
        End If

	End Sub
	
	''' <summary>
	''' Adds children before their parent through recursion, so a group holding a line that holds a
	''' marker is added as marker, line, group, each under its own Key.
	''' </summary>
	Private Sub ClipCollectionAddGroup(ByVal mNewGroup As MfMake)
		Dim mg As MfMake
		'再帰呼び出しでデータコレクションを追加。
		If mNewGroup.ChildrenCount > 0 Then
			For Each mg In mNewGroup.Children
				ClipCollectionAddGroup(mg)
			Next mg
		End If
		ClipCollection.Add(mNewGroup, mNewGroup.Key, Nothing, Nothing)
	End Sub
	
	
	''' <summary>
	''' Returns the menu item text without its access-key suffix and without one parenthesised part.
	''' For example, "Circle(C)(&amp;C)" is cut to "Circle(C)" and then becomes "Circle". Text
	''' containing f(x) or f(t) keeps its parentheses.
	''' </summary>
	Private Function GetMenuName(ByVal m As Object) As String
		Dim p1 As String
		Dim n1 As Integer
		Dim n2 As Integer
		
		p1 = CType(m, System.Windows.Forms.ToolStripMenuItem).Text
		n1 = InStr(p1, "(&")
		If n1 > 0 Then p1 = VB.Left(p1, n1 - 1)
		
		If p1 Like "*f(x)*" Then
			GetMenuName = p1
			Exit Function
		End If
		If p1 Like "*f(t)*" Then
			GetMenuName = p1
			Exit Function
		End If
		
		
		n1 = InStr(p1, "(")
		If n1 > 0 Then
			' Only the first "(" and the first ")" after it are removed; an unmatched "(" leaves
			' the text unchanged.
			n2 = InStr(n1, p1, ")")
			If n2 > 0 Then
				p1 = VB.Left(p1, n1 - 1) & Mid(p1, n2 + 1)
			End If
		End If
		
		GetMenuName = p1
	End Function

    ''' <summary>
    ''' Sets the thumbnail scroll range, counted in rows. tH is the row height: the thumbnail width
    ''' 50 + 50 * nShowThumbnail, scaled by CanvasHeight / CanvasWidth, plus 2. CanvasWidth must be
    ''' nonzero; with nShowThumbnail 1 and a 1000 by 500 canvas, tH = 100 * 0.5 + 2 = 52.
    ''' </summary>
    Private Sub SetTScrollRange()
        Dim ch As Integer
        Dim tH As Integer
        Dim tHn As Integer
        Dim nUD As Integer
        Dim n As Integer

        tH = CInt2((50 + 50 * nShowThumbnail) * CanvasHeight / CanvasWidth) + 2
        With picThumbnail.ClientSize
            ch = .Height
        End With
        nUD = MfPageMax \ nColsThumbnail + 1
        With iTScroll
            .cbSize = Len(iTScroll)
            .nMin = 0
            tHn = 0

            n = 0
            ' nMax counts how many rows must scroll away before the rest fits. For example, 5 rows
            ' of 102 in a 300 pixel pane give 510, 408 and 306, all at least 300, then 204, so
            ' nMax is 3. When all rows fit, nMax is 0, but an exact fit still counts one step
            ' because of >=.
            Do While n + nUD * tH >= ch
                n = n - tH
                tHn = tHn + 1
            Loop
            .nMax = tHn

            ' An out-of-range nPos is clamped and the inner offset recomputed. Thumbnails are
            ' redrawn in every case before the scroll info is written.
            If .nPos > .nMax Then
                .nPos = .nMax
                .fMask = 13
                nThumbnailInnerTop = -.nPos * (imgThumbnail(0).Height + 2)
            ElseIf .nPos < 0 Then
                .nPos = 0
                .fMask = 13
                nThumbnailInnerTop = -.nPos * (imgThumbnail(0).Height + 2)
            Else
                .fMask = 9
            End If
            ShowThumbnails()
        End With
        SetScrollInfo(picThumbnailHwnd, SB_VERT, iTScroll, 1)

    End Sub
	
	''' <summary>
	''' Jumps the thumbnail pane to row nPos, turning negatives into 0, and redraws it. The offset
	''' uses the computed row height tH, and the value is not clamped at the top end here.
	''' </summary>
	Private Sub SetTScrollPos(ByVal nPos As Integer)
		Dim tH As Integer

        If nPos < 0 Then nPos = 0
		
		tH = CInt2((50 + 50 * nShowThumbnail) * CanvasHeight / CanvasWidth) + 2
		With iTScroll
			.cbSize = Len(iTScroll)
			.nPos = nPos
			.fMask = 12
			nThumbnailInnerTop = -.nPos * tH
            ShowThumbnails()
		End With
		SetScrollInfo(picThumbnailHwnd, SB_VERT, iTScroll, 1)
	End Sub
	
    Private Sub picThumbnail_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles picThumbnail.Scroll
        Dim n As Integer

        ' Scrolling is ignored while a file is opening, and errors are skipped.
        If bFileOpening Then Exit Sub

        On Error Resume Next

        If e.ScrollOrientation = Windows.Forms.ScrollOrientation.VerticalScroll Then
            If Me.ActiveControl IsNot picThumbnail Then
                picThumbnail.Focus()
            End If
            With iTScroll
                .cbSize = Len(iTScroll)
                .fMask = 28
                GetScrollInfo(picThumbnailHwnd, SB_VERT, iTScroll)
                n = .nPos
                Select Case e.Type
                    Case System.Windows.Forms.ScrollEventType.First
                        .nPos = .nMin
                    Case System.Windows.Forms.ScrollEventType.Last
                        .nPos = .nMax
                    ' Arrow clicks and page clicks both move exactly one row.
                    Case System.Windows.Forms.ScrollEventType.SmallDecrement
                        .nPos = n - 1
                    Case System.Windows.Forms.ScrollEventType.SmallIncrement
                        .nPos = n + 1
                    Case System.Windows.Forms.ScrollEventType.LargeDecrement
                        .nPos = n - 1
                    Case System.Windows.Forms.ScrollEventType.LargeIncrement
                        .nPos = n + 1
                    Case System.Windows.Forms.ScrollEventType.ThumbPosition, System.Windows.Forms.ScrollEventType.ThumbTrack
                        .nPos = .nTrackPos
                End Select
                ' The read-back gives the position the window kept, and the pane is redrawn only
                ' when that position differs from the starting row n.
                If .nPos < 0 Then .nPos = 0
                SetScrollInfo(picThumbnailHwnd, SB_VERT, iTScroll, 1)
                GetScrollInfo(picThumbnailHwnd, SB_VERT, iTScroll)
                If n <> .nPos Then
                    nThumbnailInnerTop = -.nPos * (imgThumbnail(0).Height + 2)
                    If bFileOpening Then
                    Else
                        ShowThumbnails()
                    End If
                End If
            End With
        End If

    End Sub

    Private Sub MenuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Me.Close()
    End Sub

    Private Sub MenuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
        DoMenuAbout()
    End Sub

    Private Sub DoMenuAbout()
        With frmVersion
            .Location = New Point(CInt2(Me.Left + (Me.Width - .Width) / 2), CInt2(Me.Top + (Me.Height - .Height) / 3))
            .ShowDialog(Me)
        End With
    End Sub

    ''' <summary>
    ''' Only records the new bounds and arms timResize. Events before load, while minimized, or with
    ''' unchanged bounds do nothing, so the layout work is deferred to the timer.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If pubFormLoaded = False Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        If Me.Bounds.Equals(rectLastFormBounds) Then Exit Sub
        rectLastFormBounds = Me.Bounds
        timResize.Enabled = True
    End Sub

    Private Sub timResize_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timResize.Tick

        ' While the left button is down, GetAsyncKeyState is negative and the timer keeps ticking
        ' without work. Layout therefore runs once, after a drag ends.
        If GetAsyncKeyState(VK_LBUTTON) < 0 Then Exit Sub
        timResize.Enabled = False
        ' A zero CanvasWidth is skipped because SetTScrollRange divides by it.
        If CanvasWidth = 0 Then Exit Sub
        ThumbnailRender(MfPage)
        ' The second call works from the sizes that the first call's bounds and scroll ranges left
        ' behind.
        ResizeTask()
        ResizeTask()
        ThumbnailFocus(MfPage)
        ' A checked window-fit zoom is applied again through its own menu item.
        If PopupMenuZoom_Window.Checked Then
            PopupMenuZoom_Window.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Compares the low, middle and high bytes of two colours, and is true only when every byte
    ''' differs by at most iDist. For example, bytes 255 and 100 with iDist 100 differ by 155, so
    ''' the result is False.
    ''' </summary>
    Private Function ColorNear(ByVal c1 As Integer, ByVal c2 As Integer, ByVal iDist As Integer) As Boolean
        Dim r As Integer
        r = (c1 And &HFF) - (c2 And &HFF)
        If r < -iDist Or r > iDist Then ColorNear = False : Exit Function
        r = ((c1 And &HFF00) >> 8) - ((c2 And &HFF00) >> 8)
        If r < -iDist Or r > iDist Then ColorNear = False : Exit Function
        r = ((c1 And &HFF0000) >> 16) - ((c2 And &HFF0000) >> 16)
        If r < -iDist Or r > iDist Then ColorNear = False : Exit Function
        ColorNear = True
    End Function

    ''' <summary>
    ''' Looks along column ix, within 10 * ZoomCanvas pixels below and above iy, for a vertical run
    ''' of pixels within 100 per byte of cGetColor, and returns the run's midpoint or -1. ix must
    ''' lie inside the bitmap, and bmph bounds the downward scan.
    ''' </summary>
    Private Function TraceY(ByVal bmp As System.Drawing.Bitmap, ByVal bmph As Integer, ByVal ix As Integer, ByVal iy As Integer) As Single
        Dim bHit As Boolean
        Dim i, ny, ny1, ny2 As Integer
        For i = 0 To CInt2(10 * ZoomCanvas)
            ny = iy + i
            If ny >= bmph Then Exit For
            If ColorNear(System.Drawing.ColorTranslator.ToOle(bmp.GetPixel(ix, ny)), cGetColor, 100) Then
                If bHit Then
                    ny2 = ny
                Else
                    ny1 = ny
                    ny2 = ny
                    bHit = True
                End If
            Else
                If bHit Then Exit For
            End If
        Next
        ' The upward scan starts at iy - 1 and extends ny1 while hits continue, stopping at the
        ' first miss after a hit.
        For i = 1 To CInt2(10 * ZoomCanvas)
            ny = iy - i
            If ny < 0 Then Exit For
            If ColorNear(System.Drawing.ColorTranslator.ToOle(bmp.GetPixel(ix, ny)), cGetColor, 100) Then
                If bHit Then
                    ny1 = ny
                Else
                    ny1 = ny
                    ny2 = ny
                    bHit = True
                End If
            Else
                If bHit Then Exit For
            End If
        Next
        ' For example, near-colour pixels at rows 48 to 53 with iy 50 give ny1 48 and ny2 53, so
        ' the result is 50.5.
        If bHit Then TraceY = 0.5 * (ny1 + ny2) Else TraceY = -1
    End Function

End Class
