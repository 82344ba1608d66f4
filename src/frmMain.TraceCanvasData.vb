' Traces figures drawn on the canvas bitmap into new polyline objects on the current page.
' DoMenuGetTimeSeries, reached from the trace menu, either starts a range selection or arms point
' picking. Before that it can back up the page and remove unselected top-level objects. TraceLine
' follows a line outward from a picked point, while TraceData samples a rectangle at evenly spaced
' positions and tests pixels with CheckColor. Both hide grid and guides, redraw, read pixels from
' picCanvas.Image, put back the backed-up page, then add the result as an active, grouped line
' after SetUndo.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Passing the first array element ByRef hands RtlMoveMemory its address, so this copies the
	''' raw bytes of an Integer into a byte array.
	''' </summary>
	Private Declare Sub RtlBytesFromInt Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpBytes As Byte, ByRef lpInt As Integer, ByVal nBytes As Integer)
	''' <summary>
	''' Copies a single byte into the low byte of a Short, which gives a channel value from 0 to 255
	''' when the Short starts at zero.
	''' </summary>
	Private Declare Sub RtlShortFromByte Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpShort As Short, ByRef lpByte As Byte, ByVal nByte As Integer)
	
	#Region "トレース"
	
	'折れ線のトレース
	Private Function TraceLine() As Boolean
		Dim w1, h1, w2, h2, nGridShow0 As Integer
		Dim fScale As Double
		Dim fRatio As Single
		Dim pFrm As Bitmap
		Dim mmLine As MfMake
		Dim bRet As Boolean
		Dim bGridShow0 As Boolean
		
		' Grid and guides are switched off and the canvas redrawn so the bitmap read below holds
		' only the figures. The saved values are put back at the end.
		nGridShow0 = nGridShow
		nGridShow = 0
		bGridShow0 = pubGuideShow
		pubGuideShow = False
		ClearSelection()
		Redraw(False)
		Application.DoEvents()
		UseWaitCursor = True
		
		mmLine = New MfMake
		
		CopyStyle(mmLine, MfTemplate)
		
		pFrm = CType(picCanvas.Image, Bitmap)
		w1 = pFrm.Width : h1 = pFrm.Height
		
		' Converts bitmap pixels back to document units. For example, ZoomCanvas 2 gives fScale
		' 0.5, so pixel column 40 becomes x 20.
		fScale = 1 / ZoomCanvas '座標計算のための倍率
		
		' The picked point is the seed. Points found to the right are appended and points to the
		' left are inserted at index 0, so the data stays ordered by increasing x.
		mmLine.AddData(fTraceX, fTraceY)
		'まずX軸正の向きでトレース
		w2 = CInt2(ZoomCanvas * fTraceX) : h2 = CInt2(ZoomCanvas * fTraceY)
		Do
			w2 = w2 + 1
			If w2 >= w1 Then Exit Do
			fRatio = TraceY(pFrm, h1, w2, h2)
			If fRatio < 0 Then Exit Do
			h2 = CInt2(fRatio)
			mmLine.AddData(CSng(w2 * fScale), CSng(fRatio * fScale))
		Loop
		'続いてX軸負の向きでトレース
		w2 = CInt2(ZoomCanvas * fTraceX) : h2 = CInt2(ZoomCanvas * fTraceY)
		Do
			w2 = w2 - 1
			If w2 < 0 Then Exit Do
			fRatio = TraceY(pFrm, h1, w2, h2)
			If fRatio < 0 Then Exit Do
			h2 = CInt2(fRatio)
			mmLine.InsertData(0, CSng(w2 * fScale), CSng(fRatio * fScale))
		Loop
		' The full page is put back before the new line is added, so the line lands on the
		' complete page rather than the filtered copy.
		If Not pubTraceBackup Is Nothing Then
			MfCollection(MfPage) = pubTraceBackup
			MfActive = pubTraceActive
			pubTraceBackup = Nothing
			pubTraceActive = Nothing
		End If
		If mmLine.DataCount > 1 Then
			mmLine.FigType = FigTypeConstants.FIG_LINE
			mmLine.CalcPoints(False)
			SetUndo()
			ClearSelection()
			AddMfItem(mmLine)
			SetMfActive(mmLine)
			Call MakeGroup()
			bRet = True
		End If
		nGridShow = nGridShow0
		pubGuideShow = bGridShow0
		Redraw(False)
		UseWaitCursor = False
		If Not bRet Then GMsgBox("折れ線はトレースできませんでした。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
		Return bRet
	End Function
	
	''' <summary>
	''' Arguments are two opposite corners of the trace range in document units, in any order.
	''' Returns True when at least two points were added. Every path out, including dialog cancel
	''' and validation failure, goes through RestoreTraceBackup.
	''' </summary>
	Private Function TraceData(ByVal tx1 As Single, ByVal ty1 As Single, ByVal tx2 As Single, ByVal ty2 As Single) As Boolean
		Dim TraceX1, TraceX2, TraceY1, TraceY2, fInt, dx1, dy1, dx2, dy2 As Double
		Dim th(2) As String
		Dim nPts, nDir, nColElem, i As Integer
		Dim nGridShow0 As Integer
		Dim bCenter, bGridShow0, bFound, bFound2 As Boolean
		Dim mmLine As MfMake, pFrm As Bitmap, MfExtract0 As MfMake
		
		CenterAlign(frmGetTimeSeries, DLG_VERTPOS.DVP_Center)
		With frmGetTimeSeries
			.Tag = ""
			'フォームをアクティブにしてモーダル表示
			If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then RestoreTraceBackup() : Exit Function
			nPts = CInt2(Eval(.txtNumPoints.Text).Real)
			' nDir picks the scan scheme. 0 and 1 scan columns downward and upward, 2 and 3 scan
			' rows rightward and leftward, and 4 and 5 scan columns and rows outward from the
			' middle of the range.
			For i = 0 To 5
				If .optDir(i).Checked Then nDir = i
			Next
			' nColElem is a bit mask: red 1, green 2, blue 4. For example, red plus blue gives 5,
			' and choosing the second colour option makes it -5.
			If .chkAdvanced.Checked Then
				nColElem = 0
				If .chkColor(0).Checked Then nColElem = nColElem Or 1
				If .chkColor(1).Checked Then nColElem = nColElem Or 2
				If .chkColor(2).Checked Then nColElem = nColElem Or 4
				If nColElem = 0 Then
					GMsgBox("検査対象の色要素（赤、緑、青）の少なくとも1つはチェックする必要があります。", MsgBoxStyle.Exclamation)
					RestoreTraceBackup()
					Exit Function
				End If
				If .optColor(1).Checked Then nColElem = -nColElem
				For i = 0 To 2
					th(i) = Trim(.txtThreshold(i).Text)
					' Each threshold must start with <, > or =, because CheckColor appends it
					' directly after the channel value to build an expression for Eval.
					If InStr("<>=", Strings.Left(th(i), 1)) = 0 Then
						GMsgBox("閾値は「<値」「<=値」「==値」「>値」「>=値」のいずれかの形式で設定する必要があります。", MsgBoxStyle.Exclamation)
						RestoreTraceBackup()
						Exit Function
					End If
				Next
			Else
				' Simple mode matches one exact colour. 7 means all three channels must equal it.
				' -7 means any channel that differs passes, i.e. any pixel not of that colour.
				If .optThisColor.Checked Then
					th(0) = "==" & .ColButton1.Red
					th(1) = "==" & .ColButton1.Green
					th(2) = "==" & .ColButton1.Blue
					nColElem = 7
				Else
					th(0) = "<>" & .ColButton1.Red
					th(1) = "<>" & .ColButton1.Green
					th(2) = "<>" & .ColButton1.Blue
					nColElem = -7
				End If
			End If
			bCenter = .chkChooseCenter.Checked
		End With
		Application.DoEvents()
		If nPts <= 1 Then
			GMsgBox("折れ線の頂点の数は2点以上でなければなりません。", MsgBoxStyle.Exclamation)
			RestoreTraceBackup()
			Exit Function
		End If
		' The corners are sorted so that TraceX1 ≤ TraceX2 and TraceY1 ≤ TraceY2, which the For
		' steps and the While bounds rely on.
		If tx1 <= tx2 Then
			TraceX1 = tx1 : TraceX2 = tx2
		Else
			TraceX1 = tx2 : TraceX2 = tx1
		End If
		If ty1 <= ty2 Then
			TraceY1 = ty1 : TraceY2 = ty2
		Else
			TraceY1 = ty2 : TraceY2 = ty1
		End If
		
		MfExtract0 = Nothing
		SetMfActive(MfExtract0)
		nGridShow0 = nGridShow
		nGridShow = 0
		bGridShow0 = pubGuideShow
		pubGuideShow = False
		ClearSelection()
		Redraw(False)
		Application.DoEvents()
		
		' From here any error, such as GetPixel outside the bitmap, jumps to the cleanup that
		' restores page, grid, guides and cursor and reports failure.
		On Error GoTo TraceDataEnd
		
		UseWaitCursor = True
		
		' fInt is one bitmap pixel in document units (ZoomCanvas 4 gives 0.25), so each inner scan
		' step moves one pixel.
		fInt = 1 / ZoomCanvas '座標計算のための倍率
		
		mmLine = New MfMake
		
		CopyStyle(mmLine, MfTemplate)
		pFrm = CType(picCanvas.Image, Bitmap)
		With mmLine
			.FigType = FigTypeConstants.FIG_LINE
			Select Case nDir
				Case 0
					' The sample positions are spread evenly and include both ends. For example,
					' TraceX1 0, TraceX2 100 and nPts 5 give a step of 25, so x is 0, 25, 50, 75,
					' 100.
					For dx1 = TraceX1 To TraceX2 Step (TraceX2 - TraceX1) / (nPts - 1)
						dy1 = TraceY1
						bFound = False
						' First the scan skips any run of matching pixels that touches the
						' starting edge. The next loop then finds the first matching pixel after
						' it, so a line already at the edge is not taken.
						While dy1 < TraceY2
							dy1 = dy1 + fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound = True
								Exit While
							End If
						End While
						If bFound Then
							bFound = False
							While dy1 < TraceY2
								dy1 = dy1 + fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound = True
									Exit While
								End If
							End While
						End If
						If bFound Then
							' With the centre option, the scan continues to the first non-matching
							' pixel, and the midpoint of the run is used. For example, a run from
							' 10.0 to 12.0 gives 11.0.
							If bCenter Then
								dy2 = dy1
								While dy1 < TraceY2
									dy1 = dy1 + fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										'range found to shift coord to its center
										Exit While
									End If
								End While
								dy1 = (dy2 + dy1) / 2
							End If
							' Each accepted point is painted red on the canvas bitmap as progress.
							' The picture box is refreshed every 100 points.
							pFrm.SetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1), Color.Red)
							.AddData(CSng(dx1), CSng(dy1))
							If .DataCount Mod 100 = 0 Then picCanvas.Refresh()
						End If
					Next
				Case 1
					For dx1 = TraceX1 To TraceX2 Step (TraceX2 - TraceX1) / (nPts - 1)
						dy1 = TraceY2
						bFound = False
						While dy1 > TraceY1
							dy1 = dy1 - fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound = True
								Exit While
							End If
						End While
						If bFound Then
							bFound = False
							While dy1 > TraceY1
								dy1 = dy1 - fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound = True
									Exit While
								End If
							End While
						End If
						If bFound Then
							If bCenter Then
								dy2 = dy1
								While dy1 > TraceY1
									dy1 = dy1 - fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										'range found to shift coord to its center
										Exit While
									End If
								End While
								dy1 = (dy1 + dy2) / 2
							End If
							pFrm.SetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1), Color.Red)
							.AddData(CSng(dx1), CSng(dy1))
							If .DataCount Mod 100 = 0 Then picCanvas.Refresh()
						End If
					Next
				Case 2
					For dy1 = TraceY1 To TraceY2 Step (TraceY2 - TraceY1) / (nPts - 1)
						dx1 = TraceX1
						bFound = False
						While dx1 < TraceX2
							dx1 = dx1 + fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound = True
								Exit While
							End If
						End While
						If bFound Then
							bFound = False
							While dx1 < TraceX2
								dx1 = dx1 + fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound = True
									Exit While
								End If
							End While
						End If
						If bFound Then
							If bCenter Then
								dx2 = dx1
								While dx1 < TraceX2
									dx1 = dx1 + fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										'range found to shift coord to its center
										Exit While
									End If
								End While
								dx1 = (dx1 + dx2) / 2
							End If
							pFrm.SetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1), Color.Red)
							.AddData(CSng(dx1), CSng(dy1))
							If .DataCount Mod 100 = 0 Then picCanvas.Refresh()
						End If
					Next
				Case 3
					For dy1 = TraceY1 To TraceY2 Step (TraceY2 - TraceY1) / (nPts - 1)
						dx1 = TraceX2
						bFound = False
						While dx1 > TraceX1
							dx1 = dx1 - fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound = True
								Exit While
							End If
						End While
						If bFound Then
							bFound = False
							While dx1 > TraceX1
								dx1 = dx1 - fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound = True
									Exit While
								End If
							End While
						End If
						If bFound Then
							If bCenter Then
								dx2 = dx1
								While dx1 > TraceX1
									dx1 = dx1 - fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										'range found to shift coord to its center
										Exit While
									End If
								End While
								dx1 = (dx1 + dx2) / 2
							End If
							pFrm.SetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1), Color.Red)
							.AddData(CSng(dx1), CSng(dy1))
							If .DataCount Mod 100 = 0 Then picCanvas.Refresh()
						End If
					Next
				Case 4
					For dx1 = TraceX1 To TraceX2 Step (TraceX2 - TraceX1) / (nPts - 1)
						dy2 = (TraceY1 + TraceY2) / 2
						bFound = False
						' The scan runs upward from the vertical middle. It skips a matching run
						' at the middle, enters the next run, and walks to its far end. The later
						' step back by fInt leaves dy2 on the run's last matching pixel.
						While dy2 > TraceY1
							dy2 = dy2 - fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy2))), nColElem, th(0), th(1), th(2)) Then
								bFound = True
								Exit While
							End If
						End While
						If bFound Then
							bFound = False
							While dy2 > TraceY1
								dy2 = dy2 - fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy2))), nColElem, th(0), th(1), th(2)) Then
									bFound = True
									Exit While
								End If
							End While
							If bFound Then
								While dy2 > TraceY1
									dy2 = dy2 - fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy2))), nColElem, th(0), th(1), th(2)) Then
										dy2 = dy2 + fInt
										bFound = True
										Exit While
									End If
								End While
							End If
						End If
						' The same three-stage scan runs downward from the middle into dy1.
						dy1 = (TraceY1 + TraceY2) / 2
						bFound2 = False
						While dy1 < TraceY2
							dy1 = dy1 + fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound2 = True
								Exit While
							End If
						End While
						If bFound2 Then
							bFound2 = False
							While dy1 < TraceY2
								dy1 = dy1 + fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound2 = True
									Exit While
								End If
							End While
							If bFound2 Then
								While dy1 < TraceY2
									dy1 = dy1 + fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										dy1 = dy1 - fInt
										bFound2 = True
										Exit While
									End If
								End While
							End If
						End If
						' When runs are found on both sides, the one whose far edge is nearer the
						' middle of the range wins. If only the upward run is found, it is used.
						If bFound And bFound2 Then
							If Math.Abs(dy2 - (TraceY1 + TraceY2) / 2) > Math.Abs(dy1 - (TraceY1 + TraceY2) / 2) Then dy1 = dy2
						Else
							If Not bFound2 Then
								If bFound Then
									bFound2 = True
									dy1 = dy2
								End If
							End If
						End If
						If bFound2 Then
							pFrm.SetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1), Color.Red)
							.AddData(CSng(dx1), CSng(dy1))
							If .DataCount Mod 100 = 0 Then picCanvas.Refresh()
						End If
					Next
				' This is the row-wise form of case 4. It scans left into dx2 and right into dx1
				' from the horizontal middle.
				Case 5
					For dy1 = TraceY1 To TraceY2 Step (TraceY2 - TraceY1) / (nPts - 1)
						dx2 = (TraceX1 + TraceX2) / 2
						bFound = False
						While dx2 > TraceX1
							dx2 = dx2 - fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx2), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound = True
								Exit While
							End If
						End While
						If bFound Then
							bFound = False
							While dx2 > TraceX1
								dx2 = dx2 - fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx2), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound = True
									Exit While
								End If
							End While
							If bFound Then
								While dx2 > TraceX1
									dx2 = dx2 - fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx2), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										dx2 = dx2 + fInt
										bFound = True
										Exit While
									End If
								End While
							End If
						End If
						dx1 = (TraceX1 + TraceX2) / 2
						bFound2 = False
						While dx1 < TraceX2
							dx1 = dx1 + fInt
							If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
								bFound2 = True
								Exit While
							End If
						End While
						If bFound2 Then
							bFound2 = False
							While dx1 < TraceX2
								dx1 = dx1 + fInt
								If CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
									bFound2 = True
									Exit While
								End If
							End While
							If bFound2 Then
								While dx1 < TraceX2
									dx1 = dx1 + fInt
									If Not CheckColor(ColorTranslator.ToOle(pFrm.GetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1))), nColElem, th(0), th(1), th(2)) Then
										dx1 = dx1 - fInt
										bFound2 = True
										Exit While
									End If
								End While
							End If
						End If
						If bFound And bFound2 Then
							If Math.Abs(dx2 - (TraceX1 + TraceX2) / 2) > Math.Abs(dx1 - (TraceX1 + TraceX2) / 2) Then dx1 = dx2
						Else
							If Not bFound2 Then
								If bFound Then
									bFound2 = True
									dx1 = dx2
								End If
							End If
						End If
						If bFound2 Then
							pFrm.SetPixel(CInt2(ZoomCanvas * dx1), CInt2(ZoomCanvas * dy1), Color.Red)
							.AddData(CSng(dx1), CSng(dy1))
							If .DataCount Mod 100 = 0 Then picCanvas.Refresh()
						End If
					Next
			End Select
			
			If Not pubTraceBackup Is Nothing Then
				MfCollection(MfPage) = pubTraceBackup
				MfActive = pubTraceActive
				pubTraceBackup = Nothing
				pubTraceActive = Nothing
			End If
			
			If .DataCount > 1 Then
				.CalcPoints(False)
				SetUndo()
				ClearSelection()
				AddMfItem(mmLine)
				SetMfActive(mmLine)
				Call MakeGroup()
				TraceData = True
			Else
				' When nothing usable was traced, the object saved in mmExtract when range
				' selection started is made active again.
				SetMfActive(mmExtract)
			End If
		End With
		mmExtract = Nothing
' Both normal completion and any runtime error arrive here. RestoreTraceBackup does nothing if the
' page was already put back above.
TraceDataEnd: 
		RestoreTraceBackup()
		nGridShow = nGridShow0
		pubGuideShow = bGridShow0
		Redraw(False)
		UseWaitCursor = False
		If Not TraceData Then GMsgBox("折れ線はトレースできませんでした。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
	End Function
	
	''' <summary>
	''' Puts back the page copy taken when tracing with only the selected objects shown. Clearing
	''' both fields makes later calls do nothing.
	''' </summary>
	Private Sub RestoreTraceBackup()
		If pubTraceBackup Is Nothing Then Exit Sub
		MfCollection(MfPage) = pubTraceBackup
		MfActive = pubTraceActive
		pubTraceBackup = Nothing
		pubTraceActive = Nothing
		Redraw(False)
	End Sub
	
	'条件チェック
	'  nColElem : 色要素  赤=1, 緑=2, 青=4, 赤緑=3, 赤青=5, 緑青=6, 全色=7  の「和」を負にしたもので選択閾値の反転を示す
	Private Function CheckColor(ByVal pCol As Integer, ByVal nColElem As Integer, ByVal th1 As String, ByVal th2 As String, ByVal th3 As String) As Boolean
		' Static buffers are reused across the many per-pixel calls, and each call overwrites them
		' before use.
		Static bytCol(3) As Byte
		Static r, g, b As Short
		
		' ToOle gives 0x00BBGGRR, so on little-endian Windows bytes 0, 1 and 2 are red, green and
		' blue. For example, &H336699 gives r 153, g 102, b 51.
		RtlBytesFromInt(bytCol(0), pCol, 4)
		RtlShortFromByte(r, bytCol(0), 1)
		RtlShortFromByte(g, bytCol(1), 1)
		RtlShortFromByte(b, bytCol(2), 1)
		Select Case nColElem
			Case -1, 1 'COL_R
				CheckColor = Not (Eval(r & th1).Real = 0)
			Case -2, 2 'COL_G
				CheckColor = Not (Eval(g & th2).Real = 0)
			Case -4, 4 'COL_B
				CheckColor = Not (Eval(b & th3).Real = 0)
			Case 3 'COL_R And COL_G
				CheckColor = Not (Eval(r & th1).Real = 0) And Not (Eval(g & th2).Real = 0)
			Case 5 'COL_R And COL_B
				CheckColor = Not (Eval(r & th1).Real = 0) And Not (Eval(b & th3).Real = 0)
			Case 6 'COL_G And COL_B
				CheckColor = Not (Eval(g & th2).Real = 0) And Not (Eval(b & th3).Real = 0)
			Case 7 'COL_R And COL_G And COL_B
				CheckColor = Not (Eval(r & th1).Real = 0) And Not (Eval(g & th2).Real = 0) And Not (Eval(b & th3).Real = 0)
			Case -3  'Not (COL_R And COL_G)
				CheckColor = Not (Eval(r & th1).Real = 0) Or Not (Eval(g & th2).Real = 0)
			Case -5  'Not (COL_R And COL_B)
				CheckColor = Not (Eval(r & th1).Real = 0) Or Not (Eval(b & th3).Real = 0)
			Case -6 'Not (COL_G And COL_B)
				CheckColor = Not (Eval(g & th2).Real = 0) Or Not (Eval(b & th3).Real = 0)
			Case -7 'Not (COL_R And COL_G And COL_B)
				CheckColor = Not (Eval(r & th1).Real = 0) Or Not (Eval(g & th2).Real = 0) Or Not (Eval(b & th3).Real = 0)
			Case Else
				CheckColor = False
		End Select
	End Function
	
	'時系列を取り込む
	Private Sub DoMenuGetTimeSeries()
		' Static, so the chosen mode and the only-selected check box are remembered between uses
		' of the command.
		Static nLastChoice As Integer, nOnlySelected As Integer
		Dim ret As Integer
		Dim sMsg, sTrace1, sTrace2 As String
		Dim mmo As MfMake
		
		sMsg = "このコマンドはキャンバス上の画像をトレースして直線オブジェクトを作成します。"
		sTrace1 = "トレースする範囲を指定(&T)"
		sTrace2 = "トレースする直線上の1点を指定(&P)"
		
		If AnySelection() Then
			ret = ChooseBoxExCheck2(nLastChoice, "", sMsg, "選択されたオブジェクトだけを表示してトレース", nOnlySelected, sTrace1, sTrace2, "キャンセル#")
			' Any result other than 0 (trace a range) or 1 (trace from a point) cancels.
			If ret < 0 OrElse ret > 1 Then Exit Sub
			If nOnlySelected Then
				' The page is backed up together with its active object before unselected
				' top-level objects are removed. The later trace or RestoreTraceBackup puts it
				' back.
				pubTraceBackup = CopyMfCollection(MfCollection(MfPage), pubTraceActive)
				For Each mmo In MfCollection(MfPage)
					If mmo.NoParent Then
						If Not mmo.Selected Then RemoveMfItem(mmo, True)
					End If
				Next
				Redraw(False)
			End If
		Else
			ret = ChooseBoxEx2(nLastChoice, "", sMsg, sTrace1, sTrace2, "キャンセル#")
			If ret < 0 OrElse ret > 1 Then Exit Sub
		End If
		' Range mode switches to a range-input figure type tagged for trace data and starts range
		' input. The current active object is kept in mmExtract.
		If ret = 0 Then
			CurrentFigType = FigTypeConstants.FIG_FUNDAMENTAL
			FundExtra = FundExtraConstants.FUND_EX_TRACEDATA
			mmExtract = MfActive
			StartSetRange()
			Exit Sub
		End If
		' Point mode only arms the pointer tool. The trace runs later, when a point is picked on
		' the canvas.
		bGetColor = True
		bTracePoint = True  'トレースは点を選択したとき行われる
		FigTypeTask(FigTypeConstants.FIG_POINTER)
	End Sub
	
	Private Sub MenuTraceCanvas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuTraceCanvas.Click
		StartMenuF2(sender, "キャンバスのトレース")
		' Exceptions are swallowed so that EndMenu always runs after StartMenuF2.
		Try
			DoMenuGetTimeSeries()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	
	#End Region
	
	Private Sub MenuConnectLines_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuConnectLines.Click
		StartMenuF2(sender, "直線オブジェクトの作成")
		Try
			DoMenuConnectLine()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	
	Private Sub btnToolEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnToolEdit.Click
		' Acts only when an object is active. It enables the convert menu item and then clicks it
		' in code.
		If Not MfActive Is Nothing Then
			MenuConvert.Enabled = True
			MenuConvert.PerformClick()
		End If
	End Sub
End Class
