Option Strict Off
Option Explicit On
Public Class frmFourier

	Public Centered As Boolean

	Private Sub chkShowSum_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowSum.CheckedChanged
		ColButton2.Enabled = chkShowSum.Checked
	End Sub

	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		ShowHelp(0, "fourier", "")
	End Sub

	''' <summary>
	''' Fourier-analyses the selected polyline, shows this dialog and then adds one line per chosen
	''' harmonic, optionally a sum line, and optionally copies gains and phases to the clipboard;
	''' all new figures go through AddMfItem after a SetUndo snapshot.
	''' </summary>
	Sub DoJob()

		Dim MfAct As MfMake
		Dim minX, maxX, minY, maxY, stX, stY, stX2, stY2 As Single
		Dim bGroup As Boolean
		Dim bAxis As Boolean
		Dim SelLine As MfMake

		' Only a plain line, or a group holding exactly one child, is accepted; the bounding box
		' captured here later becomes the frame of the generated groups.
		If MfActive IsNot Nothing Then
			MfAct = MfActive
			minX = MfAct.MinX
			maxX = MfAct.MaxX
			minY = MfAct.MinY
			maxY = MfAct.MaxY
			bGroup = MfAct.IsGroupLine
			If bGroup Then
				If MfAct.ChildrenCount = 1 Then
					SelLine = MfActive
				End If
			Else
				If MfAct.FigType = FigTypeConstants.FIG_LINE Then
					SelLine = MfActive
				End If
			End If
			MfAct = Nothing
		End If

		If SelLine Is Nothing Then
			frmMsgBox.SetHtmlHelp("fourier")
			GMsgBox("折れ線オブジェクトをフーリエ級数展開し、その周波数成分を描きます。<BR>このコマンドは1つの直線オブジェクトまたはグループ化された1つの直線オブジェクトのみに適用できます。", vbInformation, "", Nothing, 0)
			Exit Sub
		End If

		Dim xDat() As Single = Nothing
		Dim yDat() As Single = Nothing
		Dim nPts As Integer
		Dim i As Integer

		If bGroup Then
			' A positive count means the group is a graph, so the data are in axis units and must
			' be mapped back to figure coordinates when drawing.
			nPts = GetLineDataX(SelLine, xDat, False, 1)
			If nPts > 0 Then
				GetLineDataY(SelLine, yDat, False, 1)
				bAxis = True
			Else
				' Children is indexed from 1 here, so this takes the group's only child.
				SelLine = SelLine.Children(1)
			End If
		End If

		If nPts = 0 Then
			With SelLine
				nPts = .DataCount
				ReDim xDat(nPts - 1)
				ReDim yDat(nPts - 1)
				For i = 0 To nPts - 1
					xDat(i) = .DataX(i)
					yDat(i) = .DataY(i)
				Next i
			End With
		End If

		If bAxis Then
			Dim Ax As MfMake
			Ax = FindAxis(SelLine)
			If Ax.LogX Or Ax.LogY Then
				GMsgBox("対数軸上に配置した直線オブジェクトのフーリエ級数展開はできません。", vbExclamation, "", Nothing, 0)
				Exit Sub
			End If
			stX = Eval(Ax.LimX1Str).Real
			stX2 = Eval(Ax.LimX2Str).Real
			stY = Eval(Ax.LimY1Str).Real
			stY2 = Eval(Ax.LimY2Str).Real
			Ax = Nothing
		End If

		Dim yVal(nPts - 1) As Double
		Dim xStart, xEnd As Single
		xStart = xDat(0)
		xEnd = xDat(nPts - 1)

		For i = 0 To nPts - 1
			' Each X must lie within 0.001 of an evenly spaced grid, e.g. 5 points from 0 to 4
			' must be 0, 1, 2, 3, 4; an early Exit For leaves i below nPts.
			If Math.Abs(xStart + i * (xEnd - xStart) / (nPts - 1) - xDat(i)) > 0.001 Then
				Exit For
			End If
		Next i

		If i < nPts Then
			frmMsgBox.SetHtmlHelp("fourier")
			GMsgBox("このコマンドはX座標が等間隔に配置された直線オブジェクトのみに適用できます。", vbExclamation, "", Nothing, 0)
			Exit Sub
		End If

		Call CenterAlign(Me, DLG_VERTPOS.DVP_Center)
		If Me.ShowDialog(frmMain) <> DialogResult.OK Then
			Exit Sub
		End If

		Application.DoEvents()

		Dim bFrequency, bHarmonics, bSum As Boolean
		Dim nHarmonics, nHar As Integer
		Dim harList() As String
		Dim nHarDrawn As Integer

		bFrequency = optFrequency.Checked
		bHarmonics = optHarmonics.Checked
		bSum = chkShowSum.Checked
		Dim c1, c2 As Integer
		c1 = ColButton1.Color
		c2 = ColButton2.Color

		'Undo用にセーブ
		Call frmMain.SetUndo(Nothing)

		If bHarmonics Then
			harList = Split(txtNumHarmonics.Text, ",")
			' The comma list only sets how many harmonics are drawn; each entry is evaluated later
			' in the drawing loop.
			nHarmonics = UBound(harList) + 1
		Else
			nHarmonics = CInt2(Eval(txtNumHarmonics.Text).Real)
		End If
		' Harmonics above Int(nPts / 2) carry no new information, e.g. 9 points allow at most 4.
		If nHarmonics > Int(nPts / 2) Then
			nHarmonics = CInt2(Int(nPts / 2))
		End If

		Dim nCoef As Integer

		If bFrequency Then
			nCoef = nHarmonics
		Else
			' The list and largest-gain modes need every coefficient up to the Nyquist index, so
			' all of them are computed.
			nCoef = CInt2(Int(nPts / 2))
		End If

		'実数データの平均値を0とする
		Dim yMean As Double

		' The mean is removed so the harmonics describe only the variation; it is added back when
		' the lines are plotted.
		For i = 0 To nPts - 1
			yMean = yMean + yDat(i)
		Next i
		yMean = yMean / nPts
		For i = 0 To nPts - 1
			yDat(i) = yDat(i) - CSng(yMean)
		Next i

		' Index 0 is never filled, so harmonic 0 draws a flat line at the mean.
		Dim reGain(nCoef), rePhase(nCoef) As Double
		Dim reAvail(nCoef) As Boolean
		For nHar = 1 To nCoef
			Dim tA, ti As Double
			tA = 0 : ti = 0
			Dim om As Double = 2 * nHar * (Math.PI) / nPts
			For i = 0 To nPts - 1
				tA += yDat(i) * Math.Cos(om * i)
				ti += yDat(i) * Math.Sin(om * i)
			Next i
			tA = tA / nPts
			ti = ti / nPts
			reGain(nHar) = Math.Sqrt(tA * tA + ti * ti)
			' With tA and ti as the cosine and sine averages, 2 * gain * Sin(om * i + phase)
			' rebuilds the component, since Atan2(tA, ti) sets sin(phase) proportional to tA.
			rePhase(nHar) = Math.Atan2(tA, ti)
			reAvail(nHar) = True
		Next nHar
		' At the Nyquist index the sine sum is zero and the cosine term is not doubled, so halving
		' keeps the amplitude 2 * gain equal to the true one.
		If nPts = 2 * nCoef Then
			reGain(nCoef) /= 2
		End If

		Dim sbDat As New System.Text.StringBuilder
		Dim bClipGain, bClipPhase As Boolean

		bClipGain = chkGain.Checked
		bClipPhase = chkPhase.Checked

		If bGroup Then
			MfAct = New MfMake
			With MfAct
				.FigType = FigTypeConstants.FIG_GROUP
				.SetDiagonal(minX, minY, maxX, maxY, False)
				.CalcPoints(False)
			End With
		End If

		For nHar = 1 To nHarmonics

			If bHarmonics Then
				nHarDrawn = CInt2(Eval(harList(nHar - 1)).Real)
				' Only harmonics 0 to nPts/2 have coefficients; others in the list are left out.
				If nHarDrawn < 0 Or nHarDrawn > nCoef Then Continue For
			ElseIf bFrequency Then
				nHarDrawn = nHar
			Else
				Dim vMax As Double
				Dim p As Integer
				vMax = 0
				' Picks the largest gain not yet drawn and marks it used, so successive passes
				' take components in falling order of gain.
				For p = 1 To nCoef
					If reAvail(p) Then
						If reGain(p) > vMax Then
							vMax = reGain(p)
							nHarDrawn = p
						End If
					End If
				Next p
				reAvail(nHarDrawn) = False
			End If

			Dim om As Double = 2 * nHarDrawn * Math.PI / nPts
			Dim y As Double
			Dim fig As MfMake

			fig = New MfMake
			With fig
				.FigType = FigTypeConstants.FIG_LINE
				.LineColor = c1
				For i = 0 To nPts - 1
					y = 2 * reGain(nHarDrawn) * Math.Sin(om * i + rePhase(nHarDrawn))
					If bAxis Then
						' Axis units are mapped linearly into the saved box, e.g. stX = 0, stX2 =
						' 10, minX = 100, maxX = 200 puts x = 5 at 150; stY2 maps to minY, so the
						' Y scale is inverted.
						.AddData(minX + (xDat(i) - stX) * (maxX - minX) / (stX2 - stX), minY + (yMean + y - stY2) * (maxY - minY) / (stY - stY2))
					Else
						.AddData(xDat(i), yMean + y)
					End If
					' The sum line contains only the harmonics actually drawn, not the whole
					' signal.
					yVal(i) += y
				Next i
				.CalcPoints(False)
			End With
			Call AddMfItem(fig)

			If bGroup Then
				MfAct.Children.Add(fig, Nothing, Nothing, Nothing)
				fig.MfParent = MfAct
			End If

			' Each drawn harmonic writes one line; with both boxes checked, gain and phase are tab
			' separated.
			If bClipGain And bClipPhase Then
				sbDat.AppendLine(reGain(nHarDrawn) & vbTab & rePhase(nHarDrawn))
			ElseIf bClipGain Then
				sbDat.AppendLine(reGain(nHarDrawn))
			ElseIf bClipPhase Then
				sbDat.AppendLine(rePhase(nHarDrawn))
			End If

		Next nHar

		If bGroup Then
			' The group is registered only after all of its children have been added.
			Call AddMfItem(MfAct)
		End If

		If bSum Then
			Dim fig As MfMake
			fig = New MfMake
			With fig
				.FigType = FigTypeConstants.FIG_LINE
				.LineColor = c2
				For i = 0 To nPts - 1
					If bAxis Then
						.AddData(minX + (xDat(i) - stX) * (maxX - minX) / (stX2 - stX), minY + (yMean + yVal(i) - stY2) * (maxY - minY) / (stY - stY2))
					Else
						.AddData(xDat(i), yMean + yVal(i))
					End If
				Next i
				.CalcPoints(False)
				Call AddMfItem(fig)
			End With
			' The sum line gets its own group, kept apart from the group of harmonics.
			If bGroup Then
				MfAct = New MfMake
				With MfAct
					.FigType = FigTypeConstants.FIG_GROUP
					.SetDiagonal(minX, minY, maxX, maxY, False)
					.CalcPoints(False)
					.Children.Add(fig, Nothing, Nothing, Nothing)
					fig.MfParent = MfAct
					Call AddMfItem(MfAct)
				End With
			End If
		End If

		If bClipGain Or bClipPhase Then
			' The clipboard text is written only if clearing the clipboard succeeds.
			If ClearClipboard(ClipboardConstants.Text) Then
				Clipboard.SetText(sbDat.ToString)
			End If
		End If

		frmMain.bEditFlag = True
		Call frmMain.Redraw(False)

	End Sub

End Class
