Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ' 移動の対象：選択オブジェクト、なければアクティブオブジェクト（FullSelection で選択の連結全体に印を付ける）
    ' FullSelection が残す Operated は OffsetData などを止めるので消しておく
    Private Function GetSelected() As MfPageObj
        ' Gathers only the selected objects that have NoParent set. Selected objects that have a
        ' parent are never added on their own, so the result may be empty.
        Dim p As New MfPageObj
        FullSelection()
        ClearOperation()
        For Each m As MfMake In MfCollection(MfPage)
            If m.NoParent AndAlso m.Selected Then p.Add(m, Nothing, Nothing, Nothing)
        Next m
        ' When nothing is selected, the active object is returned as a one-item selection, so
        ' every caller treats it like a selection.
        If p.Count = 0 AndAlso MfActive IsNot Nothing Then p.Add(MfActive, Nothing, Nothing, Nothing)
        Return p
    End Function

    ' 選択の有無：0 なし、1 一つ（アクティブオブジェクトだけでも 1）、2 複数
    Private Function AnySelection2() As Integer
        ' The count is capped so callers can compare against 0, 1 and 2 only; five selected
        ' objects give 2. Each call also runs FullSelection and ClearOperation through
        ' GetSelected.
        Return Math.Min(GetSelected().Count, 2)
    End Function

    ' 選択もアクティブオブジェクトもないときはメッセージを出して True を返す
    Private Function NoActiveSelection() As Boolean
        If AnySelection2() = 0 Then
            MsgNoActiveObject(0)
            Return True
        End If
        Return False
    End Function

    ' ページに範囲指定の四角形（"rectarea"）があるかどうか
    Private Function AnyRectArea() As Boolean
        For Each m As MfMake In MfCollection(MfPage)
            ' The search stops at the first match, and an empty page gives False.
            If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso m.FundType = "rectarea" Then Return True
        Next m
        Return False
    End Function

    ' FullSelection と同じく、選択された図形の連結（MfHead から MfNext）全体に
    ' SelectedHeadOrTail を付ける（ページ p について）
    Private Sub FullSelectionInPage(ByVal p As MfPageObj)
        ' Both flags are reset across the whole page first, so marks from an earlier call do not
        ' survive.
        For Each m As MfMake In p
            m.Operated = False
            m.SelectedHeadOrTail = False
        Next m
        For Each m As MfMake In p
            If m.Selected Then
                Dim h As MfMake = m.MfHead
                ' Operated on the head serves as a visited mark, so a chain holding several
                ' selected members is walked once. The marks stay set when the method returns.
                If Not h.Operated Then
                    h.Operated = True
                    ' The walk follows MfNext from the head until Nothing, marking every link in
                    ' the chain, including links that are not selected.
                    Do While h IsNot Nothing
                        h.SelectedHeadOrTail = True
                        h = h.MfNext
                    Loop
                End If
            End If
        Next m
    End Sub

    ' 選択の反転
    Private Sub DoMenuSelectReverse()
        For Each m As MfMake In MfCollection(MfPage)
            ' Only objects with NoParent flip; the Selected flag of any other object is left
            ' unchanged.
            If m.NoParent Then m.Selected = Not m.Selected
        Next m
        ' If the active object became unselected, it is cleared so that it matches the reversed
        ' selection.
        If MfActive IsNot Nothing AndAlso Not MfActive.Selected Then SetMfActive(Nothing, False)
        Redraw(False)
    End Sub

    ' 選択オブジェクトの表示・非表示の切り替え
    Private Sub DoMenuInvisible()
        Dim p As MfPageObj = GetSelected()
        If p.Count = 0 Then MsgNoActiveObject(0) : Exit Sub
        SetUndo(Nothing)
        For Each m As MfMake In p
            ' Each object toggles on its own, so a mixed selection stays mixed: hidden objects
            ' show and shown ones hide.
            m.Invisible = Not m.Invisible
        Next m
        bEditFlag = True
        Redraw(False)
    End Sub

    ' 選択オブジェクトの外接矩形
    Private Function SelectionBounds(ByVal p As MfPageObj, ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Boolean
        ' The first object seeds the bounds and later ones widen them. Boxes (0,0)-(10,10) and
        ' (5,-2)-(20,8) give (0,-2)-(20,10). With an empty p the ByRef outputs are untouched, so
        ' callers must check the result.
        Dim bAny As Boolean = False
        For Each m As MfMake In p
            If Not bAny Then
                x1 = m.MinX : y1 = m.MinY : x2 = m.MaxX : y2 = m.MaxY : bAny = True
            Else
                x1 = Math.Min(x1, m.MinX) : y1 = Math.Min(y1, m.MinY)
                x2 = Math.Max(x2, m.MaxX) : y2 = Math.Max(y2, m.MaxY)
            End If
        Next m
        Return bAny
    End Function

    Private Sub OffsetObjects(ByVal p As MfPageObj, ByVal dx As Single, ByVal dy As Single)
        ' A zero shift returns before SetUndo, so a no-op move records no undo step and does not
        ' set bEditFlag.
        If dx = 0 And dy = 0 Then Exit Sub
        SetUndo(Nothing)
        ClearOperation()
        For Each m As MfMake In p
            m.OffsetData(dx, dy)
            ' Derived points are recomputed after the stored data has been shifted.
            m.CalcPoints(False)
        Next m
        bEditFlag = True
        Redraw(False)
    End Sub

    '----------------------------------------------------------------------
    ' キャンバスに合わせて移動
    '  Index 0: 中央, 1: 水平方向の中央, 2: 垂直方向の中央,
    '        3: キャンバスの内側に入れる, 4: 座標軸の内側に入れる
    '----------------------------------------------------------------------
    Private Sub DoMenuAlignCanvas(ByVal Index As Integer)
        Dim p As MfPageObj = GetSelected()
        Dim x1, y1, x2, y2 As Single
        If Not SelectionBounds(p, x1, y1, x2, y2) Then MsgNoActiveObject(0) : Exit Sub
        Dim L As Single = 0, T As Single = 0, R As Single = CanvasWidth, B As Single = CanvasHeight
        If Index = 4 Then
            ' 選択オブジェクトを含む座標軸
            Dim mAxis As MfMake = Nothing
            For Each m As MfMake In MfCollection(MfPage)
                ' The first top-level, unselected "axis" whose bounds contain the top-left corner
                ' (x1, y1) is chosen. Only that corner is tested, so the selection itself may
                ' extend past the axis.
                If m.NoParent AndAlso m.FundType = "axis" AndAlso Not m.Selected Then
                    If m.MinX <= x1 AndAlso x1 <= m.MaxX AndAlso m.MinY <= y1 AndAlso y1 <= m.MaxY Then mAxis = m : Exit For
                End If
            Next m
            If mAxis Is Nothing Then Call GMsgBox("座標軸が見つかりません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
            L = mAxis.MinX : T = mAxis.MinY : R = mAxis.MaxX : B = mAxis.MaxY
        End If
        Dim dx As Single = 0, dy As Single = 0
        Select Case Index
            Case 0
                ' With an 800x600 canvas and bounds (100,100)-(300,200), dx = 400 - 200 = 200 and
                ' dy = 300 - 150 = 150.
                dx = (L + R) / 2 - (x1 + x2) / 2 : dy = (T + B) / 2 - (y1 + y2) / 2
            Case 1
                dx = (L + R) / 2 - (x1 + x2) / 2
            Case 2
                dy = (T + B) / 2 - (y1 + y2) / 2
            Case 3, 4
                ' The right and bottom edges are clamped first, then the left and top edges
                ' override them, so a selection larger than the target keeps its left and top
                ' inside. With R = 800, L = 0, x1 = -50 and x2 = 900, dx becomes -100, then 50.
                If x2 > R Then dx = R - x2
                If x1 + dx < L Then dx = L - x1
                If y2 > B Then dy = B - y2
                If y1 + dy < T Then dy = T - y1
        End Select
        OffsetObjects(p, dx, dy)
    End Sub

    '----------------------------------------------------------------------
    ' ガイドに合わせて移動
    '  11～19: 外接矩形のテンキーの位置（1 左下 … 5 中央 … 9 右上）をガイドの位置へ
    '  3, 4  : アクティブオブジェクトの次・前の頂点をガイドの位置へ
    '----------------------------------------------------------------------
    Private Sub DoMenuMoveObject(ByVal Index As Integer)
        ' Static keeps the vertex index between calls, so repeated 3 or 4 steps through the
        ' vertices. The index is not reset when the active object changes.
        Static nVertex As Integer
        Dim p As MfPageObj = GetSelected()
        Dim x1, y1, x2, y2 As Single
        If Not SelectionBounds(p, x1, y1, x2, y2) Then MsgNoActiveObject(0) : Exit Sub
        If Not pubGuideShow Then NeedGuide() : Exit Sub
        Dim px, py As Single
        ' This applies only when there is an active object; otherwise 17 and 13 fall through to
        ' the bounding-box case.
        If (Index = 17 Or Index = 13) AndAlso MfActive IsNot Nothing AndAlso MfActive.FigType < FigTypeConstants.FIG_QSPLINE Then
            ' 直線・曲線では 7 が始点、3 が終点
            px = If(Index = 17, MfActive.StartX, MfActive.TermX) : py = If(Index = 17, MfActive.StartY, MfActive.TermY)
        ElseIf Index >= 11 And Index <= 19 Then
            ' The column comes from k Mod 3 (left, centre, right) and the row from k \ 3 (y2,
            ' middle, y1). Index 19 gives k = 8, px = x2 and py = y1.
            Dim k As Integer = Index - 11
            Select Case k Mod 3
                Case 0 : px = x1
                Case 1 : px = (x1 + x2) / 2
                Case Else : px = x2
            End Select
            Select Case k \ 3
                Case 0 : py = y2
                Case 1 : py = (y1 + y2) / 2
                Case Else : py = y1
            End Select
            ' 上端・下端は水平ガイド線に、左端・右端は垂直ガイド線にだけ合わせる
            If k = 1 Or k = 7 Then px = pubGuideX
            ' Setting the reference point to the guide coordinate makes that axis's shift zero, so
            ' the object moves along only one axis.
            If k = 3 Or k = 5 Then py = pubGuideY
        ElseIf (Index = 3 Or Index = 4) AndAlso MfActive IsNot Nothing Then
            Dim n As Integer = MfActive.DataCount()
            If n <= 0 Then Exit Sub
            nVertex = If(Index = 3, nVertex + 1, nVertex - 1)
            ' This wraps negative steps as well: with n = 4 and nVertex = -1, ((-1 Mod 4) + 4) Mod
            ' 4 = 3.
            nVertex = ((nVertex Mod n) + n) Mod n
            ' In vertex mode only the active object moves, and it replaces the gathered selection.
            p = New MfPageObj
            p.Add(MfActive, Nothing, Nothing, Nothing)
            px = MfActive.DataX(nVertex) : py = MfActive.DataY(nVertex)
        Else
            Exit Sub
        End If
        ' The shift is the guide position minus the chosen reference point.
        OffsetObjects(p, pubGuideX - px, pubGuideY - py)
    End Sub

    ' 文字の太字・斜体・下線の切り替え（選択オブジェクト、なければテンプレート）
    Private Sub ToggleFontStyle(ByVal nKind As Integer)
        Dim p As MfPageObj = GetSelected()
        Dim bNew As Boolean
        ' The new state is the negation of the flag on the object MfAttr returns. It is applied to
        ' every target, so a mixed selection ends up uniform.
        Dim d As MfMake = MfAttr()
        Select Case nKind
            Case 0 : bNew = Not d.FontBold
            Case 1 : bNew = Not d.FontItalic
            Case Else : bNew = Not d.FontUnderline
        End Select
        ' The Else branch holds both statements, so changing only the template records no undo
        ' step and does not set bEditFlag.
        If p.Count = 0 Then p.Add(MfTemplate, Nothing, Nothing, Nothing) Else SetUndo(Nothing) : bEditFlag = True
        For Each m As MfMake In p
            Select Case nKind
                Case 0 : m.FontBold = bNew
                Case 1 : m.FontItalic = bNew
                Case Else : m.FontUnderline = bNew
            End Select
            If m IsNot MfTemplate Then m.CalcPoints(False)
        Next m
        Redraw(False)
    End Sub

    Private Sub DoBold()
        ToggleFontStyle(0)
    End Sub

    Private Sub DoItalic()
        ToggleFontStyle(1)
    End Sub

    Private Sub DoUnderline()
        ToggleFontStyle(2)
    End Sub

    ' ページの一覧（sGetPageList, 1 から始まるページ番号のカンマ区切り）への追加・削除
    Private Sub PageListAdd(ByVal nPage As Integer, ByVal keys As Keys)
        ' The InStr searches below need s to start and end with a comma; an empty list becomes ","
        ' so that additions take the form ",n,".
        Dim s As String = AnalyzePage(sGetPageList)
        If Len(sGetPageList) = 0 Then s = ","
        ' Shift を押していれば最後に加えたページからの範囲を加える
        If (keys And Keys.Shift) = Keys.Shift AndAlso Len(s) > 1 Then
            Dim a() As String = Split(Trim(s.Trim(","c)), ",")
            Dim nLast As Integer = CInt2(a(UBound(a))) - 1
            Dim st As Integer = If(nLast < nPage, 1, -1)
            ' Pages are stored 1-based and handled 0-based here. With nLast = 2 and nPage = 5,
            ' pages 4, 5 and 6 are added; with nPage = 0 the step is -1 and pages 2 and 1 are
            ' added. Pages already in the list are skipped.
            For i As Integer = nLast + st To nPage Step st
                If InStr(s, "," & CStr(i + 1) & ",") = 0 Then s = s & CStr(i + 1) & ","
            Next i
        ElseIf InStr(s, "," & CStr(nPage + 1) & ",") = 0 Then
            s = s & CStr(nPage + 1) & ","
        End If
        ' The list is stored without the surrounding commas.
        sGetPageList = s.Trim(","c)
    End Sub

    ' ページの一覧を空にする（ページを削除・移動してページ番号が変わったとき）
    Public Sub ClearPageList()
        sGetPageList = ""
        ShowThumbnailPages()
    End Sub

    Private Sub PageListDelete(ByVal nPage As Integer)
        ' The 1-based page number is removed along with its commas; a page not in the list leaves
        ' it unchanged.
        Dim s As String = Replace(AnalyzePage(sGetPageList), "," & CStr(nPage + 1) & ",", ",")
        sGetPageList = s.Trim(","c)
    End Sub

    ' [キャンバスのサイズ]
    Private Sub DoMenuCanvasSize()
        With frmCanvas
            CenterAlign(frmCanvas, DLG_VERTPOS.DVP_Center)
            .txtWidth.Text = CStr(CanvasWidth)
            .txtHeight.Text = CStr(CanvasHeight)
            .IsAutoCalc()
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' The text goes through Eval, so an expression can be typed; its real part becomes an
            ' integer.
            Dim w As Integer = CInt2(Eval(.txtWidth.Text).Real)
            Dim h As Integer = CInt2(Eval(.txtHeight.Text).Real)
            ' If either side is under 16, nothing changes.
            If w < 16 Or h < 16 Then
                Call GMsgBox("キャンバスのサイズが小さすぎます。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If
            ' Resizing and bEditFlag happen only when a dimension actually differs.
            If w <> CanvasWidth Or h <> CanvasHeight Then
                ReSizeCanvas(w, h, 0)
                bEditFlag = True
            End If
        End With
    End Sub

    ' 始点（0）・終点（1）の頂点を削除
    Private Sub DoMenuVertexDelOne(ByVal Index As Integer)
        If MfActive Is Nothing Then MsgNoActiveObject(0) : Exit Sub
        Dim n As Integer = MfActive.DataCount()
        ' At least two vertices always remain.
        If n <= 2 Then
            Call GMsgBox("頂点が2つ以下なので削除できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        SetUndo(Nothing)
        ' Index 0 deletes the first vertex, and any other value deletes the last one.
        MfActive.DeleteData(If(Index = 0, 0, n - 1))
        MfActive.CalcPoints(False)
        bEditFlag = True
        Redraw(False)
    End Sub
End Class
