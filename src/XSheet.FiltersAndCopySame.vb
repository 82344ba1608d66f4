' Implements several spreadsheet formula functions and the copy commands for rows, columns and the
' mean of a selection. Each formula function splits its argument text at commas and evaluates
' every argument as a formula through CellEval. It then returns either an error string beginning
' with "*" or a matrix rendered as text by MStrFull or MStr. CopySameRows and CopySameCols scan
' the selection, group lines by their leading cell, and put tab- and CRLF-separated text on the
' clipboard after ClearClipboard succeeds. CopyMean averages the selected numeric cells, and
' FontSize rebuilds the font and recomputes nCellHeight.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl
	
	''' <summary>
	''' Choice index handed to ChooseBox2 whenever CopySameRows asks how to group rows; as a field
	''' it persists between calls.
	''' </summary>
	Private nCopyRowsChoice As Integer
	''' <summary>
	''' Same role as nCopyRowsChoice, for the CopySameCols dialog.
	''' </summary>
	Private nCopyColsChoice As Integer
	
	'<  sgolay(<次数>, <フレーム数>, <行数>)  > ... v6.4
	Private Function equSGolay(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim c As Integer
		Dim sOrder As String
		Dim sDeriv As String
		Dim ss3 As String
		Dim sVal2 As String
		Dim sVal3 As String
		Dim sVal4 As String
		Dim nVal2 As Integer
		Dim nVal3 As Integer
		Dim A(,) As Double
		Dim nCount As Integer
		Dim j As Integer
		Dim i As Integer
		
		' FindComma gives a 1-based position, so Substring(0, c - 1) is the text before the comma
		' and Substring(c) the text after; zero means no comma, so the second argument is missing.
		c = FindComma(tt)
		If c = 0 Then
			ss3 = PARAM_LACK
			GoTo abort
		End If
		sVal2 = tt.Substring(0, c - 1).Trim
		sVal3 = tt.Substring(c).Trim
		' An optional third argument selects which coefficient rows are returned; a comma inside
		' it means more than three arguments were given.
		c = FindComma(sVal3)
		If c > 0 Then
			sVal4 = sVal3.Substring(c).Trim
			sVal3 = sVal3.Substring(0, c - 1).Trim
			If FindComma(sVal4) Then
				ss3 = PARAM_TOOMANY
				GoTo abort
			End If
		End If
		' Each argument is evaluated as a formula by prefixing "=", so it may be an expression or
		' a cell reference; an empty result counts as missing, and a result starting with "*" is
		' an error string returned unchanged.
		sOrder = CellEval("=" & sVal2, nIndexC, nIndexR, nDepth)
		If String.IsNullOrEmpty(sOrder) Then
			ss3 = PARAM_LACK
			GoTo abort
		End If
		If sOrder.Chars(0) = "*"c Then
			ss3 = sOrder
			GoTo abort
		End If
		nVal2 = Val(sOrder)
		sDeriv = CellEval("=" & sVal3, nIndexC, nIndexR, nDepth)
		If String.IsNullOrEmpty(sDeriv) Then
			ss3 = PARAM_LACK
			GoTo abort
		End If
		If sDeriv.Chars(0) = "*"c Then
			ss3 = sDeriv
			GoTo abort
		End If
		nVal3 = Val(sDeriv)
		If Not String.IsNullOrEmpty(sVal4) Then
			sDeriv = CellEval("=" & sVal4, nIndexC, nIndexR, nDepth)
			If String.IsNullOrEmpty(sDeriv) Then
				ss3 = PARAM_LACK
				GoTo abort
			End If
			If sDeriv.Chars(0) = "*"c Then
				ss3 = sDeriv
				GoTo abort
			End If
			' When the third argument is omitted, nCount stays 0 and the first coefficient row is
			' returned.
			nCount = Val(sDeriv)
		End If
		
		' The coefficient table is read from index 1 in both dimensions, so its columns 1..c
		' become columns 0..c-1 of the result.
		A = SGCoefficient(nVal2, nVal3)
		c = UBound(A, 2)
		' A negative count returns rows 0..|nCount| of the table as one matrix; for example -2
		' copies A(1..3, ...) into a 3-row result. The count is rejected when it exceeds c, the
		' column upper bound.
		If nCount < 0 Then
			nCount = System.Math.Abs(nCount)
			If nCount > c Then
				ss3 = PARAM_INVALID
				GoTo abort
			End If
			Dim B(nCount, c - 1) As Double
			For i = 0 To nCount
				For j = 0 To c - 1
					B(i, j) = A(1 + i, 1 + j)
				Next 
			Next 
			ss3 = MStrFull(B)
		Else
			' A count of zero or more returns the single row A(1 + nCount, ...); for example 1
			' yields A(2, 1..c) as a one-row matrix.
			If nCount > c Then
				ss3 = PARAM_INVALID
				GoTo abort
			End If
			Dim B(0, c - 1) As Double
			For j = 0 To c - 1
				B(0, j) = A(1 + nCount, 1 + j)
			Next 
			ss3 = MStrFull(B)
		End If
		
abort: 
		equSGolay = ss3
	End Function
	
	
	'<  butter(<次数>, <帯域1>[, <帯域2>[, <指定>]])  > ... v0.8 Added
	Private Function equButter(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim sVal1 As String
		Dim sVal2 As String
		Dim sVal3 As String
		Dim sVal4 As String
		Dim sVal5 As String
		Dim ss4 As String
		Dim nQty As Integer
		Dim nCount As Integer
		Dim d1 As Double
		Dim d2 As Double
		Dim d3 As Double
		Dim dP() As Double
		Dim dQ() As Double
		Dim c As Integer
		Dim n As Integer
		Dim i As Integer
		
		' Up to four arguments: order, first band edge, optional second edge, and an optional
		' flag.
		c = FindComma(tt)
		If c = 0 Then
			ss4 = PARAM_LACK
			GoTo abort
		End If
		sVal1 = tt.Substring(0, c - 1).Trim
		sVal2 = tt.Substring(c).Trim
		c = FindComma(sVal2)
		If c > 0 Then
			sVal3 = sVal2.Substring(c).Trim
			sVal2 = sVal2.Substring(0, c - 1).Trim
			c = FindComma(sVal3)
			If c > 0 Then
				sVal4 = sVal3.Substring(c).Trim
				sVal3 = sVal3.Substring(0, c - 1).Trim
			End If
		End If
		sVal5 = CellEval("=" & sVal1, nIndexC, nIndexR, nDepth)
		If String.IsNullOrEmpty(sVal5) Then
			ss4 = PARAM_LACK
			GoTo abort
		End If
		If sVal5.Chars(0) = "*"c Then
			ss4 = sVal5
			GoTo abort
		End If
		nQty = Val(sVal5)
		' The filter order must be at least 1.
		If nQty < 1 Then
			ss4 = PARAM_INVALID
			GoTo abort
		End If
		sVal5 = CellEval("=" & sVal2, nIndexC, nIndexR, nDepth)
		If String.IsNullOrEmpty(sVal5) Then
			ss4 = PARAM_LACK
			GoTo abort
		End If
		If sVal5.Chars(0) = "*"c Then
			ss4 = sVal5
			GoTo abort
		End If
		d1 = Val(sVal5)
		' The first band edge must lie strictly between 0 and 1.
		If d1 <= 0 Or d1 >= 1 Then
			ss4 = PARAM_INVALID
			GoTo abort
		End If
		' n records how many arguments were supplied, and the Select Case below uses it to choose
		' the filter form.
		n = 2
		If Not String.IsNullOrEmpty(sVal3) Then
			n = 3
			sVal5 = CellEval("=" & sVal3, nIndexC, nIndexR, nDepth)
			If String.IsNullOrEmpty(sVal5) Then
				ss4 = PARAM_LACK
				GoTo abort
			End If
			If sVal5.Chars(0) = "*"c Then
				ss4 = sVal5
				GoTo abort
			End If
			d2 = Val(sVal5)
		End If
		If Not String.IsNullOrEmpty(sVal4) Then
			n = 4
			sVal5 = CellEval("=" & sVal4, nIndexC, nIndexR, nDepth)
			If String.IsNullOrEmpty(sVal5) Then
				ss4 = PARAM_LACK
				GoTo abort
			End If
			If sVal5.Chars(0) = "*"c Then
				ss4 = sVal5
				GoTo abort
			End If
			d3 = Val(sVal5)
		End If
		
		' With two arguments, ButterWorth fills nQty+1 coefficients. With three, d1 < d2 < 1 gives
		' a band design of order 2*nQty (butter(2, 0.2, 0.4) yields 5 coefficients), d2 = 0
		' behaves like two arguments, and |d2| >= 1 sets the last flag to True. Any other d2 is
		' invalid.
		Select Case n
			Case 2
				nCount = nQty
				ReDim dP(nCount)
				ReDim dQ(nCount)
				ButterWorth(d1, nQty, dP, dQ, False)
			Case 3
				If d1 < d2 AndAlso d2 < 1 Then
					nCount = 2 * nQty
					ReDim dP(nCount)
					ReDim dQ(nCount)
					ButterWorthBand(d1, d2, nQty, dP, dQ, False)
				ElseIf d2 = 0 Then
					nCount = nQty
					ReDim dP(nCount)
					ReDim dQ(nCount)
					ButterWorth(d1, nQty, dP, dQ, False)
				ElseIf System.Math.Abs(d2) >= 1 Then 
					nCount = nQty
					ReDim dP(nCount)
					ReDim dQ(nCount)
					ButterWorth(d1, nQty, dP, dQ, True)
				Else
					ss4 = PARAM_INVALID
					GoTo abort
				End If
			Case 4
				' Four arguments always require a valid band (d1 < d2 < 1); d3 then chooses the
				' flag, with 0 meaning False, |d3| >= 1 meaning True and anything else rejected.
				If Not (d1 < d2 AndAlso d2 < 1) Then
					ss4 = PARAM_INVALID
					GoTo abort
				End If
				nCount = 2 * nQty
				ReDim dP(nCount)
				ReDim dQ(nCount)
				If d3 = 0 Then
					ButterWorthBand(d1, d2, nQty, dP, dQ, False)
				ElseIf System.Math.Abs(d3) >= 1 Then 
					ButterWorthBand(d1, d2, nQty, dP, dQ, True)
				Else
					ss4 = PARAM_INVALID
					GoTo abort
				End If
		End Select
		
		' Result is a 2-row matrix with dP in row 0 and dQ in row 1, one column per coefficient.
		Dim dR(1, nCount) As Double
		For i = 0 To nCount
			dR(0, i) = dP(i)
			dR(1, i) = dQ(i)
		Next 
		ss4 = MStrFull(dR)
		
abort: 
		equButter = ss4
	End Function
	
	
	'<  complex(<振幅値>, <位相値>[, <角度指定>])  > ... v7.45 Added
	Private Function equComplex(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim sVal1 As String
		Dim sVal2 As String
		Dim sBase As String
		Dim ss5 As String
		Dim sVal3 As String
		Dim c As Integer
		Dim dDist As Double
		Dim dAngl As Double
		
		c = FindComma(tt)
		If c = 0 Then
			ss5 = PARAM_LACK
			GoTo abort
		End If
		' First argument is the magnitude, second the phase, optional third a flag choosing polar
		' conversion.
		sVal1 = tt.Substring(0, c - 1).Trim
		sVal2 = tt.Substring(c).Trim
		c = FindComma(sVal2)
		If c > 0 Then
			sBase = sVal2.Substring(c).Trim
			sVal2 = sVal2.Substring(0, c - 1).Trim
		End If
		ss5 = CellEval("=" & sVal1, nIndexC, nIndexR, nDepth)
		If String.IsNullOrEmpty(ss5) Then
			ss5 = PARAM_LACK
			GoTo abort
		End If
		' ss5 already holds the error string here, so it is returned as is.
		If ss5.Chars(0) = "*"c Then
			GoTo abort
		End If
		dDist = Val(ss5)
		sVal3 = CellEval("=" & sVal2, nIndexC, nIndexR, nDepth)
		If String.IsNullOrEmpty(sVal3) Then
			ss5 = PARAM_LACK
			GoTo abort
		End If
		If sVal3.Chars(0) = "*"c Then
			ss5 = sVal3
			GoTo abort
		End If
		dAngl = Val(sVal3)
		If Not String.IsNullOrEmpty(sBase) Then
			sBase = CellEval("=" & sBase, nIndexC, nIndexR, nDepth)
			' The flag must evaluate to a number; any nonzero value converts polar to rectangular,
			' with the phase taken in radians by Math.Cos and Math.Sin.
			If Not IsNumeric(sBase) Then
				ss5 = PARAM_INVALID
				GoTo abort
			End If
			If Val(sBase) Then
				ss5 = dDist * System.Math.Cos(dAngl) & "+" & dDist * System.Math.Sin(dAngl) & "j"
				GoTo abort
			End If
		End If
		' Without a nonzero flag the two values are written directly as real and imaginary parts;
		' complex(1, 2) gives "1+2j".
		ss5 = dDist & "+" & dAngl & "j"
		
abort: 
		equComplex = ss5
	End Function
	
	Public Sub CopySameRows(Optional ByVal bAsValue As Boolean = False)
		
		Dim sCell As String
		Dim nStartX As Integer
		Dim nEndX As Integer
		Dim nStartY As Integer
		Dim nEndY As Integer
		Dim c As Integer
		Dim o As System.Windows.Forms.Cursor
		
		On Error GoTo ErrorHandler
		
		' The original cursor is saved so every exit path can restore it after the wait cursor.
		o = Cursor
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		GetRange(nStartX, nStartY, nEndX, nEndY, True)
		' A single-cell selection widens to the whole sheet. A single column whose top cell is
		' EMPTY_U copies nothing.
		If nStartX = nEndX Then
			If nStartY = nEndY Then
				nStartX = 0
				nEndX = nColCount - 1
				nStartY = 0
				nEndY = nRowCount - 1
			ElseIf HasData(nStartX, nStartY) = CellState.EMPTY_U Then 
				Cursor = o
				Exit Sub
			End If
		End If
		
		Dim i As Integer
		Dim j As Integer
		Dim cr As Boolean
		Dim nRows As Integer
		Dim nQty As Integer
		Dim sb() As StringBuilder
		Dim nCount() As Integer
		' One slot per row is allocated, the most distinct groups that can occur; sb holds each
		' group's text and nCount its row count.
		nRows = nEndY - nStartY + 1
		ReDim sb(nRows - 1)
		ReDim nCount(nRows - 1)
		If bTextMode Then
			Dim sr() As String
			ReDim sr(nRows - 1)
			For j = nStartY To nEndY
				' Rows whose first cell is empty are skipped. ChooseRev looks up the first cell
				' among the keys seen so far, and a negative result starts a new group at index
				' nQty.
				If Len(dt(nStartX, j)) > 0 Then
					i = ChooseRev(dt(nStartX, j), sr)
					If i < 0 Then
						sr(nQty) = dt(nStartX, j)
						sb(nQty) = New StringBuilder
						i = nQty
						nQty += 1
					End If
					' Rows within a group are separated by CRLF, and cells are separated by tabs.
					If nCount(i) > 0 Then
						sb(i).Append(vbCrLf)
					End If
					nCount(i) += 1
					For c = nStartX To nEndX
						' Cells that are not NORMAL still emit a tab, except in the last column,
						' so columns stay aligned; with bAsValue, formulas are replaced by their
						' evaluated result.
						If HasData(c, j) = CellState.NORMAL Then
							sCell = dt(c, j)
							If bAsValue Then
								If IsStartWithEqual(sCell) Then
									sCell = CellEval(sCell, c, j, 0)
								End If
							End If
							If c < nEndX Then
								sb(i).Append(sCell & vbTab)
							Else
								sb(i).Append(sCell)
							End If
						ElseIf c < nEndX Then 
							sb(i).Append(vbTab)
						End If
					Next 
				End If
			Next 
		Else
			Dim v() As Single
			ReDim v(nRows - 1)
			For j = nStartY To nEndY
				' In numeric mode the group key is the Single value of the first cell, and HasData
				' is tested as a Boolean, so any nonzero state counts as present.
				If HasData(nStartX, j) Then
					i = ChooseRev(dv(nStartX, j), v)
					If i < 0 Then
						v(nQty) = dv(nStartX, j)
						sb(nQty) = New StringBuilder
						i = nQty
						nQty += 1
					End If
					If nCount(i) > 0 Then
						sb(i).Append(vbCrLf)
					End If
					nCount(i) += 1
					For c = nStartX To nEndX
						If HasData(c, j) = CellState.NORMAL Then
							If c < nEndX Then
								sb(i).Append(dv(c, j) & vbTab)
							Else
								sb(i).Append(dv(c, j))
							End If
						ElseIf c < nEndX Then 
							sb(i).Append(vbTab)
						End If
					Next 
				End If
			Next 
		End If
		' The cursor is restored before the dialog, so the Exit Sub on cancel leaves it correct.
		Cursor = o
		
		' The dialog appears only when a second group exists. Choice 0 joins all groups separated
		' by a blank line, choice 1 copies only the group of the top row, and any other choice
		' cancels. With a single group, cr stays False and that group is copied.
		For i = 1 To nQty - 1
			If nCount(i) > 0 Then
				frmChoose.SetHtmlHelp("copysamerows")
				Select Case ChooseBox2(nCopyRowsChoice, "行のコピー", "すべての行を先頭セルごとにまとめる(&S)", "上端の行と先頭セルが一致する行だけを抽出(&E)", "キャンセル#")
					Case 0
						cr = True
					Case 1
						cr = False
					Case Else
						Exit Sub
				End Select
				Exit For
			End If
		Next 
		If cr Then
			sCell = sb(0).ToString
			For i = 1 To nQty - 1
				sCell = sCell & vbCrLf & vbCrLf & sb(i).ToString
			Next 
			' The clipboard must be cleared successfully before SetText; otherwise nothing is
			' copied.
			If ClearClipboard(ClipboardConstants.Text) = False Then
				Exit Sub
			End If
			System.Windows.Forms.Clipboard.SetText(sCell)
		Else
			' No group was found, so there is nothing to copy.
			If nQty = 0 Then
				Exit Sub
			End If
			If ClearClipboard(ClipboardConstants.Text) = False Then
				Exit Sub
			End If
			System.Windows.Forms.Clipboard.SetText(sb(0).ToString)
		End If
		Exit Sub
		
' Any runtime error restores the cursor and reports the message.
ErrorHandler: 
		Cursor = o
		GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
	End Sub
	
	Private Sub MenuCopyMean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyMean.Click
		CopyMean()
	End Sub
	
	Public Sub CopyMean()
		
		Dim wCursor As System.Windows.Forms.Cursor = Me.Cursor
		Dim c As Integer
		Dim r As Integer
		Dim nStartX As Integer
		Dim nEndX As Integer
		Dim nStartY As Integer
		Dim nEndY As Integer
		Dim nCount As Integer
		Dim s As String
		Dim dSum As Double
		Dim bNoValue As Boolean
		
		Try
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			GetRange(nStartX, nStartY, nEndX, nEndY, True)
			' In text mode formulas are evaluated first; any non-empty cell that is still not
			' numeric stops the scan and shows a message instead of a mean.
			If bTextMode Then
				For r = nStartY To nEndY
					For c = nStartX To nEndX
						If HasData(c, r) = CellState.NORMAL Then
							s = dt(c, r)
							If Len(s) > 0 Then
								If IsStartWithEqual(s) Then
									s = CellEval(s, c, r, 0) 'v7.81
								End If
								If Not IsNumeric(s) Then
									bNoValue = True
									' Exit For leaves only the column loop, so bNoValue is checked
									' again to leave the row loop.
									Exit For
								End If
								dSum = dSum + Val(s)
								nCount = nCount + 1
							End If
						End If
					Next 
					If bNoValue Then Exit For
				Next 
				If bNoValue Then
					Me.Cursor = wCursor
					GMsgBox("数値でないセルの平均値は計算できません。", MsgBoxStyle.OKOnly, "", Nothing, 0) '... v4.5
					Exit Sub
				End If
			Else
				For r = nStartY To nEndY
					For c = nStartX To nEndX
						' In numeric mode only cells whose state in de is NORMAL are summed.
						If de(c, r) = CellState.NORMAL Then
							dSum = dSum + dv(c, r)
							nCount = nCount + 1
						End If
					Next 
				Next 
			End If
			' The mean is copied as Single text; cells 1, 2 and 4 give 7/3, copied as "2.333333".
			' With no counted cells the clipboard is left untouched.
			If nCount > 0 Then
				dSum = dSum / nCount
				If ClearClipboard(ClipboardConstants.Text) Then
					My.Computer.Clipboard.SetText(CStr(CSng(dSum)))
				End If
			End If
			Me.Cursor = wCursor
			
		Catch exp As Exception
			Me.Cursor = wCursor
			GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
		End Try
	End Sub
	
	
	Public Sub CopySameCols(Optional ByVal bAsValue As Boolean = False)
		
		Dim sCell As String
		Dim nStartX As Integer
		Dim nEndX As Integer
		Dim nStartY As Integer
		Dim nEndY As Integer
		Dim c As Integer
		Dim o As System.Windows.Forms.Cursor
		Dim nCols As Integer
		
		On Error GoTo ErrorHandler
		
		o = Cursor
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		GetRange(nStartX, nStartY, nEndX, nEndY, True)
		' The range rules match CopySameRows: a single cell widens to the whole sheet, and a
		' single column with an EMPTY_U top cell copies nothing.
		If nStartX = nEndX Then
			If nStartY = nEndY Then
				nStartX = 0
				nEndX = nColCount - 1
				nStartY = 0
				nEndY = nRowCount - 1
			ElseIf HasData(nStartX, nStartY) = CellState.EMPTY_U Then 
				Cursor = o
				Exit Sub
			End If
		End If
		Dim r As Integer
		Dim i As Integer
		Dim cr As Boolean
		Dim nQty As Integer
		Dim sb() As StringBuilder
		Dim nCount() As Integer
		' Mirrors CopySameRows with roles swapped: columns are grouped by their top cell, and each
		' column is built as one line whose cells are separated by tabs.
		nCols = nEndX - nStartX + 1
		ReDim sb(nCols - 1)
		ReDim nCount(nCols - 1)
		If bTextMode Then
			Dim sc() As String
			ReDim sc(nCols - 1) 'v4.2
			For c = nStartX To nEndX
				If Len(dt(c, nStartY)) > 0 Then
					i = ChooseRev(dt(c, nStartY), sc) 'v4.2
					If i < 0 Then
						sc(nQty) = dt(c, nStartY)
						sb(nQty) = New StringBuilder
						i = nQty
						nQty += 1
					End If
					If nCount(i) > 0 Then
						sb(i).Append(vbCrLf)
					End If
					nCount(i) += 1
					For r = nStartY To nEndY
						If HasData(c, r) = CellState.NORMAL Then
							sCell = dt(c, r)
							If bAsValue Then
								If IsStartWithEqual(sCell) Then
									sCell = CellEval(sCell, c, r, 0)
								End If
							End If
							If r < nEndY Then
								sb(i).Append(sCell & vbTab)
							Else
								sb(i).Append(sCell)
							End If
						ElseIf r < nEndY Then 
							sb(i).Append(vbTab)
						End If
					Next 
				End If
			Next 
		Else
			Dim v() As Single
			ReDim v(nCols - 1) 'v4.2
			For c = nStartX To nEndX
				If HasData(c, nStartY) Then
					i = ChooseRev(dv(c, nStartY), v) 'v4.2
					If i < 0 Then
						v(nQty) = dv(c, nStartY)
						sb(nQty) = New StringBuilder
						i = nQty
						nQty += 1
					End If
					If nCount(i) > 0 Then
						sb(i).Append(vbCrLf)
					End If
					nCount(i) += 1
					For r = nStartY To nEndY
						If HasData(c, r) = CellState.NORMAL Then
							If r < nEndY Then
								sb(i).Append(dv(c, r) & vbTab)
							Else
								sb(i).Append(dv(c, r))
							End If
						ElseIf r < nEndY Then 
							sb(i).Append(vbTab)
						End If
					Next 
				End If
			Next 
		End If
		Cursor = o
		
		' Same dialog logic as CopySameRows; "all" joins groups with a blank line and "extract"
		' keeps only the group of the leftmost column.
		For i = 1 To nQty - 1
			If nCount(i) > 0 Then
				frmChoose.SetHtmlHelp("copysamecols")
				Select Case ChooseBox2(nCopyColsChoice, "列のコピー", "すべての列を先頭セルごとにまとめる(&S)", "左端の列と先頭セルが一致する列だけを抽出(&E)", "キャンセル#")
					Case 0
						cr = True
					Case 1
						cr = False
					Case Else
						Exit Sub
				End Select
				Exit For
			End If
		Next 
		If cr Then
			sCell = sb(0).ToString
			For i = 1 To nQty - 1
				sCell = sCell & vbCrLf & vbCrLf & sb(i).ToString
			Next 
			If ClearClipboard(ClipboardConstants.Text) = False Then
				Exit Sub
			End If
			' The text is built with one line per column and passed through SwapRowColText before
			' it reaches the clipboard.
			System.Windows.Forms.Clipboard.SetText(SwapRowColText(sCell))
		Else
			If nQty = 0 Then
				Exit Sub
			End If
			If ClearClipboard(ClipboardConstants.Text) = False Then
				Exit Sub
			End If
			System.Windows.Forms.Clipboard.SetText(SwapRowColText(sb(0).ToString))
		End If
		Exit Sub
		
ErrorHandler: 
		Cursor = o
		GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
	End Sub
	
	
	Private Function equMToCol(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim c As Integer
		Dim r As Integer
		Dim r2 As Integer
		Dim c2 As Integer
		Dim s As String
		Dim d(,) As Double
		Dim d3(,) As Double
		Dim nResult As Integer
		Dim b(,) As Byte
		Dim b3(,) As Byte
		
		' A comma at top level means more than the single matrix argument.
		c = InStrComma2(1, t)
		If c > 0 Then
			equMToCol = PARAM_TOOMANY
			Exit Function
		End If
		
		' MVal parses the argument into values d and per-element bytes b; a non-empty return is an
		' error string passed back.
		s = MVal(t, nIndexC, nIndexR, nDepth, d, b, False)
		If Not String.IsNullOrEmpty(s) Then
			equMToCol = s
			Exit Function
		End If
		
		r = UBound(d, 1)
		c = UBound(d, 2)
		nResult = (r + 1) * (c + 1)
		ReDim d3(nResult - 1, 0)
		ReDim b3(nResult - 1, 0)
		nResult = 0
		' Elements are stacked column by column into an N-by-1 matrix; [[1,2],[3,4]] becomes 1, 3,
		' 2, 4.
		For c2 = 0 To c
			For r2 = 0 To r
				d3(nResult, 0) = d(r2, c2)
				b3(nResult, 0) = b(r2, c2)
				nResult = nResult + 1
			Next r2
		Next c2
		
		equMToCol = MStr(d3, b3)
		
	End Function
	
	Private Function equMToRow(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim c As Integer
		Dim c0 As Integer
		Dim c2 As Integer
		Dim r0 As Integer
		Dim r2 As Integer
		Dim s As String
		Dim d(,) As Double
		Dim d3(,) As Double
		Dim nResult As Integer
		Dim b(,) As Byte
		Dim b3(,) As Byte
		
		' Accepts exactly one matrix argument, as equMToCol does.
		c = InStrComma2(1, t)
		If c > 0 Then
			equMToRow = PARAM_TOOMANY
			Exit Function
		End If
		
		s = MVal(t, nIndexC, nIndexR, nDepth, d, b, False)
		If Not String.IsNullOrEmpty(s) Then
			equMToRow = s
			Exit Function
		End If
		
		r0 = UBound(d, 1)
		c0 = UBound(d, 2)
		c = (r0 + 1) * (c0 + 1) - 1
		ReDim d3(0, c)
		ReDim b3(0, c)
		' Elements are laid out row by row into a 1-by-N matrix; [[1,2],[3,4]] becomes 1, 2, 3, 4.
		For r2 = 0 To r0
			For c2 = 0 To c0
				d3(0, nResult) = d(r2, c2)
				b3(0, nResult) = b(r2, c2)
				nResult = nResult + 1
			Next c2
		Next r2
		
		equMToRow = MStr(d3, b3)
		
	End Function
	
	'<  mreshape(<入力行列>, <行数>, <列数>[, <方向指定>])  > ... v4.6
	Private Function equMReshape(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim sVal3 As String
		Dim c As Integer
		Dim sVal1 As String
		Dim sVal2 As String
		Dim nR As Integer
		Dim nC As Integer
		Dim s As String
		Dim nPos As Integer
		Dim nRows As Integer
		Dim nCols As Integer
		Dim A(,) As Double
		Dim B(,) As Byte
		Dim dOut(,) As Double
		Dim bOut(,) As Byte
		Dim c1 As Integer
		Dim r1 As Integer
		Dim c2 As Integer
		Dim r2 As Integer
		
		' Arguments: source matrix, row count, column count and an optional order selector; tt is
		' cut down to the matrix text alone.
		c = InStrComma2(1, tt)
		If c = 0 Then
			equMReshape = PARAM_LACK
			Exit Function
		End If
		
		sVal1 = tt.Substring(c).Trim
		tt = tt.Substring(0, c - 1).Trim 'v7.84
		c = InStrComma2(1, sVal1)
		If c = 0 Then
			equMReshape = PARAM_LACK
			Exit Function
		End If
		sVal2 = sVal1.Substring(c).Trim
		sVal1 = sVal1.Substring(0, c - 1).Trim
		c = InStrComma2(1, sVal2)
		If c > 0 Then
			sVal3 = sVal2.Substring(c).Trim
			sVal2 = sVal2.Substring(0, c - 1).Trim
			If InStrComma2(1, sVal3) Then
				equMReshape = PARAM_TOOMANY
				Exit Function
			End If
		End If
		If String.IsNullOrEmpty(sVal1) Then
			equMReshape = PARAM_LACK
			Exit Function
		End If
		sVal1 = CellEval("=" & sVal1, nIndexC, nIndexR, nDepth)
		If IsStartWithAsterisk(sVal1) Then
			equMReshape = sVal1
			Exit Function
		End If
		nR = CInt2(sVal1)
		If nR < 1 Then
			equMReshape = PARAM_INVALID
			Exit Function
		End If
		' nR and nC are stored as upper bounds, one less than the requested counts.
		nR = nR - 1
		If String.IsNullOrEmpty(sVal2) Then
			equMReshape = PARAM_LACK
			Exit Function
		End If
		sVal2 = CellEval("=" & sVal2, nIndexC, nIndexR, nDepth)
		If IsStartWithAsterisk(sVal2) Then
			equMReshape = sVal2
			Exit Function
		End If
		nC = CInt2(sVal2)
		If nC < 1 Then
			equMReshape = PARAM_INVALID
			Exit Function
		End If
		nC = nC - 1
		If Not String.IsNullOrEmpty(sVal3) Then
			sVal3 = CellEval("=" & sVal3, nIndexC, nIndexR, nDepth)
			If Not IsNumeric(sVal3) Then
				equMReshape = PARAM_INVALID
				Exit Function
			End If
			nPos = Val(sVal3)
		End If
		
		s = MVal(tt, nIndexC, nIndexR, nDepth, A, B, False)
		If Not String.IsNullOrEmpty(s) Then
			equMReshape = s
			Exit Function
		End If
		nRows = UBound(A, 1)
		nCols = UBound(A, 2)
		' The reshape is allowed only when the element count stays the same; reshaping 3x2 to 2x3
		' passes, 3x2 to 2x2 is invalid.
		If (nRows + 1) * (nCols + 1) <> (nR + 1) * (nC + 1) Then
			equMReshape = PARAM_INVALID
			Exit Function
		End If
		
		ReDim dOut(nR, nC)
		ReDim bOut(nR, nC)
		c1 = 0
		r1 = 0
		' In the loops c2 indexes source rows and r2 source columns, while c1 and r1 are output
		' row and column. Case 1 reads by rows and fills by columns, Case 2 reads by columns and
		' fills by rows, and Case 3 reads and fills by rows. Any other value, including the
		' default 0, reads and fills by columns.
		Select Case nPos
			Case 1
				For c2 = 0 To nRows
					For r2 = 0 To nCols
						dOut(c1, r1) = A(c2, r2)
						bOut(c1, r1) = B(c2, r2)
						c1 = c1 + 1
						If c1 > nR Then
							c1 = 0
							r1 = r1 + 1
						End If
					Next 
				Next 
			Case 2
				For r2 = 0 To nCols
					For c2 = 0 To nRows
						dOut(c1, r1) = A(c2, r2)
						bOut(c1, r1) = B(c2, r2)
						r1 = r1 + 1
						If r1 > nC Then
							r1 = 0
							c1 = c1 + 1
						End If
					Next 
				Next 
			Case 3
				For c2 = 0 To nRows
					For r2 = 0 To nCols
						dOut(c1, r1) = A(c2, r2)
						bOut(c1, r1) = B(c2, r2)
						r1 = r1 + 1
						If r1 > nC Then
							r1 = 0
							c1 = c1 + 1
						End If
					Next 
				Next 
			Case Else
				' For example [[1,2],[3,4],[5,6]] reshaped to 2x3 reads 1, 3, 5, 2, 4, 6 and gives
				' [[1,5,4],[3,2,6]], whereas Case 3 gives [[1,2,3],[4,5,6]].
				For r2 = 0 To nCols
					For c2 = 0 To nRows
						dOut(c1, r1) = A(c2, r2)
						bOut(c1, r1) = B(c2, r2)
						c1 = c1 + 1
						If c1 > nR Then
							c1 = 0
							r1 = r1 + 1
						End If
					Next 
				Next 
		End Select
		
		equMReshape = MStr(dOut, bOut)
		
	End Function
	
	
	''' <summary>
	''' Keeps the font family, applies size v, and sets nCellHeight to the measured height of "1"
	''' plus 4 so row height follows the new font.
	''' </summary>
	Private Sub FontSize(ByVal v As Single)
		
		Me.Font = New System.Drawing.Font(Me.Font.Name, v)
		Using g As System.Drawing.Graphics = frmMain.CreateGraphics()
			nCellHeight = g.MeasureString("1", Me.Font).Height + 4
		End Using
		
	End Sub
End Class
