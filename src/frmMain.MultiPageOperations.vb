' Implements the page-level commands of the main form: delete, copy, cut, paste, insert, move,
' reverse and swap. Pages live in MfCollection at slots 0 to MfPageMax, and MfPage is the current
' slot. When nShowThumbnail > 0, bmpThumbnail is a parallel array and is shifted in step with
' MfCollection. Page selections are strings turned by AnalyzePage into a comma-framed list such as
' ",1,3,". GetPage reads them as 0-based slots, and sGetPageList stores 1-based page numbers that
' are renumbered whenever pages shift. Multi-page moves stamp each page's PageIndex with its slot
' first, then use GetPageFromIndex to find where that page sits after earlier moves.
Imports System.Math
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '縮小版データ
    Private pSaveName As String
    ''' <summary>
    ''' Toggled by MenuSetFontWidth_Click. Turning it on needs OK in a confirmation box; turning it
    ''' off does not.
    ''' </summary>
    Private bSetFontWidth As Boolean

    'メニュー値------------------------------------------------------
    Private bNoConfirmPageCopy As Boolean


    ''' <summary>
    ''' Deep-copies a page: each object in mfpSrc is cloned into a new MfPageObj, and its MfPrev,
    ''' MfNext, MfParent and Children links are rebuilt so they point at the clones. Each source
    ''' object's IDKey is used as a map from the original to its clone's key.
    ''' </summary>
    Private Sub CopyPage(ByRef mfpTarget As MfPageObj, mfpSrc As MfPageObj)
        On Error Resume Next

        ' mfpTarget is ByRef, so the caller's variable or array slot receives this new object and
        ' the old reference is dropped.
        mfpTarget = New MfPageObj

        ' Clearing every IDKey first means an object not reached from a head keeps an empty key
        ' and is skipped during relinking. It also stops a key left by an earlier copy from
        ' pointing into the wrong target.
        For Each mfT As MfMake In mfpSrc
            mfT.IDKey = ""
        Next

        For Each mfT As MfMake In mfpSrc
            ' Only heads start a walk. The whole MfNext chain is cloned in order, and each
            ' original records its clone's key in IDKey.
            If mfT.IsHead Then
                Do
                    Dim item As New MfMake
                    mfT.CopyObject(item, False, False)
                    mfpTarget.Add(item, item.Key)

                    mfT.IDKey = item.Key
                    ' Reassigning the loop variable only advances this inner walk; the For Each
                    ' still continues with the next item of mfpSrc.
                    mfT = mfT.MfNext
                Loop While Not mfT Is Nothing
            End If
        Next

        ' Second pass: every link of an original is looked up through IDKey, so the clone links to
        ' clones rather than to source objects.
        For Each mfT As MfMake In mfpSrc
            With mfT
                Dim sKey As String = .IDKey
                If Len(sKey) > 0 Then
                    If .HasPrev Then mfpTarget(sKey).MfPrev = mfpTarget(.MfPrev.IDKey)
                    If .HasNext Then mfpTarget(sKey).MfNext = mfpTarget(.MfNext.IDKey)
                    If .HasParent Then mfpTarget(sKey).MfParent = mfpTarget(.MfParent.IDKey)
                    For Each item As MfMake In .Children
                        mfpTarget(sKey).Children.Add(mfpTarget(item.IDKey))
                    Next
                End If
            End With
        Next

        ' Only background and canvas size are carried over. PageName is not copied, which is what
        ' the notice in DoMultiPageCopy tells the user.
        With mfpSrc
            mfpTarget.BackColor = .BackColor
            mfpTarget.BackColor2 = .BackColor2
            mfpTarget.Gradation = .Gradation

            mfpTarget.PageCanvasWidth = .PageCanvasWidth
            mfpTarget.PageCanvasHeight = .PageCanvasHeight
        End With
    End Sub

    ''' <summary>
    ''' Moves the page at srcIndex to dstIndex and shifts the pages between them by one slot. It
    ''' also renumbers sGetPageList, then makes dstIndex the current page and sets bEditFlag.
    ''' </summary>
    Private Sub MovePage(ByVal srcIndex As Integer, ByVal dstIndex As Integer)
        Dim bmpT As Bitmap
        Dim mfpT As MfPageObj
        Dim I As Integer

        If srcIndex = dstIndex Then Exit Sub

        ' The moving page and its thumbnail are saved first because the shift loop overwrites
        ' srcIndex.
        If nShowThumbnail > 0 Then bmpT = bmpThumbnail(srcIndex)
        mfpT = MfCollection(srcIndex)

        If srcIndex < dstIndex Then
            If Len(sGetPageList) > 0 Then
                Dim sTemp As String
                Dim sStr() As String
                Dim n As Integer
                Dim nGet As Integer
                sTemp = AnalyzePage(sGetPageList)
                ' AnalyzePage returns the list framed by commas, and Mid$ drops the first and last
                ' character before splitting.
                sTemp = Mid$(sTemp, 2, Len(sTemp) - 2)
                sStr = Split(sTemp, ",")
                n = UBound(sStr) + 1
                For I = 0 To n - 1
                    nGet = CInt2(Val(sStr(I)))
                    ' Forward move, for example srcIndex 1 and dstIndex 3: number 2 becomes 4,
                    ' numbers 3 and 4 become 2 and 3, and other numbers stay. The equality test
                    ' comes first so the moved page is not also decremented.
                    If nGet = (srcIndex + 1) Then
                        sStr(I) = CStr(dstIndex + 1)
                    ElseIf ((srcIndex + 1) < nGet) And (nGet <= (dstIndex + 1)) Then
                        sStr(I) = CStr(nGet - 1)
                    End If
                Next I
                sGetPageList = CombinePage(sStr, n)
            End If
            ' Each slot from srcIndex up to dstIndex-1 takes the next one, which closes the gap
            ' and frees dstIndex.
            For I = srcIndex To dstIndex - 1
                If nShowThumbnail > 0 Then bmpThumbnail(I) = bmpThumbnail(I + 1)
                MfCollection(I) = MfCollection(I + 1)

            Next I
        Else
            If Len(sGetPageList) > 0 Then
                Dim sTemp As String
                Dim sStr() As String
                Dim n As Integer
                Dim nGet As Integer
                sTemp = AnalyzePage(sGetPageList)
                sTemp = Mid$(sTemp, 2, Len(sTemp) - 2)
                sStr = Split(sTemp, ",")
                n = UBound(sStr) + 1
                For I = 0 To n - 1
                    nGet = CInt2(Val(sStr(I)))
                    If nGet = (srcIndex + 1) Then
                        sStr(I) = CStr(dstIndex + 1)
                    ElseIf (dstIndex < nGet) And (nGet <= srcIndex) Then
                        sStr(I) = CStr(nGet + 1)
                    End If
                Next I
                sGetPageList = CombinePage(sStr, n)
            End If
            ' Shifts slots up from srcIndex down to dstIndex+1, freeing dstIndex.
            For I = srcIndex To dstIndex + 1 Step -1
                If nShowThumbnail > 0 Then bmpThumbnail(I) = bmpThumbnail(I - 1)
                MfCollection(I) = MfCollection(I - 1)
            Next I
        End If
        If nShowThumbnail > 0 Then bmpThumbnail(dstIndex) = bmpT
        MfCollection(dstIndex) = mfpT
        MfPage = dstIndex

        If nShowThumbnail > 0 Then ThumbnailFocus(MfPage)
        bEditFlag = True
    End Sub

    ''' <summary>
    ''' Exchanges the pages and thumbnails at two slots; pages between them do not move. Unlike
    ''' MovePage, this does not renumber sGetPageList.
    ''' </summary>
    Private Sub SwapPage(ByVal srcIndex As Integer, ByVal dstIndex As Integer)
        Dim bmpT As Bitmap
        Dim mfpT As MfPageObj

        If srcIndex = dstIndex Then Exit Sub

        If nShowThumbnail > 0 Then bmpT = bmpThumbnail(srcIndex)
        mfpT = MfCollection(srcIndex)

        If nShowThumbnail > 0 Then bmpThumbnail(srcIndex) = bmpThumbnail(dstIndex)
        MfCollection(srcIndex) = MfCollection(dstIndex)
        If nShowThumbnail > 0 Then bmpThumbnail(dstIndex) = bmpT
        MfCollection(dstIndex) = mfpT

        MfPage = dstIndex
        If nShowThumbnail > 0 Then ThumbnailFocus(dstIndex)
        bEditFlag = True
    End Sub

    ''' <summary>
    ''' Deletes every page whose 1-based number appears in the list tx. Pages that survive are kept
    ''' in order.
    ''' </summary>
    Public Sub MultiPageDelete(ByVal tx As String)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim n As Integer
        Dim flag As Boolean

        UseWaitCursor = True

        '削除するページ名の読み込み
        With MfPage
            TempS = AnalyzePage(tx)

            K = 0
            For I = MfPageMax To 0 Step -1
                If InStr(TempS, "," & CStr(I + 1) & ",") > 0 Then
                    K = K + 1
                    If I < MfPageMax Then
                        For J = I To MfPageMax - 1
                            If nShowThumbnail > 0 Then bmpThumbnail(J) = bmpThumbnail(J + 1)
                            MfCollection(J) = MfCollection(J + 1)
                        Next J
                    End If
                    ' The freed last slot gets an empty page. MfPageMax stops at 0, so deleting
                    ' the only page leaves one blank page rather than none.
                    If nShowThumbnail > 0 Then bmpThumbnail(MfPageMax) = Nothing
                    MfCollection(MfPageMax) = New MfPageObj
                    If MfPageMax > 0 Then MfPageMax = MfPageMax - 1
                    ' Keeps MfPage on the same page when a page before it is removed. For example,
                    ' with 5 pages, MfPage 3 and the list ",2,": deleting slot 1 moves MfPage to
                    ' 2. The clamp below covers deleting the last page.
                    If MfPage > 0 Then
                        If I < MfPage Then MfPage = MfPage - 1
                    End If
                    If MfPage > MfPageMax Then MfPage = MfPageMax
                End If
            Next I
        End With

        ' A page whose "pagearea" object names a PageName that no surviving page has gets its
        ' thumbnail re-rendered. J passing MfPageMax means no page matched.
        If nShowThumbnail > 0 Then
            For I = 0 To MfPageMax
                flag = False
                For Each mfT As MfMake In MfCollection(I)
                    If mfT.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If mfT.FundType = "pagearea" Then
                            For J = 0 To MfPageMax
                                If mfT.PageName = MfCollection(J).PageName Then Exit For
                            Next
                            If J > MfPageMax Then flag = True : Exit For
                        End If
                    End If
                Next
                If flag Then ThumbnailRender(I)
            Next

            Call SetTScrollRange()
            Call ShowThumbnails()
        End If

        Call Redraw(False)

        bEditFlag = True
        ' pSaveName is cleared only when more than one page was deleted.
        If K > 1 Then pSaveName = ""

        '削除完了
PAGE_ERR:
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Like MultiPageDelete, but deletes every page NOT in tx, so only the listed pages remain, in
    ''' their original order.
    ''' </summary>
    Public Sub MultiOtherPageDelete(ByVal tx As String)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim n As Integer
        Dim flag As Boolean
        UseWaitCursor = True

        '削除するページ名の読み込み
        With MfPage
            TempS = AnalyzePage(tx)

            K = 0
            For I = MfPageMax To 0 Step -1
                If InStr(TempS, "," & CStr(I + 1) & ",") = 0 Then
                    K = K + 1
                    If I < MfPageMax Then
                        For J = I To MfPageMax - 1
                            If nShowThumbnail > 0 Then bmpThumbnail(J) = bmpThumbnail(J + 1)
                            MfCollection(J) = MfCollection(J + 1)
                        Next J
                    End If
                    If nShowThumbnail > 0 Then bmpThumbnail(MfPageMax) = Nothing
                    MfCollection(MfPageMax) = New MfPageObj
                    If MfPageMax > 0 Then MfPageMax = MfPageMax - 1
                    If MfPage > 0 Then
                        If I < MfPage Then MfPage = MfPage - 1
                    End If
                    If MfPage > MfPageMax Then MfPage = MfPageMax
                End If
            Next I
        End With

        ' The kept pages are exactly what remains, so sGetPageList is rebuilt from scratch by
        ' passing each remaining slot to PageListAdd.
        sGetPageList = ""
        For I = 0 To MfPageMax
            Call PageListAdd(I, Keys.None)
        Next I

        If nShowThumbnail > 0 Then
            For I = 0 To MfPageMax
                flag = False
                For Each mfT As MfMake In MfCollection(I)
                    If mfT.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If mfT.FundType = "pagearea" Then
                            For J = 0 To MfPageMax
                                If mfT.PageName = MfCollection(J).PageName Then Exit For
                            Next
                            If J > MfPageMax Then flag = True : Exit For
                        End If
                    End If
                Next
                If flag Then ThumbnailRender(I)
            Next

            Call SetTScrollRange()
            Call ShowThumbnails()
        End If

        Call Redraw(False)

        bEditFlag = True
        If K > 1 Then pSaveName = ""

        '削除完了
PAGE_ERR:
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Fills ClipPageCollection with deep copies of the pages in tx, in list order, and enables the
    ''' paste button. It notes whether any copied page had a PageName so the user can be told that
    ''' names are dropped.
    ''' </summary>
    Private Sub DoMultiPageCopy(tx As String)
        On Error Resume Next
        ' bNoConfPageNameRemoved is Static, so once the notice's checkbox is ticked it stays
        ' suppressed for the rest of the session.
        Static bNoConfPageNameRemoved As Boolean
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim n As Integer
        Dim nPage As Integer
        Dim flag As Boolean
        UseWaitCursor = True

        Call EraseClipPageCollection()

        'コピーするページ名の読み込み
        TempS = AnalyzePage(tx)

        ' GetPage returns a negative value past the end of the list, so this loop counts the
        ' selected pages.
        n = 0
        Do
            nPage = GetPage(TempS, n)
            If nPage < 0 Then Exit Do
            n = n + 1
        Loop

        ' An empty selection disables paste and jumps to the end. flag is still False there, so no
        ' notice appears.
        If n = 0 Then
            btnPaste.Enabled = False
            GoTo COPY_ERR1
        End If

        pubClipPageCount = n
        ReDim ClipPageCollection(pubClipPageCount - 1)
        With MfPage
            For I = 0 To pubClipPageCount - 1
                nPage = GetPage(TempS, I)
                Call CopyPage(ClipPageCollection(I), MfCollection(nPage))
                ' flag becomes True if any source page had a name, since CopyPage does not carry
                ' names over.
                If Len(MfCollection(nPage).PageName) > 0 Then flag = True
            Next I
        End With
        ' ClipCollection is replaced with an empty page object.
        ClipCollection = New MfPageObj
        btnPaste.Enabled = True

        Call ClipboardSetLink(Me, LinkInfo)

