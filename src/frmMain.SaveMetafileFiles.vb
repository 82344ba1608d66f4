' Handles several menu commands of the main form: saving the drawing as metafiles, editing
' header/footer entries, deleting shapes outside the canvas, deleting duplicate shapes and
' choosing the working folder. Each click handler sets pubDialogTitle, calls its DoMenu routine
' and then calls EndMenu. The routines share the current page state: MfCollection(MfPage) holds
' the shapes, and Redraw refreshes the view after a change. The save routine renders one page at a
' time through an MFDraw object, and it can temporarily move MfPage to walk the pages. Any file
' names built here are appended directly to pubWorkDir, which the work-folder command sets.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Windows API call that writes the Windows folder path into the StringBuilder. GetWinDir calls
	''' it when no environment variable names a folder.
	''' </summary>
	Private Declare Auto Function GetWindowsDirectory Lib "kernel32" (ByVal s As System.Text.StringBuilder, ByVal nSize As Integer) As Integer
    ''' <summary>
    ''' Pixel size of the area being saved. DoMenuSaveMf reads it for every file it writes.
    ''' </summary>
    Private nCopyWidth As Integer
    Private nCopyHeight As Integer

	''' <summary>
	''' Saves metafiles. Index 1 saves the selection, or takes the Index 2 path when the single
	''' selected shape is a rectangle area. Index 2 saves a rectangle area. Index 4 writes each
	''' chosen page to its own numbered file. Index 5 adds each chosen page as a new slide to the
	''' open PowerPoint presentation. From the handler setup onward, ESC and runtime errors both
	''' jump to QuitError, which also runs after a normal finish.
	''' </summary>
	Private Sub DoMenuSaveMf(ByVal Index As Integer)
		' Static, so the last EMF and the last WMF path survive between calls and are offered
		' again through SetSaveName.
		Static MF_EMF0 As String
		Static MF_WMF0 As String
		Dim cMf As MFDraw = New MFDraw ' Class変数生成
		Dim PptObject As Object

		'Image Object
		Dim fPptWidth, fPptHeight As Single

		Dim strSaveFile, strExt As String
		Dim strExtTmp As String
        Dim sngWidth, sngHeight As Single ' Preview Size
		Dim strPageMap As String

		Dim fScaling As Single
		Dim strSaveDir, nPages As String

		Dim nPage, nPage1, nPageEnd As Integer
		Dim nOrgPage As Integer
		Dim nSelCount As Integer
		Dim bPrint, bDefault As Boolean
		Dim bNextClip As Boolean
		Dim nSaveMfIndex As Integer
		Dim lp As Integer

		' Checked before any dialog opens. The slide master size read here is later given to every
		' inserted picture.
		If Index = 5 Then
			PptObject = GetPresentation()
			If PptObject Is Nothing Then
				GMsgBox("このコマンドは挿入先のMicrosoft PowerPointを開いた状態で実行してください。", vbInformation Or vbOKOnly, "", Nothing, 0)
				Exit Sub
			End If
			fPptWidth = PptObject.SlideMaster.Width
			fPptHeight = PptObject.SlideMaster.Height
		End If

		' The map uses 1-based page numbers while MfPage is 0-based. With MfPageMax 11 the
		' all-pages option passes "1-12". With a single page no dialog opens and the map holds
		' page 1 only. Indexes below 4 never read the map.
		If MfPageMax = 0 Then
			strPageMap = AnalyzePage("1")
		ElseIf Index >= 4 Then
			Call CenterAlign(frmSelPage, DLG_VERTPOS.DVP_Center)
			With frmSelPage
				.txtPages.Enabled = .optPage_2.Checked
				If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
			End With
			System.Windows.Forms.Application.DoEvents()

            With frmSelPage
                If .optPage_0.Checked Then
                    strPageMap = AnalyzePage((MfPage + 1).ToString)
                ElseIf .optPage_1.Checked Then
                    strPageMap = AnalyzePage("1-" & (MfPageMax + 1).ToString)
                Else
                    strPageMap = AnalyzePage(.txtPages.Text)
                End If
                ' bDefault chooses PrepareMf2 over PrepareMf for every page. Only PrepareMf2 sets
                ' bNextClip, which asks for another clip of the same page.
                bDefault = .chkAllPresentation.Checked
            End With
        End If


        Select Case Index
            Case 1
                nSelCount = AnySelection2()
                If nSelCount = 0 Then Exit Sub
                If nSelCount = 1 Then
                    If Not (MfActive Is Nothing) Then
                        If MfActive.FundType = "rectarea" Then
                            Index = 2
                        End If
                    End If
                End If
            Case 2
                If Not AnyRectArea() Then Exit Sub
        End Select

        ' Indexes 4 and 5 call GetMfOut with 0, and nSaveMfIndex stays 0 for them.
        If Index < 4 Then
            If Not GetMfOut(Index) Then Exit Sub
        Else
            If Not GetMfOut(0) Then Exit Sub
        End If

        ' Index 5 opens no file dialog. Each picture passes through a temporary file in
        ' pubWorkDir, which is deleted under QuitError.
        If Index = 5 Then
            '一時的に保存
            If pubOutEMF Then
                strExt = ".emf"
            Else
                strExt = ".wmf"
            End If
        Else
            With SaveFileDialog1
                .OverwritePrompt = True
                If pubOutEMF Then
                    SetSaveName(SaveFileDialog1, MF_EMF0)
                    .Filter = "拡張メタファイル(*.emf)|*.emf|すべて(*.*)|*.*"
                    .FilterIndex = 0
                    If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                    strSaveFile = .FileName
                    MF_EMF0 = strSaveFile
                Else
                    SetSaveName(SaveFileDialog1, MF_WMF0)
                    .Filter = "標準メタファイル(*.wmf)|*.wmf|すべて(*.*)|*.*"
                    .FilterIndex = 0
                    If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                    strSaveFile = .FileName
                    MF_WMF0 = strSaveFile
                End If
            End With
        End If

        System.Windows.Forms.Application.DoEvents()
        On Error GoTo QuitError

        ' Splits the path into folder, base name and extension for the numbered Index 4 names. For
        ' out\Fig.EMF: strSaveDir becomes out\, the extension lowercases to .emf and is accepted,
        ' and nPages becomes Fig. With any other extension, nPages keeps the whole name and strExt
        ' is not set.
        If Index < 5 Then
            '拡張子か
            lp = InStrRev(strSaveFile, IO.Path.DirectorySeparatorChar)
            If lp = 0 Then
                nPages = strSaveFile
            Else
                strSaveDir = Strings.Left(strSaveFile, lp)
                nPages = Mid(strSaveFile, lp + 1)
            End If
            lp = InStrRev(nPages, ".")
            If lp > 0 Then
                strExtTmp = LCase(Mid(nPages, lp))
                If InStr(".emf.wmf", strExtTmp) > 0 Then
                    strExt = strExtTmp
                    nPages = Strings.Left(nPages, lp - 1)
                End If
            End If
            If pubOutEMF Then
                MF_EMF0 = strSaveFile
            Else
                MF_WMF0 = strSaveFile
            End If
        Else
            strSaveFile = pubWorkDir & "mf_temp_ppt" & strExt
        End If

        ' Read once, so every page of one run renders with the same scaling.
        fScaling = FineScaling
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        pubCopying = Not pubForceVisible

        If Index < 4 Then
            nSaveMfIndex = Index
        End If

        ' For Indexes 4 and 5 MfPage moves from page to page. It is restored from nOrgPage under
        ' QuitError, including after ESC or an error.
        nOrgPage = MfPage
        If Index >= 4 Then
            nPage1 = 0
            nPageEnd = MfPageMax
        Else
            nPage1 = MfPage
            nPageEnd = MfPage
        End If

        If Index = 4 Then
            pubAskDontAskAgain = True
            pubAskFirstTime = True 'はじめての場合
        End If

        ' Indexes 4 and 5 visit every page from 0 to MfPageMax and let the map filter them. Other
        ' indexes run once, on the current page.
        For nPage = nPage1 To nPageEnd

            ' nClickPrint counts the clips of one page. The inner loop repeats while bNextClip is
            ' True, and the count supplies the letter in the file name.
            nClickPrint = 0
			Do
                If Index < 4 Then
                    bPrint = True
                Else
                    'ページを選択して保存
                    bPrint = InStr(strPageMap, "," & (nPage + 1).ToString & ",") > 0 And MfCollection(nPage).Printable And Not MfCollection(nPage).Master
                    If bPrint Then
                        StatusBarHelp("保存中... " & (nPage + 1).ToString & "ﾍﾟｰｼﾞ [ESC] 中止")
                        MfPage = nPage
                        ' The page is made current and redrawn before it is rendered. DoEvents
                        ' lets the status text and the redraw appear.
                        Redraw(False)
                        System.Windows.Forms.Application.DoEvents()
                        pubCopying = Not pubForceVisible
                    End If
                End If

                If bPrint Then

                    'ひとつのメタファイルのサイズをメタファイルに設定
                    pubRenderMetafile = True
                    pubRenderScaling = fScaling

                    If bDefault Then
                        bNextClip = PrepareMf2(nSaveMfIndex, cMf, 0) ' 用紙サイズでメタファイル設定

                    Else
                        PrepareMf(nSaveMfIndex, cMf, 0) ' 用紙サイズでメタファイル設定
                    End If

					' The DC is needed only for Pixel2Himetric. It is released and disposed before
					' the file is written.
					Dim grp As System.Drawing.Graphics = picWork.CreateGraphics()
					Dim hdc As IntPtr = grp.GetHdc()
					' The pixel-to-HIMETRIC factors of picWork's screen DC scale nCopyWidth and
					' nCopyHeight into the 0.01 mm size that EndDrawToFile takes, as the EMF's frame.
					Pixel2Himetric(hdc.ToInt32, sngWidth, sngHeight) ' Scaling Factor
					grp.ReleaseHdc()
					grp.Dispose()

					If Index = 4 Then
						If bNextClip Or nClickPrint > 0 Then
							' The name is built from the base, a dash, three page digits from
							' 1001+nPage, an optional clip letter and the extension. For page
							' index 2: "1003" gives "003", so the first clip of several is
							' Fig-003A.emf and the second is Fig-003B.emf (Chr(65+1) = B). A
							' single clip gives Fig-003.emf.
							cMf.EndDrawToFile(strSaveDir & nPages & "-" & Strings.Right(CStr(1001 + nPage), 3) & Chr(65 + nClickPrint) & strExt, CInt2(sngWidth * nCopyWidth), CInt2(sngHeight * nCopyHeight))
						Else
							cMf.EndDrawToFile(strSaveDir & nPages & "-" & Strings.Right(CStr(1001 + nPage), 3) & strExt, CInt2(sngWidth * nCopyWidth), CInt2(sngHeight * nCopyHeight))
						End If
					Else
						' Indexes below 4 write to the chosen path. Index 5 rewrites the same
						' temporary file for each slide.
						cMf.EndDrawToFile(strSaveFile, CInt2(sngWidth * nCopyWidth), CInt2(sngHeight * nCopyHeight))
					End If

					'---------------------------------------------------------------------------
					'wmf -> ppt
					'　スライドを追加 ... Add Slide
					'---------------------------------------------------------------------------
					'空白 = 12

					If Index = 5 Then
						With PptObject.Slides
							' LinkToFile 0 and SaveWithDocument -1 embed the picture, so deleting
							' the temporary file afterwards leaves the slides intact. Unlocking
							' the aspect ratio lets the picture stretch to the master's full width
							' and height.
							With .Add(.Count + 1, 12).Shapes.AddPicture(FileName:=strSaveFile, LinkToFile:=0, SaveWithDocument:=-1, Left:=0, Top:=0)
								.LockAspectRatio = False
								.Width = fPptWidth
								.Height = fPptHeight
							End With
						End With
					End If

                End If
                System.Windows.Forms.Application.DoEvents()
                ' ESC ends the whole run through the same cleanup as an error. Files and slides
                ' already written are kept.
                If EscKeyDown() Then GoTo QuitError
                If Not bNextClip Then Exit Do
                nClickPrint = nClickPrint + 1
            Loop
        Next nPage

