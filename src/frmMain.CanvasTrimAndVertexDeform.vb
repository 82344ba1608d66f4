Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "キャンバスのトリミング"
    ' 直前のトリミング（元に戻すため）：元のキャンバスサイズと図形を動かした量
    Private nTrimUndoW As Integer, nTrimUndoH As Integer
    ''' <summary>
    ''' The shift that the last trim applied to every figure and to the guide. Undo applies its
    ''' negation.
    ''' </summary>
    Private vTrimUndoDX As Single, vTrimUndoDY As Single
    ''' <summary>
    ''' Set only by TrimCanvas and cleared by the undo case, so one trim step can be undone.
    ''' </summary>
    Private bTrimUndo As Boolean

    '----------------------------------------------------------------------
    '  [キャンバスのトリミング] のサブメニュー
    '  0: 新しい範囲をマウスで指定, 1: ガイド線より左上, 2: 右下, 3: 上, 4: 下, 5: 左, 6: 右,
    '  7: 周囲に余白を追加, 9: 直前のトリミングを元に戻す
    '----------------------------------------------------------------------
    Private Sub DoMenuCanvasTrimming(ByVal Index As Integer)
        ' The guide position is rounded to whole pixels before any range is built. It is computed
        ' for every index even when the guide is hidden, but is then unused.
        Dim gx As Integer = CInt2(pubGuideX), gy As Integer = CInt2(pubGuideY)
        Select Case Index
            ' Index 0 only switches the tool into range selection and returns. No trimming happens
            ' in this call.
            Case 0
                StatusBarHelp("左ボタンでドラッグしてキャンバスの新しい範囲を指定")
                CurrentFigType = FigTypeConstants.FIG_FUNDAMENTAL
                FundExtra = FundExtraConstants.FUND_EX_TRIMCANVAS
                StartSetRange()
                Clip2Home()
                Exit Sub
            Case 1 To 6
                ' Indexes 1 to 6 cut at the guide and stop here when it is hidden. Other indexes
                ' fall through to the second Select.
                If Not pubGuideShow Then NeedGuide() : Exit Sub
        End Select
        Select Case Index
            ' Keeps the region from the guide to the bottom-right corner, so everything above or
            ' to the left of the guide is cut away.
            Case 1 : TrimCanvas(gx, gy, CanvasWidth, CanvasHeight)
            Case 2 : TrimCanvas(0, 0, gx, gy)
            ' Cases 3 to 6 cut along one guide line only and keep the canvas's full extent on the
            ' other axis.
            Case 3 : TrimCanvas(0, gy, CanvasWidth, CanvasHeight)
            Case 4 : TrimCanvas(0, 0, CanvasWidth, gy)
            Case 5 : TrimCanvas(gx, 0, CanvasWidth, CanvasHeight)
            Case 6 : TrimCanvas(0, 0, gx, CanvasHeight)
            Case 7
                Dim s As String = Trim(GInputBox(Nothing, "キャンバスの周囲に加える余白をピクセル単位で入力してください。<BR>上下と左右を別にするときは、カンマで区切って入力してください。", pubDialogTitle, "10", "", "", False))
                If Len(s) = 0 Then Exit Sub
                ' The first value is the left and right margin, and an optional second value is
                ' the top and bottom margin.
                Dim a() As String = Split(Narrow(s), ",")
                Dim mx As Integer = CInt2(Eval(a(0)).Real)
                Dim my As Integer = If(UBound(a) >= 1, CInt2(Eval(a(1)).Real), mx)
                ' A negative origin grows the canvas. For example, mx = 10 and my = 5 on 400 x 300
                ' give TrimCanvas(-10, -5, 410, 305): a 420 x 310 canvas with figures moved by
                ' (+10, +5). Negative margins shrink it.
                TrimCanvas(-mx, -my, CanvasWidth + mx, CanvasHeight + my)
            Case 9
                If Not bTrimUndo Then
                    Call GMsgBox("元に戻すトリミングがありません。", MsgBoxStyle.Information, "", Nothing, 0)
                    Exit Sub
                End If
                ' Clearing the flag first means a second undo request reports that nothing is left
                ' to undo.
                bTrimUndo = False
                ' Figures move back before the canvas returns to its stored size, the reverse of
                ' the order in TrimCanvas.
                OffsetAllPages(-vTrimUndoDX, -vTrimUndoDY)
                ReSizeCanvas(nTrimUndoW, nTrimUndoH, 0)
                bEditFlag = True
                Redraw(False)
        End Select
    End Sub

    ' すべてのページの図形を (dx, dy) だけ動かす（ガイド線も動かす）
    Private Sub OffsetAllPages(ByVal dx As Single, ByVal dy As Single)
        ' MfPageMax is inclusive, and pages never created are Nothing and skipped.
        For i As Integer = 0 To MfPageMax
            If MfCollection(i) Is Nothing Then Continue For
            ' Operated is reset on every figure of the page before any figure is offset.
            For Each m As MfMake In MfCollection(i)
                m.Operated = False
            Next m
            For Each m As MfMake In MfCollection(i)
                ' Only figures with NoParent set receive OffsetData directly.
                If m.NoParent Then m.OffsetData(dx, dy)
            Next m
        Next i
        ' The guide moves by the same amount, so it keeps its place relative to the figures.
        pubGuideX += dx : pubGuideY += dy
    End Sub

    ' キャンバスを (x1, y1)-(x2, y2) の範囲に切り詰める（範囲の外に広げることもできる）
    Private Sub TrimCanvas(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' Corners are sorted, so callers may pass them in either order and the size below is never
        ' negative.
        If x1 > x2 Then LSwap(x1, x2)
        If y1 > y2 Then LSwap(y1, y2)
        ' Each side must be at least 16 pixels. The check runs before any state changes, so a
        ' refused trim keeps the earlier undo data.
        If x2 - x1 < 16 OrElse y2 - y1 < 16 Then
            Call GMsgBox("キャンバスのサイズが小さすぎます。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' The regular undo history is cleared, so a trim is undone only through menu index 9.
        ClearUndoBuffer(False)
        nTrimUndoW = CanvasWidth : nTrimUndoH = CanvasHeight
        ' The stored shift is the negated origin. For example, x1 = 50 moves figures by -50, and
        ' undo moves them by +50.
        vTrimUndoDX = -x1 : vTrimUndoDY = -y1
        bTrimUndo = True
        OffsetAllPages(-x1, -y1)
        ReSizeCanvas(x2 - x1, y2 - y1, 0)
        bEditFlag = True
        Redraw(False)
    End Sub
#End Region

#Region "変形・頂点"
    ' [変形] メニューの基準点の項目（DeformModeConstants の順）
    Private ReadOnly Property MenuDeformMode(ByVal Index As Integer) As ToolStripMenuItem
        Get
            Select Case Index
                Case DeformModeConstants.DEFORMMODE_CENTER : Return MenuDeformMode_Center
                Case DeformModeConstants.DEFORMMODE_GUIDE : Return MenuDeformMode_Guide
                ' Left-top is also the answer for any index other than center and guide.
                Case Else : Return MenuDeformMode_LeftTop
            End Select
        End Get
    End Property

    ' マウスで左（nIndex = 0）または右（1）の辺を台形に変形する
    Private Sub DoMenuTrapezoidLRPole(ByVal nIndex As Integer)
        ' Choices 0 to 2 become flag values 1, 2 and 4. Cancel exits before MoveX, MoveY or the
        ' cursor are touched.
        Select Case ChooseBox(Nothing, "上揃えで台形変形(&T)*", "中央揃えで台形変形(&C)", "下揃えで台形変形(&B)", "キャンセル#")
            Case 0 : nTrapezoidFlag = 1
            Case 1 : nTrapezoidFlag = 2
            Case 2 : nTrapezoidFlag = 4
            Case Else : Exit Sub
        End Select
        With MfActive
            ' MoveX は変形する辺、TrpzX は反対の辺。MoveY は揃える点、TrpzY は動く側
            If nIndex = 0 Then
                ' nIndex 0 deforms the left edge and keeps the right edge as the opposite side.
                MoveX = .MinX2 : TrpzX = .MaxX2
            Else
                MoveX = .MaxX2 : TrpzX = .MinX2
            End If
            Select Case nTrapezoidFlag
                Case 1 : MoveY = .MinY2 : TrpzY = .MaxY2
                ' For centre alignment MoveY is the midpoint. For example, MinY2 = 100 and MaxY2 =
                ' 200 give 150.
                Case 2 : MoveY = (.MaxY2 + .MinY2) / 2 : TrpzY = .MaxY2
                Case 4 : MoveY = .MaxY2 : TrpzY = .MinY2
            End Select
        End With
        HelpTrapezoid()
        FigTypeTask(FigTypeConstants.FIG_POINTER)
        StatusBarHelp("クリックして変形終了")
        picCanvas.Cursor = curPlgVert(nCursorMode)
        ' The mouse jumps to (MoveX, TrpzY) in canvas coordinates scaled by ZoomCanvas. For
        ' example, MoveX = 100 at zoom 2 lands 200 client pixels from the left.
        Cursor.Position = picCanvas.PointToScreen(New Point(CInt2(MoveX * ZoomCanvas), CInt2(TrpzY * ZoomCanvas)))
        ' 32 marks a left-edge deform and 64 a right-edge deform. The flag is set last, after the
        ' tool and cursor are ready.
        nRotateFlag = If(nIndex = 0, 32, 64)
    End Sub

    ' 頂点の削除・トリミングの [詳細メニュー] の選択肢（1〜4: 水平ガイド線, 5〜8: 垂直ガイド線）
    Private Sub SetVertexCommands(ByRef c1 As String, ByRef c2 As String, ByRef c3 As String, ByRef c4 As String, ByRef c5 As String, ByRef c6 As String, ByRef c7 As String, ByRef c8 As String)
        ' Text before '|' is the label and after it the explanation. c1 to c4 filter vertices by X
        ' against the vertical guide, c5 to c8 by Y against the horizontal guide.
        c1 = "すべての頂点が対象(&A)*|X座標にかかわらずすべての頂点を対象にします。"
        c2 = "垂直ガイド線より左の頂点が対象(&L)|垂直ガイド線より左にある頂点だけを対象にします。"
        c3 = "垂直ガイド線より右の頂点が対象(&R)|垂直ガイド線より右にある頂点だけを対象にします。"
        c4 = "[位置とサイズ]の範囲の頂点が対象(&P)|[位置とサイズ]で指定した左右の範囲にある頂点だけを対象にします。"
        c5 = "すべての頂点が対象(&A)*|Y座標にかかわらずすべての頂点を対象にします。"
        c6 = "水平ガイド線より上の頂点が対象(&U)|水平ガイド線より上にある頂点だけを対象にします。"
        c7 = "水平ガイド線より下の頂点が対象(&D)|水平ガイド線より下にある頂点だけを対象にします。"
        c8 = "[位置とサイズ]の範囲の頂点が対象(&P)|[位置とサイズ]で指定した上下の範囲にある頂点だけを対象にします。"
    End Sub

    ' 番号を指定した頂点にガイド線を移動する
    Private Sub DoGuideToVertexAt()
        ' Keeps the last accepted entry as the default for the next call.
        Static sLast As String = "1"
        If MfActive Is Nothing Then MsgNoActiveObject(0) : Exit Sub
        Dim m As MfMake = MfActive
        ' A group with a single child is treated as that child. Children is indexed from 1 here.
        If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then m = m.Children(1)
        Dim n As Integer = m.DataCount
        If n = 0 Then Exit Sub
        Dim s As String = Trim(GInputBox(Nothing, "ガイド線を移動する頂点の番号（1〜" & n & "）を入力してください。<BR>負の数は終点から数えます。", pubDialogTitle, sLast, "", "", False))
        If Len(s) = 0 Then Exit Sub
        Dim i As Integer = CInt2(Eval(Narrow(s)).Real)
        ' Negative numbers count from the end. With n = 5, -1 gives 5 and -5 gives 1, while -6
        ' gives 0 and is rejected like 0 itself.
        If i < 0 Then i = n + 1 + i
        If i < 1 OrElse i > n Then
            Call GMsgBox("頂点の番号が範囲外です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' The entry is remembered only after the range check, so a rejected number is not offered
        ' again.
        sLast = s
        ' DataX is zero-based, while the user's numbers start at 1.
        pubGuideX = m.DataX(i - 1)
        pubGuideY = m.DataY(i - 1)
        pubGuideShow = True
        Redraw(False)
    End Sub

    ' 向き (dx1, dy1) で来て (dx2, dy2) へ進むときの曲がり方（画面上で時計回りに測る、
    ' 単位 90°）。左折 1, 直進 2, 右折 3, 引き返し 4（引き返しは 0 でなく 4 とする）
    Private Function AngleBetween(ByVal dx1 As Single, ByVal dy1 As Single, ByVal dx2 As Single, ByVal dy2 As Single) As Single
        ' A zero-length direction has no angle and is reported like a reversal.
        If (dx1 = 0 AndAlso dy1 = 0) OrElse (dx2 = 0 AndAlso dy2 = 0) Then Return 4
        ' The incoming direction is reversed so that it points back to the previous point. For
        ' incoming (1,0) and outgoing (0,1), d = π/2 - π = -π/2, which wraps to 3π/2 and gives 3,
        ' a right turn on a y-down screen.
        Dim d As Double = Math.Atan2(dy2, dx2) - Math.Atan2(-dy1, -dx1)
        ' Using <= 0 makes a reversal (d = 0) come out as 4 rather than 0.
        Do While d <= 0 : d += 2 * Math.PI : Loop
        Do While d > 2 * Math.PI : d -= 2 * Math.PI : Loop
        Return CSng(d / (Math.PI / 2))
    End Function

    ' 選択した直線の角をベジェ曲線（2次）で丸める
    Private Sub DoRoundEdge()
        Static sLast As String = "10"
        Dim targets As New List(Of MfMake)
        ' Lines are taken at the top level and as direct children of selected groups. Deeper
        ' nesting is not searched.
        For Each m As MfMake In GetSelected()
            If m.FigType = FigTypeConstants.FIG_LINE Then
                targets.Add(m)
            ElseIf m.FigType = FigTypeConstants.FIG_GROUP Then
                For Each c As MfMake In m.Children
                    If c.FigType = FigTypeConstants.FIG_LINE Then targets.Add(c)
                Next c
            End If
        Next m
        If targets.Count = 0 Then
            Call GMsgBox("直線オブジェクトを選択してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        Dim s As String = Trim(GInputBox(Nothing, "角を丸める長さ（角から曲線の始まりまで）をピクセル単位で入力してください。", pubDialogTitle, sLast, "", "", False))
        If Len(s) = 0 Then Exit Sub
        Dim r As Single = CSng(Eval(Narrow(s)).Real)
        If r <= 0 Then Exit Sub
        sLast = s
        ' One undo snapshot covers every line changed below.
        SetUndo(Nothing)
        ' Each rounded corner becomes NSEG + 1 = 9 points.
        Const NSEG As Integer = 8
        For Each m As MfMake In targets
            Dim n As Integer = m.DataCount
            If n < 3 Then Continue For
            ' Coordinates are copied first because the figure's data is cleared and rebuilt
            ' afterwards.
            Dim xs(n - 1), ys(n - 1) As Single
            For i As Integer = 0 To n - 1
                xs(i) = m.DataX(i) : ys(i) = m.DataY(i)
            Next i
            ' A line whose ends coincide exactly is closed. Its duplicate end is dropped so that
            ' wrapped indices see distinct vertices, and it is re-added after the loop.
            Dim bClosed As Boolean = (xs(0) = xs(n - 1) AndAlso ys(0) = ys(n - 1))
            If bClosed Then n -= 1
            Dim ox As New List(Of Single), oy As New List(Of Single)
            For i As Integer = 0 To n - 1
                ' On an open line both endpoints stay as they are. On a closed line every vertex
                ' is rounded.
                Dim bCorner As Boolean = bClosed OrElse (i > 0 AndAlso i < n - 1)
                If Not bCorner Then
                    ox.Add(xs(i)) : oy.Add(ys(i)) : Continue For
                End If
                Dim ip As Integer = (i - 1 + n) Mod n, inx As Integer = (i + 1) Mod n
                Dim l1 As Double = Math.Sqrt((xs(i) - xs(ip)) ^ 2 + (ys(i) - ys(ip)) ^ 2)
                Dim l2 As Double = Math.Sqrt((xs(inx) - xs(i)) ^ 2 + (ys(inx) - ys(i)) ^ 2)
                ' A zero-length neighbouring edge keeps the vertex sharp and avoids dividing by
                ' zero in t1 or t2.
                If l1 = 0 OrElse l2 = 0 Then ox.Add(xs(i)) : oy.Add(ys(i)) : Continue For
                ' 丸める長さは各辺の半分まで
                Dim t1 As Double = Math.Min(r, l1 / 2) / l1, t2 As Double = Math.Min(r, l2 / 2) / l2
                ' a lies on the incoming edge. For a corner at (0,0) with previous point (20,0)
                ' and r = 10 or r = 30, t1 = 0.5 and a = (10,0).
                Dim ax As Double = xs(i) + (xs(ip) - xs(i)) * t1, ay As Double = ys(i) + (ys(ip) - ys(i)) * t1
                Dim bx As Double = xs(i) + (xs(inx) - xs(i)) * t2, by As Double = ys(i) + (ys(inx) - ys(i)) * t2
                ' Quadratic Bezier from a to b with the corner as control point: k = 0 gives a, k
                ' = 8 gives b, and t = 0.5 gives a/4 + corner/2 + b/4.
                For k As Integer = 0 To NSEG
                    Dim t As Double = k / NSEG
                    ox.Add(CSng((1 - t) ^ 2 * ax + 2 * (1 - t) * t * xs(i) + t ^ 2 * bx))
                    oy.Add(CSng((1 - t) ^ 2 * ay + 2 * (1 - t) * t * ys(i) + t ^ 2 * by))
                Next k
            Next i
            ' The closing point repeats the first output point, which is the start of the first
            ' arc rather than the old vertex.
            If bClosed Then ox.Add(ox(0)) : oy.Add(oy(0))
            m.SetDataCount(0)
            For i As Integer = 0 To ox.Count - 1
                m.ForceAddData(ox(i), oy(i))
            Next i
            ' Points are recalculated only after the whole vertex list is rebuilt.
            m.CalcPoints(False)
        Next m
        bEditFlag = True
        Redraw(False)
    End Sub
#End Region

#Region "グループ・設定"
    ' グループの [変形時に縦横比を保つ] を切り替える
    Private Sub DoMenuGroupAspect()
        If MfActive Is Nothing Then Exit Sub
        ' The snapshot is taken before Isotropic flips, so undo restores the old value.
        SetUndo(Nothing)
        MfActive.Isotropic = Not MfActive.Isotropic
        bEditFlag = True
    End Sub

    ' 設定の確認メッセージに添える現在の状態
    Private Function CurrentSetting(ByVal bOn As Boolean) As String
        Return "<BR 2>現在の設定：" & If(bOn, "オン", "オフ")
    End Function

    ' 座標軸の範囲をデータ読み込みダイアログ（XCombo）に取り込む。nLogX, nLogY は変換の選択
    ' （0: なし, 1: log10）
    Private Function CopyAxis2(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByRef tx1 As XCombo, ByRef tx2 As XCombo, ByRef ty1 As XCombo, ByRef ty2 As XCombo, ByRef nLogX As Integer, ByRef nLogY As Integer) As Boolean
        ' Only axis groups on the current page whose bounds match all four values within 0.0001
        ' qualify.
        For Each mc As MfMake In MfCollection(MfPage)
            If (Math.Abs(mc.MinX - X1) < 0.0001 And Math.Abs(mc.MaxX - X2) < 0.0001) _
                AndAlso (Math.Abs(mc.MinY - Y1) < 0.0001 And Math.Abs(mc.MaxY - Y2) < 0.0001) _
                AndAlso (mc.FigType = FigTypeConstants.FIG_GROUP And mc.FundType = "axis") Then
                ' Answering No ends the search and returns False, so at most the first match is
                ' offered.
                If GMsgBox("座標軸の目盛りを取り込みますか。", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit For
                tx1.Text = mc.LimX1Str : tx2.Text = mc.LimX2Str
                ty1.Text = mc.LimY1Str : ty2.Text = mc.LimY2Str
                nLogX = If(mc.LogX, 1, 0)
                nLogY = If(mc.LogY, 1, 0)
                Return True
            End If
        Next mc
        Return False
    End Function
#End Region

#Region "データの読み込み"
    ' [データの読み込み]（0: ファイル, 1: クリップボード）：キャンバス上でグラフの範囲を指定させる
    Private Sub DoMenuLineReadSub(ByVal Index As Integer)
        ' The clipboard is checked only for source 1. On failure the tool returns to the pointer.
        If Index = 1 AndAlso (Not Clipboard.ContainsText() OrElse Len(Clipboard.GetText()) = 0) Then
            FigTypeTask(FigTypeConstants.FIG_POINTER)
            Call GMsgBox("クリップボードにテキストデータがありません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        ' Records which source to read once the range has been dragged on the canvas.
        nReadFromFlag = Index
        FigTypeTask(FigTypeConstants.FIG_DATA)
        StatusBarHelp("左ボタンでドラッグしてグラフの範囲を指定")
    End Sub

    ' ファイルのデータを読み込んで (x1, y1)-(x2, y2) に直線オブジェクトを作る
    Private Sub ReadFromFile(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        With OpenFileDialog1
            .Filter = "テキストファイル(*.txt;*.csv;*.dat)|*.txt;*.csv;*.dat|すべて(*.*)|*.*"
            .FilterIndex = 1
            .FileName = ""
            If .ShowDialog(Me) <> DialogResult.OK Then
                ' frmFile's result is marked as cancelled when no file is picked.
                frmFile.DialogResult = DialogResult.Cancel
                Exit Sub
            End If
            frmFile.ReadFileName = .FileName
        End With
        With frmFile
            ' Files allow a choice of data type, while clipboard reading disables it before the
            ' same shared dialog.
            .cmbDataType.Enabled = True
            ReadDataDialog(x1, y1, x2, y2)
        End With
    End Sub

    ' クリップボードのテキストを読み込んで (x1, y1)-(x2, y2) に直線オブジェクトを作る
    Private Sub ReadFromClipboard(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        frmFile.ReadFileName = ""
        frmFile.cmbDataType.Enabled = False
        ReadDataDialog(x1, y1, x2, y2)
    End Sub

    ''' <summary>
    ''' Passes the target size to frmFile, which fills ptsTemp and pteTemp. After OK the data may be
    ''' reshaped before AddLineObjects builds the lines.
    ''' </summary>
    Private Sub ReadDataDialog(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        With frmFile
            .AlreadyRead = False
            .DataWidth = x2 - x1
            .DataHeight = y2 - y1
            If .ShowDialog(Me) = DialogResult.OK Then
                ' Without an X series (one column, or the first series not taken as X), slot 0
                ' gets the point index 0, 1, 2 ... as X, as frmFile.CheckMinMax ranges it.
                If Not .chkXYPlot.Checked Or UBound(ptsTemp, 1) = 0 Then
                    ' One extra row is added in the first dimension. For example, ptsTemp(1, 4),
                    ' two series of 5 points, becomes pts(2, 4) with row 0 holding 0 to 4.
                    Dim pts(UBound(ptsTemp, 1) + 1, UBound(ptsTemp, 2)) As Single
                    Dim pte(UBound(ptsTemp, 1) + 1, UBound(ptsTemp, 2)) As Short
                    For j As Integer = 0 To UBound(ptsTemp, 2)
                        ' The index row is marked 1 in pte, and the original rows shift down by
                        ' one.
                        pts(0, j) = j : pte(0, j) = 1
                        For i As Integer = 0 To UBound(ptsTemp, 1)
                            pts(i + 1, j) = ptsTemp(i, j) : pte(i + 1, j) = pteTemp(i, j)
                        Next i
                    Next j
                    ' The arrays are replaced before AddLineObjects reads them.
                    ptsTemp = pts : pteTemp = pte
                End If
                AddLineObjects(x1, y1, x2, y2)
                .DialogResult = DialogResult.OK
            End If
        End With
    End Sub
#End Region

End Class