COPY_ERR1:
        UseWaitCursor = False

        ' The notice appears only when a named page was copied and the user has not ticked the
        ' suppress box.
        If bNoConfPageNameRemoved = False Then
            If flag Then
                frmMsgBox.SetFeedback()
                GMsgBox("ページ名の重複を避けるために、ページのコピーからはページ名が削除されました。<BR 2>" +
                         "基本図形の<Blue>[他ページの表示]</Col>を用いているときは、ページを貼り付けた後、必要に応じてページ名を付け直してください。",
                        MsgBoxStyle.Information)
                bNoConfPageNameRemoved = frmMsgBox.Checked
            End If
        End If
    End Sub

    Public Sub MultiPageCopy(ByVal tx As String)
        DoMultiPageCopy(tx)
        ' bNoConfirmPageCopy is shared with MultiPageCut, so ticking the box in either notice
        ' silences both.
        If Not bNoConfirmPageCopy Then
            frmMsgBox.SetFeedback()
            GMsgBox("ページをクリップボードにコピーしました。<BR 2>" +
                    "<Blue>[ページ]</Col>メニューの<Blue>[ページの貼り付け]</Col>または" +
                    "<Blue>[編集]</Col>メニューの<Blue>[貼り付け]</Col>を使って、" +
                    "現在のページの前にページを貼り付けることができます。", MsgBoxStyle.Information)
            bNoConfirmPageCopy = frmMsgBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' Copy must run before delete, because MultiPageDelete overwrites the slots that CopyPage
    ''' reads.
    ''' </summary>
    Public Sub MultiPageCut(ByVal tx As String)
        DoMultiPageCopy(tx)
        MultiPageDelete(tx)
        If Not bNoConfirmPageCopy Then
            frmMsgBox.SetFeedback()
            GMsgBox("ページをクリップボードに切り取りました。<BR 2>" +
                    "<Blue>[ページ]</Col>メニューの<Blue>[ページの貼り付け]</Col>または" +
                    "<Blue>[編集]</Col>メニューの<Blue>[貼り付け]</Col>を使って、" +
                    "現在のページの前にページを貼り付けることができます。", MsgBoxStyle.Information)
            bNoConfirmPageCopy = frmMsgBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' Moves the listed pages to the top, keeping the order in which they are listed.
    ''' </summary>
    Public Sub MultiPageMoveTop(ByVal tx As String)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim nIndex As Integer
        Dim nPage As Integer
        Dim n As Integer

        '移動するページ名の読み込み
        TempS = AnalyzePage(tx)
        n = 0
        Do
            nPage = GetPage(TempS, n)
            If nPage < 0 Then Exit Do
            n = n + 1
        Loop

        ' Nothing to do when the list is empty or has as many entries as there are pages.
        If n = 0 Or n = MfPageMax + 1 Then GoTo PAGE_MOVE_ERR

        UseWaitCursor = True

        ' Stamps each page with its current slot so GetPageFromIndex can find it after MovePage
        ' has shifted things.
        For I = 0 To MfPageMax
            MfCollection(I).PageIndex = I
        Next

        nIndex = 0
        ' Example with pages A to E and the list [3,1]: D moves to slot 0, giving D A B C E; then
        ' B, now at slot 2, moves to slot 1, giving D B A C E.
        For J = 0 To n - 1
            I = GetPageFromIndex(GetPage(TempS, J))
            If I >= 0 Then
                MovePage(I, nIndex)
                nIndex = nIndex + 1
            End If
        Next J

        ' The last page in the list becomes current, found at its new slot through its stamp.
        MfPage = GetPageFromIndex(GetPage(TempS, n - 1))
        Call Redraw(False)
        bEditFlag = True

PAGE_MOVE_ERR:
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Moves each listed page to the end in turn, so the last one listed ends last. For example, A
    ''' to E with [1,3] gives A C D E B and then A C E B D.
    ''' </summary>
    Public Sub MultiPageMoveLast(ByVal tx As String)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim nPage As Integer
        Dim n As Integer

        TempS = AnalyzePage(tx)
        n = 0
        Do
            nPage = GetPage(TempS, n)
            If nPage < 0 Then Exit Do
            n = n + 1
        Loop

        If n = 0 Or n = MfPageMax + 1 Then GoTo PAGE_MOVE_ERR

        UseWaitCursor = True

        For I = 0 To MfPageMax
            MfCollection(I).PageIndex = I
        Next

        For J = 0 To n - 1
            I = GetPageFromIndex(GetPage(TempS, J))
            If I >= 0 Then MovePage(I, MfPageMax)
        Next J

        MfPage = GetPageFromIndex(GetPage(TempS, n - 1))
        Call Redraw(False)
        bEditFlag = True

PAGE_MOVE_ERR:
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Reverses the order of the listed pages within the slots they occupy. Pairs are swapped from
    ''' both ends of the list inward; with 0 or 1 entries the loop does nothing.
    ''' </summary>
    Public Sub MultiPageReverse(ByVal tx As String)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim nPage As Integer
        Dim n As Integer

        TempS = AnalyzePage(tx)
        n = 0
        Do
            nPage = GetPage(TempS, n)
            If nPage < 0 Then Exit Do
            n = n + 1
        Loop

        UseWaitCursor = True

        '入れ替え----------------------------------------
        J = n - 1
        I = 0
        ' SwapPage leaves other slots in place, so list positions stay valid without PageIndex
        ' stamps. For example, [0,2,4] swaps slots 0 and 4 and leaves 2 alone.
        Do While I < J
            Call SwapPage(GetPage(TempS, I), GetPage(TempS, J))
            I = I + 1
            J = J - 1
        Loop

        Call Redraw(False)
        bEditFlag = True

PAGE_MOVE_ERR:
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Moves the listed pages, in list order, to just before the 0-based slot toPageIndex.
    ''' </summary>
    Public Sub MultiPageMoveBefore(ByVal tx As String, toPageIndex As Integer)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim nDestIndex As Integer
        Dim nPage As Integer
        Dim n As Integer

        TempS = AnalyzePage(tx)
        n = 0
        Do
            nPage = GetPage(TempS, n)
            If nPage < 0 Then Exit Do
            n = n + 1
        Loop

        If n = 0 Or n = MfPageMax + 1 Then GoTo PAGE_MOVE_ERR

        UseWaitCursor = True

        For I = 0 To MfPageMax
            MfCollection(I).PageIndex = I
        Next

        'ページ数を増分にして移動---------------------------
        nDestIndex = toPageIndex
        For J = 0 To n - 1
            I = GetPageFromIndex(GetPage(TempS, J))
            If I >= 0 Then
                ' A page after the target is placed at nDestIndex, and the target shifts right. A
                ' page before it is pulled out, so the target slides left and the page goes to
                ' nDestIndex-1. For example, A to E with target 3 and list [0,4] gives B C A D E,
                ' then B C A E D.
                If nDestIndex < I Then
                    MovePage(I, nDestIndex)
                    nDestIndex = nDestIndex + 1
                Else
                    MovePage(I, nDestIndex - 1)
                End If
            End If
        Next J

        MfPage = GetPageFromIndex(GetPage(TempS, n - 1))
        Call Redraw(False)
        bEditFlag = True

