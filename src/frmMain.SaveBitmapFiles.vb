Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	Private nClickPrint As Integer

	Private Sub DoMenuSaveBm(Index As Integer)
		' These values persist between calls so the save dialog reopens with the last filter and
		' file name. SaveFlag makes BMP (filter 1) the choice on the first call only.
		Static FilterIndex As Integer
		Static InitialFileName As String
        Static SaveFlag As Boolean

		Dim PPT As Object
		Dim SlideWidth As Single
		Dim SlideHeight As Single
		Dim SaveWidth As Single
		Dim SaveHeight As Single
		Dim NoError As Boolean
		Dim rStart, rEnd As Integer
		Dim Factor As Single
		Dim szTmp, sResult As String
		Dim szDir As String
		Dim sFile As String
        Dim SaveAll As Boolean
        Dim f As String
        Dim w, h As Single
        Dim OutWidth, OutHeight As Single
        Dim p, i As Integer
        Dim pall As String
        Dim sx As Integer
        Dim nSel As Integer
        Dim AntiAlias As Boolean
        Dim NeedResize As Boolean
		Dim nLevel As Integer
        Dim ok As Boolean
        Dim ClickNext As Boolean
		
        Dim CompatDC As Integer
        Dim BitmapObject As Integer
        Dim CompatDC2 As Integer
        Dim BitmapObject2 As Integer
        Dim OldBitmap As Integer
        Dim OldBitmap2 As Integer
        Dim CurPage As Integer

        Dim bmKeepOrgColor As Boolean
		
		'UPGRADE_INFO (#0803)~~Microsoft.Office.Interop.PowerPoint.^ was upgraded to System.Object~~ You can use Object Browser to see if a type name is still valid~~ Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FCD1CBF-D67D-469C-8AEB-5D657B87032F"'
		If Not SaveFlag Then
			'UPGRADE_WARNING (#1041)~~$(Project) Uses a function that is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC46F5EE-D941-4EC9-A762-60FD7F4AD9DB"'
            FilterIndex = 1
			SaveFlag = True
		End If
		picCanvas.Focus()
		' A presentation must already be open. The slide size is read once and used to fit every
		' picture.
		If Index = 5 Then
			PPT = GetPresentation
            If PPT Is Nothing Then
                GMsgBox("このコマンドは挿入先のMicrosoft PowerPointを開いた状態で実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
				Exit Sub
			End If
			SlideWidth = PPT.SlideMaster.Width
			SlideHeight = PPT.SlideMaster.Height
		End If
        If MfPageMax = 0 Then
            f = AnalyzePage("1")
        ElseIf Index >= 4 Then
            'UPGRADE_WARNING (#2064)~~Coordinate system or scaling may have changed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="7977D16D-A2DD-4E76-B797-2898F72401FE"'
            CenterAlign(frmSelPage, DLG_VERTPOS.DVP_Center)
            With frmSelPage
                'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                .txtPages.Enabled = .optPage_2.Checked
                'UPGRADE_ISSUE (#2065)~~Dialog Box Invoke was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="D73C05E9-E0EF-455C-A1D8-A27130E185AF"'
                If .ShowDialog() <> DialogResult.OK Then
                    GoTo EndPart
                End If
                System.Windows.Forms.Application.DoEvents()
                If .optPage_0.Checked Then
                    f = AnalyzePage(CStr(MfPage + 1))
                ElseIf .optPage_1.Checked Then
                    f = AnalyzePage("1-" & CStr(MfPageMax + 1))
                Else
                    f = AnalyzePage(CType(.txtPages, TextBox).Text)
                End If
                SaveAll = .chkAllPresentation.Checked
            End With
        End If
		Select Case Index
			Case 1
                nSel = AnySelection2()
                If nSel = 0 Then Exit Sub
                ' A single selected object of type "rectarea" is exported as a marked area (Index
                ' 2). No selection at all ends the command.
                If nSel = 1 Then
                    If Not MfActive Is Nothing Then
                        If MfActive.FundType = "rectarea" Then
                            Index = 2
                        End If
                    End If
                End If
			Case 2
                If Not AnyRectArea() Then Exit Sub
		End Select

		With frmOutSize
            ' Page exports always measure the whole canvas, as Index 0 does.
            If Index >= 4 Then
                GetCurrentSize(0, w, h)
            Else
                GetCurrentSize(Index, w, h)
            End If
            Dim oWidth, oHeight As String
            oWidth = Num2Str(w)
            oHeight = Num2Str(h)
            'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
            .lblOrgSize.Text = oWidth & " × " & oHeight
			.bmpWidth = w
			.bmpHeight = h
			.Tag = vbNullString
			.UpdateState()
			'UPGRADE_WARNING (#2064)~~Coordinate system or scaling may have changed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="7977D16D-A2DD-4E76-B797-2898F72401FE"'
			CenterAlign(frmOutSize, DLG_VERTPOS.DVP_Center)
            'UPGRADE_ISSUE (#2065)~~Dialog Box Invoke was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="D73C05E9-E0EF-455C-A1D8-A27130E185AF"'
            If .ShowDialog() = DialogResult.OK Then
                System.Windows.Forms.Application.DoEvents()
                'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                If .optMode(0).Checked Then
                    'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                    Factor = CSng(Eval(CType(.txtFactor, TextBox).Text).Real)
                    OutWidth = w * Factor
                    OutHeight = h * Factor
                Else
                    Dim dpi As Integer
                    'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                    dpi = CInt2(Eval(.cmbDPI.Text).Real)
                    'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                    If .optUnit(0).Checked Then 'pixel
                        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                        OutWidth = CSng(Eval(CType(.txtWidth, TextBox).Text).Real)
                        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                        OutHeight = CSng(Eval(CType(.txtHeight, TextBox).Text).Real)
                    ' Inches and centimetres become pixels at the chosen DPI: 2 in at 300 dpi is
                    ' 600 px, and 10 cm is 10 / 2.54 × 300 ≈ 1181 px.
                    ElseIf .optUnit(1).Checked Then 'inch
                        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                        OutWidth = CSng(Eval(CType(.txtWidth, TextBox).Text).Real * dpi)
                        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                        OutHeight = CSng(Eval(CType(.txtHeight, TextBox).Text).Real * dpi)
                    Else 'cm
                        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                        OutWidth = CSng(Eval(CType(.txtWidth, TextBox).Text).Real / 2.54 * dpi)
                        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                        OutHeight = CSng(Eval(CType(.txtHeight, TextBox).Text).Real / 2.54 * dpi)
                    End If
                    ' Factor設定
                    Factor = OutWidth / w

                    ' Factor is the larger of the two ratios, so the rendered bitmap is never
                    ' smaller than the request on either axis. The later StretchBlt then squeezes
                    ' the other axis to the exact size.
                    If (OutHeight / h) > Factor Then
                        Factor = OutHeight / h
                    End If
                End If

                'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                StdPictureCreator.pubBmpResolution = CInt2(Eval(.cmbDPI.Text).Real)
				'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
				If .chkKeepRatio.Checked Then sx = -1
                'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
                AntiAlias = .chkAntiAlias.Checked
                If AntiAlias Then
                    ' Smoothing renders at three times the size, and the result is shrunk back in
                    ' the resize step.
                    nLevel = 3
                Else
                    nLevel = 1
                End If
			
				'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
				bmKeepOrgColor = .chkOrgColor.Checked
            Else
                ' Cancel
                GoTo EndPart
			End If
		End With
		SaveWidth = w * Factor
		SaveHeight = h * Factor
        ' The page is rendered at SaveWidth × nLevel but must end up at OutWidth × OutHeight. A
        ' second bitmap and a StretchBlt are needed when either axis differs by more than 0.01
        ' pixel, a margin that absorbs Single rounding. Example: w=100, h=50 and 300×100 px asked
        ' without smoothing gives Factor 3, a 300×150 render and a stretch to 300×100.
        NeedResize = ((System.Math.Abs(SaveWidth * nLevel - OutWidth) > 0.01) Or (System.Math.Abs(SaveHeight * nLevel - OutHeight) > 0.01))
		NoError = True
		
		If Index = 5 Then
			szTmp = ".png"
		Else
			With SaveFileDialog1
				.OverwritePrompt = True
				.Filter = "非圧縮ビットマップ(*.bmp)|*.bmp|PNG(*.png)|*.png|JPG(*.jpg)|*.jpg|GIF(*.gif)|*.gif|TIFF(*.tiff)|*.tiff|すべて(*.*)|*.*"
                .FilterIndex = FilterIndex
				Call SetSaveName(SaveFileDialog1, InitialFileName)
				If .ShowDialog() <> DialogResult.OK Then
					'UPGRADE_WARNING (#4077)~~Warning!!!, statement(s) may need to be moved or modified. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="360D8FE5-6EC7-4AA4-A633-BA3F9BC45566"'
					Exit Sub
				End If
				'UPGRADE_WARNING (#1041)~~$(Project) Uses a function that is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC46F5EE-D941-4EC9-A762-60FD7F4AD9DB"'
                sFile = .FileName
				FilterIndex = .FilterIndex
			End With
			i = InStrRev(sFile, IO.Path.DirectorySeparatorChar)
			If i = 0 Then
				pall = sFile
			Else
				szDir = VB.Left(sFile, i)
				pall = Mid(sFile, i + 1)
			End If
			i = InStrRev(pall, ".")
			' Only a known image extension is cut off, matched in lower case as a substring of the
			' list, so ".tif" counts too. The extension written is always the one for the chosen
			' filter, so "pic.png" saved under the BMP filter becomes "pic.bmp".
			If i > 0 Then 'ピリオドがあり拡張子ならカット
				'UPGRADE_WARNING (#1041)~~$(Project) Uses a function that is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC46F5EE-D941-4EC9-A762-60FD7F4AD9DB"'
				sResult = LCase(Mid(pall, i))
				'UPGRADE_WARNING (#1041)~~$(Project) Uses a function that is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC46F5EE-D941-4EC9-A762-60FD7F4AD9DB"'
				If InStr(".bmp.png.jpg.gif.tiff", sResult) > 0 Then
					'UPGRADE_WARNING (#1041)~~$(Project) Uses a function that is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC46F5EE-D941-4EC9-A762-60FD7F4AD9DB"'
					pall = VB.Left(pall, i - 1)
				End If
			End If
			Select Case FilterIndex
				Case 2
					szTmp = ".png"
				Case 3
					szTmp = ".jpg"
				Case 4
					szTmp = ".gif"
				Case 5
					szTmp = ".tiff"
				Case Else
					szTmp = ".bmp"
			End Select
            ' Stored without extension, so the next dialog proposes the same name.
            InitialFileName = szDir & pall
		End If

        ' From the On Error below, every error, including Err.Raise(480), goes to Cleanup, which
        ' restores the page, flags and cursor and deletes the DCs and bitmaps. Earlier exits skip Cleanup
        ' because nothing has been changed or allocated yet.
        System.Windows.Forms.Application.DoEvents()
        'UPGRADE_WARNING (#2050)~~$(Project) On Error statement is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FE5AF614-D20D-4DAE-B1F6-FAC2C2D747AB"'
        On Error GoTo Cleanup
		If Index < 5 Then
			sFile = szDir & pall & szTmp
		Else
			' Slides always go through one PNG file in the work folder, reused for every page.
			sFile = pubWorkDir & "mf_temp_ppt" & szTmp
		End If

        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
        Me.Cursor = Cursors.WaitCursor
        pubCopying = Not pubForceVisible
        ' Index 4 and 5 change MfPage while looping, so the page shown before is restored in
        ' Cleanup.
        CurPage = MfPage

        If Index >= 4 Then
            rStart = 0
            rEnd = MfPageMax
        Else
            rStart = MfPage
            rEnd = MfPage
        End If
        If Index = 4 Then
            pubAskDontAskAgain = True
            pubAskFirstTime = True
        End If
        For p = rStart To rEnd
            ' 全頁処理ループ

            nClickPrint = 0
' When DrawBm2 asks for another pass, the same page is drawn again from here with nClickPrint
' raised, giving one file per pass.
Redo_AllpagesNext:
            If Index < 4 Then
                ok = True
            Else
                ' f holds 1-based page numbers between commas, so searching for ",p," keeps page 1
                ' from matching 11, while p itself is 0-based. Non-printable and master pages are
                ' always skipped.
                ok = InStr(f, "," & (p + 1) & ",") > 0 And MfCollection(p).Printable And Not MfCollection(p).Master
                If ok Then
                    StatusBarHelp("保存中... " & (p + 1) & "ﾍﾟｰｼﾞ [ESC] 中止")
                    MfPage = p
                    Redraw(False)
                    System.Windows.Forms.Application.DoEvents()
                    pubCopying = Not pubForceVisible
                End If
            End If
            If Not ok Then
                GoTo SkipPage
            End If

            ' Display Deviceに合った互換性ビットマップを作成してDCに選択
            Dim g As Graphics
            Dim hDisplayDC As Integer
            ' The display DC is only borrowed to create the two compatible DCs and is released at
            ' once.
            g = Graphics.FromHwnd(Me.Handle)
            hDisplayDC = g.GetHdc.ToInt32
            CompatDC = CreateCompatibleDC(hDisplayDC)
            CompatDC2 = CreateCompatibleDC(hDisplayDC)
            g.ReleaseHdc()
            g.Dispose()

            ' If the supersampled bitmap cannot be created, smoothing drops one level at a time
            ' down to 1. Only a failure at level 1 raises error 480 into Cleanup. The lowered
            ' nLevel stays for the remaining pages and triggers the message at the end.
            Do
                BitmapObject = StdPictureCreator.CreateBitmap24(CInt2(SaveWidth * nLevel), CInt2(SaveHeight * nLevel))

                If BitmapObject <> 0 Then
                    Exit Do
                End If
                If nLevel > 1 Then
                    nLevel = nLevel - 1
                Else
                    NoError = False
                    'UPGRADE_WARNING (#2081)~~Err.Raise has no equivalent in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="3234C5E1-078F-4978-9974-76F16BC74B3E"'
                    Err.Raise(480)
                End If
            Loop

            OldBitmap = SelectObject(CompatDC, BitmapObject)
            ' The WHITENESS raster operation fills the new bitmap with white before anything is
            ' drawn; the source DC is not used.
            BitBlt(CompatDC, 0, 0, CInt2(SaveWidth * nLevel), CInt2(SaveHeight * nLevel), 0, 0, 0, &HFF0062)

            If NeedResize Then
                BitmapObject2 = StdPictureCreator.CreateBitmap24(CInt2(OutWidth), CInt2(OutHeight))
                If BitmapObject2 = 0 Then
                    SelectObject(CompatDC, OldBitmap)
                    ' The first bitmap is released here before the error is raised.
                    DeleteObject(BitmapObject)
                    BitmapObject = 0
                    NoError = False
                    Err.Raise(480)
                End If

                OldBitmap2 = SelectObject(CompatDC2, BitmapObject2)
            End If

            ' Only whole-canvas exports get the page background; selections and marked areas stay
            ' on white.
            If Index = 0 Or Index = 4 Or Index = 5 Then
                ' 背景画面出力
                BackgroundPaint(CompatDC, MfCollection(MfPage), 0, 0, CInt2(SaveWidth * nLevel), CInt2(SaveHeight * nLevel))
            End If

            If True Then
                Dim sEmf As Boolean
                sEmf = pubOutEMF
                ' Drawing runs with pubOutEMF forced on, and the previous value is restored right
                ' after.
                pubOutEMF = True
                ' オブジェクト出力
                If SaveAll Then
                    ClickNext = DrawBm2(CompatDC, Index, (Factor * nLevel))
                Else
                    DrawBm(CompatDC, Index, (Factor * nLevel))
                End If
                pubOutEMF = sEmf
            End If
            ' ビットマップ リサイズ
            If NeedResize Then
                Dim iResult As Integer
                ' Mode 3 (COLORONCOLOR) drops pixels and keeps exact colours, while mode 4
                ' (HALFTONE) averages them, which is what makes supersampling smooth. The previous
                ' mode is put back after the copy.
                If bmKeepOrgColor Then
                    iResult = SetStretchBltMode(CompatDC2, 3)
                Else
                    iResult = SetStretchBltMode(CompatDC2, 4)  'Halftone
                End If
                StretchBlt(CompatDC2, 0, 0, CInt2(OutWidth), CInt2(OutHeight), CompatDC, 0, 0, CInt2(SaveWidth * nLevel), CInt2(SaveHeight * nLevel), &HCC0020)
                SetStretchBltMode(CompatDC2, iResult)

                SelectObject(CompatDC, OldBitmap)
                DeleteObject(BitmapObject)
                BitmapObject = 0
                SelectObject(CompatDC2, OldBitmap2)

                If Index = 4 Then
                    If ClickNext Or nClickPrint > 0 Then
                        ' The three-digit 1-based page number comes from 1001+p: p=0 gives "001"
                        ' and p=11 gives "012". Extra passes of one page add A, B, C… from Chr(65
                        ' + nClickPrint).
                        StdPictureCreator.SavePicture(StdPictureCreator.CreateBitmapPicture(BitmapObject2), szDir & pall & "-" & VB.Right(CStr(1001 + p), 3) & Chr(65 + nClickPrint) & szTmp, "")
                    Else
                        StdPictureCreator.SavePicture(StdPictureCreator.CreateBitmapPicture(BitmapObject2), szDir & pall & "-" & VB.Right(CStr(1001 + p), 3) & szTmp, "")
                    End If
                Else
                    StdPictureCreator.SavePicture(StdPictureCreator.CreateBitmapPicture(BitmapObject2), sFile, "")
                End If

            Else
                SelectObject(CompatDC, OldBitmap)
                If Index = 4 Then
                    If ClickNext Or nClickPrint > 0 Then
                        StdPictureCreator.SavePicture(StdPictureCreator.CreateBitmapPicture(BitmapObject), szDir & pall & "-" & VB.Right(CStr(1001 + p), 3) & Chr(65 + nClickPrint) & szTmp, "")
                    Else
                        StdPictureCreator.SavePicture(StdPictureCreator.CreateBitmapPicture(BitmapObject), szDir & pall & "-" & VB.Right(CStr(1001 + p), 3) & szTmp, "")
                    End If
                Else
                    StdPictureCreator.SavePicture(StdPictureCreator.CreateBitmapPicture(BitmapObject), sFile, "")
                End If
            End If

            BitmapObject = 0
            BitmapObject2 = 0
            If CompatDC <> 0 Then
                DeleteDC(CompatDC)
                ' Reset to 0 so Cleanup does not delete the same DC again after ESC or an error on
                ' the next page.
                CompatDC = 0
            End If
            If CompatDC2 <> 0 Then
                DeleteDC(CompatDC2)
                CompatDC2 = 0
            End If
            If Index = 5 Then
                ' pptスライド作成
                With PPT.Slides
                    ' Layout 12 is a blank slide. LinkToFile 0 and SaveWithDocument -1 embed the
                    ' picture, so the temporary file can be overwritten by the next page and
                    ' deleted in Cleanup.
                    With .Add(CInt2(.Count) + 1, 12).Shapes.AddPicture(FileName:=sFile, LinkToFile:=0, SaveWithDocument:=-1, Left:=0, Top:=0)
                        ' sx is -1, the Office true value, only when the keep-ratio box was
                        ' checked, otherwise 0.
                        .LockAspectRatio = sx
                        ' Height is fitted first. With the ratio locked, a picture that is then
                        ' too wide is fitted to the slide width and centred vertically, otherwise
                        ' centred horizontally. Without the lock it is stretched to fill the
                        ' slide.
                        .Height = SlideHeight
                        If sx <> 0 Then
                            If .Width > SlideWidth Then
                                .Width = SlideWidth
                                .Top = 0.5 * (SlideHeight - .Height)
                            Else
                                .Left = 0.5 * (SlideWidth - .Width)
                            End If
                        Else
                            .Width = SlideWidth
                        End If
                    End With
                End With
            End If

SkipPage:
            ' ESC ends the loop through Cleanup with no error set, so no failure message appears.
            System.Windows.Forms.Application.DoEvents()
            'UPGRADE_WARNING (#2064)~~Result of function EscKeyDown has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            If EscKeyDown() Then GoTo Cleanup

            If ClickNext Then
                nClickPrint += 1
                GoTo Redo_AllpagesNext
            End If

        Next

Cleanup:
        If Index = 5 Then
            PPT = Nothing
            SafeKill(sFile)
        End If

        If Index >= 4 Then
            StatusBarHelp("")
        End If

        MfPage = CurPage

        pubCopying = False
        pubAskDontAskAgain = False
        pubAskFirstTime = False
        If CompatDC <> 0 Then DeleteDC(CompatDC)
        If CompatDC2 <> 0 Then DeleteDC(CompatDC2)
        If BitmapObject <> 0 Then DeleteObject(BitmapObject)
        If BitmapObject2 <> 0 Then DeleteObject(BitmapObject2)
        ' マウスカーソル
        'UPGRADE_ISSUE (#2064)~~Property was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="84899E76-C689-4DB2-A6AA-A5A6D8D012B7"'
        Me.Cursor = Cursors.Default
        Redraw(False)
        If Err.Number <> 0 Or (Not NoError) Then
            Reset()
            GMsgBox("現在の設定では指定されたビットマップを作成できません。<BR>Ctrl+Shift+Nでもう一つメタファイルコンポーザを起動し、このページだけをコピーして実行してみてください。<BR 2>" & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        ElseIf AntiAlias And nLevel = 1 Then
            ' Smoothing was asked for, but nLevel fell to 1 in the bitmap loop.
            GMsgBox("出力するビットマップのサイズが大きすぎるため、アンチエイリアシング（スムージング）をかけることはできませんでした。", MsgBoxStyle.Information, "", Nothing, 0)
		End If
EndPart:
	End Sub
	
    ''' <summary>
    ''' Any exception from Kill is ignored, so a missing file does not break Cleanup.
    ''' </summary>
    Private Sub SafeKill(ByVal f As String)
        Try
            'UPGRADE_WARNING (#1041)~~$(Project) Uses a function that is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC46F5EE-D941-4EC9-A762-60FD7F4AD9DB"'
            Kill(f)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuSaveMetafile_Canvas_Click(sender As System.Object, e As System.EventArgs) Handles MenuSaveMetafile_Canvas.Click
		pubDialogTitle = "メタファイルに保存"
		'UPGRADE_WARNING (#2050)~~$(Project) On Error statement is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FE5AF614-D20D-4DAE-B1F6-FAC2C2D747AB"'
		On Error Resume Next
        DoMenuSaveMf(0)
        'UPGRADE_WARNING (#2064)~~Result of function EndMenu has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		EndMenu()
	End Sub
	
    Private Sub MenuSaveMetafile_Objects_Click(sender As System.Object, e As System.EventArgs) Handles MenuSaveMetafile_Objects.Click
		pubDialogTitle = "メタファイルに保存"
		'UPGRADE_WARNING (#2050)~~$(Project) On Error statement is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FE5AF614-D20D-4DAE-B1F6-FAC2C2D747AB"'
		On Error Resume Next
        DoMenuSaveMf(1)
        'UPGRADE_WARNING (#2064)~~Result of function EndMenu has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		EndMenu()
	End Sub
	
    Private Sub MenuSaveMetafile_Rectarea_Click(sender As System.Object, e As System.EventArgs) Handles MenuSaveMetafile_Rectarea.Click
		pubDialogTitle = "メタファイルに保存"
		'UPGRADE_WARNING (#2050)~~$(Project) On Error statement is not supported in Visual Basic .NET. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FE5AF614-D20D-4DAE-B1F6-FAC2C2D747AB"'
		On Error Resume Next
        DoMenuSaveMf(2)
        'UPGRADE_WARNING (#2064)~~Result of function EndMenu has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		EndMenu()
	End Sub
End Class
