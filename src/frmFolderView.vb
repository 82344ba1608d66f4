' Shows a modal grid of thumbnails, one per .mfx file in Folder with nDiv cells per row, and lets
' the user open a file in the main window or in a new process, delete it, page through it or
' re-sort the grid. ShowFolder starts Timer1, whose single tick runs DrawFolder once the dialog is
' on screen. DrawFolder lists the files into bmpPage, orders them with DoSort and calls
' CreatePageBmp for each file; CreatePageBmp parses the file and its .mfd companion and renders
' one page into a cached bitmap. Panel1_Paint draws bmpPage from PreviewTopIndex up to
' PreviewMaxIndex, while the key, mouse and scroll handlers move PreviewSelIndex and
' PreviewTopIndex and keep the panel's native vertical scroll bar in step. CreatePageBmp changes
' the shared pubRenderScaling and MfPicCollection, so each caller restores them afterwards.
Imports System.IO

Public Class frmFolderView
    ''' <summary>
    ''' Sort menu items indexed by sort mode, so MenuSort(nSortMode) is the item that gets the radio
    ''' check; the order set in New must match the Case numbers in DoSort.
    ''' </summary>
    Dim MenuSort(4) As ToolStripMenuItem
    ''' <summary>
    ''' One grid entry: the file's name, write time and size, the page its thumbnail shows and the
    ''' rendered thumbnail. imode picks which field ToString returns, and DoSort uses that text as
    ''' the ordering key.
    ''' </summary>
    Private Structure PageAndName
        Public bmp As Bitmap
        Public fname As String
        Public fdatetime As String
        Public fsize As Long
        Public imode As Integer
        Public displaypage As Integer
        ''' <summary>
        ''' Returns the key for imode. Mode 1 gives the write time, whose "yyyy/MM/dd HH:mm" form
        ''' orders as text in time order. Mode 2 gives the size left-padded with zeros to 12 digits,
        ''' so 512 becomes "000000000512" and sorts before "000000004096". Any other mode gives the
        ''' file name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim strWork As String
            Select Case imode
                Case 1
                    strWork = fdatetime
                Case 2
                    strWork = Microsoft.VisualBasic.Right$("000000000000" & fsize, 12)
                Case Else
                    strWork = fname
            End Select
            Return strWork
        End Function
    End Structure

    ''' <summary>
    ''' Grid entries in display order, from index 0; DrawFolder sizes the array to the file count.
    ''' </summary>
    Dim bmpPage() As PageAndName
    ''' <summary>
    ''' Instruction banner drawn centred over the grid while DrawFolder runs; Paint skips it when it
    ''' is Nothing.
    ''' </summary>
    Dim bmpMessage As Bitmap
    ''' <summary>
    ''' Highest index whose thumbnail is ready to show; -1 means none, and Paint then draws nothing.
    ''' </summary>
    Dim PreviewMaxIndex As Integer
    ''' <summary>
    ''' Index of the top-left visible cell; the scroll code sets it to scroll position times nDiv,
    ''' so it always starts a row there.
    ''' </summary>
    Dim PreviewTopIndex As Integer
    ''' <summary>
    ''' Selected index, or -1 for no selection.
    ''' </summary>
    Dim PreviewSelIndex As Integer
    ''' <summary>
    ''' True while DrawFolder is filling the grid; clearing it from a click or ESC ends that loop
    ''' after the current file.
    ''' </summary>
    Dim PreviewDrawing As Boolean
    ''' <summary>
    ''' Sort mode 0 to 4 (name, oldest, newest, smallest, largest), saved on closing and read back
    ''' on loading.
    ''' </summary>
    Dim nSortMode As Integer
    ''' <summary>
    ''' Button of the last MouseDown on the panel, read by Click and DoubleClick, whose event
    ''' arguments carry no button.
    ''' </summary>
    Dim MouseButton As MouseButtons
    ''' <summary>
    ''' Buffer shared by every scroll call; each call sets cbSize and fMask before use.
    ''' </summary>
    Dim iVScroll As SCROLLINFO 'VERTICAL SCROLL INFO

    ''' <summary>
    ''' The RECT parameters in these declarations are ByRef Int32, so callers pass the first element
    ''' of a four-element array laid out as left, top, right, bottom.
    ''' </summary>
    Private Declare Function FillRect Lib "user32" (ByVal hdc As Int32, ByRef rc As Int32, ByVal hBrush As Int32) As Int32

    Private Declare Function DrawEdge Lib "user32" (ByVal hdc As Int32, ByRef rc As Int32, ByVal uEdge As Int32, ByVal bdr As Int32) As Int32
    Private Const BDR_SUNKENOUTER As Int32 = &H2
    Private Const BDR_SUNKENINNER As Int32 = &H8
    Private Const EDGE_SUNKEN As Int32 = BDR_SUNKENOUTER Or BDR_SUNKENINNER
    Private Const BF_LEFT = 1
    Private Const BF_TOP = 2
    Private Const BF_RIGHT = 4
    Private Const BF_BOTTOM = 8
    Private Const BF_RECT As Int32 = (BF_LEFT Or BF_TOP Or BF_RIGHT Or BF_BOTTOM)

    Private Declare Function SaveDC Lib "gdi32" (ByVal hdc As Int32) As Int32

    Private Declare Function RestoreDC Lib "gdi32" (ByVal hdc As Int32, ByVal n As Int32) As Int32

    Private Declare Function ScrollDC Lib "user32" (ByVal hdc As Int32, ByVal dx As Int32, ByVal dy As Int32, ByRef rcScroll As Int32, ByVal rcClip As Int32, ByVal hrgn As Int32, ByVal rcUpdate As Int32) As Int32

    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Int32) As Int32

    ''' <summary>
    ''' Folder to list; it may end in a backslash, which Folder0 removes.
    ''' </summary>
    Public Folder As String
    ''' <summary>
    ''' Thumbnails per row; every layout and hit-test calculation divides the panel width by it.
    ''' </summary>
    Public nDiv As Int32

    Public Sub New()
        InitializeComponent()
        MenuSort(0) = MenuSort_Name
        MenuSort(1) = MenuSort_FromOld
        MenuSort(2) = MenuSort_FromNew
        MenuSort(3) = MenuSort_FromSmall
        MenuSort(4) = MenuSort_FromLarge
    End Sub

    ''' <summary>
    ''' Reorders bmpPage(0..nMaxIndex) by nSortMode. Each entry gets the imode that makes ToString
    ''' return the chosen key, is added to ListBox1 and read back in the order the list box holds
    ''' the items; descending modes 2 and 4 read that order from the end. The list box is cleared
    ''' afterwards, so it holds nothing between calls. Zero means use PreviewMaxIndex, so a one-file
    ''' list (DoSort(0) while PreviewMaxIndex is -1) returns without sorting, which it does not
    ''' need.
    ''' </summary>
    Private Sub DoSort(Optional ByVal nMaxIndex As Int32 = 0)
        Dim i As Int32
        Dim tmpBmp() As PageAndName

        If nMaxIndex = 0 Then nMaxIndex = PreviewMaxIndex
        If nMaxIndex <= 0 Then Exit Sub

        ' Copies are taken because the structures are values: imode is set on these copies, and
        ' the copies then replace the entries.
        ReDim tmpBmp(nMaxIndex)
        For i = 0 To nMaxIndex
            tmpBmp(i) = bmpPage(i)
        Next

        With ListBox1
            Select Case nSortMode
                Case 0 '名前順
                    For i = 0 To nMaxIndex
                        tmpBmp(i).imode = 0
                        .Items.Add(tmpBmp(i))
                    Next
                    For i = 0 To nMaxIndex
                        bmpPage(i) = CType(.Items(i), PageAndName)
                    Next
                Case 1 '日付順(古いものから)
                    For i = 0 To nMaxIndex
                        tmpBmp(i).imode = 1
                        .Items.Add(tmpBmp(i))
                    Next
                    For i = 0 To nMaxIndex
                        bmpPage(i) = CType(.Items(i), PageAndName)
                    Next
                Case 2 '日付順(新しいものから)
                    For i = 0 To nMaxIndex
                        tmpBmp(i).imode = 1
                        .Items.Add(tmpBmp(i))
                    Next
                    For i = 0 To nMaxIndex
                        ' Reading from the end turns the ascending list into newest first; with
                        ' nMaxIndex 2, entry 0 receives item 2.
                        bmpPage(i) = CType(.Items(nMaxIndex - i), PageAndName)
                    Next
                Case 3 'サイズ順(小さいものから)
                    For i = 0 To nMaxIndex
                        tmpBmp(i).imode = 2
                        .Items.Add(tmpBmp(i))
                    Next
                    For i = 0 To nMaxIndex
                        bmpPage(i) = CType(.Items(i), PageAndName)
                    Next
                Case 4 'サイズ順(大きいものから)
                    For i = 0 To nMaxIndex
                        tmpBmp(i).imode = 2
                        .Items.Add(tmpBmp(i))
                    Next
                    For i = 0 To nMaxIndex
                        bmpPage(i) = CType(.Items(nMaxIndex - i), PageAndName)
                    Next
            End Select
            .Items.Clear()
        End With

        ' During DrawFolder the drawing loop refreshes the panel itself after every file.
        If PreviewDrawing = False Then Me.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the dialog modally over fOwner. Timer1 is enabled first so that its tick, which
    ''' arrives once the modal loop runs, starts DrawFolder with the window already shown.
    ''' </summary>
    Public Sub ShowFolder(ByVal fOwner As Form)
        Me.Text = "プレビューして開く"
        Timer1.Enabled = True
        Me.ShowDialog(fOwner)
        Exit Sub

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so the listing runs only once per ShowFolder.
        Timer1.Enabled = False
        DrawFolder()
    End Sub

    ''' <summary>
    ''' Folder without one trailing backslash, so callers can append "\" and a name: "D:\work\"
    ''' gives "D:\work".
    ''' </summary>
    Private Function Folder0() As String
        If Microsoft.VisualBasic.Right$(Folder, 1) = "\" Then
            Return Microsoft.VisualBasic.Left$(Folder, Len(Folder) - 1)
        Else
            Return Folder
        End If
    End Function

    ''' <summary>
    ''' Renders page bmpPage(i_file).displaypage of file fd\name into bmpWork and keeps a copy in
    ''' the entry's bmp. It reads the text file keyword by keyword to build the page's figures in p
    ''' and, when pictures are wanted, loads them from the .mfd companion into a new
    ''' MfPicCollection; it then draws the page scaled to the cell and centred, with the name and
    ''' date at the bottom. It returns False only when a page after the first is asked for and the
    ''' file has no such page. hbr paints the bands left beside the centred drawing.
    ''' </summary>
    Private Function CreatePageBmp(ByVal fd As String, ByVal i_file As Int32, ByRef bmpWork As Bitmap, ByVal hbr As Int32) As Boolean
        Dim page_w As Single
        Dim page_h As Single

        ' Cells are square: their side is the panel width divided by nDiv, truncated.
        page_w = CInt2(Int(Panel1.ClientSize.Width / nDiv))
        page_h = page_w

        Dim RealFile As String = bmpPage(i_file).fname
        ' Companion name with the same base and the extension mfd, cut at the last dot:
        ' "plan.v2.mfx" gives "plan.v2.mfd".
        Dim MfdFile As String = Microsoft.VisualBasic.Left$(RealFile, Microsoft.VisualBasic.InStrRev(RealFile, ".")) & "mfd"
        Dim displaypage As Int32 = bmpPage(i_file).displaypage
        ' Publishes the companion name in a shared variable; DrawFolder clears it again when the
        ' listing ends.
        pubPreviewMfd = MfdFile + "<BR 2>"

        Dim ffno As Int32 = FreeFile()
        FileOpen(ffno, fd & "\" & RealFile, OpenMode.Input)
        Dim bPictureLoad As Boolean
        Dim fpic As Int32 = 0
        ' fpic stays 0 when there is no companion file; LoadObject then receives 0, and the
        ' picture steps below are skipped.
        If System.IO.File.Exists(fd & "\" & MfdFile) Then
            fpic = FreeFile()

            FileOpen(fpic, fd & "\" & MfdFile, OpenMode.Binary, OpenAccess.Read)
        End If
        Dim CanvasWidth As Int32
        Dim CanvasHeight As Int32
        Dim p As New MfPageObj
        Dim bPageFound As Boolean
        Dim lLine As Int32
        Dim keyword As String
        Dim sPicOffset As String = ""
        Dim PageNo As Int32 = 0
        Dim m As MfMake
        Try
            ' Each Input reads one field. Fields that match no Case are read and passed over,
            ' including the numbers of GROUP and RELATION blocks on pages not shown.
            While Not EOF(ffno)
                Input(ffno, keyword)
                lLine += 1
                ' The canvas size must come within the first three keywords; otherwise reading
                ' stops with no figures, and for page 0 the empty page is drawn at the fallback
                ' scale of 0.2.
                If lLine = 4 AndAlso (CanvasWidth = 0 Or CanvasHeight = 0) Then Exit While
                Select Case keyword
                    Case "CANVASWIDTH"
                        Input(ffno, CanvasWidth)
                    Case "CANVASHEIGHT"
                        Input(ffno, CanvasHeight)
                    ' Links for the shown page, one record per figure in load order: parent
                    ' number, item count, then the items. Numbers are 1-based and used only when
                    ' in range and not the figure itself or its parent. Under a curve, line or
                    ' data-source parent only line markers take the parent. Such a figure keeps a
                    ' child only when it lists exactly one item and that item is a line marker;
                    ' otherwise its items are read and dropped so the stream stays aligned. Any
                    ' other figure adopts every valid item as a child.
                    Case "GROUP"
                        If PageNo = displaypage Then
                            Dim j, kFig, nParent, ncolitem, item, nCount As Int32
                            With p
                                nCount = .Count
                                For kFig = 1 To nCount
                                    ' EOF checks end a truncated block without an error.
                                    If EOF(ffno) Then Exit For
                                    Input(ffno, nParent)
                                    Input(ffno, ncolitem)
                                    If nParent > 0 And nParent <= nCount Then
                                        If nParent <> kFig Then
                                            If .Item(nParent).FigType = FigTypeConstants.FIG_CURVE Or .Item(nParent).FigType = FigTypeConstants.FIG_LINE Or .Item(nParent).FigType = FigTypeConstants.FIG_DATASOURCE Then
                                                If .Item(kFig).IsLineMarker Then
                                                    .Item(kFig).MfParent = .Item(nParent)
                                                End If
                                            Else
                                                .Item(kFig).MfParent = .Item(nParent)
                                            End If
                                        End If
                                    End If
                                    If .Item(kFig).FigType = FigTypeConstants.FIG_CURVE Or .Item(kFig).FigType = FigTypeConstants.FIG_LINE Or .Item(kFig).FigType = FigTypeConstants.FIG_DATASOURCE Then
                                        If ncolitem = 1 Then
                                            If EOF(ffno) Then Exit For
                                            Input(ffno, item)
                                            If item > 0 And item <= nCount Then
                                                If item <> kFig And item <> nParent Then
                                                    If .Item(item).IsLineMarker Then
                                                        .Item(kFig).Children.Add(.Item(item), Nothing, Nothing, Nothing)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            For j = 1 To ncolitem
                                                If EOF(ffno) Then Exit For
                                                Input(ffno, item)
                                            Next
                                        End If
                                    Else
                                        For j = 1 To ncolitem
                                            If EOF(ffno) Then Exit For
                                            Input(ffno, item)
                                            If item > 0 And item <= nCount Then
                                                If item <> kFig And item <> nParent Then
                                                    .Item(kFig).Children.Add(.Item(item), Nothing, Nothing, Nothing)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End With
                        End If
                    Case "PICOFFSET"
                        Input(ffno, sPicOffset)

                    ' Pages come in order, so a number past the wanted page ends the reading;
                    ' reaching the wanted number marks the page as found.
                    Case "PAGE"
                        Input(ffno, PageNo)
                        If PageNo = displaypage Then bPageFound = True
                        If PageNo > displaypage Then Exit While
                    Case "BACKGROUNDCOLOR"
                        Dim bc As Int32
                        Input(ffno, bc)
                        p.BackColor = bc
                    Case "BACKGROUNDCOLOR2"
                        Dim bc As Int32
                        Input(ffno, bc)
                        p.BackColor2 = bc
                    Case "GRADATION"
                        Dim gra As Int32
                        Input(ffno, gra)
                        p.Gradation = gra
                    ' Consumes the header fields so they are not taken as keywords: one field, and
                    ' five more when that field is ALIGNMENT.
                    Case "PRINTHEADER"
                        'プレビューのときにスキップするために用意
                        Input(ffno, keyword)
                        If keyword = "ALIGNMENT" Then
                            Input(ffno, keyword)
                            Input(ffno, keyword)
                            Input(ffno, keyword)
                            Input(ffno, keyword)
                            Input(ffno, keyword)
                        End If
                    ' Every object is loaded so that its data leaves the stream, but only objects
                    ' on the shown page are kept, keyed by m.Key. With picture preview off their
                    ' picture names are cleared, so nothing later asks for a picture.
                    Case "BEGIN OBJECT"
                        m = New MfMake
                        m.LoadObject(ffno, fpic)
                        If PageNo = displaypage Then
                            p.Add(m, m.Key, Nothing, Nothing)
                            If pubPreviewPicture Then
                                If Len(m.PictureName) > 0 Then
                                    bPictureLoad = True
                                End If
                            Else
                                m.PictureName = ""
                            End If
                        End If
                    ' Reads a previous and a next figure number for each figure of the shown page,
                    ' then drops any link whose partner does not point back. Example: if figure 1
                    ' names 2 as next but figure 2 names 3 as previous, figure 1 loses its next
                    ' link, and figure 2 loses its previous link unless figure 3 names 2 as next.
                    Case "RELATION"
                        If PageNo = displaypage Then
                            Dim IPage, KeyRelation1, KeyRelation2 As Int32
                            With p

                                Dim nDummyCount As Int32
                                nDummyCount = .Count
                                For IPage = 1 To nDummyCount
                                    If EOF(ffno) Then Exit For
                                    Input(ffno, KeyRelation1)
                                    Input(ffno, KeyRelation2)
                                    If KeyRelation1 > 0 And KeyRelation1 <= nDummyCount Then
                                        .Item(IPage).MfPrev = .Item(KeyRelation1)
                                    End If
                                    If KeyRelation2 > 0 And KeyRelation2 <= nDummyCount Then
                                        .Item(IPage).MfNext = .Item(KeyRelation2)
                                    End If
                                Next
                                For IPage = 1 To nDummyCount
                                    If .Item(IPage).HasNext() Then
                                        If .Item(IPage).MfNext.MfPrev Is .Item(IPage) = False Then
                                            .Item(IPage).MfNext = Nothing
                                        End If
                                    End If
                                    If .Item(IPage).HasPrev Then
                                        If .Item(IPage).MfPrev.MfNext Is .Item(IPage) = False Then
                                            .Item(IPage).MfPrev = Nothing
                                        End If
                                    End If
                                Next

                                For IPage = 1 To nDummyCount
                                    If .Item(IPage).HasNext() Then
                                        If .Item(IPage).MfNext.MfPrev Is .Item(IPage) = False Then
                                            .Item(IPage).MfNext = Nothing
                                        End If
                                    End If
                                    If .Item(IPage).HasPrev Then
                                        If .Item(IPage).MfPrev.MfNext Is .Item(IPage) = False Then
                                            .Item(IPage).MfPrev = Nothing
                                        End If
                                    End If
                                Next

                            End With
                        End If
                End Select
            End While

            ' Positions the companion file at the first picture. A PICOFFSET value gives the place
            ' directly, plus 1 because these file positions start at 1. Without it, the rest of
            ' the text file is scanned for DATA records, and each record whose figure number is -1
            ' moves the companion file 8 bytes further for each of its data points.
            If bPictureLoad And pubPreviewPicture And fpic <> 0 Then
                If Len(sPicOffset) > 0 Then
                    Microsoft.VisualBasic.Seek(fpic, CInt2(1 + Val(sPicOffset)))
                Else
                    While ((Not EOF(ffno)))
                        Dim bufText As String = LineInput(ffno)
                        If bufText = """DATA""" Then

                            Dim nLen As Int32
                            Dim nFig As Int32
                            Input(ffno, nLen)
                            Input(ffno, nFig)
                            If nFig = -1 Then
                                Dim nDataPoints As Int32
                                Input(ffno, nDataPoints)                 'データの点数
                                Microsoft.VisualBasic.Seek(fpic, Microsoft.VisualBasic.Seek(fpic) + 8 * nDataPoints)
                            End If
                        End If
                    End While
                End If
            End If
            ' The text file is done; pictures come only from the companion file.
            Microsoft.VisualBasic.FileClose(ffno)
            If fpic <> 0 Then
                If bPictureLoad And pubPreviewPicture Then
                    'Picture Object Load
                    MfPicCollection = New Collection
                    ' Fundamental figures that name a picture start as waiting; every other figure
                    ' is marked done.
                    For Each m In p
                        With m
                            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                .Operated = (Len(.PictureName) = 0)
                            Else
                                .Operated = True
                            End If
                        End With
                    Next
                    Dim pic As MfPicture
                    Dim bnn As Boolean
                    ' Reads pictures one after another until no figure is waiting. The first
                    ' waiting figure with a matching name adds the picture to the collection under
                    ' that name, and every waiting figure with the same name is marked done;
                    ' pictures no figure names are read and discarded. A failed read ends the loop
                    ' and leaves the remaining figures without their picture.
                    While (True)
                        bPictureLoad = False
                        For Each m In p
                            If m.Operated = False Then
                                bPictureLoad = True
                                Exit For
                            End If
                        Next
                        If bPictureLoad = False Then Exit While
                        pic = New MfPicture
                        If pic.LoadObject(fpic) = False Then
                            'データが壊れました。
                            Exit While
                        End If
                        bnn = False
                        For Each m In p
                            If m.Operated = False Then
                                If m.PictureName = pic.PictureName Then
                                    If bnn = False Then
                                        MfPicCollection.Add(pic, pic.PictureName)
                                        bnn = True
                                    End If
                                    m.Operated = True
                                End If
                            End If
                        Next
                    End While
                End If
                ' Closed whether or not pictures were read.
                FileClose(fpic)
            End If
        Catch
            ' A malformed file stops the reading with an error. Both files are closed before it
            ' is passed on, so neither stays open; closing one that is already closed does nothing.
            FileClose(ffno)
            If fpic <> 0 Then FileClose(fpic)
            Throw
        End Try

        Dim bResult As Boolean
        ' Only page 0 renders when the page is not found, so a file with no figures still gets a
        ' thumbnail, and DoPageNext learns from False that there is no page after the last.
        If bPageFound = False AndAlso displaypage > 0 Then
            bResult = False
        Else
            For Each m In p
                m.CalcPoints(False)
            Next

            ' xyPage serves as the Win32 rectangle: left, top, right, bottom.
            Dim xyPage(3) As Int32
            Dim nHdc As Int32
            Dim renderPoints(,) As Single
            Dim renderTypes() As Byte
            Dim renderCount As Int32
            Dim szDraw As SizeF
            '2.5では図形サイズが1/5で書かれてしまう事があるので、その場合は
            'ページサイズ分だけ１/５拡大する。それ以外は、拡大係数一定とする。
            Using grDraw As Graphics = Graphics.FromImage(bmpWork)
                With grDraw
                    .Clear(Color.White)
                    ' The longer canvas side fills the cell: an 800 by 600 canvas in a 150-pixel
                    ' cell gives 150/800 = 0.1875, so the drawing is 150 by 112 pixels.
                    If CanvasWidth = 0 Or CanvasHeight = 0 Then
                        pubRenderScaling = 0.2!
                    Else
                        If CanvasWidth > CanvasHeight Then
                            pubRenderScaling = page_w / CanvasWidth
                        Else
                            pubRenderScaling = page_h / CanvasHeight
                        End If
                    End If
                    pubRenderMetafile = False
                    Dim hdc As IntPtr
                    ' Figures draw through Win32 on the bitmap's device context, which must be
                    ' released before the GDI+ text calls below.
                    hdc = .GetHdc()
                    nHdc = hdc.ToInt32()
                    BackgroundPaint(nHdc, p, 0, 0, CInt2(pubRenderScaling * CanvasWidth), CInt2(pubRenderScaling * CanvasHeight))
                    ' SaveDC and RestoreDC keep whatever the figures change in the context from
                    ' affecting the scroll and fill that follow.
                    SaveDC(nHdc)
                    ' Only figures with no parent are rendered at this level.
                    For Each m In p
                        If m.NoParent Then m.Render(nHdc, renderPoints, renderTypes, renderCount, False)
                    Next
                    RestoreDC(nHdc, -1)
                    ' Centres the drawing by shifting it inside the context and filling the
                    ' uncovered band with hbr. For a 600 by 800 canvas in a 150-pixel cell the
                    ' scale is 0.1875 and the drawing is 112 wide, so it moves right by (150 -
                    ' 112) / 2 = 19 and the rectangle from 0,0 to 19,150 is filled. A wide canvas
                    ' moves down instead, and the band along the top is filled.
                    If CanvasWidth < CanvasHeight Then
                        xyPage(2) = CInt2(Int(pubRenderScaling * CanvasWidth))
                        xyPage(3) = CInt2(page_h)
                        Dim ws As Int32 = CInt2(Int((page_w - xyPage(2)) / 2))
                        ScrollDC(nHdc, ws, 0, xyPage(0), 0, 0, 0)
                        xyPage(2) = ws
                        FillRect(nHdc, xyPage(0), hbr)
                    Else
                        xyPage(2) = CInt2(page_w)
                        xyPage(3) = CInt2(Int(pubRenderScaling * CanvasHeight))
                        Dim wt As Int32 = CInt2(Int((page_h - xyPage(3)) / 2))
                        ScrollDC(nHdc, 0, wt, xyPage(0), 0, 0, 0)
                        xyPage(3) = wt
                        FillRect(nHdc, xyPage(0), hbr)
                    End If

                    .ReleaseHdc()

                    szDraw = .MeasureString(RealFile, Me.Font)
                    ' Name and write time sit on two lines that end 5 pixels above the cell
                    ' bottom.
                    .DrawString(RealFile, Me.Font, Brushes.Black, 1, page_h - 5 - 2 * szDraw.Height)
                    .DrawString(bmpPage(i_file).fdatetime, Me.Font, Brushes.Black, 1, page_h - 5 - szDraw.Height)
                End With
            End Using
            ' A copy is kept because bmpWork is reused for every file.
            bmpPage(i_file).bmp = CType(bmpWork.Clone, Bitmap)
            ' The shared scale returns to the main canvas zoom.
            pubRenderScaling = ZoomCanvas
            bResult = True
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Lists Folder's .mfx files, sorts them and renders the first page of each as a thumbnail, so
    ''' the grid grows file by file. Clicks and ESC are handled during the loop through DoEvents and
    ''' can stop it by clearing PreviewDrawing. Any error jumps to the cleanup at
    ''' Err_GetFileExAllData, which the normal path also reaches. That cleanup restores the shared
    ''' render state and MfPicCollection and reports a failure only when Err.Number is set.
    ''' </summary>
    Public Sub DrawFolder(Optional ByVal bInit As Boolean = False)
        Dim p As MfPageObj
        On Error GoTo Err_GetFileExAllData
        Dim collectOld As Collection
        Dim i, j, k As Int32
        Dim vVal As Int32

        Dim diDir As DirectoryInfo
        Dim diFile As FileInfo
        Dim XPage As Single
        Dim YPage As Single
        Dim PagesY As Int32
        Dim bmpWork As Bitmap
        Dim s As String
        Me.UseWaitCursor = True
        Me.PreviewDrawing = True

        ' Thumbnail bitmaps are 4 pixels smaller than the cell, so Paint can draw them 2 pixels in
        ' and leave room for the sunken edge. PagesY counts the rows that fit whole: a panel 600
        ' high with 150-pixel cells gives 4.
        XPage = CInt2(Int(Panel1.ClientSize.Width / nDiv))
        YPage = XPage
        PagesY = CInt2(Int(Panel1.ClientSize.Height / YPage))
        bmpWork = New Bitmap(CInt2(XPage - 4), CInt2(YPage - 4))
        Dim brb As Int32
        ' Saved here because CreatePageBmp replaces the shared picture collection for every file.
        collectOld = MfPicCollection
        s = Folder0()
        diDir = My.Computer.FileSystem.GetDirectoryInfo(s)
        j = diDir.GetFiles("*.mfx").Count
        ' With no .mfx files the dialog warns that the folder has none and hides, leaving the grid
        ' data as it was.
        If j = 0 Then
            PreviewDrawing = False
            Me.UseWaitCursor = False
            GMsgBox("指定したフォルダにmfxファイルはありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Me.Hide()
            Exit Sub
        End If
        ReDim bmpPage(j - 1)
        ' The indices left by the previous folder do not fit the new entries, so nothing is listed
        ' or selected until the loop below draws the first file.
        PreviewMaxIndex = -1
        PreviewSelIndex = -1
        i = 0
        With diDir
            ' Entries are filled in the order GetFiles returns them; DoSort then arranges them.
            For Each diFile In .GetFiles("*.mfx")
                With bmpPage(i)
                    .fname = diFile.Name
                    .fdatetime = Format(diFile.LastWriteTime, "yyyy/MM/dd HH:mm")
                    .fsize = diFile.Length
                    ' Each file starts on page 0.
                    .displaypage = 0
                End With
                i += 1
            Next
        End With
        DoSort(j - 1)

        ' The banner says that a left click or ESC stops the listing, a double click opens and a
        ' right click shows the menu. It is three text lines tall plus 4 pixels, and 8 pixels
        ' wider than the first line.
        Dim sMessage As String = "左クリックまたはESCで一覧中止"
        Dim szDraw As SizeF
        Using grMeasure As Graphics = Panel1.CreateGraphics
            szDraw = grMeasure.MeasureString(sMessage, Panel1.Font)
        End Using
        Dim hText As Int32 = CInt2(szDraw.Height)
        szDraw.Width = szDraw.Width + 8
        szDraw.Height = szDraw.Height * 3
        szDraw.Height = szDraw.Height + 4
        bmpMessage = New Bitmap(CInt2(szDraw.Width), CInt2(szDraw.Height))
        Using grMessage As Graphics = Graphics.FromImage(bmpMessage)
            With grMessage
                .Clear(Color.Black)
                .DrawString(sMessage, Panel1.Font, Brushes.White, 2, 1)
                .DrawString("ダブルクリックでオープン", Panel1.Font, Brushes.White, 2, 2 + hText)
                .DrawString("右クリックでメニュー", Panel1.Font, Brushes.White, 2, 3 + hText + hText)
            End With
        End Using


        ' One brush serves every file; it is deleted at the exit label.
        brb = CreateSolidBrush(16777215)

        ' PreviewMaxIndex grows with k, so Paint shows only thumbnails already drawn. The top row
        ' is chosen so that the row of k is the last visible one: with nDiv 6, PagesY 4 and k 30
        ' (row 5), PreviewTopIndex is 6 * (5 - 3) = 12, showing rows 2 to 5.
        For k = 0 To j - 1
            CreatePageBmp(s, k, bmpWork, brb)
            'ページをひとつずつ描く
            PreviewTopIndex = nDiv * ((k \ nDiv) - (PagesY - 1))
            If PreviewTopIndex < 0 Then PreviewTopIndex = 0
            PreviewSelIndex = k
            PreviewMaxIndex = k
            Panel1.Refresh()
            Application.DoEvents()
            ' Panel1_Click or ESC, run during DoEvents, sets this to False, which ends the listing
            ' with k below j.
            If PreviewDrawing = False Then Exit For
        Next
        ' Disposing the banner and setting it to Nothing removes it from the next Paint.
        bmpMessage.Dispose()
        bmpMessage = Nothing
        bmpWork.Dispose()
        bmpWork = Nothing
        Panel1.Refresh()
        pubPreviewMfd = ""
        If p IsNot Nothing Then p.ForceTerminateObjects()
        ' After a full loop k equals j, so the range ends where the last row sits at the bottom:
        ' 40 files, nDiv 6 and PagesY 4 give 40 \ 6 - 3 = 3.
        vVal = (k \ nDiv) - (PagesY - 1)
        If vVal < 0 Then vVal = 0
        SetVScrollRange(0, vVal)
        SetVScrollPos(vVal)
' Exit for both the normal path and errors: the shared render scale, preview name and picture
' collection go back to what the rest of the program expects, and the brush is deleted when one
' was made.
Err_GetFileExAllData:
        pubRenderScaling = ZoomCanvas
        PreviewDrawing = False
        pubPreviewMfd = ""
        MfPicCollection = collectOld
        If brb Then DeleteObject(brb)
        Me.UseWaitCursor = False
        If Err.Number Then
            GMsgBox("すべてのファイルの読み込みを完了できませんでした。<BR>[設定]メニューの[機能のオプション]コマンドで、[プレビューして開くときにピクチャーも読み込む]がチェックされているときは、チェックを外して実行してみてください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
        End If
        ' An error or a stop leaves k below j; the range and position are then taken from the last
        ' file reached, which the error path skipped above.
        If k < j Then
            vVal = (k \ nDiv) - (PagesY - 1)
            If vVal < 0 Then vVal = 0
            SetVScrollRange(0, vVal)
            SetVScrollPos(vVal)
        End If
    End Sub

    ''' <summary>
    ''' Moves the panel's native scroll thumb; the last argument of 1 makes SetScrollInfo redraw the
    ''' bar. cbSize must hold the structure size for the Win32 call.
    ''' </summary>
    Private Sub SetVScrollPos(ByVal nPos As Int32)
        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 12 'SIF_POS Or SIF_DISABLENOSCROLL
            .nPos = nPos
        End With
        SetScrollInfo(Panel1.Handle.ToInt32(), SB_VERT, iVScroll, 1)
    End Sub

    ''' <summary>
    ''' Sets the scroll range in rows: a range of 0 to 3 lets the panel scroll three rows down.
    ''' </summary>
    Private Sub SetVScrollRange(ByVal nMin As Int32, ByVal nMax As Int32)
        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 9 'SIF_RANGE Or SIF_DISABLENOSCROLL
            .nMin = 0
            .nMax = nMax
        End With
        SetScrollInfo(Panel1.Handle.ToInt32(), SB_VERT, iVScroll, 1)
    End Sub

    ''' <summary>
    ''' Disposes every cached thumbnail and saves the sort mode, which Load reads back next time.
    ''' </summary>
    Private Sub frmFolderView_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Int32
        If bmpPage IsNot Nothing Then
            For i = 0 To UBound(bmpPage)
                If bmpPage(i).bmp IsNot Nothing Then
                    bmpPage(i).bmp.Dispose()
                    bmpPage(i).bmp = Nothing
                End If
            Next
        End If
        bmpPage = Nothing
        SaveSetting("メタファイル コンポーザ", "Setting", "PageSortMode", nSortMode)
    End Sub

    ''' <summary>
    ''' Moves the selection by column Xpos and row YPos, opens, deletes or pages through the
    ''' selected file, and asks before stopping the listing on ESC. nMaxVInPage is the number of
    ''' whole rows that fit. Up and Down scroll one row when the selection leaves the visible rows;
    ''' Left and Right stay within the row.
    ''' </summary>
    Private Sub frmFolderView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim Xpos As Int32
        Dim YPos As Int32
        Dim addpos As Int32
        Dim nMaxVInPage As Int32
        Xpos = PreviewSelIndex Mod nDiv
        YPos = PreviewSelIndex \ nDiv
        nMaxVInPage = Int(Panel1.ClientSize.Height \ Int(Panel1.ClientSize.Width \ nDiv))

        Select Case e.KeyCode
            Case Keys.Escape
                If PreviewDrawing Then
                    If GMsgBox("フォルダの一覧を中止しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then
                        PreviewDrawing = False
                        Exit Sub
                    End If
                End If
            Case Keys.Up
                ' Same column one row up; from row 0 addpos is negative and nothing changes.
                addpos = Xpos + nDiv * (YPos - 1)

                If addpos >= 0 Then
                    PreviewSelIndex = addpos
                    If addpos < PreviewTopIndex Then
                        VScrollDec()
                    Else
                        Panel1.Refresh()
                    End If
                    Exit Sub
                End If
            Case Keys.Down
                addpos = Xpos + nDiv * (YPos + 1)
                If addpos <= PreviewMaxIndex Then
                    PreviewSelIndex = addpos
                    ' Scrolls when the new row lies past the last visible row: with nDiv 6, top 0
                    ' and 4 rows visible, moving from index 20 (row 3) to 26 (row 4) gives 3 + 2 >
                    ' 0 + 4.
                    If YPos + 2 > PreviewTopIndex \ nDiv + nMaxVInPage Then
                        VScrollInc()
                    Else
                        Panel1.Refresh()
                    End If
                    Exit Sub
                End If
            Case Keys.Left
                If Xpos > 0 Then
                    addpos = Xpos - 1 + nDiv * YPos
                    If (addpos <= PreviewMaxIndex) Then
                        PreviewSelIndex = addpos
                        Panel1.Refresh()
                        Exit Sub
                    End If
                End If
            Case Keys.Right
                If Xpos < nDiv - 1 Then
                    addpos = Xpos + 1 + nDiv * YPos
                    If addpos >= 0 And addpos <= PreviewMaxIndex Then
                        PreviewSelIndex = addpos
                        Panel1.Refresh()
                        Exit Sub
                    End If
                End If
            Case Keys.Delete
                DoFileDelete()
                Exit Sub
            Case Keys.Enter, Keys.Return
                DoFileOpen()
                Exit Sub
            Case Keys.F10
                If e.Shift Then
                    ' Shift+F10 opens the context menu inside the selected cell, 0.8 of a cell
                    ' into its column and row, counted from the top index.
                    Dim xp As Int32 = CInt2((((PreviewSelIndex - PreviewTopIndex) Mod nDiv) + 0.8) * (Panel1.ClientSize.Width \ nDiv))
                    Dim yp As Int32 = CInt2((((PreviewSelIndex - PreviewTopIndex) \ nDiv) + 0.8) * (Panel1.ClientSize.Width \ nDiv))
                    MenuFolderView.Show(Panel1, xp, yp)
                    Exit Sub
                End If
            Case Keys.N
                DoPageNext()
            Case Keys.B
                DoPagePrev()
            Case Keys.O
                DoFileOpen()

        End Select
    End Sub

    ''' <summary>
    ''' Restores the saved sort mode, starts with no thumbnails to show, and adds the vertical
    ''' scroll style to Panel1 so the panel carries the native scroll bar that the SetScrollInfo
    ''' calls drive.
    ''' </summary>
    Private Sub frmFolderView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim OldStyle As Int32
        Dim hWnd As Int32

        nSortMode = CInt2(Microsoft.VisualBasic.GetSetting("メタファイル コンポーザ", "Setting", "PageSortMode", CStr(0)))
        PreviewMaxIndex = -1

        hWnd = Panel1.Handle.ToInt32()
        OldStyle = GetWindowLongA(hWnd, GWL_STYLE)
        SetWindowLongA(hWnd, GWL_STYLE, OldStyle Or WS_VSCROLL)
    End Sub


    ''' <summary>
    ''' A positive Delta (wheel turned away from the user) scrolls up one row.
    ''' </summary>
    Private Sub frmFolderView_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If e.Delta > 0 Then
            VScrollDec()
        Else
            VScrollInc()
        End If
    End Sub

    Private Sub frmFolderView_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Panel1 takes the whole client area; the cell size comes from its width.
        Panel1.SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)

    End Sub

    ''' <summary>
    ''' A left double click opens the selection in the main window: the full path goes into the Tag
    ''' of frmMain.timFolderView, that timer is enabled, and this dialog closes. Ignored while the
    ''' listing runs.
    ''' </summary>
    Private Sub Panel1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.DoubleClick
        '選択ファイルをroomに読み込む
        If MouseButton = Windows.Forms.MouseButtons.Left Then
            If (bmpPage Is Nothing) = False Then
                If Not PreviewDrawing Then
                    If PreviewSelIndex >= 0 Then
                        frmMain.timFolderView.Tag = IO.Path.Combine(Folder0(), bmpPage(PreviewSelIndex).fname)
                        frmMain.timFolderView.Enabled = True
                        Me.Close()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hit test: each cell is width \ nDiv pixels square, counted from PreviewTopIndex. With a
    ''' 900-pixel panel, nDiv 6 and top 12, a press at 320,170 is column 2, row 1, index 12 + 2 + 6
    ''' = 20. A press past the last thumbnail clears the selection.
    ''' </summary>
    Private Sub Panel1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        Dim x As Int32
        Dim y As Int32
        x = CInt2(Int(Panel1.ClientSize.Width / nDiv))
        y = x
        PreviewSelIndex = PreviewTopIndex + (e.X \ x) + nDiv * (e.Y \ y)

        If PreviewSelIndex > PreviewMaxIndex Then
            PreviewSelIndex = -1
        End If
        Panel1.Refresh()
        MouseButton = e.Button
    End Sub

    ''' <summary>
    ''' Draws cells left to right, row by row, from PreviewTopIndex. Each ready entry shows its
    ''' thumbnail (or a red cross when it has none), a red frame when selected and a sunken edge;
    ''' cells after PreviewMaxIndex are filled plain. The banner, when present, is drawn centred on
    ''' top.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        Dim XPage As Int32
        Dim YPage As Int32
        Dim Xp As Int32
        Dim Yp As Int32
        Dim xyy(3) As Int32   'TOP x,y
        Dim i As Int32, j As Int32

        Dim index As Int32

        Dim xx, xy As Int32
        If (bmpPage Is Nothing) = False Then
            If PreviewMaxIndex < 0 Then
                Exit Sub
            End If
            If PreviewTopIndex > PreviewMaxIndex Then
                Exit Sub
            End If
            Xp = Panel1.ClientSize.Width
            Yp = Panel1.ClientSize.Height

            XPage = CInt2(Int(Xp / nDiv))

            YPage = XPage

            Dim hBrush As Int32
            hBrush = CInt(BF_RECT)

            index = PreviewTopIndex
            With e.Graphics

                Do
                    xyy(0) = i * XPage
                    xyy(1) = j * YPage
                    xyy(2) = xyy(0) + XPage
                    xyy(3) = xyy(1) + YPage
                    If index <= PreviewMaxIndex Then
                        If bmpPage(index).bmp IsNot Nothing Then
                            .DrawImage(bmpPage(index).bmp, xyy(0) + 2, xyy(1) + 2)
                        Else
                            .DrawLine(Pens.Red, xyy(0), xyy(1), xyy(2), xyy(3))
                            .DrawLine(Pens.Red, xyy(0), xyy(3), xyy(2), xyy(1))

                        End If
                        If index = PreviewSelIndex Then
                            .DrawRectangle(Pens.Red, Rectangle.FromLTRB(xyy(0) + 2, xyy(1) + 2, xyy(2) - 3, xyy(3) - 3))
                        End If

                        ' Each GetHdc is paired with ReleaseHdc before the next GDI+ call on the
                        ' same Graphics.
                        DrawEdge(.GetHdc.ToInt32, xyy(0), EDGE_SUNKEN, BF_RECT)
                        .ReleaseHdc()
                    Else
                        FillRect(.GetHdc.ToInt32, xyy(0), hBrush + 1)
                        .ReleaseHdc()
                    End If
                    i += 1
                    If i = nDiv Then
                        i = 0
                        j += 1
                    End If
                    index += 1
                Loop While (j <= Yp)

                If bmpMessage IsNot Nothing Then
                    xx = CInt2((.VisibleClipBounds.Width - bmpMessage.Width) / 2)
                    xy = CInt2((.VisibleClipBounds.Height - bmpMessage.Height) / 2)
                    .DrawImageUnscaled(bmpMessage, xx, xy)
                End If
            End With
        End If
    End Sub

    Private Sub Panel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Click
        If MouseButton = Windows.Forms.MouseButtons.Left Then
            '作業中止確認
            If PreviewDrawing Then
                If GMsgBox("一覧を中止しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
                Else
                    PreviewDrawing = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Computes a new position for each kind of scroll event and lets SetScrollInfo clamp it to the
    ''' range. The clamped value is read back and its row becomes the top of the grid.
    ''' </summary>
    Private Sub Panel1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Panel1.Scroll
        Dim iBar As Int32
        iBar = Panel1.Handle.ToInt32
        With iVScroll

            .cbSize = Len(iVScroll)
            .fMask = 28 'SIF_POS Or SIF_DISABLENOSCROLL Or SIF_TRACKPOS
            GetScrollInfo(iBar, SB_VERT, iVScroll)

            Select Case e.Type
                Case ScrollEventType.First
                    .nPos = .nMin
                Case ScrollEventType.Last
                    .nPos = .nMax
                Case ScrollEventType.SmallDecrement
                    .nPos = .nPos - 1
                Case ScrollEventType.SmallIncrement
                    .nPos = .nPos + 1
                Case ScrollEventType.LargeDecrement
                    Dim iVert As Int32
                    ' A page step is a quarter of nPage minus one, but never less than 1.
                    iVert = CInt2(Int(.nPage / 4) - 1)
                    If iVert < 1 Then
                        iVert = 1
                    End If
                    .nPos = .nPos - iVert
                Case ScrollEventType.LargeIncrement
                    Dim iVert As Int32
                    iVert = CInt2(Int(.nPage / 4) - 1)
                    If iVert < 1 Then
                        iVert = 1
                    End If
                    .nPos = .nPos + iVert
                Case ScrollEventType.ThumbPosition, ScrollEventType.ThumbTrack
                    .nPos = .nTrackPos
            End Select

            SetScrollInfo(iBar, SB_VERT, iVScroll, 1)
            GetScrollInfo(iBar, SB_VERT, iVScroll)
            ' The top index is a whole row: position 3 with nDiv 6 gives 18.
            PreviewTopIndex = .nPos * nDiv
        End With
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Radio-checks the current sort mode and enables open, delete and paging only when something
    ''' is selected; the previous-page item also needs a page above 0.
    ''' </summary>
    Private Sub MenuFolderView_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MenuFolderView.Opening
        Dim i As Int32
        For i = 0 To 4
            MenuRadioCheck(MenuSort(i), i = nSortMode)
        Next
        MenuOpen.Enabled = (PreviewSelIndex >= 0)
        MenuDelete.Enabled = (PreviewSelIndex >= 0)
        If PreviewSelIndex >= 0 Then
            MenuPageNext.Enabled = True
            MenuPagePrev.Enabled = (bmpPage(PreviewSelIndex).displaypage > 0)
        Else
            MenuPageNext.Enabled = False
            MenuPagePrev.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-sorts the drawn entries only when the mode actually changes.
    ''' </summary>
    Private Sub MenuSort_Name_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSort_Name.Click
        If nSortMode = 0 Then Exit Sub
        nSortMode = 0
        DoSort()
    End Sub

    Private Sub MenuSort_FromOld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSort_FromOld.Click
        If nSortMode = 1 Then Exit Sub
        nSortMode = 1
        DoSort()
    End Sub

    Private Sub MenuSort_FromNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSort_FromNew.Click
        If nSortMode = 2 Then Exit Sub
        nSortMode = 2
        DoSort()
    End Sub

    Private Sub MenuSort_FromSmall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSort_FromSmall.Click
        If nSortMode = 3 Then Exit Sub
        nSortMode = 3
        DoSort()
    End Sub

    Private Sub MenuSort_FromLarge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSort_FromLarge.Click
        If nSortMode = 4 Then Exit Sub
        nSortMode = 4
        DoSort()
    End Sub


    Private Sub MenuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
        DoFileOpen()
    End Sub

    ''' <summary>
    ''' Asks where to open the selection. Choice 0 hands the path to the main window, as a double
    ''' click does; choice 1 starts this program again with the file; cancel does nothing.
    ''' </summary>
    Private Sub DoFileOpen()
        If PreviewSelIndex >= 0 Then
            Select Case ChooseBox("ファイルを開く", New Object() {"現在のメタファイルコンポーザに読み込む(&C)*", "新しくメタファイルコンポーザを起動して開く(&N)", "キャンセル#"})
                Case 0
                    frmMain.timFolderView.Tag = IO.Path.Combine(Folder0(), bmpPage(PreviewSelIndex).fname)
                    frmMain.timFolderView.Enabled = True
                    Me.Close()
                Case 1
                    RunExeWithDoc(System.Windows.Forms.Application.ExecutablePath, IO.Path.Combine(Folder0(), bmpPage(PreviewSelIndex).fname), 1)
            End Select
        End If
    End Sub

    Private Sub MenuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDelete.Click
        DoFileDelete()
    End Sub

    ''' <summary>
    ''' Deletes the selected file after confirmation, then its .mfd companion, and removes the entry
    ''' from the grid. On Error Resume Next lets the Exists check after the delete decide what
    ''' follows.
    ''' </summary>
    Private Sub DoFileDelete()
        On Error Resume Next
        If PreviewSelIndex < 0 Then Exit Sub
        Dim RealFile As String = Folder0() & "\" & bmpPage(PreviewSelIndex).fname
        Dim bRet As MsgBoxResult
        bRet = GMsgBox(RealFile & "<BR 2>このファイルを削除します。削除すると元に戻せません。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "ファイルの削除", My.Resources.CUR_TRASH, 0)
        If bRet = MsgBoxResult.Cancel Then Exit Sub
        System.IO.File.Delete(RealFile)
        ' A file that could not be deleted (read-only, or open in another program) keeps its
        ' thumbnail.
        If System.IO.File.Exists(RealFile) Then Exit Sub
        ' The name ends in mfx, so replacing its last three characters gives the companion name.
        Dim MfdFile As String = Microsoft.VisualBasic.Left$(RealFile, Microsoft.VisualBasic.Len(RealFile) - 3) & "mfd"
        If System.IO.File.Exists(MfdFile) Then System.IO.File.Delete(MfdFile)
        Dim i As Int32
        ' Shifts later entries down over the deleted one: with entries 0 to 4 and entry 2 deleted,
        ' 3 and 4 move to 2 and 3, and PreviewMaxIndex becomes 3.
        If PreviewMaxIndex > 0 Then
            For i = PreviewSelIndex To PreviewMaxIndex - 1
                bmpPage(i) = bmpPage(i + 1)
            Next i
        End If
        PreviewMaxIndex -= 1
        ' Deleting the last thumbnail leaves nothing selected, as a click past the last one does.
        If PreviewSelIndex > PreviewMaxIndex Then PreviewSelIndex = -1
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' An empty result from the folder dialog keeps the current folder; otherwise the grid is
    ''' rebuilt for the new one.
    ''' </summary>
    Private Sub MenuChangeDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuChangeDir.Click
        On Error Resume Next
        Dim s As String
        s = BrowseForFolder(Me, "ディレクトリを指定してください。", Folder0(), False)
        If Len(s) > 0 Then
            Folder = s
            DrawFolder()
        End If
    End Sub

    ''' <summary>
    ''' Scrolls up one row: reads the position, steps it, lets SetScrollInfo clamp it and reads it
    ''' back, so at the top it stays 0.
    ''' </summary>
    Public Sub VScrollDec()
        Dim iBar As IntPtr = Panel1.Handle
        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 12
            GetScrollInfo(iBar.ToInt32, SB_VERT, iVScroll)
            .nPos -= 1
            SetScrollInfo(iBar.ToInt32, SB_VERT, iVScroll, 1)
            GetScrollInfo(iBar.ToInt32, SB_VERT, iVScroll)
            PreviewTopIndex = .nPos * nDiv
        End With
        Panel1.Refresh()

    End Sub

    ''' <summary>
    ''' Scrolls down one row in the same way; the end of the range limits it.
    ''' </summary>
    Public Sub VScrollInc()
        Dim iBar As IntPtr = Panel1.Handle
        With iVScroll
            .cbSize = Len(iVScroll)
            .fMask = 12
            GetScrollInfo(iBar.ToInt32, SB_VERT, iVScroll)
            .nPos += 1
            SetScrollInfo(iBar.ToInt32, SB_VERT, iVScroll, 1)
            GetScrollInfo(iBar.ToInt32, SB_VERT, iVScroll)
            PreviewTopIndex = .nPos * nDiv
        End With
        Panel1.Refresh()
    End Sub

    Private Sub MenuPageNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPageNext.Click
        DoPageNext()
    End Sub

    ''' <summary>
    ''' Renders the next page of the selected file into its thumbnail. displaypage is advanced
    ''' before CreatePageBmp reads it and put back, with a message, when that page does not exist.
    ''' Errors are swallowed, and the work bitmap, brush and shared picture collection are released
    ''' or restored either way.
    ''' </summary>
    Private Sub DoPageNext()
        If PreviewSelIndex >= 0 Then
            Me.UseWaitCursor = True
            Dim cols As Collection
            Dim page_w As Single
            Dim page_h As Single
            Dim bmpWork As Bitmap
            Dim brb As Int32
            Dim displaypage As Int32
            cols = MfPicCollection

            Try
                page_w = CInt2(Int(Panel1.ClientSize.Width / nDiv))
                page_h = page_w
                bmpWork = New Bitmap(CInt2(page_w - 4), CInt2(page_h - 4))
                brb = CreateSolidBrush(16777215)
                displaypage = bmpPage(PreviewSelIndex).displaypage
                bmpPage(PreviewSelIndex).displaypage = displaypage + 1
                If CreatePageBmp(Folder0(), PreviewSelIndex, bmpWork, brb) Then
                    Me.Refresh()
                Else
                    bmpPage(PreviewSelIndex).displaypage = displaypage
                    GMsgBox("このファイルに次のページはありません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If
            Catch ex As Exception
            End Try
            If bmpWork IsNot Nothing Then
                bmpWork.Dispose()
                bmpWork = Nothing
            End If
            If brb Then DeleteObject(brb)
            MfPicCollection = cols
            Me.UseWaitCursor = False
        End If
    End Sub


    Private Sub MenuPagePrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPagePrev.Click
        DoPagePrev()
    End Sub

    ''' <summary>
    ''' Renders the page before the shown one, following the same steps as DoPageNext; page 0 has
    ''' nothing before it and returns at once.
    ''' </summary>
    Private Sub DoPagePrev()
        If PreviewSelIndex >= 0 Then
            Me.UseWaitCursor = True
            Dim cols As Collection
            Dim page_w As Single
            Dim page_h As Single
            Dim bmpWork As Bitmap
            Dim brb As Int32
            Dim displaypage As Int32
            displaypage = bmpPage(PreviewSelIndex).displaypage
            If displaypage = 0 Then
                Me.UseWaitCursor = False
                Exit Sub
            End If
            cols = MfPicCollection

            Try
                page_w = CInt2(Int(Panel1.ClientSize.Width / nDiv))
                page_h = page_w
                bmpWork = New Bitmap(CInt2(page_w - 4), CInt2(page_h - 4))
                brb = CreateSolidBrush(16777215)
                bmpPage(PreviewSelIndex).displaypage = displaypage - 1
                CreatePageBmp(Folder0(), PreviewSelIndex, bmpWork, brb)
                Me.Refresh()
            Catch ex As Exception
            End Try
            If bmpWork IsNot Nothing Then
                bmpWork.Dispose()
                bmpWork = Nothing
            End If
            If brb Then DeleteObject(brb)
            MfPicCollection = cols
            Me.UseWaitCursor = False
        End If

    End Sub

    ''' <summary>
    ''' Edits the saved column count and the dialog's width and height ratios as one comma-separated
    ''' line. One value sets the columns; two set the columns and both ratios from the second; three
    ''' set each. Values out of range keep the current setting, and four or more values save
    ''' nothing. Example: "8,0.5" gives 8 columns and 0.5 for width and height; "12,0.5,0.9" keeps
    ''' the columns and sets 0.5 and 0.9.
    ''' </summary>
    Private Sub MenuDialogSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDialogSetting.Click
        '現在の設定を取り出す
        Const CGetSetting = ","
        ' This local shadows the nDiv field, so the open grid keeps its layout until the dialog is
        ' shown again.
        Dim nDiv As Int32
        Dim fWidth As Single
        Dim fHeight As Single

        nDiv = CInt2(Microsoft.VisualBasic.GetSetting("メタファイル コンポーザ", "Setting", "FolderDlgDiv", CStr(6)))
        fWidth = CSng(Microsoft.VisualBasic.GetSetting("メタファイル コンポーザ", "Setting", "FolderDlgWidth", CStr(0.8)))

        fHeight = CSng(Microsoft.VisualBasic.GetSetting("メタファイル コンポーザ", "Setting", "FolderDlgHeight", CStr(0.8)))
        Dim Linetxt As String = CStr(nDiv) & CGetSetting & CStr(fWidth) & CGetSetting & CStr(fHeight)
        Const sMsg = "プレビューダイアログの横の分割数(4～10)、<BR>横幅(画面に対する比 0.2～1.0)、<BR>高さ(画面に対する比 0.2～1.0)<BR>をカンマで区切って入力してください。<BR>設定は次回のダイアログ表示から有効になります。"
        Const sTitle = "ダイアログの設定"


        Dim sLine As String
        sLine = Narrow(GInputBox(Nothing, sMsg, sTitle, Linetxt, "", "", False))
        ' An empty answer changes nothing.
        If Len(sLine) = 0 Then Exit Sub

        Dim s() As String

        s = Split(sLine, CGetSetting)
        Select Case UBound(s)
            Case 0
                If 4 <= Val(s(0)) And Val(s(0)) <= 10 Then nDiv = CInt2(Val(s(0)))
            Case 1
                If 4 <= Val(s(0)) And Val(s(0)) <= 10 Then nDiv = CInt2(Val(s(0)))
                If 0.2 <= Val(s(1)) And Val(s(1)) <= 1 Then
                    fWidth = CSng(Val(s(1)))
                    fHeight = fWidth
                End If
            Case 2
                If 4 <= Val(s(0)) And Val(s(0)) <= 10 Then nDiv = CInt2(Val(s(0)))
                If 0.2 <= Val(s(1)) And Val(s(1)) <= 1 Then fWidth = CSng(Val(s(1)))
                If 0.2 <= Val(s(2)) And Val(s(2)) <= 1 Then fHeight = CSng(Val(s(2)))
            Case Else
                Exit Sub
        End Select
        SaveSetting("メタファイル コンポーザ", "Setting", "FolderDlgDiv", CStr(nDiv))
        SaveSetting("メタファイル コンポーザ", "Setting", "FolderDlgWidth", CStr(fWidth))
        SaveSetting("メタファイル コンポーザ", "Setting", "FolderDlgHeight", CStr(fHeight))
    End Sub
End Class
