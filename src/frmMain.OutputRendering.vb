Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "出力（メタファイル・ビットマップ・EPS・印刷）の共通部分"
    '----------------------------------------------------------------------
    '  出力する範囲（キャンバス座標）
    '  Index 0: ページ全体, 1: 選択オブジェクト, 2: 範囲指定の四角形, 3 以上: ページ全体
    '----------------------------------------------------------------------
    Private Function GetOutputBounds(ByVal Index As Integer, ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Boolean
        ' The whole canvas is the default, so Index 0 and any index above 2 keep it, and the
        ' result is True only for a box with positive width and height.
        x1 = 0 : y1 = 0 : x2 = CanvasWidth : y2 = CanvasHeight
        Select Case Index
            Case 1
                ' A False from SelectionBounds ends here, so callers get False instead of a
                ' checked box.
                If Not SelectionBounds(GetSelected(), x1, y1, x2, y2) Then Return False
            Case 2
                ' Only the first range rectangle on the current page counts, and a page without
                ' one gives False.
                For Each m As MfMake In MfCollection(MfPage)
                    If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso m.FundType = FUND_RECTAREA Then
                        x1 = m.MinX : y1 = m.MinY : x2 = m.MaxX : y2 = m.MaxY
                        ' A flat rectangle gives False; for example, MinX = MaxX = 50 fails the
                        ' width test.
                        Return (x2 > x1) AndAlso (y2 > y1)
                    End If
                Next m
                Return False
        End Select
        ' Example: a 640 by 480 canvas with Index 0 gives (0,0)-(640,480) and True.
        Return (x2 > x1) AndAlso (y2 > y1)
    End Function

    ' 出力範囲の幅と高さ（ピクセル）
    Private Sub GetCurrentSize(ByVal Index As Integer, ByRef w As Single, ByRef h As Single)
        Dim x1, y1, x2, y2 As Single
        ' The Boolean is ignored, so with Index 2 and no range rectangle the canvas size is
        ' returned.
        GetOutputBounds(Index, x1, y1, x2, y2)
        w = x2 - x1 : h = y2 - y1
    End Sub

    ' GetCurrentSize に加えて、出力範囲の左上の座標を返す
    Private Sub GetCurrentSize2(ByVal Index As Integer, ByRef w As Single, ByRef h As Single, ByRef xLeft As Single, ByRef yTop As Single)
        Dim x1, y1, x2, y2 As Single
        GetOutputBounds(Index, x1, y1, x2, y2)
        w = x2 - x1 : h = y2 - y1
        ' The top-left corner is the same origin that RenderOutput subtracts from every figure.
        xLeft = x1 : yTop = y1
    End Sub

    ' メタファイルに出力できるかどうか（範囲があるか、標準メタファイルの座標の範囲に収まるか）
    Private Function GetMfOut(ByVal Index As Integer) As Boolean
        Dim x1, y1, x2, y2 As Single
        If Not GetOutputBounds(Index, x1, y1, x2, y2) Then
            Call GMsgBox("出力する範囲がありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Return False
        End If
        ' A non-positive FineScaling counts as 1, so the check then uses the unscaled size.
        Dim s As Single = If(FineScaling > 0, FineScaling, 1.0F)
        ' Only standard metafiles are limited, because their coordinates are 16-bit; a 20000-pixel
        ' range at scale 2 gives 40000 and triggers the prompt.
        If Not pubOutEMF AndAlso Math.Max(x2 - x1, y2 - y1) * s > 32767 Then
            ' Output goes ahead only when the user answers OK.
            Return GMsgBox("標準メタファイルの座標の範囲（32767）を超えています。<BR>拡張メタファイルで出力することをお勧めします。<BR 2>このまま出力しますか。", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation, "", Nothing, 0) = MsgBoxResult.Ok
        End If
        Return True
    End Function

    '----------------------------------------------------------------------
    '  ページの図形を hdc に描く（pubRenderScaling 倍、出力範囲の左上が原点）
    '  nClick >= 0 なら、その回数のクリックまでに表示される図形だけを描く（プレゼンテーション）
    '  fDraw があれば、それが True を返す図形だけを描く
    '  出力：nClick >= 0 のとき、この後のクリックで変わる図形があれば True
    '----------------------------------------------------------------------
    Private Function RenderOutput(ByVal hdc As Integer, ByVal Index As Integer, ByVal nClick As Integer, Optional ByVal fDraw As Func(Of MfMake, Boolean) = Nothing) As Boolean
        Dim x1, y1, x2, y2 As Single
        Dim a(,) As Single = Nothing, b() As Byte = Nothing, c As Integer
        Dim bMore As Boolean
        ' The Boolean is not checked here, so drawing uses whatever box GetOutputBounds set.
        GetOutputBounds(Index, x1, y1, x2, y2)
        ' Only Index 1 filters by the selection; every other range draws all eligible figures.
        Dim sel As MfPageObj = If(Index = 1, GetSelected(), Nothing)

        Dim pages As New List(Of MfPageObj)
        ' マスターページの図形を先に描く（ページ全体の出力のとき）
        If Index <> 1 AndAlso Index <> 2 AndAlso Not MfCollection(MfPage).Master AndAlso Not MfCollection(MfPage).SkipMaster Then
            ' Master pages are added before the current page so they are drawn underneath it; a
            ' master page itself never pulls in other masters, and SkipMaster turns this off.
            For j As Integer = 0 To MfPageMax
                If MfCollection(j) IsNot Nothing AndAlso MfCollection(j).Master Then pages.Add(MfCollection(j))
            Next j
        End If
        pages.Add(MfCollection(MfPage))

        For Each pg As MfPageObj In pages
            For Each m As MfMake In pg
                ' Only top-level figures are rendered directly.
                If Not m.NoParent Then Continue For
                ' Range rectangles and data sources never appear in output.
                If m.FundType = FUND_RECTAREA OrElse m.FigType = FigTypeConstants.FIG_DATASOURCE Then Continue For
                If m.Invisible AndAlso Not pubForceVisible Then Continue For
                If sel IsNot Nothing Then
                    Dim bIn As Boolean = False
                    ' The selection is searched once per figure, so the cost grows with selection
                    ' size times figure count.
                    For Each ms As MfMake In sel
                        If ms Is m Then bIn = True : Exit For
                    Next ms
                    If Not bIn Then Continue For
                End If
                If nClick >= 0 Then
                    If m.FundType = FUND_PAGEAREA Then Continue For
                    ' bMore is set before the skips, so hidden or later-changing figures still
                    ' report more clicks; ClickCount 3 at nClick 1 sets bMore and is skipped,
                    ' while HideCount 2 at nClick 1 is drawn and also sets bMore.
                    If m.ClickCount > nClick OrElse (m.HideCount > 0 AndAlso m.HideCount > nClick) Then bMore = True
                    If m.ClickCount > nClick Then Continue For
                    ' HideCount 0 means never hidden; otherwise the figure disappears from click
                    ' HideCount onward.
                    If m.HideCount > 0 AndAlso m.HideCount <= nClick Then Continue For
                End If
                If fDraw IsNot Nothing AndAlso Not fDraw(m) Then Continue For
                ' The offset moves the range's top-left to the origin and is reset after each
                ' figure so later screen drawing is not shifted.
                m.SetRenderOffset(-x1, -y1)
                Dim r As ErrorOccurred = m.Render(hdc, a, b, c, False)
                m.SetRenderOffset(0, 0)
                ' An error ends only the current page's loop; the next page in the list still
                ' renders.
                If r = ErrorOccurred.ERROR_OCCURRED Then Exit For
            Next m
        Next pg
        Return bMore
    End Function

    ' メタファイルの記録を始めて、出力範囲の図形を記録する（終了は呼び出し側が EndDraw… で行う）
    Private Function PrepareMfSub(ByVal Index As Integer, ByVal mf As MFDraw, ByVal hdc As Integer, ByVal nClick As Integer) As Boolean
        Dim x1, y1, x2, y2 As Single
        GetOutputBounds(Index, x1, y1, x2, y2)
        ' nCopyWidth and nCopyHeight keep the unscaled size, while the recorded frame below uses
        ' the scaled size.
        nCopyWidth = CInt2(x2 - x1)
        nCopyHeight = CInt2(y2 - y1)
        ' A non-positive pubRenderScaling counts as 1; a 200 by 100 range at scale 2 records a 400
        ' by 200 frame.
        Dim s As Single = If(pubRenderScaling > 0, pubRenderScaling, 1.0F)
        mf.Enhanced = pubOutEMF
        mf.StartDraw(hdc, 0, 0, CInt2((x2 - x1) * s), CInt2((y2 - y1) * s))
        ' Figures go to the recorder's hdc, not the one passed in.
        Dim bMore As Boolean = RenderOutput(mf.hdc, Index, nClick)
        ' EPS の出力中なら、ページを閉じる
        If fidEPS <> 0 Then
            ' When an EPS file is open, the page is closed only after all figures have written to
            ' it.
            PrintLine(fidEPS, "showpage")
            PrintLine(fidEPS, "%%EOF")
        End If
        Return bMore
    End Function

    ' メタファイルにページ（Index の範囲）を記録する
    Private Sub PrepareMf(ByVal Index As Integer, ByVal mf As MFDraw, Optional ByVal hdc As Integer = 0)
        ' Passing -1 turns off click filtering, so every figure is recorded.
        PrepareMfSub(Index, mf, hdc, -1)
    End Sub

    ' プレゼンテーションのクリック nClickPrint 回目の状態を記録する。続きのクリックがあれば True
    Private Function PrepareMf2(ByVal Index As Integer, ByVal mf As MFDraw, Optional ByVal hdc As Integer = 0) As Boolean
        ' nClickPrint is shared form state that the caller sets before this call.
        Return PrepareMfSub(Index, mf, hdc, nClickPrint)
    End Function

    ' ビットマップ（hdc）に Index の範囲を vScale 倍で描く
    Private Sub DrawBm(ByVal hdc As Integer, ByVal Index As Integer, ByVal vScale As Single)
        DrawBmSub(hdc, Index, vScale, -1)
    End Sub

    ' DrawBm のプレゼンテーション版（クリック nClickPrint 回目）。続きのクリックがあれば True
    Private Function DrawBm2(ByVal hdc As Integer, ByVal Index As Integer, ByVal vScale As Single) As Boolean
        Return DrawBmSub(hdc, Index, vScale, nClickPrint)
    End Function

    Friend Function DrawBmSub(ByVal hdc As Integer, ByVal Index As Integer, ByVal vScale As Single, ByVal nClick As Integer, Optional ByVal fDraw As Func(Of MfMake, Boolean) = Nothing) As Boolean
        ' The shared render settings are saved so the Finally can restore them even if rendering
        ' throws.
        Dim sSave As Single = pubRenderScaling
        Dim bMeta As Boolean = pubRenderMetafile
        pubRenderScaling = vScale
        ' The metafile flag is cleared because the target here is a bitmap.
        pubRenderMetafile = False
        Try
            ' The Finally still runs after this Return, so scale and flag are restored before the
            ' caller sees the result.
            Return RenderOutput(hdc, Index, nClick, fDraw)
        Finally
            pubRenderScaling = sSave
            pubRenderMetafile = bMeta
        End Try
    End Function
#End Region

#Region "EPS"
    ' EPS ファイルの先頭（DSC コメント）。%%BoundingBox は呼び出し側が続けて書く
    Private Sub EPSMfCompHeader()
        ' These DSC lines must come before the %%EndComments written by EPSMfCompEncoding.
        PrintLine(fidEPS, "%!PS-Adobe-3.0 EPSF-3.0")
        PrintLine(fidEPS, "%%Creator: " & My.Application.Info.Title)
        PrintLine(fidEPS, "%%Title: " & Me.Text)
        PrintLine(fidEPS, "%%CreationDate: " & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss"))
        ' One page is declared, matching the single showpage written by PrepareMfSub.
        PrintLine(fidEPS, "%%Pages: 1")
        PrintLine(fidEPS, "%%LanguageLevel: 2")
    End Sub

    ' 図形の描画が使うフォント名（Times-MfComp など）を、フォントセットの設定（EpsFont、既定は
    ' bases）のフォントから ISO Latin-1 で定義し直す
    Private Sub EPSMfCompEncoding()
        ' Rows are Times, Helvetica and Courier; columns are regular, bold, italic and bold
        ' italic, matching bases and styles by index.
        Dim keys(,) As String = {{"tr", "tb", "ti", "tbi"}, {"ar", "ab", "ai", "abi"}, {"cr", "cb", "ci", "cbi"}}
        Dim bases(,) As String = {
            {"Times-Roman", "Times-Bold", "Times-Italic", "Times-BoldItalic"},
            {"Helvetica", "Helvetica-Bold", "Helvetica-Oblique", "Helvetica-BoldOblique"},
            {"Courier", "Courier-Bold", "Courier-Oblique", "Courier-BoldOblique"}}
        Dim names() As String = {"Times-MfComp", "Helvetica-MfComp", "Courier-MfComp"}
        Dim styles() As String = {"", "-Bold", "-Italic", "-BoldItalic"}
        PrintLine(fidEPS, "%%EndComments")
        PrintLine(fidEPS, "%%BeginProlog")
        ' MfCompReencode copies every font entry except FID into a new dictionary, swaps in the
        ' Latin-1 encoding and defines the font under the name left on the stack.
        PrintLine(fidEPS, "/MfCompReencode {")
        PrintLine(fidEPS, "  findfont dup length dict begin")
        PrintLine(fidEPS, "  { 1 index /FID ne { def } { pop pop } ifelse } forall")
        PrintLine(fidEPS, "  /Encoding ISOLatin1Encoding def")
        PrintLine(fidEPS, "  currentdict end definefont pop")
        PrintLine(fidEPS, "} bind def")
        For f As Integer = 0 To 2
            For st As Integer = 0 To 3
                ' Example: family 0, style 1 writes "/Times-MfComp-Bold /Times-Bold
                ' MfCompReencode" unless the tb setting names another font.
                PrintLine(fidEPS, "/" & names(f) & styles(st) & " /" & GetSetting(REG_APP, "EpsFont", keys(f, st), bases(f, st)) & " MfCompReencode")
            Next st
        Next f
        ' Symbol keeps its own encoding and is only defined under the new name.
        PrintLine(fidEPS, "/Symbol-MfComp /" & GetSetting(REG_APP, "EpsFont", "sym", "Symbol") & " findfont definefont pop")
        PrintLine(fidEPS, "%%EndProlog")
    End Sub
#End Region

#Region "強調表示"
    ' [強調表示] ダイアログで選んだ種類の図形の外枠をキャンバスに描く（次の再描画で消える）
    Public Sub ShowBorderHilight()
        ' Redraw first removes earlier frames, because the frames are drawn straight onto the
        ' canvas and are not stored.
        Redraw(False)
        Using g As Graphics = picCanvas.CreateGraphics()
            For Each m As MfMake In MfCollection(MfPage)
                If Not m.NoParent Then Continue For
                ' -1 marks no highlight for this figure.
                Dim col As Integer = -1
                With frmHilight
                    If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If .chkFundamental.Checked Then col = .colFundamental.Color
                    ElseIf m.FigType = FigTypeConstants.FIG_FUNC1 OrElse m.FigType = FigTypeConstants.FIG_FUNC2 Then
                        If .chkFunction.Checked Then col = .colFunction.Color
                    ElseIf m.FigType = FigTypeConstants.FIG_GROUP Then
                        ' A group with no FundType and no AutoRange is framed under the
                        ' no-clipping option even when the group option is off; both cases use the
                        ' group colour.
                        If .chkNoClipping.Checked AndAlso m.FundType = "" AndAlso Not m.AutoRange Then
                            col = .colGroup.Color
                        ElseIf .chkGroup.Checked Then
                            col = .colGroup.Color
                        End If
                    End If
                End With
                If col < 0 Then Continue For
                Using pen As New Pen(ColorTranslator.FromOle(col), 2)
                    pen.DashStyle = Drawing2D.DashStyle.Dash
                    ' Object coordinates are multiplied by ZoomCanvas to reach screen pixels.
                    g.DrawRectangle(pen, CSng(m.MinX * ZoomCanvas), CSng(m.MinY * ZoomCanvas), CSng(m.SizeX * ZoomCanvas), CSng(m.SizeY * ZoomCanvas))
                End Using
            Next m
        End Using
    End Sub
#End Region

End Class
