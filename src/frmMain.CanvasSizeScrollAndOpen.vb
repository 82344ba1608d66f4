' Manages the main form's canvas: it resizes and rescales the drawing, keeps a backing bitmap
' sized to the current zoom, syncs the scroll bars with the canvas position, and opens files. It
' also keeps the recent-files menu, the status-bar hint and the page thumbnails, and finishes a
' drawn line when the canvas is double-clicked. Canvas size changes go through ReSizeCanvas or
' PCls, which rebuild the grid, move step and backing bitmap. When that bitmap cannot be created,
' ReduceZoom keeps lowering the zoom until it can. bEditFlag records unsaved edits; DoMenuOpen
' reads it before opening and the double-click handler sets it after drawing.
Imports MetafileComposer.modMain

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Public bEditFlag As Boolean 'ファイルを読み込み後、オブジェクトの編集を行った場合は True

    ''' <summary>
    ''' Also used as the highest index of UndoCollection when ClearUndoBuffer empties the undo
    ''' slots.
    ''' </summary>
    Private Const SM_CYVSCROLL As Integer = 20

    Private bmpThumbnail() As Bitmap 'ページの縮小サムネイル
    Private nShowThumbnail As Integer 'サムネイルの表示幅（0：全体表示モード、1：通常サムネイル、2：大きなサムネイル）
    Private bShowFineThumbnail As Boolean  'True であればサムネイルを滑らかに表示
    Private bZoomAdjust As Boolean 'True ならキャンバスサイズ変更時に画面サイズを維持
    Public MfTemplate As MfMake '挿入するオブジェクトのテンプレート
    Private CanvasMouseButton As Integer '操作にいる MousUp が押されたボタン
    Private bDrawFlag As Boolean '描画中
    Private UndoCount As Integer 'アンドゥ可能段数
    Private RedoCount As Integer 'リドゥ可能段数
    Private bNoMouseMove As Boolean 'マウスの移動を無視する
    Private bFileOpening As Boolean 'ファイルオープン中
    Private bStatusYellow As Boolean 'ステータスバーの背景色を黄色にする
    ''' <summary>
    ''' Canvas-unit point that picCanvas_DoubleClick compares with the double-click position; it is
    ''' assigned elsewhere in the form.
    ''' </summary>
    Private MouseX As Single
    Private MouseY As Single
    Private nZoomBak As Integer 'ズームバックアップ（表示倍率テキスト用）
    Private UndoCollection() As MfPageObj 'アンドゥ情報を格納するコレクション
    ''' <summary>
    ''' The SCROLLINFO buffers are shared by SetScrollPos and the range setters; each call sets
    ''' cbSize and fMask before passing them to the API.
    ''' </summary>
    Private iHScroll As SCROLLINFO
    Private iVScroll As SCROLLINFO
    ''' <summary>
    ''' Gate SetScrollPos: an axis that cannot scroll leaves the canvas's Left or Top where it is.
    ''' </summary>
    Private bCanHScroll As Boolean
    Private bCanVScroll As Boolean

    '-------------------------------------------------------------------------------
    ' アンドゥ用バックアップデータを消去する
    '-------------------------------------------------------------------------------
    Public Sub ClearUndoBuffer(Optional bByUser As Boolean = False)
        Dim i As Integer

        ' Every slot from 0 to SM_CYVSCROLL has its objects released through TerminateObjects
        ' before the reference is dropped, so no undo snapshot keeps its data.
        For i = 0 To SM_CYVSCROLL
            If Not UndoCollection(i) Is Nothing Then UndoCollection(i).TerminateObjects()
            UndoCollection(i) = Nothing
        Next
        UndoCount = 0
        RedoCount = 0
        ' A clear requested by the user forces a garbage collection to release the freed
        ' snapshots. Any other clear also deselects the active object and the selection, which may
        ' point into the discarded data.
        If bByUser Then
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Else
            SetMfActive(Nothing, False)
            modMain.ClearSelection()
        End If
    End Sub

    Private ReadOnly Property MenuFileList(ByVal Index As Integer) As ToolStripMenuItem
        Get
            ' Maps recent-file slots 1 to 5 to their menu items; any other index yields Nothing.
            Select Case Index
                Case 1 : Return MenuFileList_1
                Case 2 : Return MenuFileList_2
                Case 3 : Return MenuFileList_3
                Case 4 : Return MenuFileList_4
                Case 5 : Return MenuFileList_5
                Case Else : Return Nothing
            End Select
        End Get
    End Property

    '文字列を最近使ったファイルに登録（ ShortenFilename で短く整形）
    Private Sub AddFileList(ByVal fullname As String)
        Dim Index As Integer
        Dim i As Integer
        Dim FLMax As Integer
        Dim FLUpper As Integer = 0
        Dim s(10) As String

        ' FLUpper ends up as the highest slot whose Tag holds a path. If any slot is filled, all
        ' items are hidden first; the loop further down shows again only the first FLMax items.
        For i = 1 To 5
            If Len(MenuFileList(i).Tag) > 0 Then FLUpper = i
        Next
        If FLUpper = 0 Then
            MenuFileBar.Visible = True
        Else
            MenuFileBar.Visible = True
            For i = 1 To 5
                MenuFileList(i).Visible = False
            Next
        End If
        ' The list comes from the registry: "UBound" holds the entry count and keys "1".."UBound"
        ' hold the paths.
        FLMax = CShort(GetSetting("メタファイル コンポーザ", "File", "UBound", CStr(0)))
        If FLMax >= 1 Then
            For i = 1 To FLMax
                s(i) = GetSetting("メタファイル コンポーザ", "File", CStr(i), "")
            Next
        End If
        For i = 1 To FLMax
            If s(i) = fullname Then
                Index = i
                Exit For
            End If
        Next
        ' A path not yet in the list takes a new slot while there are fewer than five, otherwise
        ' slot 5, whose old path then falls off. Example: with five entries, s(5)=s(4) ...
        ' s(2)=s(1) and the new path becomes s(1).
        If Index = 0 Then
            If FLMax < 5 Then FLMax = FLMax + 1
            Index = FLMax
        End If
        ' Moving entries 2..Index down by one brings a re-opened path to the top without
        ' duplicating it. Example: a path found at slot 3 gives s(3)=s(2), s(2)=s(1), s(1)=path,
        ' and slots 4 and 5 are unchanged.
        For i = Index To 2 Step -1
            s(i) = s(i - 1)
        Next
        s(1) = fullname
        For i = 1 To FLMax
            With MenuFileList(i)
                .Visible = True
                .Text = ShortenFilename(s(i))
                .Tag = s(i)
                .ToolTipText = s(i)
            End With
        Next
        SaveSetting("メタファイル コンポーザ", "File", "UBound", CStr(FLMax))
        For i = 1 To FLMax
            SaveSetting("メタファイル コンポーザ", "File", CStr(i), s(i))
        Next
    End Sub

    '最近使ったファイル用にファイル名の主要な場所を見て短縮する
    Private Function ShortenFilename(ByVal FullName As String) As String
        Dim nFound As Integer
        Dim i As Integer
        Dim N As Integer
        Dim t As String 'テンポラリ
        Dim s As String 'フルパス

        s = ""
        N = 4 '最小4文字は含める
        ' Each pass drops the leading folder of a path of 40 or more characters, keeping the first
        ' three characters and inserting "..." before it. Example: "C:\A\B\f.mfx" becomes
        ' "C:\...\B\f.mfx". The next search then starts at position 8, past the "\" that follows
        ' the "...", so it drops "\B" and gives "C:\...\f.mfx".
        Do
            nFound = InStr(N, FullName, "\")
            If 0 < nFound And 40 <= Len(FullName) Then
                FullName = Strings.Left(FullName, 3) & "..." & Mid(FullName, nFound)
                N = 8 '最小5文字は含める
            Else
                ' Once the path is short enough, or has no further "\" to cut at, each "&" is
                ' doubled so the menu shows it rather than treating it as an access key.
                For i = 1 To Len(FullName)
                    t = Mid(FullName, i, 1)
                    s = s & t
                    If t = "&" Then '「&」はアクセスキーを表すので「&」を2つにする
                        s = s & t
                    End If
                Next
                Return s
            End If
        Loop
    End Function

    'キャンバスの幅と高さを変更する
    Private Sub ReSizeCanvas(ByVal NewWidth As Integer, ByVal NewHeight As Integer, Optional nPageLimit As Integer = 0)
        On Error Resume Next
        Dim p As MfMake
        Dim w0 As Single
        Dim h0 As Single
        Dim ofs As Single
        Dim sp As Single
        Dim r As Single
        Dim px As Integer
        Dim py As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim ec As Integer

        w0 = CSng(CanvasWidth)
        h0 = CSng(CanvasHeight)
        CanvasWidth = NewWidth
        CanvasHeight = NewHeight
        ' Only negative sizes fall back to 32; a size of zero is kept.
        If CanvasWidth < 0 Then CanvasWidth = 32
        If CanvasHeight < 0 Then CanvasHeight = 32
        ' With zoom adjustment on, the zoom is set so that the new canvas width exactly fills the
        ' host's client width.
        If bZoomAdjust Then
            ZoomCanvas = picHome.ClientSize.Width / CanvasWidth
        End If
        Me.picCanvas.Size = New Size(CInt2(CanvasWidth * ZoomCanvas), CInt2(CanvasHeight * ZoomCanvas))
        'キャンバスをリサイズ後、キャンバスを現在の画面サイズに対してなるべく中央に達するようにする
        'ただし、横スクロールも縦スクロールも無い場合でもスクロールバーが表示されている場合があり、ClientSize を用いた計算が正確にできないため、
        'この部分は正確な中央かどうかは保証されない（完全に中央にするには一度キャンバスを縮小してウィンドウを開いた状態にすればよい）
        If (CanvasWidth * ZoomCanvas <= picHome.ClientSize.Width) Then
            ' AutoScrollPosition is zero or negative, so adding it places the centred canvas
            ' relative to the host's current scroll offset.
            px = CInt2((picHome.ClientSize.Width - CanvasWidth * ZoomCanvas) / 2) + picHome.AutoScrollPosition.X
        Else
            px = picHome.AutoScrollPosition.X
        End If
        If (CanvasHeight * ZoomCanvas <= picHome.ClientSize.Height) Then
            py = CInt2((picHome.ClientSize.Height - CanvasHeight * ZoomCanvas) / 2) + picHome.AutoScrollPosition.Y
        Else
            py = picHome.AutoScrollPosition.Y
        End If
        picCanvas.Location = New Point(px, py)

        Call SetGridLine()
        Call Redraw(False)
        ' The stretch prompt only appears when the size actually changed and at least one page
        ' holds objects. After this loop, i1 is the count of the first non-empty page, or the last
        ' page's count if all are empty.
        If CanvasWidth = w0 And CanvasHeight = h0 Then Exit Sub

        For i2 = 0 To MfPageMax
            i1 = MfCollection(i2).Count
            If 0 < i1 Then Exit For
        Next
        If i1 <= 0 Then Exit Sub '全ページが空である。オブジェクトが存在しない

        If GMsgBox("すべてのページの既存のオブジェクトを新しいキャンバスのサイズに合わせて伸縮しますか。", vbYesNo + vbDefaultButton2, "", Nothing, 0) = vbNo Then Exit Sub

        ' The smaller of the two ratios keeps the drawing's aspect ratio. The spare space on the
        ' other axis is halved and rounded down to a multiple of 10 to centre it. Example: 800×600
        ' to 1600×900 gives ratios 2 and 1.5, so r=1.5, sp=Int(400/20)*10=200 and ofs=0.
        If CanvasWidth / w0 < CanvasHeight / h0 Then
            r = CanvasWidth / w0
            ofs = Int((CanvasHeight - r * h0) / 20) * 10
        Else
            r = CanvasHeight / h0
            sp = Int((CanvasWidth - r * w0) / 20) * 10
        End If

        UseWaitCursor = True
        ' A positive nPageLimit rescales only the first nPageLimit pages; otherwise every page is
        ' rescaled.
        If 0 < nPageLimit Then
            ec = nPageLimit - 1
        Else
            ec = MfPageMax
        End If

        For i2 = 0 To ec
            StatusBarHelp(String.Format("処理中... {0}ページ", i2 + 1))
            'CalcPoints を呼ぶ前にすべてのオブジェクトのデータをスケーリングしないと正しい座標にならない
            For Each p In MfCollection(i2)
                With p
                    .ScaleAndOffsetData(r, sp, ofs)
                    ' Font sizes and explicit picture percentages scale by the same r as the
                    ' coordinates, so text and images keep their size relative to the shapes.
                    .FontSize = r * .FontSize
                    If Not .PicSizeMode = 0 Then .PicSizePercent = .PicSizePercent * r
                End With
            Next
            For Each p In MfCollection(i2)
                Call p.CalcPoints(False)
            Next
        Next
        Call StatusBarHelp("")

        UseWaitCursor = False
        bEditFlag = True
        Call Redraw(False)
    End Sub

    '表示倍率が高すぎてバッファを確保できなかったため表示倍率を下げる
    Private Sub ReduceZoom()
        On Error Resume Next
        Dim p As Drawing.Bitmap
        Dim mi As Boolean
        GMsgBox("キャンバスサイズ " & CanvasWidth & "×" & CanvasHeight & " を表示倍率（" & Int(100 * ZoomCanvas) & "%）では表示できません。<BR 2>表示倍率を小さくします。", MsgBoxStyle.Exclamation, "", Nothing, 0)

        ' The old backing bitmap is freed before any smaller one is tried, so two large bitmaps
        ' never exist together.
        If hbmCanvas Then
            DeleteObject(hbmCanvas)
            hbmCanvas = 0
        End If
        Do
            Err.Clear()
            ' Each pass steps the zoom down one level: 2 goes to 1.5, then 1, 0.75, 0.5, 0.25 and
            ' 0.1. Any zoom above 8 falls back straight to 4. At 0.1 or below, mi is set and the
            ' loop ends after one more try.
            Select Case ZoomCanvas
                Case Is <= 0.1F
                    mi = True
                Case Is <= 0.25F
                    ZoomCanvas = 0.1F
                Case Is <= 0.5
                    ZoomCanvas = 0.25F
                Case Is <= 0.75
                    ZoomCanvas = 0.5F
                Case Is <= 1
                    ZoomCanvas = 0.75F
                Case Is <= 1.5
                    ZoomCanvas = 1
                Case Is <= 2
                    ZoomCanvas = 1.5F
                Case Is <= 3
                    ZoomCanvas = 2
                Case Is <= 4
                    ZoomCanvas = 3
                Case Is <= 5
                    ZoomCanvas = 4
                Case Is <= 6
                    ZoomCanvas = 5
                Case Is <= 8
                    ZoomCanvas = 6
                Case Else
                    ZoomCanvas = 4
            End Select

            Me.picCanvas.Size = New Size(CInt2(CanvasWidth * ZoomCanvas), CInt2(CanvasHeight * ZoomCanvas))
            hbmCanvas = StdPictureCreator.CreateBitmap24(Me.picCanvas.ClientSize.Width, Me.picCanvas.ClientSize.Height)
            If hbmCanvas Then
                ' A handle counts as usable only if it also converts to a managed Bitmap. The test
                ' Bitmap is disposed at once, and the GDI handle stays in hbmCanvas.
                p = System.Drawing.Bitmap.FromHbitmap(CType(hbmCanvas, IntPtr))
                If Err.Number Then Err.Clear()
                If Not p Is Nothing Then
                    p.Dispose()
                    Exit Do
                Else
                    Call DeleteObject(hbmCanvas)
                    hbmCanvas = 0
                End If
            End If
        Loop While Not mi

        ' Reaching the minimum zoom reports the canvas as too large and reopens the canvas-size
        ' dialog, without refreshing the grid or the zoom tooltip.
        If mi Then
            GMsgBox("キャンバスが大きすぎます。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Call DoMenuCanvasSize()
            Exit Sub
        End If

        Call SetGridLine()
        Call UpdateMoveStep()
        Call Redraw(False)
        nZoomBak = CInt2(100 * ZoomCanvas)
        btnZoom.ToolTipText = String.Format("表示倍率:{0}%", nZoomBak)
    End Sub

    '既存の画像を消去する
    Private Sub PCls()
        On Error Resume Next
        ' The static values remember the zoom and size of the last backing bitmap, so the bitmap
        ' is rebuilt only when one of them changes. On the first call they are all zero, so a
        ' bitmap is built unless the zoom is zero.
        Static fLastZoom As Single
        Static nLastCanvasWidth As Integer
        Static nLastCanvasHeight As Integer

        With Me.picCanvas
            If fLastZoom <> ZoomCanvas Or nLastCanvasWidth <> CanvasWidth Or nLastCanvasHeight <> CanvasHeight Then
                If hbmCanvas Then
                    DeleteObject(hbmCanvas)
                    hbmCanvas = 0
                End If
                .Size = New Size(CInt2(CanvasWidth * ZoomCanvas), CInt2(CanvasHeight * ZoomCanvas))
                hbmCanvas = StdPictureCreator.CreateBitmap24(.ClientSize.Width, .ClientSize.Height)
                '32ビットbmp（24ビット＋空き8ビット）はヘッダをうまく作れないか、作っても透過情報が正しく反映されない
                If hbmCanvas = 0 Then
                    ' A failed allocation at this size is handed to ReduceZoom, which resizes,
                    ' reallocates and redraws by itself.
                    ReduceZoom()
                Else
                    SetGridLine()
                    UpdateMoveStep()
                End If
            ElseIf hbmCanvas = 0 Then
                hbmCanvas = StdPictureCreator.CreateBitmap24(.ClientSize.Width, .ClientSize.Height)
                '32ビットbmpにすると、うまく作れないか、作っても透過情報が正しく反映されない
            End If
        End With
        fLastZoom = ZoomCanvas
        nLastCanvasWidth = CanvasWidth
        nLastCanvasHeight = CanvasHeight
    End Sub

    'ステータスバーにメッセージを表示する
    Public Sub StatusBarHelp(Optional ByVal s As String = "")
        ' A non-empty message swaps the canvas and guide panels for the hint panel, yellow while
        ' bStatusYellow is set. An empty string restores the two panels and clears the hint.
        If 0 < Len(s) Then
            pnlHint.Text = s
            If bStatusYellow Then
                pnlHint.BackColor = System.Drawing.Color.Yellow
            Else
                pnlHint.BackColor = SystemColors.ButtonFace
            End If
            If pnlHint.Visible = False Then
                pnlCanvas.Visible = False
                pnlGuide.Visible = False
                pnlHint.Visible = True
            End If
        Else
            If pnlHint.Visible Then
                pnlHint.Visible = False
                pnlHint.Text = ""
                pnlCanvas.Visible = True
                pnlGuide.Visible = True
            End If
        End If
    End Sub

    'サムネイルを作成する
    Private Function ThumbnailRender(ByVal nIndex As Integer) As Integer
        Try
            '0 以外の値を返した場合、エラーとみなす
            Dim w As Integer
            Dim h As Integer
            ' The thumbnail array grows to MfPageMax when it is missing or too short. An index
            ' still out of range throws, and the Catch turns that into the error result 1.
            If bmpThumbnail Is Nothing Then
                ReDim Preserve bmpThumbnail(MfPageMax)
            ElseIf nIndex > UBound(bmpThumbnail) Then
                ReDim Preserve bmpThumbnail(MfPageMax)
            End If
            ' The thumbnail width follows the mode (0 gives 50, 1 gives 100, 2 gives 150), and the
            ' height keeps the canvas aspect. Example: mode 1 on an 800×600 canvas gives 100×75.
            w = 50 + 50 * nShowThumbnail
            h = CInt2(CDbl(w * CanvasHeight) / CDbl(CanvasWidth))
            ' The previous bitmap for this page is disposed before it is replaced, so its GDI
            ' memory is released.
            If Not bmpThumbnail(nIndex) Is Nothing Then bmpThumbnail(nIndex).Dispose()
            bmpThumbnail(nIndex) = MfCollection(nIndex).Thumbnail(w, h, bShowFineThumbnail)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    'スクロールバーの現在位置とピクチャボックスの表示位置を連動させる
    Private Sub SetScrollPos(ByVal nPosH As Integer, ByVal nPosV As Integer)
        Dim picL As Integer
        Dim picT As Integer

        If bCanHScroll Then
            With iHScroll
                .cbSize = Len(iHScroll)
                .fMask = SIF_POS
                .nPos = nPosH
                ' Windows clamps the requested position to the range set in SetHScrollRange.
                ' Reading it back gives the real position, and the canvas is placed at its
                ' negative.
                Call SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
                Call GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
                picL = -.nPos
            End With
        End If
        If bCanVScroll Then
            With iVScroll
                .cbSize = Len(iVScroll)
                .fMask = SIF_POS
                .nPos = nPosV
                Call SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
                Call GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
                picT = -.nPos
            End With
        End If
        ' Only the scrollable axes are moved, so a centred canvas keeps its offset on the other
        ' axis.
        If bCanHScroll And bCanVScroll Then
            picCanvas.Location = New Point(picL, picT)
        ElseIf bCanHScroll Then
            picCanvas.Left = picL
        ElseIf bCanVScroll Then
            picCanvas.Top = picT
        End If
    End Sub

    Private Sub SetHScrollRange()
        With iHScroll
            .cbSize = Len(iHScroll)
            .fMask = SIF_RANGE Or SIF_PAGE
            .nMin = 0
            ' The range covers the zoomed canvas width and the page equals the visible width, so
            ' the scroll box shows the visible share of the canvas.
            .nMax = CInt2(CanvasWidth * ZoomCanvas)
            .nPage = picHome.ClientSize.Width
        End With
        Call SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
    End Sub

    Private Sub SetVScrollRange()
        With iVScroll
            .cbSize = Len(iVScroll)
            ' The extra flag 8 keeps the vertical bar shown but disabled when no scrolling is
            ' needed; the horizontal setter does not pass it.
            .fMask = SIF_RANGE Or SIF_PAGE Or 8 'SIF_DISABLENOSCROLL
            .nMin = 0
            .nMax = CInt2(CanvasHeight * ZoomCanvas)
            .nPage = picHome.ClientSize.Height
        End With
        Call SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
    End Sub

    '-------------------------------------------------------------------------------
    ' ファイルを開く
    '-------------------------------------------------------------------------------
    Private Sub MenuOpen_Click(sender As Object, e As EventArgs) Handles MenuOpen.Click
        ' bFileOpening blocks a second open while one is in progress. An exception clears it so
        ' later opens are not locked out.
        If bFileOpening Then Exit Sub
        pubDialogTitle = "ファイルを開く"
        Try
            DoMenuOpen()
        Catch ex As Exception
            bFileOpening = False
        End Try
        EndMenu()
    End Sub

    Private Sub DoMenuOpen()
        Dim s As String
        Dim i As Integer
        Dim bData As Boolean
        Dim nResult As MsgBoxResult

        'First, if data changed since save, give option to save it
        For i = 0 To MfPageMax
            If 0 < MfCollection(i).Count Then
                bData = True
                Exit For
            End If
        Next
        If bEditFlag And bData Then
            '変更されているので、保存確認フォームを表示
            If Len(pubCommonFileName) > 0 Then
                s = pubCommonFileName & "<BR 2>"
            Else
                s = ""
            End If
            s = s & "変更を保存しますか。"
            frmMsgBox.Alpha(False)
            nResult = GMsgBox(s, MsgBoxStyle.YesNoCancel, "", My.Resources.MSG_DISK, 0)
            frmMsgBox.Alpha(True)
            Select Case nResult
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    Call DoMenuSave()
                    ' If bEditFlag is still set after DoMenuSave, the open is dropped so that the
                    ' unsaved edits are not replaced.
                    If bEditFlag Then Exit Sub
            End Select
        End If

        With OpenFileDialog1
            .Filter = "メタファイルコンポーザ(*.mfx)|*.mfx|すべて(*.*)|*.*"
            .FilterIndex = 0
            .FileName = pubCommonFileName
            ' Any result other than Cancel takes the chosen path into pubCommonFileName before
            ' OpenCollection runs under a wait cursor.
            If (.ShowDialog(Me) <> Windows.Forms.DialogResult.Cancel) Then
                pubCommonFileName = .FileName
                Me.Cursor = Cursors.WaitCursor
                Call OpenCollection(False, False)
                Me.Cursor = Cursors.Default
            End If
        End With
    End Sub

    Private Sub picCanvas_DoubleClick(sender As Object, e As System.EventArgs) Handles picCanvas.DoubleClick
        Dim Target As MfMake
        On Error GoTo L0
        Dim p As MfMake
        Dim d As Single
        Dim pmin As Single
        Dim q As Point = Me.picCanvas.PointToClient(Control.MousePosition)
        ' Dividing by the zoom converts the click to canvas units, the same units as MouseX and
        ' MouseY. A move of more than 2 units on either axis since the press ignores the
        ' double-click.
        Dim CurX As Single = q.X / ZoomCanvas
        Dim CurY As Single = q.Y / ZoomCanvas

        If Math.Abs(CurX - MouseX) > 2 Then Exit Sub
        If Math.Abs(CurY - MouseY) > 2 Then Exit Sub

        'ステータスバーの行番号等を消す
        Call StatusBarHelp("")

        ' When no line is being drawn, a plain left-button double-click on the active object opens
        ' it for editing through MenuConvert. bNoMouseMove makes mouse-move handling ignored
        ' during that call.
        If Not bDrawFlag Then
            'オブジェクトの編集モード（左ボタン、修飾キーなし）
            If (Not MfActive Is Nothing) Then
                If (CanvasMouseButton = 1) Then
                    If Control.ModifierKeys = Keys.None Then
                        If picCanvas.Cursor <> Cursors.Default Then picCanvas.Cursor = Cursors.Default
                        bNoMouseMove = True
                        MenuConvert.Enabled = True
                        MenuConvert.PerformClick()
                        bNoMouseMove = False
                        Exit Sub
                    End If
                End If
            End If
        End If

        If Not bDrawFlag Then Return

        bDrawFlag = False

        Dim lsID As String
        Dim i As Integer
        Dim sInfo As String

        ' A line that ended with at most one data point is deleted rather than kept.
        If MfActive.DataCount <= 1 Then Call RemoveMfItem(MfActive, False) : SetMfActive(Nothing, False) : Redraw(False) : Exit Sub

        pmin = 5.0F
        Dim LastX As Single = MfActive.TermX
        Dim LastY As Single = MfActive.TermY

        '直線の始点と重なる直線はその終点に結合
        With MfCollection(MfPage)
            ' The search runs from the last object to the first. It looks for an unclosed,
            ' parentless head object of type FIG_FUNC2 or lower whose start lies within 5 units of
            ' the new line's end. pmin shrinks with each hit, so the nearest candidate wins. The
            ' new line can match its own start only if it has at least 3 points.
            For i = .Count To 1 Step -1
                p = .Item(i)
                With p
                    If .IsHead Then
                        If Not .Closed Then
                            If .NoParent Then
                                If .FigType <= FigTypeConstants.FIG_FUNC2 Then
                                    If .DataCount >= 3 Or Not p Is MfActive Then
                                        d = Dist(.StartX - LastX, .StartY - LastY)
                                        If d < pmin Then
                                            pmin = d
                                            Target = p
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        End With
        ' bBindConfirm decides whether the join to the nearest start needs a Yes from the user.
        If (Not Target Is Nothing) Then
            If bBindConfirm Then
                If GMsgBox("点を接続しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "", Nothing, 0) = MsgBoxResult.Yes Then
                    Call Bind(Target, MfActive, 2)
                End If
            Else
                Call Bind(Target, MfActive, 2)
            End If
        End If

        ' Interpolation settings are copied from frmLine before CalcPoints, so the new line's
        ' points follow the current dialog choices.
        With frmLine
            MfActive.PointStr = .txtPoints.Text
            MfActive.DistanceStr = .txtDistance.Text
            If .optByPoints.Checked Then
                MfActive.PointMode = InterpolateConstants.INTP_BYPOINTS
            Else
                MfActive.PointMode = InterpolateConstants.INTP_BYDISTANCE
            End If
        End With
        Call MfActive.CalcPoints(False)

        Call SetMfActive(MfActive, False)
        With MfActive
            Select Case .FigType
                Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_POLYLINE
                    If .LineStyle = LineStyleConstants.Invisible Then
                        frmInput.ColButton1.Visible = True
                        frmInput.ColButton1.Color = 0
                        sInfo = ""
                        ' Cancel returns an empty string and leaves the line invisible. A colour
                        ' given here is also stored in MfTemplate, so the lines drawn after it use
                        ' the same style and colour.
                        lsID = Narrow(GInputBox(Nothing, "線の色が透明に設定されています。線の色を指定してください。<BR 2><Blue>[キャンセル]</Col>を選択すると、そのまま透明の直線オブジェクトを作ります。", "", "0,0,0", "", sInfo, False))
                        frmInput.ColButton1.Visible = False
                        If Len(lsID) > 0 Then
                            .LineStyle = LineStyleConstants.Solid
                            .LineColor = ToColor(lsID)
                            '編集用パラメータのデフォルト値を更新
                            MfTemplate.LineStyle = LineStyleConstants.Solid
                            MfTemplate.LineColor = ToColor(lsID)
                        End If
                    End If
                    If .LineWidth = 0 Then
                        ' bEditFlag is set just below, so this notice shows only for the first
                        ' such line drawn while the flag is still clear.
                        If Not bEditFlag Then
                            GMsgBox("現在、線の太さが0に設定されています。<BR>線の太さが0のときは、図形を拡大しても常に1ピクセルの太さで線が描かれます。<BR 2>このメッセージはファイルを開いてから最初に直線または曲線オブジェクトを描いたときに1回だけ表示されます。", MsgBoxStyle.Information, "", Nothing, 0)
                        End If
                    End If
            End Select
        End With

        bEditFlag = True
        Redraw(False)

        ' After a line is finished, the tool switches back to the pointer.
        Call FigTypeTask(FigTypeConstants.FIG_POINTER)

        Exit Sub
' Any runtime error in the handler ends up here and is shown to the user as a message box.
L0:
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

End Class
