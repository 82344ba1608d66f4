' Shows every page of the document as a grid of thumbnails and lets the user reorder, cut, copy,
' paste, insert and delete pages before the changes are applied to the document. DrawPages renders
' one bitmap per page into picPage. FillPages assigns grid slots to the thumbnails from the scroll
' position, and Panel1_Paint draws them. Edits rearrange only the picPage bitmaps and Tag strings.
' AfterHideWindow later reads those tags to rebuild MfCollection, so each tag must keep naming the
' page's index as it was when the thumbnails were built, or be "copy N" or empty.
Option Explicit On

Imports System.ComponentModel

Public Class frmPageView
    ''' <summary>
    ''' Number of thumbnail columns. Every layout, hit-test and scroll calculation divides by it, so
    ''' it must be set (for example by DialogSetting) before DrawPages runs.
    ''' </summary>
    Public nDiv As Integer
    ''' <summary>
    ''' Set to True by AfterHideWindow only when the user confirms that the rearranged pages should
    ''' replace the document's pages.
    ''' </summary>
    Public PageChanged As Boolean
    ''' <summary>
    ''' Clipboard for this form: a cloned thumbnail plus the source page's original index, without
    ''' any "copy" prefix. MenuPastePaste is enabled only while tagCopy is non-empty.
    ''' </summary>
    Dim bmpCopy As Bitmap
    Dim tagCopy As String
    Private iVScroll As SCROLLINFO
    ''' <summary>
    ''' Highest valid picPage index. It is -1 after the last page is deleted, and FillPages and
    ''' Panel1_Paint check for that before doing anything.
    ''' </summary>
    Dim PageMaxIndex As Integer
    ''' <summary>
    ''' Index of the first thumbnail in the top visible row. It is always the scroll row times nDiv.
    ''' </summary>
    Dim PageTopIndex As Integer
    ''' <summary>
    ''' Selected thumbnail, drawn with a red frame. On close it becomes the document's current page.
    ''' </summary>
    Dim PageIndex As Integer
    Private picPage() As structPageView
    ''' <summary>
    ''' True while DrawPages is building thumbnails. The build loop stops early if this is found
    ''' False after DoEvents.
    ''' </summary>
    Private PageDrawing As Boolean
    Dim bShowPageNumber As Boolean
    Private MouseButton As MouseButtons
    Dim DragOK As Boolean
    ''' <summary>
    ''' Number of whole thumbnail rows that fit in the client height. SetVScrollMaxPage uses it to
    ''' size the scroll range.
    ''' </summary>
    Dim nScrollRows As Integer

    ''' <summary>
    ''' One thumbnail slot. Only bmp and Tag travel with a page when pages are moved. Visible, Left
    ''' and Top belong to the grid slot and are recomputed by FillPages.
    ''' </summary>
    Private Structure structPageView
        Dim bmp As Bitmap
        Dim Tag As String
        Dim Visible As Boolean
        Dim Left As Integer
        Dim Top As Integer

        Public Sub Move(X As Integer, Y As Integer)
            Left = X
            Top = Y
        End Sub
    End Structure


    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    Private Declare Function SaveDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Private Declare Function RestoreDC Lib "gdi32" (ByVal hdc As Integer, ByVal n As Integer) As Integer

    Private Const BDR_SUNKENOUTER = &H2
    Private Const BDR_SUNKENINNER = &H8
    ''' <summary>
    ''' EDGE_SUNKEN and BF_RECT are combined from the Win32 border flags to draw a sunken frame on
    ''' all four sides.
    ''' </summary>
    Private Const EDGE_SUNKEN As Integer = (BDR_SUNKENOUTER + BDR_SUNKENINNER)
    Private Const BF_LEFT As Integer = &H1
    Private Const BF_TOP As Integer = &H2
    Private Const BF_RIGHT As Integer = &H4
    Private Const BF_BOTTOM As Integer = &H8
    Private Const BF_RECT As Integer = BF_LEFT + BF_TOP + BF_RIGHT + BF_BOTTOM
    ''' <summary>
    ''' rc is passed ByRef as a single Integer so that a four-element Integer array, starting at its
    ''' first element, is marshalled as a RECT of left, top, right, bottom.
    ''' </summary>
    Private Declare Function DrawEdge Lib "user32" (ByVal hdc As Integer, ByRef rc As Integer, ByVal uEdge As Integer, ByVal bdr As Integer) As Integer

    ''' <summary>
    ''' Releases the thumbnail bitmaps. The Tag strings stay in picPage, so AfterHideWindow can
    ''' still read the new page order after the form closes.
    ''' </summary>
    Private Sub frmPageView_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not picPage Is Nothing Then
            For i As Integer = 0 To PageMaxIndex
                picPage(i).bmp.Dispose()
                picPage(i).bmp = Nothing
            Next
        End If
    End Sub

    Private Sub frmPageView_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim hWnd As Integer = Panel1.Handle.ToInt32
        ' Setting WS_VSCROLL gives the panel a native
        ' vertical bar, which is driven through SCROLLINFO.
        Dim exStyle As Integer = GetWindowLongA(hWnd, GWL_STYLE)

        SetWindowLongA(hWnd, GWL_STYLE, exStyle Or WS_VSCROLL)
    End Sub

    ''' <summary>
    ''' Builds a thumbnail for every page from 0 to MfPageMax and resets scrolling and selection to
    ''' the first page. The global render scaling is changed temporarily. The label EndSub restores
    ''' it on both the normal path and the error path.
    ''' </summary>
    Sub DrawPages()
        Dim MfPage As MfMake
        Dim dc As Integer
        Dim W0 As Single, H0 As Single
        Dim ShowText As String
        Dim pIndex As Integer

        On Error GoTo EndSub
        PageDrawing = True
        pubCopying = True

        ' Cell width is the client width minus the system scrollbar width, divided by the column
        ' count. For example, (1000 - 17) / 6 gives 163. The cell height keeps the canvas aspect
        ' ratio.
        W0 = CInt2(Int((ClientSize.Width - GetSystemMetrics(SM_CXVSCROLL)) / nDiv))
        H0 = W0 * CanvasHeight / CanvasWidth

        ' This is the number of whole rows that fit on screen. For example, a height of 700 and
        ' cells 230 high give 3 rows.
        nScrollRows = CInt2(Int(ClientSize.Height / H0))

        pubRenderMetafile = False
        ' The page is scaled so the canvas width fills the bitmap, which is 4 pixels narrower than
        ' the cell. That leaves room for the 2-pixel sunken border Panel1_Paint draws on each
        ' side.
        pubRenderScaling = (W0 - 4) / CanvasWidth
        ReDim picPage(MfPageMax)
        For pIndex = 0 To MfPageMax
            With picPage(pIndex)
                .bmp = New Bitmap(CInt2(W0 - 4), CInt2(H0 - 4))
                Dim GrThumb As Graphics = Graphics.FromImage(.bmp)
                Using GrThumb
                    Dim bmpdc As IntPtr = GrThumb.GetHdc
                    dc = bmpdc.ToInt32
                    Call BackgroundPaint(dc, MfCollection(pIndex), 0, 0, CInt2(W0), CInt2(H0))
                    ' The DC state is saved before the page objects render and popped again by
                    ' RestoreDC(-1). Any selections or mode changes they make are undone before
                    ' the handle goes back to GDI+.
                    Call SaveDC(dc)
                    For Each MfPage In MfCollection(pIndex)
                        If MfPage.NoParent Then
                            If MfPage.FundType = "pagearea" Then
                                Call DrawPageImageBm(dc, MfPage, 0, 0)
                            Else
                                Call MfPage.Render(dc, Nothing, Nothing, 0, False)
                            End If
                        End If
                    Next
                    ' ReleaseHdc must come before the page number below is drawn through GrThumb,
                    ' because GDI+ drawing is not allowed while the HDC is held.
                    Call RestoreDC(dc, -1)
                    GrThumb.ReleaseHdc(bmpdc)

                    ' The page number overlay is baked into the bitmap. Toggling bShowPageNumber
                    ' therefore only takes effect on the next DrawPages.
                    If bShowPageNumber Then
                        ShowText = pIndex + 1
                        Dim sz As Drawing.SizeF = GrThumb.MeasureString(ShowText, Panel1.Font)
                        Using br As New SolidBrush(ColorTranslator.FromOle(&H80C0FF))
                            GrThumb.FillRectangle(br,
                                            New Rectangle(0, 0, CInt2(sz.Width + 1), CInt2(sz.Height + 1)))
                        End Using
                        GrThumb.DrawString(ShowText, Panel1.Font, Brushes.Black, 1, 1)
                    End If

                End Using
                PageMaxIndex = pIndex
                ' The Tag holds the page's original index as a string. Moves, cuts and pastes
                ' carry it along, and AfterHideWindow uses it to pick which original page ends up
                ' in each slot.
                .Tag = pIndex
                ' DoEvents lets the window repaint during a long build. If PageDrawing is cleared
                ' meanwhile, the loop stops and PageMaxIndex is left at the last page that was
                ' built.
                Application.DoEvents()

                If Not PageDrawing Then
                    Exit For
                End If
            End With
        Next

        ' The scroll range depends on PageMaxIndex and nScrollRows, so it can only be set after
        ' the loop.
        Call SetVScrollMaxPage()
        Call SetVScrollPos(0)
        PageTopIndex = 0
        PageIndex = 0
        Call FillPages()
        bmpCopy = Nothing
        tagCopy = Nothing

' This is reached both after normal completion and from On Error, so the scaling and flags are
' always restored.
EndSub:
        pubRenderScaling = ZoomCanvas
        PageDrawing = False
        pubCopying = False
    End Sub

    ''' <summary>
    ''' fMask 12 is SIF_POS plus SIF_DISABLENOSCROLL. Only the position is sent, and the bar stays
    ''' visible but disabled when there is nothing to scroll.
    ''' </summary>
    Private Sub SetVScrollPos(ByVal nPos As Integer)

        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 12
            .nPos = nPos
        End With
        Call SetScrollInfo(Panel1.Handle.ToInt32, SB_VERT, iVScroll, 1)
    End Sub

    ''' <summary>
    ''' fMask 9 is SIF_RANGE plus SIF_DISABLENOSCROLL. nMin is always forced to 0 whatever is passed
    ''' in. The range is counted in thumbnail rows, not pixels.
    ''' </summary>
    Private Sub SetVScrollRange(ByVal nMin As Integer, ByVal nMax As Integer)

        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 9
            .nMin = 0
            .nMax = nMax
        End With
        Call SetScrollInfo(Panel1.Handle.ToInt32, SB_VERT, iVScroll, 1)
    End Sub

    ''' <summary>
    ''' Lays out the visible grid starting at PageTopIndex and hides every other slot, then
    ''' repaints. It changes only slot positions and visibility, never bitmaps or tags.
    ''' </summary>
    Private Sub FillPages()
        Dim cx As Integer, cy As Integer
        Dim Rc() As Integer
        Dim w As Integer, h As Integer, ww As Integer
        Dim X As Integer, Y As Integer
        Dim i As Integer
        Dim nMax As Integer

        If PageMaxIndex < 0 Then
            Exit Sub
        End If
        If PageTopIndex > PageMaxIndex Then
            Exit Sub
        End If

        ReDim Rc(3)

        cx = ClientSize.Width - GetSystemMetrics(SM_CXVSCROLL)
        cy = ClientSize.Height

        w = CInt2(Int(cx / nDiv))
        h = CInt2(w * CanvasHeight / CanvasWidth)

        ' Rows to fill. Because the loop runs until Y exceeds this, one extra row is also placed,
        ' which covers a partly visible bottom row.
        ww = CInt2(cy / h)

        ' Slots above the top row are hidden so Panel1_Paint skips them.
        If PageTopIndex > 0 Then
            For i = 0 To PageTopIndex - 1
                picPage(i).Visible = False
            Next
        End If

        ' 表示ページを設定
        i = PageTopIndex
        ' The loop walks slot indices row by row, wrapping X at nDiv. Indices past PageMaxIndex
        ' but still inside the array are hidden so that empty cells are not drawn.
        nMax = picPage.Count
        Do
            If i <= PageMaxIndex Then
                picPage(i).Move(X * w, Y * h)
                picPage(i).Visible = True
            Else
                If i < nMax Then
                    picPage(i).Visible = False
                End If
            End If
            X += 1
            If X = nDiv Then
                X = 0
                Y += 1
            End If
            i += 1
        Loop Until Y > ww
        ' Slots below the laid-out area are hidden. Without this, thumbnails that were visible
        ' before a scroll would keep their old positions.
        Do While i <= PageMaxIndex
            picPage(i).Visible = False
            i += 1
        Loop

        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Draws every visible slot: a sunken edge around the full cell, the bitmap inset by 2 pixels,
    ''' and a red rectangle inside the border of the selected page.
    ''' </summary>
    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint
        Dim g As Graphics
        Dim Index As Integer
        Dim Rc(3) As Integer
        Dim ww As Integer, hh As Integer

        If picPage Is Nothing OrElse PageMaxIndex < 0 Then
            Exit Sub
        End If

        g = e.Graphics
        ' Cell size is taken from the first bitmap plus the 4-pixel border. This relies on all
        ' thumbnails sharing one size.
        ww = picPage(0).bmp.Width + 4
        hh = picPage(0).bmp.Height + 4
        With g
            For Index = 0 To PageMaxIndex
                With picPage(Index)
                    If .Visible Then
                        Rc(0) = .Left
                        Rc(1) = .Top
                        Rc(2) = Rc(0) + ww
                        Rc(3) = Rc(1) + hh
                        ' The HDC is taken for the native DrawEdge call and released right away,
                        ' because the following DrawImage needs the Graphics object unlocked.
                        DrawEdge(g.GetHdc.ToInt32, Rc(0), EDGE_SUNKEN, BF_RECT)
                        g.ReleaseHdc()
                        g.DrawImage(.bmp, .Left + 2, .Top + 2)
                        If Index = PageIndex Then
                            Dim r As Rectangle = New Rectangle(Rc(0), Rc(1), Rc(2) - Rc(0), Rc(3) - Rc(1))
                            r.Inflate(-2, -2)
                            g.DrawRectangle(Pens.Red, r)
                        End If
                    End If
                End With
            Next
        End With
    End Sub


    Private Sub frmPageView_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Panel1.SetBounds(0, 0, ClientSize.Width, ClientSize.Height)
    End Sub

    ''' <summary>
    ''' Applies a scrollbar action to the saved SCROLLINFO, lets Windows clamp it, then converts the
    ''' resulting row into PageTopIndex and relays out the grid.
    ''' </summary>
    Private Sub Panel1_Scroll(sender As Object, e As ScrollEventArgs) Handles Panel1.Scroll
        Dim hwnd As IntPtr
        Dim Handle As Integer
        Dim Scroll As Integer


        hwnd = Panel1.Handle
        Handle = hwnd.ToInt32
        With iVScroll
            .cbSize = Len(iVScroll)
            ' fMask 28 is SIF_POS, SIF_DISABLENOSCROLL and SIF_TRACKPOS. The track position is
            ' needed for thumb dragging. The range fields are left as SetVScrollRange last stored
            ' them in iVScroll.
            .fMask = 28
        End With
        ' 垂直スクロールバーの情報を取得
        Call GetScrollInfo(Handle, SB_VERT, iVScroll)

        With iVScroll

            ' スクロール位置 (nPos) の再計算
            Select Case e.Type
                Case ScrollEventType.First
                    ' Thumb が Scroll embar の左または上端に達した時
                    .nPos = .nMin
                Case ScrollEventType.Last
                    ' Thumb が Scroll embar の右または下端に達した時
                    .nPos = .nMax
                Case ScrollEventType.SmallDecrement
                    ' Thumb が Scroll embar の左上のボタンを一回クリックした時
                    .nPos -= 1

                Case ScrollEventType.SmallIncrement
                    ' Thumb が Scroll embar の右下のボタンを一回クリックした時
                    .nPos += 1
                Case ScrollEventType.LargeDecrement
                    ' Thumb が Scroll embar 左上に移動時
                    Scroll = CInt2(Int(.nPage / 4) - 1)
                    If Scroll < 1 Then
                        Scroll = 1
                    End If
                    .nPos -= Scroll
                Case ScrollEventType.LargeIncrement
                    ' Thumb が Scroll embar 右下に移動時
                    Scroll = CInt2(Int(.nPage / 4) - 1)
                    If Scroll < 1 Then
                        Scroll = 1
                    End If
                    .nPos += Scroll
                Case ScrollEventType.ThumbPosition, ScrollEventType.ThumbTrack
                    ' Thumb が Scroll embar 上で左側に移動時
                    .nPos = .nTrackPos
            End Select

            ' スクロール位置(.nPos) の変更
            Call SetScrollInfo(Handle, SB_VERT, iVScroll, 1)

            ' 垂直スクロールバーのスクロール値の再取得
            Call GetScrollInfo(Handle, SB_VERT, iVScroll)

            ' The position is read back after SetScrollInfo, so it has been clamped to the range.
            ' For example, row 3 with 6 columns puts page index 18 at the top.
            PageTopIndex = (.nPos * nDiv)
            Call FillPages()
        End With
    End Sub

    ''' <summary>
    ''' Asks for the column count and the window width and height as fractions of the monitor,
    ''' stores them in the registry, and resizes the form. It returns False without saving if the
    ''' input is empty or has more than three fields.
    ''' </summary>
    Public Function DialogSetting() As Boolean
        Dim Section As String = "Setting"
        Dim variable As String
        Dim Div As Integer
        Dim Wdt As Single
        Dim Hgt As Single
        Dim r() As String
        Dim message As String
        Dim DefVal As String
        Dim ret As String
        Dim MnW() As Integer
        Dim wd0 As Integer
        Dim hg0 As Integer

        Div = CInt2(GetSetting("メタファイル コンポーザ", Section, "PageDlgDiv", 6))
        Wdt = GetSetting("メタファイル コンポーザ", Section, "PageDlgWidth", 0.8)
        Hgt = GetSetting("メタファイル コンポーザ", Section, "PageDlgHeight", 0.8)
        variable = Div & "," & Wdt & "," & Hgt

        message = "一覧表示ダイアログの横の分割数(4～10)、<BR>" &
                    "横幅(画面に対する比 0.2～1.0)、<BR>" &
                    "高さ(画面に対する比 0.2～1.0)<BR>" &
                    "をカンマで区切って入力してください。"
        DefVal = ""
        ret = GInputBox(Nothing, message, "ダイアログの設定", variable, DefVal, "", False)
        ret = Narrow(ret)
        If Len(ret) = 0 Then
            DialogSetting = False
            Exit Function
        End If
        r = Split(ret, ",")
        ' Each field that is out of range or not numeric silently keeps its saved value. With two
        ' fields the width also becomes the height; for example, "8,0.5" gives 8 columns and 0.5
        ' for both.
        Select Case UBound(r)
            Case 0
                If 4 <= Val(r(0)) And Val(r(0)) <= 10 Then
                    Div = CInt2(Val(r(0)))
                End If
            Case 1
                If 4 <= Val(r(0)) And Val(r(0)) <= 10 Then
                    Div = CInt2(Val(r(0)))
                End If
                If 0.2 <= Val(r(1)) And Val(r(1)) <= 1.0 Then
                    Wdt = Val(r(1))
                    Hgt = Wdt
                End If
            Case 2
                If 4 <= Val(r(0)) And Val(r(0)) <= 10 Then
                    Div = CInt2(Val(r(0)))
                End If
                If 0.2 <= Val(r(1)) And Val(r(1)) <= 1.0 Then
                    Wdt = Val(r(1))
                End If
                If 0.2 <= Val(r(2)) And Val(r(2)) <= 1.0 Then
                    Hgt = Val(r(2))
                End If
            Case Else
                DialogSetting = False
                Exit Function
        End Select
        Call SaveSetting("メタファイル コンポーザ", Section, "PageDlgDiv", Div)
        Call SaveSetting("メタファイル コンポーザ", Section, "PageDlgWidth", Wdt)
        Call SaveSetting("メタファイル コンポーザ", Section, "PageDlgHeight", Hgt)

        ReDim MnW(3)
        ' MnW receives the monitor rectangle as left, top, right, bottom. For example, a width
        ' ratio of 0.8 on a 1920-pixel monitor makes the form 1536 pixels wide.
        Call GetMonitorSize(0, MnW)
        wd0 = CInt2(Wdt * (MnW(2) - MnW(0)))
        hg0 = CInt2(Hgt * (MnW(3) - MnW(1)))
        Me.Width = wd0
        Me.Height = hg0

        nDiv = Div

        DialogSetting = True
    End Function

    ''' <summary>
    ''' Selects the thumbnail under the cursor. A right click opens the context menu and disarms
    ''' dragging. A left press arms a drag for MouseMove.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        Dim Index As Integer

        Index = GetIndexFromPoint()
        ' The hit index has no lower or column bound, only an upper one. Clicks past the last page
        ' therefore do nothing.
        If Index > PageMaxIndex Then
            Exit Sub
        End If

        If Index <> PageIndex Then
            PageIndex = Index
            Panel1.Refresh()
        End If

        If e.Button = MouseButtons.Right Then
            DragOK = False
            MenuPageView.Show(Panel1, e.Location)
            Exit Sub
        End If

        DragOK = True
    End Sub

    ''' <summary>
    ''' Starts a move-drag once per armed press. The payload is plain text carrying the selected
    ''' index, and DragDrop parses it back.
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove

        MouseButton = e.Button
        If e.Button = MouseButtons.Left Then
            If DragOK Then
                Dim drgOBJ As New DataObject
                drgOBJ.SetData(DataFormats.Text, "imgPage_" & PageIndex)
                Panel1.DoDragDrop(drgOBJ, DragDropEffects.Move)
                DragOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts only text payloads containing the "imgPage_" marker. Any other data leaves the
    ''' effect at None, so the drop is refused.
    ''' </summary>
    Private Sub Panel1_DragOver(sender As Object, e As DragEventArgs) Handles Panel1.DragOver
        Dim obj As String()
        Dim i As Integer

        obj = e.Data.GetFormats(True)
        For i = 0 To UBound(obj)
            If obj(i) = DataFormats.Text Then
                If InStr(e.Data.GetData(DataFormats.Text).ToString, "imgPage_") > 0 Then
                    e.Effect = DragDropEffects.Move
                    Exit Sub
                End If
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts the current screen mouse position, not event coordinates, into a slot index using
    ''' the same cell size as FillPages.
    ''' </summary>
    Private Function GetIndexFromPoint() As Integer
        Dim w As Integer, h As Integer
        Dim P As Point
        Dim Index As Integer

        w = CInt2(Int((ClientSize.Width - GetSystemMetrics(SM_CXVSCROLL)) / nDiv))
        h = CInt2(w * CanvasHeight / CanvasWidth)
        P = Panel1.PointToClient(Control.MousePosition)
        ' For example, with 6 columns, cells 163 by 230, PageTopIndex 12 and a point at (400,
        ' 300), the index is 12 + 2 + 6 * 1 = 20.
        Index = PageTopIndex + P.X \ w + nDiv * (P.Y \ h)
        Return Index
    End Function

    ''' <summary>
    ''' Moves the dragged page to the drop slot by swapping neighbours one at a time, which shifts
    ''' every page in between by one place. Drops past the end go to the last page. Any exception is
    ''' ignored.
    ''' </summary>
    Private Sub Panel1_DragDrop(sender As Object, e As DragEventArgs) Handles Panel1.DragDrop
        Try
            Dim sStr As String = e.Data.GetData(DataFormats.Text).ToString
            Dim FromIndex As Integer
            Dim ToIndex As Integer

            If InStr(sStr, "imgPage_") = 0 Then
                Exit Sub
            End If
            ' The marker "imgPage_" is 8 characters long, so the index starts at character 9. For
            ' example, "imgPage_12" gives 12.
            FromIndex = CInt2(Mid(sStr, 9))
            ToIndex = GetIndexFromPoint()
            If ToIndex > PageMaxIndex Then
                ToIndex = PageMaxIndex
            End If
            ' Moving page 2 to slot 5 swaps 2 with 3, then 3 with 4, then 4 with 5. Pages 3 to 5
            ' each move back one place and the dragged page ends at 5.
            If FromIndex < ToIndex Then
                For i = FromIndex To ToIndex - 1
                    Call picSwap(i, i + 1)
                Next
            ElseIf ToIndex < FromIndex Then
                For i = FromIndex To ToIndex + 1 Step -1
                    Call picSwap(i, i - 1)
                Next
            End If
            PageIndex = ToIndex
            Panel1.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Swaps only the content, the bitmap and the original-index tag. The slot positions stay with
    ''' the grid.
    ''' </summary>
    Private Sub picSwap(ByVal i As Integer, ByVal j As Integer)
        Dim bmp As Bitmap
        Dim Tag As String

        bmp = picPage(i).bmp
        Tag = picPage(i).Tag
        picPage(i).bmp = picPage(j).bmp
        picPage(i).Tag = picPage(j).Tag
        picPage(j).bmp = bmp
        picPage(j).Tag = Tag
    End Sub

    ''' <summary>
    ''' A double-click on a real page selects it and closes the form, so that page becomes current.
    ''' </summary>
    Private Sub Panel1_DoubleClick(sender As Object, e As EventArgs) Handles Panel1.DoubleClick
        Dim Index As Integer

        Index = GetIndexFromPoint()
        If Index > PageMaxIndex Then
            Exit Sub
        End If
        PageIndex = Index
        Close()
    End Sub

    ''' <summary>
    ''' Applies or discards the edits made in the page view. A change is detected when the slot
    ''' count differs or when any tag is empty or does not equal its slot index. Once confirmed,
    ''' MfCollection is rebuilt from the tags. A cancelled change, or no change, only frees the
    ''' thumbnails and moves to the selected page.
    ''' </summary>
    Public Sub AfterHideWindow()
        Dim Sub1Changed As Boolean
        Dim pIndex As Integer
        Dim FromIndex As Integer
        Dim pTag As String

        Sub1Changed = False
        If MfPageMax <> picPage.Count - 1 Then
            Sub1Changed = True
        Else
            For pIndex = 0 To MfPageMax
                ' An empty tag marks a page added by MenuNewPage.
                If Len(picPage(pIndex).Tag) = 0 Then
                    Sub1Changed = True
                    Exit For
                ElseIf Val(picPage(pIndex).Tag) <> pIndex Then
                    Sub1Changed = True
                    Exit For
                End If
            Next
        End If
        PageChanged = False
        If Sub1Changed Then
            Sub1Changed = (GMsgBox("ページの変更を実行します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok)
        End If
        ' This path is taken when nothing changed or the user cancelled. The document is untouched
        ' and only the current page is set.
        If Not Sub1Changed Then
            ' キャンセルならば

            For pIndex = 0 To picPage.Count - 1
                If Not picPage(pIndex).bmp Is Nothing Then
                    picPage(pIndex).bmp.Dispose()
                    picPage(pIndex).bmp = Nothing
                End If
            Next
            picPage = Nothing
            MfPage = PageIndex
            If MfPage > MfPageMax Then
                MfPage = 0
            End If
            frmMain.Redraw(False)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Try
            PageChanged = True

            With frmMain
                ' The undo history is cleared because its entries refer to the old page order.
                .ClearUndoBuffer(False)
                .bEditFlag = True
            End With

            ' Every original page is parked in MfTemp so tags can refer to old indices while
            ' MfCollection is refilled in the new order.
            Dim MfTemp(MfPageMax) As MfPageObj

            ' 現コレクションをMfTempに移し変える
            For pIndex = 0 To MfPageMax
                MfTemp(pIndex) = MfCollection(pIndex)
                MfCollection(pIndex) = Nothing
            Next

            ' The new page count comes from the slots, so deletions and insertions resize the
            ' document.
            MfPageMax = picPage.Count - 1
            For pIndex = 0 To MfPageMax
                pTag = picPage(pIndex).Tag
                If Not picPage(pIndex).bmp Is Nothing Then
                    picPage(pIndex).bmp.Dispose()
                    picPage(pIndex).bmp = Nothing
                End If
                ' "copy N" builds a new page by copying the objects of original page N, along with
                ' its background colours and gradation. The original itself can still be placed
                ' elsewhere by its numeric tag.
                If Strings.Left(pTag, 4) = "copy" Then
                    FromIndex = CInt2(Val(Mid(pTag, 5)))
                    MfCollection(pIndex) = CopyMfCollection(MfTemp(FromIndex), Nothing)
                    MfCollection(pIndex).BackColor = MfTemp(FromIndex).BackColor
                    MfCollection(pIndex).BackColor2 = MfTemp(FromIndex).BackColor2
                    MfCollection(pIndex).Gradation = MfTemp(FromIndex).Gradation
                ElseIf Len(pTag) > 0 Then
                    ' A numeric tag moves the original page object into this slot without copying
                    ' it.
                    MfCollection(pIndex) = MfTemp(CInt2(Val(pTag)))
                Else
                    ' An empty tag becomes a new blank page.
                    MfCollection(pIndex) = New MfPageObj
                End If
            Next
            picPage = Nothing
            MfPage = PageIndex
            If MfPage > MfPageMax Then
                MfPage = 0
            End If
            frmMain.SetMfActive(Nothing, False)
            frmMain.Redraw(False)
        Catch ex As Exception
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Cut is a copy of the selected page followed by deleting it.
    ''' </summary>
    Private Sub MenuPageCut_Click(sender As Object, e As EventArgs) Handles MenuPageCut.Click
        Call PageCopy()
        Call PageDelete()
    End Sub

    ''' <summary>
    ''' Stores a clone of the selected thumbnail and the page's source index. A "copy" prefix is
    ''' stripped, so copying a pasted copy still points to the original page rather than to a "copy
    ''' copy" tag.
    ''' </summary>
    Private Sub PageCopy()
        If picPage(PageIndex).bmp IsNot Nothing Then
            bmpCopy = CType(picPage(PageIndex).bmp.Clone, Bitmap)
        Else
            bmpCopy = Nothing
        End If
        tagCopy = picPage(PageIndex).Tag
        If Strings.Left(tagCopy, 4) = "copy" Then
            tagCopy = Trim(Mid(tagCopy, 5))
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected slot and shifts later slots down one place. The last remaining page is
    ''' not removed from the array. Its slot is blanked, and PageMaxIndex drops to -1.
    ''' </summary>
    Public Sub PageDelete()
        Dim i As Integer
        Dim oldMaxIndex As Integer = picPage.Count - 1

        ' Assigning Nothing to the structure resets all its fields. Tag is then set to an empty
        ' string, so AfterHideWindow treats the slot as a new page.
        If oldMaxIndex = 0 Then
            picPage(0) = Nothing
            picPage(0).Tag = ""
            PageMaxIndex = -1
        Else

            ' The selected bitmap is disposed before it is overwritten by the shift. The
            ' now-duplicated last reference is dropped by ReDim Preserve.
            picPage(PageIndex).bmp.Dispose()
            If PageIndex < oldMaxIndex Then
                For i = PageIndex To oldMaxIndex - 1
                    picPage(i).bmp = picPage(i + 1).bmp
                    picPage(i).Tag = picPage(i + 1).Tag
                Next
            End If
            PageMaxIndex -= 1
            ReDim Preserve picPage(PageMaxIndex)
            If PageIndex > PageMaxIndex Then
                PageIndex = PageMaxIndex
            End If
        End If

        Call SetVScrollMaxPage()
        Call FillPages()
    End Sub

    ''' <summary>
    ''' Sets the scroll range so the last row of pages can sit at the bottom of the view. For
    ''' example, index 39 with 6 columns is row 6; with 3 visible rows the maximum is 6 - 2 = 4.
    ''' </summary>
    Private Sub SetVScrollMaxPage()
        Dim pp As Integer

        pp = (PageMaxIndex \ nDiv) - (nScrollRows - 1)
        If pp < 0 Then
            pp = 0
        End If
        Call SetVScrollRange(0, pp)

    End Sub

    Private Sub MenuPageCopy_Click(sender As Object, e As EventArgs) Handles MenuPageCopy.Click
        Call PageCopy()
    End Sub

    ''' <summary>
    ''' Inserts the copied page at the selected slot, shifting the selected and later slots up one
    ''' place.
    ''' </summary>
    Private Sub MenuPagePaste_Click(sender As Object, e As EventArgs) Handles MenuPagePaste.Click
        Dim oldMaxIndex As Integer = picPage.Count
        Dim i As Integer

        ReDim Preserve picPage(oldMaxIndex)
        For i = oldMaxIndex - 1 To PageIndex Step -1
            picPage(i + 1).bmp = picPage(i).bmp
            picPage(i + 1).Tag = picPage(i).Tag
        Next
        If bmpCopy IsNot Nothing Then
            picPage(PageIndex).bmp = CType(bmpCopy.Clone, Bitmap)
        Else
            picPage(PageIndex).bmp = Nothing
        End If
        ' The "copy " prefix makes AfterHideWindow create a copy of original page tagCopy instead
        ' of moving it.
        picPage(PageIndex).Tag = "copy " & tagCopy
        PageMaxIndex += 1

        Call SetVScrollMaxPage()
        Call FillPages()
    End Sub

    Private Sub MenuPageDelete_Click(sender As Object, e As EventArgs) Handles MenuPageDelete.Click
        PageDelete()
    End Sub

    ''' <summary>
    ''' Inserts a blank page at the selected slot. Page 0's bitmap is cloned only to get a thumbnail
    ''' of the right size, then cleared to white.
    ''' </summary>
    Private Sub MenuNewPage_Click(sender As Object, e As EventArgs) Handles MenuNewPage.Click
        Dim oldMaxIndex As Integer = picPage.Count
        Dim i As Integer

        ReDim Preserve picPage(oldMaxIndex)
        For i = oldMaxIndex - 1 To PageIndex Step -1
            picPage(i + 1).bmp = picPage(i).bmp
            picPage(i + 1).Tag = picPage(i).Tag
        Next
        picPage(PageIndex).bmp = picPage(0).bmp.Clone
        Using g As Graphics = Graphics.FromImage(picPage(PageIndex).bmp)
            g.Clear(Color.White)
        End Using
        ' An empty tag makes AfterHideWindow create a new blank page object here.
        picPage(PageIndex).Tag = ""
        PageMaxIndex += 1

        Call SetVScrollMaxPage()
        Call FillPages()
    End Sub


    ''' <summary>
    ''' Only the flag changes here. The thumbnails are not redrawn until DrawPages runs again.
    ''' </summary>
    Private Sub MenuShowPageNumber_Click(sender As Object, e As EventArgs) Handles MenuShowPageNumber.Click
        bShowPageNumber = Not bShowPageNumber
        GMsgBox("ページ番号表示の設定は、次回一覧表示を実行したときから有効になります。", MsgBoxStyle.OkOnly, "一覧表示", Nothing, 0)
    End Sub

    Private Sub MenuPageView_Opening(sender As Object, e As CancelEventArgs) Handles MenuPageView.Opening
        MenuShowPageNumber.Checked = bShowPageNumber
        ' Paste is enabled only after a copy or cut has stored a tag.
        MenuPagePaste.Enabled = (Len(tagCopy) > 0)
    End Sub

    Private Sub MenuClose_Click(sender As Object, e As EventArgs) Handles MenuClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Scrolls up one row. The position is read back after setting because Windows clamps it at 0,
    ''' so PageTopIndex never goes below the first row.
    ''' </summary>
    Public Sub VScrollDec()
        Dim hwnd As IntPtr
        Dim Handle As Integer

        hwnd = Panel1.Handle
        Handle = hwnd.ToInt32
        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 12
            Call GetScrollInfo(Handle, SB_VERT, iVScroll)
            .nPos -= 1
            Call SetScrollInfo(Handle, SB_VERT, iVScroll, 1)

            ' 垂直スクロールバーのスクロール値の再取得
            Call GetScrollInfo(Handle, SB_VERT, iVScroll)

            PageTopIndex = (.nPos * nDiv)
            Call FillPages()
        End With
    End Sub

    ''' <summary>
    ''' Scrolls down one row. The read-back clamps the position at the range maximum set by
    ''' SetVScrollMaxPage.
    ''' </summary>
    Public Sub VScrollInc()
        Dim hwnd As IntPtr
        Dim Handle As Integer

        hwnd = Panel1.Handle
        Handle = hwnd.ToInt32
        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 12
            Call GetScrollInfo(Handle, SB_VERT, iVScroll)
            .nPos += 1
            Call SetScrollInfo(Handle, SB_VERT, iVScroll, 1)

            ' 垂直スクロールバーのスクロール値の再取得
            Call GetScrollInfo(Handle, SB_VERT, iVScroll)

            PageTopIndex = (.nPos * nDiv)
            Call FillPages()
        End With
    End Sub

    ''' <summary>
    ''' Wheel up scrolls one row up and wheel down one row down, whatever the size of the delta.
    ''' </summary>
    Private Sub frmPageView_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        If e.Delta > 0 Then
            Call VScrollDec()
        Else
            Call VScrollInc()
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys move the selection within the grid by column ix and row iy, scrolling one row
    ''' when it leaves the view. Delete removes the page, Enter asks before closing, and Shift+F10
    ''' opens the context menu.
    ''' </summary>
    Private Sub frmPageView_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim ix As Integer
        Dim iy As Integer
        Dim nVisible As Integer
        Dim nNext As Integer

        ix = PageIndex Mod nDiv
        iy = PageIndex \ nDiv

        ' The number of visible rows is computed from the panel's own client size. This uses
        ' integer column widths, so it can differ from nScrollRows.
        nVisible = CInt2(Int(Panel1.ClientSize.Height /
                             Int(Panel1.ClientSize.Width \ nDiv *
                                 CanvasHeight / CanvasWidth)))
        Select Case e.KeyCode
            Case Keys.Up
                nNext = ix + nDiv * (iy - 1)
                If nNext >= 0 Then
                    PageIndex = nNext
                    If nNext < PageTopIndex Then
                        Call VScrollDec()
                    Else
                        Panel1.Refresh()
                    End If
                End If

            Case Keys.Down
                nNext = ix + nDiv * (iy + 1)
                If nNext <= PageMaxIndex Then
                    PageIndex = nNext
                    ' This scrolls once the new row would be at or past the last fully visible
                    ' row. For example, with top row 2 and 3 visible rows, moving to row 4 (iy 3)
                    ' scrolls.
                    If iy + 2 > (PageTopIndex \ nDiv + nVisible) Then
                        Call VScrollInc()
                    Else
                        Panel1.Refresh()
                    End If
                End If

            Case Keys.Left
                If ix > 0 Then
                    nNext = ix - 1 + nDiv * iy
                    If nNext <= PageMaxIndex Then
                        PageIndex = nNext
                        Panel1.Refresh()
                    End If
                End If

            Case Keys.Right
                If ix < nDiv - 1 Then
                    nNext = ix + 1 + nDiv * iy
                    If nNext >= 0 And nNext <= PageMaxIndex Then
                        PageIndex = nNext
                        Panel1.Refresh()
                    End If
                End If

            Case Keys.Delete
                Call PageDelete()

            Case Keys.Enter
                If GMsgBox("一覧表示ダイアログを閉じます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
                    Me.Close()
                End If

            ' The menu is placed at 80% across and down the selected cell relative to the top
            ' visible page, so it appears over that thumbnail.
            Case Keys.F10
                If e.Shift Then
                    Dim x As Integer = CInt2(((PageIndex - PageTopIndex) Mod nDiv + 0.8) *
                                                (Panel1.ClientSize.Width \ nDiv))
                    Dim y As Integer = CInt2(((PageIndex - PageTopIndex) \ nDiv + 0.8) *
                                                (Panel1.ClientSize.Width \ nDiv *
                                                CanvasHeight / CanvasWidth))
                    MenuPageView.Show(Panel1, x, y)
                End If

        End Select
    End Sub

End Class