PAGE_MOVE_ERR:
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Moves the listed pages, in list order, to just after the 0-based slot toPageIndex.
    ''' </summary>
    Public Sub MultiPageMoveAfter(ByVal tx As String, toPageIndex As Integer)
        On Error Resume Next
        Dim TempS As String
        Dim I As Integer
        Dim J As Integer
        Dim nDestIndex As Integer
        Dim nPage As Integer
        Dim n As Integer

        TempS = AnalyzePage(tx)
        n = 0
        Do
            nPage = GetPage(TempS, n)
            If nPage < 0 Then Exit Do
            n = n + 1
        Loop

        If n = 0 Or n = MfPageMax + 1 Then GoTo PAGE_MOVE_ERR

        UseWaitCursor = True

        For I = 0 To MfPageMax
            MfCollection(I).PageIndex = I
        Next

        'ページ数を増分にして移動---------------------------
        nDestIndex = toPageIndex
        For J = 0 To n - 1
            I = GetPageFromIndex(GetPage(TempS, J))
            If I >= 0 Then
                ' A page after the target goes to nDestIndex+1, and the next page will follow it.
                ' A page before the target is pulled out, so slot nDestIndex is now just after it.
                ' For example, A to E with target 1 and list [4,0] gives A B E C D, then B E A C
                ' D.
                If nDestIndex < I Then
                    MovePage(I, nDestIndex + 1)
                    nDestIndex = nDestIndex + 1
                Else
                    MovePage(I, nDestIndex)
                End If
            End If
        Next J

        MfPage = GetPageFromIndex(GetPage(TempS, n - 1))
        Call Redraw(False)
        bEditFlag = True

PAGE_MOVE_ERR:
        UseWaitCursor = False
    End Sub


    ''' <summary>
    ''' Linear search for the slot whose PageIndex stamp equals nIndex. Returns -1 when no page
    ''' carries it.
    ''' </summary>
    Private Function GetPageFromIndex(ByVal nIndex As Long) As Integer
        Dim I As Integer
        For I = 0 To MfPageMax
            If MfCollection(I).PageIndex = nIndex Then
                GetPageFromIndex = I
                Exit Function
            End If
        Next
        GetPageFromIndex = -1
    End Function

    ''' <summary>
    ''' Releases each clipboard page through TerminateObjects, then drops the array. It relies on
    ''' pubClipPageCount matching the array length.
    ''' </summary>
    Private Sub EraseClipPageCollection()
        Dim I As Integer
        For I = 0 To pubClipPageCount - 1
            If Not ClipPageCollection(I) Is Nothing Then
                ClipPageCollection(I).TerminateObjects()
                ClipPageCollection(I) = Nothing
            End If
        Next
        ClipPageCollection = Nothing
        pubClipPageCount = 0
    End Sub

    Private Sub MenuMultiPageEdit_Click(sender As Object, e As EventArgs) Handles MenuMultiPageEdit.Click
        On Error Resume Next
        pubDialogTitle = GetMenuName(sender)
        DoMenuMultiPageEdit()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Opens the multi-page edit dialog modeless and on top, centred, with the current sGetPageList
    ''' pre-filled.
    ''' </summary>
    Private Sub DoMenuMultiPageEdit()
        pubMultiPageEdit = True
        With frmMultiPageEdit
            CenterAlign(frmMultiPageEdit, DLG_VERTPOS.DVP_Center)
            .EnableButtons()
            .txtPages.Text = sGetPageList
            frmMultiPageEdit.Show()
            frmMultiPageEdit.TopMost = True
        End With
    End Sub

    ''' <summary>
    ''' Inserts a blank page at the current slot and pushes the current page and those after it up
    ''' one. It returns True on success; at the 500-page limit it shows a message and returns the
    ''' default False.
    ''' </summary>
    Public Function PageInsert() As Boolean
        If MfPageMax + 1 >= 500 Then
            GMsgBox("これ以上はページを追加できません。", MsgBoxStyle.Exclamation)
            Exit Function
        End If
        Dim I As Integer

        If Len(sGetPageList) > 0 Then
            Dim sTemp As String
            Dim sStr() As String
            Dim n As Integer
            sTemp = AnalyzePage(sGetPageList)
            sTemp = Mid$(sTemp, 2, Len(sTemp) - 2)
            sStr = Split(sTemp, ",")
            n = UBound(sStr) + 1
            For I = 0 To n - 1
                ' Page numbers are 1-based and MfPage is 0-based, so with MfPage 2 the numbers 3
                ' and above are raised and 1 and 2 stay.
                If Val(sStr(I)) > MfPage Then
                    sStr(I) = CStr(Val(sStr(I)) + 1)
                End If
            Next I
            sGetPageList = CombinePage(sStr, n)
        End If

        ' The current page's thumbnail is rendered before it moves to the next slot.
        If nShowThumbnail > 0 Then Call ThumbnailRender(MfPage)
        Call ClearUndoBuffer(False)

        MfPageMax = MfPageMax + 1
        If nShowThumbnail > 0 Then
            ' The thumbnail array grows only when the new MfPageMax passes its upper bound.
            If MfPageMax > UBound(bmpThumbnail) Then
                ReDim Preserve bmpThumbnail(MfPageMax)
            End If
        End If
        For I = MfPageMax To MfPage + 1 Step -1
            MfCollection(I) = MfCollection(I - 1)
            If nShowThumbnail > 0 Then bmpThumbnail(I) = bmpThumbnail(I - 1)
        Next I

        If Not CanvasAutoRedraw Then FigTypeTask(FigTypeConstants.FIG_POINTER)

        '空白ページ挿入--------------------------------------
        MfCollection(MfPage) = New MfPageObj
        ' The blank page takes its background from the page just pushed to MfPage+1. Canvas size
        ' is not copied.
        With MfCollection(MfPage)
            .BackColor = MfCollection(MfPage + 1).BackColor
            .BackColor2 = MfCollection(MfPage + 1).BackColor2
            .Gradation = MfCollection(MfPage + 1).Gradation
        End With

        If nShowThumbnail > 0 Then
            bmpThumbnail(MfPage) = Nothing
            Call ThumbnailRender(MfPage)
            SetTScrollRange()
            ThumbnailFocus(MfPage)
        End If

        bEditFlag = True
        Return True
    End Function

    ''' <summary>
    ''' Pastes the objects of mfpSrc onto the current page, or onto a newly added page when the
    ''' current one has objects. nIndex 0 inserts before the current page; any other value uses
    ''' DoAddPage.
    ''' </summary>
    Private Sub PagePaste(ByVal mfpSrc As MfPageObj, nIndex As Integer)
        On Error Resume Next
        If mfpSrc.Count() = 0 Then Exit Sub
        If MfCollection(MfPage).Count() > 0 Then
            If nIndex = 0 Then
                PageInsert()
            Else
                DoAddPage(0)
            End If
        End If
        nPastePage = MfPage

        Dim nID As Long
        For Each mfT1 As MfMake In mfpSrc
            ' Objects without MfPrev start chains. Each chain is cloned in order, and each source
            ' object's ID is set to the page's item count after the add, which is used as the
            ' clone's index below.
            If mfT1.MfPrev Is Nothing Then
                Do While Not mfT1 Is Nothing
                    Dim mfT As New MfMake
                    mfT1.CopyObject(mfT, False, False)
                    Call AddMfItem(mfT)
                    mfT1.ID = MfCollection(MfPage).Count()
                    mfT1 = mfT1.MfNext
                Loop
            End If
        Next

        ' Relinks the clones through the IDs stored above. Source objects with ID 0 or less were
        ' not cloned and are skipped.
        With MfCollection(MfPage)
            For Each mfT2 As MfMake In mfpSrc
                nID = mfT2.ID
                If nID > 0 Then
                    If Not mfT2.MfPrev Is Nothing Then
                        .Item(nID).MfPrev = .Item(mfT2.MfPrev.ID)
                    End If
                    If Not mfT2.MfNext Is Nothing Then
                        .Item(nID).MfNext = .Item(mfT2.MfNext.ID)
                    End If
                    If Not mfT2.MfParent Is Nothing Then
                        .Item(nID).MfParent = .Item(mfT2.MfParent.ID)
                    End If

                    For Each mfT2Child As MfMake In mfT2.Children
                        .Item(nID).Children.Add(.Item(mfT2Child.ID))
                    Next mfT2Child
                End If
            Next mfT2

            .BackColor = mfpSrc.BackColor
            .BackColor2 = mfpSrc.BackColor2
            .Gradation = mfpSrc.Gradation
        End With
    End Sub

    Private Sub MenuAllPagePrintable_Click(sender As Object, e As EventArgs) Handles MenuAllPagePrintable.Click
        pubDialogTitle = "印刷設定"

        On Error Resume Next

        DoMenuAllPagePrintable()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Marks every page printable after the user confirms. Cancel leaves all flags as they were.
    ''' </summary>
    Private Sub DoMenuAllPagePrintable()
        If GMsgBox("すべてのページを印刷可能とします。" +
                   "<BR>印刷を除外するときは、除外するページを表示して「このページを印刷可能とする」のチェックを外してください。",
                   MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        For I As Integer = 0 To MfPageMax
            MfCollection(I).Printable = True
        Next I
    End Sub

    Private Sub MenuSetFontWidth_Click(sender As Object, e As EventArgs) Handles MenuSetFontWidth.Click
        If Not bSetFontWidth Then
            pubDialogTitle = GetMenuName(sender)
            If GMsgBox("ワイドモニターに全画面表示したときにフォントが横長になって隣の文字と接するようなときは、" +
                       "このメニューをチェックしてみてください。",
                       MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                bSetFontWidth = True
            End If
            EndMenu()
        Else
            bSetFontWidth = False
        End If
    End Sub

    ''' <summary>
    ''' The menu item is enabled first because PerformClick raises Click only for an enabled item.
    ''' </summary>
    Private Sub pnlCanvas_Click(sender As Object, e As EventArgs) Handles pnlCanvas.Click
        Me.MenuCanvasSize.Enabled = True
        Me.MenuCanvasSize.PerformClick()
    End Sub

    Private Sub pnlSize_Click(sender As Object, e As EventArgs) Handles pnlSize.Click
        Me.MenuSetSize.Enabled = True
        Me.MenuSetSize.PerformClick()
    End Sub

    Private Sub pnlPos_Click(sender As Object, e As EventArgs) Handles pnlPos.Click
        DoSetPos()
    End Sub
End Class
