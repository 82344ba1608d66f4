Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' 近似直線に関する処理、グループのクリッピング、基本図形の種類の変更、設定の削除
	'----------------------------------------------------------------------

	' 近似直線に関する処理：Yの推定値の予測区間 (0)、Yの平均値の信頼区間 (1)、等確率楕円 (2)
	Private Sub MenuConfInt_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConfInt_0.Click
		' Any exception from the command is swallowed, so EndMenu runs on every path; the two
		' handlers below follow the same pattern with indexes 1 and 2.
		Call StartMenuNotF2(sender, "")
		Try
			DoMenuConfInt(0)
		Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	Private Sub MenuConfInt_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConfInt_1.Click
		Call StartMenuNotF2(sender, "")
		Try
			DoMenuConfInt(1)
		Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	Private Sub MenuConfInt_2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConfInt_2.Click
		Call StartMenuNotF2(sender, "")
		Try
			DoMenuConfInt(2)
		Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub

	' Two-sided Student t quantile: the t with P(T > t) = p, found by bisection on p_t.
	Private Function TQuantile(ByVal p As Double, ByVal df As Double) As Double
		' The search assumes p_t falls as t grows, so when p_t(mid) is still above p the quantile
		' lies above mid. Two hundred halvings of the 0 to 1000 range narrow it far below double
		' precision, and mid is returned as the estimate.
		Dim lo As Double = 0, hi As Double = 1000, mid As Double
		Dim i As Integer
		For i = 1 To 200
			mid = (lo + hi) / 2
			If p_t(mid, df) > p Then lo = mid Else hi = mid
		Next i
		Return mid
	End Function

	Private Function NumStr(ByVal v As Double) As String
		' The "R" format keeps every digit of the double, and the invariant culture keeps the
		' decimal point a period in any locale, because these numbers are pasted into function
		' expression strings.
		Return v.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
	End Function

	''' <summary>
	''' For each selected function made by a straight-line fit (its first child keeps the fitted
	''' data), draws the 95% band of the predicted Y (0) or of the mean of Y (1) as two functions,
	''' or the 95% equal-probability ellipse of the data (2) as a parametric function, on the same
	''' axis as the fit.
	''' </summary>
	Private Sub DoMenuConfInt(ByVal Index As Integer)
		' Candidates are gathered first because the loop below inserts new objects into the page
		' collection that this scan walks.
		Dim col As New MfPageObj
		For Each m As MfMake In MfCollection(MfPage)
			If m.NoParent AndAlso m.Selected AndAlso m.FigType = FigTypeConstants.FIG_FUNC1 Then
				If m.ChildrenCount > 0 Then
					' Children(1) is the first child. More than two points are required because
					' the residual variance divides by n-2.
					If m.Children(1).FigType = FigTypeConstants.FIG_DATASOURCE AndAlso m.Children(1).DataCount > 2 Then col.Add(m, Nothing, Nothing, Nothing)
				End If
			End If
		Next m
		If col.Count() = 0 Then
			GMsgBox("このコマンドは直線近似で作成した関数オブジェクトを元に計算します。<BR>近似元データ（3点以上）を持つ関数オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		SetUndo(Nothing)
		ClearSelection()
		For Each m As MfMake In col
			Dim d As MfMake = m.Children(1)
			Dim n As Integer = d.DataCount
			Dim j As Integer
			Dim xm As Double = 0, ym As Double = 0, sxx As Double = 0, sxy As Double = 0, syy As Double = 0
			' Means first, then sums of squares about them. For points (0,0), (1,1), (2,3): xm=1,
			' ym=4/3, sxx=2, sxy=3, so b=1.5 and a=-1/6.
			For j = 0 To n - 1
				xm += d(j) : ym += d.DataY(j)
			Next j
			xm /= n : ym /= n
			For j = 0 To n - 1
				sxx += (d(j) - xm) ^ 2
				sxy += (d(j) - xm) * (d.DataY(j) - ym)
				syy += (d.DataY(j) - ym) ^ 2
			Next j
			' When every X is equal the slope is undefined, so this fit is skipped and nothing is
			' added for it.
			If sxx = 0 Then Continue For
			Dim b As Double = sxy / sxx
			Dim a As Double = ym - b * xm
			Dim mAfter As MfMake = m
			If Index <= 1 Then
				Dim sres As Double = 0
				For j = 0 To n - 1
					sres += (d.DataY(j) - (a + b * d(j))) ^ 2
				Next j
				' Residual standard error with n-2 degrees of freedom, the same df passed to
				' TQuantile for the 97.5% point.
				Dim s As Double = Math.Sqrt(sres / (n - 2))
				Dim t As Double = TQuantile(0.025, n - 2)
				' The half-width is t*s*sqrt(1+1/n+(X-xm)^2/sxx) for index 0 and the same without
				' the "1+" for index 1. The band is therefore narrowest at X=xm and widens away
				' from it.
				Dim sBand As String = NumStr(t * s) & "*sqrt(" & IIf(Index = 0, "1+", "").ToString & NumStr(1.0# / n) & "+(X-(" & NumStr(xm) & "))^2/" & NumStr(sxx) & ")"
				Dim sLine As String = "(" & NumStr(a) & ")+(" & NumStr(b) & ")*X"
				Dim sign As Integer
				' sign runs +1 then -1. Each copy is inserted after the previous one, so the page
				' order becomes fit, upper bound, lower bound.
				For sign = 1 To -1 Step -2
					Dim mb As New MfMake
					' Each band starts as a copy of the fit, so it keeps the fit's axis and other
					' settings. Only the expression, comment and line style are changed.
					m.CopyObject(mb)
					mb.XFuncStr = sLine & IIf(sign > 0, "+", "-").ToString & sBand
					mb.YFuncStr = ""
					mb.LoopStr = ""
					mb.PointStr = "200"
					mb.CommentStr = IIf(Index = 0, "Yの推定値の95%予測区間", "Yの平均値の95%信頼区間").ToString & IIf(sign > 0, "（上限）", "（下限）").ToString
					mb.LineStyle = LineStyleConstants.Dash
					' Points are computed before insertion so the new object can be drawn at once.
					mb.CalcPoints(False)
					AddMfItemAfter(mb, mAfter)
					mb.Selected = True
					mAfter = mb
				Next sign
			Else
				' Covariance matrix with n-1, its eigenvalues and the angle of the major axis; the
				' 95% ellipse is at chi-square(2) = 5.991.
				Dim cxx As Double = sxx / (n - 1), cxy As Double = sxy / (n - 1), cyy As Double = syy / (n - 1)
				' The eigenvalues of the 2 by 2 covariance come from trace and determinant as tr/2
				' ± sqrt(tr²/4-dt). The Max(0, ...) calls keep rounding from giving a negative
				' square root. For cxx=4, cyy=1, cxy=0 the values are q=1.5, l1=4, l2=1 and th=0,
				' so r1≈4.895 and r2≈2.448.
				Dim tr As Double = cxx + cyy, dt As Double = cxx * cyy - cxy * cxy
				Dim q As Double = Math.Sqrt(Math.Max(0, tr * tr / 4 - dt))
				Dim l1 As Double = tr / 2 + q, l2 As Double = Math.Max(0, tr / 2 - q)
				Dim th As Double = 0.5 * Math.Atan2(2 * cxy, cxx - cyy)
				Dim r1 As Double = Math.Sqrt(5.991 * l1), r2 As Double = Math.Sqrt(5.991 * l2)
				Dim me2 As New MfMake
				m.CopyObject(me2)
				me2.FigType = FigTypeConstants.FIG_FUNC2
				me2.MinStr = "0"
				me2.MaxStr = NumStr(2 * Math.PI)
				' An axis-aligned ellipse with radii r1 and r2 is rotated by th about the mean,
				' and T runs from 0 to 2π.
				me2.XFuncStr = NumStr(xm) & "+(" & NumStr(r1 * Math.Cos(th)) & ")*cos(T)-(" & NumStr(r2 * Math.Sin(th)) & ")*sin(T)"
				me2.YFuncStr = NumStr(ym) & "+(" & NumStr(r1 * Math.Sin(th)) & ")*cos(T)+(" & NumStr(r2 * Math.Cos(th)) & ")*sin(T)"
				me2.LoopStr = ""
				me2.PointStr = "200"
				me2.CommentStr = "95%等確率楕円"
				me2.CalcPoints(False)
				AddMfItemAfter(me2, m)
				me2.Selected = True
				mAfter = me2
			End If
			' The last object added becomes active: the lower band for indexes 0 and 1, the
			' ellipse for index 2.
			SetMfActive(mAfter, False)
		Next m
		bEditFlag = True
		Redraw(False)
	End Sub

	' グループ > クリッピング：グループの境界長方形の外側を描かない（AutoRange）
	Private Sub MenuGroup_Clipping_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroup_Clipping.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuGroupClipping()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	Private Sub DoMenuGroupClipping()
		If MfActive Is Nothing Then Exit Sub
		' Only groups whose FundType is empty qualify. Groups that carry a FundType are refused
		' here.
		If MfActive.FigType <> FigTypeConstants.FIG_GROUP OrElse MfActive.FundType <> "" Then
			GMsgBox("クリッピングは通常のグループに設定できます。グループを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		' The current AutoRange state preselects the matching button.
		Dim nNow As Integer = IIf(MfActive.AutoRange, 0, 1)
		Dim n As Integer = ChooseBoxEx2(nNow, "", "グループの境界長方形の外側にはみ出した部分を表示しないようにしますか。", New Object() {"クリッピングする(&C)", "クリッピングしない(&N)", "キャンセル#"})
		' Any result other than 0 or 1, such as the cancel button, leaves everything unchanged.
		If n < 0 Or n > 1 Then Exit Sub
		Dim bClip As Boolean = (n = 0)
		' Choosing the state that is already set takes no undo and marks no edit.
		If bClip = MfActive.AutoRange Then Exit Sub
		SetUndo(Nothing)
		' The choice is applied to every selected top-level ordinary group, not only the active
		' one.
		For Each m As MfMake In MfCollection(MfPage)
			If m.NoParent AndAlso m.Selected AndAlso m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.FundType = "" Then m.AutoRange = bClip
		Next m
		MfActive.AutoRange = bClip
		bEditFlag = True
		Redraw(False)
	End Sub

	' 基本図形の操作 > グループ内の図形の種類を変更
	Private Sub MenuConvFundType_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConvFundType.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuConvFundType()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' Sets the shape of every fundamental object (not tables or other special ones) in m.
	Private Function SetFundShape(ByVal m As MfMake, ByVal sType As String) As Integer
		' The result counts converted objects, which DoMenuConvFundType uses to tell whether
		' anything changed. An empty FundType is in the list, so untyped fundamental objects are
		' converted too.
		Dim n As Integer
		If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
			Select Case m.FundType
				Case "rect", "rrect", "ellipse", "oellipse", "rhombus", "triup", "tridown", "trileft", "triright", "string", "cross", "upenta", "dpenta", "lpenta", "rpenta", "hhexa", "vhexa", ""
					m.FundType = sType
					m.CalcPoints(False)
					n = 1
			End Select
		ElseIf m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.FundType = "" Then
			' Nested ordinary groups are walked recursively. Groups with a FundType are left alone
			' and add 0.
			For Each c As MfMake In m.Children
				n += SetFundShape(c, sType)
			Next c
		End If
		Return n
	End Function

	Private Sub DoMenuConvFundType()
		' Being Static, nLast keeps the last choice between calls, so the dialog reopens on it.
		Static nLast As Integer
		Dim sel As MfPageObj = SelectedTopObjects()
		If sel.Count() = 0 Then Exit Sub
		Dim types() As String = {"rect", "rrect", "ellipse", "rhombus", "triup", "tridown", "trileft", "triright", "string"}
		Dim n As Integer = ChooseBoxEx2(nLast, "", "選択したグループ内の基本図形の種類を変更します。", New Object() {"長方形(&R)", "角の丸い長方形(&O)", "楕円(&E)", "ひし形(&H)", "上向き三角形(&U)", "下向き三角形(&D)", "左向き三角形(&L)", "右向き三角形(&G)", "文字列のみ(&S)", "キャンセル#"})
		' types is indexed in button order. The cancel button is index 9, one past the last type,
		' so it exits here.
		If n < 0 Or n > types.Length - 1 Then Exit Sub
		nLast = n
		' The undo entry is taken before it is known whether any object will convert.
		SetUndo(Nothing)
		Dim nDone As Integer
		For Each m As MfMake In sel
			nDone += SetFundShape(m, types(n))
		Next m
		If nDone = 0 Then
			GMsgBox("種類を変更できる基本図形がありません。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		bEditFlag = True
		Redraw(False)
	End Sub

	' ヘルプ > メタファイルコンポーザの削除：このプログラムの設定をすべて消して終了する
	Private Sub MenuEraseComposer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuEraseComposer.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			If bEditFlag Then
				GMsgBox("編集中の文書を保存するか閉じてから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			ElseIf GMsgBox("メタファイルコンポーザの設定（ウィンドウの位置、オプション、最近使ったファイルなど）をすべて削除して終了します。<BR>プログラム本体のファイルはそのまま残ります。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Ok Then
				Try
					' DeleteSetting raises an error when the section does not exist. It is ignored
					' so the form still closes.
					DeleteSetting("メタファイル コンポーザ")
				Catch ex As Exception
				End Try
				' FormClosing saves the settings only while pubFormLoaded is set.
				pubFormLoaded = False
				Me.Close()
			End If
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' データと折れ線グラフ > 直線オブジェクトと関数のr2
	Private Sub MenuData_FuncRsq_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuData_FuncRsq.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuFuncRsq()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' With a line graph (a group holding a line, drawn over an axis) and a function selected,
	''' reads the line's points back in axis units (GetDataFromObject), evaluates the function at
	''' their X and reports the coefficient of determination r2 = 1 - SSres/SStot of the function
	''' for those points.
	''' </summary>
	Private Sub DoMenuFuncRsq()
		Dim g As MfMake = Nothing, f As MfMake = Nothing
		For Each m As MfMake In MfCollection(MfPage)
			If m.NoParent AndAlso m.Selected Then
				' Each selected top-level object fills at most one role. The first one with a
				' function becomes f, and the first group holding lines becomes g. Later matches
				' are ignored.
				If f Is Nothing AndAlso FuncOf(m) IsNot Nothing Then
					f = FuncOf(m)
				ElseIf g Is Nothing AndAlso m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.GroupHasLines() Then
					g = m
				End If
			End If
		Next m
		If g Is Nothing Or f Is Nothing Then
			GMsgBox("直線オブジェクト（座標軸に重ねた折れ線グラフ）と関数オブジェクトを1つずつ選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim vx1, vx2, vy1, vy2, px1, px2, py1, py2 As Double
		Dim bLogX, bLogY As Boolean
		Dim n As Integer
		Dim xd() As Double = Nothing, yd() As Double = Nothing
		GetDataFromObject(g, vx1, vx2, bLogX, vy1, vy2, bLogY, px1, px2, py1, py2, n, xd, yd, 1)
		' With fewer than two points the command ends without a message.
		If n < 2 Then Exit Sub
		Dim yf() As Double = Nothing
		If Not f.GetYValue(xd, yf) Then
			GMsgBox("関数の値を計算できませんでした。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			Exit Sub
		End If
		Dim i As Integer, ym As Double, ssr As Double, sst As Double
		For i = 0 To n - 1
			' For yd = 1, 2, 3 and yf = 1, 2, 4, ym = 2, ssr = 1 and sst = 2, so r2 = 0.5.
			ym += yd(i) / n
		Next i
		For i = 0 To n - 1
			ssr += (yd(i) - yf(i)) ^ 2
			sst += (yd(i) - ym) ^ 2
		Next i
		' When every Y is equal SStot is zero and r2 is undefined, so nothing is reported.
		If sst = 0 Then Exit Sub
		Dim r2 As Double = 1 - ssr / sst
		Dim sRes As String = "r2" & vbTab & r2.ToString("G6") & vbCrLf & "n" & vbTab & n & vbCrLf & "残差平方和" & vbTab & ssr.ToString("G6") & vbCrLf
		' The clipboard gets tab-separated name and value lines, written only if ClearClipboard
		' succeeds.
		If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(sRes)
		GMsgBox("直線オブジェクトの " & n & " 点に対する関数の決定係数<BR>r2 = " & r2.ToString("G6") & "<BR>残差平方和 = " & ssr.ToString("G6") & "<BR 2>（結果はクリップボードにコピーしました）", MsgBoxStyle.Information, "", Nothing, 0)
	End Sub

	' 基本図形の操作 > テーブルオブジェクトに変換
	Private Sub MenuConvertToTable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConvertToTable.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuConvertToTable()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' Turns the active fundamental object's text into a table object in its place: each line
	''' becomes a row and tabs (or commas when a line has no tab) separate the cells. The table's
	''' style is chosen in the table format dialog, as for a new table (EditTable).
	''' </summary>
	Private Sub DoMenuConvertToTable()
		If MfActive Is Nothing Then Exit Sub
		Dim ma As MfMake = MfActive
		If ma.FigType <> FigTypeConstants.FIG_FUNDAMENTAL OrElse ma.FundType = "table" Then Exit Sub
		' <BR> and CRLF are both turned into LF before tags are stripped, so each keeps acting as
		' a row break.
		Dim t As String = ToTaglessText(Replace(Replace(ma.Caption, "<BR>", vbLf), vbCrLf, vbLf))
		Dim lines As New List(Of String())
		Dim nCols As Integer = 0
		For Each l As String In Split(t, vbLf)
			' Blank lines do not become rows.
			If Len(Trim(l)) = 0 Then Continue For
			Dim cells() As String
			' The separator is chosen per line. "a,b" gives two cells, while "a<TAB>b,c" gives "a"
			' and "b,c" because the comma is kept when a tab is present.
			If InStr(l, vbTab) > 0 Then cells = Split(l, vbTab) Else cells = Split(l, ",")
			lines.Add(cells)
			' The table is as wide as its longest row, and shorter rows fill only their first
			' cells.
			If cells.Length > nCols Then nCols = cells.Length
		Next l
		If lines.Count = 0 Then
			GMsgBox("テーブルに変換する文字列がありません。<BR>各行をタブかカンマで区切った文字列の基本図形を選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		' The sheet form works only as an editor for the table format. It is disposed in Finally
		' on every path, including the exit below.
		Dim frm As New frmSheet
		Try
			With frm
				.TableMode = True
				.UnloadOnClose = False
				.XSheet1.TableMode = True
				.XSheet1.Clear(lines.Count, nCols, False)
				Dim r As Integer, c As Integer
				For r = 0 To lines.Count - 1
					For c = 0 To lines(r).Length - 1
						.XSheet1(r, c) = Trim(lines(r)(c))
					Next c
				Next r
				.XFuncStr = ""
				.YFuncStr = ""
				.DoTableFormat(True)
				' An empty XFuncStr after the format dialog is taken as cancel, so the object is
				' left unchanged and no undo is recorded.
				If Len(.XFuncStr) = 0 Then Exit Sub
				' The undo entry holds the object as it was before FundType and geometry change.
				SetUndo(ma)
				ma.FundType = "table"
				ma.TextAlign = TextAlignConstants.TA_HCENTER Or TextAlignConstants.TA_VCENTER
				' テーブルは点 0（左上）から下へ、縦書き（90 度）では点 3（左上）から右へ作るので、描いた向きによらず図形の左上をその点にする
				If Int(LimitAngle(ma.FontEscapement)) = 90 Then
					ma.SetDiagonal(Math.Min(ma.DataX(0), ma.DataX(2)), Math.Min(ma.DataY(0), ma.DataY(2)), Math.Max(ma.DataX(0), ma.DataX(2)), Math.Max(ma.DataY(0), ma.DataY(2)), True)
				Else
					ma.SetDiagonal(Math.Min(ma.DataX(0), ma.DataX(2)), Math.Max(ma.DataY(0), ma.DataY(2)), Math.Max(ma.DataX(0), ma.DataX(2)), Math.Min(ma.DataY(0), ma.DataY(2)), True)
				End If
				RestoreTableSub(ma, .XFuncStr, .YFuncStr, .XSheet1, 0, True)
			End With
		Finally
			frm.Dispose()
		End Try
		bEditFlag = True
		Redraw(False)
	End Sub

	' データと折れ線グラフ > テーブルとのリンクを自動生成
	Private Sub MenuFindLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFindLink.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuFindLink()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	''' <summary>
	''' For each selected line graph that has no link yet, looks through the named tables of the
	''' page for two columns whose consecutive rows hold the line's points (read back in axis units,
	''' within a thousandth of the axis range), and links the line to them in the form
	''' "NAME|col|row1|col|row2" that DoMenuLinkedLine writes and LinkUpdate reads.
	''' </summary>
	Private Sub DoMenuFindLink()
		Dim tables As New List(Of MfMake)
		For Each m As MfMake In MfCollection(MfPage)
			' Only named tables can be used because the link refers to the table by its name,
			' upper-cased below.
			If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso m.FundType = "table" AndAlso Len(m.ObjectName) > 0 Then tables.Add(m)
		Next m
		If tables.Count = 0 Then
			GMsgBox("このページには名前の付いたテーブルオブジェクトがありません。<BR>テーブルにオブジェクト名を設定してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim nLinked As Integer, nTried As Integer
		Dim bUndo As Boolean
		For Each g As MfMake In SelectedTopObjects()
			If g.FigType <> FigTypeConstants.FIG_GROUP OrElse Not g.GroupHasLines() Then Continue For
			Dim ln As MfMake = Nothing
			For Each c As MfMake In g.Children
				' Only the group's first line child is examined.
				If c.FigType = FigTypeConstants.FIG_LINE Then ln = c : Exit For
			Next c
			' Lines that already have a link are skipped and do not count as tried.
			If ln Is Nothing OrElse Len(ln.LinkSource) > 0 Then Continue For
			nTried += 1
			Dim vx1, vx2, vy1, vy2, px1, px2, py1, py2 As Double
			Dim bLogX, bLogY As Boolean
			Dim n As Integer
			Dim xd() As Double = Nothing, yd() As Double = Nothing
			GetDataFromObject(g, vx1, vx2, bLogX, vy1, vy2, bLogY, px1, px2, py1, py2, n, xd, yd, 2)
			If n < 2 Then Continue For
			' The tolerance is a thousandth of each axis span. An X axis from 0 to 50 accepts
			' table values within 0.05 of each point.
			Dim tolX As Double = Math.Abs(vx2 - vx1) * 0.001, tolY As Double = Math.Abs(vy2 - vy1) * 0.001
			Dim sLink As String = ""
			For Each t As MfMake In tables
				Dim nR, nC As Integer
				' The shared sheet is refilled from each table in turn by GetTableData.
				frmSheet.xs.TableMode = True
				GetTableData(t, nR, nC, frmSheet.xs)
				' A match needs at least as many rows as the line has points, and two columns.
				If nR < n Or nC < 2 Then Continue For
				Dim v(nR - 1, nC - 1) As Double, ok(nR - 1, nC - 1) As Boolean
				Dim r, c, cx, cy, r0, i As Integer
				For r = 0 To nR - 1
					For c = 0 To nC - 1
						Dim s As String = frmSheet.xs(r, c)
						' Cells that are not numeric keep ok False, so no window that covers them
						' can match.
						If IsNumeric(s) Then v(r, c) = Val(s) : ok(r, c) = True
					Next c
				Next r
				' Search order is X column, then Y column, then starting row, and the first hit
				' wins. The columns need not be adjacent and Y may lie left of X, but the rows
				' must be consecutive and follow the line's point order.
				For cx = 0 To nC - 1
					For cy = 0 To nC - 1
						If cx = cy Then Continue For
						' The last start row leaves room for all n points. With 10 rows and 4
						' points, r0 runs from 0 to 6.
						For r0 = 0 To nR - n
							Dim bMatch As Boolean = True
							For i = 0 To n - 1
								If Not (ok(r0 + i, cx) AndAlso ok(r0 + i, cy)) OrElse Math.Abs(v(r0 + i, cx) - xd(i)) > tolX OrElse Math.Abs(v(r0 + i, cy) - yd(i)) > tolY Then
									bMatch = False
									Exit For
								End If
							Next i
							If bMatch Then
								Dim sName As String = UCase(t.ObjectName)
								' Two specs, X then Y, are joined by a tab, each as
								' name|column|first row|column|last row with zero-based indexes.
								' Table "data" with cx=0, cy=2, r0=1 and n=4 gives "DATA|0|1|0|4"
								' and "DATA|2|1|2|4".
								sLink = sName & "|" & cx & "|" & r0 & "|" & cx & "|" & (r0 + n - 1) & vbTab & sName & "|" & cy & "|" & r0 & "|" & cy & "|" & (r0 + n - 1)
								Exit For
							End If
						Next r0
						If Len(sLink) > 0 Then Exit For
					Next cy
					If Len(sLink) > 0 Then Exit For
				Next cx
				' The first table that matches is used, in page order.
				If Len(sLink) > 0 Then Exit For
			Next t
			If Len(sLink) > 0 Then
				' A single undo entry covers all links, taken only when the first link is actually
				' made.
				If Not bUndo Then SetUndo(Nothing) : bUndo = True
				Dim parts() As String = Split(sLink, vbTab)
				ln.XFuncStr = parts(0)
				ln.YFuncStr = parts(1)
				nLinked += 1
			End If
		Next g
		' The summary counts only line graphs that were not linked before. The page is not redrawn
		' here.
		If nTried = 0 Then
			GMsgBox("リンクしていない折れ線グラフ（座標軸に重ねた直線オブジェクトのグループ）を選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
		Else
			If nLinked > 0 Then bEditFlag = True
			GMsgBox(nTried & " 個の折れ線グラフのうち " & nLinked & " 個をテーブルにリンクしました。", MsgBoxStyle.Information, "", Nothing, 0)
		End If
	End Sub
End Class
