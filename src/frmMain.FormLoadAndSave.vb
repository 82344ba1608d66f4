Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ' 保存中に閉じる操作があったとき True（保存後にフォームを閉じる）
    Private bCloseAfterSaving As Boolean
    ' ファイル読み込みの最中（OpenCollection の Finally で False に戻る）
    Private bFileOpening2 As Boolean

    Private Const REG_APP As String = "メタファイル コンポーザ"

    '----------------------------------------------------------------------
    ' フォームの読み込み：ページとキャンバスの準備、設定の読み込み、
    ' 最近使ったファイルの一覧、コマンドラインのファイルを開く
    '----------------------------------------------------------------------
    Private Sub frmMain_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Setup order matters here: DPI factors come first because the saved window bounds are
        ' converted with them; the pages exist before anything draws; settings are read before the
        ' menus, canvas and guides that use them; and the command-line file is opened only after
        ' pubFormLoaded is set.
        Dim i As Integer
        Dim pKey As String = "Position"
        Dim pKey2 As String = "Setting"
        Dim pKey3 As String = "Template"

        ' 画面の解像度（FormClosing はピクセル値に pubTwipX/Y を掛けて保存する）
        Using g As Graphics = Me.CreateGraphics()
            pubLogPixelsY = CInt2(g.DpiY)
            ' Twips per pixel is 1440 twips per inch divided by the DPI. At 96 DPI both factors
            ' are 15, so a saved width of 9600 twips becomes 640 pixels when the window rectangle
            ' is built below.
            pubTwipX = 1440.0! / g.DpiX
            pubTwipY = 1440.0! / g.DpiY
        End Using
        ' The 1x1 bitmap is created only once and kept if it already exists.
        If pubBitmap1x1 Is Nothing Then pubBitmap1x1 = New Bitmap(1, 1)
        Call InitCursors()

        ' ページの準備：OpenCollection までは空のページを 1 枚だけ持つ
        For i = 0 To UBound(MfCollection)
            ' Every slot is replaced with an empty page. With MfPage and MfPageMax both 0, only
            ' index 0 counts as in use.
            MfCollection(i) = New MfPageObj
        Next i
        MfPage = 0
        MfPageMax = 0
        If ClipCollection Is Nothing Then ClipCollection = New MfPageObj
        ' The thumbnail array is cut back to one element, matching the single empty page.
        ReDim bmpThumbnail(0)
        ' ヘッダー／フッターの空の項目（New と OpenCollection も作り直す）
        For i = 1 To UBound(PrtHeader)
            ' PrtHeader is filled from index 1, so element 0 is left as it was.
            PrtHeader(i) = New HeaderFooter
        Next i

        ' ウィンドウの位置とサイズ（保存値は twip）
        Dim nLeft As Single = CSng(RegGet(pKey, "Left", "-1"))
        Dim nTop As Single = CSng(RegGet(pKey, "Top", "-1"))
        Dim nWidth As Single = CSng(RegGet(pKey, "Width", "-1"))
        Dim nHeight As Single = CSng(RegGet(pKey, "Height", "-1"))
        ' Only width and height decide whether the saved bounds are used. With the "-1" defaults
        ' nothing is saved, so the form keeps its designed start position. A saved left or top of
        ' -1 is still accepted if the size is positive.
        If nWidth > 0 AndAlso nHeight > 0 Then
            Dim rc As New Rectangle(CInt2(nLeft / pubTwipX), CInt2(nTop / pubTwipY), CInt2(nWidth / pubTwipX), CInt2(nHeight / pubTwipY))
            ' 画面外に出てしまう位置は使わない
            If Screen.GetWorkingArea(rc).IntersectsWith(rc) Then
                Me.StartPosition = FormStartPosition.Manual
                Me.Bounds = rc
            End If
        End If

        ' 設定（FormClosing で保存したもの）
        nGridSize = CInt2(RegGet(pKey2, "GridSize", "10"))
        ' Zero or negative grid sizes are replaced with 10, the same value as the default.
        If nGridSize <= 0 Then nGridSize = 10
        ' The GridShow2 default comes from the older boolean GridShow key. CInt(CBool("True")) is
        ' -1 and Abs makes it 1, while "False" gives 0. So a registry holding only GridShow=True
        ' yields nGridShow = 1.
        nGridShow = CInt2(RegGet(pKey2, "GridShow2", CStr(Math.Abs(CInt(CBool(RegGet(pKey2, "GridShow", "False")))))))
        bGridAlign = CBool(RegGet(pKey2, "bGridAlign", "False"))
        nGridColor = CInt2(RegGet(pKey2, "GridColor", "1"))
        bOffMarker = CBool(RegGet(pKey2, "OffMarker", "False"))
        bBindConfirm = CBool(RegGet(pKey2, "Confirm", "True"))
        bNoUpdatePos = CBool(RegGet(pKey2, "NoUpdatePos", "False"))
        pubShowVector = CBool(RegGet(pKey2, "ShowVector", "False"))
        DelConfirm = CBool(RegGet(pKey2, "DelConfirm", "False"))
        MoveStep = CSng(RegGet(pKey2, "MoveStep", "1"))
        bMouseCoordinates = CBool(RegGet(pKey2, "MousePoint", "True"))
        nDeformMode = CInt2(RegGet(pKey2, "nDeformMode", "0"))
        pubGuideShow = CBool(RegGet(pKey2, "GuideShow", "True"))
        pubGuideColor = CInt2(RegGet(pKey2, "GuideColor", CStr(&HFF)))
        pubSWDottedLine = CBool(RegGet(pKey2, "SWLine", "False"))
        pubSWFillStyle = CBool(RegGet(pKey2, "SWFill", "False"))
        pubOutEMF = CBool(RegGet(pKey2, "pubOutEMF", "True"))
        bOpenFirstPage = CBool(RegGet(pKey2, "OFPage", "False"))
        nAlignMode = CInt2(RegGet(pKey2, "nAlignMode", "0"))
        pArrowLength = CSng(RegGet(pKey2, "ArrowLength", "10"))
        pArrowAngle = CSng(RegGet(pKey2, "ArrowAngle", "30"))
        pArrowLineWidth = CSng(RegGet(pKey2, "ArrowLineWidth", "1"))
        pubPointer = CInt2(RegGet(pKey2, "DisplayPointer", "0"))
        pubPanelFit = CInt2(RegGet(pKey2, "PanelFit", "0"))
        pubScaleDPI = CInt2(RegGet(pKey2, "ScaleDPI", "0"))
        pubWorkDir = RegGet(pKey2, "WorkDir", "")
        ' The system temp folder is used when no work directory is stored or the stored one no
        ' longer exists.
        If Len(pubWorkDir) = 0 OrElse Not IO.Directory.Exists(pubWorkDir) Then pubWorkDir = IO.Path.GetTempPath()
        ' 作業ファイル（.mfd の絵の読み書き、メタファイルの受け渡し）は作業ディレクトリに置く
        If Strings.Right(pubWorkDir, 1) <> "\" AndAlso Strings.Right(pubWorkDir, 1) <> IO.Path.DirectorySeparatorChar Then pubWorkDir &= IO.Path.DirectorySeparatorChar
        MF_TEMPX = pubWorkDir & "mf_temp.mfx"
        MF_TEMPD = pubWorkDir & "mf_temp.mfd"
        MF_TEMPB = pubWorkDir & "mf_temp.bin"
        ' クリップボードのリンク（DDE のサービス名|トピック名）。別のインスタンスはこれで貼り付けのデータを要求する
        Dim sTopic As String = CStr(Process.GetCurrentProcess().Id)
        LinkInfo = "ﾒﾀﾌｧｲﾙ ｺﾝﾎﾟｰｻﾞ|" & sTopic
        Call DdeInit("ﾒﾀﾌｧｲﾙ ｺﾝﾎﾟｰｻﾞ", sTopic)
        CoordFmtStr = RegGet(pKey2, "CoordFmtStr", "0")
        bWhiteHandle = CBool(RegGet(pKey2, "WhiteHandle", "False"))
        bShowActiveName = CBool(RegGet(pKey2, "ActiveName", "False"))
        Dim sngNameSize As Single = CSng(RegGet(pKey2, "ActiveNameSize", "0"))
        ' Only a positive stored size replaces the name label's font. The default 0 keeps the
        ' designed font.
        If sngNameSize > 0 Then picName.Font = New Font(picName.Font.FontFamily, sngNameSize, picName.Font.Style, GraphicsUnit.Point)
        Dim sHomeColor As String = RegGet(pKey2, "HomeBKColor", "")
        ' The home color is stored as an OLE color integer. An empty value keeps the designed back
        ' color.
        If Len(sHomeColor) > 0 Then picHome.BackColor = ColorTranslator.FromOle(CInt2(sHomeColor))
        pubUndoLevel = CInt2(RegGet(pKey2, "UndoLevel", CStr(UndoLevelConstants.UNDOLEVEL_ALL)))
        pubDialogAlpha = CInt2(RegGet(pKey2, "DialogAlpha", "255"))
        pubMemoryControl = CInt2(RegGet(pKey2, "MemoryControl", "0"))
        nShowThumbnail = CInt2(RegGet(pKey2, "Thumbnail", "0"))
        nColsThumbnail = CInt2(RegGet(pKey2, "ColsThumbnail", "1"))
        bAutoSyncThumbnail = CBool(RegGet(pKey2, "AutoSyncThumbnail", "True"))
        bShowFineThumbnail = CBool(RegGet(pKey2, "ShowFineThumbnail", "False"))
        pubPreviewPicture = CBool(RegGet(pKey2, "PreviewPicture", "True"))
        LastOpenDir = RegGet(pKey2, "LastOpenDir", "")
        bSetFontWidth = CBool(RegGet(pKey2, "SetFontWidth", "False"))
        bNumpadGuide = CBool(RegGet(pKey2, "NumpadGuide", "False"))
        bStatusYellow = CBool(RegGet(pKey2, "StatusYellow", "False"))
        bNoScaleDPI = CBool(RegGet(pKey2, "NoScaleDPI", "False"))
        pubTransparentIfFilled = CBool(RegGet(pKey2, "TrpIfFilled", "False"))
        bKeepFraction = CBool(RegGet(pKey2, "KeepFraction", "False"))
        pubUseGradientFillApi = CBool(RegGet(pKey2, "GradientFill", "False"))
        bCtrlLock = CBool(RegGet(pKey2, "CtrlLock", "False"))
        bPlaceAlign = CBool(RegGet(pKey2, "PlaceAlign", "False"))
        pubFontCalcRotation = CBool(RegGet(pKey2, "FontCalc", "False"))
        pubBmHeightOverride = CBool(RegGet(pKey2, "BitmapOverride", "False"))
        pubXSheetNarrow = CBool(RegGet(pKey2, "XSheetNarrow", "False"))
        pubTriangleMarker = CBool(RegGet(pKey2, "TriangleMarker", "False"))
        pubSaveBitmapGDIP = CBool(RegGet(pKey2, "SaveBitmapGDIP", "True"))
        pubCheckGraphAxis = CBool(RegGet(pKey2, "CheckGraphAxis", "False"))
        bOpenF8On = CBool(RegGet(pKey2, "OpenF8On", "False"))
        pubClipCell = CBool(RegGet(pKey2, "ClipCell", "False"))
        bNum2FuncKey = CBool(RegGet(pKey2, "Num2Func", "False"))
        pubCellsHilight = CBool(RegGet(pKey2, "CellsHilight", "True"))
        pubLinkedCellsHilight = CBool(RegGet(pKey2, "LinkedCellsHilight", "True"))
        pubFillCommand = CBool(RegGet(pKey2, "FillCommand", "False"))
        pubTableFormatSingle = CBool(RegGet(pKey2, "FormatSingle", "False"))
        pubReturnInvalid = CBool(RegGet(pKey2, "ReturnInvalid", "False"))
        pubSepEquParam = CBool(RegGet(pKey2, "LinReg", "False"))
        bZoomGrid = CBool(RegGet(pKey2, "ZoomGrid", "False"))
        pubDelThousands = CBool(RegGet(pKey2, "DelThousands", "False"))
        pubVStrips = CBool(RegGet(pKey2, "VStrips", "False"))
        ' GetSetting is called directly here, so this value skips RegGet's validation. It is empty
        ' when the key is missing.
        pubSpellCheckDic = GetSetting(REG_APP, "SpellCheck", "UserDic", "")
        MenuRead_5.Checked = CBool(RegGet(pKey2, "SkipParentheses", "False"))
        MenuRead_6.Checked = CBool(RegGet(pKey2, "SkipBrackets", "False"))
        ' 起動回数のカウンタ（終了時に保存される）
        pubCount = CInt2(RegGet(pKey2, "Count", "0")) + 1

        ' 挿入するオブジェクトのテンプレート
        With MfTemplate
            ' These keys are read with REG_APP passed explicitly. Several defaults are the
            ' template's own current values, such as CStr(.LinePitch), so a missing key leaves
            ' that property as it was.
            .LineColor = CInt2(RegGet(pKey3, "LineColor", "0", REG_APP))
            .LineWidth = CSng(RegGet(pKey3, "LineWidth", "1", REG_APP))
            .LinePitch = CSng(RegGet(pKey3, "LinePitch", CStr(.LinePitch), REG_APP))
            .BkMode = CInt2(RegGet(pKey3, "BackMode", CStr(.BkMode), REG_APP))
            .BkColor = CInt2(RegGet(pKey3, "BackColor", CStr(&HFFFFFF), REG_APP))
            .FillColor = CInt2(RegGet(pKey3, "FillColor", CStr(&HFFFFFF), REG_APP))
            .FillStyle = CInt2(RegGet(pKey3, "FillStyle", CStr(FillStyleConstants.FSTransparent), REG_APP))
            .FillPitch = CSng(RegGet(pKey3, "FillPitch", CStr(.FillPitch), REG_APP))
            .FillWidth = CSng(RegGet(pKey3, "FillWidth", CStr(.FillWidth), REG_APP))
            .FontName = RegGet(pKey3, "FontName", Me.Font.Name, REG_APP)
            .FontCharSet = CInt2(RegGet(pKey3, "CharSet", CStr(.FontCharSet), REG_APP))
            ' FontSize is not read from the registry here. It is only forced to 12 when it is not
            ' positive.
            If .FontSize <= 0 Then .FontSize = 12
        End With
        Call LoadCustColors()

        ' 設定をメニューとボタンに反映
        MenuGridAlign.Checked = bGridAlign
        btnGridAlign.Checked = bGridAlign
        btnStartEnd.Checked = Not bOffMarker
        ' DoWhiteHandle runs after bWhiteHandle has been read, so it applies the stored setting.
        Call DoWhiteHandle()

        ' 最近使ったファイルの一覧
        Call FillRecentFileList()

        ' キャンバスの準備（キャンバスのサイズは ReSizeCanvas だけが設定する）
        ZoomCanvas = 1
        ' 出力（メタファイル・印刷）の倍率
        FineScaling = 1
        ' The canvas defaults to 640x480. If either stored value is zero or negative, both are
        ' replaced, because the single-line If covers both assignments.
        Dim cw As Integer = CInt2(RegGet(pKey2, "CanvasW", "640"))
        Dim ch As Integer = CInt2(RegGet(pKey2, "CanvasH", "480"))
        If cw <= 0 Or ch <= 0 Then cw = 640 : ch = 480
        Call ReSizeCanvas(cw, ch, 0)
        Call UpdateMoveStep()

        ' ガイドの初期位置
        Call InitGuide()

        bEditFlag = False
        Me.Text = My.Application.Info.Title
        ' The window handles are kept as Int32 values.
        picCanvasHwnd = picCanvas.Handle.ToInt32()
        picHomeHwnd = picHome.Handle.ToInt32()
        If picThumbnail IsNot Nothing Then picThumbnailHwnd = picThumbnail.Handle.ToInt32()
        ' ヘッダー／フッターの一覧の項目（1〜20、Tag が番号）。OpenCollection と SaveCollection が使う
        For iHF As Integer = 1 To UBound(MenuHeaderFooters)
            ' Items are created only for empty slots, so the header/footer menu is not duplicated.
            ' Each starts hidden with empty text, its Tag holds its index, and all share one click
            ' handler.
            If MenuHeaderFooters(iHF) Is Nothing Then
                MenuHeaderFooters(iHF) = New ToolStripMenuItem With {.Name = "MenuHeaderFooters_" & iHF, .Text = "", .Visible = False, .Tag = iHF}
                AddHandler MenuHeaderFooters(iHF).Click, AddressOf MenuEditHeader_Click
                MenuHeader.DropDownItems.Add(MenuHeaderFooters(iHF))
            End If
        Next iHF

        ' トップレベルのメニューがすべて見えるように、ウインドウの幅を広げる（画面に収まらなければ折り返す）
        Dim nMenuWidth As Integer = MenuStrip1.Padding.Horizontal
        For Each it As ToolStripItem In MenuStrip1.Items
            If it.Visible OrElse it.Available Then nMenuWidth += it.GetPreferredSize(Size.Empty).Width + it.Margin.Horizontal
        Next it
        ' The form is widened only in the Normal state, by the shortfall plus 8 pixels, capped at
        ' the screen's working width. Example: menus need 900, the client width is 800 and the
        ' form is 820 wide, giving 820 + 100 + 8 = 928.
        If nMenuWidth > MenuStrip1.ClientSize.Width AndAlso Me.WindowState = FormWindowState.Normal Then
            Dim nMax As Integer = Screen.FromControl(Me).WorkingArea.Width
            Me.Width = Math.Min(nMax, Me.Width + nMenuWidth - MenuStrip1.ClientSize.Width + 8)
        End If
        ' This check runs on the client width measured after any widening. If it still falls
        ' short, including when maximized, the strip switches to Flow layout so the items wrap
        ' onto more rows.
        If nMenuWidth > MenuStrip1.ClientSize.Width Then MenuStrip1.LayoutStyle = ToolStripLayoutStyle.Flow

        ' ステータスバーの更新（FormClosing で止める）
        Timer1.Enabled = True
        ' The flag is set before the command-line file is opened and before the explicit Resize
        ' call at the end of this method.
        pubFormLoaded = True

        ' コマンドライン（.mfx の関連付け、MOVE_POSITION x y、FILE_NAME_R 読み取り専用）
        Call OpenCommandLine()
        Call Redraw(False)
        ' 読み込み前の Resize は何もしないので、ここでウインドウに合わせてキャンバスを配置する
        Call frmMain_Resize(Me, EventArgs.Empty)
    End Sub

    ' レジストリの設定値を読む（空文字列なら既定値）
    Private Function RegGet(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String, Optional ByVal sApp As String = REG_APP) As String
        ' GetSetting failures fall back to the default instead of stopping the form load.
        Dim s As String
        Try
            s = GetSetting(sApp, sSection, sKey, sDefault)
        Catch ex As Exception
            s = sDefault
        End Try
        ' An empty stored value counts as missing.
        If Len(s) = 0 Then s = sDefault
        ' 数値・論理値として読めない値は既定値に戻す
        If (IsNumeric(sDefault) AndAlso Not IsNumeric(s)) OrElse ((sDefault = "True" Or sDefault = "False") AndAlso Not (s = "True" Or s = "False" Or IsNumeric(s))) Then s = sDefault
        Return s
    End Function

    ' コマンドラインの引数を処理する
    Private Sub OpenCommandLine()
        ' An empty element is prepended so the real arguments start at index 1, where the loop
        ' starts.
        Dim args() As String = New String() {""}.Concat(My.Application.CommandLineArgs).ToArray()
        Dim sFile As String = ""
        Dim bReadOnly As Boolean = False
        Dim i As Integer = 1
        Do While i <= UBound(args)
            Dim a As String = args(i)
            ' MOVE_POSITION takes the next two arguments as x and y. The read-only marker may be
            ' glued to the y value: "130FILE_NAME_R" sets read-only and leaves y as "130". The
            ' loop then skips all three arguments.
            If a = "MOVE_POSITION" AndAlso i + 2 <= UBound(args) Then
                ' 別のインスタンスから 30 ピクセルずらして起動された
                Dim sYPos As String = args(i + 2)
                Dim k As Integer = InStr(sYPos, "FILE_NAME_R")
                If k > 0 Then
                    bReadOnly = True
                    sYPos = Strings.Left(sYPos, k - 1)
                End If
                Me.StartPosition = FormStartPosition.Manual
                ' Val reads the leading number, so an argument that is not a number gives 0.
                Me.Location = New Point(CInt2(Val(args(i + 1))), CInt2(Val(sYPos)))
                i += 3
            ElseIf a = "FILE_NAME_R" Then
                bReadOnly = True
                i += 1
            Else
                ' 空白を含むパスが分割されて渡された場合はつなぐ
                sFile = If(Len(sFile) > 0, sFile & " " & a, a)
                i += 1
            End If
        Loop
        ' Quotes are stripped and the result trimmed. If nothing is left, no file is opened and no
        ' message is shown.
        sFile = Trim(Replace(sFile, """", ""))
        If Len(sFile) = 0 Then Exit Sub
        If Not IO.File.Exists(sFile) Then
            ' A missing file only produces a message, and the empty document stays open.
            Call GMsgBox(sFile & "<BR 2>" & "ファイルが見つかりません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' The absolute path is stored in pubCommonFileName before OpenCollection is called.
        pubCommonFileName = IO.Path.GetFullPath(sFile)
        Me.UseWaitCursor = True
        ' 同じファイルを開いている別のインスタンスの確認は読み取り専用のときは不要
        OpenCollection(False, bReadOnly)
        Me.UseWaitCursor = False
        ' The overwrite guard is set after the file is opened. With it set, DoMenuSave turns into
        ' Save As, so the opened file is never overwritten in place.
        If bReadOnly Then bPreventOverwrite = True
    End Sub

    ' 最近使ったファイルの一覧をレジストリから作る
    Private Sub FillRecentFileList()
        Dim i As Integer
        ' At most five recent files are shown. Stored entries above the stored count are ignored.
        Dim n As Integer = CInt2(RegGet("File", "UBound", "0"))
        If n > 5 Then n = 5
        ' All five items are reset on each call, and empty entries are hidden.
        For i = 1 To 5
            Dim s As String = ""
            If i <= n Then s = GetSetting(REG_APP, "File", CStr(i), "")
            With mnuRecentMfxList(i)
                .Tag = s
                .Text = If(Len(s) > 0, ShortenFilename(s), "")
                .ToolTipText = s
                .Visible = (Len(s) > 0)
            End With
        Next i
        ' The separator is shown only when the first recent entry has a path.
        MenuFileBar.Visible = Len(mnuRecentMfxList(1).Tag) > 0
    End Sub

    ' 最近使ったファイルのメニュー項目（1～5）
    Private ReadOnly Property mnuRecentMfxList(ByVal Index As Integer) As ToolStripMenuItem
        Get
            ' The index is passed straight to MenuFileList, so callers use 1 to 5.
            Return MenuFileList(Index)
        End Get
    End Property

    ' DoMenuFileList から使う：最近使ったファイルのメニュー項目（1～5）
    Private ReadOnly Property Item(ByVal Index As Integer) As ToolStripMenuItem
        Get
            ' Returns the same items as mnuRecentMfxList, under a second name.
            Return MenuFileList(Index)
        End Get
    End Property

    '----------------------------------------------------------------------
    ' [ファイル]-[新規作成]
    '----------------------------------------------------------------------
    Private Sub MenuNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuNew.Click
        ' pubDialogTitle also becomes the Save As dialog title if the save prompt leads to one.
        pubDialogTitle = "新規作成"
        ' Errors, including any that SaveCollection raises during the save prompt, are shown as a
        ' message. EndMenu runs in every case.
        Try
            DoMenuNew()
        Catch ex As Exception
            Call GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
        Call EndMenu()
    End Sub

    Private Sub DoMenuNew()
        Dim i As Integer
        ' 編集中で空でないページがあるときは保存を確認する（ファイル読み込み失敗時のリセットでは確認しない）
        If bEditFlag AndAlso Not bFileOpening AndAlso IsNeedSave() Then
            Dim sMsg As String = ""
            If Len(pubCommonFileName) > 0 Then sMsg = pubCommonFileName & "<BR 2>"
            frmMsgBox.Alpha(False)
            ' The message box's Alpha is switched off for this prompt and switched back on
            ' afterwards.
            Dim ans As MsgBoxResult = GMsgBox(sMsg & "変更を保存しますか。", MsgBoxStyle.YesNoCancel, "", My.Resources.MSG_DISK, 0)
            frmMsgBox.Alpha(True)
            If ans = MsgBoxResult.Cancel Then Exit Sub
            If ans = MsgBoxResult.Yes Then
                DoMenuSave()
                ' If bEditFlag is still set after DoMenuSave, the document was not saved, for
                ' example because Save As was cancelled. The New is then abandoned and the current
                ' document kept.
                If bEditFlag Then Exit Sub
            End If
        End If
        ' The undo history and the active object are cleared before the pages that hold the
        ' objects are torn down.
        ClearUndoBuffer(False)
        SetMfActive(Nothing, False)
        For i = 0 To UBound(MfCollection)
            ' Each old page's objects are terminated before the slot gets a new empty page.
            If MfCollection(i) IsNot Nothing Then MfCollection(i).TerminateObjects()
            MfCollection(i) = New MfPageObj
        Next i
        MfPage = 0
        MfPageMax = 0
        MfPicCollection = New Collection
        ' タイムキーパーも新しい文書の既定値に戻す
        ResetTimeKeeper()
        For i = 1 To UBound(PrtHeader)
            PrtHeader(i) = New HeaderFooter
            ' The header/footer menu items are created during form load. The guard skips any slot
            ' that does not have one.
            If MenuHeaderFooters(i) IsNot Nothing Then
                MenuHeaderFooters(i).Text = ""
                MenuHeaderFooters(i).Visible = False
            End If
        Next i
        ReDim bmpThumbnail(0)
        pubCommonFileName = ""
        ' A new document may be saved under any name, so the read-only guard is lifted.
        bPreventOverwrite = False
        bEditFlag = False
        Me.Text = My.Application.Info.Title
        ' Thumbnails are rebuilt only while they are shown.
        If nShowThumbnail > 0 Then UpdateThumbnails()
        Call InitGuide()
        Call Redraw(False)
    End Sub

    '----------------------------------------------------------------------
    ' 上書き保存：ファイル名がなければ名前を付けて保存
    '----------------------------------------------------------------------
    Private Sub DoMenuSave()
        ' With no file name, or a file opened read-only, the save goes through Save As.
        ' DoMenuSaveAs sets a name, clears bPreventOverwrite and calls back here, so this branch
        ' is not taken twice.
        If Len(pubCommonFileName) = 0 OrElse bPreventOverwrite Then
            DoMenuSaveAs()
            Exit Sub
        End If
        ' .mfd が選ばれていたときは対の .mfx に保存する
        If LCase(Strings.Right(pubCommonFileName, 4)) <> ".mfx" Then
            If LCase(Strings.Right(pubCommonFileName, 4)) = ".mfd" Then
                pubCommonFileName = Strings.Left(pubCommonFileName, Len(pubCommonFileName) - 3) & "mfx"
            Else
                pubCommonFileName = pubCommonFileName & ".mfx"
            End If
        End If
        ' Finally resets the saving flag, cursor and status text even if SaveCollection throws.
        ' The exception still reaches the caller, such as the catch in MenuNew_Click.
        Try
            SaveCollection()
        Finally
            bFileSaving = False
            Me.Cursor = Cursors.Default
            StatusBarHelp("")
        End Try
        ' 保存中に閉じる操作があったときはここで閉じる
        If bCloseAfterSaving Then
            bCloseAfterSaving = False
            Me.Close()
        End If
    End Sub

    '----------------------------------------------------------------------
    ' 名前を付けて保存
    '----------------------------------------------------------------------
    Private Sub DoMenuSaveAs()
        ' The form's single SaveFileDialog is reused, so these settings are reapplied on each
        ' call.
        Dim cm As SaveFileDialog = SaveFileDialog1
        With cm
            .Title = pubDialogTitle
            .Filter = "メタファイルコンポーザ(*.mfx)|*.mfx|すべて(*.*)|*.*"
            .FilterIndex = 1
            .DefaultExt = "mfx"
            .AddExtension = True
            .OverwritePrompt = True
            ' An existing name reopens the dialog in that file's folder with that name. A new
            ' document starts in LastOpenDir, if one is known.
            If Len(pubCommonFileName) > 0 Then
                .FileName = IO.Path.GetFileName(pubCommonFileName)
                .InitialDirectory = IO.Path.GetDirectoryName(pubCommonFileName)
            Else
                .FileName = ""
                If Len(LastOpenDir) > 0 Then .InitialDirectory = LastOpenDir
            End If
            ' On Cancel, nothing is changed and the old file name stays.
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            pubCommonFileName = .FileName
        End With
        ' The chosen folder becomes the starting folder for later dialogs.
        LastOpenDir = IO.Path.GetDirectoryName(pubCommonFileName)
        bPreventOverwrite = False
        MenuSave.Enabled = True
        ' Now that a name is set and the guard is cleared, DoMenuSave saves straight away. A name
        ' whose extension is not .mfx gets ".mfx" appended there.
        DoMenuSave()
    End Sub

    '----------------------------------------------------------------------
    ' リンク先テーブルの整理
    '  nMode 1: 読み込み後にリンクしているオブジェクトを更新
    '        2: 保存前にリンク元が存在しないリンクを削除
    '----------------------------------------------------------------------
    Private Sub RefreshTables(ByVal nMode As Integer)
        Dim i As Integer
        Dim m As MfMake
        Dim sSrc As String
        ' Every page from 0 to MfPageMax is scanned, and empty slots are skipped.
        For i = 0 To MfPageMax
            If MfCollection(i) Is Nothing Then Continue For
            For Each m In MfCollection(i)
                ' Objects without a link source are skipped.
                sSrc = m.LinkSource()
                If Len(sSrc) = 0 Then Continue For
                ' When FindSourceTable finds no source for the name, mode 2 removes the link and
                ' mode 1 leaves it. When a source is found, mode 1 refreshes the object and mode 2
                ' does nothing. Any other nMode changes nothing.
                If FindSourceTable(i, sSrc) Is Nothing Then
                    If nMode = 2 Then m.LinkRemove()
                ElseIf nMode = 1 Then
                    m.LinkUpdate(i, Nothing, Nothing)
                End If
            Next m
        Next i
    End Sub

    ' mSource（テーブル・関数など）をリンク元とするオブジェクトを更新する
    Private Sub UpdateTables(ByVal mSource As MfMake)
        ' A missing or unnamed source has nothing that can link to it.
        If mSource Is Nothing Then Exit Sub
        If Len(mSource.ObjectName) = 0 Then Exit Sub
        Dim m As MfMake
        ' Names are compared in upper case, so the match ignores case. Only the current page is
        ' scanned, unlike RefreshTables, which walks all pages.
        Dim sName As String = UCase(mSource.ObjectName)
        For Each m In MfCollection(MfPage)
            If UCase(m.LinkSource()) = sName Then
                m.LinkUpdate(MfPage, Nothing, Nothing)
            End If
        Next m
    End Sub
End Class
