Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' データと折れ線グラフ／折れ線の編集／ポリポリゴン
	'----------------------------------------------------------------------

	' テーブルからリンク貼り付け（Ctrl+Shift+K と同じ処理）
	Private Sub MenuData_Link_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuData_Link.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuLinkedLine()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' 関数近似の元データを復元
	Private Sub MenuData_Restore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuData_Restore.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuDataRestore()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' The function object itself, or the single function child of a plain group.
	Private Function FuncOf(ByVal m As MfMake) As MfMake
		If m.FigType = FigTypeConstants.FIG_FUNC1 Or m.FigType = FigTypeConstants.FIG_FUNC2 Then Return m
		If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then
			Dim c As MfMake = m.Children.Item(1)
			If c.FigType = FigTypeConstants.FIG_FUNC1 Or c.FigType = FigTypeConstants.FIG_FUNC2 Then Return c
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Each selected fitted function keeps the data it was fitted to as a data-source child;
	''' that data is put back on the page as a line object just after the function.
	''' </summary>
	Private Sub DoMenuDataRestore()
		Dim col As New MfPageObj
		For Each m As MfMake In MfCollection(MfPage)
			If m.Selected And m.NoParent Then
				Dim f As MfMake = FuncOf(m)
				If f IsNot Nothing Then
					If f.CanRetrieveDataSource Then col.Add(m, Nothing, Nothing, Nothing)
				End If
			End If
		Next m
		If col.Count() = 0 Then Exit Sub
		If GMsgBox("関数近似に使った元のデータを直線オブジェクトとして復元します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
		SetUndo(Nothing)
		ClearSelection()
		Dim mLast As MfMake = Nothing
		For Each m As MfMake In col
			Dim mData As MfMake = FuncOf(m).RetrieveDataSource()
			If mData IsNot Nothing Then
				mData.CalcPoints(False)
				AddMfItemAfter(mData, m)
				mData.Selected = True
				mLast = mData
			End If
		Next m
		If mLast IsNot Nothing Then SetMfActive(mLast, False)
		bEditFlag = True
		Redraw(False)
	End Sub

	' クリップボードX→関数のY：クリップボードの各行の先頭の値を X として関数の Y を計算し、X と Y の表をコピーする
	Private Sub MenuData_FuncY_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuData_FuncY.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuDataFuncY()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub DoMenuDataFuncY()
		If MfActive Is Nothing Then Exit Sub
		Dim f As MfMake = FuncOf(MfActive)
		If f Is Nothing Then Exit Sub
		If Not Clipboard.ContainsText Then
			GMsgBox("X の値を1行に1つずつクリップボードにコピーしてから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim lines() As String = Split(Replace(Clipboard.GetText(), vbCrLf, vbLf), vbLf)
		Dim n As Integer = lines.Length
		Do While n > 0 AndAlso Len(Trim(lines(n - 1))) = 0
			n = n - 1
		Loop
		If n = 0 Then Exit Sub
		Dim xs(n - 1) As String, ys() As String = Nothing
		Dim i As Integer
		For i = 0 To n - 1
			Dim s As String = Trim(lines(i))
			Dim p As Integer = InStr(s, vbTab)
			If p > 0 Then s = Strings.Left(s, p - 1)
			If IsNumeric(s) Then xs(i) = s Else xs(i) = ""
		Next i
		If Not f.GetYData(xs, ys) Then
			GMsgBox("関数の値を計算できませんでした。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			Exit Sub
		End If
		Dim sb As New System.Text.StringBuilder
		For i = 0 To n - 1
			sb.Append(xs(i)).Append(vbTab).Append(ys(i)).Append(vbCrLf)
		Next i
		If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(sb.ToString)
	End Sub

	' 指定した周期で平均
	Private Sub MenuPeriodic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPeriodic.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuPeriodicMean()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Folds each selected line (or the lines of a selected plain group) into the given number of
	''' vertices and averages the vertices that fall on the same place of the period
	''' (MfMake.MeanPeriodic); X and Y, or only Y, are averaged.
	''' </summary>
	Private Sub DoMenuPeriodicMean()
		Static sLastPeriod As String
		Static nMode As Integer
		Dim bOK As Boolean
		If MfActive IsNot Nothing Then bOK = (MfActive.FigType = FigTypeConstants.FIG_LINE Or MfActive.GroupHasLines())
		If Not bOK Then
			GMsgBox("このコマンドは周期（頂点数）を指定して頂点を平均します。<BR>直線オブジェクトまたは直線のグループを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		If Len(sLastPeriod) = 0 Then sLastPeriod = "20"
		Dim s As String = Narrow(GInputBox(Nothing, "周期（1周期の頂点数）を入力してください。", "", sLastPeriod))
		If Len(s) = 0 Then Exit Sub
		Dim n As Integer = CInt2(Eval(s).Real)
		If n < 1 Then Exit Sub
		sLastPeriod = s
		Dim m As Integer = ChooseBoxEx2(nMode, "", "周期ごとに平均する座標を選んでください。", New Object() {"X座標とY座標を平均(&A)", "Y座標のみ平均(&Y)", "キャンセル#"})
		If m < 0 Or m > 1 Then Exit Sub
		nMode = m
		SetUndo(Nothing)
		For Each mf As MfMake In MfCollection(MfPage)
			If mf.Selected And mf.NoParent Then
				If mf.FigType = FigTypeConstants.FIG_LINE Or (mf.FigType = FigTypeConstants.FIG_GROUP And mf.FundType = "") Then
					mf.MeanPeriodic(n, m)
					mf.CalcPoints(False)
				End If
			End If
		Next mf
		bEditFlag = True
		Redraw(False)
	End Sub

	' 各頂点からガイド線に垂線を引く
	Private Sub MenuPerpendicular_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPerpendicular.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuPerpendicularToGuide()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Draws from every vertex of the active line a segment perpendicular to the horizontal or
	''' the vertical guide, ending on it; the segments are grouped.
	''' </summary>
	Private Sub DoMenuPerpendicularToGuide()
		Static nDir As Integer
		If Not pubGuideShow Then
			NeedGuide()
			Exit Sub
		End If
		If MfActive Is Nothing Then Exit Sub
		Dim src As MfMake = MfActive
		If src.FigType = FigTypeConstants.FIG_GROUP AndAlso src.ChildrenCount = 1 Then src = src.Children.Item(1)
		If src.FigType <> FigTypeConstants.FIG_LINE Then
			GMsgBox("直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim d As Integer = ChooseBoxEx2(nDir, "", "垂線を引くガイド線を選んでください。", New Object() {"水平ガイド線(&H)", "垂直ガイド線(&V)", "キャンセル#"})
		If d < 0 Or d > 1 Then Exit Sub
		nDir = d
		SetUndo(Nothing)
		ClearSelection()
		Dim mg As New MfMake
		CopyStyle(mg, MfTemplate)
		mg.FigType = FigTypeConstants.FIG_GROUP
		mg.FundType = ""
		Dim i As Integer
		For i = 0 To src.DataCount - 1
			Dim x As Single = src(i), y As Single = src.DataY(i)
			Dim ml As New MfMake
			CopyStyle(ml, MfTemplate)
			ml.FigType = FigTypeConstants.FIG_LINE
			ml.AddData(x, y)
			If d = 0 Then ml.AddData(x, pubGuideY) Else ml.AddData(pubGuideX, y)
			ml.CalcPoints(False)
			Family(mg, ml)
		Next i
		If mg.ChildrenCount = 0 Then Exit Sub
		SetGroupBorder(mg)
		AddGroup(mg)
		mg.Selected = True
		SetMfActive(mg, False)
		bEditFlag = True
		Redraw(False)
	End Sub

	' The border of a new plain group is the rectangle around its children.
	Private Sub SetGroupBorder(ByVal mg As MfMake)
		Dim x1 As Single = 1.0E+33, y1 As Single = 1.0E+33, x2 As Single = -1.0E+33, y2 As Single = -1.0E+33
		For Each c As MfMake In mg.Children
			If c.MinX < x1 Then x1 = c.MinX
			If c.MinY < y1 Then y1 = c.MinY
			If c.MaxX > x2 Then x2 = c.MaxX
			If c.MaxY > y2 Then y2 = c.MaxY
		Next c
		mg.ClearData()
		mg.AddData(x1, y2)
		mg.AddData(x2, y2)
		mg.AddData(x2, y1)
		mg.AddData(x1, y1)
		mg.CalcPoints(False)
	End Sub

	' ガイド線の交点から直線に垂線を描く
	Private Sub MenuPerpendicularLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPerpendicularLine.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuPerpendicularFromGuide()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Draws a line from the guide intersection to its foot on the active line: the foot on the
	''' nearest segment (or on the segment's extension when the line has one segment).
	''' </summary>
	Private Sub DoMenuPerpendicularFromGuide()
		If Not pubGuideShow Then
			NeedGuide()
			Exit Sub
		End If
		If MfActive Is Nothing Then Exit Sub
		Dim src As MfMake = MfActive
		If src.FigType = FigTypeConstants.FIG_GROUP AndAlso src.ChildrenCount = 1 Then src = src.Children.Item(1)
		If src.FigType <> FigTypeConstants.FIG_LINE OrElse src.DataCount < 2 Then
			GMsgBox("直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim px As Double = pubGuideX, py As Double = pubGuideY
		Dim best As Double = Double.MaxValue
		Dim fx As Double, fy As Double
		Dim i As Integer
		For i = 0 To src.DataCount - 2
			Dim ax As Double = src(i), ay As Double = src.DataY(i)
			Dim bx As Double = src(i + 1), by As Double = src.DataY(i + 1)
			Dim vx As Double = bx - ax, vy As Double = by - ay
			Dim l2 As Double = vx * vx + vy * vy
			If l2 = 0 Then Continue For
			Dim t As Double = ((px - ax) * vx + (py - ay) * vy) / l2
			' A single segment is treated as an infinite line; otherwise the foot stays on a segment.
			If src.DataCount > 2 Then t = Math.Max(0, Math.Min(1, t))
			Dim qx As Double = ax + t * vx, qy As Double = ay + t * vy
			Dim d2 As Double = (qx - px) ^ 2 + (qy - py) ^ 2
			If d2 < best Then best = d2 : fx = qx : fy = qy
		Next i
		If best = Double.MaxValue Or best = 0 Then Exit Sub
		SetUndo(Nothing)
		ClearSelection()
		Dim ml As New MfMake
		CopyStyle(ml, MfTemplate)
		ml.FigType = FigTypeConstants.FIG_LINE
		ml.AddData(CSng(px), CSng(py))
		ml.AddData(CSng(fx), CSng(fy))
		ml.CalcPoints(False)
		AddMfItem(ml)
		ml.Selected = True
		SetMfActive(ml, False)
		bEditFlag = True
		Redraw(False)
	End Sub

	' ポリポリゴンのグループを作成：選択した図形をグループ化し、重なりを互い違いに塗る複合図形にする
	Private Sub MenuPolyPolygon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPolyPolygon.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuPolyPolygon()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub DoMenuPolyPolygon()
		Dim n As Integer
		For Each m As MfMake In MfCollection(MfPage)
			If m.Selected And m.NoParent Then
				If m.FigType <> FigTypeConstants.FIG_LINE And m.FigType <> FigTypeConstants.FIG_CURVE Then
					GMsgBox("ポリポリゴンは直線または曲線のオブジェクトだけから作成できます。", MsgBoxStyle.Information, "", Nothing, 0)
					Exit Sub
				End If
				n = n + 1
			End If
		Next m
		If n < 2 Then
			GMsgBox("直線または曲線のオブジェクトを2つ以上選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim mg As MfMake = MakeGroup(0, 0, 0, 0, True)
		If mg Is Nothing Then mg = MfActive
		If mg Is Nothing Then Exit Sub
		If mg.FigType <> FigTypeConstants.FIG_GROUP Then Exit Sub
		mg.FundType = "polypolygon"
		' The compound figure is filled with the style of its first member.
		CopyStyle(mg, mg.Children.Item(1))
		mg.FigType = FigTypeConstants.FIG_GROUP
		mg.FundType = "polypolygon"
		mg.CalcPoints(False)
		bEditFlag = True
		Redraw()
	End Sub
End Class