' Reached on normal completion, on ESC and on runtime errors. Only a nonzero Err.Number produces
' the message.
QuitError:
		If Index = 5 Then
			PptObject = Nothing
			If IO.File.Exists(strSaveFile) Then Kill(strSaveFile)
		End If

		If Index >= 4 Then
			StatusBarHelp("")
			MfPage = nOrgPage
		End If

		' The run's global flags are cleared on every exit that passes the handler setup.
		pubCopying = False
		pubAskDontAskAgain = False ' 線の属性を聞かない
		pubAskFirstTime = False

		Cursor = System.Windows.Forms.Cursors.Default
        Redraw(False)
        If Err.Number <> 0 Then
            ' Reset closes any files opened with FileOpen before the error text is shown.
            Reset()
            GMsgBox(Err.Description, vbExclamation Or vbOKOnly, "", Nothing, 0)
        End If
    End Sub
	''' <summary>
	''' Adds, edits or deletes a header/footer. PrtHeader slots 1 to SM_CYVSCROLL pair with
	''' MenuHeaderFooters items, and the used slots are the leading run whose menu text is not
	''' empty. Index 0 appends a new slot; any other value edits that slot. The dialog works on
	''' frmHeader.m, which is copied back only when Tag is OK.
	''' </summary>
	Private Sub DoMenuHeaderFooters(ByVal Index As Integer)
        Dim i, j, nLen As Integer
		Dim strCaption As String

		' Counting stops at the first empty caption. When all slots are used, the loop ends one
		' past the limit, so nLen equals SM_CYVSCROLL.
		For i = 1 To SM_CYVSCROLL
            If Len(MenuHeaderFooters(i).Text) = 0 Then Exit For
		Next i
        nLen = i - 1
        If Index = 0 Then
            '新規
            i = nLen + 1
            nLen = nLen + 1
            ' When every slot is used, i passes the limit and the new entry is refused.
            If i > SM_CYVSCROLL Then
                GMsgBox("これ以上ヘッダー/フッターは追加できません。", vbExclamation Or vbOKOnly, "", Nothing, 0)
                Exit Sub
            End If
            With PrtHeader(i)
                ' A new entry starts as a four-point 100 by 100 shape with centred text and both
                ' alignments set to 1.
                .m = New MfMake
                .HAlign = 1
                .VAlign = 1
                With .m

                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .TextAlign = TextAlignConstants.TA_HCENTER Or TextAlignConstants.TA_VCENTER
                    .AddData(0, 0)
                    .AddData(100, 0)
                    .AddData(100, 100)
                    .AddData(0, 100)
                    .CalcPoints(False)
                End With
            End With
        Else
            i = Index
        End If

        frmHeader.m = New MfMake
        With PrtHeader(i)
			'class_copy
			.m.CopyObject(frmHeader.m, False, False)
			'view latest function content
			frmHeader.cmbHAlign.SelectedIndex = .HAlign
			frmHeader.txtHLen.Text = .HLength

			frmHeader.cmbVAlign.SelectedIndex = .VAlign
			frmHeader.txtVLen.Text = .VLength

			frmHeader.txtCaption.Text = .m.Caption

			'last pages filter
			If Len(.m.XFuncStr) > 0 Then
				frmHeader.txtPageRange.Text = .m.XFuncStr
			Else
				frmHeader.txtPageRange.Text = "1-"
			End If

			Call CenterAlign(frmHeader, DLG_VERTPOS.DVP_Center)
			' Cancel leaves the stored entry and the menu unchanged. Otherwise frmHeader.Tag tells
			' OK apart from DEL.
			If frmHeader.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

			Select Case CStr(frmHeader.Tag)
				Case "OK"

					frmHeader.m.CopyObject(.m, False, False)

					.m.XFuncStr = frmHeader.txtPageRange.Text

					.HAlign = frmHeader.cmbHAlign.SelectedIndex
                    ' Lengths go through Eval, so expressions are accepted. CInt2 converts the
                    ' real part of the result.
                    .HLength = CInt2(Eval(frmHeader.txtHLen.Text).Real)

                    .VAlign = frmHeader.cmbVAlign.SelectedIndex
                    .VLength = CInt2(Eval(frmHeader.txtVLen.Text).Real)

                ' Deleting shifts every later slot down by one: with nLen 4 and i 2, slots 3 and 4
                ' move to 2 and 3. CopyObject runs from slot j+1 into slot j, the same direction
                ' used to fill frmHeader.m. The old last slot keeps its data but falls outside
                ' nLen, so its menu item is hidden below.
                Case "DEL"
                    If nLen >= 2 Then
                        For j = i To nLen - 1
                            PrtHeader(j).HAlign = PrtHeader(j + 1).HAlign
                            PrtHeader(j).HLength = PrtHeader(j + 1).HLength
                            PrtHeader(j).VAlign = PrtHeader(j + 1).VAlign
                            PrtHeader(j).VLength = PrtHeader(j + 1).VLength
                            PrtHeader(j + 1).m.CopyObject(PrtHeader(j).m, False, False)
                        Next j
                    End If
                    nLen = nLen - 1
            End Select
        End With

        ' The menu is rebuilt from the first nLen slots. Captions over 32 characters are cut to 30
        ' plus "...", so a 40-character caption shows as 33.
        For i = 1 To SM_CYVSCROLL
			If i <= nLen Then
				strCaption = PrtHeader(i).m.Caption
				If Len(strCaption) > 32 Then strCaption = Strings.Left(strCaption, 30) & "..."
                MenuHeaderFooters(i).Text = strCaption
                MenuHeaderFooters(i).Visible = True
			Else
				MenuHeaderFooters(i).Text = ""
                MenuHeaderFooters(i).Visible = False
            End If
		Next i
	End Sub
    ''' <summary>
    ''' The menu item's Tag holds the slot number; an item without a Tag gives 0, a new entry.
    ''' Resume Next lets EndMenu run even if the routine fails.
    ''' </summary>
    Private Sub MenuEditHeader_Click(ByVal sender As Object, e As EventArgs) Handles MenuEditHeader.Click

        pubDialogTitle = "ヘッダー／フッター"
        On Error Resume Next
        Dim nIndex As Integer = 0
        If CType(sender, ToolStripMenuItem).Tag IsNot Nothing Then
            nIndex = CInt2(CType(sender, ToolStripMenuItem).Tag)
        End If
        DoMenuHeaderFooters(nIndex)
        EndMenu()
    End Sub
    Private Sub MenuDeleteOutliers_Click(ByVal sender As Object, e As EventArgs) Handles MenuDeleteOutliers.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        DoMenuWipe()
        EndMenu()
    End Sub
    ''' <summary>
    ''' Deletes shapes on the current page that lie wholly outside the canvas. Empty groups are
    ''' removed first, then every non-marker shape entirely outside is collected. If a collected
    ''' shape sits in a group that still reaches the canvas, the user chooses once how to treat such
    ''' groups. One undo step is recorded before anything is removed.
    ''' </summary>
    Private Sub DoMenuWipe()
        ' 消去

        Dim nOld, nNew As Integer
        Dim MfObj As MfPageObj
        Dim MfKids As MfPageObj
        Dim OneObj As MfMake
        Dim bChildExists As Boolean
        Dim bGo As Boolean
        Dim nCommand As Integer

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Delete all empty groups
        For Each OneObj In MfCollection(MfPage)
            If OneObj.FigType = FigTypeConstants.FIG_GROUP Then
                If OneObj.ChildrenCount() = 0 Then RemoveMfItem(OneObj, False)
            End If
        Next

        MfObj = New MfPageObj
        For Each OneObj In MfCollection(MfPage)
            bGo = False
            With OneObj
                ' A shape counts as outside only when its box misses the canvas completely: MaxX2
                ' < 0 means wholly left, MinX2 > CanvasWidth wholly right, and the same for Y. A
                ' shape crossing an edge stays.
                If Not .IsLineMarker Then
                    If .MaxX2 < 0 Then
                        bGo = True
                    ElseIf .MinX2 > CanvasWidth Then
                        bGo = True
                    ElseIf .MaxY2 < 0 Then
                        bGo = True
                    ElseIf .MinY2 > CanvasHeight Then
                        bGo = True
                    End If
                    If bGo Then MfObj.Add(OneObj, Nothing, Nothing, Nothing)
                End If
            End With
        Next
        With MfObj
            If .Count = 0 Then
                Cursor = System.Windows.Forms.Cursors.Default
                GMsgBox("キャンバス外の図形はありませんでした。", vbOKOnly, "", Nothing, 0)
                Exit Sub
            End If

            ' Only the first child whose group is not itself outside raises the question. Choices
            ' map to nCommand 1 (delete the group), 2 (resize it) and 3 (children only). If no
            ' such child exists, nCommand stays 0 and takes the children-only branch.
            For Each OneObj In MfObj
                If OneObj.HasParent Then
                    If bChildExists = False Then
                        bGo = False
                        With OneObj.MfParent
                            If .MaxX < 0 Then
                                bGo = True
                            ElseIf .MinX > CanvasWidth Then
                                bGo = True
                            ElseIf .MaxY < 0 Then
                                bGo = True
                            ElseIf .MinY > CanvasHeight Then
                                bGo = True
                            End If
                        End With
                        If Not bGo Then
                            bChildExists = True
                            Cursor = System.Windows.Forms.Cursors.Default
                            Select Case ChooseBoxEx("キャンバス外の図形を削除", "キャンバス外の図形を含むグループがあります。", "グループを削除(&D)*|キャンバス外の図形を含むグループ全体を削除します。", _
                                                    "グループのサイズを調整(&A)|キャンバス外の図形を削除し、グループのサイズを更新します。", _
                                                    "子オブジェクトのみを削除(&C)|キャンバス外の図形のみを削除します。", _
                                                    "キャンセル#")
                                Case 0
                                    nCommand = 1
                                Case 1
                                    nCommand = 2
                                Case 2
                                    nCommand = 3
                                Case Else
                                    Exit Sub
                            End Select
                        End If
                    End If
                End If
            Next 'OneObj
        End With
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        SetUndo(Nothing)
        nOld = MfCollection(MfPage).Count()
        MfKids = New MfPageObj
        ' Each shape is detached from its group, its own children are deleted and it is removed.
        ' The groups it left are gathered in MfKids for the follow-up chosen above.
        For Each OneObj In MfObj
            'remove OneObj from group
            If OneObj.HasParent Then
                MfKids.Add(OneObj.MfParent, Nothing, Nothing, Nothing)
                OneObj.MfParent.DeleteChild(OneObj)
            End If
            If OneObj.ChildrenCount > 0 Then OneObj.DeleteChildren(False)
            RemoveMfItem(OneObj, False)
        Next

        Select Case nCommand
            Case 1
                For Each OneObj In MfKids
                    ' The Exists check skips a group that was already removed, for example one
                    ' listed twice in MfKids.
                    If MfCollection(MfPage).Exists(OneObj.Key) Then
                        OneObj.DeleteChildren(False)
                        RemoveMfItem(OneObj, False)
                    End If
                Next
            Case 2
                For Each OneObj In MfKids
                    If MfCollection(MfPage).Exists(OneObj.Key) Then
                        If OneObj.ChildrenCount = 0 Then
                            RemoveMfItem(OneObj, False)
                        Else
                            ' Groups that still have children are shrunk with Minimize; groups
                            ' left empty are removed.
                            OneObj.Minimize()
                        End If
                    End If
                Next
            Case Else
                For Each OneObj In MfKids
                    If MfCollection(MfPage).Exists(OneObj.Key) Then
                        If OneObj.ChildrenCount = 0 Then
                            RemoveMfItem(OneObj, False)
                        End If
                    End If
                Next
        End Select

        nNew = MfCollection(MfPage).Count()
        Redraw(False)
        bEditFlag = True
        Cursor = System.Windows.Forms.Cursors.Default
        GMsgBox(nOld - nNew & "個のキャンバス外の図形を削除しました。", vbOKOnly, "", Nothing, 0)
    End Sub
    Private Sub MenuDeleteDuplicated_Click(ByVal sender As Object, e As EventArgs) Handles MenuDeleteDuplicated.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuRemoveDuplicated()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Removes top-level shapes that IsSameAs reports equal to another top-level shape. The walk
    ''' goes from the last item down and flags each visited shape Operated. Matches found for it
    ''' therefore always sit at lower indexes and are queued, while the visited shape is kept. If
    ''' the active shape is queued, the shape it matched becomes active after removal.
    ''' </summary>
    Private Sub DoMenuRemoveDuplicated()
        Dim TestObj As MfMake
        Dim RemoveObj, tObj, aObj As MfMake
        Dim i As Integer
        Dim nAns As Integer
        Dim SameObj As New MfPageObj

        ' Runs first because the walk relies on the Operated flag to skip shapes already handled.
        ClearOperation()

        'delete same
        With MfCollection(MfPage)
            For i = .Count To 1 Step -1
                tObj = .Item(i)
                If tObj.NoParent Then
                    tObj.Operated = True
                    For Each TestObj In MfCollection(MfPage)
                        If TestObj.NotOperated Then
                            If TestObj.NoParent Then
                                If TestObj.IsSameAs(tObj) Then
                                    TestObj.Operated = True
                                    SameObj.Add(TestObj, Nothing, Nothing, Nothing)
                                    If TestObj Is MfActive Then
                                        aObj = tObj
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End With

        'remove duplicated mf objects
        With SameObj
            nAns = .Count
            If nAns > 0 Then
                ' Any answer other than No goes ahead. SetUndo records one undo step for all the
                ' removals.
                If GMsgBox(nAns & "個の重複オブジェクト（配置と種類が同じで線の色やスタイルだけが異なるオブジェクト）があります。<BR>重複しているものを削除しますか。", vbYesNo Or vbQuestion, "", Nothing, 0) <> vbNo Then
                    SetUndo(Nothing)
                    For Each RemoveObj In SameObj
                        RemoveMfItem(RemoveObj, True)
                    Next

                    If Not (aObj Is Nothing) Then SetMfActive(aObj, False)

                    Redraw(False)
                    bEditFlag = True
                End If
            Else
                GMsgBox("重複オブジェクト（配置と種類が同じで線の色やスタイルだけが異なるオブジェクト）はありません。", vbOKOnly, "", Nothing, 0)
            End If
        End With
    End Sub
    Private Sub MenuWorkDir_Click(ByVal sender As Object, e As EventArgs) Handles MenuWorkDir.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuSetWorkDir()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Asks for a working folder until CanWrite accepts it, then saves the setting. Cancelling
    ''' keeps the current folder if it is writable. Otherwise, and after picking a folder that
    ''' fails, a warning is shown, pubWorkDir falls back to the temp folder and the dialog opens
    ''' again there.
    ''' </summary>
    Private Sub DoMenuSetWorkDir()
        Dim dlgtxt As String
        Dim strWorkDir As String

        Do
            dlgtxt = BrowseForFolder(Me, _
                                     "書き込み可能なオンライン以外のディレクトリを指定してください。" & vbNewLine & _
                                     "現在の設定: " & pubWorkDir, pubWorkDir, True)
            If dlgtxt = vbNullString Then
                If CanWrite() Then Exit Do
            Else
                ' A trailing path separator is needed because file names are appended directly to
                ' pubWorkDir.
                If Strings.Right(dlgtxt, 1) <> IO.Path.DirectorySeparatorChar Then dlgtxt = dlgtxt & IO.Path.DirectorySeparatorChar
                pubWorkDir = dlgtxt
                ' The three temporary file paths follow the newly chosen folder.
                MF_TEMPX = pubWorkDir & "mf_temp.mfx"
                MF_TEMPD = pubWorkDir & "mf_temp.mfd"
                MF_TEMPB = pubWorkDir & "mf_temp.bin"
                If CanWrite() Then Exit Do
            End If
            GMsgBox("作業ディレクトリ" & vbNewLine & _
                    pubWorkDir & vbNewLine & _
                    "このディレクトリは書き込み不能です。" & vbNewLine & _
                    "プログラムの実行には再設定が必要です。", vbExclamation, "", Nothing, 0)
            ' The temp folder becomes both the current setting and the starting folder of the next
            ' prompt.
            strWorkDir = GetTempDir()
            pubWorkDir = strWorkDir
            If Strings.Right(pubWorkDir, 1) <> IO.Path.DirectorySeparatorChar Then pubWorkDir = pubWorkDir & IO.Path.DirectorySeparatorChar
        Loop
        ' Reached only after CanWrite has accepted pubWorkDir.
        SaveSetting("メタファイル コンポーザ", "Setting", "WorkDir", pubWorkDir)
    End Sub
    ''' <summary>
    ''' Takes TMP, then TEMP, then WINDIR, then the Windows folder from the API, moving on while the
    ''' value is unset. GetLongName is applied to the result.
    ''' </summary>
    Private Function GetTempDir() As String
        Dim strWorkDir As String

        strWorkDir = Environ("TMP")
        If strWorkDir = vbNullString Then strWorkDir = Environ("TEMP")
        If strWorkDir = vbNullString Then strWorkDir = Environ("WINDIR")
        If strWorkDir = vbNullString Then strWorkDir = GetWinDir()
        GetTempDir = GetLongName(strWorkDir)
    End Function
    ''' <summary>
    ''' The API writes the path into a builder of 256 characters and is given 255 as the size. The
    ''' builder's text becomes the result.
    ''' </summary>
    Private Function GetWinDir() As String
        Dim strSave As System.Text.StringBuilder
        strSave = New System.Text.StringBuilder(256)
        GetWindowsDirectory(strSave, 255)
        GetWinDir = strSave.ToString
    End Function
End Class
