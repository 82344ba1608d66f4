' Handles a group of editor commands: the paged shortcut-key help, dropping picture files onto the
' canvas as rectangles, the folder preview window, thumbnail menu states, and matching the start
' and end coordinates of connected line and curve objects. It also holds small helpers for spell
' checking through Word, application-folder paths and copying letter case. The menu handlers share
' one order of calls: set pubDialogTitle, run the matching Do routine with errors suppressed, then
' call EndMenu. The editing routines work on the current page's objects in MfCollection(MfPage),
' take an undo snapshot before changing anything, and set bEditFlag after a change that succeeds.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'＜オプション設定関連＞
	Private LastOpenDir As String 'メニューの[ファイルのオープン]で使用するフォルダの初期値
	
	
	''' <summary>
	''' The Tick handler expects Tag to hold a file path and the timer to be enabled by code
	''' elsewhere, so the file opens on a later message-loop pass rather than inside the caller.
	''' </summary>
	Friend WithEvents timFolderView As System.Windows.Forms.Timer
	
	''' <summary>
	''' Shows four help pages through the shared frmMsgBox. Close or Cancel on any page leaves the
	''' loop at once. OK on page 4 does not meet the Loop Until test, so it wraps back to page 1,
	''' and the loop ends only when the user closes or cancels.
	''' </summary>
	Private Sub DoMenuShortCut()
		Dim title As String = "ショートカット キーの一覧"
		' str1 and str2 are joined into the eight arrow-key lines on page 4 to build each
		' description.
		Dim str1 As String = "ガイド線よりも"
		Dim str2 As String = "のオブジェクトを"
		With frmMsgBox
			Do
				.cmdOK.Text = "次項"
				.HelpHtml = "shortcutkeys"
				GMsgBox("<DEF T <LTEXT 18>>Ctrl+A<T>すべて選択<BR>Ctrl+Shift+A<T>選択状態の反転<BR>Ctrl+B<T>太字<BR>Ctrl+Shift+B<T>元に戻すバッファのクリア<BR>Ctrl+C<T>コピー<BR>Ctrl+Shift+C<T>追加コピー<BR>Ctrl+Alt+C<T>頂点データをクリップボードにコピー<BR>Ctrl+D<T>データを貼り付けて直線オブジェクトを作成<BR>Ctrl+Shift+D<T>ファイルから直線オブジェクトを作成<BR>Ctrl+E<T>種類を指定して選択解除<BR>Ctrl+Shift+E<T>アクティブオブジェクトと種類が異なる<BR><T>オブジェクトの選択解除<BR>Ctrl+F<T>検索<BR>Ctrl+Shift+F<T>置換<BR>Ctrl+G<T>グループ化<BR>Ctrl+Shift+G<T>グループの境界長方形の変更<BR>Ctrl+Alt+G<T>記録した位置とサイズでグループ化<BR>Ctrl+H<T>グループ解除<BR>Ctrl+Shift+H<T>グループを解除して個別化<BR>Ctrl+I<T>斜体<BR>Ctrl+J<T>前の接続オブジェクトを選択<BR>Ctrl+K<T>次の接続オブジェクトを選択<BR>Ctrl+Shift+K<T>リンク貼り付けで直線オブジェクトを作成<BR>Ctrl+L<T>図形をロック<BR>Ctrl+M<T>全画面表示<BR>Ctrl+N<T>新規ファイル作成<BR>Ctrl+Shift+N<T>メタファイルコンポーザを新規に起動<BR>", MsgBoxStyle.OkCancel, title & "(1/4)")
				If .ReturnClose Or .ReturnCancel Then
					Exit Do
				End If
				
				.HelpHtml = "shortcutkeys"
				GMsgBox("<DEF T <LTEXT 18>>Ctrl+O<T>ファイルを開く<BR>Ctrl+P<T>現在の始点を削除<BR>Ctrl+Q<T>現在の終点を削除<BR>Ctrl+R<T>再グループ化<BR>Ctrl+S<T>ファイルの上書き保存<BR>Ctrl+Shift+S<T>名前を付けて保存<BR>Ctrl+T<T>接続オブジェクト全体の選択<BR><T>またはテキストの編集<BR>Ctrl+U<T>下線<BR>Ctrl+V<T>貼り付け<BR>Ctrl+Shift+V<T>スタイルの貼り付け<BR>Ctrl+Alt+V<T>ガイド線の位置に貼り付け<BR>Ctrl+W<T>始点と終点の交換<BR>Ctrl+Shift+W<T>終点と始点を結ぶ<BR>Ctrl+X<T>切り取り<BR>Ctrl+Y<T>やり直し<BR>Ctrl+Z<T>元に戻す<BR><BR>^ (キャレット)<T>ガイド線表示の切り替え<BR>. (ピリオド)<T>グリッド表示の切り替え<BR>, (カンマ)<T>ガイド線をマウス座標に移動<BR>: (コロン)<T>ガイド線を2直線の交点に移動<BR>* (乗算キー)<T>座標軸上でガイド線の位置を取得/設定<BR>\<T>同じ位置の次のオブジェクトを選択<BR>[<T>最前面に移動<BR>]<T>最背面に移動<BR>@<T>ガイド線を始点または終点に交互に移動<BR>Shift+@<T>ガイド線をインデックスで指定した頂点に移動<BR>", MsgBoxStyle.OkCancel, title & "(2/4)")
				If .ReturnClose Or .ReturnCancel Then
					Exit Do
				End If
				
				.HelpHtml = "shortcutkeys"
				GMsgBox("<DEF T <LTEXT 18>>F1<T>ヘルプの表示<BR>F2<T>直前の[頂点][変形][整列]メニューの繰り返し<BR><T>テキストボックスの入力支援<BR>Shift + F2<T>Ctrlロックの切り替え<BR>F3<T>次を検索<BR>F4, Shift+F4<T>各頂点がガイド線の交点に一致するように<BR><T>アクティブオブジェクトを移動<BR>F5<T>図形の設定（ダブルクリックと同じ）<BR>Shift+F5<T>メインウィンドウを非表示にする<BR>F6, Shift+F6<T>位置とサイズの記録および適用<BR>F7, Shift+F7<T>ガイド線をアクティブオブジェクトとの交点に移動<BR>F8<T>グリッドに合わせるかどうかの切り替え<BR>F9, Shift+F9<T>ガイド線をアクティブオブジェクトの各頂点に移動<BR>F10<T>メニューのアクティブ化<BR>Shift+F10<T>ポップアップメニューの表示", MsgBoxStyle.OkCancel, title & "(3/4)")
				If .ReturnClose Or .ReturnCancel Then
					Exit Do
				End If
				
				.HelpHtml = "shortcutkeys"
				GMsgBox("<DEF T <LTEXT 18>>Tab<T>次のオブジェクトを選択<BR>Shift+Tab<T>前のオブジェクトを選択<BR>Return<T>アクティブオブジェクトだけを選択<BR><BR>PageUp<T>前ページを表示<BR>PageDown<T>次ページを表示<BR>Home<T>最初のページを表示<BR>End<T>最後のページを表示<BR><BR>Ctrl+[+]<T>表示倍率を上げる<BR>Ctrl+ホイール[↑]<T>表示倍率を上げる<BR>Ctrl+[-]<T>表示倍率を下げる<BR>Ctrl+ホイール[↓]<T>表示倍率を下げる<BR><BR>[↑][↓][←][→]<T>選択オブジェクトの移動<BR>Shift+[↑][↓][←][→]<T>選択オブジェクトを10倍大きく移動<BR>Ctrl+(Shift)+[↑]<T>水平" & str1 & "上側" & str2 & "上に移動<BR>Ctrl+(Shift)+[↓]<T>水平" & str1 & "下側" & str2 & "下に移動<BR>Ctrl+(Shift)+[←]<T>垂直" & str1 & "左側" & str2 & "左に移動<BR>Ctrl+(Shift)+[→]<T>垂直" & str1 & "右側" & str2 & "右に移動<BR>Alt+(Shift)+[↑]<T>水平" & str1 & "下側" & str2 & "上に移動<BR>Alt+(Shift)+[↓]<T>水平" & str1 & "上側" & str2 & "下に移動<BR>Alt+(Shift)+[←]<T>垂直" & str1 & "右側" & str2 & "左に移動<BR>Alt+(Shift)+[→]<T>垂直" & str1 & "左側" & str2 & "右に移動", MsgBoxStyle.OkCancel, title & "(4/4)")
			Loop Until .ReturnClose Or .ReturnCancel
			' frmMsgBox is a shared form, so the OK button caption that was changed to the
			' next-page label must be put back for later message boxes.
			.cmdOK.Text = "OK"
		End With
	End Sub

    ''' <summary>
    ''' キャンバスへのピクチャーのドラッグ＆ドロップ
    ''' </summary>
    Private Function DropOnCanvas(ByVal f As String, ByVal X As Single, ByVal Y As Single) As Boolean '戻り値はオブジェククト化されたか否か
        ' A file that is not a graphic returns False, which reports that no object was created.
        If Not IsGraphicFileName(f) Then Exit Function

        '[定型オブジェクトの挿入]モードに切り替えて新規オブジェクトを作る
        Dim mfp As New MfPicture
        mfp.LoadFile(f)

        ' When the collection already holds this picture name, choice 0 keeps the existing entry
        ' and the new object uses that entry by name. Choice 1 swaps in the newly loaded picture
        ' for every object that shares the name. Any other choice returns True without creating an
        ' object.
        If MfPicCollection.Contains(mfp.PictureName) Then
            BringToFront()
            Select Case ChooseBoxEx("ピクチャーのドラッグ＆ドロップ", "同名・同サイズのピクチャーがあります。", "既存のピクチャーを使用(&U)*|既存のピクチャーを変更せずにそのまま使用します。", "上書き(&O)|既存のピクチャーを破棄して上書きします。同じピクチャーを使用しているオブジェクトが影響を受けます。", "キャンセル#")
                Case 0
                Case 1
                    MfPicCollection.Remove(mfp.PictureName)
                    MfPicCollection.Add(mfp, mfp.PictureName)
                Case Else
                    DropOnCanvas = True
                    Exit Function
            End Select
        Else
            MfPicCollection.Add(mfp, mfp.PictureName) 'コレクションに追加

        End If

        ' Converts the drop point from zoomed screen units to canvas units before snapping. For
        ' example, at zoom 2 a drop at (300, 200) becomes (150, 100), and AdjustToGrid then moves
        ' it to the grid.
        X = X / ZoomCanvas
        Y = Y / ZoomCanvas
        AdjustToGrid(X, Y)

        ' Deselects every object on the page so the new rectangle ends up as the only selected
        ' object.
        For Each mf As MfMake In MfCollection(MfPage)
            mf.Selected = False
        Next
        Dim mfwNew As New MfMake
        With mfwNew
            .PictureName = mfp.PictureName 'ピクチャー使用オプション

            .FigType = FigTypeConstants.FIG_FUNDAMENTAL '定型図形＝FIG_FUNDAMENTAL
            .FundType = "rect"
            .Isotropic = True

            .GVAlign = frmFund.GetGVAlign() 'グリッドに合わせるかどうか

            .LineStyle = LineStyleConstants.Invisible
            .FillStyle = FillStyleConstants.FSTransparent
        End With

        ' Builds a 100 by 100 square from the snapped point, going right, down, then left. From
        ' (150, 100) the corners are (150,100), (250,100), (250,200) and (150,200). FuncRange and
        ' CalcPoints run only after all four vertices exist.
        mfwNew.AddData(X, Y)
        mfwNew.AddData(X + 100, Y)
        mfwNew.AddData(X + 100, Y + 100)
        mfwNew.AddData(X, Y + 100) '長方形完成
        mfwNew.FuncRange()
        mfwNew.CalcPoints()
        mfwNew.Selected = True
        'カーソルの近くにオブジェクトを作成
        AddMfItem(mfwNew)
        SetMfActive(mfwNew, False)
        Redraw()
        bEditFlag = True

        Return True
    End Function

	Private Sub MenuPreviewOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPreviewOpen.Click
		' Ignored while a file is being opened. Any exception from the dialog is swallowed, so
		' EndMenu still runs.
		If bFileOpening Then Exit Sub
		pubDialogTitle = GetMenuName(eventSender)
		Try
            DoMenuPreviewOpen()
        Catch ex As Exception

        End Try
		EndMenu()
	End Sub
	
	Private Sub DoMenuPreviewOpen()
		Dim fld As String
		Dim pos As Integer
		' Chooses the starting folder for the browse dialog. It uses the folder of the current
		' file, with the part from the last separator removed. Otherwise it uses LastOpenDir if
		' that folder still exists. If neither applies, fld stays Nothing.
		If Len(pubCommonFileName) > 0 Then
			pos = InStrRev(pubCommonFileName, IO.Path.DirectorySeparatorChar)
			If pos > 0 Then
				fld = Strings.Left(pubCommonFileName, pos - 1)
			End If
		ElseIf System.IO.Directory.Exists(LastOpenDir) Then 
			fld = LastOpenDir
		End If
		
		Dim folder As String
		folder = BrowseForFolder(Me, "ディレクトリを指定してください。", fld)
		If Len(folder) > 0 Then
			LastOpenDir = folder
			Dim width As Single
			' The stored width and height are fractions of the monitor size, 0.8 by default. On a
			' monitor 1920 wide, w = 1536, and centering on a primary screen 1920 wide puts the
			' left edge at (1920 - 1536) \ 2 = 192.
			width = CSng(GetSetting("メタファイル コンポーザ", "Setting", "FolderDlgWidth", 0.8))
			Dim height As Single
			height = CSng(GetSetting("メタファイル コンポーザ", "Setting", "FolderDlgHeight", 0.8))
			
			Dim coodList(3) As Integer
			GetMonitorSize(0, coodList)
			Dim w As Integer
			w = CInt2(width * (coodList(2) - coodList(0)))
			Dim h As Integer
			h = CInt2(height * (coodList(3) - coodList(1)))
			
			With frmFolderView
				.Size = New System.Drawing.Size(w, h)
				.Location = New System.Drawing.Point((Screen.PrimaryScreen.Bounds.Width - w) \ 2, (Screen.PrimaryScreen.Bounds.Height - h) \ 2) 'パネルの場所

				' The grid division count comes from settings and defaults to 6.
				.nDiv = CInt2(GetSetting("メタファイル コンポーザ", "Setting", "FolderDlgDiv", 6))

				.Folder = folder
				.ShowFolder(Me)
			End With
		End If
    End Sub

    Private Sub timFolderView_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timFolderView.Tick
		' Disables the timer first so each enable produces one open. Tag is cleared before
		' MFXFileOpen, so a later tick cannot reuse the same path.
		timFolderView.Enabled = False
		
		Dim file As String
		file = CStr(timFolderView.Tag)
		timFolderView.Tag = Nothing
		
		MFXFileOpen(file)
	End Sub
	
    Private Sub MenuBkgPicture_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBkgPicture.DropDownOpening
        ' The position, clear and hide items need a loaded background image. Paste depends only on
        ' whether the clipboard holds an image.
        Dim f As Boolean = (imgBackground IsNot Nothing)

        MenuBkgPicture_PosSize.Enabled = f
        MenuBkgPicture_Clear.Enabled = f
        MenuBkgPicture_Invisible.Enabled = f
        MenuBkgPicture_Paste.Enabled = My.Computer.Clipboard.ContainsImage
    End Sub
	
	Private Sub PMenuThumbnail_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuThumbnail.DropDownOpening
		' Each submenu has four radio items. The view items match nShowThumbnail values 0 to 3,
		' and the column items match column counts 1 to 4, so item i is checked when
		' nColsThumbnail = i + 1.
		For i As Integer = 0 To 3
			MenuRadioCheck(PMenuThumbnails(i), nShowThumbnail = i)
			MenuRadioCheck(PMenuThumbCols(i), nColsThumbnail = i + 1)
		Next 
	End Sub
	
	Private Sub MenuThumbnail_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuThumbnail.DropDownOpening
		' Same radio-check logic as the popup menu, applied to the main menu's item arrays.
		For i As Integer = 0 To 3
			MenuRadioCheck(MenuThumbnails(i), nShowThumbnail = i)
			MenuRadioCheck(MenuThumbCols(i), nColsThumbnail = i + 1)
		Next 
	End Sub
	
	Private Sub MenuUpdateThumbnail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuUpdateThumbnail.Click
		pubDialogTitle = "サムネイルの更新"
		
		' Errors are ignored so EndMenu is always reached. When auto-sync is on, the message only
		' informs the user, and the thumbnail is still rendered and focused.
		On Error Resume Next
		
		If bAutoSyncThumbnail Then
			GMsgBox("メニューの<Blue>[設定]→[機能のオプション]</Col>で<Blue>[サムネイルを常にキャンバスに同期させる]</Col>がチェックされているのでこのコマンドを実行する必要はありません。", MsgBoxStyle.Information)
		End If
		
		ThumbnailRender(MfPage)
		ThumbnailFocus(MfPage)
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' Index 0 copies the X coordinate of the chain's last end point to its first start point, and
	''' Index 1 does the same for Y. For example, a start X of 10 and an end X of 50 make the start
	''' X 50. Nothing happens unless the active object is a line or a curve.
	''' </summary>
	Private Sub DoMenuStartToEnd(ByVal Index As Short)
		If MfActive Is Nothing Then Exit Sub
		
		Dim mfTemp As MfMake
		mfTemp = MfActive
		If mfTemp.FigType <> FigTypeConstants.FIG_LINE And mfTemp.FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub
		mfTemp = Nothing
		
		Dim objops As New MfPageObj
		
		Dim mfw As MfMake
		Dim cx As MfMake 'Contour
		
		Dim bErrorStartEnd As Boolean
		Dim nReturn As Integer
		Select Case Index
			Case 0
                ClearOperation()
				
				' Only selected top-level lines and curves count. The work is done on the chain
				' head, and the Operated flag, reset by ClearOperation, makes sure a chain with
				' several selected members is handled once. Chains whose coordinates already match
				' are marked but not added.
				For Each mfw In MfCollection(MfPage) '同一頁上のオブジェクト
					If mfw.Selected And mfw.NoParent Then
						If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
							cx = mfw.MfHead
							
							If Not cx.Operated Then
								If cx.StartX <> cx.MfTail.TermX Then
									objops.Add(cx)
								End If
								cx.Operated = True
							End If
						End If
					End If
				Next mfw
				
				' nReturn is 0 when nothing was queued. It stays 1 when SetUndo ran but every
				' SetStartX call reported failure, and then DoMenuUndo is called instead of
				' redrawing. It becomes 2 as soon as one object changes.
				If objops.Count() > 0 Then
                    SetUndo()
					nReturn = 1
					
					For Each cx In objops '同一頁上のオブジェクト
						' A True result from SetStartX means the change was refused. The other
						' chains are still processed, and the error message appears once after the
						' loop.
						If cx.SetStartX(cx.MfTail.TermX) Then
							bErrorStartEnd = True
						Else
							cx.CalcPointsAll()
							nReturn = 2
						End If
					Next cx
				End If
			Case 1
                ' Same steps as the X case, comparing and setting the Y coordinate.
                ClearOperation()
				
				For Each mfw In MfCollection(MfPage) '同一頁上のオブジェクト
					If mfw.Selected And mfw.NoParent Then
						If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
							cx = mfw.MfHead
							
							If Not cx.Operated Then
								If cx.StartY <> cx.MfTail.TermY Then
									objops.Add(cx)
								End If
								cx.Operated = True
							End If
						End If
					End If
				Next mfw
				
				If objops.Count() > 0 Then
                    SetUndo()
					nReturn = 1
					
					For Each cx In objops '同一頁上のオブジェクト
						If cx.SetStartY(cx.MfTail.TermY) Then
							bErrorStartEnd = True
						Else
							cx.CalcPointsAll()
							nReturn = 2
						End If
					Next cx
				End If
		End Select
		
		If nReturn = 1 Then
            DoMenuUndo()
		ElseIf nReturn = 2 Then 
			Redraw()
			bEditFlag = True
		End If
		
		If bErrorStartEnd Then ErrorStartAndEnd()
	End Sub
	
    ''' <summary>
    ''' Called at most once per command, however many objects refused the change.
    ''' </summary>
    Private Sub ErrorStartAndEnd()
        GMsgBox("始点と終点のみからなるオブジェクトにおいて、始点と終点を一致させる変形はできません。", MsgBoxStyle.Exclamation)
    End Sub

    Private Sub MenuVertexStart_ToEndX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexStart_ToEndX.Click
		pubDialogTitle = GetMenuName(eventSender)
		
		' Errors are ignored so EndMenu runs even if the command fails partway.
		On Error Resume Next
		DoMenuStartToEnd(0)
		
		EndMenu()
	End Sub
	
    Private Sub MenuVertexStart_ToEndY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexStart_ToEndY.Click
		pubDialogTitle = GetMenuName(eventSender)
		
		On Error Resume Next
		DoMenuStartToEnd(1)
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' Mirror of DoMenuStartToEnd. It works on each chain's tail and moves its end point's X (Index
	''' 0) or Y (Index 1) to the head's start point. nReturn and the error flag behave the same way.
	''' </summary>
	Private Sub DoMenuEndToStart(ByVal Index As Short)
		If MfActive Is Nothing Then Exit Sub
		
		Dim mfTemp As MfMake
		mfTemp = MfActive
		If mfTemp.FigType <> FigTypeConstants.FIG_LINE And mfTemp.FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub
		mfTemp = Nothing
		
		Dim objops As New MfPageObj
		
		Dim mfw As MfMake
		Dim cx As MfMake 'Contour
		
		Dim bErrorStartEnd As Boolean
		Dim nReturn As Integer
		Select Case Index
			Case 0
                ClearOperation()
				
				' The Operated flag keeps a chain from being queued twice when more than one of
				' its members is selected.
				For Each mfw In MfCollection(MfPage) '同一頁上のオブジェクト
					If mfw.Selected And mfw.NoParent Then
						If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
							cx = mfw.MfTail
							
							If Not cx.Operated Then
								If cx.TermX <> cx.MfHead.StartX Then
									objops.Add(cx)
								End If
								cx.Operated = True
							End If
						End If
					End If
				Next mfw
				
				If objops.Count() > 0 Then
                    SetUndo()
					nReturn = 1
					
					For Each cx In objops '同一頁上のオブジェクト
						' A True result from SetTermX is counted as a refusal, which the message
						' after the loop reports.
						If cx.SetTermX(cx.MfHead.StartX) Then
							bErrorStartEnd = True
						Else
							cx.CalcPointsAll()
							nReturn = 2
						End If
					Next cx
				End If
			Case 1
                ClearOperation()
				
				For Each mfw In MfCollection(MfPage) '同一頁上のオブジェクト
					If mfw.Selected And mfw.NoParent Then
						If mfw.FigType = FigTypeConstants.FIG_LINE Or mfw.FigType = FigTypeConstants.FIG_CURVE Then
							cx = mfw.MfTail
							
							If Not cx.Operated Then
								If cx.TermY <> cx.MfHead.StartY Then
									objops.Add(cx)
								End If
								cx.Operated = True
							End If
						End If
					End If
				Next mfw
				
				If objops.Count() > 0 Then
                    SetUndo()
					nReturn = 1
					
					For Each cx In objops '同一頁上のオブジェクト
						If cx.SetTermY(cx.MfHead.StartY) Then
							bErrorStartEnd = True
						Else
							cx.CalcPointsAll()
							nReturn = 2
						End If
					Next cx
				End If
		End Select
		
		If nReturn = 1 Then
            DoMenuUndo()
		ElseIf nReturn = 2 Then 
			Redraw()
			bEditFlag = True
		End If
		
		If bErrorStartEnd Then ErrorStartAndEnd()
	End Sub
	
    Private Sub MenuVertexEnd_ToStartX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexEnd_ToStartX.Click
		pubDialogTitle = GetMenuName(eventSender)
		
		On Error Resume Next
		DoMenuEndToStart(0)
		
		EndMenu()
	End Sub
	
    ''' <summary>
    ''' Runs the Y case (Index 1) of DoMenuEndToStart.
    ''' </summary>
    Private Sub Y座標を始点のY座標に合わせるHToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Y座標を始点のY座標に合わせるHToolStripMenuItem.Click
		pubDialogTitle = GetMenuName(eventSender)
		
		On Error Resume Next
		DoMenuEndToStart(1)
		
		EndMenu()
	End Sub
	
    ''' <summary>
    ''' Word is created through late binding. When Word cannot be created, the suppressed error
    ''' leaves the result Nothing, the user is told why, and callers must check for Nothing.
    ''' </summary>
    Private Function CreateWordObject() As Object
		On Error Resume Next
        CreateWordObject = CreateObject("Word.Application")
        If CreateWordObject Is Nothing Then GMsgBox("スペルチェックには Microsoft Word オブジェクトを使うので、Microsoft Word がインストールされていない環境では実行できません。", MsgBoxStyle.Information)
    End Function
    Private Function AppFile(ByVal f As String) As String
        ' A separator is added only when the application folder does not already end with one. For
        ' example, folder "A" and f "b.dic" give "A\b.dic" on Windows, never "A\\b.dic".
        Dim pth As String = My.Application.Info.DirectoryPath
        If Strings.Right(pth, 1) <> IO.Path.DirectorySeparatorChar Then pth = pth & IO.Path.DirectorySeparatorChar
        Return pth & f
    End Function
    Private Sub DoSetSpellCheck()
		On Error Resume Next
		Dim msg As String = "単語を登録するユーザー辞書の辞書名を設定してください。<BR>ユーザー辞書はメタファイルコンポーザと同じフォルダ<BR><Blue>" & My.Application.Info.DirectoryPath & "</Col><BR>に作成されます。<BR 2>これ以外のフォルダにユーザー辞書を作成したいときは、パス名を含めて辞書名を設定してください。"
		Const title As String = "ユーザー辞書の設定"
		' The current dictionary name is the default. An empty answer, after trimming, leaves
		' pubSpellCheckDic unchanged.
		Dim v As String = Trim(GInputBox(Nothing, msg, title, pubSpellCheckDic))
		If Len(v) = 0 Then Exit Sub
		pubSpellCheckDic = v
	End Sub
    ''' <summary>
    ''' Returns s2 trimmed and cased like s1. With s1 "word", "WORD" or "Word", s2 becomes all
    ''' lower, all upper or proper case. Mixed case such as "wOrD" returns s2 unchanged. Text with
    ''' no letters, such as "123", equals its lower-case form, so s2 is lowercased.
    ''' </summary>
    Private Function AutoCase(ByVal s1 As String, ByVal s2 As String) As String
        s1 = Trim(s1)
        s2 = Trim(s2)
        If LCase(s1) = s1 Then
            AutoCase = LCase(s2)
        ElseIf UCase(s1) = s1 Then
            AutoCase = UCase(s2)
        ElseIf StrConv(s1, vbProperCase) = s1 Then
            AutoCase = StrConv(s2, vbProperCase)
        Else
            AutoCase = s2
        End If
    End Function

End Class
