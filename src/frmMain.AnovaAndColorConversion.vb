Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'----------------------------------------------------------------------
	' その他 > 分析：分散分析
	' データはワークシートやテーブルで入力してコピーした表（タブ区切り）をクリップボードから読む。
	' 列が水準（群）、行が個体（反復）で、数値でない先頭行・先頭列は見出しとして読み飛ばす。
	' 結果の分散分析表は一覧で表示し、タブ区切りでクリップボードにコピーする。
	'----------------------------------------------------------------------
	Private Sub MenuAnova1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAnova1.Click
		' Each handler passes the design code that DoMenuAnova's Select Case and summary expect,
		' from 0 for one-way to 5 for both factors within subjects.
		DoMenuAnovaFromMenu(sender, 0)
	End Sub
	Private Sub MenuAnova1Repeat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAnova1Repeat.Click
		DoMenuAnovaFromMenu(sender, 1)
	End Sub
	Private Sub MenuAnova2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAnova2.Click
		DoMenuAnovaFromMenu(sender, 2)
	End Sub
	Private Sub MenuAnova2Repeat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAnova2Repeat.Click
		DoMenuAnovaFromMenu(sender, 3)
	End Sub
	Private Sub MenuAnova2Within1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAnova2Within1.Click
		DoMenuAnovaFromMenu(sender, 4)
	End Sub
	Private Sub MenuAnova2Within2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAnova2Within2.Click
		DoMenuAnovaFromMenu(sender, 5)
	End Sub
	Private Sub DoMenuAnovaFromMenu(ByVal sender As Object, ByVal nDesign As Integer)
		' StartMenuNotF2 runs before the Try and EndMenu after it, so EndMenu still runs when the
		' calculation throws.
		Call StartMenuNotF2(sender, "")
		Try
			DoMenuAnova(nDesign)
		Catch ex As Exception
			' The exception text is appended to the message, so a failure inside p_f or an array
			' bound error is reported rather than lost.
			GMsgBox("分散分析を計算できませんでした。" & ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
		End Try
		Call EndMenu()
	End Sub

	''' <summary>
	''' Reads the clipboard's tab-separated table into v(row, col) with ok(row, col) for the
	''' numeric cells. A first row or column holding no number is a header and is skipped.
	''' </summary>
	Private Function AnovaReadClipboard(ByRef v(,) As Double, ByRef ok(,) As Boolean, ByRef nRow As Integer, ByRef nCol As Integer) As Boolean
		If Not Clipboard.ContainsText Then Return False
		' CRLF is turned into LF before splitting, so text copied with either line ending gives
		' the same rows.
		Dim lines() As String = Split(Replace(Clipboard.GetText(), vbCrLf, vbLf), vbLf)
		Dim rows As New List(Of String())
		For Each l As String In lines
			' Blank or whitespace-only lines are dropped, so a trailing line break adds no row,
			' but a blank line inside the data also closes the gap between rows.
			If Len(Trim(l)) > 0 Then rows.Add(Split(l, vbTab))
		Next l
		If rows.Count = 0 Then Return False
		Dim i As Integer, j As Integer, nc As Integer
		' nc is the widest row, so shorter rows leave their missing cells with ok False.
		For Each r As String() In rows
			If r.Length > nc Then nc = r.Length
		Next r
		Dim r0 As Integer = 0, c0 As Integer = 0
		Dim bNum As Boolean = False
		' The first row counts as a header only when none of its cells is numeric, e.g. "A", "B",
		' "C" is skipped while "名前", "3" is kept as data.
		For j = 0 To rows(0).Length - 1
			If IsNumeric(Trim(rows(0)(j))) Then bNum = True
		Next j
		If Not bNum Then r0 = 1
		bNum = False
		' The first column is tested only over the rows after any header, and rows(i)(0) always
		' exists because Split returns at least one element.
		For i = r0 To rows.Count - 1
			If IsNumeric(Trim(rows(i)(0))) Then bNum = True
		Next i
		If Not bNum Then c0 = 1
		nRow = rows.Count - r0
		nCol = nc - c0
		' A clipboard holding only a header row or only a header column gives nRow or nCol of 0
		' and fails here.
		If nRow < 1 Or nCol < 1 Then Return False
		ReDim v(nRow - 1, nCol - 1), ok(nRow - 1, nCol - 1)
		For i = 0 To nRow - 1
			Dim r As String() = rows(i + r0)
			For j = 0 To nCol - 1
				If j + c0 < r.Length Then
					Dim s As String = Trim(r(j + c0))
					' Empty or non-numeric cells stay 0 with ok False, so later code must test ok
					' rather than the value.
					If Len(s) > 0 AndAlso IsNumeric(s) Then
						v(i, j) = CDbl(s)
						ok(i, j) = True
					End If
				End If
			Next j
		Next i
		Return True
	End Function

	' One line of the ANOVA table: name, SS, df and, when the error term is given, MS, F and P.
	Private Sub AnovaRow(ByVal sb As System.Text.StringBuilder, ByVal sName As String, ByVal ss As Double, ByVal df As Double, Optional ByVal msErr As Double = -1, Optional ByVal dfErr As Double = 0)
		sb.Append(sName).Append(vbTab).Append(ss.ToString("G6")).Append(vbTab).Append(df.ToString("G6"))
		If df > 0 Then
			Dim ms As Double = ss / df
			sb.Append(vbTab).Append(ms.ToString("G6"))
			' F and P are written only when a positive error mean square and error df are passed,
			' so the error and total rows, which use the default msErr of -1, stop after MS.
			If msErr > 0 And dfErr > 0 Then
				Dim f As Double = ms / msErr
				sb.Append(vbTab).Append(f.ToString("G6")).Append(vbTab).Append(p_f(f, df, dfErr).ToString("G4"))
			End If
		End If
		sb.Append(vbCrLf)
	End Sub

	''' <summary>
	''' nDesign 0 one-way (columns are groups, sizes may differ); 1 one-way repeated measures
	''' (rows are subjects); 2 two-way without replication (rows A, columns B); 3 two-way with
	''' replication (each level of A takes r consecutive rows); 4 two-way with B within subjects
	''' (rows are subjects, n consecutive rows per level of A); 5 two-way with both factors within
	''' subjects (columns A1B1, A1B2, …, A2B1, …).
	''' </summary>
	Private Sub DoMenuAnova(ByVal nDesign As Integer)
		' sRep keeps the last accepted answer across calls and is shared by designs 3, 4 and 5,
		' even though design 5 asks for a level count rather than a row count.
		Static sRep As String
		Dim v(,) As Double = Nothing, ok(,) As Boolean = Nothing
		Dim nRow As Integer, nCol As Integer
		Dim sLayout As String
		Select Case nDesign
			Case 0 : sLayout = "列が群、行が各群のデータ（データ数は群ごとに異なってもよい）"
			Case 1 : sLayout = "列が条件、行が個体"
			Case 2 : sLayout = "行が要因Aの水準、列が要因Bの水準（各セルに1つの値）"
			Case 3 : sLayout = "列が要因Bの水準、行は要因Aの水準ごとに反復数の行を続ける"
			Case 4 : sLayout = "列が個体内要因Bの水準、行が個体（要因Aの群ごとに同じ人数を続ける）"
			Case Else : sLayout = "列が A1B1, A1B2, …, A2B1, … の順の条件、行が個体"
		End Select
		If Not AnovaReadClipboard(v, ok, nRow, nCol) Then
			frmMsgBox.SetHtmlHelp("anova")
			GMsgBox("分散分析するデータを表の形（" & sLayout & "）でワークシートなどに入力し、クリップボードにコピーしてから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim i, j, k, s As Integer
		Dim sb As New System.Text.StringBuilder
		sb.Append("要因" & vbTab & "平方和" & vbTab & "自由度" & vbTab & "平均平方" & vbTab & "F値" & vbTab & "P値" & vbCrLf)

		' The one-way design uses every numeric cell, so groups may have different sizes and no
		' row needs to be complete.
		If nDesign = 0 Then
			Dim n(nCol - 1) As Integer, m(nCol - 1) As Double
			Dim nAll As Integer, g As Double
			For j = 0 To nCol - 1
				For i = 0 To nRow - 1
					' m(j) first accumulates the group sum, which also feeds the grand sum g, and
					' only then is divided into the group mean.
					If ok(i, j) Then n(j) += 1 : m(j) += v(i, j)
				Next i
				nAll += n(j) : g += m(j)
				If n(j) > 0 Then m(j) /= n(j)
			Next j
			' kk counts only groups with data, so an empty column changes neither the between df
			' nor the within df.
			Dim kk As Integer = 0
			For j = 0 To nCol - 1
				If n(j) > 0 Then kk += 1
			Next j
			' There must be at least two groups and more values than groups; e.g. sizes 3, 4 and 0
			' give kk = 2, nAll = 7, within df 5, between df 1 and total df 6.
			If kk < 2 Or nAll <= kk Then GoTo DataLack
			g /= nAll
			Dim ssb As Double, ssw As Double
			For j = 0 To nCol - 1
				If n(j) > 0 Then ssb += n(j) * (m(j) - g) ^ 2
				For i = 0 To nRow - 1
					If ok(i, j) Then ssw += (v(i, j) - m(j)) ^ 2
				Next i
			Next j
			Dim dfw As Double = nAll - kk
			AnovaRow(sb, "群間", ssb, kk - 1, ssw / dfw, dfw)
			AnovaRow(sb, "群内(誤差)", ssw, dfw)
			AnovaRow(sb, "全体", ssb + ssw, nAll - 1)
			GoTo ShowTable
		End If

		' The other designs need complete rows; incomplete rows are left out.
		Dim rowsOK As New List(Of Integer)
		' Designs 1 to 5 need a value in every column, so any row with a missing cell is dropped
		' as a whole.
		For i = 0 To nRow - 1
			Dim b As Boolean = True
			For j = 0 To nCol - 1
				If Not ok(i, j) Then b = False
			Next j
			If b Then rowsOK.Add(i)
		Next i
		Dim nr As Integer = rowsOK.Count
		Dim y(nr - 1, nCol - 1) As Double
		Dim gm As Double, sst As Double
		For i = 0 To nr - 1
			For j = 0 To nCol - 1
				y(i, j) = v(rowsOK(i), j)
				gm += y(i, j)
			Next j
		Next i
		' This check comes after y is filled; at least two complete rows and two columns are
		' needed for any of these designs.
		If nr < 2 Or nCol < 2 Then GoTo DataLack
		gm /= nr * nCol
		For i = 0 To nr - 1
			For j = 0 To nCol - 1
				sst += (y(i, j) - gm) ^ 2
			Next j
		Next i
		' Row means and column means over the complete rows are shared by all later designs; for
		' designs 1, 2 and 4 the row means are subject means.
		Dim rm(nr - 1) As Double, cm(nCol - 1) As Double
		For i = 0 To nr - 1
			For j = 0 To nCol - 1
				rm(i) += y(i, j) / nCol
				cm(j) += y(i, j) / nr
			Next j
		Next i

		Select Case nDesign
			' Designs 1 and 2 use the same decomposition and differ only in labels; the residual
			' is the row-by-column interaction, e.g. 5 subjects by 3 conditions give error df 4 ×
			' 2 = 8.
			Case 1, 2
				Dim ssr As Double, ssc As Double
				For i = 0 To nr - 1
					ssr += nCol * (rm(i) - gm) ^ 2
				Next i
				For j = 0 To nCol - 1
					ssc += nr * (cm(j) - gm) ^ 2
				Next j
				Dim sse As Double = sst - ssr - ssc
				Dim dfe As Double = (nr - 1) * (nCol - 1)
				If nDesign = 1 Then
					AnovaRow(sb, "条件", ssc, nCol - 1, sse / dfe, dfe)
					AnovaRow(sb, "個体", ssr, nr - 1, sse / dfe, dfe)
				Else
					AnovaRow(sb, "要因A(行)", ssr, nr - 1, sse / dfe, dfe)
					AnovaRow(sb, "要因B(列)", ssc, nCol - 1, sse / dfe, dfe)
				End If
				AnovaRow(sb, "誤差", sse, dfe)
				AnovaRow(sb, "全体", sst, nr * nCol - 1)

			Case 3, 4
				If Len(sRep) = 0 Then sRep = "2"
				Dim sPrompt As String = IIf(nDesign = 3, "要因Aの各水準の反復数（行数）を入力してください。", "要因Aの各群の個体数（行数）を入力してください。").ToString
				Dim sIn As String = Narrow(GInputBox(Nothing, sPrompt & "<BR>有効な行は " & nr & " 行です。", "", sRep))
				' An empty reply ends the command without a table or a message.
				If Len(sIn) = 0 Then Exit Sub
				Dim r As Integer = CInt2(Val(sIn))
				' r must split the complete rows into at least two equal blocks, e.g. 12 rows with
				' r = 3 give a = 4, while r = 5 is refused because 12 Mod 5 is 2.
				If r < 2 OrElse nr Mod r <> 0 OrElse nr \ r < 2 Then
					GMsgBox("行数 " & nr & " を " & sIn & " 行ずつの2つ以上の水準に分けられません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
					Exit Sub
				End If
				sRep = sIn
				Dim a As Integer = nr \ r, bb As Integer = nCol
				Dim am(a - 1) As Double, cellm(a - 1, bb - 1) As Double
				For k = 0 To a - 1
					For s = 0 To r - 1
						For j = 0 To bb - 1
							' Level k of factor A takes rows k*r to k*r+r-1, e.g. with r = 3 level
							' 1 is rows 3, 4 and 5.
							cellm(k, j) += y(k * r + s, j) / r
							am(k) += y(k * r + s, j) / (r * bb)
						Next j
					Next s
				Next k
				Dim ssa, ssb2, ssab As Double
				For k = 0 To a - 1
					ssa += bb * r * (am(k) - gm) ^ 2
				Next k
				For j = 0 To bb - 1
					ssb2 += a * r * (cm(j) - gm) ^ 2
				Next j
				For k = 0 To a - 1
					For j = 0 To bb - 1
						ssab += r * (cellm(k, j) - am(k) - cm(j) + gm) ^ 2
					Next j
				Next k
				If nDesign = 3 Then
					' The within-cell SS is what remains of the total; e.g. a = 2, bb = 3, r = 4
					' give dfw = 18, and 1 + 2 + 2 + 18 = 23 = 24 - 1.
					Dim ssw As Double = sst - ssa - ssb2 - ssab
					Dim dfw As Double = a * bb * (r - 1)
					AnovaRow(sb, "要因A", ssa, a - 1, ssw / dfw, dfw)
					AnovaRow(sb, "要因B", ssb2, bb - 1, ssw / dfw, dfw)
					AnovaRow(sb, "交互作用A×B", ssab, (a - 1) * (bb - 1), ssw / dfw, dfw)
					AnovaRow(sb, "誤差", ssw, dfw)
				Else
					' Subjects nested in A form the error of A; the rest is the error of B and A×B.
					Dim sss As Double
					For i = 0 To nr - 1
						' i \ r is the A level of subject row i, so this measures how far each
						' subject's mean lies from its group's mean.
						sss += bb * (rm(i) - am(i \ r)) ^ 2
					Next i
					Dim ssbs As Double = sst - ssa - sss - ssb2 - ssab
					' For example a = 2, r = 5, bb = 3 give df1 = 8 and df2 = 16, and with 1 + 2 +
					' 2 added this makes the total df of 29.
					Dim df1 As Double = a * (r - 1), df2 As Double = a * (r - 1) * (bb - 1)
					' A is tested against subjects within A, while B and A×B are tested against B
					' × subjects.
					AnovaRow(sb, "要因A(個体間)", ssa, a - 1, sss / df1, df1)
					AnovaRow(sb, "個体(A内)", sss, df1)
					AnovaRow(sb, "要因B(個体内)", ssb2, bb - 1, ssbs / df2, df2)
					AnovaRow(sb, "交互作用A×B", ssab, (a - 1) * (bb - 1), ssbs / df2, df2)
					AnovaRow(sb, "B×個体(A内)", ssbs, df2)
				End If
				AnovaRow(sb, "全体", sst, nr * nCol - 1)

			Case Else
				If Len(sRep) = 0 Then sRep = "2"
				Dim sIn As String = Narrow(GInputBox(Nothing, "要因Aの水準数を入力してください。<BR>列は A1B1, A1B2, …, A2B1, … の順に並べます（列数 " & nCol & "）。", "", sRep))
				If Len(sIn) = 0 Then Exit Sub
				Dim a As Integer = CInt2(Val(sIn))
				' a must split the columns into at least two B levels each; e.g. 6 columns with a
				' = 2 give bb = 3, and column k*bb+j is level k+1 of A with level j+1 of B.
				If a < 2 OrElse nCol Mod a <> 0 OrElse nCol \ a < 2 Then
					GMsgBox("列数 " & nCol & " を要因Aの " & sIn & " 水準に分けられません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
					Exit Sub
				End If
				sRep = sIn
				Dim bb As Integer = nCol \ a, n As Integer = nr
				Dim am(a - 1), bm(bb - 1), abm(a - 1, bb - 1), asm(a - 1, n - 1), bsm(bb - 1, n - 1) As Double
				For s = 0 To n - 1
					For k = 0 To a - 1
						For j = 0 To bb - 1
							Dim x As Double = y(s, k * bb + j)
							am(k) += x / (bb * n)
							bm(j) += x / (a * n)
							abm(k, j) += x / n
							' asm averages each subject over B within one A level and bsm averages
							' over A within one B level; both feed the subject interaction terms.
							asm(k, s) += x / bb
							bsm(j, s) += x / a
						Next j
					Next k
				Next s
				Dim ssa, ssb2, sss, ssab, ssas, ssbs As Double
				For k = 0 To a - 1
					ssa += bb * n * (am(k) - gm) ^ 2
				Next k
				For j = 0 To bb - 1
					ssb2 += a * n * (bm(j) - gm) ^ 2
				Next j
				For s = 0 To n - 1
					sss += a * bb * (rm(s) - gm) ^ 2
				Next s
				For k = 0 To a - 1
					For j = 0 To bb - 1
						ssab += n * (abm(k, j) - am(k) - bm(j) + gm) ^ 2
					Next j
					For s = 0 To n - 1
						ssas += bb * (asm(k, s) - am(k) - rm(s) + gm) ^ 2
					Next s
				Next k
				For j = 0 To bb - 1
					For s = 0 To n - 1
						ssbs += a * (bsm(j, s) - bm(j) - rm(s) + gm) ^ 2
					Next s
				Next j
				' The three-way residual is what the six computed sums leave of the total.
				Dim ssabs As Double = sst - ssa - ssb2 - sss - ssab - ssas - ssbs
				Dim dfas As Double = (a - 1) * (n - 1), dfbs As Double = (bb - 1) * (n - 1), dfabs As Double = (a - 1) * (bb - 1) * (n - 1)
				' The subject row is written without an error term, so it shows no F or P.
				AnovaRow(sb, "個体", sss, n - 1)
				' Each effect has its own error term, its interaction with subjects; e.g. a = 2,
				' bb = 3, n = 6 give dfas = 5, dfbs = 10 and dfabs = 10.
				AnovaRow(sb, "要因A", ssa, a - 1, ssas / dfas, dfas)
				AnovaRow(sb, "A×個体", ssas, dfas)
				AnovaRow(sb, "要因B", ssb2, bb - 1, ssbs / dfbs, dfbs)
				AnovaRow(sb, "B×個体", ssbs, dfbs)
				AnovaRow(sb, "交互作用A×B", ssab, (a - 1) * (bb - 1), ssabs / dfabs, dfabs)
				AnovaRow(sb, "A×B×個体", ssabs, dfabs)
				AnovaRow(sb, "全体", sst, nr * nCol - 1)
		End Select

' Design 0 jumps here with GoTo, and the other designs fall through after the Select Case.
ShowTable:
		' The clipboard is replaced only when clearing succeeds, but the table is shown either
		' way.
		If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(sb.ToString)
		With frmInfoText
			.Text = pubDialogTitle
			.Clear()
			' The final CRLF produces an empty element, which is skipped.
			For Each l As String In Split(sb.ToString, vbCrLf)
				If Len(l) > 0 Then .Add(l)
			Next l
			.Add("")
			.Add("（この表はタブ区切りでクリップボードにコピーしました）")
		End With
		CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
		frmInfoText.ShowDialog(Me)
		Exit Sub
DataLack:
		GMsgBox("分散分析に必要なデータが足りません（" & sLayout & "）。", MsgBoxStyle.Exclamation, "", Nothing, 0)
	End Sub

	'----------------------------------------------------------------------
	' 図形 > 色の調整：frmColorTone の式（R,G,B は 0～1）で選択オブジェクトの色を変換する
	'----------------------------------------------------------------------
	Private Sub MenuConvertColors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConvertColors.Click
		' Any exception from the conversion is discarded here, and EndMenu still runs.
		pubDialogTitle = GetMenuName(sender)
		Try
			DoMenuConvertColors()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	' Converts one COLORREF (0x00BBGGRR) through the three expressions; the red one is evaluated
	' first, so names it assigns (Y = …) can be used by the green and blue ones.
	Private Function ConvertToneColor(ByVal c As Integer, ByVal fr As String, ByVal fg As String, ByVal fb As String) As Integer
		' Negative colour values are returned unconverted.
		If c < 0 Then Return c
		VarClear()
		' For example c = &H0080FF20 gives R = &H20/255, G = 1 and B = &H80/255.
		NumSet("R", (c And &HFF) / 255.0#)
		NumSet("G", ((c \ &H100) And &HFF) / 255.0#)
		NumSet("B", ((c \ &H10000) And &HFF) / 255.0#)
		Dim r As Double = Eval(fr).Real
		' Throwing ends the whole conversion at the first bad expression, and the menu handler
		' swallows the exception.
		If ShowError(EvalError(), "変換後の赤の輝度") Then Throw New ArgumentException(fr)
		Dim g As Double = Eval(fg).Real
		If ShowError(EvalError(), "変換後の緑の輝度") Then Throw New ArgumentException(fg)
		Dim b As Double = Eval(fb).Real
		If ShowError(EvalError(), "変換後の青の輝度") Then Throw New ArgumentException(fb)
		' Each result is clamped to 0..1 before it is scaled, so 1.2 becomes 255 and -0.1 becomes
		' 0.
		Return RGB(CInt2(Limit(r, 0, 1) * 255), CInt2(Limit(g, 0, 1) * 255), CInt2(Limit(b, 0, 1) * 255))
	End Function

	Private Sub ConvertObjectColors(ByVal m As MfMake, ByVal fr As String, ByVal fg As String, ByVal fb As String)
		m.LineColor = ConvertToneColor(m.LineColor, fr, fg, fb)
		m.FillColor = ConvertToneColor(m.FillColor, fr, fg, fb)
		m.FillColor2 = ConvertToneColor(m.FillColor2, fr, fg, fb)
		m.TextColor = ConvertToneColor(m.TextColor, fr, fg, fb)
		m.BkColor = ConvertToneColor(m.BkColor, fr, fg, fb)
		' Children are converted after their parent, so the whole tree under a top object is
		' changed.
		If m.ChildrenCount > 0 Then
			For Each c As MfMake In m.Children
				ConvertObjectColors(c, fr, fg, fb)
			Next c
		End If
	End Sub

	''' <summary>
	''' Applies the colour expressions of frmColorTone to the line, fill, text and background
	''' colours of the selected objects (all objects of the page when none is selected).
	''' </summary>
	Private Sub DoMenuConvertColors()
		' An empty page leaves before the dialog is shown.
		If MfCollection(MfPage).Count = 0 Then Exit Sub
		CenterAlign(frmColorTone, DLG_VERTPOS.DVP_Center)
		If frmColorTone.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
		Dim fr As String = Narrow(frmColorTone.txtRed.Text)
		Dim fg As String = Narrow(frmColorTone.txtGreen.Text)
		Dim fb As String = Narrow(frmColorTone.txtBlue.Text)
		' A blank expression for any channel cancels the command.
		If Len(fr) = 0 Or Len(fg) = 0 Or Len(fb) = 0 Then Exit Sub
		Dim col As MfPageObj = SelectedTopObjects()
		If col.Count() = 0 Then
			' Only top-level objects are added because ConvertObjectColors already recurses into
			' children; adding them as well would convert them twice.
			For Each m As MfMake In MfCollection(MfPage)
				If m.NoParent Then col.Add(m, Nothing, Nothing, Nothing)
			Next m
		End If
		' The undo snapshot is taken before the first colour changes.
		SetUndo(Nothing)
		' ShowError gives a bad formula's message and sets the default mode back.
		SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
		For Each m As MfMake In col
			ConvertObjectColors(m, fr, fg, fb)
			' CalcPoints is called once per top-level object after its whole tree has been
			' converted.
			m.CalcPoints(False)
		Next m
		SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
		VarClear()
		bEditFlag = True
		Redraw(False)
	End Sub
End Class
