' Shows page thumbnails in a scrollable grid inside picThumbnail and lets the user select, mark,
' reorder, copy and paste pages from it, plus one colour-dialog handler. ShowThumbnails lays out
' every page whose row falls in view; ShowThumbnail refreshes a single tile and ShowThumbnailPages
' repaints only the page-number badges. All three share one geometry: tile width 50 + 50 *
' nShowThumbnail, height scaled by the canvas aspect ratio, nColsThumbnail columns, and rows
' shifted by nThumbnailInnerTop. Mouse, wheel and drag handlers change MfPage, the marked-page
' list or the scroll position and then call these redraw routines again.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで必要です。"

#End Region

#Region "Imports and private"


    ''' <summary>
    ''' Selection frame around the current page's tile; picThumbnail_Paint draws it from its Bounds,
    ''' DrawColor and DrawWidth whenever it is visible.
    ''' </summary>
    Dim shpThumbnail As SHAPE
    ''' <summary>
    ''' Pool of tile controls indexed by visible slot, not by page; each Tag holds the zero-based
    ''' page index shown. The pool only grows, and surplus entries are hidden rather than removed.
    ''' </summary>
    Dim imgThumbnail() As PictureBox
    ''' <summary>
    ''' While set, ShowThumbnails and ShowThumbnailPages return at once without touching the tiles.
    ''' </summary>
    Dim bSkipShowThumbnail As Boolean
    ''' <summary>
    ''' Tiles per row; used as a divisor and modulus in every layout formula, so it must be greater
    ''' than zero.
    ''' </summary>
    Dim nColsThumbnail As Integer
    ''' <summary>
    ''' Vertical scroll offset in pixels, zero or negative, set to -nPos * (tile height + 2) by the
    ''' scroll handlers.
    ''' </summary>
    Dim nThumbnailInnerTop As Integer

#End Region

#Region "Thumbnail Display"

    Private Sub ShowThumbnail(ByVal nIndex As Integer)
        On Error Resume Next

        Dim tsThumbnail As System.Drawing.SolidBrush
        tsThumbnail = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(&H80C0FF))
        Dim tsThumbnailMarked As System.Drawing.SolidBrush
        tsThumbnailMarked = New System.Drawing.SolidBrush(System.Drawing.Color.Red)

        Dim GetPositions As String
        ' The marked-page list is searched below for ",n," with n the one-based page number, so
        ' each number must be comma-delimited on both sides.
        GetPositions = AnalyzePage(sGetPageList)

        Dim nPageTop As Integer
        Dim nPicHeight As Integer

        Dim nHeight As Integer
        nHeight = picThumbnail.ClientRectangle.Height
        Dim nWidth As Integer
        Dim nPitchY As Integer

        ' Example: nShowThumbnail = 2 and a 1000x500 canvas give width 150, height 75 and a row
        ' pitch of 77 with a 2-pixel gap.
        nWidth = (50 + 50 * nShowThumbnail)
        nPicHeight = CInt2(nWidth * CanvasHeight / CanvasWidth)
        nPitchY = nPicHeight + 2

        Dim I As Integer

        I = 0

        Dim nb As Integer
        For nb = 0 To MfPageMax
            ' Row top for page nb; with 2 columns, page index 5 sits in row 2, so its top is 1 +
            ' 154 + nThumbnailInnerTop.
            nPageTop = 1 + (nb \ nColsThumbnail) * nPitchY + nThumbnailInnerTop
            If nPageTop >= 0 AndAlso nPageTop < nHeight Then
                If nb = nIndex Then
                    ' Draws on a copy so bmpThumbnail keeps the clean picture without the badge.
                    Dim imgCurrent As New Bitmap(bmpThumbnail(nb))
                    Using gCurrent As Graphics = Graphics.FromImage(imgCurrent)
                        With gCurrent
                            Dim sPageNumber As String
                            Dim sPageSize As SizeF
                            sPageNumber = CStr(nb + 1)
                            sPageSize = .MeasureString(sPageNumber, picThumbnail.Font)
                            ' Marked pages get a red badge with white digits, the rest a light
                            ' badge with black digits, sized to the measured text plus one pixel.
                            If InStr(GetPositions, "," & sPageNumber & ",") > 0 Then
                                .FillRectangle(tsThumbnailMarked, New Rectangle(0, 0, CInt2(sPageSize.Width + 1), CInt2(sPageSize.Height + 1)))
                                .DrawString(sPageNumber, picThumbnail.Font, System.Drawing.Brushes.White, 1, 1)
                            Else
                                .FillRectangle(tsThumbnail, New Rectangle(0, 0, CInt2(sPageSize.Width + 1), CInt2(sPageSize.Height + 1)))
                                .DrawString(sPageNumber, picThumbnail.Font, System.Drawing.Brushes.Black, 1, 1)
                            End If
                        End With
                    End Using '自動で gCurrent はリソース解放される
                    imgThumbnailDim(I)
                    With imgThumbnail(I)
                        .Tag = nb
                        If Not .Image Is Nothing Then
                            ' Disposes the old bitmap before replacing it, since each assignment
                            ' creates a new one.
                            .Image.Dispose()
                        End If
                        .Image = imgCurrent
                        ' Left edge is column times width plus gap; for index 5 with 2 columns and
                        ' width 150 that is 1 + 152 = 153.
                        .SetBounds(1 + (nb Mod nColsThumbnail) * (nWidth + 2), nPageTop, nWidth, nPicHeight)
                        .Visible = True
                    End With
                End If
                ' Counts every in-view page, not just nIndex, so slot numbering stays aligned with
                ' ShowThumbnails.
                I += 1
            End If
        Next nb

        tsThumbnail.Dispose()
        tsThumbnailMarked.Dispose()

    End Sub

    ''' <summary>
    ''' SCROLLINFO buffer shared by the mouse-up and wheel handlers when reading and writing the
    ''' thumbnail panel's scroll position.
    ''' </summary>
    Private iTScroll As SCROLLINFO

    ''' <summary>
    ''' Rebuilds every in-view tile from bmpThumbnail, hides unused pool entries, then places the
    ''' selection frame on MfPage. Does nothing while skipping, while a file is opening, or when
    ''' thumbnails are off.
    ''' </summary>
    Private Sub ShowThumbnails()
        On Error Resume Next

        If bSkipShowThumbnail Then Return
        If bFileOpening Then Return
        If nShowThumbnail = 0 Then Return

        Dim tsThumbnail As System.Drawing.SolidBrush
        tsThumbnail = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(&H80C0FF))
        Dim tsThumbnailMarked As System.Drawing.SolidBrush
        tsThumbnailMarked = New System.Drawing.SolidBrush(System.Drawing.Color.Red)

        Dim GetPositions As String
        GetPositions = AnalyzePage(sGetPageList)

        Dim nPageTop As Integer
        Dim nPicHeight As Integer

        Dim nHeight As Integer
        nHeight = picThumbnail.ClientRectangle.Height
        Dim nWidth As Integer
        Dim nPitchY As Integer

        nWidth = 50 + 50 * nShowThumbnail
        nPicHeight = CInt2(nWidth * CanvasHeight / CanvasWidth)
        nPitchY = nPicHeight + 2

        Dim I As Integer

        I = 0

        Dim nb As Integer
        For nb = 0 To MfPageMax
            nPageTop = 1 + (nb \ nColsThumbnail) * nPitchY + nThumbnailInnerTop
            ' Pages whose row top falls outside the panel get no slot, so slot numbers start again
            ' from 0 at the first visible row after scrolling.
            If 0 <= nPageTop And nPageTop < nHeight Then
                Dim imgCurrent As New Bitmap(bmpThumbnail(nb))
                Using gCurrent As Graphics = Graphics.FromImage(imgCurrent)
                    With gCurrent
                        Dim sPageNumber As String
                        Dim sPageSize As SizeF
                        sPageNumber = CStr(nb + 1)
                        sPageSize = .MeasureString(sPageNumber, picThumbnail.Font)
                        If InStr(GetPositions, "," & sPageNumber & ",") > 0 Then
                            .FillRectangle(tsThumbnailMarked, New Rectangle(0, 0, CInt2(sPageSize.Width + 1), CInt2(sPageSize.Height + 1)))
                            .DrawString(sPageNumber, picThumbnail.Font, System.Drawing.Brushes.White, 1, 1)
                        Else
                            .FillRectangle(tsThumbnail, New Rectangle(0, 0, CInt2(sPageSize.Width + 1), CInt2(sPageSize.Height + 1)))
                            .DrawString(sPageNumber, picThumbnail.Font, System.Drawing.Brushes.Black, 1, 1)
                        End If
                    End With
                End Using '自動で gCurrent はリソース解放される
                imgThumbnailDim(I)
                With imgThumbnail(I)
                    .Tag = nb
                    If Not .Image Is Nothing Then
                        .Image.Dispose()
                    End If
                    .Image = imgCurrent
                    .SetBounds(1 + (nb Mod nColsThumbnail) * (nWidth + 2), nPageTop, nWidth, nPicHeight)
                    .Visible = True
                End With
                I += 1
            End If
        Next nb
        If I <= UBound(imgThumbnail) Then
            For nb = I To UBound(imgThumbnail)
                With imgThumbnail(nb)
                    If Not .Image Is Nothing Then
                        .Image.Dispose()
                    End If
                    .Image = Nothing
                    .Tag = Nothing
                    .Visible = False
                End With
            Next nb
        End If

        tsThumbnailMarked.Dispose()
        tsThumbnail.Dispose()

        ' Unlike the tile top, this has no +1, so the frame starts one pixel above its tile and
        ' its height is the full pitch.
        nPageTop = (MfPage \ nColsThumbnail) * nPitchY + nThumbnailInnerTop

        If 0 <= nPageTop And nPageTop < nHeight Then
            ' Frame is the tile plus the 2-pixel gap, so it encloses the tile border.
            shpThumbnail.Bounds = New Rectangle((MfPage Mod nColsThumbnail) * (nWidth + 2), nPageTop, nWidth + 2, nPitchY)
            shpThumbnail.Visible = True
            picThumbnail.Refresh()
        Else
            shpThumbnail.Visible = False
            picThumbnail.Refresh()
        End If

        If Not picThumbnail.Visible Then picThumbnail.Visible = True

    End Sub

    Public Sub ShowThumbnailPages()
        On Error Resume Next

        If bSkipShowThumbnail Then Return
        If bFileOpening Then Return
        If nShowThumbnail = 0 Then Return

        Dim tsThumbnail As System.Drawing.SolidBrush
        tsThumbnail = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(&H80C0FF))
        Dim tsThumbnailMarked As System.Drawing.SolidBrush
        tsThumbnailMarked = New System.Drawing.SolidBrush(System.Drawing.Color.Red)

        Dim GetPositions As String
        GetPositions = AnalyzePage(sGetPageList)

        Dim nPageTop As Integer
        Dim nPicHeight As Integer

        Dim nHeight As Integer
        nHeight = picThumbnail.ClientRectangle.Height
        Dim nWidth As Integer
        Dim nPitchY As Integer

        nWidth = 50 + 50 * nShowThumbnail
        nPicHeight = CInt2(nWidth * CanvasHeight / CanvasWidth)
        nPitchY = nPicHeight + 2

        Dim I As Integer

        I = 0

        Dim nb As Integer
        For nb = 0 To MfPageMax
            nPageTop = 1 + (nb \ nColsThumbnail) * nPitchY + nThumbnailInnerTop
            If 0 <= nPageTop And nPageTop < nHeight Then
                ' Draws straight onto the tile's current bitmap, so the old badge is painted over,
                ' not cleared; the badge's size and position are the same each time.
                Using gCurrent As Graphics = Graphics.FromImage(imgThumbnail(I).Image)
                    With gCurrent
                        Dim sPageNumber As String
                        Dim sPageSize As SizeF
                        sPageNumber = CStr(nb + 1)
                        sPageSize = .MeasureString(sPageNumber, picThumbnail.Font)
                        If InStr(GetPositions, "," & sPageNumber & ",") > 0 Then
                            .FillRectangle(tsThumbnailMarked, New Rectangle(0, 0, CInt2(sPageSize.Width + 1), CInt2(sPageSize.Height + 1)))
                            .DrawString(sPageNumber, picThumbnail.Font, System.Drawing.Brushes.White, 1, 1)
                        Else
                            .FillRectangle(tsThumbnail, New Rectangle(0, 0, CInt2(sPageSize.Width + 1), CInt2(sPageSize.Height + 1)))
                            .DrawString(sPageNumber, picThumbnail.Font, System.Drawing.Brushes.Black, 1, 1)
                        End If
                    End With
                End Using '自動で gCurrent はリソース解放される
                ' The image was changed in place, so the tile is refreshed to show it.
                imgThumbnail(I).Refresh()
                I += 1
            End If
        Next nb
        tsThumbnail.Dispose()
        tsThumbnailMarked.Dispose()

    End Sub

    ''' <summary>
    ''' Each menu handler sets pubDialogTitle before acting, presumably for messages raised during
    ''' the action, and calls EndMenu afterwards.
    ''' </summary>
    Private Sub MenuDeletePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDeletePage.Click, PMenuDeletePage.Click
        pubDialogTitle = "ページの削除"

        On Error Resume Next

        DoMenuDeletePage()

        EndMenu()
    End Sub

    ''' <summary>
    ''' Each DoPageMove routine returns early when the move would not change anything, so MovePage
    ''' is only called with a real source and target.
    ''' </summary>
    Private Sub DoPageMoveLast()
        If MfPage >= MfPageMax Then Return
        Call MovePage(MfPage, MfPageMax)
    End Sub

    Private Sub DoPageMoveTo(ByVal nPageIndex As Integer)
        ' Indices are zero-based, so valid targets run from 0 to MfPageMax inclusive.
        If nPageIndex < 0 Or nPageIndex > MfPageMax Then
            GMsgBox("移動先のページ番号が範囲外です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Return
        End If
        Call MovePage(MfPage, nPageIndex)
    End Sub

    Private Sub DoPageMoveNext()
        If MfPage >= MfPageMax Then Return
        Call MovePage(MfPage, MfPage + 1)
    End Sub

    Private Sub DoPageMovePrev()
        If MfPage <= 0 Then Return
        Call MovePage(MfPage, MfPage - 1)
    End Sub

    Private Sub DoPageMoveTop()
        If MfPage <= 0 Then Return
        Call MovePage(MfPage, 0)
    End Sub

    Private Sub MenuMovePage_Top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMovePage_Top.Click, PMenuMovePage_Top.Click
        pubDialogTitle = "ページを先頭に移動"

        On Error Resume Next

        DoPageMoveTop()

        EndMenu()
    End Sub

    Private Sub MenuMovePage_Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMovePage_Prev.Click
        pubDialogTitle = "ページを1つ前に移動"

        On Error Resume Next

        DoPageMovePrev()

        EndMenu()
    End Sub

    Private Sub MenuMovePage_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMovePage_Next.Click
        pubDialogTitle = "ページを1つ次に移動"

        On Error Resume Next

        DoPageMoveNext()

        EndMenu()
    End Sub

    Private Sub MenuMovePage_Last_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMovePage_Last.Click, PMenuMovePage_Last.Click
        pubDialogTitle = "ページを末尾に移動"

        On Error Resume Next

        DoPageMoveLast()

        EndMenu()
    End Sub

    Private Sub DoPageCopy()
        ' DoMultiPageCopy receives a one-based page number as text, so the current page index is
        ' increased by one.
        DoMultiPageCopy(CStr(MfPage + 1))
    End Sub

    Private Sub MenuCopyPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyPage.Click, PMenuCopyPage.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next

        DoPageCopy()

        EndMenu()
    End Sub

    Private Sub MenuPastePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPastePage.Click, PMenuPastePage.Click
        pubDialogTitle = GetMenuName(sender)

        On Error Resume Next

        DoMenuPaste(0, True)

        EndMenu()
    End Sub

    '------------------------------------------
    ' the maintenance of the thumbnail
    '------------------------------------------

    Private Sub imgThumbnailDim(ByVal nLastIndex As Integer)
        Dim Index As Integer
        Dim nLastIndexNow As Integer

        ' With no pool yet, every index from 0 to nLastIndex is created.
        If imgThumbnail Is Nothing Then
            nLastIndexNow = -1
        Else
            nLastIndexNow = UBound(imgThumbnail)
        End If

        With picThumbnail

            If nLastIndex > nLastIndexNow Then
                ReDim Preserve imgThumbnail(nLastIndex)
                For Index = nLastIndexNow + 1 To nLastIndex
                    imgThumbnail(Index) = New PictureBox
                    imgThumbnail(Index).AllowDrop = True
                    imgThumbnail(Index).Name = "imgThumbnail_" & CStr(Index)
                    .Controls.Add(imgThumbnail(Index))
                    AddHandler imgThumbnail(Index).MouseDown, AddressOf imgThumbnail_MouseDown
                    AddHandler imgThumbnail(Index).MouseMove, AddressOf imgThumbnail_MouseMove
                    AddHandler imgThumbnail(Index).MouseUp, AddressOf imgThumbnail_MouseUp
                    AddHandler imgThumbnail(Index).DragOver, AddressOf imgThumbnail_DragOver
                    AddHandler imgThumbnail(Index).DragDrop, AddressOf imgThumbnail_DragDrop
                    AddHandler imgThumbnail(Index).Paint, AddressOf imgThumbnail_Paint
                    imgThumbnail(Index).ContextMenuStrip = Me.PopupMenuThumbnail


                Next
            End If

        End With
    End Sub

    ''' <summary>
    ''' Set on a left press and cleared when a drag starts or the button is released, so each press
    ''' starts at most one drag.
    ''' </summary>
    Private bThumbDragOK As Boolean

    ''' <summary>
    ''' Renders the current page's thumbnail and, if ThumbnailRender returns 0, updates only that
    ''' tile; exceptions are ignored so thumbnail errors do not stop the caller.
    ''' </summary>
    Private Sub RenderThumbnail()

        If nShowThumbnail > 0 Then

            Try
                If ThumbnailRender(MfPage) = 0 Then
                    ShowThumbnail(MfPage)
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Handles a click on a tile: toggles the mark when the click is in the 16x16 badge corner,
    ''' makes the clicked page current, moves the frame, and arms a possible drag on a left press.
    ''' </summary>
    Private Sub imgThumbnail_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        picThumbnail.Focus()

        ' Without auto sync, the current page's thumbnail is rendered and the grid rebuilt before
        ' the click is handled, so the tile left behind is up to date.
        If Not bAutoSyncThumbnail Then
            ThumbnailRender(MfPage)
            ShowThumbnails()
        End If

        Dim nPageNow As Integer

        nPageNow = CInt2(CType(sender, Control).Tag)

        If e.X < 16 And e.Y < 16 Then

            ' Mark toggle: a page already in the list is removed, otherwise added; the modifier
            ' keys held go to PageListAdd.
            If InStr(AnalyzePage(sGetPageList), "," & CStr(nPageNow + 1) & ",") > 0 Then
                Call PageListDelete(nPageNow)
            Else
                Call PageListAdd(nPageNow, Control.ModifierKeys)
            End If

            Call ShowThumbnailPages()

        End If

        Dim bPageOK As Boolean

        If MfPage = nPageNow Then
            bPageOK = True
        Else
            ' bPageOK stays False only when the page changes, which triggers the undo reset and
            ' redraw below.
            MfPage = nPageNow
        End If


        Dim nPageTopLast As Integer

        Dim nPicHeight As Integer
        nPicHeight = CInt2((50 + 50 * nShowThumbnail) * CanvasHeight / CanvasWidth)
        nPageTopLast = (MfPage \ nColsThumbnail) * (nPicHeight + 2) + nThumbnailInnerTop

        If 0 <= nPageTopLast And nPageTopLast < picThumbnail.ClientRectangle.Height Then
            Dim rCurrent As Rectangle
            rCurrent = CType(sender, Control).Bounds
            ' Tile bounds grown by one pixel on each side become the frame.
            rCurrent.Inflate(1, 1)
            shpThumbnail.Bounds = rCurrent
            shpThumbnail.Visible = True
        Else
            shpThumbnail.Visible = False
        End If
        picThumbnail.Refresh()

        If Not bPageOK Then
            ' The undo buffer is cleared when the current page changes, before the new page is
            ' redrawn.
            Call ClearUndoBuffer(False)

            Call Redraw(False)

        End If

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            sThumbDragX = e.X
            sThumbDragY = e.Y

            ' Press time and position let MouseMove tell a drag from a slow click.
            nThumbTime = GetTickCount

            bThumbDragOK = True

        End If

    End Sub

    ''' <summary>
    ''' Allows a move only when the drag's text contains the tile prefix, which only tile drags set.
    ''' A text format without the prefix ends the scan and leaves the effect unchanged.
    ''' </summary>
    Private Sub imgThumbnail_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim sFormats() As String
        sFormats = e.Data.GetFormats(True)

        For I As Integer = 0 To UBound(sFormats)
            If sFormats(I) = DataFormats.Text Then
                If InStr(e.Data.GetData(DataFormats.Text).ToString, "imgThumbnail_") > 0 Then
                    e.Effect = DragDropEffects.Move
                    Exit Sub
                Else
                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Moves the dragged page to the page of the tile it is dropped on. Same-page drops and
    ''' out-of-range sources are ignored, and any exception is swallowed.
    ''' </summary>
    Private Sub imgThumbnail_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            Dim sNow As String
            sNow = e.Data.GetData(DataFormats.Text).ToString
            Debug.Print(sNow)
            If InStr(sNow, "imgThumbnail_") = 0 Then Exit Sub

            Dim nPageBefore As Integer
            ' The prefix is 13 characters, so text from position 14 is the page index;
            ' "imgThumbnail_4" gives 4.
            nPageBefore = CInt2(Mid(sNow, 14))

            Dim nPageAfter As Integer
            nPageAfter = CInt2(CType(sender, Control).Tag)

            If nPageBefore < 0 Or nPageBefore > MfPageMax Then Exit Sub
            If nPageBefore = nPageAfter Then
                Exit Sub
            End If

            Call MovePage(nPageBefore, nPageAfter)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilding the grid on focus loss refreshes the tiles, so the red border that
    ''' imgThumbnail_Paint draws only while picThumbnail has focus goes away.
    ''' </summary>
    Private Sub picThumbnail_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles picThumbnail.LostFocus
        If Not Me.imgThumbnail Is Nothing Then
            ShowThumbnails()
        End If
    End Sub

    Private sThumbDragX As Single
    Private sThumbDragY As Single
    Private nThumbTime As Integer

    ''' <summary>
    ''' A drag starts only after more than 200 ms since the press and more than 5 pixels of combined
    ''' X and Y movement, so quick or small clicks only select.
    ''' </summary>
    Private Sub imgThumbnail_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bThumbDragOK Then
            If GetTickCount - nThumbTime > 200 Then
                If Math.Abs(e.X - sThumbDragX) + Math.Abs(e.Y - sThumbDragY) > 5 Then
                    bThumbDragOK = False

                    Dim data As DataObject
                    data = New DataObject
                    ' The payload is the prefix plus the dragged tile's page index, which DragDrop
                    ' and DragOver parse.
                    data.SetData(DataFormats.Text, "imgThumbnail_" & CStr(CType(sender, Control).Tag))
                    CType(sender, Control).DoDragDrop(data, DragDropEffects.Move)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A mostly vertical release scrolls the grid. Moving down more than 20 px scrolls up one row,
    ''' more than 100 px two rows, and upward movement the reverse, all only within 20 px
    ''' horizontally. Example: releasing 50 px below the press gives -1.
    ''' </summary>
    Private Sub imgThumbnail_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        bThumbDragOK = False

        Try
            If Math.Abs(e.X - sThumbDragX) < 20 Then
                Dim nDragY As Single
                nDragY = e.Y - sThumbDragY
                Dim nScroll As Integer
                If nDragY > 100 Then
                    nScroll = -2
                ElseIf nDragY > 20 Then
                    nScroll = -1
                ElseIf nDragY < -100 Then
                    nScroll = 2
                ElseIf nDragY < -20 Then
                    nScroll = 1
                End If
                ' Releases within 20 px vertically leave nScroll at 0 and do not scroll.
                If nScroll = 0 Then
                    Exit Sub
                End If

                With iTScroll
                    .cbSize = Len(iTScroll)
                    .fMask = 28
                    GetScrollInfo(picThumbnailHwnd, 1, iTScroll)
                    .nPos += nScroll
                    ' Position is kept at zero or above before being written.
                    If .nPos < 0 Then .nPos = 0
                    SetScrollInfo(picThumbnailHwnd, 1, iTScroll, 1)
                    ' Reads the position back so nThumbnailInnerTop follows the value the scroll
                    ' bar actually kept.
                    GetScrollInfo(picThumbnailHwnd, 1, iTScroll)


                    ' Converts rows to pixels; with position 3 and 75-pixel tiles the offset is
                    ' -231, so row 3's top becomes 1 + 231 - 231 = 1.
                    Me.nThumbnailInnerTop = (-.nPos) * (imgThumbnail(0).Height + 2)

                    ShowThumbnails()

                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds a red border to the current page's tile, but only while the frame is shown and the
    ''' panel has focus.
    ''' </summary>
    Private Sub imgThumbnail_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not shpThumbnail.Visible Then Exit Sub
        If Not Me.picThumbnail.Focused Then Exit Sub

        If CInt2(CType(sender, Control).Tag) <> MfPage Then Exit Sub
        Dim rect1 As Rectangle
        rect1 = CType(sender, Control).ClientRectangle
        ' Width and height shrink by one so the right and bottom edges, which DrawRectangle draws
        ' one pixel past the given size, stay inside the tile.
        rect1.Width -= 1
        rect1.Height -= 1
        e.Graphics.DrawRectangle(System.Drawing.Pens.Red, rect1)

    End Sub

    Private Sub picThumbnail_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picThumbnail.MouseDown

        If picColor.Visible Then
            picColor.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Each wheel notch moves one row, down for a negative delta and up otherwise, not below
    ''' position 0. The grid is rebuilt only if the read-back position changed, so rolling past
    ''' either end does nothing.
    ''' </summary>
    Private Sub picThumbnail_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picThumbnail.MouseWheel
        If bFileOpening Then Exit Sub

        On Error Resume Next

        Dim nScroll As Integer
        With iTScroll
            .cbSize = Len(iTScroll)
            .fMask = 28
            GetScrollInfo(picThumbnailHwnd, 1, iTScroll)
            nScroll = .nPos
            If e.Delta < 0 Then
                .nPos = nScroll + 1
            Else
                .nPos = nScroll - 1
            End If
            If .nPos < 0 Then .nPos = 0
            SetScrollInfo(picThumbnailHwnd, 1, iTScroll, 1)
            GetScrollInfo(picThumbnailHwnd, 1, iTScroll)
            If nScroll <> .nPos Then
                Me.nThumbnailInnerTop = (-.nPos) * (imgThumbnail(0).Height + 2)

                ShowThumbnails()
            End If
        End With

    End Sub

    Private Sub picThumbnail_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picThumbnail.Paint
        ' The panel is cleared every paint, so without the frame it shows only the background
        ' behind the tiles.
        e.Graphics.Clear(picThumbnail.BackColor)
        If Not shpThumbnail.Visible Then Exit Sub

        Dim rect1 As Rectangle
        rect1 = shpThumbnail.Bounds
        rect1.Width -= 1
        rect1.Height -= 1
        Using p As New Pen(shpThumbnail.DrawColor, shpThumbnail.DrawWidth)
            e.Graphics.DrawRectangle(p, rect1)
        End Using

    End Sub

    ''' <summary>
    ''' Finds the smallest whole-row scroll that brings page nIndex's row fully into view. Example:
    ''' pitch 77, panel height 200, two columns, index 6 in row 3: nTop goes from 0 to -154 so row 3
    ''' ends at 154, and SetTScrollPos receives 2.
    ''' </summary>
    Private Sub ThumbnailFocus(ByVal nIndex As Integer)

        Dim nPicHeight As Integer
        ' Here nPicHeight already includes the 2-pixel gap, so it is the row pitch, not the tile
        ' height.
        nPicHeight = CInt2((50 + 50 * nShowThumbnail) * CanvasHeight / CanvasWidth) + 2

        Dim nHeight As Integer
        nHeight = picThumbnail.ClientSize.Height

        Dim nTop As Integer
        nTop = nThumbnailInnerTop
        ' First loop scrolls down while the row's bottom is below the panel; the second scrolls up
        ' while its top is above it.
        Do While nPicHeight * (nIndex \ nColsThumbnail + 1) + nTop > nHeight
            nTop -= nPicHeight
        Loop
        Do While nPicHeight * (nIndex \ nColsThumbnail) + nTop < 0
            nTop += nPicHeight
        Loop
        SetTScrollPos(-CInt2(nTop / nPicHeight))

    End Sub

    ''' <summary>
    ''' Opens the user colour dialog next to the colour panel with the 16 custom colours and their
    ''' tooltips copied in. On OK the colours are copied back and saved, and the dialog's colour
    ''' becomes the last used colour and is applied.
    ''' </summary>
    Private Sub btnColorUser_Create_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColorUser_Create.Click
        With frmUserColor
            LoadCustColors()
            Dim I As Integer
            For I = 0 To 15
                .btnColorUser(I).BackColor = Me.btnColorUser(I).BackColor
                .ToolTipColor.SetToolTip(.btnColorUser(I), ColorTipText(Me.btnColorUser(I).BackColor))
            Next
            ' LastUsedColor is kept as an OLE colour value, so it is converted both ways here.
            .Color = System.Drawing.ColorTranslator.FromOle(LastUsedColor)
            .StartPosition = System.Windows.Forms.FormStartPosition.Manual
            .Location = Me.PointToScreen(picColor.Location)
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                For I = 0 To 15
                    Me.btnColorUser(I).BackColor = .btnColorUser(I).BackColor
                    Me.ToolTipColor.SetToolTip(Me.btnColorUser(I), ColorTipText(Me.btnColorUser(I).BackColor))
                Next
                SaveCustColors()

                LastUsedColor = System.Drawing.ColorTranslator.ToOle(.Color)

                Call LetColor(LastUsedColor)

            End If
        End With
    End Sub

#End Region

End Class
