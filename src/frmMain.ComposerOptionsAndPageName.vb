' Backs the composer's option dialog, thumbnail rebuilding, the New and Save toolbar buttons, the
' recent-file list, appending a file, page naming and printing on the main form. The option dialog
' is loaded from the form's flags and public settings, and only an OK result copies the values
' back. Drawing-related changes are gathered into one Redraw call at the end. Thumbnail commands
' set nShowThumbnail and rebuild the bitmaps through UpdateThumbnails; if that throws,
' ThumbnailsFailed resets the wait cursor and bSkipShowThumbnail. Recent-file entries keep their
' path in Tag, and entries whose file is missing can be removed by shifting the later ones up.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These flags are copied into the settings dialog and written back when it closes with OK;
    ''' bWhiteHandle also decides the handle colours chosen by DoWhiteHandle.
    ''' </summary>
    Dim bWhiteHandle As Boolean
    Dim bNoUpdatePos As Boolean
    Dim bZoomGrid As Boolean
    Dim bNoBackGrid As Boolean
    Dim bNumpadGuide As Boolean
    Dim bPlaceAlign As Boolean
    Dim bOpenF8On As Boolean
    Dim bNum2FuncKey As Boolean

    ''' <summary>
    ''' Works in two phases: copy every setting into frmSettings, then, on OK only, copy each one
    ''' back. Settings that change drawing are compared with their old value and only set bRedraw
    ''' when they differ. A few changes act at once: forced visibility and fine thumbnails rebuild
    ''' thumbnails, and the handle option recolours handles.
    ''' </summary>
    Private Sub DoMenuComposerOption()
        Dim bTmp As Boolean, bRedraw As Boolean
        CenterAlign(frmSettings, DLG_VERTPOS.DVP_Center)
        With frmSettings
            .chkMouseCoordinate.Checked = bMouseCoordinates
            ' bOffMarker is true when markers are hidden, so the checkbox shows its inverse;
            ' bKeepFraction at the integer-conversion box is inverted the same way.
            .chkShowMarker.Checked = bOffMarker = False
            .chkForceVisible.Checked = pubForceVisible
            .chkBindConfirm.Checked = bBindConfirm
            .chkShowVector.Checked = pubShowVector
            .chkActiveHandle.Checked = bWhiteHandle
            .chkActiveName.Checked = bShowActiveName
            .txtSize.Text = CStr(picName.Font.SizeInPoints)
            .chkFirstPage.Checked = bOpenFirstPage
            .chkNoUpdatePos.Checked = bNoUpdatePos
            .chkNoBackGrid.Checked = bNoBackGrid
            ' pubUndoLevel is a bit set, and each box shows one bit: with both bits set, both
            ' boxes are ticked.
            .chkUndoMove.Checked = (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE) = UndoLevelConstants.UNDOLEVEL_MOVE
            .chkUndoProp.Checked = (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) = UndoLevelConstants.UNDOLEVEL_PROP
            .chkAutoThumbnail.Checked = bAutoSyncThumbnail
            .chkFineThumbnail.Checked = bShowFineThumbnail
            .chkPreviewPicture.Checked = pubPreviewPicture
            .chkNumpadGuide.Checked = bNumpadGuide
            .chkStatusYellow.Checked = bStatusYellow
            .chkTransparentIfFilled.Checked = pubTransparentIfFilled
            .chkConvInteger.Checked = bKeepFraction = False
            .chkGradientFill.Checked = pubUseGradientFillApi
            .chkAlignment.Checked = bPlaceAlign
            .chkFontCalc.Checked = pubFontCalcRotation
            .chkBitmapOverride.Checked = pubBmHeightOverride
            .chkXSheetNarrow.Checked = pubXSheetNarrow
            .chkTriangleMarker.Checked = pubTriangleMarker
            .chkSaveBitmapGDIP.Checked = pubSaveBitmapGDIP
            .chkCheckGraphAxis.Checked = pubCheckGraphAxis
            .chkF8On.Checked = bOpenF8On
            .chkClipCell.Checked = pubClipCell
            .chkNum2FuncKey.Checked = bNum2FuncKey
            .chkCellsHilight.Checked = pubCellsHilight
            .chkLinkedCellsHilight.Checked = pubLinkedCellsHilight
            .chkWorksheetFill.Checked = pubFillCommand
            .chkFormatSingle.Checked = pubTableFormatSingle
            .chkReturnInvalid.Checked = pubReturnInvalid
            .chkLinReg.Checked = pubSepEquParam
            .chkZoomGrid.Checked = bZoomGrid
            .chkDelThousands.Checked = pubDelThousands
            .chkVStrips.Checked = pubVStrips
            ' Any other result leaves every setting untouched and bRedraw False, so nothing is
            ' redrawn.
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Pumps pending window messages before the updates below, some of which rebuild
                ' every thumbnail.
                System.Windows.Forms.Application.DoEvents()
                bMouseCoordinates = .chkMouseCoordinate.Checked
                bTmp = .chkShowMarker.Checked = False
                If bOffMarker <> bTmp Then
                    bOffMarker = bTmp
                    ' Keeps the toolbar toggle in step with the marker setting, checked when
                    ' markers are shown.
                    btnStartEnd.Checked = bOffMarker = False
                    bRedraw = True
                End If
                bTmp = .chkForceVisible.Checked
                If pubForceVisible <> bTmp Then
                    pubForceVisible = bTmp
                    ' The new value is stored first because DoMenuForceVisible re-renders
                    ' thumbnails under it.
                    DoMenuForceVisible()
                End If
                bBindConfirm = .chkBindConfirm.Checked
                bTmp = .chkShowVector.Checked
                If pubShowVector <> bTmp Then
                    pubShowVector = bTmp
                    bRedraw = True
                End If
                bTmp = .chkActiveHandle.Checked
                If bWhiteHandle <> bTmp Then
                    bWhiteHandle = bTmp
                    DoWhiteHandle()
                    bRedraw = True
                End If
                bTmp = .chkActiveName.Checked
                If bShowActiveName <> bTmp Then
                    bShowActiveName = bTmp
                    bRedraw = True
                End If
                ' bTmp still holds the active-name choice, so the size box only counts while names
                ' are shown. A size below 6, such as 4, is ignored and the old font stays. The new
                ' font is always Regular, whatever style the old one had.
                If bTmp Then
                    If picName.Font.SizeInPoints <> CSng(.txtSize.Value) Then
                        If (.txtSize.Value >= 6) Then
                            picName.Font = New System.Drawing.Font(picName.Font.Name, CSng(.txtSize.Value), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, picName.Font.GdiCharSet)
                            bRedraw = True
                        End If
                    End If
                End If
                bOpenFirstPage = .chkFirstPage.Checked
                bNoUpdatePos = .chkNoUpdatePos.Checked
                bNoBackGrid = .chkNoBackGrid.Checked
                ' Rebuilt from zero so unticked options are cleared: with only undo-move ticked
                ' the result is UNDOLEVEL_MOVE alone.
                pubUndoLevel = 0
                If .chkUndoMove.Checked Then
                    pubUndoLevel = pubUndoLevel Or UndoLevelConstants.UNDOLEVEL_MOVE
                End If
                If .chkUndoProp.Checked Then
                    pubUndoLevel = pubUndoLevel Or UndoLevelConstants.UNDOLEVEL_PROP
                End If
                bAutoSyncThumbnail = .chkAutoThumbnail.Checked
                bTmp = .chkFineThumbnail.Checked
                If bShowFineThumbnail <> bTmp Then
                    bShowFineThumbnail = bTmp
                    ' Thumbnail bitmaps are rebuilt here directly, because Redraw at the end does
                    ' not cover them.
                    UpdateThumbnails()
                End If
                pubPreviewPicture = .chkPreviewPicture.Checked
                bNumpadGuide = .chkNumpadGuide.Checked
                bStatusYellow = .chkStatusYellow.Checked
                bTmp = .chkTransparentIfFilled.Checked
                If pubTransparentIfFilled <> bTmp Then
                    pubTransparentIfFilled = bTmp
                    bRedraw = True
                End If
                bKeepFraction = .chkConvInteger.Checked = False
                bTmp = .chkGradientFill.Checked
                If pubUseGradientFillApi <> bTmp Then
                    pubUseGradientFillApi = bTmp
                    bRedraw = True
                End If
                bPlaceAlign = .chkAlignment.Checked
                bTmp = .chkFontCalc.Checked
                If pubFontCalcRotation <> bTmp Then
                    pubFontCalcRotation = bTmp
                    bRedraw = True
                End If
                pubBmHeightOverride = .chkBitmapOverride.Checked
                pubXSheetNarrow = .chkXSheetNarrow.Checked
                bTmp = .chkTriangleMarker.Checked
                If pubTriangleMarker <> bTmp Then
                    pubTriangleMarker = bTmp
                    bRedraw = True
                End If
                pubSaveBitmapGDIP = .chkSaveBitmapGDIP.Checked
                pubCheckGraphAxis = .chkCheckGraphAxis.Checked
                bOpenF8On = .chkF8On.Checked
                bTmp = .chkClipCell.Checked
                If pubClipCell <> bTmp Then
                    pubClipCell = bTmp
                    bRedraw = True
                End If
                bTmp = .chkFormatSingle.Checked
                If pubTableFormatSingle <> bTmp Then
                    pubTableFormatSingle = bTmp
                    bRedraw = True
                End If
                bNum2FuncKey = .chkNum2FuncKey.Checked
                pubCellsHilight = .chkCellsHilight.Checked
                pubSepEquParam = .chkLinReg.Checked
                bTmp = .chkLinkedCellsHilight.Checked
                If pubLinkedCellsHilight <> bTmp Then
                    pubLinkedCellsHilight = bTmp
                    bRedraw = True
                End If
                pubFillCommand = .chkWorksheetFill.Checked
                bTmp = .chkReturnInvalid.Checked
                If pubReturnInvalid <> bTmp Then
                    pubReturnInvalid = bTmp
                    bRedraw = True
                End If
                bTmp = .chkZoomGrid.Checked
                If bZoomGrid <> bTmp Then
                    bZoomGrid = bTmp
                    bRedraw = True
                End If
                pubDelThousands = .chkDelThousands.Checked
                bTmp = .chkVStrips.Checked
                If pubVStrips <> bTmp Then
                    pubVStrips = bTmp
                    bRedraw = True
                End If
            End If
        End With
        ' One redraw after all changes, however many drawing options changed.
        If bRedraw Then Redraw(False)
    End Sub

    ''' <summary>
    ''' Runs only while thumbnails are shown. It re-renders just the pages holding at least one
    ''' invisible object, and leaves once the first such object is found, since one render covers
    ''' the page.
    ''' </summary>
    Private Sub DoMenuForceVisible()
        If nShowThumbnail > 0 Then
            UseWaitCursor = True
            Dim ii As Integer = Nothing
            ' Width grows in steps of 50 with the size index (index 1 gives 100, index 3 gives
            ' 200). Height keeps the canvas ratio: an 800 by 600 canvas at width 100 gives 75.
            Dim iWidth As Integer = (50 + 50 * nShowThumbnail)
            Dim iHeight As Integer = CInt2((iWidth * CanvasHeight) / CanvasWidth)
            For ii = 0 To MfPageMax
                StatusBarHelp("サムネイル作成中... " & CStr(ii + 1) & "ページ")
                Application.DoEvents()
                For Each mf1 As MfMake In MfCollection(ii)
                    If mf1.Invisible Then
                        ' The old bitmap is disposed before it is replaced, so its GDI resources
                        ' are released.
                        If bmpThumbnail(ii) IsNot Nothing Then bmpThumbnail(ii).Dispose()
                        bmpThumbnail(ii) = MfCollection(ii).Thumbnail(iWidth, iHeight, bShowFineThumbnail)
                        Exit For
                    End If
                Next
            Next
            bSkipShowThumbnail = False
            ThumbnailFocus(MfPage)
            StatusBarHelp("")
            UseWaitCursor = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every page thumbnail at the current size, or clears the picture controls when
    ''' nShowThumbnail is 0. bSkipShowThumbnail stays True while the bitmaps change and is cleared
    ''' before ShowThumbnails draws the result. DoMenuThumbnails sets nShowThumbnail first, so the
    ''' size used here is the new one.
    ''' </summary>
    Private Sub UpdateThumbnails()
        bSkipShowThumbnail = True
        UseWaitCursor = True
        If nShowThumbnail > 0 Then
            ThumbnailRender(0)
            SetTScrollRange()
            Dim ii As Integer = Nothing
            ' Same size rule as DoMenuForceVisible: 50 plus 50 per size step, with height scaled
            ' to the canvas ratio.
            Dim iWidth As Integer = (50 + 50 * nShowThumbnail)
            Dim iHeight As Integer = CInt2((iWidth * CanvasHeight) / CanvasWidth)
            ' Pages added while thumbnails were hidden have no slot yet.
            If UBound(bmpThumbnail) < MfPageMax Then ReDim Preserve bmpThumbnail(MfPageMax)
            For ii = 0 To MfPageMax
                StatusBarHelp("サムネイル作成中... " & CStr(ii + 1) & "ページ")
                My.Application.DoEvents()
                ' Each old bitmap is disposed before its slot is overwritten.
                If bmpThumbnail(ii) IsNot Nothing Then bmpThumbnail(ii).Dispose()
                bmpThumbnail(ii) = MfCollection(ii).Thumbnail(iWidth, iHeight, bShowFineThumbnail)
            Next
            bSkipShowThumbnail = False
            ThumbnailFocus(MfPage)
            StatusBarHelp("")
        Else
            ' Thumbnails hidden: the images are disposed and the controls emptied, so no stale
            ' page pictures remain.
            For ii As Integer = 0 To imgThumbnail.Count - 1
                If imgThumbnail(ii).Image IsNot Nothing Then imgThumbnail(ii).Image.Dispose()
                imgThumbnail(ii).Image = Nothing
            Next
        End If
        UseWaitCursor = False
        bSkipShowThumbnail = False
        ShowThumbnails()
    End Sub

    ''' <summary>
    ''' Only the active handle colour changes, white when the option is on and black when off;
    ''' inactive handles stay mid grey either way.
    ''' </summary>
    Private Sub DoWhiteHandle()
        If bWhiteHandle Then
            pubActiveHandleColor = &HFFFFFF
            pubNonActiveHandleColor = &H808080
        Else
            pubActiveHandleColor = 0
            pubNonActiveHandleColor = &H808080
        End If
    End Sub

    ''' <summary>
    ''' Only Shift held alone opens another composer; Shift with Ctrl or Alt falls through to the
    ''' menu command. PerformClick does nothing on a disabled item, so the item is enabled first.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        If ModifierKeys = Keys.Shift Then
            OpenNewComposer()
        Else
            MenuNew.Enabled = True
            MenuNew.PerformClick()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        DoButtonSave(ModifierKeys = Keys.Shift)
    End Sub

    ''' <summary>
    ''' When IsNeedSave reports nothing worth saving, the user is asked whether to save anyway, with
    ''' No as the default button. bForceSave is reset on every call and set only when that prompt is
    ''' answered Yes. Shift or the right button sends the save through Save As instead.
    ''' </summary>
    Private Sub DoButtonSave(ByVal bShiftOrRButton As Boolean)
        Dim bSave As Boolean = IsNeedSave()
        bForceSave = False
        If bSave = False Then
            bSave = GMsgBox("現在編集中のファイルには空のページしかありませんが、保存を実行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Yes
            bForceSave = bSave
        End If
        If bSave Then
            If bShiftOrRButton Then
                MenuSaveAs.Enabled = True
                MenuSaveAs.PerformClick()
            Else
                DoMenuSave()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picking the size already in use does nothing. nShowThumbnail is set before the rebuild, so
    ''' if UpdateThumbnails throws, the new index is already stored.
    ''' </summary>
    Private Sub DoMenuThumbnails(ByVal Index As Integer)
        If Index <> nShowThumbnail Then
            nShowThumbnail = Index
            UpdateThumbnails()
            timResize.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears what UpdateThumbnails leaves set when it fails part way and reports the error.
    ''' </summary>
    Private Sub ThumbnailsFailed(ByVal ex As Exception)
        UseWaitCursor = False
        bSkipShowThumbnail = False
        StatusBarHelp("")
        Call GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Index 0 hides thumbnails and 1 to 3 pick sizes; each handler serves both the main-menu item
    ''' and the matching popup-menu item.
    ''' </summary>
    Private Sub MenuThumbnails_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuThumbnails_0.Click, PMenuThumbnails_0.Click
        pubDialogTitle = "サムネイルを表示しない"
        ' Any exception is caught and reported so that EndMenu always runs.
        Try
            DoMenuThumbnails(0)
        Catch ex As Exception
            ThumbnailsFailed(ex)
        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' Same pattern as the hide command, with size index 1.
    ''' </summary>
    Private Sub MenuThumbnails_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuThumbnails_1.Click, PMenuThumbnails_1.Click
        pubDialogTitle = "サムネイルのサイズの設定"
        Try
            DoMenuThumbnails(1)
        Catch ex As Exception
            ThumbnailsFailed(ex)
        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' Same pattern, with size index 2.
    ''' </summary>
    Private Sub MenuThumbnails_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuThumbnails_2.Click, PMenuThumbnails_2.Click
        pubDialogTitle = "サムネイルのサイズの設定"
        Try
            DoMenuThumbnails(2)
        Catch ex As Exception
            ThumbnailsFailed(ex)
        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' Same pattern, with size index 3.
    ''' </summary>
    Private Sub MenuThumbnails_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuThumbnails_3.Click, PMenuThumbnails_3.Click
        pubDialogTitle = "サムネイルのサイズの設定"
        Try
            DoMenuThumbnails(3)
        Catch ex As Exception
            ThumbnailsFailed(ex)
        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' Opens the recent file stored in entry Index. First it offers to save if the document was
    ''' edited and any page has objects. Choosing Yes and still having bEditFlag set afterwards
    ''' means the save did not happen, so the open is abandoned.
    ''' </summary>
    Private Sub DoMenuFileList(ByVal Index As Integer)
        Dim sFName As String, ii As Integer
        Dim sMsg As String, bAny As Boolean
        Dim nRet As MsgBoxResult

        On Error GoTo LBL_ERROR
        For ii = 0 To MfPageMax
            If MfCollection(ii).Count > 0 Then
                bAny = True
                Exit For
            End If
        Next
        If bEditFlag And bAny Then
            If Len(pubCommonFileName) > 0 Then
                sMsg = pubCommonFileName & "<BR 2>"
            End If
            sMsg = sMsg & "変更を保存しますか。"
            frmMsgBox.Alpha(False)
            nRet = GMsgBox(sMsg, MsgBoxStyle.YesNoCancel, "", My.Resources.MSG_DISK, 0)
            frmMsgBox.Alpha(True)
            Select Case nRet
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    DoMenuSave()
                    If bEditFlag Then Exit Sub
            End Select
        End If
        My.Application.DoEvents()

        sFName = CStr(Me.Item(Index).Tag)
        ' Opening the file already being edited launches a second copy of the program through
        ' Shell, placed 30 units right of and below this window, with the path as an argument;
        ' this window keeps its document.
        If sFName = pubCommonFileName Then
            If GMsgBox("編集中のファイルをもう1つ上書き禁止で開きます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
            Shell("""" & Application.ExecutablePath & """ MOVE_POSITION " & CStr(Me.Left + 30) & " " & CStr(Me.Top + 30) & "FILE_NAME_R " & sFName, AppWinStyle.NormalFocus)
            Exit Sub
        End If

        If System.IO.File.Exists(sFName) = False Then
            If GMsgBox("次のファイルが見つかりません。<br 2>" & sFName & "<br 2>このリストを削除しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Yes Then
                ' Removing entry 2 shifts 3 to 2, 4 to 3 and 5 to 4, then clears 5. For Index 5
                ' the loop is skipped and only entry 5 is cleared. Each shifted entry is hidden
                ' when its path is empty.
                If Index < 5 Then
                    For ii = Index To 4
                        Me.Item(ii).Tag = Me.Item(ii + 1).Tag
                        Me.Item(ii).Text = Me.Item(ii + 1).Text
                        Me.Item(ii).Visible = (Len(Me.Item(ii).Tag) > 0)
                    Next
                End If
                Me.Item(5).Tag = ""
                Me.Item(5).Text = ""
                Me.Item(5).Visible = False
                ' The separator stays visible only while the first entry still holds a path.
                MenuFileBar.Visible = Len(Me.Item(1).Tag) > 0
            End If
            Exit Sub
        Else
            ' The path reaches OpenCollection through pubCommonFileName, the same way DoMenuAppend
            ' passes it.
            pubCommonFileName = sFName
            UseWaitCursor = True
            OpenCollection(False, False)
            UseWaitCursor = False
            Exit Sub
        End If

' Reached through On Error for any runtime error above; the message is shown and the method
' returns.
LBL_ERROR:
        Call GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        Exit Sub
    End Sub

    ''' <summary>
    ''' The entry number is the last character of the item name, so MenuFileList_3 gives 3. Clicks
    ''' are ignored while bFileOpening is set. Exceptions are swallowed so that EndMenu always runs.
    ''' </summary>
    Private Sub MenuFileList_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileList_1.Click, MenuFileList_2.Click, MenuFileList_3.Click, MenuFileList_4.Click, MenuFileList_5.Click
        If bFileOpening = False Then
            pubDialogTitle = "ファイルを開く"
            Try
                Dim Name As String = CType(sender, ToolStripMenuItem).Name
                DoMenuFileList(CInt2(Strings.Right(Name, 1)))
            Catch ex As Exception

            End Try
            EndMenu()
        End If
    End Sub

    ''' <summary>
    ''' Appends another .mfx file's pages to the open document. A path equal to the current one,
    ''' ignoring case, needs confirmation, and only an explicit No stops it. pubCommonFileName is
    ''' switched to the chosen path for OpenCollection and restored afterwards, so the open document
    ''' keeps its own name.
    ''' </summary>
    Private Sub DoMenuAppend()
        Dim sFName As String
        Dim cm As OpenFileDialog = OpenFileDialog1

        With cm
            .Filter = "メタファイルコンポーザ(*.mfx)|*.mfx|すべて(*.*)|*.*"
            .FilterIndex = 0
            .FileName = pubCommonFileName

            If .ShowDialog(Me) <> System.Windows.Forms.DialogResult.Cancel Then
                sFName = .FileName
                cm = Nothing
                If Len(sFName) > 0 Then
                    If UCase(sFName) <> UCase(pubCommonFileName) OrElse GMsgBox("開いているファイルと同じファイル名のファイルを追加して読み込もうとしています。<BR>続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) <> MsgBoxResult.No Then
                        Dim sOldFName As String = pubCommonFileName
                        pubCommonFileName = sFName
                        UseWaitCursor = True
                        OpenCollection(True, False)
                        UseWaitCursor = False
                        pubCommonFileName = sOldFName
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Like the recent-file handler: ignored while a file is opening, and exceptions are swallowed
    ''' so EndMenu still runs.
    ''' </summary>
    Private Sub MenuAppend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAppend.Click
        If bFileOpening = False Then
            pubDialogTitle = GetMenuName(sender)
            Try
                DoMenuAppend()
            Catch ex As Exception

            End Try
            EndMenu()
        End If
    End Sub

    ''' <summary>
    ''' With Resume Next, an error raised inside DoMenuPageName continues here at EndMenu, so the
    ''' menu is always closed.
    ''' </summary>
    Private Sub MenuPageName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPageName.Click
        pubDialogTitle = "ページ名の設定"
        On Error Resume Next
        DoMenuPageName()
        EndMenu()
    End Sub
    ''' <summary>
    ''' Sets, renames or deletes the current page's name. GetPageList gives the pages whose objects
    ''' reference the old name, and the user is warned before they lose it. Cancelling the input
    ''' leaves the name alone.
    ''' </summary>
    Private Sub DoMenuPageName()
        Dim sPage As String
        Dim nn As Integer
        Dim sPage1 As String = MfCollection(MfPage).PageName

        If Len(sPage1) > 0 Then sPage = GetPageList(sPage1)
        If Len(sPage) > 0 Then
            If GMsgBox("ページ名: " & sPage1 & "<BR 2>このページ名は" & sPage & "ページの基本図形オブジェクトから参照されています。<BR>ページ名を変更または削除すると参照は不可能になります。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
        End If
        Dim sGetPageName As String = Trim(GInputBox(Nothing, "他のページからこのページを参照するためのページ名を入力してください。<BR>ページ名は基本図形オブジェクトで［他ページの表示]を選択したときに、参照先のページ名として使われます。<BR>ページ名の大文字と小文字は区別されません。", "", sPage1, "", "", False))
        If frmInput.DialogResult <> System.Windows.Forms.DialogResult.Cancel Then
            ' A blank entry deletes an existing name after confirmation. If there was no name
            ' either, the next branch stores the empty name without marking an edit.
            If Len(sGetPageName) = 0 And Len(sPage1) > 0 Then
                If GMsgBox("ページ名:" & sPage1 & "<BR 2>このページ名を削除します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
                ' Deletion redraws the referencing pages' thumbnails even when thumbnails are
                ' hidden, unlike a rename.
                MfCollection(MfPage).PageName = "" : If Len(sPage) > 0 Then UpdateThumbnail(sPage, True)
                bEditFlag = True
                Exit Sub
            ElseIf UCase(sGetPageName) = UCase(sPage1) Then
                MfCollection(MfPage).PageName = sGetPageName
                If sGetPageName <> sPage1 Then bEditFlag = True
            Else
                Dim msgAns As MsgBoxResult
                ' Repeats until the name is unused or the user accepts a duplicate. No asks for a
                ' new name, and a blank answer aborts; Cancel aborts without renaming.
                Do
                    nn = FindPage(sGetPageName)
                    If nn < 0 Then Exit Do
                    msgAns = GMsgBox(sGetPageName & "<BR 2>この名前はすでに" & (nn + 1) & "ページで使われています。<BR>同じページ名が複数あるときは、よりページ番号の小さいページが基本図形の参照先になります。<BR>このまま続行するときは「はい」、ページ名を付け直すときは「いいえ」を選択してください。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                    Select Case msgAns
                        Case MsgBoxResult.Cancel
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Exit Do
                        Case MsgBoxResult.No
                            sGetPageName = Trim(GInputBox(Nothing, "ページ名を入力してください。<BR>ページ名の大文字と小文字は区別されません。", "", "", "", "", False))
                            If Len(sGetPageName) = 0 Then Exit Sub
                    End Select
                Loop
                MfCollection(MfPage).PageName = sGetPageName : bEditFlag = True
                ' After a rename, thumbnails of the pages that referenced the old name and of
                ' those that reference the new one are both redrawn.
                If nShowThumbnail > 0 Then
                    If Len(sPage) > 0 Then UpdateThumbnail(sPage, True)
                    sPage = GetPageList(sGetPageName)
                    If Len(sPage) > 0 Then UpdateThumbnail(sPage, True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless IsNeedSave returns True. The active object is cleared for the length of
    ''' DoMenuPrint and restored after it, including when printing throws, because the exception is
    ''' caught and shown.
    ''' </summary>
    Private Sub MenuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPrint.Click
        If IsNeedSave() Then
            picCanvas.Focus()
            pubDialogTitle = "印刷"
            Dim mOldActive As MfMake = MfActive
            Dim mmNothing As MfMake = Nothing
            SetMfActive(mmNothing, False)
            Try
                DoMenuPrint(sGetPageList)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            SetMfActive(mOldActive, False)
            EndMenu()
        End If
    End Sub
End Class
