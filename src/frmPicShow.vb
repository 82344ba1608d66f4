''' <summary>
''' Displays one named metafile picture from MfPicCollection in a window whose caption is the lookup
''' key, and lets the user step to neighbouring pictures on the same page or to a picture with the
''' same bounds on another page. DrawImage renders the picture into a bitmap held by PictureBox1,
''' and builds a new bitmap when the old one is missing or no longer matches the box size. PicShow
''' and Search pick the next picture from MfCollection. When they find one, they update the caption
''' and the Page or Range fields, then force a redraw. Keys, menu items and a right-click popup all
''' route to these same navigation methods. Window bounds persist through the VB registry settings,
''' in twips, between Load and FormClosing.
''' </summary>
Public Class frmPicShow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index into MfCollection of the page that the shown picture belongs to; Search moves it,
    ''' while PicShow only searches within it.
    ''' </summary>
    Public Page As Integer
    ''' <summary>
    ''' Rounded bounds of the shown picture, written by PicShow; they anchor PicShow's neighbour
    ''' search, and Search needs all four to match exactly on another page.
    ''' </summary>
    Public RangeMinX As Integer
    Public RangeMinY As Integer
    Public RangeMaxX As Integer
    Public RangeMaxY As Integer
    ''' <summary>
    ''' Set to True by Load only when saved bounds were applied.
    ''' </summary>
    Public Centered As Boolean

    ''' <summary>
    ''' Bounds are saved only while the window is Normal, so closing it minimized or maximized keeps
    ''' the last saved normal bounds. Pixel values are multiplied by pubTwipX or pubTwipY so the
    ''' stored numbers are twips, which Load divides back out.
    ''' </summary>
    Private Sub frmPicShow_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '後始末

        If Me.WindowState = FormWindowState.Normal Then '通常ウィンドウの時の状態保存
            SaveSetting("メタファイル コンポーザ", "PicShow", "Left", CStr(Me.Left * pubTwipX))
            SaveSetting("メタファイル コンポーザ", "PicShow", "Top", CStr(Me.Top * pubTwipY))
            SaveSetting("メタファイル コンポーザ", "PicShow", "Width", CStr(Me.Width * pubTwipX))
            SaveSetting("メタファイル コンポーザ", "PicShow", "Height", CStr(Me.Height * pubTwipY))
        End If

    End Sub

    Private Sub frmPicShow_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown


        ' B and N search the previous or next page, C and A close other or all picture windows,
        ' L/R/U/D step left, right, up or down, F jumps to the left-top picture and G to the
        ' right-bottom one.
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.B
                Me.Search(-1)
            Case Keys.C
                Me.MenuCloseOthers.PerformClick()
            Case Keys.N
                Me.Search(+1)
            Case Keys.A
                Me.MenuCloseAll.PerformClick()
            Case Keys.L
                Me.PicShow(-1, 0)
            Case Keys.R
                Me.PicShow(+1, 0)
            Case Keys.U
                Me.PicShow(0, -1)
            Case Keys.D
                Me.PicShow(0, 1)
            Case Keys.F
                Me.PicShow(0, 0)
            Case Keys.G
                Me.PicShow(+1, 1)
            Case Keys.F10
                ' Marking the key handled keeps Shift+F10 from also reaching the default handling,
                ' so only this popup appears.
                If e.Shift Then '   デフォルトのポップアップメニューに対応
                    e.Handled = True
                    ShowMenuPopup()
                End If
        End Select

    End Sub

    Private Sub frmPicShow_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Passing False means the picture is only re-rendered when the bitmap is missing or the
        ' wrong size; otherwise the existing bitmap is shown as it is.
        Call Me.DrawImage(False)
    End Sub

    Private Sub frmPicShow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '=========================================================================================================
        '   フォーム初期化処理
        '
        '   【引数】    なし
        '   【戻値】    なし
        '
        '=========================================================================================================

        '前回の位置とサイズを復元
        Dim CurMinX As Single
        Dim CurMinY As Single
        Dim CurMaxX As Single
        Dim CurMaxY As Single
        ' The four entries are used below as the monitor's left, top, right and bottom, because
        ' width and height are taken as (2)-(0) and (3)-(1).
        Dim nMon(3) As Integer
        Call GetMonitorExtent(nMon)

        '前回の位置とサイズが規定の範囲内であるか確かめ、大きすぎる場合は補正する
        CurMinX = Greater(CSng(GetSetting("メタファイル コンポーザ", "PicShow", "Left", CStr(0))), nMon(0) * pubTwipX)
        CurMinY = Greater(CSng(GetSetting("メタファイル コンポーザ", "PicShow", "Top", CStr(0))), nMon(1) * pubTwipY)
        CurMaxX = Smaller(CSng(GetSetting("メタファイル コンポーザ", "PicShow", "Width", CStr(0))), (nMon(2) - nMon(0)) * pubTwipX)
        CurMaxY = Smaller(CSng(GetSetting("メタファイル コンポーザ", "PicShow", "Height", CStr(0))), (nMon(3) - nMon(1)) * pubTwipY)
        ' Only a positive width restores the saved bounds; otherwise the start position set at
        ' design time is kept.
        If CurMaxX > 0 Then
            Me.StartPosition = FormStartPosition.Manual
            ' Twips are divided back to pixels and rounded by CInt2; with a factor of 15, a stored
            ' Left of 1500 becomes 100 pixels.
            Me.SetBounds(CInt2(CurMinX / pubTwipX), CInt2(CurMinY / pubTwipY), CInt2(CurMaxX / pubTwipX), CInt2(CurMaxY / pubTwipY))
            Me.Centered = True
        End If

        ' Runs whether or not saved bounds were applied.
        CenterAlign(Me, DLG_VERTPOS.DVP_Center)

    End Sub


    Private Sub frmPicShow_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Skipped while minimized because the client size can be zero then, and a zero-sized
        ' Bitmap cannot be created.
        If Me.WindowState <> FormWindowState.Minimized Then
            Try
                ' The picture box always fills the client area, so DrawImage sees the new size and
                ' builds a bitmap to match it.
                Me.PictureBox1.SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
                DrawImage()
            Catch ex As Exception
                'エラーのトラップ(アプリケ−ション定義またはオブジェクト定義のエラーです)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks the picture up by the window caption. It replaces the backing bitmap when the bitmap
    ''' is absent or its size differs from the box, and forces a render in that case. When
    ''' bNeedRedraw ends up True, it paints the bitmap white through GDI and renders the picture
    ''' over it. Any exception is swallowed, leaving the previous image on screen.
    ''' </summary>
    Private Sub DrawImage(Optional ByVal bNeedRedraw As Boolean = False)
        Try

            Dim strPictureName As String
            strPictureName = Me.Text
            ' A caption that is not a key in MfPicCollection draws nothing and keeps whatever
            ' bitmap is already there.
            If MfPicCollection.Contains(strPictureName) Then

                Dim mfp As MfPicture
                mfp = MfPicCollection(strPictureName)
                With PictureBox1
                    If .Image Is Nothing Then
                        .Image = New Bitmap(.ClientSize.Width, .ClientSize.Height)
                        bNeedRedraw = True
                    ' The old bitmap is disposed before being replaced so its memory is released
                    ' at once rather than at garbage collection.
                    ElseIf .Image.Size <> .ClientSize Then
                        .Image.Dispose()
                        .Image = New Bitmap(.ClientSize.Width, .ClientSize.Height)
                        bNeedRedraw = True
                    End If
                    If bNeedRedraw Then
                        ' The picture is rendered through a raw device context; while that HDC is
                        ' held the Graphics object must not be used for GDI+ drawing, and
                        ' ReleaseHdc has to run before the Using block disposes the Graphics.
                        Using objGraphics As System.Drawing.Graphics = Graphics.FromImage(.Image)

                            Dim hDC As Integer
                            hDC = objGraphics.GetHdc.ToInt32

                            Dim hBrush As Integer
                            ' &HFFFFFF is white as a GDI COLORREF (0x00BBGGRR), so the bitmap
                            ' starts blank white instead of keeping the previous picture or
                            ' transparent pixels.
                            hBrush = CreateSolidBrush(&HFFFFFF)
                            Dim rBox(3) As Integer
                            ' Laid out as left, top, right, bottom covering the whole bitmap; the
                            ' first element is what gets passed to FillRect.
                            rBox(0) = 0 : rBox(1) = 0 : rBox(2) = PictureBox1.Image.Width : rBox(3) = PictureBox1.Image.Height
                            FillRect(hDC, rBox(0), hBrush)

                            ' Renders into the full bitmap rectangle from (0,0) to the bitmap's
                            ' width and height, so the picture scales to the current window size.
                            mfp.PictureRender(hDC, 0, 0, rBox(2), rBox(3), 1, True, 1, 0, 0, 0, False, 0, 0, 0, False)

                            ' The GDI brush is created on every redraw, so it must be deleted here
                            ' to avoid leaking one GDI object per render.
                            DeleteObject(hBrush)
                            objGraphics.ReleaseHdc()
                        End Using
                    End If
                End With

            End If

        Catch ex As Exception
            'エラーのトラップ(アプリケ−ション定義またはオブジェクト定義のエラーです)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the backing bitmap when the window closes and clears the reference, so the Paint or
    ''' Resize handlers never touch a disposed image.
    ''' </summary>
    Private Sub frmPicShow_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        '===================================================================================================
        '   フォームクローズ後処理
        '
        '   【引数】    なし
        '   【戻値】    なし
        '
        '===================================================================================================

        If Me.PictureBox1.Image IsNot Nothing Then
            Me.PictureBox1.Image.Dispose()
            Me.PictureBox1.Image = Nothing
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '=========================================================================================================
        '   フォーム初期化処理
        '
        '   【引数】    なし
        '   【戻値】    なし
        '
        '=========================================================================================================
        Try
            ' Showing and activating happen on the first tick only, because the timer disables
            ' itself straight after.
            Me.Show()
            Me.Activate()

            Timer1.Enabled = False

        Catch ex As Exception
            'エラーのトラップ(アプリケーション定義またはオブジェクト定義のエラーです)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a picture on the current page and shows it. (0,0) finds the left-top picture, (1,1)
    ''' the right-bottom one, and any other pair steps one position left, right, up or down from the
    ''' current range, wrapping to the next row or column. Candidates are figures with NoParent set,
    ''' type FIG_FUNDAMENTAL and a non-empty PictureName. All comparisons use CInt2-rounded bounds,
    ''' with ±1000000 as the search limits.
    ''' </summary>
    Private Sub PicShow(ByVal nHorzDir As Integer, ByVal nVertDir As Integer)
        Dim curMf As MfMake
        Dim curMfLast As MfMake
        Dim curMfAlt As MfMake
        Dim minx As Integer
        Dim maxx As Integer
        Dim miny As Integer
        Dim maxy As Integer
        Dim strPictureName As String

        strPictureName = ""
        ' Working copies let a wrap move the search to another row or column without changing the
        ' stored range until a picture is actually found.
        Dim curRangeMinX As Integer = RangeMinX
        Dim curRangeMinY As Integer = RangeMinY
        If nHorzDir = 0 AndAlso nVertDir = 0 Then
            ' 1000000系から順に探索し、まずminy, minxを決定、次に同じx系でmaxy, maxxを決定
            Dim minxnew As Integer
            Dim minynew As Integer
            minxnew = 1000000
            minynew = 1000000
            ' First pass: the smallest left edge among all candidates.
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinX()) < minxnew Then
                                    minxnew = CInt2(.MinX())
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            ' Second pass: among pictures on that left edge, the one with the smallest top; the
            ' strict < keeps the first one in collection order on ties.
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinX()) = minxnew Then
                                    If CInt2(.MinY()) < minynew Then
                                        minynew = CInt2(.MinY())
                                        curMfLast = curMf
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            ' Limits are reset so the same search can be run top-first: smallest top, then the
            ' smallest left within that top.
            minxnew = 1000000
            minynew = 1000000
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinY()) < minynew Then
                                    minynew = CInt2(.MinY())
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinY()) = minynew Then
                                    If CInt2(.MinX()) < minxnew Then
                                        minxnew = CInt2(.MinX())
                                        curMfAlt = curMf
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            ' The two orders can disagree. For example, with A at (0,100) and B at (50,0), the
            ' left-first search gives A and the top-first search gives B, so the user chooses.
            ' With one candidate both are the same object, and with none both are Nothing, so no
            ' dialog appears.
            If curMfLast IsNot curMfAlt Then
                Dim answer As Integer
                answer = ChooseBoxEx("", "左端と上端のピクチャーが異なります。",
                                     "左端のピクチャーを表示(&L)*",
                                     "上端のピクチャーを表示(&T)",
                                     "キャンセル#")
                ' 0 keeps the left-end picture, 1 takes the top-end picture, and any other answer
                ' cancels by clearing the choice.
                Select Case answer
                    Case 0
                        curMfAlt = curMfLast
                    Case 1
                        curMfLast = curMfAlt
                    Case Else
                        curMfLast = Nothing
                End Select
            End If
            ' Nothing here, from no candidates or a cancel, leaves the name empty, so the
            ' not-found message below is shown.
            If curMfLast IsNot Nothing Then
                With curMfLast
                    minx = CInt2(.MinX())
                    miny = CInt2(.MinY())
                    maxx = CInt2(.MaxX())
                    maxy = CInt2(.MaxY())
                    strPictureName = .PictureName
                End With
            End If
        ElseIf nHorzDir = 1 AndAlso nVertDir = 1 Then
            Dim minxnew As Integer
            Dim minynew As Integer
            ' Mirror of the left-top search, using largest values and negative limits: largest
            ' left edge then largest top for curMfLast, largest top then largest left edge for
            ' curMfAlt.
            minxnew = -1000000
            minynew = -1000000
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinX()) > minxnew Then
                                    minxnew = CInt2(.MinX())
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinX()) = minxnew Then
                                    If CInt2(.MinY()) > minynew Then
                                        minynew = CInt2(.MinY())
                                        curMfLast = curMf
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            minxnew = -1000000
            minynew = -1000000
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinY()) > minynew Then
                                    minynew = CInt2(.MinY())
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            For Each curMf In MfCollection(Page)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                If CInt2(.MinY()) = minynew Then
                                    If CInt2(.MinX()) > minxnew Then
                                        minxnew = CInt2(.MinX())
                                        curMfAlt = curMf
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            ' As in the left-top case, the user settles any disagreement between the right-first
            ' and bottom-first results, and cancel clears the choice.
            If curMfLast IsNot curMfAlt Then
                Dim answer As Integer
                answer = ChooseBoxEx("", "右端と下端のピクチャーが異なります。",
                                     "右端のピクチャーを表示(&R)*",
                                     "下端のピクチャーを表示(&B)",
                                     "キャンセル#")
                Select Case answer
                    Case 0
                        curMfAlt = curMfLast
                    Case 1
                        curMfLast = curMfAlt
                    Case Else
                        curMfLast = Nothing
                End Select
            End If
            If curMfLast IsNot Nothing Then
                With curMfLast
                    minx = CInt2(.MinX())
                    miny = CInt2(.MinY())
                    maxx = CInt2(.MaxX())
                    maxy = CInt2(.MaxY())
                    strPictureName = .PictureName
                End With
            End If
        Else
            ' The starting limit carries the direction's sign. Right starts minx at 1000000 and
            ' closes it downward on the nearest larger left edge. Left starts at -1000000 and
            ' raises it. Down and up do the same with miny.
            minx = 1000000 * nHorzDir
            miny = 1000000 * nVertDir
            Do
                For Each curMf In MfCollection(Page)
                    With curMf
                        If .NoParent = True Then
                            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                If Len(.PictureName) > 0 Then
                                    If nHorzDir > 0 Then
                                        ' Right: only pictures in the same row, meaning the same
                                        ' rounded top, whose left edge is beyond the current one;
                                        ' the shrinking minx keeps the nearest.
                                        If CInt2(.MinY()) = curRangeMinY AndAlso CInt2(.MinX()) > curRangeMinX AndAlso CInt2(.MinX()) < minx Then ' 右を探している場合
                                            minx = CInt2(.MinX())
                                            maxx = CInt2(.MaxX())
                                            miny = CInt2(.MinY())
                                            maxy = CInt2(.MaxY())
                                            strPictureName = .PictureName
                                        End If
                                    ElseIf nHorzDir < 0 Then
                                        ' Left: same row, left edge before the current one; the
                                        ' growing minx keeps the nearest.
                                        If CInt2(.MinY()) = curRangeMinY AndAlso CInt2(.MinX()) < curRangeMinX AndAlso CInt2(.MinX()) > minx Then ' 左を探している場合
                                            minx = CInt2(.MinX())
                                            maxx = CInt2(.MaxX())
                                            miny = CInt2(.MinY())
                                            maxy = CInt2(.MaxY())
                                            strPictureName = .PictureName
                                        End If
                                    End If
                                    If nVertDir > 0 Then
                                        ' Down: same column, meaning the same rounded left edge,
                                        ' with the nearest top below the current one.
                                        If CInt2(.MinX()) = curRangeMinX AndAlso CInt2(.MinY()) > curRangeMinY AndAlso CInt2(.MinY()) < miny Then ' 下を探している場合
                                            minx = CInt2(.MinX())
                                            maxx = CInt2(.MaxX())
                                            miny = CInt2(.MinY())
                                            maxy = CInt2(.MaxY())
                                            strPictureName = .PictureName
                                        End If
                                    ElseIf nVertDir < 0 Then
                                        ' Up: same column, with the nearest top above the current
                                        ' one.
                                        If CInt2(.MinX()) = curRangeMinX AndAlso CInt2(.MinY()) < curRangeMinY AndAlso CInt2(.MinY()) > miny Then ' 上を探している場合
                                            minx = CInt2(.MinX())
                                            maxx = CInt2(.MaxX())
                                            miny = CInt2(.MinY())
                                            maxy = CInt2(.MaxY())
                                            strPictureName = .PictureName
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
                ' A hit ends the search; otherwise the search moves to the next row or column and
                ' repeats.
                If Len(strPictureName) > 0 Then
                    Exit Do
                Else
                    ' Right wraps to the nearest row below. For example, with pictures at (0,0),
                    ' (100,0) and (0,200), stepping right from (100,0) finds nothing in row 0, so
                    ' row 200 is chosen. curRangeMinX becomes -1000000, and the next pass returns
                    ' (0,200), the leftmost picture there. With no lower row the loop ends
                    ' unfound.
                    If nHorzDir > 0 Then
                        miny = 1000000
                        For Each curMf In MfCollection(Page)
                            With curMf
                                If .NoParent = True Then
                                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                        If Len(.PictureName) > 0 Then
                                            If CInt2(.MinY()) > curRangeMinY AndAlso CInt2(.MinY()) < miny Then ' 右を探している場合
                                                miny = CInt2(.MinY())
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next
                        If miny = 1000000 Then Exit Do
                        curRangeMinY = miny
                        curRangeMinX = -1000000
                        minx = 1000000
                    ElseIf nHorzDir < 0 Then
                        ' Left wraps to the nearest row above; curRangeMinX at 1000000 makes the
                        ' next pass return that row's rightmost picture.
                        miny = -1000000
                        For Each curMf In MfCollection(Page)
                            With curMf
                                If .NoParent = True Then
                                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                        If Len(.PictureName) > 0 Then
                                            If CInt2(.MinY()) < curRangeMinY AndAlso CInt2(.MinY()) > miny Then ' 左を探している場合
                                                miny = CInt2(.MinY())
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next
                        If miny = -1000000 Then Exit Do
                        curRangeMinY = miny
                        curRangeMinX = 1000000
                        minx = -1000000
                    End If
                    ' Down wraps to the nearest column to the right, starting from its topmost
                    ' picture since curRangeMinY becomes -1000000.
                    If nVertDir > 0 Then
                        minx = 1000000
                        For Each curMf In MfCollection(Page)
                            With curMf
                                If .NoParent = True Then
                                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                        If Len(.PictureName) > 0 Then
                                            If CInt2(.MinX()) > curRangeMinX AndAlso CInt2(.MinX()) < minx Then ' 下を探している場合
                                                minx = CInt2(.MinX())
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next
                        If minx = 1000000 Then Exit Do
                        curRangeMinX = minx
                        curRangeMinY = -1000000
                        miny = 1000000
                    ElseIf nVertDir < 0 Then
                        ' Up wraps to the nearest column to the left, starting from its bottommost
                        ' picture.
                        minx = -1000000
                        For Each curMf In MfCollection(Page)
                            With curMf
                                If .NoParent = True Then
                                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                        If Len(.PictureName) > 0 Then
                                            If CInt2(.MinX()) < curRangeMinX AndAlso CInt2(.MinX()) > minx Then ' 上を探している場合
                                                minx = CInt2(.MinX())
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Next
                        If minx = -1000000 Then Exit Do
                        curRangeMinX = minx
                        curRangeMinY = 1000000
                        miny = -1000000
                    End If
                End If
            Loop
        End If
        ' The caption is the lookup key DrawImage uses, so it must be set before the forced
        ' render; Page is left unchanged because the search stays on one page.
        If Len(strPictureName) > 0 Then
            Me.Text = strPictureName
            Me.RangeMinX = minx
            Me.RangeMinY = miny
            Me.RangeMaxX = maxx
            Me.RangeMaxY = maxy
            Call DrawImage(True)

            'PaintEventがトリガーとなって最新の描写が実行されるが、この関数の終了後にそれが実行されたのでは遅い
            Me.PictureBox1.Refresh()

        Else
            Call GMsgBox("同じページに次のピクチャーは見つかりません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End If
    End Sub

    ''' <summary>
    ''' Steps page by page from the current page, forward for a positive nIndex and backward
    ''' otherwise, looking for a picture whose rounded bounds equal the stored range. The first
    ''' match updates Page and the caption. The search does not wrap around: running past either end
    ''' shows a message and stops.
    ''' </summary>
    Private Sub Search(ByVal nIndex As Integer)
        Dim i As Integer
        Dim curMf As MfMake
        Dim blnOK As Boolean

        i = Me.Page
        Do
            If nIndex > 0 Then
                i += 1
                ' Moving past MfPageMax is turned into -1 so the single check below ends forward
                ' and backward searches alike.
                If i > MfPageMax Then i = -1
            Else
                i -= 1
            End If
            If i < 0 Then
                Call GMsgBox("同じ位置にピクチャーは見つかりません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Do
            End If
            For Each curMf In MfCollection(i)
                With curMf
                    If .NoParent = True Then
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(.PictureName) > 0 Then
                                ' A match needs all four bounds, rounded by CInt2 as the stored
                                ' range is, equal to that range, so a picture on another page
                                ' whose rounded bounds differ by any amount is not found.
                                If CInt2(.MinX()) = Me.RangeMinX AndAlso CInt2(.MaxX()) = Me.RangeMaxX AndAlso CInt2(.MinY()) = Me.RangeMinY AndAlso CInt2(.MaxY()) = Me.RangeMaxY Then
                                    ' Only Page and the caption change; the range already equals
                                    ' the match's bounds.
                                    Me.Page = i
                                    Me.Text = .PictureName
                                    blnOK = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Loop While blnOK = False
        ' Runs whether or not a match was found; without one it just re-renders the current
        ' picture.
        Call DrawImage(True)

        'PaintEventがトリガーとなって最新の描写が実行されるが、この関数の終了後にそれが実行されたのでは遅い
        Me.PictureBox1.Refresh()

    End Sub

    Private Sub MenuShowRight_Click(sender As System.Object, e As System.EventArgs) Handles MenuShowRight.Click
        ' The menu items call PicShow with the same direction pairs as the L, R, U and D keys.
        PicShow(+1, 0)
    End Sub

    Private Sub MenuShowLeft_Click(sender As System.Object, e As System.EventArgs) Handles MenuShowLeft.Click
        PicShow(-1, 0)
    End Sub

    Private Sub MenuShowDown_Click(sender As System.Object, e As System.EventArgs) Handles MenuShowDown.Click
        PicShow(0, +1)
    End Sub

    Private Sub MenuShowUp_Click(sender As System.Object, e As System.EventArgs) Handles MenuShowUp.Click
        PicShow(0, -1)
    End Sub

    Private Sub MenuCloseOthers_Click(sender As System.Object, e As System.EventArgs) Handles MenuCloseOthers.Click
        ' Open forms are copied first because closing a form removes it from
        ' Application.OpenForms, and changing that collection while enumerating it would throw.
        Dim col As New Collection
        Dim f As Form
        For Each f In Application.OpenForms
            col.Add(f)
        Next f
        For Each f In col
            If TypeOf f Is frmPicShow AndAlso f IsNot Me Then
                f.Close()
            End If
        Next f
    End Sub

    Private Sub MenuCloseAll_Click(sender As System.Object, e As System.EventArgs) Handles MenuCloseAll.Click
        ' Same copy-then-close approach, but this window is closed as well.
        Dim col As New Collection
        Dim f As Form
        For Each f In Application.OpenForms
            col.Add(f)
        Next f
        For Each f In col
            If TypeOf f Is frmPicShow Then
                f.Close()
            End If
        Next f
    End Sub

    Private Sub MenuNext_Click(sender As System.Object, e As System.EventArgs) Handles MenuNext.Click
        Search(+1)
    End Sub

    Private Sub MenuShowLeftTop_Click(sender As System.Object, e As System.EventArgs) Handles MenuShowLeftTop.Click
        ' Left-top and right-bottom match the F and G keys; Next and Previous match N and B.
        PicShow(0, 0)
    End Sub

    Private Sub MenuShowRightDown_Click(sender As System.Object, e As System.EventArgs) Handles MenuShowRightDown.Click
        PicShow(+1, +1)
    End Sub

    Private Sub MenuPrev_Click(sender As System.Object, e As System.EventArgs) Handles MenuPrev.Click
        Search(-1)
    End Sub

    Private Sub PictureBox1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Only the right button opens the popup; the same menu is reached by Shift+F10.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ShowMenuPopup()
        End If
    End Sub

    ''' <summary>
    ''' Close Others is enabled only when at least one other picture window is open. The menu
    ''' appears at the cursor, converted to PictureBox1 client coordinates; when opened by Shift+F10
    ''' this is wherever the mouse happens to be.
    ''' </summary>
    Private Sub ShowMenuPopup()
        Dim bReady As Boolean
        For Each f As Form In Application.OpenForms
            If TypeOf f Is frmPicShow AndAlso f IsNot Me Then
                bReady = True
                Exit For
            End If
        Next f
        MenuCloseOthers.Enabled = bReady
        MenuPopup.Show(PictureBox1, PictureBox1.PointToClient(MousePosition))
    End Sub
End Class
