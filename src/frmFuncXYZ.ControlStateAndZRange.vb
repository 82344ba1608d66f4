' Keeps this form's input controls consistent with the chosen data type, data source and plot
' style, and works out Z-axis limits either from loaded sheet data or by evaluating the user's
' expression. UpdateControls is the central switch and uses EnableFrame for whole group boxes,
' while the color-changed handlers tick the checkbox that goes with each color. FuncZMinMax reads
' its inputs through CheckBlank and Eval, links X, Y or T to local variables with NumShared,
' checks Z numbering with GetZInfo, then scans the mesh or T range. Its normal end and its error
' handler restore the default eval error mode and call VarClear.
Partial Friend Class frmFuncXYZ
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Finds the button by its name "colMap_" plus the index inside frameColorMap, not by position
	''' in the collection.
	''' </summary>
	Default Public ReadOnly Property colMap(Index As Integer) As ColorButton
		Get
			Return DirectCast(frameColorMap.Controls("colMap_" & Index), ColorButton)
		End Get
	End Property

	Private Sub col3DPointY_ColorChanged() Handles col3DPointY.ColorChanged
		chk3DPointColY.Checked = True
	End Sub
	
	Private Sub col3DPointZ_ColorChanged() Handles col3DPointZ.ColorChanged
		chk3DPointColZ.Checked = True
	End Sub
	
	Private Sub colContourColor_ColorChanged() Handles colContourColor.ColorChanged
		chkContourColor.Checked = True
	End Sub
	
	Private Sub colFillColor_ColorChanged() Handles colFillColor.ColorChanged
		' Unlike the other color handlers, this one ticks its checkbox only when the chosen fill
		' color is transparent.
		If (colFillColor.Transparent) Then chkFillColor.Checked = True
	End Sub
	
	Private Sub colGridLine_ColorChanged() Handles colGridLine.ColorChanged
		chkGridColor.Checked = True
	End Sub
	
	Private Sub colSubAxisLine_ColorChanged() Handles colSubAxisLine.ColorChanged
		chkSubAxisColor.Checked = True
	End Sub
	
	Private Sub UpdateControls()
		Dim ctl As System.Windows.Forms.Control
		
		' Index 0 is the surface mode Z=F(X,Y); the other data types use the T-based form, per the
		' tooltips set below.
		If (optDataType(0).Checked) Then
			If (chkUseData.Checked) Then
				lblPoints.Enabled = False
				txtPoints.Enabled = False
				lblPoints2.Enabled = False
				txtPoints2.Enabled = False
				lblNumLines.Enabled = False
				txtNumLines.Enabled = False
				lblNumLines2.Enabled = False
				txtNumLines2.Enabled = False
				
				lblMinT.Enabled = False
				txtMinT.Enabled = False
				lblMaxT.Enabled = False
				txtMaxT.Enabled = False
				lblNumT.Enabled = False
				txtNumT.Enabled = False
				
				chkXAxisData.Enabled = True
				chkYAxisData.Enabled = True
				
				lblXFunc.Enabled = False
				txtXFunc.Enabled = False
				ToolTip1.SetToolTip(txtXFunc, "[データシート]ボタンでデータを読み込みます。")
			Else
				lblPoints.Enabled = True
				txtPoints.Enabled = True
				lblPoints2.Enabled = True
				txtPoints2.Enabled = True
				lblNumLines.Enabled = True
				txtNumLines.Enabled = True
				lblNumLines2.Enabled = True
				txtNumLines2.Enabled = True
				
				lblMinT.Enabled = False
				txtMinT.Enabled = False
				lblMaxT.Enabled = False
				txtMaxT.Enabled = False
				lblNumT.Enabled = False
				txtNumT.Enabled = False
				
				chkXAxisData.Enabled = False
				chkYAxisData.Enabled = False
				lblXFunc.Enabled = True
				txtXFunc.Enabled = True
				ToolTip1.SetToolTip(txtXFunc, "Z=F(X,Y)の形でZの値を指定します。")
			End If
			cmbPlotStyle.Enabled = True
			cmbPlotStyle.BackColor = System.Drawing.SystemColors.Window
			
			Call EnableFrame(frameFace, True)
			' The ray frame is tied to plot style 2; the plot-style block further down applies the
			' same rule again.
			Call EnableFrame(frameRay, (cmbPlotStyle.SelectedIndex = 2))
			' Only the labels in the contour frame are switched on here; the contour inputs are
			' set one by one, and UpdateContour3D and UpdateContourFloor then refine them.
			For	Each ctl In frameContour.Controls
				If TypeOf ctl Is Label Then ctl.Enabled = True
			Next ctl
			txtContourNum.Enabled = True
			cmbContour3D.Enabled = True
			cmbContourFloor.Enabled = True
			Call UpdateContour3D()
			Call UpdateContourFloor()
			txtMin.Enabled = True
			txtMax.Enabled = True
			txtMin2.Enabled = True
			txtMax2.Enabled = True
		Else
			If (chkUseData.Checked) Then
				lblPoints.Enabled = False
				txtPoints.Enabled = False
				lblPoints2.Enabled = False
				txtPoints2.Enabled = False
				lblNumLines.Enabled = False
				txtNumLines.Enabled = False
				lblNumLines2.Enabled = False
				txtNumLines2.Enabled = False
				
				lblMinT.Enabled = False
				txtMinT.Enabled = False
				lblMaxT.Enabled = False
				txtMaxT.Enabled = False
				lblNumT.Enabled = False
				txtNumT.Enabled = False
				
				chkXAxisData.Enabled = False
				chkYAxisData.Enabled = False
				lblXFunc.Enabled = False
				txtXFunc.Enabled = False
				ToolTip1.SetToolTip(txtXFunc, "[データシート]ボタンでデータを読み込みます。")
			Else
				lblPoints.Enabled = False
				txtPoints.Enabled = False
				lblPoints2.Enabled = False
				txtPoints2.Enabled = False
				lblNumLines.Enabled = False
				txtNumLines.Enabled = False
				lblNumLines2.Enabled = False
				txtNumLines2.Enabled = False
				
				lblMinT.Enabled = True
				txtMinT.Enabled = True
				lblMaxT.Enabled = True
				txtMaxT.Enabled = True
				lblNumT.Enabled = True
				txtNumT.Enabled = True
				
				chkXAxisData.Enabled = False
				chkYAxisData.Enabled = False
				lblXFunc.Enabled = True
				txtXFunc.Enabled = True
				ToolTip1.SetToolTip(txtXFunc, "X=F(T):Y=G(T):Z=H(T)の形でZの値を指定します。")
			End If
			cmbPlotStyle.Enabled = False
			cmbPlotStyle.BackColor = System.Drawing.SystemColors.Control
			
			' Only data type 1 keeps the face frame usable once the surface branch is left.
			Call EnableFrame(frameFace, optDataType(1).Checked)
			Call EnableFrame(frameRay, False)
			Call EnableFrame(frameContour, False)
			' In the T-based modes the X/Y range boxes follow chkUseXY, and all four share one
			' state.
			txtMin.Enabled = chkUseXY.Checked
			txtMax.Enabled = txtMin.Enabled
			txtMin2.Enabled = txtMin.Enabled
			txtMax2.Enabled = txtMax.Enabled
		End If
		
		If (optDataType(2).Checked) Then
			framePlot.Text = "3Dプロットの描画点:"
			lblLineStyle.Enabled = False
			cmbLineStyle.Enabled = False
			lblLineWidth.Text = "点のサイズ:  "
			Call framePlot.Refresh()
		Else
			framePlot.Text = "3Dプロットの描画線:"
			lblLineStyle.Enabled = True
			cmbLineStyle.Enabled = True
			lblLineWidth.Text = "線の太さ:  "
			framePlot.Refresh()
		End If
		
		' Runs after the branch above, so it overrides the point and line-count states set there.
		' For example, style 6 disables the first points/lines pair and style 5 the second; fill
		' checkbox only for 1 or 4, fill color off for 0 or 3.
		If (cmbPlotStyle.Enabled) Then
			Dim sel As Integer = cmbPlotStyle.SelectedIndex
			chkFillColor.Enabled = (sel = 1) Or (sel = 4)
			colFillColor.Enabled = Not ((sel = 0) Or (sel = 3))
			If Not chkUseData.Checked Then
				txtPoints.Enabled = Not (sel = 6)
				txtNumLines.Enabled = Not (sel = 6)
				txtPoints2.Enabled = Not (sel = 5)
				txtNumLines2.Enabled = Not (sel = 5)
			End If
			Call EnableFrame(frameRay, (sel = 2))
		End If
		' Zoom is disabled as soon as either axis is ignored.
		txtZoom.Enabled = Not (chkIgnoreX.Checked Or chkIgnoreY.Checked)
		lblZoom.Enabled = txtZoom.Enabled
	End Sub
	
	''' <summary>
	''' On Error Resume Next lets a child that fails to update be skipped instead of stopping the
	''' loop. Combo boxes also get a background color that matches their enabled state.
	''' </summary>
	Private Sub EnableFrame(fr As System.Windows.Forms.GroupBox, ByVal bEnabled As Boolean)
		On Error Resume Next
		
		Dim c As System.Windows.Forms.Control
		For Each c In fr.Controls
			c.Enabled = bEnabled
			If TypeOf c Is System.Windows.Forms.ComboBox Then
				If c.Enabled Then
					c.BackColor = System.Drawing.SystemColors.Window
				Else
					c.BackColor = System.Drawing.SystemColors.Control
				End If
			End If
		Next c
	End Sub
	
	''' <summary>
	''' Every listed axis-detail control follows the main-axis checkbox, so clearing it greys out
	''' sub-axis, tick and color settings together.
	''' </summary>
	Private Sub chkMainAxis_Click(sender As Object, e As EventArgs) Handles chkMainAxis.Click
		Dim b As Boolean = chkMainAxis.Checked
		txtAxisWidth.Enabled = b
		chkSubAxis.Enabled = b
		chkSubAxisBorder.Enabled = b
		cmbSubAxisStyle.Enabled = b
		txtSubAxisWidth.Enabled = b
		chkTickGrid.Enabled = b
		cmbTickStyle.Enabled = b
		txtTickWidth.Enabled = b
		colBackPlane.Enabled = b
		colAxisLine.Enabled = b
	End Sub

	''' <summary>
	''' Returns True only when the box is blank, after showing "&lt;msg&gt; is not entered";
	''' otherwise the default False is returned. The error mode goes back to DefaultShow before the
	''' message box.
	''' </summary>
	Private Function CheckBlank(txt As XText, msg As String) As Boolean
		If txt.IsBlank() Then
			SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
			GMsgBox(msg & "が入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			CheckBlank = True
		End If
	End Function

	''' <summary>
	''' Returns True on success and False on any early exit or handled error. With bSetValue it
	''' writes the found minimum and maximum into the Z-limit boxes and opens the Z-axis tab.
	''' </summary>
	Private Function FuncZMinMax(ByVal bSetValue As Boolean) As Boolean
		On Error GoTo ErrorHandler
		
		Dim c As Complex
		Dim Pmsg As String
		Dim iMeshX1, iMeshY1, iMeshX2 As Integer
		Dim dX1, dY1, dX2, dY2, t1, t2, u As Double
		Dim dX, dY, dT, dZ1, dZ2 As Double
		Dim iTnum As Integer
		Dim strFunc As String
		Dim ix, iy, i0, i1, iz, iz0, iz1, i As Integer
		
		If chkUseData.Checked Then
			If DataObj Is Nothing Then
				GMsgBox("データシートにデータが読み込まれていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
				Exit Function
			End If
			With DataObj
				' The sheet's MinStr and MaxStr are evaluated as the two grid dimensions, and
				' GetXData fills the whole block from its first element.
				iMeshX1 = CInt2(Eval(.MinStr).Real)
				iMeshX2 = CInt2(Eval(.MaxStr).Real)
				Dim data(iMeshX1 - 1, iMeshX2 - 1) As Single
				.GetXData(data(0, 0), iMeshX1 * iMeshX2)
				If optDataType(0).Checked Then
					' A ticked axis-data box skips the first row or column. Note that chkXAxisData
					' moves the start of the second index (i1) and chkYAxisData the first (i0).
					If chkXAxisData.Checked Then ix = 1
					If chkYAxisData.Checked Then iy = 1
					' The last element is used as the seed because it always lies inside the
					' scanned range, whatever the skip flags are.
					dZ1 = data(iMeshX1 - 1, iMeshX2 - 1)
					dZ2 = dZ1
					For i1 = ix To iMeshX2 - 1
						For i0 = iy To iMeshX1 - 1
							If data(i0, i1) > dZ2 Then dZ2 = data(i0, i1)
							If data(i0, i1) < dZ1 Then dZ1 = data(i0, i1)
						Next
					Next
				Else
					' In the T-based modes, row 2 of the grid holds each point's Z value, with the
					' points running along the second index.
					dZ1 = data(2, 0)
					dZ2 = dZ1
					For i = 0 To iMeshX2 - 1
						If data(2, i) < dZ1 Then
							dZ1 = data(2, i)
						ElseIf data(2, i) > dZ2 Then
							dZ2 = data(2, i)
						End If
					Next
				End If
				If (bSetValue) Then
					txtLimZ1.Text = CStr(CSng(dZ1))
					txtLimZ2.Text = CStr(CSng(dZ2))
					TabStrip1.SelectTab(TabAxisZ)
				End If
			End With
			FuncZMinMax = True
			Exit Function
		End If
		
		' NoShow lets each failed Eval be reported by ShowError with the label of the field being
		' read.
		SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
		If (optDataType(0).Checked) Then
			Pmsg = "関数Z=F(X,Y)"
			If CheckBlank(txtXFunc, Pmsg) Then Exit Function
			strFunc = txtXFunc.Text
			
			Pmsg = "Yメッシュ数"
			If CheckBlank(txtNumLines, Pmsg) Then Exit Function
			' The Y mesh count comes from txtNumLines and the X count from txtNumLines2.
			c = Eval(txtNumLines.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			iMeshY1 = CInt2(c.Real)
			
			Pmsg = "Xメッシュ数"
			If CheckBlank(txtNumLines2, Pmsg) Then Exit Function
			c = Eval(txtNumLines2.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			iMeshX1 = CInt2(c.Real)
			
			Pmsg = "Xの最小値"
			If CheckBlank(txtMin, Pmsg) Then Exit Function
			c = Eval(txtMin.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			dX1 = c.Real
			
			Pmsg = "Xの最大値"
			If CheckBlank(txtMax, Pmsg) Then Exit Function
			c = Eval(txtMax.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			dX2 = c.Real
			
			Pmsg = "Yの最小値"
			If CheckBlank(txtMin2, Pmsg) Then Exit Function
			c = Eval(txtMin2.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			dY1 = c.Real
			
			Pmsg = "Yの最大値"
			If CheckBlank(txtMax2, Pmsg) Then Exit Function
			c = Eval(txtMax2.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			dY2 = c.Real
			
			' Links X and Y to dX and dY. The loops below change only dX and dY between Eval
			' calls, so every evaluation depends on this link.
			Call NumShared("X", dX)
			Call NumShared("Y", dY)
			
			Pmsg = "関数Z=F(X,Y)"
			dX = dX1
			dY = dY1
			' A trial evaluation at the lower corner shows syntax errors and records which Z
			' variables the function uses before GetZInfo checks them.
			Eval(strFunc)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			If (Not GetZInfo(iz0, iz1)) Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				VarClear()
				Exit Function
			End If
			Dim sZ As String = "Z"
			' Pass 0 uses "Z", and each later pass uses the name set at the loop end ("Z1", "Z2",
			' "Z3"). If that name is unused, pass 0 evaluates the function itself and later passes
			' stop. dZ1 and dZ2 restart on every pass, so the limits written below come from the
			' last pass that runs.
			For iz = 0 To 3
				Dim expr As String
				If (IsVarUsed(sZ)) Then
					' Appends ":" and the variable name, so the expression ends with that Z
					' variable and its value becomes the result.
					expr = strFunc & ":" & sZ
				Else
					If iz > 0 Then Exit For
					expr = strFunc
				End If
				' Seeds min and max with a value at the current dX and dY, which on later passes
				' is the last mesh point of the previous pass.
				u = Eval(expr).Real
				dZ1 = u
				dZ2 = u
				For iy = 0 To iMeshY1 - 1
					' Spreads the points evenly from the minimum to the maximum. With dY1=0,
					' dY2=10 and 6 lines, iy=2 gives 0+10*2/5=4.
					dY = dY1 + (dY2 - dY1) * iy / (iMeshY1 - 1)
					For ix = 0 To iMeshX1 - 1
						dX = dX1 + (dX2 - dX1) * ix / (iMeshX1 - 1)
						c = Eval(expr)
						If ShowError(EvalError(), Pmsg) Then Exit Function
						u = c.Real
						If u > dZ2 Then dZ2 = u
						If u < dZ1 Then dZ1 = u
					Next ix
				Next iy
				sZ = "Z" & (iz + 1)
			Next iz
			If bSetValue Then
				txtLimZ1.Text = CStr(CSng(dZ1))
				txtLimZ2.Text = CStr(CSng(dZ2))
				TabStrip1.SelectTab(TabAxisZ)
			End If
		Else
			Pmsg = "関数X=F(T):Y=G(T):Z=H(T)"
			If CheckBlank(txtXFunc, Pmsg) Then Exit Function
			strFunc = txtXFunc.Text
			
			Pmsg = "Tの最小値"
			If CheckBlank(txtMinT, Pmsg) Then Exit Function
			c = Eval(txtMinT.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			t1 = c.Real
			
			Pmsg = "Tの最大値"
			If CheckBlank(txtMaxT, Pmsg) Then Exit Function
			c = Eval(txtMaxT.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			t2 = c.Real
			
			Pmsg = "描画点数"
			If CheckBlank(txtNumT, Pmsg) Then Exit Function
			c = Eval(txtNumT.Text)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			iTnum = CInt2(c.Real)
			
			Call NumShared("T", dT)
			
			Pmsg = "関数X=F(T):Y=G(T):Z=H(T)"
			dT = t1
			Eval(strFunc)
			If ShowError(EvalError(), Pmsg) Then Exit Function
			If (Not GetZInfo(iz0, iz1)) Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				VarClear()
				Exit Function
			End If
			' In the T-based mode Z is read back as a variable after the whole statement runs, not
			' taken from the result of Eval.
			dZ1 = NumGet("Z")
			dZ2 = dZ1
			For i = 0 To iTnum - 1
				' With t1=0, t2=1 and 5 points, i=2 gives t=0.5, and the last point lands exactly
				' on t2.
				dT = t1 + (t2 - t1) * i / (iTnum - 1)
				Eval(strFunc)
				If ShowError(EvalError(), Pmsg) Then Exit Function
				u = NumGet("Z")
				If u > dZ2 Then dZ2 = u
				If u < dZ1 Then dZ1 = u
			Next i
			If bSetValue Then
				txtLimZ1.Text = CStr(CSng(dZ1))
				txtLimZ2.Text = CStr(CSng(dZ2))
				TabStrip1.SelectTab(TabAxisZ)
			End If
		End If
		' Restores shared evaluator state so later evaluations elsewhere show errors and see no
		' leftover X, Y or T links.
		SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
		VarClear()
		FuncZMinMax = True
		Exit Function
		
	' Catches any runtime error in the function. The message is prefixed with the label of the
	' input being handled at the time, and the function returns False.
	ErrorHandler: 
		VarClear()
		SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
		If Len(Pmsg) > 0 Then
			GMsgBox(Pmsg & ": " & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
		Else
			GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
		End If
	End Function
	
	''' <summary>
	''' A message starting with "@" is shown as it is without the "@"; any other is taken as a field
	''' name and gets "setting value is invalid" appended. Focus then moves to the given control.
	''' </summary>
	Private Sub ErrorFocus(ByVal Msg As String, ByVal c As System.Windows.Forms.Control)
		If Strings.Left(Msg, 1) <> "@" Then
			GMsgBox(Msg & "の設定値が無効です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
		Else
			GMsgBox(Mid(Msg, 2), MsgBoxStyle.Exclamation, "", Nothing, 0)
		End If
		c.Focus()
	End Sub
	
	''' <summary>
	''' Z1 to Z5 must be used in order from Z1 with no gaps; zimax ends as the highest one used. If
	''' Z1 and Z3 are used, iz=3 finds zimax=1, shows the message and returns False. zimin becomes 1
	''' only if some Zn is used.
	''' </summary>
	Private Function GetZInfo(ByRef zimin As Integer, ByRef zimax As Integer) As Boolean
		Dim iz As Integer
		For iz = 1 To 5
			If (IsVarUsed("Z" & iz)) Then
				If (zimax + 1 <> iz) Then
					GMsgBox("関数Z" & zimax & "を使わずに関数Z" & iz & "を使うことはできません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
					Exit Function
				End If
				zimax = iz
			End If
		Next iz
		If (zimax <> 0) Then zimin = 1
		Return True
	End Function

	''' <summary>
	''' Looks up "optDataType_" plus the index among the form's own top-level controls.
	''' </summary>
	Public ReadOnly Property optDataType(Index As Integer) As RadioButton
		Get
			Return DirectCast(Me.Controls("optDataType_" & Index), RadioButton)
		End Get
	End Property
End Class
