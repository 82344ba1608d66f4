' Fills the option lists of a 3D function-plot dialog and keeps its dependent controls in step as
' the user edits them. The constructor gives each combo box its entries and default selection, and
' the event handlers enable or grey out groups of controls and copy values between fields. Data
' ranges are copied into the X/Y axis limits while chkUseXY is checked, and Z limits into the
' colour-map range while chkUseZ is checked. After most changes of kind, the handlers call
' UpdateControls. The bLoaded flag is set in Load, so handlers that test it ignore events raised
' while the form is being built; the two data-type handlers also share DataObj and bTypeChange,
' and ask before existing data is dropped.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmFuncXYZ
	Inherits System.Windows.Forms.Form
	' nPrevTypeOnClick and nPrevTypeOnCheck keep the previously checked data type index, one for the
	' Click handler and one for the CheckedChanged handler; bTypeChange lets a change of plot kind go
	' ahead after the confirmation.
	Private nPrevTypeOnClick, nPrevTypeOnCheck As Integer
	Private bTypeChange As Boolean = True
	''' <summary>
	''' InitializeComponent must run first so the controls exist. After that, each SelectedIndex
	''' assignment below raises SelectedIndexChanged through the Handles clauses. For example,
	''' cmbContour3D's 0 runs UpdateContour3D, and cmbNumColorMap's last index runs the colour-slot
	''' handler, before the form is shown.
	''' </summary>
	Public Sub New()
		
		InitializeComponent()
		' Entries are mesh, surface, surface with light source, mesh plus floor, surface plus
		' floor, XZ line and YZ line; the default index 1 is surface.
		With cmbPlotStyle
			.Items.Add("メッシュ")
			.Items.Add("サーフェス")
			.Items.Add("サーフェス（光源指定）")
			.Items.Add("メッシュ + 床面")
			.Items.Add("サーフェス + 床面")
			.Items.Add("XZライン")
			.Items.Add("YZライン")
			.SelectedIndex = 1
		End With
		' The order 0 none, 1 outline, 2 fill is the one UpdateContour3D tests by index.
		With cmbContour3D
			.Items.Add("3D - なし")
			.Items.Add("3D - 輪郭線")
			.Items.Add("3D - 塗りつぶし")
			.SelectedIndex = 0
		End With
		' Floor modes are 0 none, 1 outline, 2 fill and 3 simple projection; UpdateContourFloor
		' treats every non-zero index alike.
		With cmbContourFloor
			.Items.Add("床面 - なし")
			.Items.Add("床面 - 輪郭線")
			.Items.Add("床面 - 塗りつぶし")
			.Items.Add("床面 - 単純投影")
			.SelectedIndex = 0
		End With
		' Eight shading choices: four with a parallel light source, then four with a point light
		' source.
		With cmdLight
			.Items.Add("平行光源 陰影処理1")
			.Items.Add("平行光源 陰影処理2")
			.Items.Add("平行光源 陰影処理3")
			.Items.Add("平行光源 陰影処理4")
			.Items.Add("点光源 陰影処理1")
			.Items.Add("点光源 陰影処理2")
			.Items.Add("点光源 陰影処理3")
			.Items.Add("点光源 陰影処理4")
			.SelectedIndex = 0
		End With
		Dim i As Integer
		' Items are the integers 2 to 7, so an item's index is its colour count minus 2; the last
		' index, 5, means 7 colours.
		For i = 2 To 7
			cmbNumColorMap.Items.Add(i)
		Next 
		cmbNumColorMap.SelectedIndex = cmbNumColorMap.Items.Count - 1
		' The five line styles are added in a fixed order because the DrawItem handlers pick the
		' image by item index. Cases 0 to 4 there must match this order for every style combo box
		' below.
		With cmbLineStyle
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		With cmbContourStyle
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		With cmbContourStyle2
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		With cmbSubAxisStyle
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		With cmbTickStyle
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			' Ticks default to index 2, the dotted style, unlike the other style lists, which
			' default to solid.
			.SelectedIndex = 2
		End With
		With cmb3DPointX
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		With cmb3DPointY
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		With cmb3DPointZ
			.Items.Add(LineStyleConstants.Solid)
			.Items.Add(LineStyleConstants.Dash)
			.Items.Add(LineStyleConstants.Dot)
			.Items.Add(LineStyleConstants.DashDot)
			.Items.Add(LineStyleConstants.DashDotDot)
			.SelectedIndex = 0
		End With
		' Choices are left, centre and right; Z defaults to right (index 2), while X and Y default
		' to centre.
		With cmbStrHAlignX
			.Items.Add("左揃え")
			.Items.Add("中央")
			.Items.Add("右揃え")
			.SelectedIndex = 1
		End With
		With cmbStrHAlignY
			.Items.Add("左揃え")
			.Items.Add("中央")
			.Items.Add("右揃え")
			.SelectedIndex = 1
		End With
		With cmbStrHAlignZ
			.Items.Add("左揃え")
			.Items.Add("中央")
			.Items.Add("右揃え")
			.SelectedIndex = 2
		End With
		' Vertical choices are top, centre and bottom, all defaulting to centre.
		With cmbStrVAlignX
			.Items.Add("上揃え")
			.Items.Add("中央")
			.Items.Add("下揃え")
			.SelectedIndex = 1
		End With
		With cmbStrVAlignY
			.Items.Add("上揃え")
			.Items.Add("中央")
			.Items.Add("下揃え")
			.SelectedIndex = 1
		End With
		With cmbStrVAlignZ
			.Items.Add("上揃え")
			.Items.Add("中央")
			.Items.Add("下揃え")
			.SelectedIndex = 1
		End With
		' X, Y and Z get the same eleven format entries in the same order, so a given index means
		' the same format on every axis; index 0 is none.
		With cmbStrFmtX
			.Items.Add("なし")
			.Items.Add("0.0")
			.Items.Add("0.00")
			.Items.Add("0.0(0)")
			.Items.Add("0.00(0)")
			.Items.Add("n<pi>")
			.Items.Add("n<u.pi>")
			.Items.Add("10E")
			.Items.Add("E")
			.Items.Add("#<pi>")
			.Items.Add("#<u.pi>")
			.SelectedIndex = 0
		End With
		With cmbStrFmtY
			.Items.Add("なし")
			.Items.Add("0.0")
			.Items.Add("0.00")
			.Items.Add("0.0(0)")
			.Items.Add("0.00(0)")
			.Items.Add("n<pi>")
			.Items.Add("n<u.pi>")
			.Items.Add("10E")
			.Items.Add("E")
			.Items.Add("#<pi>")
			.Items.Add("#<u.pi>")
			.SelectedIndex = 0
		End With
		With cmbStrFmtZ
			.Items.Add("なし")
			.Items.Add("0.0")
			.Items.Add("0.00")
			.Items.Add("0.0(0)")
			.Items.Add("0.00(0)")
			.Items.Add("n<pi>")
			.Items.Add("n<u.pi>")
			.Items.Add("10E")
			.Items.Add("E")
			.Items.Add("#<pi>")
			.Items.Add("#<u.pi>")
			.SelectedIndex = 0
		End With
	End Sub
	''' <summary>
	''' Loads the z = X^2-Y^2 example over -3..3 on both axes, with 200 points and 30 lines each.
	''' </summary>
	Private Sub MenuX2MinusY2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuX2MinusY2.Click
		' Unchecking runs chkUseData_CheckedChanged, which only clears the function text when the
		' box is checked, so the formula set below is kept.
		chkUseData.Checked = False
		optDataType(0).Checked = True
		txtMin.Text = "-3"
		txtMax.Text = "3"
		txtPoints.Text = "200"
		txtNumLines.Text = "30"
		
		txtMin2.Text = "-3"
		txtMax2.Text = "3"
		txtPoints2.Text = "200"
		txtNumLines2.Text = "30"
		
		txtXFunc.Text = "X^2-Y^2"
		
		' These boxes are checked before the Z limits are written, so the txtLimZ1/txtLimZ2
		' TextChanged handlers copy -9 and 9 into the colour-map range.
		chkUseZ.Checked = True
		chkUseXY.Checked = True
		
		txtOrgX.Text = "0"
		txtLimX1.Text = "-3"
		txtLimX2.Text = "3"
		txtTickX.Text = "1"
		txtSmTickX.Text = "0.5"
		
		txtOrgY.Text = "0"
		txtLimY1.Text = "-3"
		txtLimY2.Text = "3"
		txtTickY.Text = "1"
		txtSmTickY.Text = "0.5"
		
		txtOrgZ.Text = "0"
        ' Over [-3,3]x[-3,3], X^2-Y^2 peaks at 9 at (±3,0) and bottoms at -9 at (0,±3), hence Z
        ' limits of -9..9 with ticks every 3.
        txtLimZ1.Text = "-9"
        txtLimZ2.Text = "9"
		txtTickZ.Text = "3"
		txtSmTickZ.Text = "1"
		
	End Sub
	''' <summary>
	''' The value ChooseBox returns is matched against 0 to 2; any other value leaves txtRayXYZ as
	''' it was. The vectors follow the labels: X -1/0/1 for left, centre or right, with Y -1 for the
	''' near side and Z 1 for above.
	''' </summary>
	Private Sub cmdRayVector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRayVector.Click
		Dim I As Integer
		I = ChooseBox("光源ﾍﾞｸﾄﾙ", "左-手前-上 から照らす", "手前-上 から照らす", "右-手前-上 から照らす")
		Select Case I
			Case 0
				txtRayXYZ.Text = "-1,-1,1"
			Case 1
				txtRayXYZ.Text = "0,-1,1"
			Case 2
				txtRayXYZ.Text = "1,-1,1"
		End Select
	End Sub
	
	Private Sub cmdWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWizard.Click
        ' The menu opens on the button's top edge, at half its width.
        PopupMenuDemo.Show(cmdWizard, New Point(CInt2(cmdWizard.Width / 2), 0))
	End Sub
	
	''' <summary>
	''' The colour-map minimum follows the Z lower limit only while chkUseZ is checked; otherwise it
	''' keeps its own value.
	''' </summary>
	Private Sub txtLimZ1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLimZ1.TextChanged
		If chkUseZ.Checked Then txtColMapMin.Text = txtLimZ1.Text
	End Sub
	
	''' <summary>
	''' The X tick-label spacing, position, alignment and format controls all follow the box. The
	''' three combo boxes also switch background between Window and Control colour so they look
	''' disabled.
	''' </summary>
	Private Sub chkTickStrX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTickStrX.CheckedChanged
		Dim BEnable As Boolean
		BEnable = chkTickStrX.Checked
		txtTickSpaceX.Enabled = BEnable
		txtStrHPosX.Enabled = BEnable
		txtStrVPosX.Enabled = BEnable
		cmbStrHAlignX.Enabled = BEnable
		cmbStrVAlignX.Enabled = BEnable
		cmbStrFmtX.Enabled = BEnable
		If BEnable Then
			cmbStrHAlignX.BackColor = System.Drawing.SystemColors.Window
			cmbStrVAlignX.BackColor = System.Drawing.SystemColors.Window
			cmbStrFmtX.BackColor = System.Drawing.SystemColors.Window
		Else
			cmbStrHAlignX.BackColor = System.Drawing.SystemColors.Control
			cmbStrVAlignX.BackColor = System.Drawing.SystemColors.Control
			cmbStrFmtX.BackColor = System.Drawing.SystemColors.Control
		End If
	End Sub
	
	''' <summary>
	''' Same pattern as the X handler, for the Y-axis tick-label controls.
	''' </summary>
	Private Sub chkTickStrY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTickStrY.CheckedChanged
		Dim BEnable As Boolean
		BEnable = chkTickStrY.Checked
		txtTickSpaceY.Enabled = BEnable
		txtStrHPosY.Enabled = BEnable
		txtStrVPosY.Enabled = BEnable
		cmbStrHAlignY.Enabled = BEnable
		cmbStrVAlignY.Enabled = BEnable
		cmbStrFmtY.Enabled = BEnable
		If BEnable Then
			cmbStrHAlignY.BackColor = System.Drawing.SystemColors.Window
			cmbStrVAlignY.BackColor = System.Drawing.SystemColors.Window
			cmbStrFmtY.BackColor = System.Drawing.SystemColors.Window
		Else
			cmbStrHAlignY.BackColor = System.Drawing.SystemColors.Control
			cmbStrVAlignY.BackColor = System.Drawing.SystemColors.Control
			cmbStrFmtY.BackColor = System.Drawing.SystemColors.Control
		End If
	End Sub
	
	''' <summary>
	''' Same pattern again, for the Z-axis tick-label controls.
	''' </summary>
	Private Sub chkTickStrZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTickStrZ.CheckedChanged
		Dim BEnable As Boolean
		BEnable = chkTickStrZ.Checked
		txtTickSpaceZ.Enabled = BEnable
		txtStrHPosZ.Enabled = BEnable
		txtStrVPosZ.Enabled = BEnable
		cmbStrHAlignZ.Enabled = BEnable
		cmbStrVAlignZ.Enabled = BEnable
		cmbStrFmtZ.Enabled = BEnable
		If BEnable Then
			cmbStrHAlignZ.BackColor = System.Drawing.SystemColors.Window
			cmbStrVAlignZ.BackColor = System.Drawing.SystemColors.Window
			cmbStrFmtZ.BackColor = System.Drawing.SystemColors.Window
		Else
			cmbStrHAlignZ.BackColor = System.Drawing.SystemColors.Control
			cmbStrVAlignZ.BackColor = System.Drawing.SystemColors.Control
			cmbStrFmtZ.BackColor = System.Drawing.SystemColors.Control
		End If
	End Sub
	
	''' <summary>
	''' Choosing a colour for the X 3D-point line ticks its colour box, so the chosen colour is
	''' marked as in use.
	''' </summary>
	Private Sub col3DPointX_ColorChanged() Handles col3DPointX.ColorChanged
		chk3DPointColX.Checked = True
	End Sub
	
	''' <summary>
	''' Any exception from UpdateControls during activation is caught and dropped, so activating the
	''' form never shows an error.
	''' </summary>
	Private Sub frmFuncXYZ_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		Try
			UpdateControls()
		Catch excep As Exception
		End Try
	End Sub
	
	Private Sub frmFuncXYZ_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
		frmMain.AlphaHide()
	End Sub
	
	Private Sub frmFuncXYZ_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		' F1 is marked handled so it goes no further; Shift+F5 calls the same AlphaHide as a
		' double-click but leaves Handled unset.
		If e.KeyCode = System.Windows.Forms.Keys.F1 Then
			ShowHelp(0, "tool3dplot", "")
			e.Handled = True
		ElseIf e.KeyCode = System.Windows.Forms.Keys.F5 AndAlso e.Shift Then 
			frmMain.AlphaHide()
		End If
	End Sub
	
	''' <summary>
	''' Checking the box empties the function text; UpdateControls runs in both states.
	''' </summary>
	Private Sub chkUseData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseData.CheckedChanged
		If chkUseData.Checked Then txtXFunc.Text = ""
		UpdateControls()
	End Sub
	
	''' <summary>
	''' Returns until Load has set bLoaded, so the event raised while the designer sets initial
	''' values changes nothing.
	''' </summary>
	Private Sub chkUseXY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseXY.CheckedChanged
		If bLoaded = False Then Exit Sub
		' A checked box locks the X/Y limits, because they then come from the data ranges.
		Dim value As Boolean = Not (chkUseXY.Checked)
		txtLimX1.Enabled = value
		txtLimX2.Enabled = value
		txtLimY1.Enabled = value
		txtLimY2.Enabled = value
		
		' The copy runs both on checking and unchecking, so after unchecking the limits still
		' equal the data ranges until edited.
		txtLimX1.Text = txtMin.Text
		txtLimX2.Text = txtMax.Text
		txtLimY1.Text = txtMin2.Text
		txtLimY2.Text = txtMax2.Text
		
		UpdateControls()
	End Sub
	
	''' <summary>
	''' Each preset writes the colour count and only that many colMap slots; slots above the count
	''' keep their old colours. A cancelled or unmatched choice changes nothing.
	''' </summary>
	Private Sub cmdColorMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColorMap.Click
		Dim ival As Integer
		ival = ChooseBox("ｶﾗｰﾏｯﾌﾟ", "7色", "赤-黄-緑-青", "白-黒", "赤-青", "白-赤-黒")
		Select Case ival
			' Seven colours run from dark red through red, yellow, green, cyan and blue to dark
			' blue.
			Case 0
				cmbNumColorMap.Text = "7"
				Me.colMap(0).Color = RGB(128, 0, 0)
				Me.colMap(1).Color = RGB(255, 0, 0)
				Me.colMap(2).Color = RGB(255, 255, 0)
				Me.colMap(3).Color = RGB(0, 255, 0)
				Me.colMap(4).Color = RGB(0, 255, 255)
				Me.colMap(5).Color = RGB(0, 0, 255)
				Me.colMap(6).Color = RGB(0, 0, 128)
			Case 1
				cmbNumColorMap.Text = "4"
				Me.colMap(0).Color = RGB(255, 0, 0)
				Me.colMap(1).Color = RGB(255, 255, 0)
				Me.colMap(2).Color = RGB(0, 255, 0)
				Me.colMap(3).Color = RGB(0, 0, 255)
			Case 2
				cmbNumColorMap.Text = "2"
				Me.colMap(0).Color = RGB(255, 255, 255)
				Me.colMap(1).Color = RGB(0, 0, 0)
			Case 3
				cmbNumColorMap.Text = "2"
				Me.colMap(0).Color = RGB(255, 0, 0)
				Me.colMap(1).Color = RGB(0, 0, 255)
				
			Case 4
				cmbNumColorMap.Text = "3"
				Me.colMap(0).Color = RGB(255, 255, 255)
				Me.colMap(1).Color = RGB(255, 0, 0)
				Me.colMap(2).Color = RGB(0, 0, 0)
		End Select
	End Sub
	
	''' <summary>
	''' Checking locks the colour-map range to the Z limits and copies them in. Unchecking only
	''' re-enables the fields, keeping the copied values.
	''' </summary>
	Private Sub chkUseZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseZ.CheckedChanged
		If bLoaded = False Then Exit Sub
		If chkUseZ.Checked Then
			txtColMapMin.Enabled = False
			txtColMapMax.Enabled = False
			txtColMapMin.Text = txtLimZ1.Text
			txtColMapMax.Text = txtLimZ2.Text
		Else
			txtColMapMin.Enabled = True
			txtColMapMax.Enabled = True
		End If
	End Sub
	
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		ShowHelp(0, "tool3dplot", "")
	End Sub
	
	Private Sub cmdMinMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMinMax.Click
		FuncZMinMax(True)
	End Sub
	
	''' <summary>
	''' The loop finds which of the three option buttons raised the event and leaves its index in
	''' Index.
	''' </summary>
	Private Sub optDataType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDataType_0.Click, optDataType_1.Click, optDataType_2.Click
		Dim Index As Integer
		For Index = 0 To 2
			If optDataType(Index) Is eventSender Then Exit For
		Next
		' Before the form is visible, a type change goes straight to the bookkeeping below without
		' any prompt.
		If Me.Visible Then
			' Same rule as optDataType_CheckedChanged, but this handler keeps its own previous
			' index in nPrevTypeOnClick, separate from nPrevTypeOnCheck.
			If (Index = 0 And nPrevTypeOnClick > 0) Or (Index > 0 And nPrevTypeOnClick = 0) Then
				' With bTypeChange False, a change across the boundary exits here. nPrevTypeOnClick
				' keeps the old index and UpdateControls is not called.
				If bTypeChange = False Then Exit Sub
				' The user is asked only when data exists; OK drops DataObj before the new type is
				' recorded.
				If DataObj Is Nothing = False Then
					If GMsgBox("プロットの種類を変更すると既存のデータは破棄されます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then
						' On Cancel the previous option is checked again, the data is kept and
						' nPrevTypeOnClick is not updated.
						optDataType(nPrevTypeOnClick).Checked = True
						Exit Sub
					Else
						DataObj = Nothing
					End If
				End If
			End If
		End If
		nPrevTypeOnClick = Index
		UpdateControls()
	End Sub
	
	Private Sub txtLimZ2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLimZ2.TextChanged
		If chkUseZ.Checked Then txtColMapMax.Text = txtLimZ2.Text
	End Sub
	
	''' <summary>
	''' While chkUseXY is checked, each of the four range handlers copies its value into the
	''' matching axis limit: txtMin to txtLimX1, txtMax to txtLimX2, txtMin2 to txtLimY1 and txtMax2
	''' to txtLimY2.
	''' </summary>
	Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
		If chkUseXY.Checked = True Then
			txtLimX2.Text = txtMax.Text
		End If
	End Sub
	
	Private Sub txtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged
		If chkUseXY.Checked = True Then
			txtLimX1.Text = txtMin.Text
		End If
	End Sub
	
	Private Sub txtMax2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax2.TextChanged
		If chkUseXY.Checked = True Then
			txtLimY2.Text = txtMax2.Text
		End If
	End Sub
	
	
	Private Sub txtMin2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin2.TextChanged
		If chkUseXY.Checked = True Then
			txtLimY1.Text = txtMin2.Text
		End If
	End Sub
	
	''' <summary>
	''' Draws the style image for the item being painted. An index of -1 (no item) matches no case,
	''' so nothing is drawn. The other style combo boxes use the same index-to-image mapping.
	''' </summary>
	Private Sub cmbLineStyle_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbLineStyle.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmbContourStyle_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbContourStyle.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmbContourStyle2_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbContourStyle2.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmbTickStyle_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbTickStyle.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmbSubAxisStyle_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbSubAxisStyle.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmbContour3D_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbContour3D.SelectedIndexChanged
		UpdateContour3D()
	End Sub
	
	''' <summary>
	''' Called whenever the 3D contour choice changes, including the default set in the constructor.
	''' </summary>
	Private Sub UpdateContour3D()
		'cmbContour3D = 0 (なし)
		'           = 1 (輪郭線)
		'           = 2 (塗りつぶし)
		Dim bval As Boolean
        ' Any contour mode, outline or fill, enables the contour line style, width and colour
        ' controls.
        bval = (cmbContour3D.SelectedIndex > 0)
		cmbContourStyle.Enabled = bval
		txtContourWidth.Enabled = bval
		chkContourColor.Enabled = bval
		colContourColor.Enabled = bval
		' Fill mode (2) disables the point counts and plot style and forces style 0, mesh. If that
		' changes the index, it raises cmbPlotStyle_SelectedIndexChanged and so UpdateControls.
		bval = (cmbContour3D.SelectedIndex <> 2)
		txtPoints.Enabled = bval
		txtPoints2.Enabled = bval
		cmbPlotStyle.Enabled = bval
		If bval = False Then
			cmbPlotStyle.SelectedIndex = 0
			cmbPlotStyle.BackColor = System.Drawing.SystemColors.Control
		Else
			cmbPlotStyle.BackColor = System.Drawing.SystemColors.Window
		End If
    End Sub
	
	Private Sub cmbContourFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbContourFloor.SelectedIndexChanged
		UpdateContourFloor()
	End Sub
	
	''' <summary>
	''' Unlike the 3D version, floor modes never touch the point counts or plot style.
	''' </summary>
	Private Sub UpdateContourFloor()
		'cmbContourFloor = 0 (なし)
		'           = 1 (輪郭線)
		'           = 2 (塗りつぶし)
		'           = 3 (単純投影)
		Dim bval As Boolean
        ' Every non-zero floor mode, simple projection included, enables the floor contour line
        ' controls.
        bval = (cmbContourFloor.SelectedIndex > 0)
		cmbContourStyle2.Enabled = bval
		txtContourWidth2.Enabled = bval
		chkContourColor2.Enabled = bval
		colContourColor2.Enabled = bval
    End Sub
	
	Private Sub cmbPlotStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPlotStyle.SelectedIndexChanged
		UpdateControls()
	End Sub
	
	''' <summary>
	''' Enables colour slots 0 to isel+1, which is colour count minus one. For example, choosing "4"
	''' gives isel 2, so slots 0 to 3 are enabled and 4 to 6 are disabled.
	''' </summary>
	Private Sub cmbNumColorMap_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumColorMap.SelectedIndexChanged
		Dim isel, I As Integer
		isel = Me.cmbNumColorMap.SelectedIndex
		For I = 0 To 6
			Me.colMap(I).Enabled = (I <= isel + 1)
		Next 
	End Sub
	
	Private Sub cmb3DPointX_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmb3DPointX.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmb3DPointY_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmb3DPointY.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	Private Sub cmb3DPointZ_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmb3DPointZ.DrawItem
		Select Case e.Index
			Case 0
				   DrawButtonImage(e, My.Resources.LS_SOLID, System.Drawing.Color.White)
			Case 1
				   DrawButtonImage(e, My.Resources.LS_DASH, System.Drawing.Color.White)
			Case 2
				   DrawButtonImage(e, My.Resources.LS_DOT, System.Drawing.Color.White)
			Case 3
				   DrawButtonImage(e, My.Resources.LS_DASHDOT, System.Drawing.Color.White)
			Case 4
				   DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, System.Drawing.Color.White)
		End Select
	End Sub
	
	''' <summary>
	''' From here on, the handlers that test bLoaded respond to events; those raised during
	''' construction were ignored.
	''' </summary>
	Private Sub frmFuncXYZ_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bLoaded = True
	End Sub
	
	''' <summary>
	''' Unlike the Click handler, this one returns before Load has run. Otherwise it follows the
	''' same crossing rule between type 0 and types 1 and 2, with its own nPrevTypeOnCheck; for
	''' example, 1 to 2 never prompts, but 0 to 1 does.
	''' </summary>
	Private Sub optDataType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDataType_0.CheckedChanged, optDataType_1.CheckedChanged, optDataType_2.CheckedChanged
		If bLoaded = False Then Exit Sub
		Dim Index As Integer
		For Index = 0 To 2
			If optDataType(Index) Is eventSender Then Exit For
		Next
		If Me.Visible Then
			If (Index = 0 And nPrevTypeOnCheck > 0) Or (Index > 0 And nPrevTypeOnCheck = 0) Then
				' With bTypeChange False, a change across the boundary exits here. nPrevTypeOnCheck
				' keeps the old index and UpdateControls is not called.
				If bTypeChange = False Then Exit Sub
				' As in the Click handler, the prompt appears only when DataObj exists, and OK
				' discards it.
				If DataObj Is Nothing = False Then
					If GMsgBox("プロットの種類を変更すると既存のデータは破棄されます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then
						' On Cancel the previous option is checked again, the data is kept and
						' nPrevTypeOnCheck is not updated.
						optDataType(nPrevTypeOnCheck).Checked = True
						Exit Sub
					Else
						DataObj = Nothing
					End If
				End If
			End If
		End If
		nPrevTypeOnCheck = Index
		UpdateControls()
	End Sub
End Class
