Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "直線グループ"
    ' 直線グループの直線（FIG_LINE の子）の一覧
    Private Function LineChildren(ByVal g As MfMake) As List(Of MfMake)
        Dim a As New List(Of MfMake)
        If g Is Nothing OrElse g.FigType <> FigTypeConstants.FIG_GROUP Then Return a
        For Each c As MfMake In g.Children
            If c.FigType = FigTypeConstants.FIG_LINE Then a.Add(c)
        Next c
        Return a
    End Function

    '----------------------------------------------------------------------
    '  直線グループの系列のスタイル（線の種類・色・幅・マーカー）を [系列の設定] で編集する
    '----------------------------------------------------------------------
    Private Sub ConvertSeries(ByVal g As MfMake)
        Dim lines As List(Of MfMake) = LineChildren(g)
        If lines.Count = 0 Then Exit Sub
        If lines.Count > 100 Then
            GMsgBox("100 個を越える折れ線からなるグループは編集できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        frmSeries.LoadRegistry()
        With frmSeries
            For i As Integer = 0 To lines.Count - 1
                Dim a As MfMake = lines(i)
                If a.LineStyle = LineStyleConstants.Invisible Then
                    .SeriesColor(i) = -1 : .SeriesStyle(i) = 0
                Else
                    .SeriesColor(i) = a.LineColor : .SeriesStyle(i) = CInt(a.LineStyle)
                End If
                .SeriesWidth(i) = CStr(a.LineWidth)
                .SeriesPitch(i) = a.LinePitch
                .SeriesMarker(i) = 0
                Dim mk As MfMake = LineMarker(a)
                If mk IsNot Nothing Then
                    .SeriesMarkerColor(i) = If(mk.LineStyle = LineStyleConstants.Invisible, -1, mk.LineColor)
                    .SeriesMarkerWidth(i) = CStr(mk.LineWidth)
                    .SeriesMarkerFColor(i) = If(mk.FillStyle = FillStyleConstants.FSTransparent, -1, mk.FillColor)
                    .SeriesMarkerSize(i) = CStr(mk.SizeX)
                    .SeriesMarker(i) = .FundTypeToIndex(mk.FundType)
                End If
            Next i
            .SetMaxSeries(lines.Count)
            CenterAlign(frmSeries, DLG_VERTPOS.DVP_Center)
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            SetUndo(Nothing)
            For i As Integer = 0 To lines.Count - 1
                Dim a As MfMake = lines(i)
                If .SeriesColor(i) = -1 Then
                    a.LineStyle = LineStyleConstants.Invisible
                Else
                    a.LineStyle = .SeriesStyle(i)
                    a.LineColor = .SeriesColor(i)
                End If
                a.LinePitch = .SeriesPitch(i)
                a.LineWidth = CSng(Eval(.SeriesWidth(i)).Real)
                ' マーカーは作り直す
                Dim mk As MfMake = LineMarker(a)
                If mk IsNot Nothing Then
                    For k As Integer = 1 To a.ChildrenCount
                        If a.Children(k) Is mk Then a.Children.Remove(k) : Exit For
                    Next k
                    RemoveMfItem(mk, False)
                End If
                If .SeriesMarker(i) > 0 Then
                    Dim mMark As MfMake = .CreateMarker(i, True)
                    AddMfItemBefore(mMark, a)
                    a.Children.Add(mMark, Nothing, Nothing, Nothing)
                    mMark.MfParent = a
                End If
                a.CalcPoints(False)
            Next i
        End With
        bEditFlag = True
        Redraw(False)
    End Sub

    ' 直線の頂点マーカー（IsLineMarker の子）
    Private Function LineMarker(ByVal a As MfMake) As MfMake
        If a.ChildrenCount > 0 Then
            Dim b As MfMake = a.Children(1)
            If b.IsLineMarker Then Return b
        End If
        Return Nothing
    End Function

    ' テーブルにリンクした系列のグループ（"linksd"）の編集：系列のスタイルを編集して、
    ' リンク元のテーブルの値で頂点を更新する
    Private Sub ConvertSeries2(ByVal g As MfMake)
        ConvertSeries(g)
        For Each a As MfMake In LineChildren(g)
            If Len(a.LinkSource) > 0 Then a.LinkUpdate(MfPage, Nothing, Nothing)
        Next a
        Redraw(False)
    End Sub

    ' テーブルにリンクした系列のグループを解除してよいか確かめる
    Private Function UngroupLinked(ByVal g As MfMake) As Boolean
        Return GMsgBox("このグループを解除すると、テーブルとのリンクによる系列のまとまりがなくなります。<BR>グループを解除しますか。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Ok
    End Function

    '----------------------------------------------------------------------
    '  線のスタイルが揃っていない直線グループを、直線ごとのグループに分ける
    '  （最初の直線は元のグループに残し、ほかの直線は元のグループの写しに移す）
    '----------------------------------------------------------------------
    Private Sub IndividualizeLineGroup(ByVal p As MfPageObj, ByVal g As MfMake)
        Dim lines As List(Of MfMake) = LineChildren(g)
        If lines.Count <= 1 Then Exit Sub
        Dim after As MfMake = g
        For i As Integer = 1 To lines.Count - 1
            Dim c As MfMake = lines(i)
            For k As Integer = 1 To g.ChildrenCount
                If g.Children(k) Is c Then g.Children.Remove(k) : Exit For
            Next k
            Dim ng As New MfMake
            g.CopyObject(ng, False, False)
            ng.Operated = True
            ng.Children.Add(c, Nothing, Nothing, Nothing)
            c.MfParent = ng
            ' 子はグループより前に並ぶ
            p.Add(c, c.Key, Nothing, after.Key)
            p.Add(ng, ng.Key, Nothing, c.Key)
            ng.PageObject = p
            after = ng
        Next i
    End Sub

    ' 選択した直線グループの系列を位置の順（上から下、同じなら左から右）に並べ替える
    Private Sub DoMenuReorder()
        Dim g As MfMake = MfActive
        If g Is Nothing OrElse Not g.IsGroupLine Then
            Call GMsgBox("直線グループを選択してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        Dim lines As List(Of MfMake) = LineChildren(g)
        Dim n As Integer = lines.Count
        If n < 2 Then Exit Sub
        Dim key(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim s As Double = 0
            For k As Integer = 0 To lines(i).DataCount - 1
                s += lines(i).DataY(k)
            Next k
            key(i) = If(lines(i).DataCount > 0, s / lines(i).DataCount, 0)
        Next i
        Dim ord(n - 1) As Integer, bDelete(n - 1) As Boolean
        For i As Integer = 0 To n - 1 : ord(i) = i : Next i
        Array.Sort(ord, Function(a As Integer, b As Integer) If(key(a) <> key(b), key(a).CompareTo(key(b)), lines(a).MinX.CompareTo(lines(b).MinX)))
        Dim bChanged As Boolean = False
        For i As Integer = 0 To n - 1
            If ord(i) <> i Then bChanged = True
        Next i
        If Not bChanged Then Exit Sub
        SetUndo(Nothing)
        ConvertOrdersSub(g, ord, bDelete, n)
        bEditFlag = True
        Redraw(False)
    End Sub
#End Region

#Region "選択"
    ' 選択しているオブジェクトを [種類を指定して選択解除] の種類と条件で絞り込み、
    ' 選択・コピー・削除・他を削除（条件に合わないものを削除）を行う
    Private Sub DoMenuPickup()
        Dim sel As MfPageObj = GetSelected()
        If sel.Count = 0 Then MsgNoActiveObject(0) : Exit Sub
        With frmPickup
            .ClearCheckMark()
            For Each m As MfMake In sel
                .Check(m.GetName, Len(m.Caption) > 0)
            Next m
            CenterAlign(frmPickup, DLG_VERTPOS.DVP_Center)
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            For Each m As MfMake In sel
                m.Selected = (.IsChecked(m.GetName, Len(m.Caption) > 0) AndAlso PickupMatch(m)) <> .optLeave.Checked
            Next m
        End With
        If MfActive IsNot Nothing AndAlso Not MfActive.Selected Then
            Dim mNew As MfMake = Nothing
            For Each m As MfMake In MfCollection(MfPage)
                If m.NoParent AndAlso m.Selected Then mNew = m
            Next m
            SetMfActive(mNew)
        End If
        If frmPickup.optCopy.Checked Then
            DoMenuCopy()
        ElseIf frmPickup.optDelete.Checked OrElse frmPickup.optLeave.Checked Then
            DoMenuDelete()
        ElseIf frmPickup.chkMenuKey.Checked AndAlso Len(Trim(frmPickup.cmbKey.Text)) > 0 Then
            SendKeys.Send(UCase(Trim(frmPickup.cmbKey.Text)))
        End If
        Redraw(False)
    End Sub

    ' frmPickup の線の色・文字の色・線の幅・線の種類の条件（0 適用しない、1 この値だけ、2 この値以外）を
    ' AND または OR で合わせる。適用する条件がなければ True
    Private Function PickupMatch(ByVal m As MfMake) As Boolean
        With frmPickup
            Dim nMode() As Integer = {.cmbLineColor.SelectedIndex, .cmbTextColor.SelectedIndex, .cmbLineWidth.SelectedIndex, .cmbLineStyle.SelectedIndex}
            Dim bSame() As Boolean = {m.LineColor = .colLineColor.Color, m.TextColor = .colTextColor.Color, m.LineWidth = CSng(Val(.txtLineWidth.Text)), m.LineStyle = CType(.imcStyle.SelectedItem, LineStyleConstants)}
            Dim nUsed As Integer = 0, nHit As Integer = 0
            For i As Integer = 0 To 3
                If nMode(i) > 0 Then
                    nUsed += 1
                    If bSame(i) = (nMode(i) = 1) Then nHit += 1
                End If
            Next i
            Return nUsed = 0 OrElse If(.optAND.Checked, nHit = nUsed, nHit > 0)
        End With
    End Function
#End Region

#Region "ページの合成"
    ' 複数のページの図形を1つの新しいページに重ねる
    Private Sub DoCombinePages()
        Dim pages As New List(Of MfPageObj)
        With frmMultiCombine
            If Len(.txtPages.Text) = 0 Then .txtPages.Text = sGetPageList
            CenterAlign(frmMultiCombine, DLG_VERTPOS.DVP_Center)
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim s As String = AnalyzePage(Trim(.txtPages.Text))
            For Each t As String In Split(s, ",")
                If Len(t) = 0 Then Continue For
                Dim i As Integer = CInt2(Val(t)) - 1
                If i >= 0 AndAlso i <= MfPageMax Then pages.Add(MfCollection(i))
            Next t
        End With
        If pages.Count < 2 Then
            Call GMsgBox("合成元のページを2つ以上指定してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        Dim nStr As Integer = If(frmMultiCombine.optString_0.Checked, 0, If(frmMultiCombine.optString_1.Checked, 1, 2))
        Dim nGrp As Integer = If(frmMultiCombine.optLineGroup_0.Checked, 0, If(frmMultiCombine.optLineGroup_1.Checked, 1, 2))
        Dim bMarker As Boolean = frmMultiCombine.chkVertexMarker.Checked

        ' 新しいページ（現在のページの次）に写す
        MfPage = MfPageMax
        If Not DoAddPage(0) Then Exit Sub
        For Each pg As MfPageObj In pages
            For Each m As MfMake In pg
                If Not m.NoParent Then Continue For
                Dim same As MfMake = FindSamePlace(m)
                If same IsNot Nothing AndAlso m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso same.Caption <> m.Caption Then
                    ' 同じ配置で文字列が違う基本図形
                    Select Case nStr
                        Case 0 : same.Caption = same.Caption & "<BR>" & m.Caption
                        Case 2 : same.Caption = m.Caption
                    End Select
                    same.CalcPoints(False)
                    Continue For
                End If
                If same IsNot Nothing AndAlso nGrp <> 2 AndAlso m.IsGroupLine AndAlso same.IsGroupLine Then
                    ' 同じ配置の直線グループ：直線を1つのグループ（または線の色が同じグループ）にまとめる
                    Dim mc As New MfMake
                    m.CopyGroup(mc)
                    Dim target As MfMake = same
                    If nGrp = 1 Then target = FindSamePlaceLineStyle(m, bMarker)
                    If target IsNot Nothing Then
                        For Each c As MfMake In LineChildren(mc)
                            Dim cc As New MfMake
                            c.CopyGroup(cc)
                            AddGroupBefore(cc, target)
                            target.Children.Add(cc, Nothing, Nothing, Nothing)
                            cc.MfParent = target
                        Next c
                        Continue For
                    End If
                End If
                Dim mNew As New MfMake
                m.CopyGroup(mNew)
                mNew.GroupApply("Selected", False)
                AddGroup(mNew)
            Next m
        Next pg
        bEditFlag = True
        Redraw(False)
    End Sub

    ' 新しいページで m と同じ配置（外接矩形）の最上位オブジェクト
    Private Function FindSamePlace(ByVal m As MfMake) As MfMake
        For Each t As MfMake In MfCollection(MfPage)
            If t.NoParent AndAlso t.FigType = m.FigType AndAlso t.FundType = m.FundType _
                AndAlso Math.Abs(t.MinX - m.MinX) < 0.5 AndAlso Math.Abs(t.MinY - m.MinY) < 0.5 _
                AndAlso Math.Abs(t.MaxX - m.MaxX) < 0.5 AndAlso Math.Abs(t.MaxY - m.MaxY) < 0.5 Then Return t
        Next t
        Return Nothing
    End Function

    ' 同じ配置で、最初の直線の線の色（bMarker なら線の種類とマーカーも）が m と同じ直線グループ
    Private Function FindSamePlaceLineStyle(ByVal m As MfMake, ByVal bMarker As Boolean) As MfMake
        Dim l1 As List(Of MfMake) = LineChildren(m)
        If l1.Count = 0 Then Return Nothing
        For Each t As MfMake In MfCollection(MfPage)
            If Not t.NoParent OrElse Not t.IsGroupLine Then Continue For
            If Math.Abs(t.MinX - m.MinX) >= 0.5 OrElse Math.Abs(t.MinY - m.MinY) >= 0.5 OrElse Math.Abs(t.MaxX - m.MaxX) >= 0.5 OrElse Math.Abs(t.MaxY - m.MaxY) >= 0.5 Then Continue For
            Dim l2 As List(Of MfMake) = LineChildren(t)
            If l2.Count = 0 OrElse l2(0).LineColor <> l1(0).LineColor Then Continue For
            If bMarker Then
                If l2(0).LineStyle <> l1(0).LineStyle Then Continue For
                Dim k1 As MfMake = LineMarker(l1(0)), k2 As MfMake = LineMarker(l2(0))
                If (k1 Is Nothing) <> (k2 Is Nothing) Then Continue For
                If k1 IsNot Nothing AndAlso k1.FundType <> k2.FundType Then Continue For
            End If
            Return t
        Next t
        Return Nothing
    End Function
#End Region

#Region "統計"
    '----------------------------------------------------------------------
    '  等分散性の検定（Levene's test）。選択した直線（座標軸上）の Y 座標の値を群とする
    '  nMode 0: 中央値からの偏差（Brown-Forsythe）, 1: 平均値からの偏差
    '----------------------------------------------------------------------
    Private Sub Levene(ByVal nMode As Integer)
        Dim groups As New List(Of Double())
        For Each g As MfMake In MfCollection(MfPage)
            If Not (g.Selected AndAlso g.NoParent AndAlso g.IsGroupLine) Then Continue For
            For k As Integer = 1 To g.ChildrenCount
                Dim y() As Single = Nothing
                Dim n As Integer = GetLineDataY(g, y, True, k)
                If n > 0 Then groups.Add(Array.ConvertAll(y, Function(v As Single) CDbl(v)))
            Next k
        Next g
        If groups.Count < 2 Then
            Call GMsgBox("座標軸上の直線オブジェクト（2つ以上の系列）を選択してください。<BR>各系列の頂点のY座標の値を群として検定します。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        Dim k0 As Integer = groups.Count
        Dim nTotal As Integer = 0
        Dim z As New List(Of Double())
        Dim zMean(k0 - 1) As Double, zAll As Double
        For i As Integer = 0 To k0 - 1
            Dim a() As Double = groups(i)
            Dim c As Double
            If nMode = 0 Then
                Dim s() As Double = CType(a.Clone(), Double())
                Array.Sort(s)
                Dim m As Integer = s.Length
                c = If(m Mod 2 = 1, s(m \ 2), (s(m \ 2 - 1) + s(m \ 2)) / 2)
            Else
                c = a.Average()
            End If
            Dim d() As Double = Array.ConvertAll(a, Function(v As Double) Math.Abs(v - c))
            z.Add(d)
            zMean(i) = d.Average()
            zAll += d.Sum()
            nTotal += d.Length
        Next i
        Dim df1 As Integer = k0 - 1, df2 As Integer = nTotal - k0
        If df2 <= 0 Then
            Call GMsgBox("データの数が足りません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        zAll /= nTotal
        Dim ssb As Double = 0, ssw As Double = 0
        For i As Integer = 0 To k0 - 1
            ssb += z(i).Length * (zMean(i) - zAll) ^ 2
            For Each v As Double In z(i)
                ssw += (v - zMean(i)) ^ 2
            Next v
        Next i
        Dim F As Double, P As Double
        If ssw <= 0 Then
            F = If(ssb <= 0, 0, Double.PositiveInfinity)
            P = If(ssb <= 0, 1, 0)
        Else
            F = (ssb / df1) / (ssw / df2)
            NumSet("Fv", F) : NumSet("df1", df1) : NumSet("df2", df2)
            P = Eval("p_f(Fv,df1,df2)").Real
        End If
        Dim sb As New System.Text.StringBuilder
        sb.Append("Levene's test (" & If(nMode = 0, "median", "mean") & ")" & vbCrLf)
        sb.Append("groups" & vbTab & k0 & vbCrLf)
        sb.Append("F" & vbTab & F & vbCrLf)
        sb.Append("df1" & vbTab & df1 & vbCrLf & "df2" & vbTab & df2 & vbCrLf)
        sb.Append("P" & vbTab & P & vbCrLf)
        Clipboard.SetText(sb.ToString)
        Call GMsgBox("等分散性の検定（" & If(nMode = 0, "中央値", "平均値") & "による）<BR 2>群の数: " & k0 & "<BR>F = " & Format(F, "0.0000") & " (" & df1 & ", " & df2 & ")<BR>P = " & Format(P, "0.0000") & "<BR 2>" & If(P < 0.05, "等分散ではありません（P < 0.05）。", "等分散でないとはいえません。") & "<BR>結果はクリップボードにコピーしました。", MsgBoxStyle.Information, "", Nothing, 0)
    End Sub
#End Region

#Region "3次元プロット"
    '----------------------------------------------------------------------
    '  3次元プロット（FundType "threed"）を保存された文字列から描き直す
    '  XFuncStr: z = f(x, y), MinStr/MaxStr: "x|y|t" の範囲, PointStr: "x の点数|y の点数|x 方向の線数|y 方向の線数|t",
    '  YFuncStr: "方位角|仰角|倍率"。データプロットと媒介変数表示（@XYZ, @PXYZ）は元の線を残す
    '----------------------------------------------------------------------
    Private Sub UpdateThreeDPlot(ByVal g As MfMake)
        If g Is Nothing OrElse g.FundType <> "threed" Then Exit Sub
        Dim f As String = g.XFuncStr
        If Len(f) = 0 OrElse f.StartsWith("DATAPLOT") OrElse InStr(f, "@") > 0 Then Exit Sub
        Dim mn() As String = Split(g.MinStr, "|"), mx() As String = Split(g.MaxStr, "|")
        Dim pt() As String = Split(g.PointStr, "|"), vw() As String = Split(g.YFuncStr, "|")
        If UBound(mn) < 1 OrElse UBound(mx) < 1 Then Exit Sub
        Dim x0 As Double = Eval(mn(0)).Real, x1 As Double = Eval(mx(0)).Real
        Dim y0 As Double = Eval(mn(1)).Real, y1 As Double = Eval(mx(1)).Real
        Dim npx As Integer = Math.Max(2, CInt2(Val(If(UBound(pt) >= 0, pt(0), "30"))))
        Dim npy As Integer = Math.Max(2, CInt2(Val(If(UBound(pt) >= 1, pt(1), "30"))))
        Dim nlx As Integer = Math.Max(2, CInt2(Val(If(UBound(pt) >= 2, pt(2), "10"))))
        Dim nly As Integer = Math.Max(2, CInt2(Val(If(UBound(pt) >= 3, pt(3), "10"))))
        Dim az As Double = Val(If(UBound(vw) >= 0, vw(0), "20")) * Math.PI / 180
        Dim el As Double = Val(If(UBound(vw) >= 1, vw(1), "30")) * Math.PI / 180
        Dim zoom As Double = Val(If(UBound(vw) >= 2, vw(2), "1"))
        If zoom <= 0 Then zoom = 1
        If x1 = x0 OrElse y1 = y0 Then Exit Sub

        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        ' 格子の線（x 一定の線と y 一定の線）を単位立方体の座標で求める
        Dim polys As New List(Of List(Of Double()))
        Dim zmin As Double = Double.MaxValue, zmax As Double = Double.MinValue
        For pass As Integer = 0 To 1
            Dim nLines As Integer = If(pass = 0, nlx, nly), nPts As Integer = If(pass = 0, npy, npx)
            For i As Integer = 0 To nLines - 1
                Dim poly As New List(Of Double())
                For j As Integer = 0 To nPts - 1
                    Dim u As Double = i / (nLines - 1), v As Double = j / (nPts - 1)
                    Dim xv As Double = If(pass = 0, x0 + (x1 - x0) * u, x0 + (x1 - x0) * v)
                    Dim yv As Double = If(pass = 0, y0 + (y1 - y0) * v, y0 + (y1 - y0) * u)
                    NumSet("x", xv) : NumSet("y", yv)
                    Dim zv As Double = Eval(f).Real
                    If EvalError() <> 0 OrElse Double.IsNaN(zv) OrElse Double.IsInfinity(zv) Then Continue For
                    poly.Add(New Double() {(xv - x0) / (x1 - x0) - 0.5, (yv - y0) / (y1 - y0) - 0.5, zv})
                    zmin = Math.Min(zmin, zv) : zmax = Math.Max(zmax, zv)
                Next j
                If poly.Count >= 2 Then polys.Add(poly)
            Next i
        Next pass
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        If polys.Count = 0 Then Exit Sub
        Dim zr As Double = If(zmax > zmin, zmax - zmin, 1)

        ' 方位角で z 軸まわりに回し、仰角で傾けて正射影する
        Dim ca As Double = Math.Cos(az), sa As Double = Math.Sin(az), ce As Double = Math.Cos(el), se As Double = Math.Sin(el)
        Dim proj As New List(Of List(Of PointF))
        Dim pxmin As Double = Double.MaxValue, pxmax As Double = Double.MinValue, pymin As Double = Double.MaxValue, pymax As Double = Double.MinValue
        For Each poly As List(Of Double()) In polys
            Dim pl As New List(Of PointF)
            For Each q As Double() In poly
                Dim zq As Double = (q(2) - zmin) / zr - 0.5
                Dim xr As Double = q(0) * ca - q(1) * sa
                Dim yr As Double = q(0) * sa + q(1) * ca
                Dim sx As Double = xr
                Dim sy As Double = -(zq * ce + yr * se)
                pl.Add(New PointF(CSng(sx), CSng(sy)))
                pxmin = Math.Min(pxmin, sx) : pxmax = Math.Max(pxmax, sx)
                pymin = Math.Min(pymin, sy) : pymax = Math.Max(pymax, sy)
            Next q
            proj.Add(pl)
        Next poly

        ' グループの枠に収める（倍率 zoom で中心から拡大）
        Dim bx As Single = g.MinX, by As Single = g.MinY, bw As Single = g.SizeX, bh As Single = g.SizeY
        Dim sc As Double = zoom * Math.Min(bw / Math.Max(pxmax - pxmin, 0.000001), bh / Math.Max(pymax - pymin, 0.000001))
        Dim cx As Double = (pxmin + pxmax) / 2, cy As Double = (pymin + pymax) / 2

        ' 元の線を消して作り直す
        For Each c As MfMake In LineChildren(g)
            c.DeleteChildren(True)
            RemoveMfItem(c, False)
        Next c
        For k As Integer = g.ChildrenCount To 1 Step -1
            If g.Children(k).FigType = FigTypeConstants.FIG_LINE Then g.Children.Remove(k)
        Next k
        For Each pl As List(Of PointF) In proj
            Dim c As New MfMake
            CopyStyle(c, g)
            c.FigType = FigTypeConstants.FIG_LINE
            c.FillStyle = FillStyleConstants.FSTransparent
            For Each q As PointF In pl
                c.ForceAddData(CSng(bx + bw / 2 + (q.X - cx) * sc), CSng(by + bh / 2 + (q.Y - cy) * sc))
            Next q
            c.CalcPoints(False)
            AddMfItemBefore(c, g)
            g.Children.Add(c, Nothing, Nothing, Nothing)
            c.MfParent = g
        Next pl
    End Sub
#End Region

End Class
