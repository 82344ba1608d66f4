' Runs the form's background-picture menu, opens an mfx file picked through a search dialog, and
' exports the drawing as EPS. Background commands go through DoMenuBackBitmap, which dispatches by
' index to load, paste, position/size, clear or toggle visibility, then sets the menu caption from
' bBackBmpInvisible. The picture is held in imgBackground. From the position/size dialog it can be
' turned into a backmost rectangle figure by BackgroundToFund, which then clears imgBackground.
' EPS export asks for an output size, overrides render scaling, metafile mode and thumbnail state,
' and writes the file. When pictures turn up it may write the file a second time, and it restores
' the saved state at EndBlock.
Option Strict Off
Option Explicit On
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index comes from the menu handlers: 0 load, 1 paste, 2 position/size, 3 clear, 4 toggle
    ''' visibility. The caption is refreshed after every case, so it reads 表示 while hidden and 非表示
    ''' while shown.
    ''' </summary>
    Private Sub DoMenuBackBitmap(ByVal Index As Short)
        Select Case Index
            Case 0
                bBackBmpInvisible = False
                DoMenuLoadBitmap()
            Case 1
                'クリップボード内のビットマップを読み込む
                bBackBmpInvisible = False
                DoMenuPasteBitmap()
                ' A failed paste leaves imgBackground Nothing. The flag is then set to hidden and
                ' the size dialog, which reads the picture's dimensions, is skipped.
                If imgBackground Is Nothing Then
                    bBackBmpInvisible = True
                Else
                    Redraw(False)
                    DoMenuChangeBitmap()
                End If
            Case 2
                bBackBmpInvisible = False
                Redraw(False)
                DoMenuChangeBitmap()
            Case 3
                DoMenuClearBitmap()
                bBackBmpInvisible = False
            Case 4
                ' Toggling only changes drawing; the picture itself stays loaded.
                bBackBmpInvisible = Not bBackBmpInvisible
                Redraw(False)
        End Select
        If bBackBmpInvisible Then
            MenuBkgPicture_Invisible.Text = "表示(&V)"
        Else
            MenuBkgPicture_Invisible.Text = "非表示(&V)"
        End If
    End Sub

	Private Sub DoMenuLoadBitmap()
        ' Static locals keep the last file name and filter index between calls, so the dialog
        ' reopens at the previous choice. They are updated only after a dialog that was not
        ' cancelled.
        Static strLoadPictureFileName As String
        Static varLoadPictureFiltIndex As Integer
        'ビットマップファイルのロード
        On Error GoTo L0
        With OpenFileDialog1
            .FilterIndex = varLoadPictureFiltIndex
            .Filter = "ビットマップ(*.bmp;*.dib)|*.bmp;*.dib|メタファイル(*.wmf;*.emf)|*.wmf;*.emf|PNG(*.png)|*.png|GIF(*.gif)|*.gif|JPG(*.jpg;*.jpeg)|*.jpg;*.jpeg|すべて(*.*)|*.*"
            .FileName = strLoadPictureFileName
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            strLoadPictureFileName = .FileName
            varLoadPictureFiltIndex = .FilterIndex
        End With
        ' If loading throws, control reaches L0 before the assignment, so the previous picture is
        ' kept and the size dialog is not shown.
        imgBackground = StdPictureCreator.LoadPicture(strLoadPictureFileName)

        Redraw(False)

        DoMenuChangeBitmap()

        Exit Sub
L0:
        Cursor = System.Windows.Forms.Cursors.Default 'back to normal cursor
        ErrBox(Err())
    End Sub

    ''' <summary>
    ''' frmBitmap reports its outcome through Tag. Clearing Tag first means only a dialog that sets
    ''' "Fund" triggers the conversion. The size label reads, for example, "640 x 480".
    ''' </summary>
    Private Sub DoMenuChangeBitmap()
        With frmBitmap
            .Tag = ""
            .lblXY.Text = imgBackground.Width & " x " & imgBackground.Height
            .ShowDialog(Me)

            If CStr(.Tag) = "Fund" Then
                BackgroundToFund()
            End If
        End With
        Redraw(False)
    End Sub

    ''' <summary>
    ''' Registers the picture in MfPicCollection under a unique name, then adds a "rect" figure that
    ''' shows it, with an invisible line and transparent fill, marked backmost. After that the
    ''' background picture is dropped.
    ''' </summary>
    Private Sub BackgroundToFund()
        '背景ビットマップを基本図形のビットマップに変換する
        Dim pic As MfPicture
        Dim varMake As MfMake
        Dim strPicName As String
        Dim strExt As String
        Dim nPicCount As Integer
        Dim w As Integer, h As Integer

        If imgBackground Is Nothing Then
            Exit Sub
        End If
        varMake = New MfMake
        pic = New MfPicture
        UseWaitCursor = True
        With imgBackground
            w = imgBackground.Width
            h = imgBackground.Height
            ' An EMF source is named with a .wmf extension; any other format gets .png.
            If .RawFormat.Equals(Imaging.ImageFormat.Emf) Then
                strExt = ".wmf"
            Else
                strExt = ".png"
            End If
        End With
        Do
            ' The name is "bkg" plus the counter as five hex digits. If bkg00000.png and
            ' bkg00001.png already exist, the loop stops at nPicCount 2 and gives bkg00002.png. A
            ' counter of 10 gives bkg0000A.png.
            strPicName = "bkg" & Strings.Right("00000" & Hex(nPicCount), 5) & strExt '背景に名前をつけてやる
            If Not FindPicture(strPicName) Then Exit Do
            nPicCount = nPicCount + 1
        Loop

        pic.CreateUsingBitmap(imgBackground, strPicName)
        ' An empty PictureName after creation counts as failure. The wait cursor is reset before
        ' the message, and imgBackground is left in place.
        If Len(pic.PictureName) = 0 Then
            UseWaitCursor = False
            GMsgBox("背景ピクチャーを基本図形に変換できませんでした。", MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If
        MfPicCollection.Add(pic, pic.PictureName)

        With varMake
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = "rect"
            .LineStyle = LineStyleConstants.Invisible
            .FillStyle = FillStyleConstants.FSTransparent

            ' With bmpAdjustCanvas the rectangle is CanvasWidth wide. When isotropic, its height
            ' keeps the picture's aspect ratio: a 400x300 picture on an 800-wide canvas gets
            ' height 600. Without bmpAdjustCanvas it uses the native size times the zoom
            ' percentages, so width 400 at bmpZoomW 50 becomes 200.
            If bmpAdjustCanvas Then
                If bmpIsotropic Then
                    .SetDiagonal(bmpLeft, bmpTop, bmpLeft + CanvasWidth, bmpTop + (CanvasWidth * h) / w)
                Else
                    .SetDiagonal(bmpLeft, bmpTop, bmpLeft + CanvasWidth, bmpTop + CanvasHeight)
                End If
            Else
                .SetDiagonal(bmpLeft, bmpTop, bmpLeft + w * (bmpZoomW / 100), bmpTop + h * (bmpZoomH / 100))
            End If
            .PictureName = pic.PictureName
            .CalcPoints()
            .Backmost = True
        End With
        AddMfItemBeforeIndex(varMake, 1)

        ' The picture now lives in the new figure, so the background is cleared and drawn only
        ' through that figure.
        imgBackground = Nothing
        bBackBmpInvisible = False
        Redraw(False)
        UseWaitCursor = False
    End Sub

    Private Sub DoMenuClearBitmap()
        imgBackground = Nothing
        Redraw(False)
    End Sub

    Private Sub DoMenuPasteBitmap()
        On Error GoTo L0
        ' GetImage returns Nothing when the clipboard holds no image. Clipboard exceptions jump to
        ' L0.
        imgBackground = My.Computer.Clipboard.GetImage()
        If imgBackground Is Nothing Then
            GMsgBox("ビットマップは正常に読み込めませんでした。", MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If
        Exit Sub
L0:
        Cursor = System.Windows.Forms.Cursors.Default 'back to normal cursor
        ErrBox(Err())
    End Sub
    ''' <summary>
    ''' Each handler sets the dialog title before dispatching. On Error Resume Next keeps errors
    ''' from leaving the event handler, and EndMenu still runs afterwards.
    ''' </summary>
    Private Sub MenuBkgPicture_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBkgPicture_Load.Click
        pubDialogTitle = "背景ピクチャーの読み込み"
        On Error Resume Next
        DoMenuBackBitmap(0)
        EndMenu()
    End Sub
    Private Sub MenuBkgPicture_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBkgPicture_Paste.Click
        pubDialogTitle = "背景ピクチャーの貼り付け"
        On Error Resume Next
        DoMenuBackBitmap(1)
        EndMenu()
    End Sub

    Private Sub MenuBkgPicture_PosSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBkgPicture_PosSize.Click
        pubDialogTitle = "背景ピクチャーの位置とサイズ"
        On Error Resume Next
        DoMenuBackBitmap(2)
        EndMenu()
    End Sub
    Private Sub MenuBkgPicture_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBkgPicture_Clear.Click
        pubDialogTitle = "背景ピクチャーのクリア"
        On Error Resume Next
        DoMenuBackBitmap(3)
        EndMenu()
    End Sub
    Private Sub MenuBkgPicture_Invisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBkgPicture_Invisible.Click
        pubDialogTitle = "背景ピクチャーの表示／非表示"
        On Error Resume Next
        DoMenuBackBitmap(4)
        EndMenu()
    End Sub

    Private Sub DoMenuFindMfx()
        Dim strFileName As String
        Dim nPage As Integer
        Dim msg As String
        Dim bRet As MsgBoxResult
        Dim bRemain As Boolean

        ' frmFileFind returns the chosen path through Tag, so Tag is cleared first. An empty
        ' result means nothing was chosen.
        frmFileFind.Tag = ""
        frmFileFind.ShowDialog(Me)
        System.Windows.Forms.Application.DoEvents()
        strFileName = CStr(frmFileFind.Tag)

        If Len(strFileName) = 0 Then
            Exit Sub
        End If
        On Error GoTo L0
        ' The save prompt appears only when bEditFlag is set and at least one page from 0 to
        ' MfPageMax holds figures.
        For nPage = 0 To MfPageMax
            If MfCollection(nPage).Count > 0 Then
                bRemain = True
                Exit For
            End If
        Next

        If bEditFlag And bRemain Then
            If Len(pubCommonFileName) > 0 Then
                msg = pubCommonFileName & "<BR 2>"
            End If
            msg = msg & "変更を保存しますか。"
            frmMsgBox.Alpha(False)
            bRet = GMsgBox(msg, MsgBoxStyle.YesNoCancel, "", My.Resources.MSG_DISK)
            frmMsgBox.Alpha(True)
            If bRet = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf bRet = MsgBoxResult.Yes Then
                DoMenuSave()
                ' DoMenuSave leaves bEditFlag set when saving did not finish, so the open is
                ' abandoned and the edits are kept.
                If bEditFlag Then
                    '保存が中止された
                    Exit Sub
                End If
            End If
        End If

        System.Windows.Forms.Application.DoEvents()
        ' The file's existence is checked after the prompt. A missing file ends the command
        ' silently.
        If System.IO.File.Exists(strFileName) = False Then
            Exit Sub
        End If

        pubCommonFileName = strFileName
        UseWaitCursor = True
        OpenCollection(False, False)
        UseWaitCursor = False
        Exit Sub

L0:
        UseWaitCursor = False
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "")
    End Sub

    Private Sub MenuFindText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFindText.Click
        pubDialogTitle = "mfxファイルのテキスト検索"
        DoMenuFindMfx()
        pubDialogTitle = ""
    End Sub
    Private Sub MenuSaveEPS_FontSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveEPS_FontSet.Click
        pubDialogTitle = "フォントセットの設定"
        On Error Resume Next
        DoMenuFontSet()
        EndMenu()
    End Sub
    Private Sub DoMenuFontSet()
        frmFontSet.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Index 1 exports the selection and 2 a rectangle area. A selection of exactly one "rectarea"
    ''' figure switches to area mode. The statics keep the notice shown once per run and remember
    ''' the last EPS file name.
    ''' </summary>
    Private Sub DoMenuSaveEPS(ByVal Index As Integer)
        Static bEPSNoticeShown As Boolean
        Static strEPSFileName As String
        Dim hMeta As New MFDraw
        Dim bmpWidth As Single
        Dim bmpHeight As Single
        Dim tmpW As Single, tmpH As Single
        Dim newOrgC As System.Windows.Forms.CheckState
        Dim newAliasing As System.Windows.Forms.CheckState
        Dim dlgResult As System.Windows.Forms.DialogResult
        Dim strFileName As String
        Dim nLength As Integer
        Dim CnvScale As Single
        Dim outW As Single, outH As Single, calcW As Single, calcH As Single
        Dim pWidth As Single
        Dim pHeight As Single
        Dim fineScaling_sav As Single
        Dim bsav As Boolean

        Dim tsav As Boolean

        Dim twpx As Single, thpx As Single

        Select Case Index
            Case 1
                nLength = AnySelection2()
                If nLength = 0 Then Exit Sub
                If (nLength = 1 AndAlso (MfActive IsNot Nothing) AndAlso (MfActive.FundType = "rectarea")) Then
                    Index = 2
                End If
            Case 2
                If AnyRectArea() = False Then Exit Sub
        End Select

        If bEPSNoticeShown = False Then
            GMsgBox("<Red>EPS (Encapsulated PostScript) ファイル出力についての注意</Col><br 3>" &
                    "日本語フォントは使用できません。<br>" &
                    "使用できるフォントはTimes、Arial、Courierの正字、<br>太字、斜体、太字＋斜体およびSymbolの正字のみです。<br>" &
                    "下線の設定や文字の背景色の設定は無効になります。" &
                    "<br 2>" &
                    "線のスタイルや塗りつぶしのスタイルを有効にするには<br><blue>[設定]</col>メニューの<blue>[メタファイルのオプション]</col>で、" &
                    "<blue>[拡張スタイルで点線を描く]</col>、<br><blue>[拡張スタイルで塗りつぶす]</col>をチェックしておいてください。<br 2>" &
                    "EPSファイル出力は付加的な機能であり、完全な出力を保証するものではありません。<br>" &
                    "出力結果は必ずEPSファイルを表示できるアプリケーション等で確認し、<Red>使用者本人の責任において</Col>ご利用ください。<br 2>" &
                    "EPSファイルの出力サイズを倍率で指定する場合、1ピクセルは1ポイント（1/72インチ）換算になります。", MsgBoxStyle.OkOnly, "", Nothing, 1)
            bEPSNoticeShown = True
        End If
        With frmOutSize
            GetCurrentSize2(Index, bmpWidth, bmpHeight, tmpW, tmpH)

            .lblOrgSize.Text = Num2Str(bmpWidth) & " × " & Num2Str(bmpHeight)

            .bmpWidth = bmpWidth
            .bmpHeight = bmpHeight

            ' The anti-alias and original-colour boxes are saved, forced off and disabled while
            ' the dialog is open. They are restored afterwards whether or not the dialog was
            ' cancelled.
            newAliasing = .chkAntiAlias.CheckState
            .chkAntiAlias.Checked = False
            .chkAntiAlias.Enabled = False
            '強制無効
            newOrgC = .chkOrgColor.CheckState
            .chkOrgColor.Checked = False
            .chkOrgColor.Enabled = False
            'EPS出力を選択したとき固定を無効にし、戻るとき有効にする
            .Tag = "" '戻り値アクセスのOKフラグ
            .UpdateState()
            dlgResult = .ShowDialog(Me)
            .chkAntiAlias.CheckState = newAliasing
            .chkAntiAlias.Enabled = True
            .chkOrgColor.CheckState = newOrgC
            .chkOrgColor.Enabled = True
            If dlgResult = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            System.Windows.Forms.Application.DoEvents()

            ' In factor mode the output equals the bitmap size times the factor, and points equal
            ' pixels, so calcW and calcH are 1. A 200x100 drawing at factor 1.5 gives 300x150.
            If .optMode(0).Checked Then
                CnvScale = CSng(Eval(.txtFactor.Text).Real)
                outW = (bmpWidth * CnvScale)
                outH = (bmpHeight * CnvScale)
                pWidth = outW
                pHeight = outH
                calcW = pWidth / outW
                calcH = pHeight / outH
            Else
                'Canvas内変換 以降これを介して変換する
                If .optUnit(0).Checked Then
                    ' Option 0 takes the values as pixels, which also serve as points. Inches are
                    ' multiplied by DPI for pixels and by 72 for points; centimetres are divided
                    ' by 2.54 first. For 2 inches at 96 DPI, outW is 192, pWidth is 144 and calcW
                    ' is 0.75.
                    outW = CSng(Eval(.txtWidth.Text).Real)
                    outH = CSng(Eval(.txtHeight.Text).Real)
                    pWidth = outW
                    pHeight = outH
                ElseIf .optUnit(1).Checked Then
                    outW = CSng(Eval(.txtWidth.Text).Real * Eval(.cmbDPI.Text).Real)
                    outH = CSng(Eval(.txtHeight.Text).Real * Eval(.cmbDPI.Text).Real)
                    pWidth = CSng(Eval(.txtWidth.Text).Real * CDbl(72))
                    pHeight = CSng(Eval(.txtHeight.Text).Real * CDbl(72))
                Else
                    outW = CSng(Eval(.txtWidth.Text).Real / 2.54 * Eval(.cmbDPI.Text).Real)
                    outH = CSng(Eval(.txtHeight.Text).Real / 2.54 * Eval(.cmbDPI.Text).Real)
                    pWidth = CSng(Eval(.txtWidth.Text).Real / 2.54 * CDbl(72))
                    pHeight = CSng(Eval(.txtHeight.Text).Real / 2.54 * CDbl(72))
                End If
                ' calcW and calcH convert rendered pixels to points and are written as the
                ' PostScript scale line.
                calcW = pWidth / outW
                calcH = pHeight / outH
                ' The larger of the two size ratios wins, and the other side is recomputed to keep
                ' the drawing's shape. A 200x100 drawing asked for at 400x300 gives ratios 2 and
                ' 3, so CnvScale is 3, outW is 600 and outH is 300.
                CnvScale = outW / bmpWidth
                If (outH / bmpHeight) > CnvScale Then
                    CnvScale = outH / bmpHeight
                    outW = CnvScale * bmpWidth
                Else
                    outH = CnvScale * bmpHeight
                End If
            End If
        End With

        With SaveFileDialog1
            .OverwritePrompt = True
            .Filter = "EPSファイル(*.eps)|*.eps|すべて(*.*)|*.*"
            .FilterIndex = 0
            SetSaveName(SaveFileDialog1, strEPSFileName)
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            strFileName = .FileName

            'これより前は中止する可能性あり
        End With

        System.Windows.Forms.Application.DoEvents()
        ' A fine thumbnail is forced and rendered before export. The saved value is put back at
        ' EndBlock.
        tsav = bShowFineThumbnail
        bShowFineThumbnail = True
        ThumbnailRender(MfPage)
        On Error GoTo EndBlock
        ' Scaling and metafile mode are saved and overridden so drawing happens at CnvScale.
        ' Errors from here on jump to EndBlock, which restores them.
        fineScaling_sav = FineScaling
        FineScaling = CnvScale
        pubRenderScaling = CnvScale 'CnvScale倍で描く

        bsav = pubRenderMetafile
        pubRenderMetafile = True

        strEPSFileName = strFileName
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        pubCopying = Not pubForceVisible

        ' The font-use table and the picture flag are reset before each export. They are filled
        ' while drawing.
        System.Array.Clear(EPSFontUsed, 0, EPSFontUsed.Length)
        pubEPSPicture = 0

        ' First pass: header, bounding box in points, encoding and the scale line, then the
        ' drawing through PrepareMf and EndDraw.
        fidEPS = FreeFile()
        FileOpen(fidEPS, strFileName, OpenMode.Output)

        geometricEPS = -1
        xminEPS = 0
        ymaxEPS = outH
        EPSMfCompHeader()
        PrintLine(fidEPS, "%%BoundingBox: 0 0 " & CStr(CInt2(pWidth)) & " " & CStr(CInt2(pHeight)))

        EPSMfCompEncoding()

        PrintLine(fidEPS, CStr(calcW) & " " & CStr(calcH) & " scale")
        ppEPS = CSng(pubLogPixelsY / 72)

        PrepareMf(Index, hMeta, 0)
        Dim g As System.Drawing.Graphics = picWork.CreateGraphics()
        Dim hdc As System.IntPtr = g.GetHdc()
        ' The per-pixel HIMETRIC factors come from picWork's device context. The handle is
        ' released before the Graphics is disposed, and the factors are reused in the second pass.
        Pixel2Himetric(hdc.ToInt32(), twpx, thpx) 'HIMETRICに変換しちゃう
        g.ReleaseHdc()
        g.Dispose()
        hMeta.EndDraw(CInt2(CanvasWidth * twpx), CInt2(CanvasHeight * thpx))

        FileClose(fidEPS)
        fidEPS = 0

        ' A nonzero pubEPSPicture after the first pass means pictures were met. Cancel keeps the
        ' file from the first pass. Yes sets the flag to 2, and No leaves it as the first pass set
        ' it. Both Yes and No then rewrite the whole file.
        If pubEPSPicture <> 0 Then
            FineScaling = fineScaling_sav
            pubRenderScaling = fineScaling_sav
            pubRenderMetafile = bsav
            Cursor = System.Windows.Forms.Cursors.Default 'back to normal cursor
            Select Case GMsgBox("EPSファイルにピクチャーを出力しますか。<BR>出力には時間がかかります。", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    ' Cancel exits without reaching EndBlock, so the thumbnail state and
                    ' pubCopying are restored here. Scaling was already restored above.
                    If nShowThumbnail = 0 Then
                        bmpThumbnail(MfPage) = Nothing
                        bShowFineThumbnail = tsav
                    ElseIf tsav = False Then
                        bShowFineThumbnail = False
                        ThumbnailRender(MfPage)
                    End If

                    pubCopying = False
                    Exit Sub
                Case MsgBoxResult.Yes
                    pubEPSPicture = 2
            End Select
            ' The export settings are applied again for the second pass, which overwrites the file
            ' from the start.
            FineScaling = CnvScale
            pubRenderScaling = CnvScale
            pubRenderMetafile = True
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            fidEPS = FreeFile()
            FileOpen(fidEPS, strFileName, OpenMode.Output)
            geometricEPS = -1
            xminEPS = 0
            ymaxEPS = outH
            EPSMfCompHeader()
            PrintLine(fidEPS, "%%BoundingBox: 0 0 " & CStr(CInt2(pWidth)) & " " & CStr(CInt2(pHeight)))

            EPSMfCompEncoding()

            PrintLine(fidEPS, CStr(calcW) & " " & CStr(calcH) & " scale")
            ppEPS = CSng(pubLogPixelsY / 72)

            PrepareMf(Index, hMeta, 0)
            hMeta.EndDraw(CInt2(CanvasWidth * twpx), CInt2(CanvasHeight * thpx))

            FileClose(fidEPS)
            fidEPS = 0

        End If

EndBlock:
        ' EndBlock is reached both by falling through and by the error jump. With thumbnails off,
        ' the forced fine thumbnail is discarded; otherwise, if fine thumbnails were off, it is
        ' rendered again in coarse form.
        If nShowThumbnail = 0 Then
            bmpThumbnail(MfPage) = Nothing
            bShowFineThumbnail = tsav
        ElseIf tsav = False Then
            bShowFineThumbnail = False
            ThumbnailRender(MfPage)
        End If

        FineScaling = fineScaling_sav
        pubRenderScaling = fineScaling_sav
        pubRenderMetafile = bsav

        pubCopying = False
        Cursor = System.Windows.Forms.Cursors.Default 'back to normal cursor
        ' Err.Number is nonzero only when arriving through an error. Reset closes any open files,
        ' including a half-written EPS, before the message.
        If Err.Number Then
            Reset()
            GMsgBox(Err.Description, MsgBoxStyle.Exclamation)
        End If
        fidEPS = 0
    End Sub
End Class
