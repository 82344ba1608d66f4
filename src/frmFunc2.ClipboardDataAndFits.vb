' Loads X/Y data points from clipboard text into the shared arrays c_DataX and c_DataY, with their
' count in c_DataCount, and uses them for a least-squares dialog, a data sheet and an r² between
' the X function and the data. GetDataFromClipboard1 is the entry point for both data commands: it
' returns True to tell the caller to stop, and False when the arrays hold usable points and
' SetMinMaxX has set c_MinX and c_MaxX. When the clipboard holds more than two rows, it sets
' bAlreadyShown so that PopupMenuDataSheet_Click does not open a second sheet. The remaining
' handlers serve the comment box's context menu, the loop-expression editor, pasting of function
' text and the OK button.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmFunc2
	Inherits System.Windows.Forms.Form
	' bHideTwoRowsMsg: the user chose not to see the two-rows-or-columns message again.
	Private bHideTwoRowsMsg As Boolean
	
	''' <summary>
	''' Returns True on cancel or error; in both cases the data arrays are left empty or unchanged.
	''' Because On Error Resume Next is active, runtime errors do not jump to ERR_PROC. They are
	''' caught only by the Err.Number check near the end.
	''' </summary>
	Private Function GetDataFromClipboard1(ByVal Msg As String, ByVal nMode As Integer, ByVal sHelp As String) As Boolean
		On Error Resume Next
		Dim j, sdat, sdat1, sdat2, sErr As String
		Dim fst, snd As Integer
		Dim bSpc As Boolean
		' With data already loaded, the first choice keeps it (nMode picks its label), the second
		' falls through to a fresh paste, and anything else cancels.
		If c_DataCount > 0 Then
			Select Case ChooseBox(Nothing, Choose(nMode + 1, "既存のデータを使用(&U)*|既存のデータを使用します。", "既存のデータを表示(&D)*|既存のデータを表示します。"), "クリップボードから貼り付け(&P)|クリップボードから新しく数値データを貼り付けます。", "キャンセル#")
				Case 0
					SetMinMaxX()
					Exit Function
				Case 1
				Case Else
					GetDataFromClipboard1 = True
					Exit Function
			End Select
		End If
		
		sdat = Trim(Clipboard.GetText)
		If Len(sdat) = 0 Then Exit Function
		
		fst = InStr(sdat, vbCrLf)
		' At least one CRLF is required, because the separator is detected from the first line
		' only.
		If fst = 0 Then GoTo ERR_PROC
		
		' The separator is chosen from the first line in this order: tab, then comma, then space.
		j = vbTab
		sdat1 = VB.Left(sdat, fst - 1)
		fst = InStr(sdat1, j)
		If fst = 0 Then
			j = ","
			fst = InStr(sdat1, j)
			If fst = 0 Then
				j = " "
				fst = InStr(sdat1, j)
				If fst = 0 Then GoTo ERR_PROC
				' Runs of spaces are collapsed across the whole text so each gap counts as one
				' separator. sdat1 is then taken again from the collapsed text.
				Do 
					fst = InStr(sdat, "  ")
					If fst = 0 Then Exit Do
					sdat = VB.Left(sdat, fst - 1) & Mid(sdat, fst + 1)
				Loop 
				sdat1 = VB.Left(sdat, InStr(sdat, vbCrLf) - 1)
			End If
		End If
		
		fst = InStr(sdat1, j)
		' fst becomes the second separator on the first line. If there is none, the first line
		' holds exactly one X,Y pair, so the data is laid out in columns.
		fst = InStr(fst + 1, sdat1, j)
		If fst = 0 Then
			c_DataCount = 0
			snd = 0
			' In column mode each line is "x<sep>y". For "1,2" CRLF "3,4", X is read as "1" and Y
			' as "2" up to the CR at position 4. snd then becomes 5, the LF, so the next search
			' begins on the following line. The loop ends when no separator remains.
			Do 
				' The arrays grow in blocks of 10 whenever the count reaches a multiple of 10.
				If (c_DataCount Mod 10) = 0 Then
					ReDim Preserve c_DataX(c_DataCount + 9)
					ReDim Preserve c_DataY(c_DataCount + 9)
				End If
				fst = InStr(snd + 1, sdat, j)
				If fst = 0 Then Exit Do
				c_DataX(c_DataCount) = Eval(Mid(sdat, snd + 1, fst - 1 - snd)).Real
				If EvalError() Then GoTo ERR_PROC
				snd = fst
				fst = InStr(snd + 1, sdat, vbCrLf)
				If fst = 0 Then fst = Len(sdat) + 1
				c_DataY(c_DataCount) = Eval(Mid(sdat, snd + 1, fst - 1 - snd)).Real
				If EvalError() Then GoTo ERR_PROC
				snd = fst + 1
				c_DataCount = c_DataCount + 1
			Loop 
		Else
			' Trim removes only spaces, so a trailing CRLF may still be present and would
			' otherwise count as an extra row.
			If Microsoft.VisualBasic.Right(sdat, 2) = vbCrLf Then
				sdat = VB.Left(sdat, Len(sdat) - 2)
			End If
			fst = InStr(sdat, vbCrLf)
			If fst = 0 Then GoTo ERR_PROC
			sdat1 = VB.Left(sdat, fst - 1)
			sdat2 = Mid(sdat, fst + 2)
			' With exactly two rows, the first row gives X values and the second gives Y values,
			' paired by position. Parsing stops once the second row runs out of fields, which sets
			' bSpc.
			If InStr(sdat2, vbCrLf) = 0 Then
				c_DataCount = 0
				snd = 0
				Dim jstp As Integer
				Do 
					If (c_DataCount Mod 10) = 0 Then
						ReDim Preserve c_DataX(c_DataCount + 9)
						ReDim Preserve c_DataY(c_DataCount + 9)
					End If
					fst = InStr(snd + 1, sdat1, j)
					If fst = 0 Then fst = Len(sdat1) + 1
					c_DataX(c_DataCount) = Eval(Mid(sdat1, snd + 1, fst - 1 - snd)).Real
					If EvalError() Then GoTo ERR_PROC
					snd = fst
					' jstp, which starts at 0, is the read position in the Y row, and snd is the
					' read position in the X row.
					fst = InStr(jstp + 1, sdat2, j)
					If fst = 0 Then
						fst = Len(sdat2) + 1
						bSpc = True
					End If
					c_DataY(c_DataCount) = Eval(Mid(sdat2, jstp + 1, fst - 1 - jstp)).Real
					If EvalError() Then GoTo ERR_PROC
					jstp = fst
					c_DataCount = c_DataCount + 1
				Loop Until bSpc 
			Else
				' The frmMsgBox checkbox state is kept, so this notice appears only until the user
				' ticks it.
				If Not bHideTwoRowsMsg Then
					frmMsgBox.SetFeedback()
					GMsgBox("関数オブジェクトには2行または2列のデータしか読み込めません。<BR>不要な行または列を選択して削除してください。", MsgBoxStyle.Information, "", Nothing, 0)
					bHideTwoRowsMsg = frmMsgBox.Checked
				End If
				' The flag tells PopupMenuDataSheet_Click that a sheet has already been shown for
				' this paste.
				bAlreadyShown = True
				ReDim c_DataX(-1)
				ReDim c_DataY(-1)
				c_DataCount = 0
				Dim p As Double(,)
				Dim k As Integer
				Dim iRow, iCol, snd1 As Integer
				' Each row is parsed into matrix p. k holds the widest row seen so far, and p is
				' resized whenever the row count reaches a multiple of 10 or a row grows wider
				' than k.
				Do 
					fst = InStr(sdat, vbCrLf)
					If fst > 0 Then
						sdat1 = VB.Left(sdat, fst - 1)
						sdat = Mid(sdat, fst + 2)
					Else
						sdat1 = sdat
						sdat = ""
					End If
					snd = 0
					snd1 = 0
					Dim isEnd As Boolean = False
					Do 
						If (c_DataCount Mod 10) = 0 Or snd1 >= k Then
							ReDimDouble(p, c_DataCount + 9, k)
						End If
						fst = InStr(snd + 1, sdat1, j)
						If fst = 0 Then
							fst = Len(sdat1) + 1
							isEnd = True
						End If
						p(c_DataCount, snd1) = Eval(Mid(sdat1, snd + 1, fst - 1 - snd)).Real
						If EvalError() Then GoTo ERR_PROC
						snd = fst
						snd1 = snd1 + 1
						If snd1 > k Then k = snd1
					Loop Until isEnd 
					c_DataCount = c_DataCount + 1
				Loop While Len(sdat) > 0
				
				Dim sheet As frmSheet = New frmSheet
				CenterAlign(sheet, DLG_VERTPOS.DVP_Center)
				sheet.Text = "データシート"
				' The user trims the sheet by hand. The result is accepted only if exactly two
				' columns (X,Y per row) or exactly two rows remain. Otherwise the count stays 0
				' and the call cancels.
				With sheet.XSheet1
					.Clear(c_DataCount, k, False)
					For iCol = 0 To k - 1
						For iRow = 0 To c_DataCount - 1
							.CellValue(iRow, iCol) = p(iRow, iCol)
						Next iRow
					Next iCol
					c_DataCount = 0
					.Shrinkable = True
					sheet.ShowDialog(Me)
					System.Windows.Forms.Application.DoEvents()
					If .ColCount = 2 Then
						c_DataCount = .RowCount
						ReDim c_DataX(c_DataCount - 1)
						ReDim c_DataY(c_DataCount - 1)
						For iRow = 0 To c_DataCount - 1
							c_DataX(iRow) = .CellValue(iRow, 0)
							c_DataY(iRow) = .CellValue(iRow, 1)
						Next iRow
					ElseIf .RowCount = 2 Then 
						c_DataCount = .ColCount
						ReDim c_DataX(c_DataCount - 1)
						ReDim c_DataY(c_DataCount - 1)
						For iCol = 0 To c_DataCount - 1
							c_DataX(iCol) = .CellValue(0, iCol)
							c_DataY(iCol) = .CellValue(1, iCol)
						Next iCol
					Else
						GMsgBox("関数オブジェクトには2行または2列のデータしか読み込めません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
						sheet.Dispose()
						GetDataFromClipboard1 = True
						Exit Function
					End If
				End With
				sheet.Dispose()
			End If
		End If
		
		' Two points are ambiguous between column and row layout, so the user picks one. With
		' X=(1,2) and Y=(3,4), the first choice reads the points as (1,2),(3,4); swapping X(1)
		' with Y(0) gives X=(1,3) and Y=(2,4).
		If c_DataCount = 2 Then
			Select Case ChooseBox("データの読み込み", "(x,y) = (" & c_DataX(0) & "," & c_DataX(1) & "), (" & c_DataY(0) & "," & c_DataY(1) & ")*", "(x,y) = (" & c_DataX(0) & "," & c_DataY(0) & "), (" & c_DataX(1) & "," & c_DataY(1) & ")")
				Case 0
					DSwap(c_DataX(1), c_DataY(0))
				Case 1
				Case Else
					c_DataCount = 0
					ReDim c_DataX(-1)
					ReDim c_DataY(-1)
					GetDataFromClipboard1 = True
					Exit Function
			End Select
		End If
		
		Call SetMinMaxX()
		If Err.Number = 0 Then
			Exit Function
		End If
		
' Reached by GoTo on a parse failure, or by falling through when Err is set. It shows the
' evaluator's error text if there is one, clears all data and returns True.
ERR_PROC: 
		If EvalError() Then sErr = "エラー: " & EvalErrorText() & "<BR 2>"
		frmMsgBox.SetHtmlHelp(sHelp)
		GMsgBox(sErr & "<Blue>[" & Msg & "]</Col>コマンドはデータ点(X,Y)の組をクリップボードにコピーしてから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
		c_DataCount = 0 : ReDim c_DataX(-1)
		ReDim c_DataY(-1)
		GetDataFromClipboard1 = True
	End Function
	
	''' <summary>
	''' Reads c_DataX(0) unconditionally, so it expects at least one point. The single pass relies
	''' on the first element seeding both bounds.
	''' </summary>
	Private Sub SetMinMaxX()
		Dim I As Integer
		c_MinX = c_DataX(0)
		c_MaxX = c_DataX(0)
		For i = 1 To c_DataCount - 1
			If c_DataX(i) < c_MinX Then
				c_MinX = c_DataX(i)
			ElseIf c_DataX(i) > c_MaxX Then 
				c_MaxX = c_DataX(i)
			End If
		Next i
	End Sub
	
	''' <summary>
	''' Returns the squared Pearson correlation between the model values f(x_i) from txtXFunc and
	''' the observed y_i. It computes cov² / (var f · var y) using sums of deviations from the two
	''' means, and returns 0 when there is no data.
	''' </summary>
	Public Function RSquare() As Double
		Dim I As Integer
		Dim sy, sv, su, sx, sy2 As Double
		Dim sExpr As String
		If c_DataCount Then
			For i = 0 To c_DataCount - 1
				sy = sy + c_DataY(i)
			Next i
			sy = sy / c_DataCount
			' The evaluator is cleared, then the loop text is evaluated once without its outer
			' braces, so that definitions it makes are available to txtXFunc.
			Eval("clear")
			sExpr = txtLoop.Text
			If Len(sExpr) Then
				If VB.Left(sExpr, 1) = "{" Then sExpr = Mid(sExpr, 2)
				If Microsoft.VisualBasic.Right(sExpr, 1) = "}" Then sExpr = VB.Left(sExpr, Len(sExpr) - 1)
				Eval(sExpr)
			End If
			sExpr = txtXFunc.Text
			Dim xVal As Double
			' xVal is the variable registered under the name X. It is assigned before every Eval
			' of sExpr so that each evaluation uses the current data point.
			NumShared("X", xVal)
			sv = 0
			sy = 0
			' This first pass gives the mean of y (sy) and the mean of f (sv). The second pass
			' accumulates sum (y−ȳ)² in su, sum (f−f̄)² in sx, and the cross sum in sy2.
			For i = 0 To c_DataCount - 1
				sy = sy + c_DataY(i)
				xVal = c_DataX(i)
				sv = sv + Eval(sExpr).Real
			Next i
			sy = sy / c_DataCount
			sv = sv / c_DataCount
			For i = 0 To c_DataCount - 1
				su = su + (c_DataY(i) - sy) ^ 2
				xVal = c_DataX(i)
				sx = sx + (Eval(sExpr).Real - sv) ^ 2
				sy2 = sy2 + (Eval(sExpr).Real - sv) * (c_DataY(i) - sy)
			Next i
			' VarClear runs only after the result is computed, and it runs on this path only.
			RSquare = sy2 * sy2 / sx / su
			VarClear()
		End If
	End Function
	
	
	Public Function RSquareHelp() As String
		RSquareHelp = "r2 は 非線形回帰予測と実測データとの回帰から求めたものです。"
	End Function
	
	Public Function CoefDetHelp() As String
		CoefDetHelp = "決定係数 R2 (Coefficient of Determination) は" & " SSE=(実測値-近似値)^2、SST=(実測値-実測値の平均値)^2" & " として、1 - SSE/SST で求めたものです。"
	End Function
	
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		If Not txtYFunc.Visible Then
			ShowHelp(0, "function1", "")
		Else
			ShowHelp(0, "function2", "")
		End If
	End Sub
	
	''' <summary>
	''' No Handles clause is present, so this handler and the KeyDown one run only if they are wired
	''' up elsewhere.
	''' </summary>
	Private Sub frmFunc2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		frmMain.AlphaHide()
	End Sub
	
	Private Sub frmFunc2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
		Dim KeyCode As Integer = eventArgs.KeyCode
		Select Case KeyCode
			' The help topic depends on whether the Y function box is visible.
			Case System.Windows.Forms.Keys.F1
				If Not txtYFunc.Visible Then
					ShowHelp(0, "function1", "")
				Else
					ShowHelp(0, "function2", "")
				End If
				eventArgs.Handled = True
			Case System.Windows.Forms.Keys.F5
				If eventArgs.Shift Then
					frmMain.AlphaHide()
				End If
		End Select
	End Sub
	
	''' <summary>
	''' Splits txtLoop, which has the form "{outer} loop {inner}", into the three fields of the
	''' frmLoop dialog, then rebuilds it after OK. For example, "{a=1} for i {b=i}" gives outer
	''' "a=1", loop "for i " and inner "b=i".
	''' </summary>
	Private Sub cmdExt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExt.Click
		Dim sExpr, sExtExpr As String
		Dim i As Integer
		Dim dlg As frmLoop = frmLoop
		
		sExpr = Trim(txtLoop.Text)
		If VB.Left(sExpr, 1) = "{" Then
			i = InStr(sExpr, "}")
			' An opening brace with no closing brace takes the whole rest of the text as the outer
			' part.
			If i = 0 Then
				dlg.txtOuter.Text = Mid(sExpr, 2)
				sExpr = ""
			Else
				dlg.txtOuter.Text = Mid(sExpr, 2, i - 2)
				sExpr = Trim(Mid(sExpr, i + 1))
			End If
		Else
			dlg.txtOuter.Text = ""
		End If
		
		i = InStr(sExpr, "{")
		If i > 0 Then
			dlg.txtLoop.Text = VB.Left(sExpr, i - 1)
			sExpr = Trim(Mid(sExpr, i + 1))
			If Microsoft.VisualBasic.Right(sExpr, 1) = "}" Then
				dlg.txtInner.Text = Trim(VB.Left(sExpr, Len(sExpr) - 1))
			Else
				dlg.txtInner.Text = sExpr
			End If
		Else
			dlg.txtLoop.Text = Trim(sExpr)
			dlg.txtInner.Text = ""
		End If
		
		' On rebuild, surrounding braces typed by the user are stripped and then added again, so
		' they never double. The inner part is kept only when the loop part is non-empty.
		If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.Cancel Then
			sExpr = Trim(dlg.txtOuter.Text)
			If VB.Left(sExpr, 1) = "{" Then sExpr = Trim(Mid(sExpr, 2))
			If Microsoft.VisualBasic.Right(sExpr, 1) = "}" Then sExpr = Trim(VB.Left(sExpr, Len(sExpr) - 1))
			If Len(sExpr) > 0 Then
				sExtExpr = "{" & sExpr & "}"
			End If
			
			sExpr = Trim(dlg.txtLoop.Text)
			If Len(sExpr) > 0 Then
				If Len(sExtExpr) Then
					sExtExpr = sExtExpr & " " & sExpr
				Else
					sExtExpr = sExpr
				End If
				sExpr = Trim(dlg.txtInner.Text)
				If VB.Left(sExpr, 1) = "{" Then sExpr = Trim(Mid(sExpr, 2))
				If Microsoft.VisualBasic.Right(sExpr, 1) = "}" Then sExpr = Trim(VB.Left(sExpr, Len(sExpr) - 1))
				If Len(sExpr) > 0 Then
					sExtExpr = sExtExpr & " {" & sExpr & "}"
				End If
			End If
			
			txtLoop.Text = sExtExpr
			dlg = Nothing
		End If
	End Sub
	
	Private Sub MenuCommentUndo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentUndo.Click
		txtComment.Undo()
	End Sub
	
	Private Sub MenuCommentCut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentCut.Click
		txtComment.Cut()
	End Sub
	
	Private Sub MenuCommentCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentCopy.Click
		txtComment.Copy()
	End Sub
	
	Private Sub MenuCommentPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentPaste.Click
		txtComment.Paste()
	End Sub
	
	Private Sub MenuCommentDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentDelete.Click
		ApiTextDelete(txtComment.Handle.ToInt32)
	End Sub
	
	Private Sub MenuCommentSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentSelectAll.Click
		txtComment.SelectAll()
	End Sub
	
	''' <summary>
	''' Items are enabled from the current state when the menu opens: selection-based items need a
	''' non-empty selection, Select All and Clear need any text, and Paste needs non-empty Unicode
	''' text on the clipboard.
	''' </summary>
	Private Sub PopupMenuCommentEdit_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles PopupMenuCommentEdit.Opening
		On Error Resume Next
		Dim isSel As Boolean
		MenuCommentUndo.Enabled = txtComment.CanUndo
		isSel = txtComment.SelectionLength > 0
		MenuCommentCut.Enabled = isSel
		MenuCommentCopy.Enabled = isSel
		MenuCommentDelete.Enabled = isSel
		MenuCommentCopyReplace.Enabled = isSel
		MenuCommentCopyCrLf.Enabled = isSel
		MenuCommentCopyTab.Enabled = isSel
		isSel = txtComment.TextLength > 0
		MenuCommentSelectAll.Enabled = isSel
		MenuCommentClear.Enabled = isSel
		If Clipboard.GetDataObject.GetDataPresent(System.Windows.Forms.DataFormats.UnicodeText) Then
			MenuCommentPaste.Enabled = Len(Clipboard.GetText) > 0
		Else
			MenuCommentPaste.Enabled = False
		End If
	End Sub
	
	Private Sub MenuCommentCopyCrLf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentCopyCrLf.Click
		DoMenuExCopy(0, txtComment.SelectedText)
	End Sub
	
	Private Sub MenuCommentCopyTab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentCopyTab.Click
		DoMenuExCopy(1, txtComment.SelectedText)
	End Sub
	
	Private Sub MenuCommentCopyReplace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentCopyReplace.Click
		DoMenuExCopy(2, txtComment.SelectedText)
	End Sub
	
	''' <summary>
	''' The range, point count, function and comment are saved first, so a cancelled regression
	''' dialog restores them. At least two points are required.
	''' </summary>
	Private Sub PopupMenuLeastSquare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuLeastSquare.Click
		On Error Resume Next
		If GetDataFromClipboard1("最小二乗", 0, "leastsquare") Then
			Exit Sub
		End If
		Dim cnt As Integer = c_DataCount
		If cnt < 2 Then
			GMsgBox("近似直線を計算するには2つ以上のデータ点(X,Y)の組が必要です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			Exit Sub
		End If
		Dim sMin, sMax, sCount, sFunc, sComment As String
		sMin = txtMin.Text
		sMax = txtMax.Text
		sCount = txtPoints.Text
		sFunc = txtXFunc.Text
		sComment = txtComment.Text
		With frmLinReg
			CenterAlign(frmLinReg, DLG_VERTPOS.DVP_Center)
			.SetData(c_DataCount, c_DataX, c_DataY)
			.Init = True
			' The form is hidden through AlphaHide while the modal regression dialog is open and
			' shown again afterwards.
			modMain.AlphaHide(Me.Handle.ToInt32, True)
			.ShowDialog(Me)
			modMain.AlphaHide(Me.Handle.ToInt32, False)
			System.Windows.Forms.Application.DoEvents()
			.ClearData()
			If .DialogResult = Windows.Forms.DialogResult.Cancel Then
				txtMin.Text = sMin
				txtMax.Text = sMax
				txtPoints.Text = sCount
				txtXFunc.Text = sFunc
				txtComment.Text = sComment
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' The dialog closes only if CheckFunction accepts the input. Each pending Taylor or
	''' transfer-function flag adds its item once and is then cleared, so a second OK does not add
	''' it again.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If CheckFunction(True) Then
			SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
			SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
			
			If bSinTaylor Then
				AddSinTaylor(0)
				bSinTaylor = False
			End If
			If bCosTaylor Then
				AddSinTaylor(1)
				bCosTaylor = False
			End If
			If bTransferFunction Then
				AddTransferFunction()
				bTransferFunction = False
			End If
			
			Me.DialogResult = Windows.Forms.DialogResult.OK
		End If
	End Sub
	
	''' <summary>
	''' Mode 1 offers to display existing data. bAlreadyShown must be reset before the call, because
	''' the multi-row paste path sets it after showing its own sheet.
	''' </summary>
	Private Sub PopupMenuDataSheet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuDataSheet.Click
		On Error Resume Next
		bAlreadyShown = False
		If GetDataFromClipboard1("データシート", 1, "") Then
			Exit Sub
		Else
			If bAlreadyShown Then Exit Sub
		End If
		
		Dim sheet As frmSheet = New frmSheet
		Dim I As Integer
		Dim Changed As Boolean
		
		CenterAlign(sheet, DLG_VERTPOS.DVP_Center)
		sheet.Text = "データシート"
		With sheet.XSheet1
			.Clear(c_DataCount, 2, False)
			For I = 0 To c_DataCount - 1
				.CellValue(I, 0) = c_DataX(I)
				.CellValue(I, 1) = c_DataY(I)
			Next I
			sheet.ShowDialog(Me)
			System.Windows.Forms.Application.DoEvents()
			' Any change in row count or in a cell value marks the data as changed. The arrays are
			' replaced only if the user confirms.
			If .RowCount <> c_DataCount Then
				Changed = True
			Else
				For I = 0 To c_DataCount - 1
					If c_DataX(I) <> .CellValue(I, 0) Then
						Changed = True
						Exit For
					End If
					If c_DataY(I) <> .CellValue(I, 1) Then
						Changed = True
						Exit For
					End If
				Next I
			End If
			
			If Changed Then
				If GMsgBox("ワークシートに合わせて元データを変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then
					c_DataCount = .RowCount
					ReDim c_DataX(c_DataCount - 1)
					ReDim c_DataY(c_DataCount - 1)
					For I = 0 To c_DataCount - 1
						c_DataX(I) = .CellValue(I, 0)
						c_DataY(I) = .CellValue(I, 1)
					Next I
				End If
			End If
		End With
		sheet.Dispose()
	End Sub
	
	Private Sub MenuCommentClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCommentClear.Click
		ApiTextClear(txtComment.Handle.ToInt32)
	End Sub
	
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		PopupMenuCopy.Show(cmdCopy, New Point(cmdCopy.Width, 0))
	End Sub
	
	Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
		Dim f, t, s1, s2 As String
		Dim I As Integer
		Dim bDual As Boolean
		
		Try
			If Clipboard.ContainsText() Then
				f = Trim(Clipboard.GetText)
				If Len(f) > 0 Then
					
					I = InStr(f, vbCrLf)
					If I > 0 Then
						t = VB.Left(f, I - 1)
						f = Mid(f, I + 2)
						
						I = InStr(f, vbCrLf)
						If I > 0 Then
							bDual = True
							s1 = VB.Left(f, I - 1)
							s2 = Mid(f, I + 2)
						Else
							s1 = f
							s2 = ""
						End If
						
						If bDual And txtYFunc.Visible Then
							txtXFunc.Text = t
							txtYFunc.Text = s1
							txtLoop.Text = s2
							GoTo Exit_Proc
						ElseIf Not bDual And Not txtYFunc.Visible Then 
							txtXFunc.Text = t
							txtLoop.Text = s1
							GoTo Exit_Proc
						End If
					End If
				End If
			End If
			
			GMsgBox("クリップボードに読み込み可能な関数式が格納されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
Exit_Proc: 
		Catch ex As Exception
			GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
		End Try
	End Sub
	
	''' <summary>
	''' Fills the form with the sinc preset. The if() guard returns 1 at x=0, avoiding 0/0, and the
	''' axis limits are set to match the range.
	''' </summary>
	Private Sub PopupMenuSinc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuSinc.Click
		txtMin.Text = "-6*pi"
		txtMax.Text = "6*pi"
		txtPoints.Text = "200"
		txtYFunc.Text = ""
		txtXFunc.Text = "y = if(x<>0,sin(x)/x,1)"
		txtLoop.Text = ""
		txtComment.Text = "【sinc関数】xが0でないときsin(x)/x、xが0のとき1を返します。"
		chkClosed.Checked = False
		chkExchange.Checked = False
		chkKeepLimitX.Checked = False
		chkKeepLimitY.Checked = False
		
		SetUserAxis(False, "-6*pi", "6*pi", False, "-1", "1", False)
		cmdOK.Focus()
	End Sub
End Class
