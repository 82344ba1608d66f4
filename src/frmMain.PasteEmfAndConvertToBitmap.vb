' Covers three editing tasks on the active page: filling in or creating an implicit-function
' figure through a dialog, pasting the clipboard's enhanced metafile as new figures, and rendering
' the selected figures into a bitmap that replaces them as a picture-filled rectangle; small menu
' handlers wrap these and the bitmap-save commands. The page collection MfCollection(MfPage), the
' active figure MfActive and bEditFlag are shared throughout. Each change records an undo point
' with SetUndo before figures are replaced, and each menu handler runs EndMenu after its work even
' when an error occurs. Pasting depends on InitMetaFileProc, then EnumEnhMetaFile feeding
' EnhMetaFileProc, then MakeGroup, in that order.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Strings = Microsoft.VisualBasic.Strings
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Handles travel as Integer; the delegate is called once per metafile record. Here hdc and
	''' lpRect are both passed as 0, so records are only enumerated, not drawn.
	''' </summary>
	Private Declare Function EnumEnhMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hemf As Integer, ByVal lpEnhMetaFunc As EnumEnhMetaFileProcDelegate, ByVal lpData As Integer, ByVal lpRect As Integer) As Integer

    ''' <summary>
    ''' CONVERT_NODIALOG skips the dialog and only recalculates MfActive; CONVERT_SHOWDIALOG loads
    ''' the dialog from MfActive; any other mode, CONVERT_NEW included, clears it to defaults. Only
    ''' CONVERT_NEW creates a figure, using (MoveX,MoveY) and (X,Y) as opposite corners. Returns
    ''' False only when the dialog is cancelled.
    ''' </summary>
    Public Function ImplicitFunc(ByVal ConvertMode As ConvertModeConstants, ByVal X As Single, ByVal Y As Single) As Boolean
        Dim strInit As String
        Dim Fm As frmFuncImp
        If ConvertMode <> ConvertModeConstants.CONVERT_NODIALOG Then
            ' This is the form's default instance, so its fields keep their last values between
            ' calls; the AxisCopied branch relies on that to keep copied limits.
            Fm = frmFuncImp
            If ConvertMode = ConvertModeConstants.CONVERT_SHOWDIALOG Then
                ' MinStr holds MinX and MinY joined by "|" (see the write-back below), and the two
                ' GetParam calls on the same variable read its parts in turn.
                strInit = MfActive.MinStr
                Fm.txtMinX.Text = GetParam(strInit)
                Fm.txtMinY.Text = GetParam(strInit)
                strInit = MfActive.MaxStr
                Fm.txtMaxX.Text = GetParam(strInit)
                Fm.txtMaxY.Text = GetParam(strInit)
                Fm.txtPoints.Text = MfActive.PointStr
                Fm.txtFuncXY.Text = MfActive.XFuncStr
                Fm.txtLoop.Text = MfActive.LoopStr
                Fm.txtLimX1.Text = MfActive.LimX1Str
                Fm.txtLimX2.Text = MfActive.LimX2Str
                Fm.txtLimY1.Text = MfActive.LimY1Str
                Fm.txtLimY2.Text = MfActive.LimY2Str
                Fm.chkLogX.Checked = MfActive.LogX
                Fm.chkLogY.Checked = MfActive.LogY
                ' The dialog's user-axis box is the inverse of AutoRange; the write-back below
                ' inverts it again.
                Fm.chkUserAxis.Checked = Not MfActive.AutoRange
                Fm.chkExchange.Checked = MfActive.ExchangeXY
                Fm.txtComment.Text = MfActive.CommentStr
            Else
                ' With copied axes, only the user-axis box is set; limits and log flags stay as
                ' the dialog last held them.
                If Fm.AxisCopied Then
                    Fm.chkUserAxis.Checked = True
                Else
                    Fm.chkUserAxis.Checked = False
                    Fm.txtLimX1.Text = "0"
                    Fm.txtLimX2.Text = "100"
                    Fm.txtLimY1.Text = "0"
                    Fm.txtLimY2.Text = "100"
                    Fm.chkLogX.Checked = False
                    Fm.chkLogY.Checked = False
                End If
                Fm.txtMinX.Clear()
                Fm.txtMaxX.Clear()
                Fm.txtMinY.Clear()
                Fm.txtMaxY.Clear()
                Fm.txtPoints.Text = "100"
                Fm.txtFuncXY.Clear()
                Fm.txtLoop.Clear()
                Fm.txtComment.Clear()
                Fm.chkExchange.Checked = False
            End If
            ' Cancelling leaves before SetUndo, so nothing changes and no undo point is stored.
            If Fm.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Function
            Call SetUndo(CType(Nothing, MfMake))
            ' The new group's four points trace the rectangle; e.g. MoveX=10, MoveY=20, X=110,
            ' Y=70 gives (10,20), (110,20), (110,70), (10,70). The template style is copied first,
            ' so the fill and line settings below override it.
            If ConvertMode = ConvertModeConstants.CONVERT_NEW Then
                MfActive = New MfMake
                CopyStyle(MfActive, MfTemplate)
                With MfActive
                    .FigType = FigTypeConstants.FIG_GROUP
                    .FundType = "implicit"
                    .FillStyle = FillStyleConstants.FSTransparent
                    .LineStyle = LineStyleConstants.Solid
                    .AddData(MoveX, MoveY)
                    .AddData(X, MoveY)
                    .AddData(X, Y)
                    .AddData(MoveX, Y)
                    .CalcPoints(False)
                    .Selected = True
                End With
            End If
            With MfActive
                ' Rejoined with "|", the same format the GetParam reads above expect.
                .MinStr = Fm.txtMinX.Text & "|" & Fm.txtMinY.Text
                .MaxStr = Fm.txtMaxX.Text & "|" & Fm.txtMaxY.Text
                .PointStr = Fm.txtPoints.Text
                .XFuncStr = Fm.txtFuncXY.Text
                .CommentStr = Fm.txtComment.Text
                .LoopStr = Fm.txtLoop.Text
                .LimX1Str = Fm.txtLimX1.Text
                .LimX2Str = Fm.txtLimX2.Text
                .LimY1Str = Fm.txtLimY1.Text
                .LimY2Str = Fm.txtLimY2.Text
                .LogX = Fm.chkLogX.Checked
                .LogY = Fm.chkLogY.Checked
                .AutoRange = Not Fm.chkUserAxis.Checked
                .ExchangeXY = Fm.chkExchange.Checked
            End With
            Fm = Nothing
        End If

        ' Runs in every mode, including CONVERT_NODIALOG, so the figure is always recalculated
        ' from its stored strings.
        UpdateImplicitFunc(MfActive)
        ImplicitFunc = True
        bEditFlag = True
    End Function
	
	
    ''' <summary>
    ''' Pastes the clipboard metafile as new figures, lets ESC undo the paste, then groups the
    ''' result and shrinks or recentres it to fit the canvas.
    ''' </summary>
    Private Sub DoMenuPasteEMF()
        Dim Mf As MfMake

        Dim hMf As Integer
        Dim AspectRatio16T9 As Single

        Dim Right_Renamed As Single, Bottom_Renamed As Single
        Dim Left_Renamed As Single, Top_Renamed As Single
        Dim Scale_Renamed As Single

        '======== 一時記憶域にメタファイルがあるか調べる
        OpenClipboard(Me.Handle.ToInt32)
        ' A zero handle means no enhanced metafile is on the clipboard; the clipboard is closed
        ' and nothing is changed.
        hMf = GetClipboardData(CF_ENHMETAFILE)
        If hMf = 0 Then
            CloseClipboard()
            GMsgBox("クリップボードにメタファイルがありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If

        '======== Undo用にコピーしておく。
        Call SetUndo(CType(Nothing, MfMake))

        '======== すべてのオプションオブジェクトの選択を解除する。
        Call ClearSelection()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call StatusBarHelp("[ESC] 貼り付け中止")

        ' The clipboard stays open until enumeration ends because hMf is owned by the clipboard
        ' and becomes invalid once it is closed.
        Call InitMetaFileProc()
        Call EnumEnhMetaFile(0, hMf, AddressOf EnhMetaFileProc, 0, 0)
        CloseClipboard()

        Call StatusBarHelp("")

        Cursor.Current = System.Windows.Forms.Cursors.Default

        ' ClearSelection ran before the paste, so the figures still selected on the page are
        ' exactly the pasted ones; removing them discards the partial paste.
        If EmfPasteCanceled Then
            '========= ESCキーが押された場合、貼り付けた図形を削除し、
            '========= フラグ用のマーカーを整理する。
            Call GMsgBox("メタファイルの貼り付けを中止しました。<br>後処理を実行します。", MsgBoxStyle.OkOnly, "", Nothing, 0)

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            For Each Mf In MfCollection(MfPage)
                If Mf.Selected Then Call RemoveMfItem(Mf, False)
            Next Mf
            Cursor.Current = System.Windows.Forms.Cursors.Default

            Mf = Nothing
            ' Mf is Nothing here, so no figure is left active.
            Call SetMfActive((Mf), False)
            Call Redraw(False)
            Exit Sub
        End If

        Dim mx1, my1, mx2, my2 As Single
        Dim Gf As MfMake
        Dim bRelative As Boolean

        mx1 = 0 : my1 = 0 : mx2 = 0 : my2 = 0 : bRelative = False '座標はグループ化する前に取得しておく
        Gf = MakeGroup(mx1, my1, mx2, my2, bRelative)

        '========= 貼り付けた画像が巨大な場合、縮小する。
        If Not Gf Is Nothing Then
            Left_Renamed = Gf.MinX()
            Top_Renamed = Gf.MinY()
            Right_Renamed = Gf.MaxX()
            Bottom_Renamed = Gf.MaxY()
            Scale_Renamed = 1
            AspectRatio16T9 = 1
            ' Width and height ratios are taken separately against the canvas less a SM_CYVSCROLL
            ' margin, and the smaller wins to keep proportions; e.g. a 2000×500 group with
            ' 1000×800 room gives 0.5 and 1, so 0.5.
            If Right_Renamed - Left_Renamed > CanvasWidth - SM_CYVSCROLL Then
                Scale_Renamed = (CanvasWidth - SM_CYVSCROLL) / (Right_Renamed - Left_Renamed)
            End If
            If Bottom_Renamed - Top_Renamed > CanvasHeight - SM_CYVSCROLL Then
                AspectRatio16T9 = (CanvasHeight - SM_CYVSCROLL) / (Bottom_Renamed - Top_Renamed)
            End If
            If AspectRatio16T9 < Scale_Renamed Then Scale_Renamed = AspectRatio16T9

            If Scale_Renamed < 1 Then
                ' The group is mapped to start at (10,10) with its size multiplied by the factor;
                ' line widths and font sizes shrink by the same factor, and the method exits here,
                ' skipping the recentring branch.
                Call Gf.StretchGroup(Left_Renamed, Right_Renamed, Top_Renamed, Bottom_Renamed, 10, 10 + Scale_Renamed * (Right_Renamed - Left_Renamed), 10, 10 + Scale_Renamed * (Bottom_Renamed - Top_Renamed), False)
                Call Gf.ScaleLineWidth(Scale_Renamed)
                Call Gf.ScaleFontSize(Scale_Renamed)
                Call SetMfActive(Gf, False)
                bEditFlag = True
                Call Redraw(False)
                Exit Sub
            ElseIf Left_Renamed < 0 Or Top_Renamed < 0 Or Right_Renamed > CanvasWidth Or Bottom_Renamed > CanvasHeight Then
                Scale_Renamed = (CanvasWidth - (Right_Renamed - Left_Renamed)) / 2 - Left_Renamed
                AspectRatio16T9 = (CanvasHeight - (Bottom_Renamed - Top_Renamed)) / 2 - Top_Renamed

                Call ClearOperation()
                Call Gf.OffsetData(Scale_Renamed, AspectRatio16T9)
            End If

            Call SetMfActive(Gf, False)
            bEditFlag = True
            Call Redraw(False)
        End If

    End Sub

    ''' <summary>
    ''' Any exception from the paste is discarded without a message, and EndMenu runs in either
    ''' case.
    ''' </summary>
    Private Sub MenuPasteMetafile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPasteMetafile.Click
	
        pubDialogTitle = "メタファイルの貼り付け"
        Try
            '================================  ＜<開 始>＞
            Call DoMenuPasteEMF()
            '================================  ＜<終 了>＞
        Catch ex As Exception
        End Try

        Call EndMenu()
    End Sub
   	
    ''' <summary>
    ''' Prompts for scale and margin, renders the selection into a 24-bit bitmap, stores it as a
    ''' uniquely named picture, and replaces the selected figures with one invisible rectangle
    ''' showing that picture.
    ''' </summary>
    Private Sub ConvertToBitmap()
        ' Static, so the last accepted input becomes the next prompt's default; it is updated only
        ' after validation.
        Static LastAccuracy As String
        Dim s As String
        Dim HelpStr As String
        Dim DefStr As String
        Dim sInit As String
        Dim sOption As String

        Dim Scale_Renamed As Single
        Dim Extend As Single
        Dim i1 As Integer

        Dim Mf As MfMake, Gf As MfMake, mg As MfMake
        Dim Pg As MfPageObj

        Dim minx, maxx, miny, maxy As Single

        Dim matClip(,) As Single
        Dim byClip() As Byte
        Dim intDum As Integer

        Dim Pic As MfPicture

        Dim col1 As Integer
        Dim Width_Renamed, Height_Renamed As Integer
        Dim Top2, Left2, hOldBm, hBm, hDc, hBr As Integer
        Dim rbuf() As Integer
        Dim bEmfStat As Boolean

        Dim SecondString As String

        Dim x_mode As Boolean
        Dim bAdded As Boolean

        frmInput.SetHtmlHelp("resolution")
        HelpStr = "ビットマップに変換するときの精度を入力してください。<BR>" & _
                  "精度を「2」にすると100%表示時の画面サイズの2倍の大きさのビットマップに変換し、それを1/2のサイズで表示します。<BR 2>" & _
                  "図形の輪郭が境界四角形に接しているときは、輪郭線を正常に描くために選択範囲を拡張する必要があります。<BR>" & _
                  "選択範囲を補正するときは上下左右に広げるピクセル数を、精度に続いてカンマで区切って入力してください。<BR 2>" & _
                  "＜例＞<BR>" & _
                  "2" & "<LTEXT 6>精度2倍のビットマップに変換します。<BR>" & _
                  "2,5" & "<LTEXT 6>選択範囲を上下左右に5ピクセル広げて精度2倍の<BR><LTEXT 6>ビットマップに変換します。"

        sInit = "" : DefStr = LastAccuracy
        sOption = ""
        ' Input is "scale" or "scale,margin": "2,5" gives Scale 2 and Extend 5; without a comma
        ' Extend stays 0. Empty input, a scale of 0 or less, or a negative margin leaves nothing
        ' changed.
        s = Narrow(GInputBox(Nothing, HelpStr, sInit, DefStr, "1", sOption, False))
        If Len(s) = 0 Then Exit Sub
        i1 = InStr(s, ",")
        If i1 > 0 Then
            Scale_Renamed = Eval(Strings.Left(s, i1 - 1)).Real
            Extend = Eval(Mid(s, i1 + 1)).Real
        Else
            Scale_Renamed = Eval(s).Real
        End If
        If Scale_Renamed <= 0 Or Extend < 0 Then Exit Sub
        LastAccuracy = s '＜変換精度＞

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Pg = GetSelected()

        ' Bounds start at ±1E33 so the first GetBound call narrows them; line markers do not
        ' count.
        minx = 1.0E+33 : maxx = -1 * 1.0E+33 : miny = 1.0E+33 : maxy = -1 * 1.0E+33 'Inf, -第一象限の無限大
        For Each Mf In Pg
            If Not Mf.IsLineMarker Then Call Mf.GetBound(minx, maxx, miny, maxy)
        Next Mf
        ' A zero width or height with no margin would give a bitmap with zero pixels on that side.
        If Extend = 0 And (minx = maxx Or miny = maxy) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Call GMsgBox("横幅または高さが1ピクセルのオブジェクトをビットマップに変換するには、選択範囲の補正に1ピクセル以上の値を設定してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        ' E.g. x bounds 100..300 with Extend 5 become 95..305; at Scale 2 the bitmap is 420 pixels
        ' wide.
        minx = minx - Extend : maxx = maxx + Extend
        miny = miny - Extend : maxy = maxy + Extend

        '===== Initialize the MfPicture object to be saved in the picture collection.
        Pic = New MfPicture
        pubRenderScaling = Scale_Renamed
        '===== Determine the range of bitmap and prepare the device context
        pubRenderMetafile = False
        ' The page background fills the bitmap and is later searched for to decide whether to
        ' offer transparency.
        col1 = MfCollection(MfPage).BackColor

        Width_Renamed = CInt2(Scale_Renamed * (maxx - minx))
        Height_Renamed = CInt2(Scale_Renamed * (maxy - miny))
        '===== Fill the bitmap with background color and allocate a block of memory.
        hBm = StdPictureCreator.CreateBitmap24(Width_Renamed, Height_Renamed)
        If hBm = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Call GMsgBox("ビットマップを作成できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If

        ' The previous bitmap is kept so it can be selected back before DeleteDC; rbuf is a RECT
        ' (left, top, right, bottom) passed by its first element.
        hDc = CreateCompatibleDC(0)
        hOldBm = SelectObject(hDc, hBm)
        hBr = CreateSolidBrush(col1)
        ReDim rbuf(3)
        rbuf(0) = 0 : rbuf(1) = 0 : rbuf(2) = Width_Renamed : rbuf(3) = Height_Renamed
        intDum = FillRect(hDc, rbuf(0), hBr)
        intDum = DeleteObject(hBr)

        ' pubOutEMF is forced on only while rendering and restored right after.
        bEmfStat = pubOutEMF
        pubOutEMF = True
        ' While drawn, the selection is moved so the extended box's top-left is the origin: bitmap
        ' pixel (0,0) then matches (minx,miny), where the rectangle below puts the picture. It is
        ' moved back right after, so exits and the undo point see the figures at their own places.
        For Each Mf In Pg '座標原点を選択範囲の左上点に移動
            Mf.OffsetData(-minx, -miny)
        Next Mf
        pubHideRectArea = True
        For Each Mf In Pg
            If Mf.NoParent Then Call Mf.Render(hDc, matClip, byClip, 0, False)
        Next Mf
        pubHideRectArea = False
        Call ClearOperation()
        For Each Mf In Pg
            Mf.OffsetData(minx, miny)
        Next Mf
        pubOutEMF = bEmfStat

        '===== Check if the image contains transparent color.
        x_mode = False
        ' Scans row by row and stops at the first pixel equal to the background; the inner Exit
        ' For leaves only the row, so the flag also ends the outer loop.
        For Top2 = 0 To Height_Renamed - 1
            For Left2 = 0 To Width_Renamed - 1
                intDum = GetPixel(hDc, Left2, Top2)
                If intDum = col1 Then
                    x_mode = True
                    Exit For
                End If
            Next Left2
            If x_mode Then Exit For
        Next Top2

        ' Selecting the old bitmap back frees hBm from the DC; FromHbitmap makes a managed copy,
        ' so the GDI bitmap is deleted at once.
        intDum = SelectObject(hDc, hOldBm) : intDum = DeleteDC(hDc)
        '===== Create a new bitmap object and use it to create MfPicture object.
        Dim bm As System.Drawing.Bitmap
        bm = System.Drawing.Bitmap.FromHbitmap(New IntPtr(hBm))
        Call DeleteObject(hBm)
        ' E.g. page 1 with box 95..305 by 40..110 gives "p1l95t40r305b110.png"; Int rounds down.
        Call Pic.CreateUsingBitmap(bm, "p" & MfPage & "l" & Int(minx) & "t" & Int(miny) & "r" & Int(maxx) & "b" & Int(maxy) & ".png")

        '========= 名前の衝突がないか確かめてから、コレクションに挿入する。
        Dim FName, ExtraString, PathString As String
        ' If the name has a space, the text from it is kept as a suffix and the four characters
        ' before it are cut: "abc.png xyz" gives FName "abc" and ExtraString " xyz".
        FName = Pic.PictureName
        i1 = InStrRev(FName, " ")
        If i1 > 0 Then
            ExtraString = Mid(FName, i1)
            FName = Strings.Left(FName, i1 - 5)
        End If

        i1 = 0
        ' From here to the end of the method a runtime error moves on to the next statement
        ' instead of raising.
        On Error Resume Next
        ' Tries the plain name, then "-1" up to "-999" before the extension, 1000 names in all;
        ' "-1000" is set but never tried.
        Do
            PathString = FName & SecondString & ".png" & ExtraString
            If Not (MfPicCollection.Contains(PathString)) Then
                Call MfPicCollection.Add(Pic, PathString)
                bAdded = True
                Pic.PictureName = PathString
                Exit Do
            Else
                i1 = i1 + 1
                SecondString = "-" & CStr(i1)
            End If
        Loop While (i1 < 1000)
        ' With no free name, no undo point is stored and the selection is left as it was.
        If Not bAdded Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        Call SetUndo(CType(Nothing, MfMake))

        ' The rectangle covers the extended box in page units, while the bitmap is Scale times
        ' larger in pixels.
        Gf = New MfMake
        With Gf
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = "rect"
            .LineStyle = LineStyleConstants.Invisible
            .FillStyle = FillStyleConstants.FSTransparent
            .PictureName = Pic.PictureName
            .SetDiagonal((minx), (miny), (maxx), (maxy), False)
            .CalcPoints(False)
        End With

        mg = Nothing
        ' mg ends as the last non-marker figure in page order whose SelectedRelatives is true, so
        ' the new rectangle takes the selection's stacking place; with none, it is added normally.
        For Each Mf In MfCollection(MfPage)
            If Mf.SelectedRelatives() Then
                If Not Mf.IsLineMarker Then mg = Mf
            End If
        Next Mf
        If mg Is Nothing Then
            Call AddMfItem(Gf)
        Else
            '=========== Select とは無縁なオブジェクトを挿入する場所
            Call AddMfItemAfter(Gf, mg)
        End If

        For Each Mf In MfCollection(MfPage)
            If Mf.SelectedRelatives() Then
                Call RemoveMfItem(Mf, False)
            End If
        Next Mf

        Call SetMfActive(Gf, False)
        bEditFlag = True
        ' Offered only when the background colour shows in the bitmap; the choice applies to
        ' MfActive.
        If x_mode Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If GMsgBox("このページの背景色をビットマップの透明色として設定しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then
                MfActive.TrpColor = MfCollection(MfPage).BackColor
                MfActive.UseTrpColor = True
            End If
        End If
        Call Redraw(False)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Exceptions escaping the conversion are discarded, and EndMenu still runs.
    ''' </summary>
    Private Sub MenuConvertToBitmap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuConvertToBitmap.Click
        Call StartMenuNotF2(eventSender, "")

        Try
            '================================  ＜<開 始>＞
            Call ConvertToBitmap()
            '================================  ＜<終 了>＞
        Catch ex As Exception
        End Try

        Call EndMenu()
	End Sub

    ''' <summary>
    ''' The three save handlers differ only in the mode passed to DoMenuSaveBm (0 here, 1 and 2
    ''' below). On Error Resume Next lets EndMenu run after an error in the save.
    ''' </summary>
    Private Sub MenuSaveBitmap_Canvas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveBitmap_Canvas.Click

        pubDialogTitle = "ビットマップに保存"
        On Error Resume Next

        '================================  ＜<開 始>＞
        Call DoMenuSaveBm(0)
        '================================  ＜<終 了>＞

        Call EndMenu()
    End Sub
    Private Sub MenuSaveBitmap_Objects_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveBitmap_Objects.Click

        pubDialogTitle = "ビットマップに保存"
        On Error Resume Next

        '================================  ＜<開 始>＞
        Call DoMenuSaveBm(1)
        '================================  ＜<終 了>＞

        Call EndMenu()
    End Sub
    Private Sub MenuSaveBitmap_Rectarea_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveBitmap_Rectarea.Click

        pubDialogTitle = "ビットマップに保存"
        On Error Resume Next

        '================================  ＜<開 始>＞
        Call DoMenuSaveBm(2)
        '================================  ＜<終 了>＞

        Call EndMenu()
    End Sub
End Class
