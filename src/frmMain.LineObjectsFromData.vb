' Turns a table of loaded numbers into line objects on the canvas, with optional error bars, all
' inside one new group. Row 0 of ptsTemp holds X values; rows 1..N hold Y series or error columns;
' pteTemp marks which cells are valid. The data is reshaped and optionally transformed, one line
' per series or per point chunk is built, and the group is stretched from data units into the
' caller's rectangle. Offsets, marker sizes and an off-canvas check are then applied. Several
' checkbox and textbox settings on frmFile, frmErrorBar, frmSeries and frmLine are read along the
' way.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Builds the objects from the module-level ptsTemp/pteTemp arrays, which must already be
	''' filled; X1..Y2 is the target canvas rectangle. With bSkipUndo set, no undo point is taken,
	''' so the caller owns undo. jBaseStyle shifts which of the 10 series style slots the first line
	''' uses. Each Err.Raise and each runtime error jumps to ErrHandler. The early Exit Sub paths
	''' skip it, so they reset the cursor themselves or leave it unchanged.
	''' </summary>
	Private Sub AddLineObjects(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, Optional ByVal bSkipUndo As Boolean = False, Optional ByVal jBaseStyle As Integer = 0)
		On Error GoTo ErrHandler
		Dim j, N, Narr, M, mmax As Integer
		Dim i, k As Integer
		Dim ColorNow As Integer
		Dim DblNow As Single
		Dim iErrX, iErrY, iXYOrder As Integer
		Dim bErrAft As Boolean
		Dim ierrNeg, iErrMeanX, iErrMeanY, iMeanGroup As Integer
		Dim bErrFlag() As Boolean
		Dim bErrYFlag() As Boolean
		Dim bErrXFlag() As Boolean
		Dim XLimStr, YLimStr As String
		Dim X1Eval, X2Eval As Single
		Dim Y1Eval, Y2Eval As Single
		Dim j1, j2 As Integer
		Dim iToggle As Integer
		Dim bNonZero As Boolean
		Dim iofs As Integer
		Dim nPointsPerItem As Integer
		Dim ptsNew(,) As Single
		Dim pteNew(,) As Short
        Dim xp1 As Single
        Dim xq1, yq1 As Single
        Dim mpt As MfMake
        Dim lstToggle As New System.Collections.Generic.List(Of Integer)
		
		' N is the last row index, so there are N columns after X. Narr is the last point index,
		' so there are Narr+1 points per column.
		N = UBound(ptsTemp, 1)
		Narr = UBound(ptsTemp, 2)
		
		' Asks for confirmation once at least 100 columns are about to become separate line
		' objects.
		If N >= 100 Then
			If GMsgBox("<Red>" & N & "個</Col>の直線オブジェクトを追加しようとしています。<BR>" & "続行しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
				Exit Sub
			End If
		End If
		
        If Narr >= 100000 Then
            If Not bNoConfManyPoints Then
                frmMsgBox.SetHtmlHelp("minmaxdraw")
                frmMsgBox.SetFeedback()
                If GMsgBox("<Red>" & Narr & "個</Col>の頂点を持つ直線オブジェクトを追加しようとしています。<BR>続行しますか。<BR 2>描画が遅いときは直線オブジェクトの描画後に<blue>[編集]→[選択オブジェクトをビットマップに変換]</col>を行うと、ビットマップとして表示できます。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' After the user ticks the dialog's check box, bNoConfManyPoints stays set and this prompt is
                ' skipped on later calls.
                bNoConfManyPoints = frmMsgBox.Checked
            End If
        End If

        ' With a single Y column and series settings off, the template line style is checked
        ' first.
        If N = 1 Then
            If Not frmFile.chkUseSettings.Checked Then
                CheckTemplateLineStyle()
            End If
        End If

		Me.Cursor = Cursors.WaitCursor
		
		' The undo point is taken before anything is added, so one undo removes the whole batch.
		If Not bSkipUndo Then SetUndo()
		
		' mmg0 is the outer group. Every error-bar subgroup and every data line becomes its child.
		' It is only added to the document at the end, and only if it has children.
		Dim mmg0 As New MfMake
		mmg0.FigType = FigTypeConstants.FIG_GROUP
		Call CopyStyle(mmg0, MfTemplate)
		
		' Error-bar settings are read only when error bars are enabled. Otherwise iErrX and iErrY
		' stay 0 and every column is treated as data.
		If frmFile.chkErrBars.Checked Then
			With frmErrorBar
				iErrX = .nErrBarX
				iErrY = .nErrBarY
				bErrAft = .chkErrAft.Checked
				iXYOrder = .nXYOrder
			End With
		End If
		' The flags give each row a role. bErrFlag marks rows transformed by the X expression (row
		' 0 and X-error rows). bErrYFlag marks rows transformed by the Y expression (data and
		' Y-error rows). bErrXFlag marks data rows, whose values set the automatic Y range.
		ReDim bErrFlag(N)
		ReDim bErrYFlag(N)
		ReDim bErrXFlag(N)
		bErrFlag(0) = True
		' When errors come after the data, the columns form blocks of G = Int(N/3) (or N/2) rows.
		' With iXYOrder 0 and N=6, G=2: rows 1–2 are data, rows 3–4 are Y errors and rows 5–6 are
		' X errors. Order 1 swaps the two error blocks. Any other order puts X errors first, then
		' data, then Y errors.
		If bErrAft Then
			If iErrY > 0 And iErrX > 0 Then
				iMeanGroup = CInt2(VB.Int(N / 3))
				If iXYOrder = 0 Then
					iErrMeanX = 0
					iErrMeanY = iMeanGroup
					ierrNeg = 2 * iMeanGroup
				ElseIf iXYOrder = 1 Then 
					iErrMeanX = 0
					ierrNeg = iMeanGroup
					iErrMeanY = 2 * iMeanGroup
				Else
					ierrNeg = 0
					iErrMeanX = iMeanGroup
					iErrMeanY = 2 * iMeanGroup
				End If
				For k = 1 To iMeanGroup
					If k + iErrMeanX <= N Then
						bErrXFlag(k + iErrMeanX) = True
						bErrYFlag(k + iErrMeanX) = True
					End If
					If k + iErrMeanY <= N Then
						bErrYFlag(k + iErrMeanY) = True
					End If
					If k + ierrNeg <= N Then
						bErrFlag(k + ierrNeg) = True
					End If
				Next k
			ElseIf iErrX > 0 Then 
				iMeanGroup = CInt2(VB.Int(N / 2))
				ierrNeg = iMeanGroup
				For k = 1 To iMeanGroup
					bErrXFlag(k) = True
					bErrYFlag(k) = True
					If k + ierrNeg <= N Then bErrFlag(k + ierrNeg) = True
				Next k
			ElseIf iErrY > 0 Then 
				iMeanGroup = CInt2(VB.Int(N / 2))
				iErrMeanY = iMeanGroup
				For k = 1 To iMeanGroup
					bErrXFlag(k) = True
					bErrYFlag(k) = True
					If k + iErrMeanY <= N Then bErrYFlag(k + iErrMeanY) = True
				Next k
			Else
				iMeanGroup = N
				For k = 1 To iMeanGroup
					bErrXFlag(k) = True
					bErrYFlag(k) = True
				Next k
			End If
		Else
			' In the interleaved layout, each data column is followed by its error columns. With
			' both errors and iXYOrder 0, each triple k, k+1, k+2 is data, Y error, X error. The
			' offsets iErrMeanX, iErrMeanY and ierrNeg are relative to the triple start and are
			' reused by the drawing loop.
			If iErrY > 0 And iErrX > 0 Then
				If iXYOrder = 0 Then
					iErrMeanX = 0
					iErrMeanY = 1
					ierrNeg = 2
				ElseIf iXYOrder = 1 Then 
					iErrMeanX = 0
					ierrNeg = 1
					iErrMeanY = 2
				Else
					ierrNeg = 0
					iErrMeanX = 1
					iErrMeanY = 2
				End If
				For k = 1 To N Step 3
					If k + iErrMeanX <= N Then
						bErrXFlag(k + iErrMeanX) = True
						bErrYFlag(k + iErrMeanX) = True
					End If
					If k + iErrMeanY <= N Then bErrYFlag(k + iErrMeanY) = True
					If k + ierrNeg <= N Then bErrFlag(k + ierrNeg) = True
				Next k
			ElseIf iErrX > 0 Then 
				ierrNeg = 1
				For k = 1 To N Step 2
					bErrXFlag(k) = True
					bErrYFlag(k) = True
					If k + ierrNeg <= N Then bErrFlag(k + ierrNeg) = True
				Next k
			ElseIf iErrY > 0 Then 
				iErrMeanY = 1
				For k = 1 To N Step 2
					bErrXFlag(k) = True
					bErrYFlag(k) = True
					If k + iErrMeanY <= N Then bErrYFlag(k + iErrMeanY) = True
				Next k
			Else
				For k = 1 To N
					bErrXFlag(k) = True
					bErrYFlag(k) = True
				Next k
			End If
		End If
		
		' The range starts inverted (min huge, max tiny), so the first valid value replaces both
		' ends.
		X1Eval = 1.0E+33
		X2Eval = -1.0E+33
		Y1Eval = 1.0E+33
		Y2Eval = -1.0E+33
		With frmFile
			' The combo text なし means no transform. Otherwise the text is an expression that is
			' evaluated with x or y bound to each value.
			If Trim(.cmbXModify.Text) <> "なし" Then
				XLimStr = Trim(.cmbXModify.Text)
			End If
			If Trim(.cmbYModify.Text) <> "なし" Then
				YLimStr = Trim(.cmbYModify.Text)
			End If
			' Every valid cell in a flagged row is replaced in place by the expression result, for
			' error columns as well as data columns. Any evaluation error aborts the whole call
			' through ErrHandler.
			For j = 0 To N
				If bErrFlag(j) And Len(XLimStr) > 0 Then
					For i = 0 To Narr
						If pteTemp(j, i) > 0 Then
							NumSet("x", ptsTemp(j, i))
							ptsTemp(j, i) = Eval(XLimStr).Real
							If EvalError() > 0 Then
								Err.Raise(1)
							End If
						End If
					Next 
				ElseIf bErrYFlag(j) And Len(YLimStr) > 0 Then 
					For i = 0 To Narr
						If pteTemp(j, i) > 0 Then
							NumSet("y", ptsTemp(j, i))
							ptsTemp(j, i) = Eval(YLimStr).Real
							If EvalError() > 0 Then
								Err.Raise(1)
							End If
						End If
					Next 
				End If
			Next 
			' User axis limits are taken from the text boxes. When the apply option is on, they
			' are run through the same transform by evaluating, for example, x=10:log(x) as one
			' expression.
			If .chkUserAxis.Checked Then
				If .chkApplyMinMaxX.Checked And Len(XLimStr) > 0 Then
					X1Eval = Eval("x=" & .txtLimX1.Text & ":" & XLimStr).Real
					If EvalError() > 0 Then
						Err.Raise(1)
					End If
					X2Eval = Eval("x=" & .txtLimX2.Text & ":" & XLimStr).Real
					If EvalError() > 0 Then
						Err.Raise(1)
					End If
				Else
					X1Eval = Eval(.txtLimX1.Text).Real
					X2Eval = Eval(.txtLimX2.Text).Real
				End If
				If .chkApplyMinMaxY.Checked And Len(YLimStr) > 0 Then
					Y1Eval = Eval("y=" & .txtLimY1.Text & ":" & YLimStr).Real
					If EvalError() > 0 Then
						Err.Raise(1)
					End If
					Y2Eval = Eval("y=" & .txtLimY2.Text & ":" & YLimStr).Real
					If EvalError() > 0 Then
						Err.Raise(1)
					End If
				Else
					Y1Eval = Eval(.txtLimY1.Text).Real
					Y2Eval = Eval(.txtLimY2.Text).Real
				End If
			Else
				' Without user limits, the range is the min/max of valid transformed values. X
				' comes from row 0 only and Y comes from data rows only, so error-bar tips can
				' extend beyond the stretched range.
				For i = 0 To Narr
					If pteTemp(0, i) > 0 Then
						If ptsTemp(0, i) < X1Eval Then
							X1Eval = ptsTemp(0, i)
						End If
						If ptsTemp(0, i) > X2Eval Then
							X2Eval = ptsTemp(0, i)
						End If
					End If
				Next 
				For j = 1 To N
					If bErrXFlag(j) Then
						For i = 0 To Narr
							If pteTemp(j, i) > 0 Then
								If ptsTemp(j, i) < Y1Eval Then
									Y1Eval = ptsTemp(j, i)
								End If
								If ptsTemp(j, i) > Y2Eval Then
									Y2Eval = ptsTemp(j, i)
								End If
							End If
						Next 
					End If
				Next 
			End If
		End With
		
		If frmFile.chkUseSettings.Checked Then
			frmSeries.LoadRegistry()
		End If
		
		' Optional splitting into several line objects of at most nPointsPerItem points each. j1
		' and j2 below walk these chunks.
		If frmFile.chkCount.Checked Then
			M = CInt2(Val(frmFile.txtCount.Text))
			If M > 0 Then
				If frmFile.chkSkip.Checked Then
					' With skipping, the points are dealt round-robin into M lines. nPointsPerItem
					' is Int((Narr+M)/M), the ceiling of (Narr+1)/M. For example, Narr=9 and M=3
					' give 4 points per line and 12 slots.
					nPointsPerItem = CInt2(VB.Int((Narr + M) / M))
					ReDim ptsNew(N, M * nPointsPerItem - 1)
					ReDim pteNew(N, M * nPointsPerItem - 1)
					
					For i = 0 To M * nPointsPerItem - 1
						' New slot i takes original point Int(i/4)+(i Mod 4)*3 in the example
						' above. Slots 0–3 take points 0,3,6,9 and slots 4–7 take 1,4,7,10. Point
						' 10 is past Narr, so that slot keeps pte 0 and is skipped as invalid.
						k = CInt2(VB.Int(i / nPointsPerItem) + (i Mod nPointsPerItem) * M)
						If k <= Narr Then
							For j = 0 To N
								ptsNew(j, i) = ptsTemp(j, k)
								pteNew(j, i) = pteTemp(j, k)
							Next 
						End If
					Next 
					' After the reshuffle, Narr is the padded length, so chunks of nPointsPerItem
					' line up exactly with the M lines.
					Narr = M * nPointsPerItem - 1
					ptsTemp = ptsNew
					pteTemp = pteNew
				Else
					nPointsPerItem = M
				End If
				' Narr/nPointsPerItem estimates how many lines each column will produce. More than
				' 50 asks the user, and declining restores the cursor before leaving.
				If Narr / nPointsPerItem > 50 Then
					If GMsgBox("[指定したデータ点で区切る]がチェックされているので、" & VB.Int(Narr / nPointsPerItem) & "個の直線オブジェクトが追加されます。" & "続行しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) <> MsgBoxResult.Yes Then
						Me.Cursor = Cursors.Default
						Exit Sub
					End If
				End If
			End If
		End If
		
		' j is the first row of the current column group, and j1..j2 is the current point chunk.
		' Each pass draws one chunk of one group. iofs counts passes, so every chunk and every
		' column moves to the next style slot.
		j = 1
		iofs = 0
		Do 
			iToggle = (jBaseStyle + iofs) Mod 10
			If nPointsPerItem > 0 Then
				j2 = j1 + nPointsPerItem - 1
				If j2 > Narr Then j2 = Narr
			Else
				j2 = Narr
			End If
			' When the series uses markers, or its colour is -1, the error bars take the marker
			' colour and width; otherwise they take the series line colour and width.
			If frmFile.chkUseSettings.Checked Then
				With frmSeries
					If .SeriesMarker(iToggle) > 0 Or .SeriesColor(iToggle) = -1 Then
						ColorNow = ColorColor(.SeriesMarkerColor(iToggle))
						DblNow = Eval(.SeriesMarkerWidth(iToggle)).Real
					Else
						ColorNow = .SeriesColor(iToggle)
						DblNow = Eval(.SeriesWidth(iToggle)).Real
					End If
				End With
			Else
				ColorNow = MfTemplate.LineColor
				DblNow = MfTemplate.LineWidth
			End If
			' Y-only error bars. The data row is j and the error row is j+iErrMeanY. The condition
			' also requires that error row to exist within N.
			If iErrX = 0 And iErrY > 0 And j + iErrMeanY <= N Then
				Dim mmg1 As New MfMake
				mmg1.FigType = FigTypeConstants.FIG_GROUP
				Call CopyStyle(mmg1, MfTemplate)
				For i = j1 To j2
					' The product of the three validity flags is positive only when X, value and
					' error are all marked valid, so a missing error just drops that bar.
					If pteTemp(0, i) * pteTemp(j, i) * pteTemp(j + iErrMeanY, i) > 0 Then
						Dim mm2 As New MfMake
						Call CopyStyle(mm2, MfTemplate)
						With mm2
							.FigType = FigTypeConstants.FIG_LINE
							.GeometricPen = GeometricPenConstants.GPEN_RECT
							.LineColor = ColorNow
							.LineWidth = DblNow
							.LineStyle = LineStyleConstants.Solid
							.PointStr = frmLine.txtPoints.Text
							.DistanceStr = frmLine.txtDistance.Text
							.PointMode = InterpolateConstants.INTP_BYPOINTS
							' Modes 1 and 2 draw from the value up or down by the error, with a
							' cap at the end. Mode 3 spans value−error to value+error with caps at
							' both ends.
							Select Case iErrY
								Case 1
									'上
									.AddData(ptsTemp(0, i), ptsTemp(j, i))
									.AddData(ptsTemp(0, i), ptsTemp(j, i) + ptsTemp(j + iErrMeanY, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 2
									'下
									.AddData(ptsTemp(0, i), ptsTemp(j, i))
									.AddData(ptsTemp(0, i), ptsTemp(j, i) - ptsTemp(j + iErrMeanY, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 3
									.AddData(ptsTemp(0, i), ptsTemp(j, i) - ptsTemp(j + iErrMeanY, i))
									.AddData(ptsTemp(0, i), ptsTemp(j, i) + ptsTemp(j + iErrMeanY, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
							End Select
							.CalcPoints(False)
							.ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
							.IsLineMarker = True
						End With
						
						' Each bar is registered with the document and also placed in subgroup
						' mmg1, so the bars of one column move as a unit inside mmg0.
						AddMfItem(mm2)
						
						mmg1.Children.Add(mm2, Nothing, Nothing, Nothing)
					End If
				Next 
				mmg1.GroupComplete(0, 0, 0, 0)
				AddMfItem(mmg1)
				mmg0.Children.Add(mmg1, Nothing, Nothing, Nothing)
			ElseIf iErrX > 0 And iErrY = 0 And j + ierrNeg <= N Then 
				Dim mmg1 As New MfMake
				mmg1.FigType = FigTypeConstants.FIG_GROUP
				Call CopyStyle(mmg1, MfTemplate)
				For i = j1 To j2
					If pteTemp(0, i) * pteTemp(j, i) * pteTemp(j + ierrNeg, i) > 0 Then
						Dim mm2 As New MfMake
						Call CopyStyle(mm2, MfTemplate)
						With mm2
							.FigType = FigTypeConstants.FIG_LINE
							.GeometricPen = GeometricPenConstants.GPEN_RECT
							.LineColor = ColorNow
							.LineWidth = DblNow
							.LineStyle = LineStyleConstants.Solid
							.PointStr = frmLine.txtPoints.Text
							.DistanceStr = frmLine.txtDistance.Text
							.PointMode = InterpolateConstants.INTP_BYPOINTS
							Select Case iErrX
								Case 1
									'右向き
									.AddData(ptsTemp(0, i), ptsTemp(j, i))
									.AddData(ptsTemp(0, i) + ptsTemp(j + ierrNeg, i), ptsTemp(j, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 2
									'左向き
									.AddData(ptsTemp(0, i), ptsTemp(j, i))
									.AddData(ptsTemp(0, i) - ptsTemp(j + ierrNeg, i), ptsTemp(j, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 3
									.AddData(ptsTemp(0, i) - ptsTemp(j + ierrNeg, i), ptsTemp(j, i))
									.AddData(ptsTemp(0, i) + ptsTemp(j + ierrNeg, i), ptsTemp(j, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
							End Select
							.CalcPoints(False)
							.ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
							.IsLineMarker = True
						End With
						
						AddMfItem(mm2)
						
						mmg1.Children.Add(mm2, Nothing, Nothing, Nothing)
					End If
				Next 
				mmg1.GroupComplete(0, 0, 0, 0)
				AddMfItem(mmg1)
				mmg0.Children.Add(mmg1, Nothing, Nothing, Nothing)
			ElseIf iErrX > 0 And iErrY > 0 And j + ierrNeg <= N And j + iErrMeanY <= N Then 
				Dim mmg1 As New MfMake
				mmg1.FigType = FigTypeConstants.FIG_GROUP
				Call CopyStyle(mmg1, MfTemplate)
				For i = j1 To j2
					If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) * pteTemp(j + iErrMeanY, i) > 0 Then
						Dim mm2 As New MfMake
						Call CopyStyle(mm2, MfTemplate)
						With mm2
							.FigType = FigTypeConstants.FIG_LINE
							.GeometricPen = GeometricPenConstants.GPEN_RECT
							.LineColor = ColorNow
							.LineWidth = DblNow
							.LineStyle = LineStyleConstants.Solid
							.PointStr = frmLine.txtPoints.Text
							.DistanceStr = frmLine.txtDistance.Text
							.PointMode = InterpolateConstants.INTP_BYPOINTS
							Select Case iErrY
								Case 1
									'上
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i) + ptsTemp(j + iErrMeanY, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 2
									'下
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i) - ptsTemp(j + iErrMeanY, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 3
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i) - ptsTemp(j + iErrMeanY, i))
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i) + ptsTemp(j + iErrMeanY, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
							End Select
							.CalcPoints(False)
							.ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
							.IsLineMarker = True
						End With
						
						AddMfItem(mm2)
						
						mmg1.Children.Add(mm2, Nothing, Nothing, Nothing)
					End If
					If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) * pteTemp(j + ierrNeg, i) > 0 Then
						Dim mm2 As New MfMake
						Call CopyStyle(mm2, MfTemplate)
						With mm2
							.FigType = FigTypeConstants.FIG_LINE
							.GeometricPen = GeometricPenConstants.GPEN_RECT
							.LineColor = ColorNow
							.LineWidth = DblNow
							.LineStyle = LineStyleConstants.Solid
							.PointStr = frmLine.txtPoints.Text
							.DistanceStr = frmLine.txtDistance.Text
							.PointMode = InterpolateConstants.INTP_BYPOINTS
							Select Case iErrX
								Case 1
									'右向き
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
									.AddData(ptsTemp(0, i) + ptsTemp(j + ierrNeg, i), ptsTemp(j + iErrMeanX, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 2
									'左向き
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
									.AddData(ptsTemp(0, i) - ptsTemp(j + ierrNeg, i), ptsTemp(j + iErrMeanX, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
								Case 3
									.AddData(ptsTemp(0, i) - ptsTemp(j + ierrNeg, i), ptsTemp(j + iErrMeanX, i))
									.AddData(ptsTemp(0, i) + ptsTemp(j + ierrNeg, i), ptsTemp(j + iErrMeanX, i))
									.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
							End Select
							.CalcPoints(False)
							.ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
							.IsLineMarker = True
						End With
						
						AddMfItem(mm2)
						
						mmg1.Children.Add(mm2, Nothing, Nothing, Nothing)
					End If
				Next 
				mmg1.GroupComplete(0, 0, 0, 0)
				AddMfItem(mmg1)
				mmg0.Children.Add(mmg1, Nothing, Nothing, Nothing)
			End If
			' The data line is created only if the chunk has at least one point whose X and value
			' are both valid, so empty chunks add no object and no style entry.
			bNonZero = False
			For i = j1 To j2
				If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) > 0 Then
					bNonZero = True
					Exit For
				End If
			Next 
			If bNonZero Then
				Dim mm As New MfMake
				Call CopyStyle(mm, MfTemplate)
				With mm
					' A series colour of -1 means the marker colour rules: the line is hidden when
					' a marker is set, else shown solid black. The marker object becomes the
					' line's child with MfParent pointing back.
					If frmFile.chkUseSettings.Checked Then
						Dim imj As Integer = frmSeries.SeriesMarker(iToggle)
						If frmSeries.SeriesColor(iToggle) = -1 Then
							If imj = 0 Then
								.LineStyle = LineStyleConstants.Solid
								'初期値は実線
							Else
								.LineStyle = LineStyleConstants.Invisible
							End If
							'線を表示しない
							.LinePitch = 2
							.LineColor = COLOR_BLACK
							'初期値は黒
						Else
							.LineStyle = frmSeries.SeriesStyle(iToggle)
							.LinePitch = frmSeries.SeriesPitch(iToggle)
							.LineColor = frmSeries.SeriesColor(iToggle)
						End If
						.LineWidth = Eval(frmSeries.SeriesWidth(iToggle)).Real
						If imj > 0 Then
							Dim mMark As MfMake = frmSeries.CreateMarker(iToggle, True)
							AddMfItem(mMark)
							.Children.Add(mMark, Nothing, Nothing, Nothing)
							mMark.MfParent = mm
						End If
					End If
					.FigType = FigTypeConstants.FIG_LINE
					.PointStr = frmLine.txtPoints.Text
					.DistanceStr = frmLine.txtDistance.Text
					.PointMode = InterpolateConstants.INTP_BYPOINTS
					' Scans valid points for two consecutive ones with identical X and Y. mmax
					' becomes -1 on the first such pair; otherwise it ends at 1 (or 0 if none are
					' valid).
					mmax = 0
					For i = j1 To j2
						If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) > 0 Then
							If mmax = 0 Then
								xq1 = ptsTemp(0, i)
								yq1 = ptsTemp(j + iErrMeanX, i)
								mmax = mmax + 1
							Else
								If ptsTemp(0, i) = xq1 And ptsTemp(j + iErrMeanX, i) = yq1 Then
									mmax = -1
									Exit For
								Else
									xq1 = ptsTemp(0, i)
									yq1 = ptsTemp(j + iErrMeanX, i)
								End If
							End If
						End If
					Next 
					' Called with the full chunk length, counting invalid slots as well, before
					' any points are added.
					.KeepNumData((j2 - j1 + 1))
					' On duplicates, Yes uses ForceAddData and No uses AddData. Without
					' duplicates, ForceAddData is always used.
					If mmax < 0 Then
						' Once bNoConfDuplicatePoints is set by the dialog's check box, the question is no longer
						' asked and the answer kept in ansDuplicatePoints is reused.
						If Not bNoConfDuplicatePoints Then
							frmMsgBox.SetFeedback()
							frmMsgBox.SetHtmlHelp("dupdata")
							ansDuplicatePoints = GMsgBox("データ点に重複を許しますか。<BR>データ点に重複を許した場合、バージョン11.1以降でないと正しく表示できない場合があります。", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
							bNoConfDuplicatePoints = frmMsgBox.Checked
						End If
						If ansDuplicatePoints = MsgBoxResult.Yes Then
							For i = j1 To j2
								If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) > 0 Then
									.ForceAddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
								End If
							Next 
						Else
							For i = j1 To j2
								If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) > 0 Then
									.AddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
								End If
							Next 
						End If
					Else
						For i = j1 To j2
							If pteTemp(0, i) * pteTemp(j + iErrMeanX, i) > 0 Then
								.ForceAddData(ptsTemp(0, i), ptsTemp(j + iErrMeanX, i))
							End If
						Next 
					End If
					.CalcPoints(False)
				End With
				
				AddMfItem(mm)
				
				mmg0.Children.Add(mm, Nothing, Nothing, Nothing)
				' lstToggle gets one style slot per data line in creation order. The marker-size
				' pass below relies on this order matching the FIG_LINE children of mmg0.
				lstToggle.Add(iToggle)
			End If
			' Moving past the last chunk resets j1 to 0, and only then does j advance to the next
			' column group. Without chunking, j1 stays 0, so every pass advances j.
			If nPointsPerItem > 0 Then
				j1 = j1 + nPointsPerItem
				If Narr <= j1 Then j1 = 0
			End If
			' The step matches the layout. After-data layout walks j from 1 to G. Interleaved
			' layout jumps by 3 with both errors, by 2 with one error and by 1 with none, stopping
			' past N.
			If j1 = 0 Then
				If bErrAft Then
					j = j + 1
					If j > iMeanGroup Then Exit Do
				Else
					If iErrX > 0 And iErrY > 0 Then
						j = j + 3
					ElseIf iErrX > 0 Or iErrY > 0 Then 
						j = j + 2
					Else
						j = j + 1
					End If
					If j > N Then Exit Do
				End If
			End If
			iofs = iofs + 1
		Loop 
		
		Call ClearSelection()
		
		' A zero-width range is widened by one unit each side. For example, all X equal to 5 gives
		' 4..6, so the stretch has a nonzero span.
		If X1Eval = X2Eval Then
			X1Eval = X1Eval - 1
			X2Eval = X2Eval + 1
		End If
		If Y1Eval = Y2Eval Then
			Y1Eval = Y1Eval - 1
			Y2Eval = Y2Eval + 1
		End If
		mmg0.GroupComplete(X1Eval, Y1Eval, X2Eval, Y2Eval)
		' The target Y bounds are passed as Y2 then Y1, pairing the data minimum with Y2 and the
		' maximum with Y1.
		mmg0.StretchGroup(X1Eval, X2Eval, Y1Eval, Y2Eval, X1, X2, Y2, Y1, True)
        mmg0.Selected = True

        ' Runs after stretching, so each line marker is rebuilt as an xp1-sided square in canvas
        ' units that the stretch did not scale. k indexes lstToggle and counts only FIG_LINE
        ' children; error-bar subgroups are skipped.
        k = 0
        For Each mm As MfMake In mmg0.Children
            If mm.FigType = FigTypeConstants.FIG_LINE Then
                If mm.ChildrenCount > 0 Then
                    ' Children is indexed from 1, so this is the first child. For a data line with
                    ' markers, that is the marker added above.
                    mpt = mm.Children.Item(1)
                    If mpt.IsLineMarker Then
                        xp1 = Eval(frmSeries.SeriesMarkerSize(lstToggle(k))).Real
                        With mpt
                            .ClearData()
                            .AddData(0, 0)
                            .AddData(xp1, 0)
                            .AddData(xp1, xp1)
                            .AddData(0, xp1)
                            .CalcPoints(False)
                        End With
                    End If
                End If
                k += 1
            End If
        Next

        ' Horizontal series offsets, in canvas units after stretching. k counts data lines modulo
        ' 10 and rises after each FIG_LINE. An error-bar subgroup therefore gets the same offset
        ' as the data line that follows it from the same pass. The first pass (k=0) is never
        ' offset.
        k = 0

        With frmSeries
            For Each mm As MfMake In mmg0.Children
                If k > 0 Then
                    If .XOffset(k) <> 0 Then
                        mm.OffsetData(.XOffset(k), 0)
                    End If
                End If
                If mm.FigType = FigTypeConstants.FIG_LINE Then
                    k = (k + 1) Mod 10
                End If
            Next
        End With

        ' Flags the batch if any data line's bounding box lies wholly left, right, above or below
        ' the canvas.
        Dim bExceedX As Boolean
        For Each mm As MfMake In mmg0.Children
            If mm.FigType = FigTypeConstants.FIG_LINE Then
                If mm.MaxX < 0 Then
                    bExceedX = True
                    Exit For
                End If
                If mm.MinX > CanvasWidth Then
                    bExceedX = True
                    Exit For
                End If
                If mm.MaxY < 0 Then
                    bExceedX = True
                    Exit For
                End If
                If mm.MinY > CanvasHeight Then
                    bExceedX = True
                    Exit For
                End If
            End If
        Next
        ' Declining removes the group's children and leaves without adding the group, restoring
        ' the cursor on the way out.
        If bExceedX Then
            If GMsgBox("追加される直線オブジェクトの中に、すべての頂点がキャンバス外になるものがあります。<BR>" _
                    & "これらの直線オブジェクトは移動しない限りキャンバスに表示されず、グループ解除したときにキャンバス外の図形になってしまいます。<BR 2>このまま続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.No Then
                mmg0.DeleteChildren(False)
                UseWaitCursor = False
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

		' The outer group copies its style from its first child before being added and made
		' active.
		If mmg0.ChildrenCount > 0 Then
            mpt = mmg0.Children.Item(1)
            CopyStyle(mmg0, mpt)
			AddMfItem(mmg0)
			SetMfActive(mmg0, False)
		End If
		
' Normal completion also falls through here. Err.Number is 0 then, so only the cleanup below runs.
ErrHandler: 
		If Err.Number <> 0 Then
			If mmg0 IsNot Nothing Then mmg0.DeleteChildren(False)
			GMsgBox("直線オブジェクトの追加中にエラーが発生しました。<BR>" & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "", Nothing, 0)
		End If
		' Reached on both success and error: restores the cursor, marks the document edited and
		' redraws.
		Me.Cursor = Cursors.Default
		bEditFlag = True
		Redraw(False)
	End Sub
End Class
