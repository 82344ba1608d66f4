' Redraws the current drawing page into the off-screen GDI bitmap hbmCanvas and shows the result
' in picCanvas. Redraw selects that bitmap into a memory DC and paints in this order: page
' background, optional background image, master-page figures, the leading backmost figures, the
' grid, the remaining top-level figures, linked-cell highlights and selection markers. It then
' turns the bitmap into picCanvas.Image and overlays the guidelines and the active-object name
' label. bSuppressRedraw and bRedrawing block overlapping or unwanted redraws. The grid fields are
' shared by the line grid, the dot grid and the guide snapping helpers.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Win32APIs"
	Private Declare Function Rectangle Lib "gdi32" (ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
	
	''' <summary>
	''' Points and per-polyline counts are passed ByRef as Integer; Redraw supplies the first
	''' elements of lpGrid and lppt as the start of each block.
	''' </summary>
	Private Declare Function PolyPolyline Lib "gdi32" (ByVal hdc As Integer, ByRef lppt As Integer, ByRef lpdwPolyPoints As Integer, ByVal ccount As Integer) As Integer
	
	''' <summary>
	''' Tick values are milliseconds; Redraw subtracts the start tick from the end tick to time one
	''' redraw.
	''' </summary>
	Private Declare Function GetTickCount Lib "kernel32" () As Integer
#End Region
#Region "Controls"
    Friend WithEvents picName As System.Windows.Forms.PictureBox
#End Region
#Region "Other Private Vars"
	Private bAutoSyncThumbnail As Boolean '自動でサムネイル画面を更新
	Private bSuppressRedraw As Boolean '再描画を抑止するフラグ
	Private bRedrawing As Boolean '描画中フラグ
	''' <summary>
	''' Holds the start tick while drawing, the elapsed milliseconds after a successful redraw, and
	''' 0 after the error handler runs.
	''' </summary>
	Private nRedrawTick As Integer '描画開始時のTickCount値
	''' <summary>
	''' GDI bitmap handle that every pass draws into; 0 makes Redraw show the memory message and
	''' stop, and a render failure deletes the bitmap and sets it back to 0.
	''' </summary>
	Private hbmCanvas As Integer
	Private nGridSize As Integer
	''' <summary>
	''' 1 draws grid lines from lpGrid with PolyPolyline, 2 draws one dot every nGridSize page
	''' units, and any other value draws no grid.
	''' </summary>
	Private nGridShow As Integer
	Private nGrid As Integer '点列数
	Private bGridAlign As Boolean
	''' <summary>
	''' Point coordinates for all grid polylines, read by PolyPolyline as one block starting at
	''' element (0,0).
	''' </summary>
	Private lpGrid(,) As Integer
	Private lppt() As Integer '各点列の点数
	Private bShowActiveName As Boolean
	''' <summary>
	''' Works with bSkipMarker in Redraw: skip without off draws markers of unselected items, skip
	''' with off draws none, off alone draws only selected items, and neither draws every item.
	''' </summary>
	Private bOffMarker As Boolean
	''' <summary>
	''' Set after each successful redraw to the inverse of the page background colour, computed by
	''' ColInv.
	''' </summary>
	Private DrawForeColor As Integer
	Private bSkipMarker As Boolean
	''' <summary>
	''' When set, every invisible item that is rendered also gets its Shadow drawn.
	''' </summary>
	Private bDrawShadow As Boolean
#End Region
#Region "Drop Shadow & Background image variables"
	Private imgBackground As Image
	''' <summary>
	''' With bmpAdjustCanvas the image is stretched to the canvas width, and also to its height
	''' unless bmpIsotropic keeps the aspect ratio; otherwise bmpZoomW and bmpZoomH are percentages
	''' of the image's own size.
	''' </summary>
	Private bmpIsotropic As Boolean
	Private bmpAdjustCanvas As Boolean
	Private bmpLeft As Integer
	Private bmpTop As Integer
	Private bmpZoomW As Single
	Private bmpZoomH As Single
	''' <summary>
	''' Hides the background image without releasing imgBackground.
	''' </summary>
	Private bBackBmpInvisible As Boolean
#End Region
#Region "GuideLine Subs"

	'ガイドラインの初期位置を定める
	Private Sub InitGuide()

        Dim d1 As Single, d2 As Single
		Dim rc As Size

		'初期位置
        rc = picHome.ClientSize
        ' The guide starts at the centre of whichever is smaller, canvas or visible client area;
        ' for a client 800 wide and a canvas 600 wide, d1 = 300.
        If rc.Width > CanvasWidth Then
            d1 = 0.5 * CanvasWidth
        Else
            d1 = 0.5 * rc.Width
        End If
        If rc.Height > CanvasHeight Then
            d2 = 0.5 * CanvasHeight
        Else
            d2 = 0.5 * rc.Height
        End If

        AdjustToGrid(d1, d2)
        SetGuidePos(d1, d2)

    End Sub

    ''' <summary>
    ''' Rounds each coordinate to the nearest multiple of nGridSize and does nothing while
    ''' bGridAlign is off. A remainder of exactly half a cell rounds down because the test is
    ''' strict: with nGridSize 10, 15 gives 10 and 16 gives 20. Int floors, so -4 gives i = -10, and
    ''' 6 &gt; 5 gives 0.
    ''' </summary>
    Private Sub AdjustToGrid(ByRef X As Single, ByRef Y As Single)
        Dim r As Single, i As Single, j As Single

        If bGridAlign = False Then Exit Sub

        r = CSng(nGridSize * 0.5)
        i = nGridSize * Int(X / nGridSize)
        If X - i > r Then
            X = i + nGridSize
        Else
            X = i
        End If
        j = nGridSize * Int(Y / nGridSize)
        If Y - j > r Then
            Y = j + nGridSize
        Else
            Y = j
        End If
    End Sub
#End Region

    '図面の再描画
    Public Overloads Sub Redraw(Optional ByVal bNoThumnailRedraw As Boolean = False)
        ' lpExtra, lpStyle and lpFlags start unset and are passed by reference to every Render
        ' call, so they are shared by all items in one redraw.
        Dim Item As MfMake
        Dim lpExtra(,) As Single
        Dim lpStyle() As Byte
        Dim lpFlags As Integer
        Dim hPen, hOldPen As Integer
        Dim hStock As Integer
        Dim hDC As Integer
        Dim i, j As Integer
        Dim cName As String
        Dim bBelow As Boolean
        Dim x, y As Integer
        Dim xm, ym As Integer
        Dim p As New MfPageObj

        On Error GoTo E_Exit

        ' Every exit path below, including the error handler, clears bRedrawing; an exit that
        ' skipped this would block all later redraws.
        If bSuppressRedraw OrElse bRedrawing Then Exit Sub
        bRedrawing = True
        nRedrawTick = GetTickCount()

        ' The canvas is cleared before the bitmap check, so it is left blank when hbmCanvas is
        ' missing.
        PCls()
        If hbmCanvas = 0 Then
            GMsgBox("メモリ不足のためページを正しく表示できません。<BR>ファイルを分割するなどしてください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            bRedrawing = False
            Exit Sub
        End If
        ' Canvas size in pixels at the current zoom; a 1000x700 page at ZoomCanvas 1.5 gives
        ' 1500x1050.
        xm = CInt2(ZoomCanvas * CanvasWidth)
        ym = CInt2(ZoomCanvas * CanvasHeight)

        pubRenderMetafile = False
        pubRenderScaling = ZoomCanvas
        ' Selecting hbmCanvas into a memory DC sends all GDI drawing into the bitmap; hStock is
        ' kept so the original object can be reselected before DeleteDC.
        hDC = CreateCompatibleDC(0)
        hStock = SelectObject(hDC, hbmCanvas)

        BackgroundPaint(hDC, MfCollection(MfPage), 0, 0, xm, ym)

        'Draw backgound image if enabled
        If bBackBmpInvisible = False Then
            If imgBackground IsNot Nothing Then
                Dim w, h As Integer
                w = imgBackground.Width
                h = imgBackground.Height
                Using g As Graphics = Graphics.FromHdc(CType(hDC, IntPtr))
                    ' Isotropic fit keeps the width at xm and scales the height: xm 1500 with a
                    ' 400x300 image gives 1500x1125, which may differ from ym. Without fitting,
                    ' bmpZoomW 50, width 400 and zoom 1.5 give 300 pixels.
                    If bmpAdjustCanvas Then
                        If bmpIsotropic Then
                            g.DrawImage(imgBackground, New RectangleF(ZoomCanvas * bmpLeft, ZoomCanvas * bmpTop, xm, CSng(xm * h / w)))
                        Else
                            g.DrawImage(imgBackground, New RectangleF(ZoomCanvas * bmpLeft, ZoomCanvas * bmpTop, xm, ym))
                        End If
                    Else
                        g.DrawImage(imgBackground, New RectangleF(ZoomCanvas * bmpLeft, ZoomCanvas * bmpTop, ZoomCanvas * w * (bmpZoomW / 100), ZoomCanvas * h * (bmpZoomH / 100)))
                    End If
                End Using
            End If
        End If

        '作図に先だって、マスターの範囲を描く
        If MfCollection(MfPage).Master = False Then
            ' Only a non-master page draws master content, and it draws every master page's
            ' top-level items beneath its own figures; a render error ends the loop for that
            ' master page only.
            For j = 0 To MfPageMax
                If MfCollection(j).Master Then
                    For Each Item In MfCollection(j)
                        With Item
                            If .NoParent Then
                                If .Render(hDC, lpExtra, lpStyle, lpFlags, False) = ErrorOccurred.ERROR_OCCURRED Then Exit For
                                If .Invisible Then
                                    If bDrawShadow Then
                                        .Shadow(hDC)
                                    End If
                                End If
                            End If
                        End With
                    Next
                End If
            Next
        End If

        '図形の描画
        bBelow = True
        ' The first pass draws only the leading run of backmost top-level items, below the grid.
        ' The first top-level item that is not backmost ends the run, and each later item has
        ' Backmost cleared so that the second pass draws it. Child items neither end the run nor
        ' get drawn. Line markers and data-source items are removed instead of drawn.
        For Each Item In MfCollection(MfPage)
            If bBelow Then
                If Item.NoParent Then
                    If Item.Backmost Then
                        If Item.IsLineMarker OrElse Item.FigType = FigTypeConstants.FIG_DATASOURCE Then
                            RemoveMfItem(Item, False)
                        Else
                            If Item.Render(hDC, lpExtra, lpStyle, lpFlags, False) = ErrorOccurred.ERROR_OCCURRED Then
                                Exit For
                            End If
                            If Item.Invisible Then
                                If bDrawShadow Then
                                    Item.Shadow(hDC)
                                End If
                            End If
                        End If
                    Else
                        bBelow = False
                    End If
                End If
            Else
                Item.Backmost = False 'しばらくの間の互換性のための処置
            End If
        Next Item

        'Grid描画
        If nGridShow = 1 Then
            hPen = CreatePen(0, 1, GridColorRGB())
            hOldPen = SelectObject(hDC, hPen)
            ' Draws nGrid polylines from the precomputed lpGrid/lppt data at the pixel positions
            ' stored there.
            PolyPolyline(hDC, lpGrid(0, 0), lppt(0), nGrid)
            DeleteObject(SelectObject(hDC, hOldPen))
        ElseIf nGridShow = 2 Then
            ' Dots sit at each multiple of nGridSize in page units, scaled to pixels; nGridSize 10
            ' at zoom 2 gives a dot every 20 pixels. Sizes of 1 or less and a False from DrawGrids
            ' skip the dots.
            If nGridSize > 1 Then
                If DrawGrids(hbmCanvas) Then
                    For j = 0 To CanvasHeight Step nGridSize
                        y = CInt2(ZoomCanvas * j)
                        For i = 0 To CanvasWidth Step nGridSize
                            x = CInt2(ZoomCanvas * i)
                            SetPixelV(hDC, x, y, GridColorRGB())
                        Next
                    Next
                End If
            End If
        End If

        '図形の描画の二段階目(pagearea, DBnote, DBpageといったフラットな描画が必要な図形)
        '現時点で描画されていないところが後で描画されることになる
        For Each Item In MfCollection(MfPage)
            With Item
                If .NoParent AndAlso .Backmost = False Then
                    ' A page-area item shows another page's image when FindPage finds the named
                    ' page, and otherwise draws a missing-page box at its zoomed bounds.
                    If .FundType = "pagearea" Then
                        If FindPage(.PageName) >= 0 Then
                            DrawPageImageBm(hDC, Item, 0, 0)
                        Else
                            .DrawMissingBox(hDC, CInt2(ZoomCanvas * .MinX()), CInt2(ZoomCanvas * .MinY()), CInt2(ZoomCanvas * .MaxX()), CInt2(ZoomCanvas * .MaxY()))
                        End If
                    ElseIf .IsLineMarker OrElse .FigType = FigTypeConstants.FIG_DATASOURCE Then
                        RemoveMfItem(Item, False)
                    Else
                        ' The first item whose Render fails is collected in p and ends the pass,
                        ' so the items after it stay undrawn.
                        If .Render(hDC, lpExtra, lpStyle, lpFlags, False) = ErrorOccurred.ERROR_OCCURRED Then
                            p.Add(Item, Nothing, Nothing, Nothing)
                            Exit For
                        End If
                        If .Invisible Then
                            If bDrawShadow Then
                                .Shadow(hDC)
                            End If
                        End If
                    End If
                End If
            End With
        Next

        '描画エラーが発生した場合
        If p.Count > 0 Then
            SelectObject(hDC, hStock)
            DeleteDC(hDC)
            If picCanvas.Image IsNot Nothing Then
                picCanvas.Image.Dispose()
            End If
            picCanvas.Image = Image.FromHbitmap(CType(hbmCanvas, IntPtr))
            DeleteObject(hbmCanvas)
            hbmCanvas = 0
            For Each Item In p
                If Item Is MfActive Then
                    SetMfActive(Nothing, False)
                End If
                RemoveMfItem(Item, True)
                cName = cName & Item.GetNameJ & "<BR>"
            Next
            picName.Visible = False
            Application.DoEvents()
            GMsgBox(CStr(MfPage + 1) & "ページ<BR 2>" & cName & "<BR>この図形は描画エラーのため削除されました。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            pubRenderTarget = RenderTarget.RT_PictureBox
            pubErrorOccurred = False
            pubHideRectArea = False
            bRedrawing = False
            Exit Sub
        End If

        'Linked Cells hilight
        If pubLinkedCellsHilight Then
            If Not (MfActive Is Nothing) Then
                If MfActive.IsGroupLine Then
                    Dim cf As String = ""
                    Dim cc As MfMake
                    For Each cc In MfActive.Children
                        If cc.IsLinkedLine Then
                            If cc.XFuncStr <> cf Then
                                ShowHilight(hDC, cc.XFuncStr)
                                cf = cc.XFuncStr
                            End If
                            ShowHilight(hDC, cc.YFuncStr)
                        End If
                    Next cc
                ElseIf MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                    Select Case MfActive.FundType
                        Case "linksd"
                            ShowHilight(hDC, MfActive.XFuncStr)
                        Case "bargraph", "bunpu"
                            If Not String.IsNullOrEmpty(MfActive.LimZ1Str) Then
                                ShowHilight(hDC, MfActive.LimZ1Str)
                            End If
                        Case ""
                            If MfActive.IsGroupOf("bargraph") OrElse MfActive.IsGroupOf("bunpu") Then
                                Dim cc As MfMake
                                For Each cc In MfActive.Children
                                    If Not String.IsNullOrEmpty(cc.LimZ1Str) Then
                                        ShowHilight(hDC, cc.LimZ1Str)
                                    End If
                                Next cc
                            End If
                    End Select
                End If
            End If
        End If

        'マーカーを描く
        If bSkipMarker Then
            If bOffMarker = False Then
                For Each Item In MfCollection(MfPage)
                    If Item.Selected = False Then Item.ShowMarker(hDC)
                Next Item
            End If
        ElseIf bOffMarker = True Then
            For Each Item In MfCollection(MfPage)
                If Item.Selected Then Item.ShowMarker(hDC)
            Next Item
        Else
            For Each Item In MfCollection(MfPage)
                Item.ShowMarker(hDC)
            Next Item
        End If

        ' The DC is released before the bitmap becomes the picture's image; on this path hbmCanvas
        ' is kept and reused by the next Redraw.
        SelectObject(hDC, hStock)
        DeleteDC(hDC)
        hDC = 0
        If picCanvas.Image IsNot Nothing Then
            picCanvas.Image.Dispose()
        End If
        picCanvas.Image = Image.FromHbitmap(CType(hbmCanvas, IntPtr))

        '座標軸
        If pubGuideShow Then DrawGuidelines()
        ShowActiveObjectName()
        picCanvas.Refresh()

        DrawForeColor = ColInv(MfCollection(MfPage).BackColor)

        'サムネイル同時書き換え
        If bAutoSyncThumbnail Then
            If bNoThumnailRedraw = False Then
                RenderThumbnail()
            End If
        End If

        pubRenderTarget = RenderTarget.RT_PictureBox
        pubErrorOccurred = False
        pubHideRectArea = False
        ' Turns the start tick into the elapsed milliseconds of this redraw.
        nRedrawTick = GetTickCount() - nRedrawTick
        bRedrawing = False
        Exit Sub
' Releases the DC only if one was created and resets the shared render flags. It then sets the
' zoom to 100 through DoMenuZoom and reports the error text saved in cName. hbmCanvas is left as
' it is.
E_Exit:
        cName = Err.Description
        If hDC Then
            SelectObject(hDC, hStock)
            DeleteDC(hDC)
        End If
        pubRenderTarget = RenderTarget.RT_PictureBox
        pubErrorOccurred = False
        pubHideRectArea = False
        bRedrawing = False
        DoMenuZoom(100)
        picCanvas.Refresh()
        nRedrawTick = 0
        GMsgBox("描画中にエラーが発生しました。<BR>" & cName, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Treats c as red in the low byte, green in the next and blue in the third, and subtracts each
    ''' channel from 255. &amp;HFF8040 gives RGB(191, 127, 0); the top byte is ignored.
    ''' </summary>
    Private Function ColInv(ByVal c As Integer) As Integer
        Dim r, g, b As Integer
        r = 255 - (c And &HFF)
        g = 255 - ((c And &HFF00) \ &H100)
        b = 255 - ((c And &HFF0000) \ &H10000)
        ColInv = RGB(r, g, b)
    End Function

#Region "Active Object Name Label"
    ' アクティブオブジェクトを画面左上に表示
    ' gGivenはOwnerがpicCanvasでないGraphicsが与えられるとき
    Private Sub ShowActiveObjectName(Optional ByVal dx As Single = 0, Optional ByVal dy As Single = 0, Optional ByVal gGiven As Graphics = Nothing)

        Dim iCount As Integer
        Dim item As MfMake
        Dim s As String
        Dim sz As SizeF

        'アクティブオブジェクトの描画
        Dim rcDest As Rectangle ' 矩形の実際のサイズ(ピクセル単位)
        Dim rcSrc As Rectangle ' 矩形のキャプチャ時のサイズと位置

        ' The label appears only when bShowActiveName is on and the active item exists and is
        ' selected; iCount counts the selected top-level items for the "[n]" suffix. dx and dy
        ' shift the item's bounds in page units.
        If bShowActiveName AndAlso MfActive IsNot Nothing AndAlso MfActive.Selected Then

            For Each item In MfCollection(MfPage)
                With item
                    If .NoParent AndAlso .Selected Then iCount = iCount + 1
                End With
            Next item

            '名称抽出
            s = MfActive.GetNameJ
            If Not String.IsNullOrEmpty(s) Then
                '複数個選択のとき
                If iCount > 1 Then s = s & " [" & CStr(iCount) & "]"
                'テーブル貼り付け処理のアナウンス
                If iCount = 1 AndAlso MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso MfActive.FundType = "table" Then
                    s = s & ": Shiftキーを押してコピー範囲を指定"
                End If

                Using g As Graphics = picCanvas.CreateGraphics
                    sz = g.MeasureString(s, picName.Font)
                End Using
                ' The label is the measured text size plus 2 pixels, which leaves room for the
                ' 1-pixel text offset.
                rcDest.Width = CInt2(sz.Width + 2)
                rcDest.Height = CInt2(sz.Height + 2)

                '図形の上に
                If MfActive.MaxY() + dy + rcDest.Height * 0.5 >= CanvasHeight OrElse
                    ZoomCanvas * (MfActive.MaxY() + dy) + rcDest.Height * 0.5 + picCanvas.Top >= picHome.ClientSize.Height Then
                    ' When a label below the figure would pass the canvas bottom or the visible
                    ' area of picHome, it goes above MinY with a 2-unit gap; otherwise it sits 4
                    ' units below MaxY.
                    rcSrc = New Rectangle(CInt2(ZoomCanvas * (MfActive.MinX() + dx)), CInt2(ZoomCanvas * (MfActive.MinY() - 2 + dy) - rcDest.Height), rcDest.Width, rcDest.Height)
                Else
                    '通常の位置
                    rcSrc = New Rectangle(CInt2(ZoomCanvas * (MfActive.MinX() + dx)), CInt2(ZoomCanvas * (MfActive.MaxY() + 4 + dy)), rcDest.Width, rcDest.Height)
                End If

                ' The label bitmap is filled with ColorVisible of the item's typical colour. The
                ' canvas area beneath it is then drawn at 25% alpha (Matrix33 = 0.25) so the
                ' figure shows faintly through, and the text goes on top in the typical colour.
                Using BM As New Bitmap(rcDest.Width, rcDest.Height)

                    Using IA As New System.Drawing.Imaging.ImageAttributes()
                        Dim cm = New System.Drawing.Imaging.ColorMatrix() With {.Matrix00 = 1, .Matrix11 = 1, .Matrix22 = 1, .Matrix33 = 0.25, .Matrix44 = 1}
                        IA.SetColorMatrix(cm)

                        Using GC As Graphics = Graphics.FromImage(BM)
                            GC.Clear(Drawing.ColorTranslator.FromOle(ColorVisible(MfActive.GetTypicalColor)))
                            GC.DrawImage(picCanvas.Image, rcDest, rcSrc.Left, rcSrc.Top, rcSrc.Width, rcSrc.Height, GraphicsUnit.Pixel, IA)

                            Using br As New SolidBrush(Drawing.ColorTranslator.FromOle(MfActive.GetTypicalColor))
                                GC.DrawString(s, picName.Font, br, 1, 1)
                            End Using
                        End Using

                        ' With gGiven the label goes onto that surface; otherwise it is drawn into
                        ' picCanvas.Image itself and stays there until the image is replaced.
                        If gGiven IsNot Nothing Then
                            gGiven.DrawImage(BM, rcSrc.Left, rcSrc.Top)
                        Else
                            Using G2 As Graphics = Graphics.FromImage(picCanvas.Image)
                                G2.DrawImage(BM, rcSrc.Left, rcSrc.Top)
                            End Using
                        End If

                    End Using

                End Using

                Exit Sub
            End If
        End If
        ' Every case that draws no label ends here; the label is painted into images, and picName
        ' only supplies its Font.
        picName.Visible = False
    End Sub
#End Region

    'マーカー描画
    Private Sub RedrawMarker(ByVal phdc As Integer)
        ' Draws markers of the selected items onto the given DC; On Error Resume Next lets one
        ' failing item not stop the others.
        Dim item As MfMake

        On Error Resume Next
        For Each item In MfCollection(MfPage)
            With item
                If .Selected Then .ShowMarker(phdc)
            End With
        Next
    End Sub

End Class
