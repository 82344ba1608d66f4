' Shows statistics, searches and selection tools for the XSheet1 grid: selection changes refresh
' the status panels, and menu handlers compute statistics, find a cell that meets a condition,
' open a per-column info dialog, build a histogram and select a typed range. Ranges are typed as
' 1-based "rows, columns" text that GetCurrentRange produces and GetInputRange parses and checks,
' and handlers subtract 1 before calling XSheet1. Across these handlers, XSheet1 methods take rows
' as the Y or i index and columns as the X or j index, while GetRange and CalcStat take the column
' bound before the row bound.
Option Strict Off
Option Explicit On

Partial Public Class frmSheet
	Inherits DialogForm
    ''' <summary>
    ''' Refreshes the status panels from the selection; both the formula and the info panels read
    ''' the cell at the selection's end corner (SelEndY, SelEndX), not its start.
    ''' </summary>
    Private Sub XSheet1_SelChange(ByVal Sender As Object, ByVal e As XSheet.SelChangeEventArgs) Handles XSheet1.SelChange
		Dim SelStartX As Integer
		Dim SelStartY As Integer
		Dim SelEndX As Integer
		Dim SelEndY As Integer
        Dim sFormula As String

        SelStartX = e.SelStartX
		SelStartY = e.SelStartY
		SelEndX = e.SelEndX
		SelEndY = e.SelEndY
		' Shows rows × columns, for example SelStartY=3, SelEndY=7, SelStartX=0, SelEndX=1 gives
		' "5×2".
		pnlSelSize.Text = CStr(1 + SelEndY - SelStartY) & "×" & CStr(1 + SelEndX - SelStartX)
		UpdateStatusStat()
		With XSheet1
			If .TableMode Then
				' Only in table mode is the formula panel used, and only text beginning with "="
				' counts as a formula; anything else hides the panel.
				sFormula = .CellFormula(SelEndY, SelEndX)
				If sFormula Like "=*" Then
					pnlCellEqu.Text = sFormula
					If Not pnlCellEqu.Visible Then
						pnlCellEqu.Visible = True
					End If
				Else
					If pnlCellEqu.Visible Then
						pnlCellEqu.Visible = False
					End If
				End If
			Else
				If pnlCellEqu.Visible Then
					pnlCellEqu.Visible = False
				End If
			End If
			If .InfoString Then
				pnlInfo.Text = XSheet1.CellInfo(SelEndY, SelEndX)
				If Not pnlInfo.Visible Then
					pnlInfo.Visible = True
				End If
			Else
				If pnlInfo.Visible Then
					pnlInfo.Visible = False
				End If
			End If
		End With
		' The guide is re-synced after the panels are refreshed, on every selection change while
		' the menu item is checked.
		If MenuSyncGuide.Checked Then
			DoSyncGuide()
		End If

        'もしマークが表示されていたら
        If MenuMark.Visible Then
            ' Mark stays enabled only while the selection lies entirely within row index 2.
            MenuMark.Enabled = (SelStartY = 2) And (SelEndY = 2)
        End If

    End Sub
    Private Sub MenuCopyExcg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCopyExcg.Click
        XSheet1.CopyExcg(False)
    End Sub

	''' <summary>
	''' Shows statistics for the current selection in the shared text dialog.
	''' </summary>
	Private Sub MenuCalcStat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCalcStat.Click
		Dim lng As Integer
		On Error Resume Next

        ' Here the first argument is False and all bounds are 0, whereas MenuCalcRowCol passes
        ' True with explicit zero-based bounds.
        lng = XSheet1.CalcStat(False, 0, 0, 0, 0)
        CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
		With frmInfoText
			.Text = "選択範囲の統計量"
			.Clear()
            .Add("選択セル数 = " & CStr(XSheet1.StatNum))
            .Add("最 小 値 = " & CStr(XSheet1.StatMin))
            .Add("最 大 値 = " & CStr(XSheet1.StatMax))
            .Add("平 均 値 = " & CStr(XSheet1.StatMean))
            .Add("合　　計 = " & CStr(XSheet1.StatSum))
            .Add("標準偏差（分母:n-1）= " & CStr(XSheet1.StatStdP))
            .Add("標準偏差（分母:n）= " & CStr(XSheet1.StatStd))
            .Add("分散（分母:n-1）= " & CStr(XSheet1.StatVarP))
            .Add("分散（分母:n）= " & CStr(XSheet1.StatVar))

            ' The statistics lines are shown even when CalcStat returns 0; a return of 0 only adds
            ' a trailing error line.
            If lng = 0 Then
                .Add("計算過程でエラーが発生しました。")
            End If
            ' Moves the caret to the end of the text.
            .TextBox1.SelectionStart = .TextBox1.TextLength
            .ShowDialog(Me)
        End With
	End Sub
	''' <summary>
	''' Prompts until the text parses into a valid 1-based range or the user enters nothing, then
	''' returns True. Rows go to jmin/jmax and columns to imin/imax, so callers must map these to
	''' their own names.
	''' </summary>
	Private Function GetInputRange(ByVal sPrompt As String, ByRef sDefault As String, _
	  ByRef imin As Integer, ByRef jmin As Integer, ByRef imax As Integer, ByRef jmax As Integer, _
	  Optional ByRef bCopy As Boolean = False) As Boolean
		On Error Resume Next
		Dim strRange As String
		Dim sOldRange As String
		Dim i As Integer
		Dim strRowRange As String, strColRange As String
		Dim bError As Boolean
		sOldRange = sDefault
		bError = True
		' bError set to True forces another prompt, and sOldRange keeps the rejected text so the
		' user can edit it.
		Do While bError
			bError = False
			strRange = Narrow(GInputBox(Nothing, sPrompt, "", sOldRange, "", pubRangeCandidate, True))
			' An empty answer cancels: the function returns False and leaves sDefault, the bounds
			' and bCopy untouched.
			If Len(strRange) = 0 Then
				GetInputRange = False
				Exit Function
			End If
			sOldRange = strRange
			' The last comma is checked for a trailing "C" flag. For example, "10:20, 2:3, c" sets
			' bCopy and leaves "10:20, 2:3". bCopy is only ever set here, never cleared.
			i = InStrRev(strRange, ",")
			If i = 0 Then
				GMsgBox("範囲の指定方法が間違っています。<BR>行範囲と列範囲をカンマで区切って入力してください。", MsgBoxStyle.Information, "", Nothing, 0)
				bError = True
			Else
				'「c」がついていればコピーする
				If UCase(Trim(Mid(strRange, i + 1))) = "C" Then
					bCopy = True
					strRange = Strings.Left(strRange, i - 1)
				End If
				' After any flag is removed, the first comma splits rows from columns.
				i = InStr(strRange, ",")
				strRowRange = Strings.Left(strRange, i - 1)
				strColRange = Mid(strRange, i + 1)
				i = InStr(strRowRange, ":")
				If i > 0 Then
					' Each bound goes through Eval, so expressions are accepted; reversed bounds
					' such as "20:10" are swapped into ascending order.
					jmin = CInt2(Eval(Strings.Left(strRowRange, i - 1)).Real)
					jmax = CInt2(Eval(Mid(strRowRange, i + 1)).Real)
					If jmin > jmax Then LSwap(jmin, jmax)
				Else
					jmin = CInt2(Eval(strRowRange).Real)
					jmax = jmin
				End If
				i = InStr(strColRange, ":")
				If i > 0 Then
					imin = CInt2(Eval(Strings.Left(strColRange, i - 1)).Real)
					imax = CInt2(Eval(Mid(strColRange, i + 1)).Real)
					If imin > imax Then LSwap(imin, imax)
				Else
					imin = CInt2(Eval(strColRange).Real)
					imax = imin
				End If
				' The bounds are checked as 1-based numbers, then against RowCount for rows and
				' ColCount for columns.
				If imin < 1 Or imax < 1 Or jmin < 1 Or jmax < 1 Then
					GMsgBox("範囲は1から始まる行列番号で指定してください。", MsgBoxStyle.Information, "", Nothing, 0)
					bError = True
				Else
					i = XSheet1.RowCount
					If jmin > i Or jmax > i Then
                        GMsgBox("行番号がワークシートの範囲を超えています。<BR>最大行数は" & CStr(i) & "です。", MsgBoxStyle.Information, "", Nothing, 0)
                        bError = True
					Else
						i = XSheet1.ColCount
						If imin > i Or imax > i Then
                            GMsgBox("列番号がワークシートの範囲を超えています。<BR>最大列数は" & CStr(i) & "です。", MsgBoxStyle.Information, "", Nothing, 0)
							bError = True
						End If
					End If
				End If
			End If
		Loop 
		' The accepted text is handed back without the "C" flag, so stored defaults never carry
		' it.
		sDefault = strRange
		GetInputRange = True
	End Function
	''' <summary>
	''' Builds the current selection as 1-based "rows, columns" text in the same format
	''' GetInputRange parses, collapsing equal bounds to a single number.
	''' </summary>
	Private Function GetCurrentRange() As String
		Dim imin As Integer, jmin As Integer
		Dim imax As Integer, jmax As Integer
        ' GetRange fills the column bounds first (imin, imax) and the row bounds second (jmin,
        ' jmax), both zero-based.
        XSheet1.GetRange(imin, jmin, imax, jmax, False)
        If imin = imax Then
            If jmin = jmax Then
                ' For example, rows 9..19 and columns 1..2 give "10:20, 2:3", and a single cell at
                ' row 4, column 0 gives "5, 1".
                GetCurrentRange = CStr(jmin + 1) & ", " & CStr(imax + 1)
            Else
                GetCurrentRange = CStr(jmin + 1) & ":" & CStr(jmax + 1) & ", " & CStr(imin + 1)
            End If
        Else
            If jmin = jmax Then
                GetCurrentRange = CStr(jmin + 1) & ", " & CStr(imin + 1) & ":" & CStr(imax + 1)
            Else
                GetCurrentRange = CStr(jmin + 1) & ":" & CStr(jmax + 1) & ", " & CStr(imin + 1) & ":" & CStr(imax + 1)
            End If
        End If
	End Function
	''' <summary>
	''' Asks for a range, computes its statistics and shows them with the range text.
	''' </summary>
	Private Sub MenuCalcRowCol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCalcRowCol.Click
		Dim imin As Integer, jmin As Integer
		Dim imax As Integer, jmax As Integer
		On Error Resume Next
        Dim lng As Long

        ' StatRange is reused between calls; only when empty is it seeded from the current
        ' selection, and GetInputRange then overwrites it with the accepted text.
        If Len(StatRange) = 0 Then
            StatRange = GetCurrentRange()
        End If
        If Not GetInputRange("1から始まる行列番号を使って、統計量を計算する範囲を<BR>「開始行:終了行, 開始列:終了列」<BR>の形式で入力してください。<BR 2>「10:20, 2:3」<BR>2列から3列までの、10行から20行までの統計量を計算します。<BR 2>「100:200, 5」<BR>5列の、100行から200行までの統計量を計算します。", StatRange, imin, jmin, imax, jmax) Then
			Exit Sub
		End If
        ' Bounds are converted to zero-based and passed columns first, in the same order
        ' GetCurrentRange receives them from GetRange.
        lng = XSheet1.CalcStat(True, imin - 1, jmin - 1, imax - 1, jmax - 1)
        CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
		With frmInfoText
			.Text = "指定範囲の統計量"
			.Clear()
			.Add("範　　囲 = " & StatRange)
            .Add("選択セル数 = " & CStr(XSheet1.StatNum))
            .Add("最 小 値 = " & CStr(XSheet1.StatMin))
            .Add("最 大 値 = " & CStr(XSheet1.StatMax))
            .Add("平 均 値 = " & CStr(XSheet1.StatMean))
            .Add("合　　計 = " & CStr(XSheet1.StatSum))
            .Add("標準偏差（分母:n-1）= " & CStr(XSheet1.StatStdP))
            .Add("標準偏差（分母:n）= " & CStr(XSheet1.StatStd))
            .Add("分散（分母:n-1）= " & CStr(XSheet1.StatVarP))
            .Add("分散（分母:n）= " & CStr(XSheet1.StatVar))


            If lng = 0 Then
                .Add("計算過程でエラーが発生しました。")
            End If
            .TextBox1.SelectionStart = .TextBox1.TextLength
			.ShowDialog(Me)
		End With
	End Sub
	''' <summary>
	''' Finds the first cell in the selection for which a condition on X (the cell value) evaluates
	''' to nonzero, scanning column by column and top to bottom within each column.
	''' </summary>
	Private Sub MenuCalcFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCalcFind.Click
		Dim sFormula As String
		Dim sDefault As String
		Dim imin As Integer, jmin As Integer
		Dim imax As Integer, jmax As Integer
		Dim xc As Double
		Dim row As Integer, col As Integer
		Dim i As Integer, j As Integer
		Dim ret As Double
		Dim irow As Integer, icol As Integer
		On Error Resume Next
		sDefault = "X < 100"
		sFormula = Narrow(GInputBox(Nothing, "セルの値をXとして、指定した条件を満たす最初のセルを検索します。<BR 2>(例)<BR>X == 20<LTEXT 16>セルの値が20に等しい<BR>X <LT>= 20<LTEXT 16>セルの値が20以下<BR>X <LT> R1C2/SQR(2)<LTEXT 16>セルの値がR1C2/SQR(2)より小", "", pubFindCell, sDefault, "", False))
		If Len(sFormula) = 0 Then Exit Sub
		' Rewrites "=<" and "=>" into "<=" and ">=" before evaluation.
		sFormula = Replace(sFormula, "=<", "<=")
		sFormula = Replace(sFormula, "=>", ">=")
		' Variables are cleared and evaluation errors are made silent, so they can be detected
		' with EvalError; every exit path after this restores the default error mode.
		VarClear()
		SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
		With XSheet1
			j = 0
			' Each "RnCm" reference becomes a variable holding that cell's current value. The scan
			' stops at the first "R" that has no later "C".
			Do 
				j = InStr(j + 1, sFormula, "R")
				If j = 0 Then Exit Do
				irow = j + 1
				Do While Mid(sFormula, irow, 1) Like "[0-9]"
					irow = irow + 1
				Loop 
				' For example, in "X < R1C2/SQR(2)" the reference yields row=1 and col=2, and the
				' variable "R1C2" gets CellValue(0, 1).
				row = CInt2(Val(Mid(sFormula, j + 1, irow - j)))
				icol = InStr(j + 1, sFormula, "C")
				If icol = 0 Then Exit Do
				i = icol + 1
				Do While Mid(sFormula, i, 1) Like "[0-9]"
					i = i + 1
				Loop 
				col = CInt2(Val(Mid(sFormula, icol + 1, i - j)))
				NumSet(Mid(sFormula, j, i - j), CDbl(.CellValue(row - 1, col - 1)))
			Loop 
			' X is bound to xc, and each iteration below assigns xc before calling Eval.
			NumShared("X", xc)
			' Here jmin/jmax receive the column bounds and imin/imax the row bounds, so the outer
			' loop walks columns and the inner loop walks rows.
			.GetRange(jmin, imin, jmax, imax, False)
			For j = jmin To jmax
				For i = imin To imax
					xc = .CellValue(i, j)
					ret = Eval(sFormula).Real
					' Any nonzero result is a match; cleanup is repeated here because Exit Sub
					' skips the cleanup at the end.
					If ret Then
						VarClear()
						SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        .SetRange(i, i, j, j)
                        pubFindCell = sFormula
						Exit Sub
					ElseIf EvalError() Then 
						Exit For
					End If
				Next 
				If EvalError() Then Exit For
			Next 
		End With
		' The condition is saved to pubFindCell only when it evaluated without error; otherwise
		' the error text is shown and the saved condition is left as it was.
		If EvalError() = 0 Then
			pubFindCell = sFormula
            GMsgBox(DeTag(sFormula) & "<BR>を満たすセルは見つかりません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        Else
            GMsgBox(DeTag(sFormula) & "<BR>" & EvalErrorText(), MsgBoxStyle.Exclamation, "", Nothing, 0)
        End If
		VarClear()
		SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
	End Sub
	''' <summary>
	''' Checks that the columns share one X coordinate, works out the row and column bounds, then
	''' opens the column-info dialog with them.
	''' </summary>
	Private Sub MenuColumnInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuColumnInfo.Click
		Dim imin As Integer
		Dim imax As Integer
		Dim j As Integer, jmin As Integer
		Dim jmax As Integer
        CenterAlign(frmColumnInfo, DLG_VERTPOS.DVP_Center)
		With XSheet1
			' The check runs only when column 0 carries the series-1 X label; any other column
			' name containing "X" then blocks the command.
			If .ColStrs(0) = "系列1X座標" Then
				For j = 1 To .ColCount - 1
					If InStr(.ColStrs(j), "X") > 0 Then
                        GMsgBox("X座標が異なる系列が存在するときは列ごとの情報を計算できません。<BR>すべての系列のX座標が同じであると想定されるときは、[その他]メニューの[折れ線]→[X座標の統一]コマンドを実行して、X座標を統一してください。", vbOKOnly, "", Nothing, 0)
                        Exit Sub
                    End If
				Next 
			End If
			.GetRange(jmin, imin, jmax, imax, False)
			' Column 0 is always skipped.
			If jmin = 0 Then jmin = 1
			' For example, a selection wholly in column 0 gives jmin=1 and jmax=0, so the range
			' widens to columns 1..ColCount-1.
			If jmax < jmin Then jmax = .ColCount - 1
			' When the selection covers a single row, all rows are used.
			If imin = imax Then
				imin = 0
				imax = .RowCount - 1
			End If
			' Asks for confirmation only when the rows cover part of the sheet.
			If imin > 0 Or imax < .RowCount - 1 Then
                If GMsgBox("選択した行の範囲のみに計算を適用します。", MsgBoxStyle.OkCancel, "列ごとの情報", Nothing, 0) = vbCancel Then
                    Exit Sub
                End If
            End If
        End With
        With frmColumnInfo
            .InfoImin = imin
            .InfoImax = imax
            .InfoJMin = jmin
            .InfoJMax = jmax
            ' The dialog gets the sheet only while it is shown modally, and the reference is
            ' cleared once ShowDialog returns.
            .XSheet1 = XSheet1
            .ShowDialog(Me)
            .XSheet1 = Nothing
            ' The sheet form is closed too when the dialog's close-on-OK box is checked.
            If .chkCloseOnOK.Checked Then
                Me.Close()
            End If
        End With
	End Sub
	''' <summary>
	''' Counts the selected cell values into equal-width bins between a typed minimum and maximum,
	''' copies the table to the clipboard and reports the largest count.
	''' </summary>
	Private Sub MenuHistogram_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuHistogram.Click
		Dim i As Integer
		Dim v() As String
        Dim iv As Integer
        Dim jv As Integer, jmax As Integer
        Dim ix As Integer, jx As Integer, imax As Integer
        Dim dx As Single
        Dim dmin As Single, dmax As Single
        Dim binnum As Integer
        Dim bin As Integer
        Dim value As Single
        Dim numh As Integer, incinc As Boolean, outbin As Boolean
        Dim s As String
        Dim bincount() As Integer

		On Error Resume Next
		' Settings are kept as "min|max|bins|upper-edge flag|outer-bins flag|output mode".
		If Len(pubSheetHistogram) = 0 Then
			pubSheetHistogram = "0|100|10|1|0|0"
		End If
		v = Split(pubSheetHistogram, "|")
        CenterAlign(frmHistogram, DLG_VERTPOS.DVP_Center)
		With frmHistogram
			.txtMin.Text = v(0)
			.txtMax.Text = v(1)
			.txtNumBins.Text = v(2)
			' v(3) drives chkInclude and later decides whether a value equal to the maximum counts
			' in the last bin. v(4) drives chkInclusive and later decides whether the outer bins
			' are output.
			.chkInclude.Checked = Val(v(3)) = 1
			.chkInclusive.Checked = Val(v(4)) = 1
			.optHist(CInt2(Val(v(5)))).Checked = True
			i = .ShowDialog()
			If i <> System.Windows.Forms.DialogResult.OK Then
				Exit Sub
			End If
			v(0) = Trim(.txtMin.Text)
			v(1) = Trim(.txtMax.Text)
			v(2) = Trim(.txtNumBins.Text)
			v(3) = CCheck2(.chkInclude.Checked)
			v(4) = CCheck2(.chkInclusive.Checked)
			' The index of the checked option becomes the output mode, 0 to 2.
			For iv = 0 To 2
				If .optHist(iv).Checked = True Then
					v(5) = CStr(iv)
				End If
			Next iv
		End With
		' Settings are saved before Eval runs, so they are kept even if evaluation fails.
		pubSheetHistogram = Join(v, "|")
		dmin = CSng(Eval(v(0)).Real)
		dmax = CSng(Eval(v(1)).Real)
		binnum = CInt2(Eval(v(2)).Real)
		incinc = Val(v(3)) <> 0
		outbin = Val(v(4)) <> 0
		' For example, min 0, max 100 and 10 bins give dx=10.
		dx = (dmax - dmin) / binnum
		' Index 0 counts values below the minimum, 1..binnum the in-range bins, and binnum+1
		' values at or above the maximum.
		ReDim bincount(binnum + 1)
		With XSheet1
			.GetRange(jx, ix, jmax, imax, True)
			For jv = jx To jmax
                For iv = ix To imax
                    value = .CellValue(iv, jv)
                    ' With dx=10, a value of 25 gives 1+Int(2.5)=3 (the 20–30 bin), and 100 gives
                    ' 11 unless the upper-edge flag maps it to bin 10.
                    If incinc Then
                        '上端を含む（含まない）
                        If value = dmax Then
                            bin = binnum
                        Else
                            bin = 1 + CInt2(Int((value - dmin) / dx))
                        End If
                    Else
                        bin = 1 + CInt2(Int((value - dmin) / dx))
                    End If
                    ' Int rounds down, so -5 gives 1+(-1)=0 and -15 gives -1, which is clamped to
                    ' 0.
                    If bin < 0 Then bin = 0
                    If bin > binnum + 1 Then bin = binnum + 1
                    bincount(bin) = bincount(bin) + 1
                    ' numh tracks the largest count, including the outer bins.
                    If bincount(bin) > numh Then numh = bincount(bin)
                Next iv
            Next jv
        End With
        s = ""
        ' Mode "1" writes bin centre, tab, count; mode "2" writes count, tab, bin centre; any
        ' other mode writes counts only. Bin i has centre dmin+dx*(i-0.5), for example 25 for bin
        ' 3.
        Select Case v(5)
            Case "1"
                ' The outer rows, with centres dmin-dx/2 and dmax+dx/2, appear only when the flag
                ' is set and at least one of them is nonzero.
                If outbin And (bincount(0) > 0 Or bincount(binnum + 1) > 0) Then
                    For i = 0 To binnum + 1
                        s = s & (dmin + dx * (i - 0.5)) & vbTab & bincount(i) & vbCrLf
                    Next i
                Else
                    For i = 1 To binnum
                        s = s & (dmin + dx * (i - 0.5)) & vbTab & bincount(i) & vbCrLf
                    Next i
                End If
            Case "2"
                If outbin And (bincount(0) > 0 Or bincount(binnum + 1) > 0) Then
                    For i = 0 To binnum + 1
                        s = s & bincount(i) & vbTab & (dmin + dx * (i - 0.5)) & vbCrLf
                    Next i
                Else
                    For i = 1 To binnum
                        s = s & bincount(i) & vbTab & (dmin + dx * (i - 0.5)) & vbCrLf
                    Next i
                End If
            Case Else
                If outbin And (bincount(0) > 0 Or bincount(binnum + 1) > 0) Then
                    For i = 0 To binnum + 1
                        s = s & bincount(i) & vbCrLf
                    Next i
                Else
                    For i = 1 To binnum
                        s = s & bincount(i) & vbCrLf
                    Next i
                End If
        End Select
        ' Nothing is copied or reported if the clipboard cannot be cleared.
        If ClearClipboard(ClipboardConstants.Text) Then
            'クリップボードにコピーする
            System.Windows.Forms.Clipboard.SetText(s)
            s = "クリップボードにヒストグラムをコピーしました。<BR 2>最大度数は" & numh & "です。"
            ' The message says whether any values fell outside the range, and whether those values
            ' were left out.
            If bincount(0) = 0 And bincount(binnum + 1) = 0 Then
                If outbin Then
                    s = s & "<BR>区間外のデータはありません。"
                End If
            Else
                If outbin Then
                    s = s & "<BR>区間外のデータがあります。"
                Else
                    s = s & "<BR>区間外のデータがありますがヒストグラムには含まれません。"
                End If
            End If
            GMsgBox(s, MsgBoxStyle.OkOnly, "", Nothing, 0)
        End If
	End Sub
    ''' <summary>
    ''' Holds the copy flag from the last accepted selection; it persists between calls to
    ''' MenuSelectRange.
    ''' </summary>
    Private bCopyAfterSelect As Boolean
	''' <summary>
	''' Selects a typed range and, when the text ends with "C", copies it.
	''' </summary>
	Private Sub MenuSelectRange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSelectRange.Click
		Dim imin As Integer, imax As Integer
		Dim jmin As Integer, jmax As Integer
		Dim currentString As String
		On Error Resume Next
		currentString = GetCurrentRange()
        ' A previous copy request is offered again by appending ", C". bCopyAfterSelect is cleared because
        ' GetInputRange only sets it.
        If bCopyAfterSelect Then
            currentString = currentString & ", C"
            bCopyAfterSelect = False
        End If

		' The outputs are passed swapped, so here imin/imax receive rows and jmin/jmax receive
		' columns.
		If Not GetInputRange("1から始まる行列番号を使って、選択範囲を<BR>「開始行:終了行, 開始列:終了列」<BR>の形式で入力してください。<BR 2>「10:20, 2:3」<BR>2列から3列までの、10行から20行までを選択します。<BR 2>「100:200, 5」<BR>5列の、100行から200行までを選択します。<BR 2>最後に「,C」を指定すると、範囲を選択した後、クリップボードにコピーします。", currentString, jmin, imin, jmax, imax, bCopyAfterSelect) Then
			Exit Sub
        End If
        With XSheet1
            ' Converts the bounds to zero-based and passes rows first, then columns.
            .SetRange(imin - 1, imax - 1, jmin - 1, jmax - 1)
            If bCopyAfterSelect Then
                .CopyAsValue()
            End If
        End With
	End Sub
	
End Class
