' Inserts and deletes pages in the drawing's page array, reloads the drawing clipboard from
' temporary files, and handles copy, undo and redo for the current page. Page insertion and
' deletion both clear the undo ring, shift MfCollection and bmpThumbnail entries together, and
' renumber sGetPageList, so the three stay aligned by page index. Undo and redo swap whole page
' objects between MfCollection(MfPage) and UndoCollection at UndoIndex, and UndoCount and
' RedoCount limit how many steps each direction may take. Toolbar buttons enable a menu item and
' call its PerformClick, and the menu handlers shown swallow exceptions so EndMenu still runs
' afterwards.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'ページサムネイルイメージ縦スクロールバーの幅を取得（SM_CYVSCROLL）
    'ページサムネイルイメージ横スクロールバーの幅を取得（SM_CXHSCROLL）
    ''' <summary>
    ''' These two values bound the undo ring, not scroll bars. DoMenuUndo wraps UndoIndex below 0 to
    ''' 20, and DoMenuRedo wraps it with Mod 21, so slots 0 to 20 are used and the two values must
    ''' stay exactly one apart.
    ''' </summary>
    Private Const SM_CXHSCROLL As Integer = 21

    ''' <summary>
    ''' Comma-separated list of 1-based page numbers; DoAddPage and DeletePage renumber its entries
    ''' whenever pages shift, and an empty string skips that step.
    ''' </summary>
    Public sGetPageList As String

    'ページサムネイルで表示できるページ番号リスト
    Dim bXTransformBmp As Boolean 'XSC/XDIファイル化出力中？

    'ページのコピー元、ペースト先ページ番号
    Dim nCopyPage As Integer
    ''' <summary>
    ''' DoMenuCopy sets nCopyPage to the page being copied from and resets nPastePage to -1 on every
    ''' copy.
    ''' </summary>
    Dim nPastePage As Integer

    'Undo/Redoバッファ
    Private UndoIndex As Integer

    ''' <summary>
    ''' Inserts a page right after the current one and makes it current; Index 0 creates an empty
    ''' page, any other value copies the page that was current. Returns True on success and the
    ''' default False when the page limit stops it.
    ''' </summary>
    Public Function DoAddPage(ByVal Index As Short) As Boolean
        ' MfPageMax is 0-based, so with MfPageMax = 499 there are already 500 pages and the add is
        ' refused with a message.
        If MfPageMax + 1 >= 500 Then
            GMsgBox("これ以上はページを追加できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Function
        End If

        ' Refreshes the current page's thumbnail before the array shift below moves that image to
        ' its new slot.
        If nShowThumbnail > 0 Then
            'ページサムネイルの作成
            ThumbnailRender(MfPage)
        End If

        ' Undo and redo swap snapshots into MfCollection(MfPage), so the ring is cleared before
        ' page indices move under it.
        ClearUndoBuffer(False)
        If Len(sGetPageList) > 0 Then
            'ページ追加後のページ位置調整
            Dim sWork As String
            Dim aPages() As String
            Dim nPages As Integer, nPage As Integer

            ' The first and last characters of AnalyzePage's result are dropped, then the rest is
            ' split on commas into page-number strings.
            sWork = AnalyzePage(sGetPageList)
            sWork = Mid(sWork, 2, Len(sWork) - 2)
            aPages = Split(sWork, ",")
            nPages = UBound(aPages) + 1
            For nPage = 0 To nPages - 1
                ' Entries after the insertion point move up by one: with MfPage = 2 the new page
                ' becomes page 4, so an entry "4" becomes "5" while "3" stays.
                If Val(aPages(nPage)) > MfPage + 1 Then aPages(nPage) = CStr(Val(aPages(nPage)) + 1)
            Next
            sGetPageList = CombinePage(aPages, nPages)
        End If
        MfPageMax = MfPageMax + 1
        MfPage = MfPage + 1
        If nShowThumbnail > 0 Then
            'ページ位置サムネイルイメージの再割りあて
            If MfPageMax > UBound(bmpThumbnail) Then
                ' ReDim Preserve keeps existing images while growing the array to MfPageMax + 1
                ' slots.
                ReDim Preserve bmpThumbnail(MfPageMax)
            End If
        End If

        Dim i As Integer
        ' Runs from the top down so each page is copied up before its old slot is overwritten;
        ' slot MfPage is left pointing at the same object as MfPage + 1 until it is replaced
        ' below.
        For i = MfPageMax To MfPage + 1 Step -1
            MfCollection(i) = MfCollection(i - 1)
            If nShowThumbnail > 0 Then
                bmpThumbnail(i) = bmpThumbnail(i - 1)
            End If
        Next
        FigTypeTask(FigTypeConstants.FIG_POINTER)  'データインデックスの終了
        If Index = 0 Then
            ' Index 0 gives an empty page; otherwise the previous page (the one that was current)
            ' is copied into the new slot.
            MfCollection(MfPage) = New MfPageObj
        Else
            'コピーしたページ
            MfCollection(MfPage) = CopyMfCollection(MfCollection(MfPage - 1), Nothing)
        End If
        'ページテーブルの BackColor を元にして初期化
        MfCollection(MfPage).BackColor = MfCollection(MfPage - 1).BackColor
        MfCollection(MfPage).BackColor2 = MfCollection(MfPage - 1).BackColor2
        MfCollection(MfPage).Gradation = MfCollection(MfPage - 1).Gradation
        If nShowThumbnail > 0 Then
            'ページ位置サムネイルイメージ
            bmpThumbnail(MfPage) = Nothing
            ' The new slot's image is cleared so ThumbnailRender draws it fresh, then the scroll
            ' range is widened for the extra page and the new page is brought into view.
            ThumbnailRender(MfPage)
            SetTScrollRange()
            ThumbnailFocus(MfPage)
        End If
        ' Marks the document as modified.
        bEditFlag = True
        DoAddPage = True
    End Function

    ''' <summary>
    ''' Rebuilds ClipCollection from the tagged text file MF_TEMPX and, when present, pictures from
    ''' the binary file MF_TEMPD.
    ''' </summary>
    Sub OpenClipCollection()
        '図面クリップボードデータを読み込む
        Dim sType As String
        Dim nPrev As Integer, nNext As Integer
        Dim nWork As Integer, nNum As Integer, nChildren As Integer
        Dim nFile4 As Integer
        Dim nFileD As Integer

        '前後関係とグルーピング関係処理対象オブジェクト
        ClipCollection = New MfPageObj

        nFile4 = FreeFile()
        ' MF_TEMPX is read as a sequence of tag strings, each followed by the values that tag
        ' needs.
        FileOpen(nFile4, MF_TEMPX, OpenMode.Input, OpenAccess.Default)
        ' nFileD stays 0 when there is no picture file, which both LoadObject below and the
        ' picture loop at the end use to skip binary data.
        If System.IO.File.Exists(MF_TEMPD) Then
            nFileD = FreeFile()
            FileOpen(nFileD, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)
        End If
        While Not EOF(nFile4)
            Input(nFile4, sType)
            Select Case sType
                Case "BACKCOLOR"
                    Input(nFile4, nWork)
                    ClipCollection.BackColor = nWork
                Case "BACKCOLOR2"
                    Input(nFile4, nWork)
                    ClipCollection.BackColor2 = nWork
                Case "GRADATION"
                    Input(nFile4, nWork)
                    ClipCollection.Gradation = nWork
                Case "CANVASWIDTH"
                    Input(nFile4, nNum)
                    ClipCollection.PageCanvasWidth = nNum
                Case "CANVASHEIGHT"
                    Input(nFile4, nNum)
                    ClipCollection.PageCanvasHeight = nNum
                Case "BEGIN OBJECT"
                    Dim NewObj As New MfMake

                    ' The object reads its own fields from the text file and may also read from
                    ' the binary file.
                    NewObj.LoadObject(nFile4, nFileD)

                    ' Objects are keyed "A1", "A2", ... in load order, and RELATION and GROUP
                    ' refer to them by those 1-based numbers.
                    ClipCollection.Add(NewObj, "A" & ClipCollection.Count + 1, Nothing, Nothing)

                ' Expects one prev/next pair per loaded object; 0 or a number above Count means no
                ' link and is skipped, so this record only resolves links to objects already
                ' loaded.
                Case "RELATION" '上下関係を復元する
                    With ClipCollection
                        For nNum = 1 To .Count
                            Input(nFile4, nPrev)
                            Input(nFile4, nNext)
                            If nPrev > 0 Then
                                If nPrev <= .Count Then
                                    .Item("A" & nNum).MfPrev = .Item("A" & nPrev)
                                End If
                            End If
                            If nNext > 0 Then
                                If nNext <= .Count Then
                                    .Item("A" & nNum).MfNext = .Item("A" & nNext)
                                End If
                            End If
                        Next
                    End With
                ' For each object reads a parent number and a child count, then that many child
                ' numbers; out-of-range numbers are ignored. For example "0, 2, 3, 4" makes the
                ' object top-level with children A3 and A4.
                Case "GROUP"
                    With ClipCollection
                        For nNum = 1 To .Count
                            Input(nFile4, nPrev)
                            Input(nFile4, nNext)
                            If nPrev > 0 Then
                                If nPrev <= .Count Then
                                    .Item("A" & nNum).MfParent = .Item("A" & nPrev)
                                End If
                            End If
                            If nNext > 0 Then
                                For nChildren = 1 To nNext
                                    Input(nFile4, nWork)
                                    If nWork > 0 Then
                                        If nWork <= .Count Then
                                            .Item("A" & nNum).Children.Add(.Item("A" & nWork), Nothing, Nothing, Nothing)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End With
            End Select
        End While
        FileClose(nFile4)

        Dim mfClip As MfMake

        ' Points are computed after all links are restored, so relations and groups are in place
        ' before CalcPoints runs.
        For Each mfClip In ClipCollection
            mfClip.CalcPoints(False)
        Next
        ' Pictures are read one after another until LoadObject reports no more data.
        If nFileD > 0 Then
            While True
                Dim NewPic As New MfPicture
                If NewPic.LoadObject(nFileD) = False Then
                    Exit While
                End If
                Call AddPicCollection(NewPic)
            End While
            FileClose(nFileD)
        End If
    End Sub

    ''' <summary>
    ''' Adds a picture keyed by its PictureName; if Add raises an error, such as for a name already
    ''' present, the error is ignored and the picture is not added.
    ''' </summary>
    Private Sub AddPicCollection(ByRef mp As MfPicture)
        On Error Resume Next
        MfPicCollection.Add(mp, mp.PictureName)
    End Sub

    Public Sub DoMenuCopy()
        On Error Resume Next

        ' A non-default cursor means another operation is busy, so copying is skipped.
        If Cursor.Current <> Cursors.Default Then Exit Sub
        If AnySelection() = False Then
            Exit Sub
        End If
        ' Any page-level clipboard content is discarded before an object copy replaces it.
        If pubClipPageCount > 0 Then
            Call EraseClipPageCollection()
        End If
        nCopyPage = MfPage
        nPastePage = -1

        CopyMfItem(1)
        ' The clipboard link is published only when the copy produced at least one object.
        If ClipCollection.Count() > 0 Then
            Call ClipboardSetLink(Me, LinkInfo)
            CopyFromNowhere = False
        End If

    End Sub

    Private Sub MenuCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopy.Click, PMenuCopy.Click
        pubDialogTitle = GetMenuName(sender)
        ' Exceptions are swallowed so EndMenu always runs and the menu state is restored.
        Try
            Call DoMenuCopy()
        Catch ex As Exception

        End Try
        Call EndMenu()
    End Sub

    Private Sub MenuPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPaste.Click, PMenuPaste.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            Call DoMenuPaste(0, False)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    Private Sub MenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDelete.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuDelete()
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    Private Sub btnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCut.Click
        ' The menu item is enabled first so PerformClick raises its Click handler even if the item
        ' was left disabled.
        Me.MenuCut.Enabled = True
        MenuCut.PerformClick()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        ' The comparison needs Shift alone; Ctrl+Shift or Alt+Shift falls to the plain copy.
        If Control.ModifierKeys = Keys.Shift Then
            Me.MenuCopyAppend.Enabled = True
            MenuCopyAppend.PerformClick()
        Else
            Me.MenuCopy.Enabled = True
            MenuCopy.PerformClick()
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Me.MenuDelete.Enabled = True
        MenuDelete.PerformClick()
    End Sub

    Private Sub btnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPaste.Click
        If Control.ModifierKeys = Keys.Shift Then
            MenuPasteStyle.Enabled = True
            MenuPasteStyle.PerformClick()
        Else
            MenuPaste.Enabled = True
            MenuPaste.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Parks the current page in the ring slot at UndoIndex, steps UndoIndex back one slot and
    ''' makes that slot's page current again.
    ''' </summary>
    Private Sub DoMenuUndo()
        Dim mfTarget As MfMake
        Dim sKey As String
        If UndoCount > 0 Then
            If bXTransformBmp = True Then Exit Sub
            'カレントのバッファを解放
            If UndoCollection(UndoIndex) Is Nothing = False Then
                UndoCollection(UndoIndex).TerminateObjects()
            End If
            ' The live page object itself goes into the slot, so redo can bring back this exact
            ' state.
            UndoCollection(UndoIndex) = MfCollection(MfPage)
            With MfCollection(MfPage)
                UndoCollection(UndoIndex).BackColor = .BackColor
                UndoCollection(UndoIndex).BackColor2 = .BackColor2
                UndoCollection(UndoIndex).Gradation = .Gradation

                UndoCollection(UndoIndex).Printable = .Printable
                UndoCollection(UndoIndex).Master = .Master
                UndoCollection(UndoIndex).SkipMaster = .SkipMaster
                UndoCollection(UndoIndex).PageName = .PageName
                ' The active object's key is saved so the selection can be restored by key; no
                ' active object is saved as an empty key.
                If MfActive Is Nothing Then
                    UndoCollection(UndoIndex).ActiveObjectKey = vbNullString
                Else
                    UndoCollection(UndoIndex).ActiveObjectKey = MfActive.Key
                End If
            End With
            ' One undo step is spent and becomes available to redo.
            RedoCount += 1
            UndoCount -= 1
            UndoIndex -= 1

            If UndoIndex < 0 Then
                UndoIndex = SM_CYVSCROLL
            End If
            '少し気持ち悪い(UndoCollectionがMfCollectionを参照してる）
            MfCollection(MfPage) = UndoCollection(UndoIndex)
            ' The page stored in the previous slot becomes the current page, and its page-level
            ' settings are reapplied.
            With MfCollection(MfPage)
                .BackColor = UndoCollection(UndoIndex).BackColor
                .BackColor2 = UndoCollection(UndoIndex).BackColor2
                .Gradation = UndoCollection(UndoIndex).Gradation

                .Printable = UndoCollection(UndoIndex).Printable
                .Master = UndoCollection(UndoIndex).Master
                .SkipMaster = UndoCollection(UndoIndex).SkipMaster
                .PageName = UndoCollection(UndoIndex).PageName
                sKey = .ActiveObjectKey
                ' A saved key is looked up in the restored page to reselect the object; an empty
                ' key leaves nothing active.
                If Len(sKey) > 0 Then
                    mfTarget = .Item(sKey)
                    SetMfActive(mfTarget, False)
                Else
                    mfTarget = Nothing
                    SetMfActive(mfTarget, False)
                End If
            End With
            ' The slot is emptied because its page is now live; otherwise the next undo or redo
            ' would terminate the page on screen.
            UndoCollection(UndoIndex) = Nothing
            bEditFlag = True
            Redraw(False)
            ' Buttons reflect the remaining counts, so undo is disabled once UndoCount reaches 0.
            btnUndo.Enabled = UndoCount > 0
            btnRedo.Enabled = RedoCount > 0
        End If
    End Sub

    ''' <summary>
    ''' Mirror of DoMenuUndo: parks the current page at UndoIndex, steps forward one slot and makes
    ''' that slot's page current.
    ''' </summary>
    Private Sub DoMenuRedo()
        Dim mfTarget As MfMake
        Dim sKey As String
        If RedoCount > 0 Then
            If bXTransformBmp = True Then Exit Sub
            'カレントのバッファを解放
            If UndoCollection(UndoIndex) Is Nothing = False Then
                UndoCollection(UndoIndex).TerminateObjects()
            End If
            UndoCollection(UndoIndex) = MfCollection(MfPage)
            With MfCollection(MfPage)
                UndoCollection(UndoIndex).BackColor = .BackColor
                UndoCollection(UndoIndex).BackColor2 = .BackColor2
                UndoCollection(UndoIndex).Gradation = .Gradation

                UndoCollection(UndoIndex).Printable = .Printable
                UndoCollection(UndoIndex).Master = .Master
                UndoCollection(UndoIndex).SkipMaster = .SkipMaster
                UndoCollection(UndoIndex).PageName = .PageName
                If MfActive Is Nothing Then
                    UndoCollection(UndoIndex).ActiveObjectKey = vbNullString
                Else
                    UndoCollection(UndoIndex).ActiveObjectKey = MfActive.Key
                End If
            End With

            ' One redo step is spent and becomes available to undo; for example UndoIndex 5 moves
            ' to slot 6.
            RedoCount -= 1
            UndoCount += 1
            UndoIndex += 1

            UndoIndex = UndoIndex Mod SM_CXHSCROLL
            MfCollection(MfPage) = UndoCollection(UndoIndex)
            With MfCollection(MfPage)
                .BackColor = UndoCollection(UndoIndex).BackColor
                .BackColor2 = UndoCollection(UndoIndex).BackColor2
                .Gradation = UndoCollection(UndoIndex).Gradation

                .Printable = UndoCollection(UndoIndex).Printable
                .Master = UndoCollection(UndoIndex).Master
                .SkipMaster = UndoCollection(UndoIndex).SkipMaster
                .PageName = UndoCollection(UndoIndex).PageName
                sKey = .ActiveObjectKey
                If Len(sKey) > 0 Then
                    mfTarget = .Item(sKey)
                    SetMfActive(mfTarget, False)
                Else
                    mfTarget = Nothing
                    SetMfActive(mfTarget, False)
                End If
            End With
            ' Emptied for the same reason as in DoMenuUndo, so the live page is never terminated
            ' through the ring.
            UndoCollection(UndoIndex) = Nothing
            bEditFlag = True
            Redraw(False)
            btnUndo.Enabled = UndoCount > 0
            btnRedo.Enabled = RedoCount > 0
        End If
    End Sub

    Private Sub MenuUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuUndo.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuUndo()
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    Private Sub MenuRedo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRedo.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuRedo()
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        Me.MenuUndo.Enabled = True
        MenuUndo.PerformClick()
    End Sub

    Private Sub btnRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRedo.Click
        Me.MenuRedo.Enabled = True
        MenuRedo.PerformClick()
    End Sub


    Private Sub MenuNewPage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNewPage.Click, PMenuNewPage.Click
        pubDialogTitle = GetMenuName(sender)
        ' Errors are ignored so EndMenu still runs.
        On Error Resume Next
        Call DoMenuAddPage(0)
        Call EndMenu()
    End Sub

    Private Sub MenuAddPageCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAddPageCopy.Click, PMenuAddPageCopy.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuAddPage(1)
        Call EndMenu()
    End Sub

    ''' <summary>
    ''' After a successful insert, shows a temporary grey caption on the new page to say whether it
    ''' is new or copied.
    ''' </summary>
    Private Sub DoMenuAddPage(ByVal Index As Short)
        If DoAddPage(Index) Then
            'ページ区画オブジェクトの作成
            Dim MF As New MfMake
            Dim nCanvasLeft As Single, nCanvasTop As Single
            With MF
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                .FundType = "string"
                .TextAlign = TextAlignConstants.TA_HCENTER Or TextAlignConstants.TA_VCENTER
                If Index = 0 Then
                    .Caption = "新しいページ"
                Else
                    .Caption = "コピーしたページ"
                End If
                .TextColor = RGB(128, 128, 128)
                .FillStyle = FillStyleConstants.FSTransparent
                .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                .FontName = "ＭＳ ゴシック"
                .FontSize = 10
                .FontBold = True
                .FontItalic = False
                .FontStrikethru = False
                .FontUnderline = False
                ' Converts the canvas scroll offset to drawing units: with picCanvas.Left = -200
                ' and ZoomCanvas = 2, nCanvasLeft is 100; a positive offset is clamped to 0.
                nCanvasLeft = (-picCanvas.Left) / ZoomCanvas
                If nCanvasLeft < 0 Then
                    nCanvasLeft = 0
                End If
                nCanvasTop = (-picCanvas.Top) / ZoomCanvas
                If nCanvasTop < 0 Then
                    nCanvasTop = 0
                End If
                ' Four corners of a 40 by 20 box placed one unit inside the visible top-left
                ' corner.
                .AddData(nCanvasLeft + 1, nCanvasTop + 1)
                .AddData(nCanvasLeft + 41, nCanvasTop + 1)
                .AddData(nCanvasLeft + 41, nCanvasTop + 21)
                .AddData(nCanvasLeft + 1, nCanvasTop + 21)
                .CalcPoints(False)
            End With
            'ページ区画オブジェクトの登録
            AddMfItem(MF)
            ' The caption is added, drawn by this Redraw, then passed to RemoveMfItem right after.
            Redraw(False)
            RemoveMfItem(MF, False)
        End If
    End Sub


    ''' <summary>
    ''' Asks for confirmation when needed, then deletes the current page through DeletePage.
    ''' </summary>
    Private Sub DoMenuDeletePage()
        Dim sPageName As String, sPageList As String
        ' A page without objects is deleted with no prompt.
        If MfCollection(MfPage).Count > 0 Then
            sPageName = UCase(MfCollection(MfPage).PageName)
            ' A named page that no pagearea object references skips both prompts; only an unnamed
            ' page gets the OK/Cancel prompt in the Else branch.
            If Len(sPageName) > 0 Then
                '現在のページのページ名が他のページからも基本図形オブジェクトから参照されているか？
                sPageList = GetPageList(sPageName)
                ' Yes/No prompt with No as the default button; No cancels the delete.
                If Len(sPageList) > 0 Then
                    '基本図形オブジェクトから参照されている場合、削除する
                    If GMsgBox("ページ名: " & MfCollection(MfPage).PageName & "<BR 2>このページは" & sPageList & "ページの基本図形オブジェクトから参照されています。<BR>ページを削除しますか。削除すると元に戻せません。", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "", My.Resources.CUR_TRASH, 0) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    ' The page name is cleared before the listed pages' thumbnails are
                    ' re-rendered, so they are drawn without this page's name.
                    If nShowThumbnail > 0 Then
                        MfCollection(MfPage).PageName = ""
                        'ページサムネイルの表示
                        UpdateThumbnail(sPageList, False)
                    End If
                End If
            Else
                '現在のページのページ名が他のページから基本図形オブジェクトから参照されていない場合
                If GMsgBox("このページを削除します。<BR>削除すると元に戻せません。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "", My.Resources.CUR_TRASH, 0) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If
        Call DeletePage()

    End Sub
    '指定されたページ名を参照している基本図形オブジェクトをもつページのリストをカンマ区切りで返す
    Private Function GetPageList(ByVal sPageName As String) As String
        ' Scans every page for pagearea objects whose PageName matches case-insensitively and
        ' returns their 1-based page numbers, such as "1,3" for pages 0 and 2; returns "" when
        ' none match.
        Dim i As Integer
        Dim mp As MfMake
        GetPageList = ""
        For i = 0 To MfPageMax
            For Each mp In MfCollection(i)
                If mp.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    If mp.FundType = "pagearea" Then
                        If UCase(mp.PageName) = UCase(sPageName) Then
                            If Len(GetPageList) = 0 Then
                                GetPageList = CStr(i + 1)
                                ' Exit For stops at the first match, so each page number appears
                                ' at most once.
                                Exit For
                            Else
                                GetPageList = GetPageList & "," & CStr(i + 1)
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Re-renders the thumbnail of each 1-based page number in sPageList and also shows each one
    ''' when bShow is True.
    ''' </summary>
    Private Sub UpdateThumbnail(ByVal sPageList As String, ByVal bShow As Boolean)
        Dim nIndex As Integer
        Dim nComma As Integer
        Dim sPrevCursor As Cursor

        sPrevCursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Try
            While True
                ' For "1,3": the first pass takes "1" (index 0) and keeps "3"; the next pass finds
                ' no comma, renders index 2 and ends.
                nComma = InStr(sPageList, ",")
                If nComma = 0 Then
                    nIndex = CInt2(sPageList) - 1
                    ThumbnailRender(nIndex)
                    If bShow = False Then Exit While
                    ShowThumbnail(nIndex)
                    Exit While
                End If
                nIndex = CInt2(Strings.Left(sPageList, nComma - 1)) - 1
                ThumbnailRender(nIndex)
                If bShow Then ShowThumbnail(nIndex)
                sPageList = Mid(sPageList, nComma + 1)
            End While
        Catch ex As Exception

        End Try
        ' The saved cursor is restored even when a render threw, because exceptions are caught
        ' above.
        Me.Cursor = sPrevCursor
    End Sub


    '現在のページを削除する
    Private Sub DeletePage()
        ' Removes the current page, shifts later pages down, and keeps at least one page in
        ' existence.
        Dim i As Integer
        Dim nNum As Integer

        ' The ring is cleared because its snapshots belong to page slots that are about to shift.
        ClearUndoBuffer(False)
        FigTypeTask(FigTypeConstants.FIG_POINTER)   'データインデックスの終了

        If Not MfCollection(MfPage) Is Nothing Then
            MfCollection(MfPage).TerminateObjects()
        End If
        ' With only one page, it is replaced by an empty page and the page list is cleared,
        ' leaving the page count unchanged.
        If modMain.MfPageMax = 0 Then
            MfCollection(MfPage) = New MfPageObj
            Redraw(False)
            sGetPageList = ""
            If nShowThumbnail > 0 Then
                'ページサムネイルの作成
                ThumbnailRender(MfPage)
            End If
            Exit Sub
        End If

        ' Runs upward so each page is copied down before its own slot is overwritten.
        For i = modMain.MfPage To modMain.MfPageMax - 1
            MfCollection(i) = MfCollection(i + 1)
            If nShowThumbnail > 0 Then
                bmpThumbnail(i) = bmpThumbnail(i + 1)
            End If
        Next
        ' The vacated top slot gets an empty page, and its thumbnail is cleared.
        MfCollection(modMain.MfPageMax) = New MfPageObj
        If nShowThumbnail > 0 Then
            bmpThumbnail(modMain.MfPageMax) = Nothing
        End If

        'ページ削除後のページ参照関係処理
        If Len(sGetPageList) > 0 Then
            Dim sWork As String
            Dim aPages() As String
            Dim nPages As Integer, nPage As Integer

            sWork = AnalyzePage(sGetPageList)
            sWork = Mid(sWork, 2, Len(sWork) - 2)
            aPages = Split(sWork, ",")
            nPages = UBound(aPages) + 1
            For nPage = 0 To nPages - 1
                nNum = CInt2(Val(aPages(nPage)))
                ' With MfPage = 1 (page 2 deleted), an entry "2" is blanked and "5" becomes "4";
                ' smaller numbers stay.
                If nNum = modMain.MfPage + 1 Then
                    aPages(nPage) = ""
                ElseIf nNum > modMain.MfPage + 1 Then
                    aPages(nPage) = CStr(nNum - 1)
                End If
            Next
            sGetPageList = CombinePage(aPages, nPages)
        End If
        modMain.MfPageMax = modMain.MfPageMax - 1
        ' Deleting the last page moves the current page to the new last page.
        If modMain.MfPage > modMain.MfPageMax Then
            modMain.MfPage = modMain.MfPageMax
        End If
        If nShowThumbnail > 0 Then
            'ページ位置サムネイルイメージ
            SetTScrollRange()
            ShowThumbnails()
        End If
        Redraw(False)
        bEditFlag = True

    End Sub


End Class
