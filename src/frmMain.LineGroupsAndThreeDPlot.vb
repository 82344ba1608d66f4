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
        ' The index i in lines is the series index used for every frmSeries slot, so slot i is
        ' always read back into the same line after the dialog closes.
        Dim lines As List(Of MfMake) = LineChildren(g)
        If lines.Count = 0 Then Exit Sub
        ' Groups with more than 100 lines are refused before any slot is written, so the dialog is
        ' never opened for them and nothing changes.
        If lines.Count > 100 Then
            GMsgBox("100 個を越える折れ線からなるグループは編集できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' Settings are loaded first; the loop below then writes each line's own values over slots
        ' 0 to lines.Count - 1.
        frmSeries.LoadRegistry()
        With frmSeries
            For i As Integer = 0 To lines.Count - 1
                Dim a As MfMake = lines(i)
                ' An invisible line is sent as colour -1 with style 0; the reverse mapping after
                ' OK turns colour -1 back into Invisible and leaves LineColor untouched.
                If a.LineStyle = LineStyleConstants.Invisible Then
                    .SeriesColor(i) = -1 : .SeriesStyle(i) = 0
                Else
                    .SeriesColor(i) = a.LineColor : .SeriesStyle(i) = CInt(a.LineStyle)
                End If
                ' Width travels as text because it is read back through Eval, so the dialog may
                ' return an expression instead of a plain number.
                .SeriesWidth(i) = CStr(a.LineWidth)
                .SeriesPitch(i) = a.LinePitch
                ' Marker index 0 means no marker; it is replaced only when the line's first child
                ' is a vertex marker.
                .SeriesMarker(i) = 0
                Dim mk As MfMake = LineMarker(a)
                If mk IsNot Nothing Then
                    ' Marker outline and fill use -1 for invisible or transparent, matching the -1
                    ' convention used for the line colour.
                    .SeriesMarkerColor(i) = If(mk.LineStyle = LineStyleConstants.Invisible, -1, mk.LineColor)
                    .SeriesMarkerWidth(i) = CStr(mk.LineWidth)
                    .SeriesMarkerFColor(i) = If(mk.FillStyle = FillStyleConstants.FSTransparent, -1, mk.FillColor)
                    .SeriesMarkerSize(i) = CStr(mk.SizeX)
                    .SeriesMarker(i) = .FundTypeToIndex(mk.FundType)
                End If
            Next i
            ' SetMaxSeries is told the real line count so the dialog works only with the slots
            ' just filled.
            .SetMaxSeries(lines.Count)
            CenterAlign(frmSeries, DLG_VERTPOS.DVP_Center)
            ' Cancelling returns before SetUndo, so no undo step is recorded and no line is
            ' touched.
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' The undo point is taken before the first line is changed, so one undo restores the
            ' whole group.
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
                ' Eval turns the width text into a number; for example "1.5" gives 1.5.
                a.LineWidth = CSng(Eval(.SeriesWidth(i)).Real)
                ' マーカーは作り直す
                Dim mk As MfMake = LineMarker(a)
                If mk IsNot Nothing Then
                    For k As Integer = 1 To a.ChildrenCount
                        If a.Children(k) Is mk Then a.Children.Remove(k) : Exit For
                    Next k
                    RemoveMfItem(mk, False)
                End If
                ' SeriesMarker above 0 means a marker shape was chosen; the marker is placed on
                ' the page before its line and linked both ways through Children and MfParent.
                If .SeriesMarker(i) > 0 Then
                    Dim mMark As MfMake = .CreateMarker(i, True)
                    AddMfItemBefore(mMark, a)
                    a.Children.Add(mMark, Nothing, Nothing, Nothing)
                    mMark.MfParent = a
                End If
                ' Points are recalculated after style and marker changes so the redraw uses
                ' current geometry.
                a.CalcPoints(False)
            Next i
        End With
        ' bEditFlag is raised and the page is redrawn only on the OK path.
        bEditFlag = True
        Redraw(False)
    End Sub

    ' 直線の頂点マーカー（IsLineMarker の子）
    Private Function LineMarker(ByVal a As MfMake) As MfMake
        ' Only the first child (Children is 1-based) is checked, so a marker that is not first is
        ' not found and Nothing is returned.
        If a.ChildrenCount > 0 Then
            Dim b As MfMake = a.Children(1)
            If b.IsLineMarker Then Return b
        End If
        Return Nothing
    End Function

    ' テーブルにリンクした系列のグループ（"linksd"）の編集：系列のスタイルを編集して、
    ' リンク元のテーブルの値で頂点を更新する
    Private Sub ConvertSeries2(ByVal g As MfMake)
        ' The link update runs after ConvertSeries whether or not its dialog was confirmed,
        ' because ConvertSeries reports nothing back.
        ConvertSeries(g)
        For Each a As MfMake In LineChildren(g)
            ' Len of a Nothing string is 0, so lines without a link source are skipped.
            If Len(a.LinkSource) > 0 Then a.LinkUpdate(MfPage, Nothing, Nothing)
        Next a
        Redraw(False)
    End Sub

    ' テーブルにリンクした系列のグループを解除してよいか確かめる
    Private Function UngroupLinked(ByVal g As MfMake) As Boolean
        ' True only when OK is pressed; DefaultButton2 makes Cancel the default, so pressing Enter
        ' keeps the group.
        Return GMsgBox("このグループを解除すると、テーブルとのリンクによる系列のまとまりがなくなります。<BR>グループを解除しますか。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Ok
    End Function

    '----------------------------------------------------------------------
    '  線のスタイルが揃っていない直線グループを、直線ごとのグループに分ける
    '  （最初の直線は元のグループに残し、ほかの直線は元のグループの写しに移す）
    '----------------------------------------------------------------------
    Private Sub IndividualizeLineGroup(ByVal p As MfPageObj, ByVal g As MfMake)
        ' Splits the group so that each line after the first gets its own copy of g. For example,
        ' lines L0, L1 and L2 become g holding L0, then L1 with copy ng1, then L2 with copy ng2,
        ' each pair placed after the previous group.
        Dim lines As List(Of MfMake) = LineChildren(g)
        ' With zero or one line there is nothing to split.
        If lines.Count <= 1 Then Exit Sub
        ' after is moved to each new group in turn, so the new pairs follow one another in line
        ' order after g.
        Dim after As MfMake = g
        For i As Integer = 1 To lines.Count - 1
            Dim c As MfMake = lines(i)
            ' The line is found by identity in the 1-based Children and detached from g before it
            ' is given to its new group.
            For k As Integer = 1 To g.ChildrenCount
                If g.Children(k) Is c Then g.Children.Remove(k) : Exit For
            Next k
            Dim ng As New MfMake
            ' The new group takes g's properties through CopyObject and gets exactly one child,
            ' the moved line.
            g.CopyObject(ng, False, False)
            ng.Operated = True
            ng.Children.Add(c, Nothing, Nothing, Nothing)
            c.MfParent = ng
            ' 子はグループより前に並ぶ
            p.Add(c, c.Key, Nothing, after.Key)
            ' The new group is keyed after its line, which keeps the rule that a child comes
            ' before its group.
            p.Add(ng, ng.Key, Nothing, c.Key)
            ng.PageObject = p
            after = ng
        Next i
    End Sub

    ' 選択した直線グループの系列を位置の順（上から下、同じなら左から右）に並べ替える
    Private Sub DoMenuReorder()
        ' Works only on the active object, and only when it is a line group.
        Dim g As MfMake = MfActive
        If g Is Nothing OrElse Not g.IsGroupLine Then
            Call GMsgBox("直線グループを選択してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' Lines are ranked by the mean of their Y data, then by MinX when the means are equal. For
        ' example, a line with Y {10, 30} (mean 20) comes after one with Y {5, 15} (mean 10).
        Dim lines As List(Of MfMake) = LineChildren(g)
        Dim n As Integer = lines.Count
        If n < 2 Then Exit Sub
        Dim key(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim s As Double = 0
            For k As Integer = 0 To lines(i).DataCount - 1
                s += lines(i).DataY(k)
            Next k
            ' A line with no data points gets key 0 instead of dividing by zero.
            key(i) = If(lines(i).DataCount > 0, s / lines(i).DataCount, 0)
        Next i
        ' After sorting, ord(i) is the original index of the line that goes to position i; bDelete
        ' stays all False, so the reorder drops no line.
        Dim ord(n - 1) As Integer, bDelete(n - 1) As Boolean
        For i As Integer = 0 To n - 1 : ord(i) = i : Next i
        ' The comparison uses key first and MinX only to break ties, and it sorts only the index
        ' array, so lines itself stays in its old order for the lookups.
        Array.Sort(ord, Function(a As Integer, b As Integer) If(key(a) <> key(b), key(a).CompareTo(key(b)), lines(a).MinX.CompareTo(lines(b).MinX)))
        Dim bChanged As Boolean = False
        ' If the order is the identity, nothing is changed and no undo step is recorded.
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
        ' Works on the current selection; with nothing selected it shows a message and stops.
        Dim sel As MfPageObj = GetSelected()
        If sel.Count = 0 Then MsgNoActiveObject(0) : Exit Sub
        With frmPickup
            ' The dialog's check list is rebuilt from the names of the selected objects, with a
            ' separate flag for whether the object has a caption.
            .ClearCheckMark()
            For Each m As MfMake In sel
                .Check(m.GetName, Len(m.Caption) > 0)
            Next m
            CenterAlign(frmPickup, DLG_VERTPOS.DVP_Center)
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            For Each m As MfMake In sel
                ' An object stays selected when its type is checked and PickupMatch holds, and the
                ' result is inverted by optLeave. With optLeave, matching objects are deselected
                ' and the rest stay selected, so the delete that follows removes everything that
                ' does not match.
                m.Selected = (.IsChecked(m.GetName, Len(m.Caption) > 0) AndAlso PickupMatch(m)) <> .optLeave.Checked
            Next m
        End With
        ' If the active object lost its selection, the last selected top-level object in page
        ' order becomes active, or Nothing if none is left.
        If MfActive IsNot Nothing AndAlso Not MfActive.Selected Then
            Dim mNew As MfMake = Nothing
            For Each m As MfMake In MfCollection(MfPage)
                If m.NoParent AndAlso m.Selected Then mNew = m
            Next m
            SetMfActive(mNew)
        End If
        ' Afterwards the remaining selection is copied, or deleted (for both delete and leave), or
        ' the key typed in cmbKey is sent in upper case as a menu shortcut.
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
        ' Each of the four conditions has a mode: 0 ignore, 1 must equal, 2 must differ.
        With frmPickup
            Dim nMode() As Integer = {.cmbLineColor.SelectedIndex, .cmbTextColor.SelectedIndex, .cmbLineWidth.SelectedIndex, .cmbLineStyle.SelectedIndex}
            ' All four comparisons are computed, but only those with a nonzero mode are counted.
            ' Val gives 0 for text that is not a number, so the width is then compared with 0.
            Dim bSame() As Boolean = {m.LineColor = .colLineColor.Color, m.TextColor = .colTextColor.Color, m.LineWidth = CSng(Val(.txtLineWidth.Text)), m.LineStyle = CType(.imcStyle.SelectedItem, LineStyleConstants)}
            Dim nUsed As Integer = 0, nHit As Integer = 0
            For i As Integer = 0 To 3
                If nMode(i) > 0 Then
                    nUsed += 1
                    ' A condition hits when equality agrees with the mode. For example, with
                    ' colour in mode 1 and width in mode 2, a same-colour object of a different
                    ' width gets two hits out of two.
                    If bSame(i) = (nMode(i) = 1) Then nHit += 1
                End If
            Next i
            ' With no condition in use every object matches; AND needs all used conditions to hit,
            ' OR needs at least one.
            Return nUsed = 0 OrElse If(.optAND.Checked, nHit = nUsed, nHit > 0)
        End With
    End Function
#End Region

#Region "ページの合成"
    ' 複数のページの図形を1つの新しいページに重ねる
    Private Sub DoCombinePages()
        ' Pages are collected into pages in the order listed; a page listed twice is combined
        ' twice.
        Dim pages As New List(Of MfPageObj)
        With frmMultiCombine
            ' An empty page box is first filled with sGetPageList before the dialog opens.
            If Len(.txtPages.Text) = 0 Then .txtPages.Text = sGetPageList
            CenterAlign(frmMultiCombine, DLG_VERTPOS.DVP_Center)
            If .ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim s As String = AnalyzePage(Trim(.txtPages.Text))
            For Each t As String In Split(s, ",")
                If Len(t) = 0 Then Continue For
                ' Page numbers in the list are 1-based; numbers outside 1 to MfPageMax + 1 are
                ' skipped without a message.
                Dim i As Integer = CInt2(Val(t)) - 1
                If i >= 0 AndAlso i <= MfPageMax Then pages.Add(MfCollection(i))
            Next t
        End With
        ' At least two valid source pages are required before a page is added.
        If pages.Count < 2 Then
            Call GMsgBox("合成元のページを2つ以上指定してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' nStr picks how differing captions at the same place are handled (0 join, 1 keep the
        ' first, 2 use the later); nGrp picks line-group merging (0 into one group, 1 by line
        ' colour, 2 no merging).
        Dim nStr As Integer = If(frmMultiCombine.optString_0.Checked, 0, If(frmMultiCombine.optString_1.Checked, 1, 2))
        Dim nGrp As Integer = If(frmMultiCombine.optLineGroup_0.Checked, 0, If(frmMultiCombine.optLineGroup_1.Checked, 1, 2))
        Dim bMarker As Boolean = frmMultiCombine.chkVertexMarker.Checked

        ' 新しいページ（現在のページの次）に写す
        MfPage = MfPageMax
        If Not DoAddPage(0) Then Exit Sub
        For Each pg As MfPageObj In pages
            For Each m As MfMake In pg
                ' Only top-level objects are visited; their children come along with CopyGroup.
                If Not m.NoParent Then Continue For
                Dim same As MfMake = FindSamePlace(m)
                ' Because copies are added to the target page as the loop runs, an object can
                ' match one copied from an earlier source page. Fundamental objects with equal
                ' captions fall through and are copied as a separate object.
                If same IsNot Nothing AndAlso m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso same.Caption <> m.Caption Then
                    ' 同じ配置で文字列が違う基本図形
                    Select Case nStr
                        Case 0 : same.Caption = same.Caption & "<BR>" & m.Caption
                        Case 2 : same.Caption = m.Caption
                    End Select
                    same.CalcPoints(False)
                    Continue For
                End If
                ' Line groups at the same place are merged by copying each of their lines into an
                ' existing group. With nGrp = 1, if no group matches the first line's style, the
                ' whole group is copied instead.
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
                            ' Each copied line is placed on the page before the target group and
                            ' then linked as its child, so children stay ahead of their group.
                            AddGroupBefore(cc, target)
                            target.Children.Add(cc, Nothing, Nothing, Nothing)
                            cc.MfParent = target
                        Next c
                        Continue For
                    End If
                End If
                ' Any object that was not merged is copied whole, with Selected cleared throughout
                ' the copy, and then added to the page.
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
        ' Returns the first top-level object with the same FigType and FundType whose four bounds
        ' each differ by less than 0.5. For example, MinX 10.2 against 10.6 matches, but 10.0
        ' against 10.5 does not.
        For Each t As MfMake In MfCollection(MfPage)
            If t.NoParent AndAlso t.FigType = m.FigType AndAlso t.FundType = m.FundType _
                AndAlso Math.Abs(t.MinX - m.MinX) < 0.5 AndAlso Math.Abs(t.MinY - m.MinY) < 0.5 _
                AndAlso Math.Abs(t.MaxX - m.MaxX) < 0.5 AndAlso Math.Abs(t.MaxY - m.MaxY) < 0.5 Then Return t
        Next t
        Return Nothing
    End Function

    ' 同じ配置で、最初の直線の線の色（bMarker なら線の種類とマーカーも）が m と同じ直線グループ
    Private Function FindSamePlaceLineStyle(ByVal m As MfMake, ByVal bMarker As Boolean) As MfMake
        ' Only the first line of each group is compared, and the bounds use the same 0.5 tolerance
        ' as FindSamePlace.
        Dim l1 As List(Of MfMake) = LineChildren(m)
        If l1.Count = 0 Then Return Nothing
        For Each t As MfMake In MfCollection(MfPage)
            If Not t.NoParent OrElse Not t.IsGroupLine Then Continue For
            If Math.Abs(t.MinX - m.MinX) >= 0.5 OrElse Math.Abs(t.MinY - m.MinY) >= 0.5 OrElse Math.Abs(t.MaxX - m.MaxX) >= 0.5 OrElse Math.Abs(t.MaxY - m.MaxY) >= 0.5 Then Continue For
            Dim l2 As List(Of MfMake) = LineChildren(t)
            ' A group with no lines, or whose first line has a different colour, is passed over.
            If l2.Count = 0 OrElse l2(0).LineColor <> l1(0).LineColor Then Continue For
            If bMarker Then
                If l2(0).LineStyle <> l1(0).LineStyle Then Continue For
                ' With bMarker set, the lines must also share style, both have a marker or both
                ' lack one, and the markers must have the same FundType.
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
        ' Every line child of every selected top-level line group becomes one sample group;
        ' children for which GetLineDataY returns no values add nothing.
        Dim groups As New List(Of Double())
        For Each g As MfMake In MfCollection(MfPage)
            If Not (g.Selected AndAlso g.NoParent AndAlso g.IsGroupLine) Then Continue For
            For k As Integer = 1 To g.ChildrenCount
                Dim y() As Single = Nothing
                Dim n As Integer = GetLineDataY(g, y, True, k)
                If n > 0 Then groups.Add(Array.ConvertAll(y, Function(v As Single) CDbl(v)))
            Next k
        Next g
        ' The test needs at least two groups.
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
                ' The median is taken from a sorted copy so the group data keep their order. For
                ' example, {3,1,4,2} sorts to {1,2,3,4}, giving (2+3)/2 = 2.5, while {5,1,3} gives
                ' 3.
                Dim s() As Double = CType(a.Clone(), Double())
                Array.Sort(s)
                Dim m As Integer = s.Length
                c = If(m Mod 2 = 1, s(m \ 2), (s(m \ 2 - 1) + s(m \ 2)) / 2)
            Else
                c = a.Average()
            End If
            ' Each value is replaced by its absolute deviation from the group centre; zMean keeps
            ' each group's mean deviation, and zAll and nTotal collect the overall sum and count.
            Dim d() As Double = Array.ConvertAll(a, Function(v As Double) Math.Abs(v - c))
            z.Add(d)
            zMean(i) = d.Average()
            zAll += d.Sum()
            nTotal += d.Length
        Next i
        ' df1 = groups - 1 and df2 = total values - groups; for example, two groups of 3 give (1,
        ' 4). df2 is 0 when every group has only one value.
        Dim df1 As Integer = k0 - 1, df2 As Integer = nTotal - k0
        If df2 <= 0 Then
            Call GMsgBox("データの数が足りません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' zAll becomes the grand mean of the deviations, and ssb and ssw split their spread into
        ' between-group and within-group sums of squares.
        zAll /= nTotal
        Dim ssb As Double = 0, ssw As Double = 0
        For i As Integer = 0 To k0 - 1
            ssb += z(i).Length * (zMean(i) - zAll) ^ 2
            For Each v As Double In z(i)
                ssw += (v - zMean(i)) ^ 2
            Next v
        Next i
        Dim F As Double, P As Double
        ' When ssw is 0, every deviation equals its group mean. F and P are then set directly (0
        ' and 1 when ssb is also 0, otherwise infinity and 0) without calling the evaluator.
        If ssw <= 0 Then
            F = If(ssb <= 0, 0, Double.PositiveInfinity)
            P = If(ssb <= 0, 1, 0)
        Else
            F = (ssb / df1) / (ssw / df2)
            ' F and the degrees of freedom are stored as variables so the expression
            ' p_f(Fv,df1,df2) can use them; its real part is taken as P.
            NumSet("Fv", F) : NumSet("df1", df1) : NumSet("df2", df2)
            P = Eval("p_f(Fv,df1,df2)").Real
        End If
        ' The clipboard gets tab-separated name/value lines, while the message box shows F and P
        ' to four decimals and judges them against 0.05.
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
    '  3次元プロット（FundType "threed"）を ThreeDPlot が保存した文字列から描き直す
    '  XFuncStr: Z=F(X,Y)（X1=..:Y1=..:Z1=.. で媒介変数の面、X2.. で2枚目）、末尾 @XYZ で
    '  X=F(T):Y=G(T):Z=H(T) の3Dライン、@PXYZ で3Dポイント、DATAPLOT... で子のデータ
    '  MinStr/MaxStr: "x|y|t" の範囲, PointStr: "X描画点数|Y描画点数|Yメッシュ数|Xメッシュ数|T描画点数",
    '  YFuncStr: "水平回転|垂直回転|近接歪み率", LoopStr: 座標軸・描画・等高線・ラベルの設定（ThreeDPlot の書き込み順）
    '----------------------------------------------------------------------
    Private Sub UpdateThreeDPlot(ByVal g As MfMake)
        ' Only objects with FundType "threed" and a non-empty XFuncStr are redrawn.
        If g Is Nothing OrElse g.FundType <> "threed" Then Exit Sub
        Dim f As String = g.XFuncStr
        If Len(f) = 0 Then Exit Sub
        ' Keywords are tested on the upper-case copy fu, while the original f is what gets
        ' evaluated.
        Dim fu As String = UCase(f)
        Dim mn() As String = Split(g.MinStr, "|"), mx() As String = Split(g.MaxStr, "|")
        Dim pt() As String = Split(g.PointStr, "|"), vw() As String = Split(g.YFuncStr, "|")
        Dim lp() As String = Split(g.LoopStr, "|")
        ' Evaluation errors are kept silent during the rebuild; every exit below resets the mode
        ' to EEM_DefaultShow.
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        ' 欠けた欄、空の欄、評価できない欄は d とする
        Dim Num = Function(a() As String, i As Integer, d As Double) As Double
                    If i > UBound(a) OrElse Len(Trim(a(i))) = 0 Then Return d
                    Dim r As Double = Eval(a(i)).Real
                    Return If(EvalError() <> 0 OrElse Double.IsNaN(r), d, r)
                End Function
        Dim x0 As Double = Num(mn, 0, -3), x1 As Double = Num(mx, 0, 3)
        Dim y0 As Double = Num(mn, 1, -3), y1 As Double = Num(mx, 1, 3)
        Dim t0 As Double = Num(mn, 2, 0), t1 As Double = Num(mx, 2, 1)
        ' Every count is at least 2, so each later division by (n - 1) is nonzero.
        Dim npx As Integer = Math.Max(2, CInt2(Num(pt, 0, 30))), npy As Integer = Math.Max(2, CInt2(Num(pt, 1, 30)))
        Dim nmy As Integer = Math.Max(2, CInt2(Num(pt, 2, 10))), nmx As Integer = Math.Max(2, CInt2(Num(pt, 3, 10)))
        Dim nt As Integer = Math.Max(2, CInt2(Num(pt, 4, 100)))
        Dim az As Double = Num(vw, 0, 20) * Math.PI / 180, el As Double = Num(vw, 1, 30) * Math.PI / 180
        ' 近接歪み率（%）：奥ほど小さく描く遠近の度合い（0 で平行投影）
        Dim persp As Double = Math.Max(0, Math.Min(0.9, Num(vw, 2, 0) / 100))
        Dim axisFlag As Integer = CInt2(Num(lp, 0, 0))
        ' 描画モード：1 メッシュ, 2 サーフェス, 4 光源指定のサーフェス, 17/18 床面つき, 32 XZライン, 48 YZライン
        Dim pstyle As Integer = CInt2(Num(lp, 28, 2))
        ' kind keeps the low six bits of the style, &H100 fixes the line colour and &H200 fixes
        ' the fill colour. For example, &H212 gives kind 18 with a fixed fill.
        Dim kind As Integer = pstyle And &H3F
        Dim bFixLine As Boolean = (pstyle And &H100) <> 0, bFixFill As Boolean = (pstyle And &H200) <> 0
        ' The Z clip limits apply only when their flag fields are nonzero; otherwise the bounds
        ' are ±1e33.
        Dim zlo As Double = If(Num(lp, 80, 0) <> 0, Num(lp, 81, -1.0E+33), -1.0E+33)
        Dim zhi As Double = If(Num(lp, 82, 0) <> 0, Num(lp, 83, 1.0E+33), 1.0E+33)
        ' Ok rejects a point that is Nothing, NaN, infinite or outside the Z clip. Every point
        ' passes this test before it is drawn or used for a range.
        Dim Ok = Function(q As Double()) q IsNot Nothing AndAlso Not (Double.IsNaN(q(0)) OrElse Double.IsNaN(q(1)) OrElse Double.IsNaN(q(2)) OrElse Double.IsInfinity(q(0)) OrElse Double.IsInfinity(q(1)) OrElse Double.IsInfinity(q(2))) AndAlso q(2) >= zlo AndAlso q(2) <= zhi

        ' 面（格子点の配列）、メッシュの線、3Dライン、3Dポイントをデータの座標で求める
        Dim surfs As New List(Of Double()()())
        Dim mesh As New List(Of List(Of Double()))
        Dim curve As New List(Of Double())
        Dim dots As New List(Of Double())
        Dim bLine As Boolean = fu.EndsWith("@XYZ") OrElse fu = "DATAPLOTXYZ"
        Dim bPoint As Boolean = fu.EndsWith("@PXYZ") OrElse fu = "DATAPLOTPXYZ"
        ' DATAPLOT modes read the first child as a table: MinStr holds the column count, MaxStr
        ' the row count and DataX the cells. A missing or short table ends the update without
        ' changing the drawing.
        If fu.StartsWith("DATAPLOT") Then
            If g.ChildrenCount() = 0 Then SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow) : Exit Sub
            Dim d As MfMake = g.Children(1)
            Dim cols As Integer = CInt2(Val(d.MinStr)), rows As Integer = CInt2(Val(d.MaxStr))
            If cols < 1 OrElse rows < 1 OrElse d.DataCount < cols * rows Then SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow) : Exit Sub
            ' データは行ごとに cols 個ずつ並ぶ
            Dim cell = Function(r As Integer, c As Integer) CDbl(d.DataX(r * cols + c))
            If bLine OrElse bPoint Then
                For r As Integer = 0 To rows - 1
                    ' Each row gives one X, Y, Z point from its first three columns; with fewer
                    ' columns the last column is reused, so one column gives X = Y = Z.
                    Dim q As Double() = {cell(r, 0), cell(r, Math.Min(1, cols - 1)), cell(r, Math.Min(2, cols - 1))}
                    If bLine Then curve.Add(q) Else dots.Add(q)
                Next r
            Else
                ' Z の表：1行目を X、1列目を Y とするときはその行・列を除く
                Dim bRowX As Boolean = fu = "DATAPLOTX" OrElse fu = "DATAPLOTXY", bColY As Boolean = fu = "DATAPLOTY" OrElse fu = "DATAPLOTXY"
                Dim r0 As Integer = If(bRowX, 1, 0), c0 As Integer = If(bColY, 1, 0)
                Dim nu As Integer = cols - c0, nv As Integer = rows - r0
                If nu < 2 OrElse nv < 2 Then SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow) : Exit Sub
                ' Grids are indexed s(x index)(y index) and each point is {x, y, z}.
                Dim s(nu - 1)()() As Double
                For i As Integer = 0 To nu - 1
                    s(i) = New Double(nv - 1)() {}
                    For j As Integer = 0 To nv - 1
                        Dim xv As Double = If(bRowX, cell(0, c0 + i), x0 + (x1 - x0) * i / (nu - 1))
                        Dim yv As Double = If(bColY, cell(r0 + j, 0), y0 + (y1 - y0) * j / (nv - 1))
                        s(i)(j) = {xv, yv, cell(r0 + j, c0 + i)}
                    Next j
                Next i
                surfs.Add(s)
            End If
        ElseIf bLine OrElse bPoint Then
            ' The text before the last "@" is run for each of nt values of T from t0 to t1.
            ' Evaluating it sets X, Y and Z, which are read back; steps that fail are skipped.
            Dim ft As String = f.Substring(0, InStrRev(f, "@") - 1)
            For k As Integer = 0 To nt - 1
                NumSet("T", t0 + (t1 - t0) * k / (nt - 1))
                Eval(ft)
                If EvalError() <> 0 Then Continue For
                Dim q As Double() = {NumGet("X"), NumGet("Y"), NumGet("Z")}
                If bLine Then curve.Add(q) Else dots.Add(q)
            Next k
        Else
            ' X1=..:Y1=..:Z1=.. は媒介変数表示の面（X2.. があれば2枚目）、それ以外は式の値が Z
            Dim nSurf As Integer = If(InStr(fu, "X2=") > 0, 2, If(InStr(fu, "X1=") > 0, 1, 0))
            ' At maps fractions u and v in 0 to 1 onto the x and y ranges and returns one point
            ' per surface; on an error it returns an array of Nothing entries, which Ok then
            ' rejects.
            Dim At = Function(u As Double, v As Double) As Double()()
                         Dim xv As Double = x0 + (x1 - x0) * u, yv As Double = y0 + (y1 - y0) * v
                         NumSet("X", xv) : NumSet("Y", yv)
                         Dim zv As Double = Eval(f).Real
                         If EvalError() <> 0 Then Return New Double(Math.Max(nSurf, 1) - 1)() {}
                         If nSurf = 0 Then Return {New Double() {xv, yv, zv}}
                         Dim r(nSurf - 1)() As Double
                         For k As Integer = 1 To nSurf
                             r(k - 1) = New Double() {NumGet("X" & k), NumGet("Y" & k), NumGet("Z" & k)}
                         Next k
                         Return r
                     End Function
            ' Each surface grid has the mesh counts nmx by nmy, while the mesh lines below are
            ' sampled more finely with the drawing point counts.
            For k As Integer = 0 To Math.Max(nSurf, 1) - 1
                Dim s(nmx - 1)()() As Double
                For i As Integer = 0 To nmx - 1
                    s(i) = New Double(nmy - 1)() {}
                Next i
                surfs.Add(s)
            Next k
            For i As Integer = 0 To nmx - 1
                For j As Integer = 0 To nmy - 1
                    ' With nmx = 10, grid column i is sampled at u = i / 9.
                    Dim r()() As Double = At(i / (nmx - 1), j / (nmy - 1))
                    For k As Integer = 0 To surfs.Count - 1
                        surfs(k)(i)(j) = r(k)
                    Next k
                Next j
            Next i
            ' メッシュの線：X 一定の線（Y 方向に描画点数）と Y 一定の線（X 方向に描画点数）
            For pass As Integer = 0 To 1
                ' Pass 0 draws nmx lines of fixed X, each sampled at npy points along Y; pass 1
                ' swaps the roles through At(v, u). Kind 32 keeps only the fixed-Y lines and kind
                ' 48 only the fixed-X lines.
                If (kind = 32 AndAlso pass = 0) OrElse (kind = 48 AndAlso pass = 1) Then Continue For
                Dim nLines As Integer = If(pass = 0, nmx, nmy), nPts As Integer = If(pass = 0, npy, npx)
                For i As Integer = 0 To nLines - 1
                    Dim polys(Math.Max(nSurf, 1) - 1) As List(Of Double())
                    For k As Integer = 0 To polys.Length - 1
                        polys(k) = New List(Of Double())
                    Next k
                    For j As Integer = 0 To nPts - 1
                        Dim u As Double = i / (nLines - 1), v As Double = j / (nPts - 1)
                        Dim r()() As Double = If(pass = 0, At(u, v), At(v, u))
                        For k As Integer = 0 To polys.Length - 1
                            ' Points that fail Ok are left out, and the rest of the line still
                            ' joins across the gap.
                            If Ok(r(k)) Then polys(k).Add(r(k))
                        Next k
                    Next j
                    ' Polylines with fewer than two points are dropped.
                    mesh.AddRange(polys.Where(Function(q) q.Count >= 2))
                Next i
            Next pass
        End If
        ' Whenever surfaces exist but no mesh line was produced, such as for table data, the grid
        ' rows and columns become the mesh, with the same kind 32/48 rule.
        If surfs.Count > 0 AndAlso mesh.Count = 0 Then
            ' データの面のメッシュは格子の行と列
            For Each s As Double()()() In surfs
                For pass As Integer = 0 To 1
                    If (kind = 32 AndAlso pass = 0) OrElse (kind = 48 AndAlso pass = 1) Then Continue For
                    For i As Integer = 0 To If(pass = 0, s.Length, s(0).Length) - 1
                        Dim poly As New List(Of Double())
                        For j As Integer = 0 To If(pass = 0, s(0).Length, s.Length) - 1
                            Dim q As Double() = If(pass = 0, s(i)(j), s(j)(i))
                            If Ok(q) Then poly.Add(q)
                        Next j
                        If poly.Count >= 2 Then mesh.Add(poly)
                    Next i
                Next pass
            Next s
        End If

        ' 座標軸の範囲：[座標軸を使う] のときは設定値、それ以外はデータの範囲
        Dim all As New List(Of Double())
        ' all gathers every valid drawn point; it sets the automatic axis ranges and the default
        ' colour-map range.
        For Each s As Double()()() In surfs
            all.AddRange(s.SelectMany(Function(row) row).Where(Function(q) Ok(q)))
        Next s
        all.AddRange(curve.Where(Function(q) Ok(q))) : all.AddRange(dots.Where(Function(q) Ok(q)))
        For Each m As List(Of Double()) In mesh
            all.AddRange(m)
        Next m
        ' With no valid point the update stops before the old children are deleted, so the
        ' previous drawing stays.
        If all.Count = 0 Then SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow) : Exit Sub
        Dim lo(2), hi(2) As Double
        For k As Integer = 0 To 2
            lo(k) = all.Min(Function(q) q(k)) : hi(k) = all.Max(Function(q) q(k))
        Next k
        If Not g.AutoRange Then
            Dim lims() As String = {g.LimX1Str, g.LimX2Str, g.LimY1Str, g.LimY2Str, g.LimZ1Str, g.LimZ2Str}
            For k As Integer = 0 To 2
                ' 最小値と最大値が同じ軸はデータの範囲のまま
                Dim a As Double = Num(lims, 2 * k, lo(k)), b As Double = Num(lims, 2 * k + 1, hi(k))
                If a <> b Then lo(k) = a : hi(k) = b
            Next k
        End If
        For k As Integer = 0 To 2
            ' A zero span is widened by 1 on each side so the normalisation never divides by zero;
            ' for example, all z = 5 gives 4 to 6.
            If hi(k) = lo(k) Then lo(k) -= 1 : hi(k) += 1
        Next k
        ' カラーマップ：キーとなる色を Z に沿って直線補間（[Z軸の設定値を適用] で Z 軸の範囲、最小値 < 最大値ならその範囲）
        Dim nKey As Integer = Math.Min(7, Math.Max(2, CInt2(Num(lp, 32, 7))))
        Dim keys(nKey - 1) As Integer
        For k As Integer = 0 To nKey - 1
            keys(k) = CInt2(Num(lp, 33 + k, 0))
        Next k
        Dim cm0 As Double = all.Min(Function(q) q(2)), cm1 As Double = all.Max(Function(q) q(2))
        ' The colour range is the data Z range unless field 40 asks for the Z axis range, or
        ' fields 41 and 42 give an increasing pair.
        If Num(lp, 40, 0) <> 0 Then
            cm0 = lo(2) : cm1 = hi(2)
        ElseIf Num(lp, 41, 0) < Num(lp, 42, 0) Then
            cm0 = Num(lp, 41, 0) : cm1 = Num(lp, 42, 0)
        End If
        ' For example, with 7 keys over 0 to 6, z = 2.5 gives t = 2.5 and a colour halfway between
        ' keys 2 and 3. z = 6 clamps to key segment 5 with w = 1, giving key 6. A flat range
        ' always gives t = 0.5 before scaling.
        Dim MapColor = Function(z As Double) As Integer
                           Dim t As Double = If(cm1 > cm0, (z - cm0) / (cm1 - cm0), 0.5)
                           t = Math.Max(0, Math.Min(1, t)) * (nKey - 1)
                           Dim k As Integer = Math.Min(nKey - 2, CInt(Math.Floor(t)))
                           Dim a As Color = ColorTranslator.FromOle(keys(k)), b As Color = ColorTranslator.FromOle(keys(k + 1))
                           Dim w As Double = t - k
                           Return RGB(CInt(a.R + (CInt(b.R) - a.R) * w), CInt(a.G + (CInt(b.G) - a.G) * w), CInt(a.B + (CInt(b.B) - a.B) * w))
                       End Function

        ' 単位立方体（-0.5..0.5）に移し、方位角で z 軸まわりに回し、仰角で傾けて正射影する。
        ' 奥行きは視線方向の成分（大きいほど奥）
        Dim ca As Double = Math.Cos(az), sa As Double = Math.Sin(az), ce As Double = Math.Cos(el), se As Double = Math.Sin(el)
        Dim Nrm = Function(q As Double()) New Double() {(q(0) - lo(0)) / (hi(0) - lo(0)) - 0.5, (q(1) - lo(1)) / (hi(1) - lo(1)) - 0.5, (q(2) - lo(2)) / (hi(2) - lo(2)) - 0.5}
        Dim Scr = Function(u As Double()) As Double()
                      ' dep grows with x·sin(az) + y·cos(az) and falls with z. The scale 1 / (1 +
                      ' persp·dep) shrinks far points, and the negated second coordinate gives
                      ' higher z a smaller screen y. For example, az = el = 0 gives screen (x, -z)
                      ' with depth y.
                      Dim dep As Double = (u(0) * sa + u(1) * ca) * ce - u(2) * se, k As Double = 1 / (1 + persp * dep)
                      Return New Double() {(u(0) * ca - u(1) * sa) * k, -(u(2) * ce + (u(0) * sa + u(1) * ca) * se) * k, dep}
                  End Function
        Dim pxmin As Double = Double.MaxValue, pxmax As Double = Double.MinValue, pymin As Double = Double.MaxValue, pymax As Double = Double.MinValue
        ' The eight cube corners are projected to find the screen extent of the whole box.
        For c As Integer = 0 To 7
            Dim sq As Double() = Scr({(c And 1) - 0.5, ((c \ 2) And 1) - 0.5, ((c \ 4) And 1) - 0.5})
            pxmin = Math.Min(pxmin, sq(0)) : pxmax = Math.Max(pxmax, sq(0)) : pymin = Math.Min(pymin, sq(1)) : pymax = Math.Max(pymax, sq(1))
        Next c
        ' 立方体をグループの枠に収める
        Dim bx As Single = g.MinX, by As Single = g.MinY, bw As Single = g.SizeX, bh As Single = g.SizeY
        ' One scale fits the box's extent into the group frame on its tighter side, keeping the
        ' aspect ratio, and ToPage centres it in the frame.
        Dim sc As Double = Math.Min(bw / Math.Max(pxmax - pxmin, 0.000001), bh / Math.Max(pymax - pymin, 0.000001))
        Dim cx As Double = (pxmin + pxmax) / 2, cy As Double = (pymin + pymax) / 2
        Dim ToPage = Function(u As Double()) As PointF
                         Dim sq As Double() = Scr(u)
                         Return New PointF(CSng(bx + bw / 2 + (sq(0) - cx) * sc), CSng(by + bh / 2 + (sq(1) - cy) * sc))
                     End Function

        ' 元の図形を消して作り直す（データの子は残す）
        For k As Integer = g.ChildrenCount To 1 Step -1
            Dim c As MfMake = g.Children(k)
            If c.FigType = FigTypeConstants.FIG_DATASOURCE Then Continue For
            c.DeleteChildren(True)
            RemoveMfItem(c, False)
            g.Children.Remove(k)
        Next k
        ' AddChild recalculates points, places the child on the page before g and links it both
        ' ways.
        Dim AddChild = Sub(c As MfMake)
                           c.CalcPoints(False)
                           AddMfItemBefore(c, g)
                           g.Children.Add(c, Nothing, Nothing, Nothing)
                           c.MfParent = g
                       End Sub
        ' 単位立方体の座標の点を結ぶ線（fill >= 0 なら閉じて塗る）。同じ点の繰り返しは線の切れ目
        Dim AddPoly = Sub(us As IEnumerable(Of Double()), col As Integer, w As Single, sty As LineStyleConstants, fill As Integer)
                          Dim c As New MfMake
                          CopyStyle(c, g)
                          c.FigType = FigTypeConstants.FIG_LINE
                          c.LineColor = col : c.LineWidth = w : c.LineStyle = sty
                          c.FillStyle = If(fill >= 0, FillStyleConstants.FSSolid, FillStyleConstants.FSTransparent)
                          If fill >= 0 Then c.FillColor = fill
                          For Each u As Double() In us
                              Dim q As PointF = ToPage(u)
                              c.ForceAddData(q.X, q.Y)
                          Next u
                          If fill >= 0 Then
                              Dim q As PointF = ToPage(us.First())
                              c.ForceAddData(q.X, q.Y)
                              c.Closed = True
                          End If
                          If c.DataCount >= 2 Then AddChild(c)
                      End Sub
        ' 線分を線にする：つながっていて同じ色（col >= 0 なら col、それ以外は Z を 1/32 刻みにしたカラーマップの色）の
        ' 線分は1本にまとめる。toU は単位立方体への写し方
        Dim AddSegs = Sub(sgList As IEnumerable(Of Double()()), col As Integer, w As Single, sty As LineStyleConstants, toU As Func(Of Double(), Double()))
                          ' AddSegs joins a segment to the current run only when it starts where
                          ' the previous one ended (compared before toU) and has the same colour;
                          ' otherwise the run is emitted and a new one begins.
                          Dim run As New List(Of Double()), runCol As Integer = 0, last As Double() = Nothing
                          For Each sg As Double()() In sgList
                              Dim zm As Double = (sg(0)(2) + sg(1)(2)) / 2
                              ' With col < 0 the colour comes from the segment's mid Z rounded to
                              ' 1/32 of the colour range, so nearby segments share a colour and
                              ' merge. For example, over 0 to 32, zm = 10.4 is coloured as 10.
                              Dim c As Integer = If(col >= 0, col, MapColor(If(cm1 > cm0, cm0 + (cm1 - cm0) * Math.Round((zm - cm0) / (cm1 - cm0) * 32) / 32, zm)))
                              If run.Count > 0 AndAlso (c <> runCol OrElse Not sg(0).SequenceEqual(last)) Then AddPoly(run, runCol, w, sty, -1) : run = New List(Of Double())
                              If run.Count = 0 Then run.Add(toU(sg(0)))
                              run.Add(toU(sg(1)))
                              runCol = c : last = sg(1)
                          Next sg
                          If run.Count > 0 Then AddPoly(run, runCol, w, sty, -1)
                      End Sub
        ' Unit passes through segments already in unit-cube coordinates.
        Dim Unit = Function(u As Double()) u
        Dim lw As Single = g.LineWidth, lst As LineStyleConstants = g.LineStyle
        Dim axCol As Integer = CInt2(Num(lp, 22, 0)), axW As Single = CSng(Num(lp, 23, 1))
        ' Sub-axis and grid colours fall back to the axis colour unless fields 70 and 72 enable
        ' their own colours.
        Dim subCol As Integer = If(Num(lp, 70, 0) <> 0, CInt2(Num(lp, 71, 0)), axCol), gridCol As Integer = If(Num(lp, 72, 0) <> 0, CInt2(Num(lp, 73, 0)), axCol)
        Dim subW As Single = CSng(Num(lp, 24, 0.5)), tickW As Single = CSng(Num(lp, 25, 0.5))
        Dim subSty As LineStyleConstants = CType(CInt2(Num(lp, 26, 0)), LineStyleConstants), tickSty As LineStyleConstants = CType(CInt2(Num(lp, 27, 0)), LineStyleConstants)
        ' 奥の面：x, y は視線方向に遠い側、z は下（上から見るとき）
        Dim xf As Double = If(sa * ce >= 0, 0.5, -0.5), yf As Double = If(ca * ce >= 0, 0.5, -0.5), zf As Double = If(se >= 0, -0.5, 0.5)
        ' Plane returns the four corners of the cube face where axis axisK equals at, in the order
        ' (-,-), (+,-), (+,+), (-,+), forming a closed quad.
        Dim Plane = Function(axisK As Integer, at As Double) As Double()()
                        Dim r(3)() As Double
                        For c As Integer = 0 To 3
                            Dim a As Double = If(c = 1 OrElse c = 2, 0.5, -0.5), b As Double = If(c >= 2, 0.5, -0.5)
                            r(c) = If(axisK = 0, New Double() {at, a, b}, If(axisK = 1, New Double() {a, at, b}, New Double() {a, b, at}))
                        Next c
                        Return r
                    End Function
        Dim backs As Double()()() = {Plane(0, xf), Plane(1, yf), Plane(2, zf)}
        ' 背景の面と副軸線（背面）
        If Num(lp, 21, 1) = 0 Then
            For Each pl As Double()() In backs
                AddPoly(pl, subCol, 0, LineStyleConstants.Invisible, CInt2(Num(lp, 20, &HFFFFFF)))
            Next pl
        End If
        ' axisFlag bit 2 outlines the back faces, closed by repeating each first corner.
        If (axisFlag And 2) <> 0 Then
            For Each pl As Double()() In backs
                AddPoly(pl.Concat({pl(0)}), subCol, subW, subSty, -1)
            Next pl
        End If
        ' 目盛り：原点から間隔ごとの値（軸の範囲内）
        Dim Ticks = Function(k As Integer, org As Double, stp As Double) As List(Of Double)
                        Dim r As New List(Of Double)
                        ' Ticks returns org + n·stp inside the axis range, with a tiny tolerance
                        ' at both ends, or nothing when stp <= 0 or more than 1000 ticks would
                        ' result. For example, range 0.3 to 2, origin 0 and step 0.5 give 0.5, 1,
                        ' 1.5 and 2.
                        If stp <= 0 OrElse (hi(k) - lo(k)) / stp > 1000 Then Return r
                        Dim v As Double = org + Math.Ceiling((lo(k) - org) / stp - 0.000000001) * stp
                        Do While v <= hi(k) + stp * 0.000000001
                            r.Add(v) : v += stp
                        Loop
                        Return r
                    End Function
        If (axisFlag And 8) <> 0 Then
            ' 目盛りグリッド線を奥の面に
            Dim us As New List(Of Double()())
            For k As Integer = 0 To 2
                ' Each tick on axis k draws a line across the two back faces not perpendicular to
                ' k. For example, an X tick on the face y = yf runs from z = -0.5 to 0.5.
                For Each v As Double In Ticks(k, Num(lp, 1 + k, 0), Num(lp, 4 + k, 0))
                    Dim w As Double = (v - lo(k)) / (hi(k) - lo(k)) - 0.5
                    For Each pi As Integer In {0, 1, 2}
                        If pi = k Then Continue For
                        Dim other As Integer = 3 - k - pi, atp As Double = {xf, yf, zf}(pi)
                        Dim a(2), b(2) As Double
                        a(k) = w : b(k) = w : a(pi) = atp : b(pi) = atp : a(other) = -0.5 : b(other) = 0.5
                        us.Add({a, b})
                    Next pi
                Next v
            Next k
            AddSegs(us, gridCol, tickW, tickSty, Unit)
        End If

        ' 面の小区画（奥から順に塗る）：光源指定のときは光源ベクトルとの角度で明るさを変える
        Dim ray As Double() = {Num(lp, 29, -1), Num(lp, 30, -1), Num(lp, 31, 1)}
        Dim ambient As Double = Math.Max(0, Math.Min(1, Num(lp, 79, 0)))
        Dim refCol As Color = ColorTranslator.FromOle(CInt2(Num(lp, 76, &HFFFFFF))), refPow As Double = Math.Max(1, Num(lp, 77, 1))
        Dim bPointLight As Boolean = Num(lp, 78, 0) >= 4
        Dim facets As New List(Of Double()())
        For Each s As Double()()() In surfs
            For i As Integer = 0 To s.Length - 2
                For j As Integer = 0 To s(0).Length - 2
                    Dim q As Double()() = {s(i)(j), s(i + 1)(j), s(i + 1)(j + 1), s(i)(j + 1)}
                    ' A facet is the quad between neighbouring grid points and is kept only if all
                    ' four corners pass Ok.
                    If q.All(Function(c) Ok(c)) Then facets.Add(q)
                Next j
            Next i
        Next s
        Dim bSurface As Boolean = kind = 2 OrElse kind = 4 OrElse kind = 18
        Dim bFloor As Boolean = kind = 17 OrElse kind = 18
        ' OnFloor flattens a point onto the bottom or top back plane zf in unit coordinates.
        Dim OnFloor = Function(q As Double()) As Double()
                          Dim u As Double() = Nrm(q)
                          Return New Double() {u(0), u(1), zf}
                      End Function
        ' Segs turns a polyline of n points into n - 1 consecutive pairs.
        Dim Segs = Function(poly As List(Of Double())) Enumerable.Range(0, Math.Max(0, poly.Count - 1)).Select(Function(i) New Double()() {poly(i), poly(i + 1)})
        Dim meshSegs As List(Of Double()()) = mesh.SelectMany(Function(m) Segs(m)).ToList()
        ' lineCol -1 lets AddSegs colour each segment from the colour map.
        Dim lineCol As Integer = If(bFixLine, g.LineColor, -1)

        ' 等高線：各小区画の辺で等高の点を求める（marching squares）
        Dim nCont As Integer = CInt2(Num(lp, 43, 0)), nLevels As Integer = Math.Max(1, CInt2(Num(lp, 44, 10)))
        Dim levels As New List(Of Double)
        For k As Integer = 1 To nLevels
            ' Levels are spaced strictly inside the colour range; for example, 4 levels over 0 to
            ' 10 give 2, 4, 6 and 8.
            levels.Add(cm0 + (cm1 - cm0) * k / (nLevels + 1))
        Next k
        Dim Band = Function(z As Double) As Double
                       ' 等高線で区切った帯の中央の値（塗りつぶしの色）
                       Dim k As Integer = levels.Where(Function(lv) lv <= z).Count()
                       Return cm0 + (cm1 - cm0) * (k + 0.5) / (nLevels + 1)
                   End Function
        Dim contour As New List(Of Double()())
        If (nCont And &H1F) <> 0 Then
            For Each q As Double()() In facets
                For Each lv As Double In levels
                    Dim cut As New List(Of Double())
                    For e As Integer = 0 To 3
                        Dim a As Double() = q(e), b As Double() = q((e + 1) Mod 4)
                        ' An edge yields a point where it crosses the level, or where it starts
                        ' exactly on the level and ends off it. For example, z from 1 to 3 with
                        ' level 2 gives t = 0.5.
                        If (a(2) - lv) * (b(2) - lv) < 0 OrElse (a(2) = lv AndAlso b(2) <> lv) Then
                            Dim t As Double = (lv - a(2)) / (b(2) - a(2))
                            cut.Add({a(0) + (b(0) - a(0)) * t, a(1) + (b(1) - a(1)) * t, lv})
                        End If
                    Next e
                    ' Crossing points are paired in edge order, so a facet with four crossings
                    ' gives two segments.
                    For e As Integer = 0 To cut.Count - 2 Step 2
                        contour.Add({cut(e), cut(e + 1)})
                    Next e
                Next lv
            Next q
        End If
        ' Bit &H100 fixes the 3D contour colour and bit &H200 the floor contour colour; otherwise
        ' -1 leaves them to the colour map.
        Dim c3Col As Integer = If((nCont And &H100) <> 0, CInt2(Num(lp, 45, 0)), -1), cfCol As Integer = If((nCont And &H200) <> 0, CInt2(Num(lp, 46, 0)), -1)
        Dim c3W As Single = CSng(Num(lp, 47, 1)), cfW As Single = CSng(Num(lp, 48, 1))
        Dim c3Sty As LineStyleConstants = CType(CInt2(Num(lp, 49, 0)), LineStyleConstants), cfSty As LineStyleConstants = CType(CInt2(Num(lp, 50, 0)), LineStyleConstants)
        ' 床面の等高線（4 輪郭線, 8 塗りつぶし, 16 単純投影）と床面つきのメッシュ
        If (nCont And &H18) <> 0 Then
            For Each q As Double()() In facets
                Dim zm As Double = q.Average(Function(c) c(2))
                Dim col As Integer = If(cfCol >= 0, cfCol, MapColor(If((nCont And &H8) <> 0, Band(zm), zm)))
                AddPoly(q.Select(Function(c) OnFloor(c)), col, 0, LineStyleConstants.Invisible, col)
            Next q
        End If
        ' Bit 4 draws the contour lines on the floor, and floor kinds 17 and 18 also flatten the
        ' mesh there.
        If (nCont And &H4) <> 0 Then AddSegs(contour, cfCol, cfW, cfSty, OnFloor)
        If bFloor Then AddSegs(meshSegs, lineCol, lw, lst, OnFloor)

        ' 面：奥の小区画から塗る。色は固定の塗りの色、等高線の塗りつぶしなら帯の色、それ以外はカラーマップ
        If bSurface OrElse (nCont And &H2) <> 0 Then
            For Each q As Double()() In facets.OrderByDescending(Function(c) c.Average(Function(p) Scr(Nrm(p))(2)))
                Dim u()() As Double = q.Select(Function(c) Nrm(c)).ToArray()
                Dim zm As Double = q.Average(Function(c) c(2))
                ' The fill is the group's FillColor when fixed, otherwise the colour map at the
                ' facet's mean Z; the contour-fill bit replaces the latter with the band colour.
                Dim col As Integer = If(bFixFill, g.FillColor, MapColor(zm))
                If (nCont And &H2) <> 0 AndAlso Not bFixFill Then col = MapColor(Band(zm))
                If kind = 4 Then
                    ' 法線と光源ベクトル（点光源なら区画の中心から光源の位置へ）の角度で陰影、視線との反射で鏡面の光
                    Dim n As Double() = {(u(2)(1) - u(0)(1)) * (u(3)(2) - u(1)(2)) - (u(2)(2) - u(0)(2)) * (u(3)(1) - u(1)(1)),
                                         (u(2)(2) - u(0)(2)) * (u(3)(0) - u(1)(0)) - (u(2)(0) - u(0)(0)) * (u(3)(2) - u(1)(2)),
                                         (u(2)(0) - u(0)(0)) * (u(3)(1) - u(1)(1)) - (u(2)(1) - u(0)(1)) * (u(3)(0) - u(1)(0))}
                    Dim ctr As Double() = {u.Average(Function(c) c(0)), u.Average(Function(c) c(1)), u.Average(Function(c) c(2))}
                    Dim lv As Double() = If(bPointLight, New Double() {ray(0) - ctr(0), ray(1) - ctr(1), ray(2) - ctr(2)}, ray)
                    Dim nl As Double = Math.Sqrt(n(0) ^ 2 + n(1) ^ 2 + n(2) ^ 2) * Math.Sqrt(lv(0) ^ 2 + lv(1) ^ 2 + lv(2) ^ 2)
                    ' The absolute cosine lights both sides of a facet alike. For example, ambient
                    ' 0.2 and cosine 0.5 give lum = 0.6, with cosine^refPow adding half the
                    ' reflection colour, capped at 255.
                    Dim dotNL As Double = If(nl > 0, Math.Abs(n(0) * lv(0) + n(1) * lv(1) + n(2) * lv(2)) / nl, 0)
                    Dim lum As Double = ambient + (1 - ambient) * dotNL, spec As Double = dotNL ^ refPow
                    Dim b As Color = ColorTranslator.FromOle(col)
                    col = RGB(CInt(Math.Min(255, b.R * lum + refCol.R * spec * 0.5)), CInt(Math.Min(255, b.G * lum + refCol.G * spec * 0.5)), CInt(Math.Min(255, b.B * lum + refCol.B * spec * 0.5)))
                End If
                ' Surface kinds outline each facet with the group's line width and style; contour
                ' fill alone draws no outline.
                AddPoly(u, If(bFixLine, g.LineColor, col), If(bSurface, lw, 0), If(bSurface, lst, LineStyleConstants.Invisible), col)
            Next q
        End If
        ' メッシュ、XZ・YZ ライン（色固定でなければ Z の色）
        If Not bSurface Then AddSegs(meshSegs, lineCol, lw, lst, Nrm)
        ' Bit 1 draws the contour lines at their own height.
        If (nCont And &H1) <> 0 Then AddSegs(contour, c3Col, c3W, c3Sty, Nrm)
        ' 3D ライン、3D ポイント（塗りの色固定でなければ Z の色）
        AddSegs(Segs(curve.Where(Function(q) Ok(q)).ToList()), lineCol, lw, lst, Nrm)
        For Each q As Double() In dots.Where(Function(c) Ok(c))
            Dim c As New MfMake
            CopyStyle(c, g)
            c.FigType = FigTypeConstants.FIG_FUNDAMENTAL
            c.FundType = "ellipse"
            c.LineColor = If(bFixLine, g.LineColor, MapColor(q(2)))
            c.FillStyle = FillStyleConstants.FSSolid
            c.FillColor = If(bFixFill, g.FillColor, MapColor(q(2)))
            ' Each 3D point is a circle of radius max(2, 2 × line width) around its projected
            ' position.
            Dim r As Single = Math.Max(2, 2 * lw), p As PointF = ToPage(Nrm(q))
            c.AddData(p.X - r, p.Y - r) : c.AddData(p.X + r, p.Y + r)
            AddChild(c)
        Next q

        ' 副軸線（境界）：手前の辺
        If (axisFlag And 4) <> 0 Then
            Dim us As New List(Of Double()())
            For c As Integer = 0 To 7
                Dim a As Double() = {(c And 1) - 0.5, ((c \ 2) And 1) - 0.5, ((c \ 4) And 1) - 0.5}
                For k As Integer = 0 To 2
                    If a(k) > 0 Then Continue For
                    Dim b As Double() = CType(a.Clone(), Double())
                    b(k) = 0.5
                    ' 奥の面にある辺は背面の線で描く
                    If Enumerable.Range(0, 3).Any(Function(m) m <> k AndAlso a(m) = {xf, yf, zf}(m)) Then Continue For
                    us.Add({a, b})
                Next k
            Next c
            AddSegs(us, subCol, subW, subSty, Unit)
        End If
        ' 主軸線と目盛り、目盛り文字列：X 軸は手前の下の辺、Y 軸は横の下の辺、Z 軸はその奥の縦の辺
        Dim axes()() As Double = {New Double() {0, -yf, zf}, New Double() {-xf, 0, zf}, New Double() {-xf, yf, 0}}
        ' CommentStr gives an optional Format pattern for each axis, separated by "|".
        Dim fmts() As String = Split(g.CommentStr, "|")
        ' Field 57 packs four bits per axis: horizontal alignment in bits 0 to 11, vertical in
        ' bits 12 to 23.
        Dim align As Integer = CInt2(Num(lp, 57, 0))
        For k As Integer = 0 To 2
            Dim a As Double() = CType(axes(k).Clone(), Double()), b As Double() = CType(axes(k).Clone(), Double())
            a(k) = -0.5 : b(k) = 0.5
            If (axisFlag And 1) <> 0 Then AddPoly({a, b}, axCol, axW, LineStyleConstants.Solid, -1)
            ' 目盛りは軸から外向き（画面上で軸に直交し、立方体の中心から離れる向き）
            Dim pa As PointF = ToPage(a), pb As PointF = ToPage(b), pc As PointF = ToPage({0, 0, 0})
            ' The screen normal of the axis is flipped when it points toward the projected cube
            ' centre; an axis seen end-on has zero length and gets no ticks or labels.
            Dim dx As Double = -(pb.Y - pa.Y), dy As Double = pb.X - pa.X, dl As Double = Math.Sqrt(dx * dx + dy * dy)
            If dl = 0 Then Continue For
            dx /= dl : dy /= dl
            If dx * ((pa.X + pb.X) / 2 - pc.X) + dy * ((pa.Y + pb.Y) / 2 - pc.Y) < 0 Then dx = -dx : dy = -dy
            ' Field 19 has one label bit per axis.
            Dim bLabel As Boolean = (CInt2(Num(lp, 19, 0)) And (1 << k)) <> 0
            ' Pass 0 draws the major ticks (step field 4+k, length field 7+k) with labels, and
            ' pass 1 the minor ticks (step 10+k, length 13+k); both share the origin in field 1+k.
            For pass As Integer = 0 To 1
                If (axisFlag And 1) = 0 AndAlso Not bLabel Then Exit For
                Dim tickLen As Double = Num(lp, If(pass = 0, 7, 13) + k, 0)
                For Each v As Double In Ticks(k, Num(lp, 1 + k, 0), Num(lp, If(pass = 0, 4, 10) + k, 0))
                    Dim u As Double() = CType(axes(k).Clone(), Double())
                    u(k) = (v - lo(k)) / (hi(k) - lo(k)) - 0.5
                    Dim p As PointF = ToPage(u)
                    If (axisFlag And 1) <> 0 AndAlso tickLen > 0 Then
                        Dim c As New MfMake
                        CopyStyle(c, g)
                        c.FigType = FigTypeConstants.FIG_LINE
                        c.LineColor = axCol : c.LineWidth = tickW : c.LineStyle = LineStyleConstants.Solid
                        c.FillStyle = FillStyleConstants.FSTransparent
                        c.ForceAddData(p.X, p.Y) : c.ForceAddData(CSng(p.X + dx * tickLen), CSng(p.Y + dy * tickLen))
                        AddChild(c)
                    End If
                    If pass = 0 AndAlso bLabel Then
                        ' 文字列は軸との距離だけ離し、左右・上下の調整を加えて、横・縦の配置で揃える
                        Dim s As String = If(k <= UBound(fmts) AndAlso Len(fmts(k)) > 0, Format(v, fmts(k)), CStr(CSng(v)))
                        ' A label sits beyond the tick by the distance in field 16+k (default 15),
                        ' shifted by the offsets in fields 51+k and 54+k.
                        Dim dist As Double = Math.Max(0, tickLen) + Num(lp, 16 + k, 15)
                        Dim tx As Double = p.X + dx * dist + Num(lp, 51 + k, 0), ty As Double = p.Y + dy * dist + Num(lp, 54 + k, 0)
                        Dim fs As Single = Math.Max(6, g.FontSize)
                        ' Label size is estimated from the font size; for example, font size 10
                        ' and "2.5" give a box 24 wide and 15 high.
                        Dim w As Single = CSng((Len(s) + 1) * fs * 0.6), h As Single = fs * 1.5F
                        Dim ha As Integer = (align >> (4 * k)) And &HF, va As Integer = (align >> (4 * k + 12)) And &HF
                        Dim c As New MfMake
                        CopyStyle(c, g)
                        CopyFontStyle(c, g)
                        c.FigType = FigTypeConstants.FIG_FUNDAMENTAL
                        c.FundType = "string"
                        c.Caption = s
                        c.TextColor = axCol
                        c.LineStyle = LineStyleConstants.Invisible
                        c.FillStyle = FillStyleConstants.FSTransparent
                        c.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                        ' Alignment values are capped at 2: 0 puts the box's left or top at the
                        ' point, 1 centres it and 2 puts its right or bottom there.
                        Dim lx As Single = CSng(tx - w * Math.Min(2, ha) / 2), ly As Single = CSng(ty - h * Math.Min(2, va) / 2)
                        c.AddData(lx, ly) : c.AddData(lx + w, ly + h)
                        AddChild(c)
                    End If
                Next v
            Next pass
        Next k
        ' The error mode is reset to EEM_DefaultShow at the normal end too.
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
    End Sub
#End Region

End Class
