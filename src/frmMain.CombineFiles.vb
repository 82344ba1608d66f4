' Merges the pages of several files chosen in frmFileCombine into one document held in
' MfCollection. Each selected file is opened in turn through OpenCollection. For each page index
' taken, the first file that supplies it gives the base page in PageObj. Pages of later files are
' compared object by object with that base: matching objects are dropped, or have their captions
' or line groups merged in, and the rest are copied across with their links rebuilt. Per-page file
' counts and warning texts gathered in the loop are used afterwards to pack the merged pages into
' consecutive MfCollection slots, rebuild thumbnails, redraw and report problems.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Returns True only after a merge completes. Cancelling the dialog, a blank or unusable page
    ''' list, or a failed open returns the default False; a failed open also clicks MenuNew first.
    ''' </summary>
    Private Function DoCombineFilesSub() As Boolean
	
        Dim i As Integer
        ' Set to 1 when every page is taken and 2 when only the pages listed in sPageCondition are
        ' taken.
        Dim nPages As Integer

        Dim sGetPageName As String
        Dim j As Integer
        Dim k As Integer

        ' Handles fund captions that differ at the same place: 0 appends the later caption after
        ' "<BR>", 1 keeps the base caption and 2 replaces it with the later one.
        Dim nClipType As Integer
        ' Sets how gline objects are merged: 0 joins line groups with the same box, 1 runs each
        ' group through the style check and merges by the first child's colour, and 2 adds no
        ' gline handling, so later groups are copied as separate objects.
        Dim nClipLineGroup As Integer
        Dim sGetFiles() As String
        Dim sFileName As String
        Dim sPath As String
        Dim TempMf As MfMake
        Dim Mf As MfMake
        Dim ChildMf As MfMake
        Dim CopyMf As MfMake
        Dim l As Integer

        Dim sPageCondition As String
        Dim lFileCountMax As Integer
        Dim lFile As Integer

        Dim minxx As Single
        Dim maxxx As Single
        Dim minyy As Single
        Dim maxyy As Single
        Dim limx1str As String
        Dim limy1str As String
        Dim limx2str As String
        Dim limy2str As String
        Dim limxlog As Boolean
        Dim limylog As Boolean
        Dim sTypeName As String
        Dim AxisMatch As Boolean
        Dim nWidth As Integer
        Dim nHeight As Integer
        Dim nMaxFiles As Integer
        ' Merged result per page index, created from the first file that supplies that index. Like
        ' the other arrays, it is sized to 502 slots to match the fixed 0 to 501 range that
        ' MfCollection is reset over below.
        Dim PageObj() As MfPageObj
        ' Number of files that supplied each page index, used to spot pages missing from some
        ' files.
        Dim nFileCountPerPage() As Integer
        ' Only the first page-name mismatch found for each page index is stored.
        Dim sWarnPageName() As String
        Dim nWarnPageNameCount As Integer
        Dim pObjWork As MfPageObj
        Dim nCandPages As Integer
        Dim sWarnPageNum As String
        Dim sCaptionCache As String
        Dim sIDKey As String
        Dim bLineConnect As Boolean
        ' Ends the line-group passes, and is also reused as the result of the vertex comparison
        ' when gline children are merged.
        Dim bLoopExit As Boolean

        
        'ダイアログ表示
        Call CenterAlign(frmFileCombine, DLG_VERTPOS.DVP_Center)
        With frmFileCombine
            ' sGetPageList keeps the page text between calls, so the dialog reopens with the last
            ' list entered.
            .txtPages.Text = sGetPageList
            i = .ShowDialog()
			
            If i = System.Windows.Forms.DialogResult.OK Then

                If .optPage_2.Checked = True Then
                    ' A blank page list ends the merge before anything is opened.
                    If VB.Len(Trim(.txtPages.Text)) = 0 Then
                        Exit Function
                    End If
                    nPages = 2
                    '全角を半角に変換
                    sGetPageList = Narrow(.txtPages.Text)
                End If
                If .optPage_1.Checked = True Then
                    nPages = 1
                End If
                If .optString_1.Checked = True Then
                    nClipType = 1
                End If
                If .optString_2.Checked = True Then
                    nClipType = 2
                End If
                If .optLineGroup_1.Checked = True Then
                    nClipLineGroup = 1
                End If
                If .optLineGroup_2.Checked = True Then
                    nClipLineGroup = 2
                End If
                bLineConnect = .chkVertexMarker.Checked

                ' With no file selected the upper bound is -1 and the file loop below runs zero
                ' times.
                ReDim sGetFiles(.ListBox1.SelectedItems.Count - 1)
                For Each sFileName In .ListBox1.SelectedItems
                    sGetFiles(l) = sFileName
                    l = l + 1
                Next sFileName
                sPath = .txtPath.Text

            Else
                Exit Function
            End If
        End With
        ' Makes sure the path ends with a path separator so file names can be appended.
        If VB.Right(sPath, 1) <> IO.Path.DirectorySeparatorChar Then sPath = sPath & IO.Path.DirectorySeparatorChar

        'メインフォームのイベント動作を反映する
        System.Windows.Forms.Application.DoEvents()

        'ページ指定があった場合
        If nPages = 2 Then
            '文字列内にはカンマは入らない
            sGetPageName = sGetPageList
            sPageCondition = AnalyzePage(sGetPageName)
            CheckPageSequential(sPageCondition)
            If VB.Len(sPageCondition) = 0 Then Exit Function
            ' The file loop looks up each page as its number enclosed by commas. Searching from
            ' position 2 ignores a comma in the first position, so a condition with no further
            ' comma holds no enclosed number and is rejected with a format hint.
            j = InStr(2, sPageCondition, ",")
            If j = 0 Then
                '複数ページが入力されているが，その中に指定されたデータがなかった場合
                GMsgBox("「1,2,3,4,5」または「1-5」の形式でページを指定してください。", MsgBoxStyle.Information, "", Nothing, 0)
                Exit Function
            End If
        End If
        ' Index 501 is the upper bound used for every page array and for MfCollection in this
        ' function.
        ReDim PageObj(501), nFileCountPerPage(501), sWarnPageName(501)
        Call WaitCursor(True)
        For lFile = 0 To UBound(sGetFiles)
            'ページ群を取得
            pubCommonFileName = sPath & sGetFiles(lFile)
            j = VB.InStrRev(pubCommonFileName, IO.Path.DirectorySeparatorChar)
            sOpeningFile = Mid(pubCommonFileName, j + 1)
            ' Drops the last four characters and adds a colon, so a name of plot1 plus a
            ' four-character extension becomes "plot1:".
            sOpeningFile = VB.Left(sOpeningFile, VB.Len(sOpeningFile) - 4) & ":"
            ' pubCommonFileName and sOpeningFile are set before this call, and the page loop below
            ' reads MfCollection and MfPageMax after it.
            Call OpenCollection(False, False)
            ' An empty sOpeningFile is treated as a failed open: the file loop stops, and the
            ' check after the loop clicks MenuNew and returns without merging.
            If VB.Len(sOpeningFile) = 0 Then Exit For

            For lFileCountMax = 0 To MfPageMax
                ' For index 2 the search text is ",3,", so a condition listing 1 and 3 between
                ' commas takes page 3. With nPages = 1 every index passes.
                If InStr(sPageCondition, "," & lFileCountMax + 1 & ",") > 0 _
                    Or nPages = 1 Then

                    nFileCountPerPage(lFileCountMax) += 1
                    If nFileCountPerPage(lFileCountMax) > nMaxFiles Then nMaxFiles = nFileCountPerPage(lFileCountMax)
                    ' The first file supplying this index becomes the base page, and its line
                    ' groups are prepared here once.
                    If PageObj(lFileCountMax) Is Nothing Then
                        PageObj(lFileCountMax) = CopyMfCollection(MfCollection(lFileCountMax), Nothing)

                        'ページ名セット
                        PageObj(lFileCountMax).PageName = MfCollection(lFileCountMax).PageName
                        ' Link information is removed from the copy before objects are moved
                        ' between pages.
                        Call RemoveLinkInfo(PageObj(lFileCountMax))

                        ' Top-level gline objects with the same box are joined into the first of
                        ' them.
                        If nClipLineGroup = 0 Then
                            'すべての線群を無視する
                            For Each Mf In PageObj(lFileCountMax)
                                Mf.Operated = False
                            Next Mf
                            For Each Mf In PageObj(lFileCountMax)
                                If Mf.NoParent = True AndAlso Mf.Operated = False AndAlso Mf.GetName() = "gline" Then
                                    For Each CopyMf In PageObj(lFileCountMax)
                                        If CopyMf IsNot Mf Then
                                            With CopyMf
                                                If .NoParent = True And .Operated = False AndAlso .GetName() = "gline" Then
                                                    ' The other group's children are moved under Mf with
                                                    ' their parent reset. Its child list is cleared so
                                                    ' nothing stays listed twice, and it is marked for
                                                    ' removal.
                                                    If Mf.PosSizeMatch(.MinX, .MinY, .MaxX, .MaxY, False) = True Then
                                                        For Each ChildMf In .Children
                                                            Mf.Children.Add(ChildMf, Nothing, Nothing, Nothing)
                                                            ChildMf.MfParent = Mf
                                                        Next ChildMf
                                                        .Operated = True
                                                        .Children.Clear()
                                                    End If
                                                End If
                                            End With
                                        End If
                                    Next CopyMf
                                End If
                            Next Mf
                            ' Absorbed, now empty, groups are removed from the base page by Key.
                            For Each Mf In PageObj(lFileCountMax)
                                If Mf.Operated = True Then PageObj(lFileCountMax).Remove(Mf.Key)
                            Next Mf
                        ElseIf nClipLineGroup = 1 Then
                            ' Only top-level gline objects are left pending (Operated False).
                            ' Every other top-level object is marked done.
                            For Each Mf In PageObj(lFileCountMax)
                                If Mf.NoParent = True Then
                                    Mf.Operated = Not (Mf.GetName = "gline")
                                End If
                            Next Mf
                            Do
                                bLoopExit = True

                                For Each Mf In PageObj(lFileCountMax)
                                    With Mf
                                        If .NoParent = True And .Operated = False Then
                                            .Operated = True
                                            bLoopExit = False
                                            ' Both branches leave the For Each after one object,
                                            ' so each pass handles a single pending group, either
                                            ' kept when HasSameLineStyle is true or passed to
                                            ' IndividualizeLineGroup. The Do loop restarts the
                                            ' scan and ends only on a pass that finds nothing
                                            ' pending.
                                            If Mf.HasSameLineStyle(bLineConnect) = True Then
                                                Exit For
                                            Else
                                                IndividualizeLineGroup(PageObj(lFileCountMax), Mf)
                                                Exit For
                                            End If
                                        End If
                                    End With
                                Next Mf
                            Loop Until bLoopExit = True
                        Else
                            '線群を無視しない場合
                        End If
                    Else
                        ' A later file's page is worked on as a copy and only its unmatched
                        ' objects reach the base page.
                        pObjWork = CopyMfCollection(MfCollection(lFileCountMax), Nothing)
                        'ページ名セット
                        pObjWork.PageName = MfCollection(lFileCountMax).PageName

                        ' The comparison ignores case. Only the first mismatch per page is kept,
                        ' for example "Page2) File1[A]:File3[B]".
                        If UCase(PageObj(lFileCountMax).PageName) <> UCase(pObjWork.PageName) Then
                            If VB.Len(sWarnPageName(lFileCountMax)) = 0 Then
                                sWarnPageName(lFileCountMax) = "Page" & CStr(lFileCountMax + 1) & ") File1[" & PageObj(lFileCountMax).PageName & "]:File" & CStr(lFile + 1) & "[" & pObjWork.PageName & "]"
                            End If
                        End If

                        Call RemoveLinkInfo(pObjWork)

                        ' The same split as for the base page is applied, so groups compare alike.
                        ' Mode 0 needs no joining here because its gline children are merged
                        ' during the comparison below.
                        If nClipLineGroup = 1 Then
                            For Each Mf In pObjWork
                                If Mf.NoParent = True Then
                                    Mf.Operated = Not (Mf.GetName = "gline")
                                End If
                            Next Mf
                            Do
                                bLoopExit = True
                                For Each Mf In pObjWork
                                    With Mf
                                        If .NoParent = True And .Operated = False Then
                                            .Operated = True
                                            bLoopExit = False
                                            If Mf.HasSameLineStyle(bLineConnect) = True Then
                                                Exit For
                                            Else
                                                IndividualizeLineGroup(pObjWork, Mf)
                                                Exit For
                                            End If
                                        End If
                                    End With
                                Next Mf
                            Loop Until bLoopExit = True
                        End If

                        ' Selected marks objects still to be copied. Children are left unselected
                        ' at this point and only top-level objects start selected.
                        For Each Mf In pObjWork
                            With Mf
                                .Selected = False
                                If .NoParent = True Then
                                    .Selected = True

                                    'リミット・オブジェクト名のチェック
                                    minxx = .MinX : maxxx = .MaxX : minyy = .MinY : maxyy = .MaxY
                                    limx1str = .LimX1Str : limx2str = .LimX2Str : limy1str = .LimY1Str : limy2str = .LimY2Str
                                    limxlog = .LogX
                                    limylog = .LogY
                                    sTypeName = .GetName()
                                    'ベースページと比較
                                    For Each TempMf In PageObj(lFileCountMax)
                                        With TempMf
                                            If .NoParent = True Then
                                                If .PosSizeMatch(minxx, minyy, maxxx, maxyy, False) = True Then
                                                    If .GetName() = sTypeName Then
                                                        Select Case sTypeName
                                                            ' Equal limits drop the axis. Different limits raise
                                                            ' AxisMatch for the final warning and leave the axis
                                                            ' selected, so it is copied as an extra object.
                                                            Case "axis"
                                                                'リミットのチェック
                                                                If .LimitMatch(limx1str, limy1str, limx2str, limy2str, limxlog, limylog) = False Then
                                                                    'メッセージを出す
                                                                    AxisMatch = True
                                                                Else
                                                                    '同じならば対象範囲からはずす
                                                                    Mf.Selected = False
                                                                    Exit For
                                                                End If
                                                            ' A table with the same box in the base page is
                                                            ' never copied.
                                                            Case "table"
                                                                '同じ枠を持っていれば選ばない
                                                                Mf.Selected = False
                                                                Exit For

                                                            ' A drawing is dropped only when its CommentStr also
                                                            ' matches.
                                                            Case "draw"
                                                                If Mf.CommentStr = .CommentStr Then
                                                                    Mf.Selected = False
                                                                    Exit For
                                                                End If
                                                            ' With base "A" and later "B", mode 0 gives
                                                            ' "A<BR>B", 2 gives "B" and 1 keeps "A". The later
                                                            ' object is dropped in every case.
                                                            Case "fund"
                                                                If Mf.Caption <> .Caption Then
                                                                    If nClipType = 0 Then
                                                                        .Caption = .Caption & "<BR>" & Mf.Caption
                                                                    ElseIf nClipType = 2 Then
                                                                        .Caption = Mf.Caption
                                                                    End If
                                                                End If
                                                                Mf.Selected = False
                                                                Exit For
                                                            Case "gline"
                                                                ' Each child is deep-copied through CopyGroup,
                                                                ' attached under the base gline and placed in the
                                                                ' page collection by AddGroupBeforeInCollection. The
                                                                ' later group is then dropped.
                                                                If nClipLineGroup = 0 Then
                                                                    'すべての線群をコピー
                                                                    For Each ChildMf In Mf.Children
                                                                        CopyMf = New MfMake
                                                                        ChildMf.CopyGroup(CopyMf)
                                                                        .Children.Add(CopyMf, Nothing, Nothing, Nothing)
                                                                        CopyMf.MfParent = TempMf
                                                                        AddGroupBeforeInCollection(CopyMf, TempMf, PageObj(lFileCountMax))
                                                                    Next ChildMf
                                                                    Mf.Selected = False
                                                                    Exit For
                                                                ElseIf nClipLineGroup = 1 Then
                                                                    '線群の始まりが同じならば
                                                                    If .Children.Item(1).LineColor = Mf.Children.Item(1).LineColor Then
                                                                        ' Reached only when the first children (index 1)
                                                                        ' share a LineColor. With bLineConnect on,
                                                                        ' CompareVertex of those first children must also
                                                                        ' succeed. Otherwise the group stays selected and
                                                                        ' the search moves on to other base objects.
                                                                        If bLineConnect = True Then
                                                                            bLoopExit = CompareVertex(TempMf.Children.Item(1), Mf.Children.Item(1))
                                                                        Else
                                                                            bLoopExit = True
                                                                        End If
                                                                        If bLoopExit = True Then
                                                                            For Each ChildMf In Mf.Children
                                                                                CopyMf = New MfMake
                                                                                ChildMf.CopyGroup(CopyMf)
                                                                                .Children.Add(CopyMf, Nothing, Nothing, Nothing)
                                                                                CopyMf.MfParent = TempMf
                                                                                AddGroupBeforeInCollection(CopyMf, TempMf, PageObj(lFileCountMax))
                                                                            Next ChildMf
                                                                            Mf.Selected = False
                                                                            Exit For
                                                                        End If
                                                                    End If
                                                                End If
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        End With
                                    Next TempMf
                                End If
                            End With
                        Next Mf
                        'リレーションのチェック
                        FullSelectionInPage(pObjWork)
                        ' IDKey is cleared so that it can map each original object to the key of
                        ' its copy in the base page.
                        For Each Mf In pObjWork
                            Mf.IDKey = ""
                        Next Mf
                        For Each Mf In pObjWork
                            If Mf.SelectedRelatives() = True Then
                                ' Copying starts only at a chain head and walks MfNext, so each
                                ' chain is copied once and in order.
                                If Mf.IsHead() = True Then
                                    'もとよりコピー　ID・MfPrev/MfNextを設定
                                    Do
                                        CopyMf = New MfMake()
                                        ' The copy is made without its links, which are rebuilt
                                        ' from IDKey in the next loop.
                                        Mf.CopyObject(CopyMf, False, False)

                                        Call PageObj(lFileCountMax).Add(CopyMf, CopyMf.Key, Nothing, Nothing)
                                        Mf.IDKey = CopyMf.Key
                                        Mf = Mf.MfNext
                                    Loop Until Mf Is Nothing
                                End If
                            End If
                        Next Mf
                        'MfParent/MfChildrenの設定
                        For Each Mf In pObjWork
                            With Mf
                                sIDKey = .IDKey
                                If VB.Len(sIDKey) > 0 Then
                                    ' Links are rebuilt by looking up the copies of the original's
                                    ' neighbours, parent and children through their IDKey. This
                                    ' assumes each of those was also copied and so has a key.
                                    If .HasPrev = True Then PageObj(lFileCountMax).Item(sIDKey).MfPrev = PageObj(lFileCountMax).Item(.MfPrev.IDKey)
                                    If .HasNext = True Then PageObj(lFileCountMax).Item(sIDKey).MfNext = PageObj(lFileCountMax).Item(.MfNext.IDKey)
                                    If .HasParent = True Then PageObj(lFileCountMax).Item(sIDKey).MfParent = PageObj(lFileCountMax).Item(.MfParent.IDKey)
                                    For Each ChildMf In .Children
                                        PageObj(lFileCountMax).Item(sIDKey).Children.Add(PageObj(lFileCountMax).Item(ChildMf.IDKey), Nothing, Nothing, Nothing)
                                    Next ChildMf
                                End If
                            End With
                        Next Mf
                    End If
                End If
            Next lFileCountMax
        Next lFile
        Call WaitCursor(False)

        ' After a failed open nothing is merged and a new document is started instead.
        If VB.Len(sOpeningFile) = 0 Then
            MenuNew.PerformClick()
            Exit Function
        End If

        ' Every slot, including the pages of the last opened file, is terminated and replaced by
        ' an empty page before the merged pages are placed.
        For j = 0 To 501
            If Not MfCollection(j) Is Nothing Then
                MfCollection(j).TerminateObjects()
            End If
            MfCollection(j) = New MfPageObj()
        Next j

        'MfPageMax更新
        k = 0 : 
        ' Only pages some file supplied are kept, packed into consecutive slots: if only indices 0
        ' and 2 were taken they become pages 0 and 1, and MfPageMax becomes 1.
        For lFileCountMax = 0 To 501
            If nFileCountPerPage(lFileCountMax) > 0 Then
                MfCollection(k) = PageObj(lFileCountMax)
                If VB.Len(sWarnPageName(lFileCountMax)) > 0 Then
                    If nWarnPageNameCount < 10 Then
                        If nWarnPageNameCount = 0 Then
                            sWarnPageNum = sWarnPageName(lFileCountMax)
                        Else
                            sWarnPageNum = sWarnPageNum & "<BR>" & sWarnPageName(lFileCountMax)
                        End If
                        nWarnPageNameCount = nWarnPageNameCount + 1
                    End If
                End If
                ' With three files where the third lacks page 3, the counts are 3, 3, 2, so the
                ' text "Page3) 2 Files" is listed. Labels use the page number in the source files,
                ' not the packed slot. Both warning lists stop at ten entries.
                If nFileCountPerPage(lFileCountMax) < nMaxFiles Then
                    If nCandPages < 10 Then
                        sGetPageName = "Page" & CStr(1 + lFileCountMax) & ") " & CStr(nFileCountPerPage(lFileCountMax)) & " Files"
                        If nCandPages = 0 Then
                            sCaptionCache = sGetPageName
                        Else
                            sCaptionCache = sCaptionCache & "<BR>" & sGetPageName
                        End If
                        nCandPages = nCandPages + 1
                    End If
                End If
                k = k + 1
            End If
        Next lFileCountMax
        ' Stays -1 when no page was taken.
        MfPageMax = k - 1

        'サムネイル再生成
        If nShowThumbnail > 0 Then
            ' Set while thumbnails are rebuilt and cleared once they are done.
            bSkipShowThumbnail = True

            ' With nShowThumbnail = 2 the width is 150, and on an 800 by 600 canvas the height
            ' comes from 150 * 600 / 800 = 112.5 passed to CInt2.
            nWidth = 50 + 50 * nShowThumbnail
            nHeight = CInt2(CDbl(nWidth * CanvasHeight) / CanvasWidth)
            If bmpThumbnail IsNot Nothing Then
                For j = 0 To UBound(bmpThumbnail)
                    If bmpThumbnail(j) IsNot Nothing Then bmpThumbnail(j).Dispose()
                Next j
            End If
            ' The old bitmaps are disposed first, then the array is resized to the packed page
            ' count.
            ReDim bmpThumbnail(MfPageMax)
            For j = 0 To MfPageMax
                StatusBarHelp("サムネイル作成中... " & CStr(j + 1) & "ページ")

                If bmpThumbnail(j) IsNot Nothing Then
                    bmpThumbnail(j).Dispose()
                End If
                bmpThumbnail(j) = MfCollection(j).Thumbnail(nWidth, nHeight, bShowFineThumbnail)
                'メインフォームのイベント動作を反映する
                System.Windows.Forms.Application.DoEvents()
            Next j

            bSkipShowThumbnail = False

            ' The scroll range is reset for the new number of thumbnails.
            SetTScrollRange()
        End If

        StatusBarHelp("")
        Me.Text = "合成されたファイル" & " - " & My.Application.Info.Title
        ' The view opens on the first merged page, and bEditFlag marks the document as changed.
        MfPage = 0
        bEditFlag = True
        Call Redraw(False)

        ' Warnings are shown only after the redraw: page-name mismatches, pages missing from some
        ' files and axis limits that differ.
        If VB.Len(sWarnPageNum) > 0 Then GMsgBox("ページ名が一致しないファイルがありました。<BR 1.5>" & sWarnPageNum, MsgBoxStyle.Exclamation, "", Nothing, 0)
        If VB.Len(sCaptionCache) > 0 Then GMsgBox("合成すべきページが欠けているファイルがありました。<BR 1.5>" & sCaptionCache, MsgBoxStyle.Exclamation, "", Nothing, 0)
        If AxisMatch = True Then GMsgBox("同じ位置にある座標軸で、軸の範囲が一致しないものがありました。", MsgBoxStyle.Exclamation, "", Nothing, 0)

        Return True
    End Function
End Class
