' Adds geometric construction commands to the main form. One draws an ellipse as a closed cubic
' Bézier that uses a selected two-point line as one axis and touches the vertical guide. The
' others work on a selected triangle and draw its incircle, its circumcircle, one chosen excircle,
' or three segments from the vertices to the incenter. Each command first checks the active figure
' (MfActive) and shows a GMsgBox and returns when it is unsuitable. It then computes in Double and
' builds a new MfMake, styled from MfTemplate or made by MakeCircle. Finally it calls SetUndo,
' inserts the result next to the source figure, redraws and sets bEditFlag.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'楕円（ベジェ曲線）
	Private Sub DoMenuPlaceEllipseVert()
		
		Dim dUnitX, dUnitY As Double
		Dim dCenterX, dCenterY As Double
		
		' bEnable = True marks the selection as unusable; it stays False only for a line figure
		' holding exactly two points.
		Dim bEnable As Boolean
		Dim sMsg As String
		
		If MfActive Is Nothing Then
			bEnable = True
		ElseIf MfActive.FigType <> FigTypeConstants.FIG_LINE Then 
			bEnable = True
		ElseIf MfActive.DataCount <> 2 Then 
			bEnable = True
		End If
		
		sMsg = "このコマンドは始点と終点のみからなる直線オブジェクトを短軸または長軸として垂直ガイド線に接する楕円（ベジェ曲線）を描きます。<BR>"
		
		If bEnable Then
			GMsgBox(sMsg & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		If pubGuideShow = False Then
			GMsgBox(sMsg & "ガイド線を表示してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		With MfActive
			Dim dStartX As Double = .StartX
			Dim dStartY As Double = .StartY
			Dim dTermX As Double = .TermX
			Dim dTermY As Double = .TermY
			
			' A product of zero or below means an endpoint is on the guide or the endpoints
			' straddle it, e.g. x = 3 and 7 with the guide at 5 give (−2)(2) = −4. Requiring both
			' on one side also keeps the center off the guide, so the starting upper bound below
			' is positive.
			If (dStartX - pubGuideX) * (dTermX - pubGuideX) <= 0 Then
				GMsgBox(sMsg & "直線オブジェクトと垂直ガイド線が交わっているので、垂直ガイド線に接するような楕円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
				Exit Sub
			End If
			
			' A horizontal line gives Sin(angle) = 0, which the starting bound below would divide
			' by.
			If dStartY = dTermY Then
				GMsgBox(sMsg & "直線オブジェクトが水平なので、これを軸に垂直ガイド線に接するような楕円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
				Exit Sub
			End If
			
			'center
			dCenterX = (dStartX + dTermX) / 2
			dCenterY = (dStartY + dTermY) / 2
			
			Dim dAngle As Double
			Dim dHoriCos As Double
			Dim dHoriSin As Double
			' The line's angle sets the ellipse's rotation: local (u, v) maps to center + (u·cos −
			' v·sin, u·sin + v·cos), with u along the selected line.
			dAngle = Math.Atan2(dTermY - dStartY, dTermX - dStartX)
			dHoriCos = Math.Cos(dAngle)
			dHoriSin = Math.Sin(dAngle)
			
			Dim dSemiMajor As Double
			Dim dMinorLow As Double
			Dim dDistance As Double
			Dim dSemiMinor As Double
			
			' The selected line is one full axis, so its half-length is the semi-axis along u; the
			' semi-axis along v is searched for below.
			dSemiMajor = Math.Sqrt((dStartX - dTermX) ^ 2 + (dStartY - dTermY) ^ 2) / 2
			dMinorLow = 0
			' Starting upper bound: the v-axis tip at v = b lies at x offset −b·sin(angle), so it
			' reaches the guide when b = |guideX − centerX| / |sin(angle)|. Example: center x 10,
			' guide 4, line at 90 degrees gives 6. dMinorLow = 0 is the lower bound.
			dDistance = Math.Abs((pubGuideX - dCenterX) / Math.Sin(dAngle))
			
			Dim myR As Double
			
			Dim dTempX As Double
			Dim dTempY As Double
			Dim dOldMinor As Double
			
			Dim nPt As Long
			Dim nCount As Long
	
			' 8·Atan(1) is 2π, so the samples below go once around the whole ellipse despite the
			' variable's name.
			Dim const_pi As Double = 8 * Math.Atan(1)
			' Bisection on the v semi-axis: each pass tries the midpoint of [dMinorLow,
			' dDistance]. If any sampled point falls on the far side of the guide from the center,
			' the midpoint becomes the new upper bound; otherwise it becomes the new lower bound.
			' dSemiMinor starts at 0, and the loop ends once the midpoint no longer changes in
			' Double precision.
			Do
				dOldMinor = dSemiMinor
				dSemiMinor = (dMinorLow + dDistance) / 2
				If dSemiMinor = dOldMinor Then
					Exit Do
				End If
				
				' About ten samples per unit of a + b, so larger ellipses are tested more densely.
				nPt = CInt2(10 * (dSemiMajor + dSemiMinor))
				For nCount = 0 To nPt - 1
					dTempX = dSemiMajor * Math.Cos(nCount * const_pi / nPt)
					dTempY = dSemiMinor * Math.Sin(nCount * const_pi / nPt)
					' The sampled point's x minus guideX, times the center's x minus guideX, is
					' negative only when the point has crossed to the other side of the guide.
					myR = (dCenterX + dTempX * dHoriCos - dTempY * dHoriSin - pubGuideX) * (dCenterX - pubGuideX)
					If myR < 0 Then
						dDistance = dSemiMinor
						Exit For
					End If
				Next 
				' nCount reaches nPt only if the For ran to its end with no crossing, which raises
				' the lower bound.
				If nCount = nPt Then
					dMinorLow = dSemiMinor
				End If
			Loop 
			
			Dim n As MfMake
			n = New MfMake
			' The new figure takes the current template style before its type and points are set.
			CopyStyle(n, MfTemplate)
			
			With n
				' Twelve points follow in local (u, v), mapped through the same rotation. There is
				' an anchor at each axis tip, going counterclockwise from (+a, 0), with two
				' control points between anchors, giving four cubic segments. dDistance, the
				' converged bound, serves as the v semi-axis.
				.FigType = FigTypeConstants.FIG_CURVE
				.FundType = "bezier"
				
				'center->right
				dUnitX = dSemiMajor
				dUnitY = 0
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				' 0.5522847498 is the usual factor for a cubic Bézier approximating a quarter
				' circle, applied separately along each axis; e.g. a = 10 puts the control at u =
				' 5.52.
				dUnitY = dDistance * 0.5522847498
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = dSemiMajor * 0.5522847498
				dUnitY = dDistance
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = 0
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = -dSemiMajor * 0.5522847498
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = -dSemiMajor
				dUnitY = dDistance * 0.5522847498
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitY = 0
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitY = -dDistance * 0.5522847498
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = -dSemiMajor * 0.5522847498
				dUnitY = -dDistance
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = 0
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = dSemiMajor * 0.5522847498
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				dUnitX = dSemiMajor
				dUnitY = -dDistance * 0.5522847498
				.AddData(CSng(dCenterX + dUnitX * dHoriCos - dUnitY * dHoriSin), CSng(dCenterY + dUnitX * dHoriSin + dUnitY * dHoriCos))
				
				'close path#
				.AddData(n(0), .DataY(0))
				
				' The repeated first point added just above closes the last segment back to (+a,
				' 0) before the figure is marked closed.
				.Closed = True
				.CalcPoints(False)
			End With
			
			'undo
			SetUndo(Nothing)
			'add
			AddMfItemBefore(n, MfActive)
			' The ellipse was inserted before the selected line with AddMfItemBefore, after
			' SetUndo.
			Redraw(False)
			bEditFlag = True
		End With
	End Sub

	Private Sub MenuDrawInnerCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDrawInnerCircle.Click
		pubDialogTitle = GetMenuName(MenuDrawInnerCircle)
		DoMenuPlaceCircTriangle()
		pubDialogTitle = ""
	End Sub
	
	''' <summary>
	''' Draws the incircle of the selected triangle: its center is the incenter, and its radius is
	''' the distance from there to side P1P2.
	''' </summary>
	Private Sub DoMenuPlaceCircTriangle()
		Dim bEnable As Boolean
		Dim mySelectF As MfMake
		Dim n As MfMake
		
		If MfActive Is Nothing Then
			bEnable = True
		Else
			' A group whose FundType is empty and which has exactly one child is looked through to
			' that child; with any other child count mySelectF stays Nothing and the command is
			' refused. Children is indexed from 1.
			If MfActive.FigType = FigTypeConstants.FIG_GROUP And MfActive.FundType = "" Then
				If MfActive.ChildrenCount = 1 Then
					mySelectF = MfActive.Children.Item(1)
				End If
			Else
				mySelectF = MfActive
			End If
			
			If mySelectF Is Nothing Then
				bEnable = True
			Else
				With mySelectF
					' Accepted shapes are a fundamental triangle (triup, tridown, trileft,
					' triright) or a line of four points whose last repeats the first, i.e. a
					' closed three-vertex outline. Anything else sets bEnable, which here means
					' reject.
					If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
						Select Case .FundType
							Case "triup", "tridown", "trileft", "triright"
								bEnable = False
							Case Else
								bEnable = True
						End Select
					ElseIf .FigType <> FigTypeConstants.FIG_LINE Then 
						bEnable = True
					ElseIf .DataCount <> 4 Then 
						bEnable = True
					ElseIf mySelectF(0) <> mySelectF(3) Or .DataY(0) <> .DataY(3) Then 
						bEnable = True
					End If
				End With
			End If
		End If
		If bEnable Then
			'miss#
			GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に内接円を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		Dim iX1, iY1 As Double
		Dim iX2, iY2 As Double
		Dim iX3, iY3 As Double
		
		With mySelectF
			' Fundamental triangles supply their vertices through the matching GetTriangle call,
			' which fills the six variables.
			If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				Select Case .FundType
					Case "triup"
						.GetTriangleUp(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "tridown"
						.GetTriangleDown(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "trileft"
						.GetTriangleLeft(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "triright"
						.GetTriangleRight(iX1, iY1, iX2, iY2, iX3, iY3)
				End Select
			Else
				' For the line case the first three data points are the vertices; mySelectF(0) is
				' read together with DataY(0) as the first point.
				iX1 = mySelectF(0)
				iY1 = .DataY(0)
				iX2 = mySelectF(1)
				iY2 = .DataY(1)
				iX3 = mySelectF(2)
				iY3 = .DataY(2)
			End If
		End With
		
		Dim length1, length2, length3 As Double
		' length1, length2 and length3 are the sides opposite P1, P2 and P3.
		length1 = Math.Sqrt((iX2 - iX3) * (iX2 - iX3) + (iY2 - iY3) * (iY2 - iY3))
		length2 = Math.Sqrt((iX3 - iX1) * (iX3 - iX1) + (iY3 - iY1) * (iY3 - iY1))
		length3 = Math.Sqrt((iX1 - iX2) * (iX1 - iX2) + (iY1 - iY2) * (iY1 - iY2))
		
		Dim iCX, iCY As Double
		Dim r As Double
		' The incenter is the average of the vertices weighted by their opposite sides. Example:
		' (0,0), (4,0), (0,3) gives sides 5, 3, 4, perimeter 12, and center (3·4/12, 4·3/12) = (1,
		' 1).
		iCX = (length1 * iX1 + length2 * iX2 + length3 * iX3) / (length1 + length2 + length3)
		iCY = (length1 * iY1 + length2 * iY2 + length3 * iY3) / (length1 + length2 + length3)
		' The radius is the distance from the center to line P1P2. A vertical side is measured by
		' x difference; otherwise the point-to-line formula on y = mx + b is used. In the example
		' m = 0 and b = 0, so r = |−1| / 1 = 1.
		If iX1 = iX2 Then
			r = Math.Abs(iCX - iX1)
		Else
			Dim m As Double
			Dim b As Double
			m = (iY1 - iY2) / (iX1 - iX2)
			b = iY1 - m * iX1
			r = Math.Abs(m * iCX - iCY + b) / Math.Sqrt(m * m + 1)
		End If
		
		' Collinear vertices put the center on every side, which gives zero. Three coinciding
		' vertices give 0 / 0, which is NaN.
		If r = 0 Or Double.IsNaN(r) Then
			GMsgBox("内接円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
			Exit Sub
		End If
		' MakeCircle may return Nothing, in which case nothing is added and SetUndo is not called.
		n = MakeCircle(iCX, iCY, r)
		If n Is Nothing Then
			Exit Sub
		End If
		
		'undo
		SetUndo(Nothing)
		
		'add item
		AddMfItemAfter(n, mySelectF)
		
		' The incircle goes after the triangle with AddMfItemAfter, whereas the circumcircle and
		' excircle go before it.
		Redraw(False)
		bEditFlag = True
	End Sub
	
	Private Sub MenuDrawOuterCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDrawOuterCircle.Click
		pubDialogTitle = GetMenuName(MenuDrawOuterCircle)
		DoMenuPlaceCircTriangleOuter()
		pubDialogTitle = ""
	End Sub
	
	''' <summary>
	''' Draws the circumcircle: the center comes from determinant formulas on the vertex
	''' coordinates, and the radius is its distance to P1.
	''' </summary>
	Private Sub DoMenuPlaceCircTriangleOuter()
		
		Dim bEnable As Boolean
		Dim mySelectF As MfMake
		Dim n As MfMake
		
		If MfActive Is Nothing Then
			bEnable = True
		Else
			' Selection rules match the incircle command exactly.
			If MfActive.FigType = FigTypeConstants.FIG_GROUP And MfActive.FundType = "" Then
				If MfActive.ChildrenCount = 1 Then
					mySelectF = MfActive.Children.Item(1)
				End If
			Else
				mySelectF = MfActive
			End If
			
			If mySelectF Is Nothing Then
				bEnable = True
			Else
				With mySelectF
					If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
						Select Case .FundType
							Case "triup", "tridown", "trileft", "triright"
								bEnable = False
							Case Else
								bEnable = True
						End Select
					ElseIf .FigType <> FigTypeConstants.FIG_LINE Then 
						bEnable = True
					ElseIf .DataCount <> 4 Then 
						bEnable = True
					ElseIf mySelectF(0) <> mySelectF(3) Or .DataY(0) <> .DataY(3) Then 
						bEnable = True
					End If
				End With
			End If
		End If
		If bEnable Then
			'miss#
			GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に外接円を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		Dim iX1, iY1 As Double
		Dim iX2, iY2 As Double
		Dim iX3, iY3 As Double
		
		With mySelectF
			If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				Select Case .FundType
					Case "triup"
						.GetTriangleUp(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "tridown"
						.GetTriangleDown(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "trileft"
						.GetTriangleLeft(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "triright"
						.GetTriangleRight(iX1, iY1, iX2, iY2, iX3, iY3)
				End Select
			Else
				iX1 = mySelectF(0)
				iY1 = .DataY(0)
				iX2 = mySelectF(1)
				iY2 = .DataY(1)
				iX3 = mySelectF(2)
				iY3 = .DataY(2)
			End If
		End With
		
		Dim length1, length2, length3 As Double
		Dim sizeB As Double
		Dim sizeC As Double
		Dim sizeA As Double
		Dim iCX, iCY As Double
		
		length1 = Math.Sqrt((iX2 - iX3) * (iX2 - iX3) + (iY2 - iY3) * (iY2 - iY3))
		length2 = Math.Sqrt((iX3 - iX1) * (iX3 - iX1) + (iY3 - iY1) * (iY3 - iY1))
		length3 = Math.Sqrt((iX1 - iX2) * (iX1 - iX2) + (iY1 - iY2) * (iY1 - iY2))
		
		' sizeB and sizeC are the same cross product with opposite signs, zero exactly when the
		' vertices are collinear; they divide the x and y formulas below.
		sizeB = (iX2 - iX1) * (iY3 - iY2) - (iX2 - iX3) * (iY1 - iY2)
		sizeC = (iY2 - iY1) * (iX3 - iX2) - (iY2 - iY3) * (iX1 - iX2)
		sizeA = iX1 * iX1 + iY1 * iY1
		' length1 and length2 are reused here as |P2|² and |P3|², with sizeA = |P1|².
		length1 = iX2 * iX2 + iY2 * iY2
		length2 = iX3 * iX3 + iY3 * iY3
		
		' The check comes before the division below, so collinear or coinciding vertices end with
		' a failure message.
		If sizeB = 0 Or sizeC = 0 Then
			GMsgBox("外接円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
			Exit Sub
		End If
		
		' Example: (0,0), (4,0), (0,3) gives sizeB = 12, sizeC = −12, |P2|² = 16 and |P3|² = 9. So
		' x = 48/24 = 2 and y = (−64 + 28)/(−24) = 1.5, and r below is 2.5.
		iCX = ((iY3 - iY2) * (length1 - sizeA) - (iY1 - iY2) * (length1 - length2)) / 2 / sizeB
		iCY = ((iX3 - iX2) * (length1 - sizeA) - (iX1 - iX2) * (length1 - length2)) / 2 / sizeC
		
		Dim r As Double
		r = Math.Sqrt((iX1 - iCX) * (iX1 - iCX) + (iY1 - iCY) * (iY1 - iCY))
		
		n = MakeCircle(iCX, iCY, r)
		If n Is Nothing Then
			Exit Sub
		End If
		
		' The fill is set to transparent whatever the template says, and the circle goes in before
		' the triangle.
		n.FillStyle = FillStyleConstants.FSTransparent
		
		'undo
		SetUndo(Nothing)
		'add item
		AddMfItemBefore(n, mySelectF)
		
		Redraw(False)
		bEditFlag = True
	End Sub
	
	Private Sub MenuDrawSideCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDrawSideCircle.Click
		pubDialogTitle = GetMenuName(MenuDrawSideCircle)
		DoMenuPlaceCircTriangleExt()
		pubDialogTitle = ""
	End Sub
	
	''' <summary>
	''' Draws the excircle tangent to side P1P2 once the user's chosen vertex has been rotated into
	''' P3. The center is found with P3 moved to the origin and shifted back at the end.
	''' </summary>
	Private Sub DoMenuPlaceCircTriangleExt()
		
		Dim bEnable As Boolean
		Dim mySelectF As MfMake
		Dim n As MfMake
		
		If MfActive Is Nothing Then
			bEnable = True
		Else
			If MfActive.FigType = FigTypeConstants.FIG_GROUP And MfActive.FundType = "" Then
				If MfActive.ChildrenCount = 1 Then
					mySelectF = MfActive.Children.Item(1)
				End If
			Else
				mySelectF = MfActive
			End If
			
			If mySelectF Is Nothing Then
				bEnable = True
			Else
				With mySelectF
					If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
						Select Case .FundType
							Case "triup", "tridown", "trileft", "triright"
								bEnable = False
							Case Else
								bEnable = True
						End Select
					ElseIf .FigType <> FigTypeConstants.FIG_LINE Then 
						bEnable = True
					ElseIf .DataCount <> 4 Then 
						bEnable = True
					ElseIf mySelectF(0) <> mySelectF(3) Or .DataY(0) <> .DataY(3) Then 
						bEnable = True
					End If
				End With
			End If
		End If
		If bEnable Then
			'miss#
			GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に傍接円を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		Dim iX1, iY1 As Double
		Dim iX2, iY2 As Double
		Dim iX3, iY3 As Double
		
		With mySelectF
			If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				Select Case .FundType
					Case "triup"
						.GetTriangleUp(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "tridown"
						.GetTriangleDown(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "trileft"
						.GetTriangleLeft(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "triright"
						.GetTriangleRight(iX1, iY1, iX2, iY2, iX3, iY3)
				End Select
			Else
				iX1 = mySelectF(0)
				iY1 = .DataY(0)
				iX2 = mySelectF(1)
				iY2 = .DataY(1)
				iX3 = mySelectF(2)
				iY3 = .DataY(2)
			End If
		End With
		
		' Compares the cross product of P1→P2 and P1→P3; equality means collinear vertices, which
		' have no excircle.
		If (iX2 - iX1) * (iY3 - iY1) = (iY2 - iY1) * (iX3 - iX1) Then
			GMsgBox("傍接円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
			Exit Sub
		End If
		
		Dim Answer As Integer
		' ChooseBox returns the chosen item's index: 0, 1 and 2 pick a vertex, and the cancel item
		' or any other value returns.
		Answer = ChooseBox(Nothing, New Object() {"1つめの点に対して傍接円を描画(&1)*", "2つめの点に対して傍接円を描画(&2)", "3つめの点に対して傍接円を描画(&3)", "キャンセル#"})
		
		Dim iX4 As Double
		Dim iY4 As Double
		
		' Each case rotates the vertices so the chosen one ends up in P3. Choice 0 gives (P1, P2,
		' P3) = (old P2, old P3, old P1), choice 1 gives (old P3, old P1, old P2), and choice 2
		' keeps the order.
		Select Case Answer
			Case 0
				iX4 = iX3
				iY4 = iY3
				iX3 = iX1
				iY3 = iY1
				iX1 = iX2
				iY1 = iY2
				iX2 = iX4
				iY2 = iY4
			Case 1
				iX4 = iX3
				iY4 = iY3
				iX3 = iX2
				iY3 = iY2
				iX2 = iX1
				iY2 = iY1
				iX1 = iX4
				iY1 = iY4
			Case 2
				'none
			Case Else
				Exit Sub
		End Select
		
		' Shifts so P3 is the origin; iX3 and iY3 stay unchanged and are added back when the
		' circle is made.
		iX1 = iX1 - iX3
		iY1 = iY1 - iY3
		iX2 = iX2 - iX3
		iY2 = iY2 - iY3
		
		Dim length1, length2, length3 As Double
		Dim sizeA As Double
		Dim sizeB As Double
		Dim sizeC As Double
		Dim iCX, iCY As Double
		Dim m As Double
		Dim b As Double
		
		' length1 and length2 form the vector from P1 to P2. length3 = |P1| and m = |P2| are the
		' sides meeting at P3, and sizeA = |P1P2| is the side opposite it.
		length1 = iX2 - iX1
		length2 = iY2 - iY1
		
		length3 = Math.Sqrt(iX1 * iX1 + iY1 * iY1)
		m = Math.Sqrt(iX2 * iX2 + iY2 * iY2)
		sizeA = Math.Sqrt(length1 * length1 + length2 * length2)
		' The center lies on the line y·sizeB = (m·x1 − length3·x2)·x through the origin, which is
		' perpendicular to P1/|P1| − P2/|P2|, i.e. the bisector of the angle at P3. A second
		' linear condition in P1, the side vector and the lengths fixes the point on it.
		sizeB = length3 * iY2 - m * iY1
		' When sizeB is zero that line is the y axis, so x is 0 and y comes from the second
		' condition alone.
		If sizeB = 0 Then
			iCX = 0
			iCY = (-sizeA * iX1 * iX1 - sizeA * iY1 * iY1 + length3 * length1 * iX1 + length3 * length2 * iY1) / (length3 * length2 - sizeA * iY1)
		Else
			' Otherwise the two conditions are solved by elimination, with sizeC as the combined
			' denominator.
			sizeC = (m * iX1 - length3 * iX2) * (length3 * length2 - sizeA * iY1) - (sizeA * iX1 - length3 * length1) * (length3 * iY2 - m * iY1)
			iCX = (length3 * iX1 * length1 + length3 * iY1 * length2 - sizeA * iX1 * iX1 - sizeA * iY1 * iY1) * (length3 * iY2 - m * iY1) / sizeC
			iCY = (m * iX1 - length3 * iX2) * iCX / sizeB
		End If
		
		Dim r As Double
		' The radius is the distance from the center to line P1P2 in the shifted frame, using the
		' same vertical-side split as the incircle.
		If iX1 = iX2 Then
			r = Math.Abs(iCX - iX1)
		Else
			m = (iY1 - iY2) / (iX1 - iX2)
			b = iY1 - m * iX1
			r = Math.Abs(m * iCX - iCY + b) / Math.Sqrt(m * m + 1)
		End If
		
		' A zero radius ends the command with a failure message.
		If r = 0 Then
			GMsgBox("傍接円は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
			Exit Sub
		End If
		
		' Adding P3 back returns the center to drawing coordinates.
		n = MakeCircle(iX3 + iCX, iY3 + iCY, r)
		If n Is Nothing Then
			Exit Sub
		End If
		
		'undo
		SetUndo(Nothing)
		
		'add item
		AddMfItemBefore(n, mySelectF)
		
		Redraw(False)
		bEditFlag = True
	End Sub
	
	'角の二等分線
	Private Sub MenuDrawInnerCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDrawInnerCenter.Click
		pubDialogTitle = GetMenuName(MenuDrawInnerCenter)
		DoMenuPlaceAngleLines()
		pubDialogTitle = ""
	End Sub
	
	''' <summary>
	''' Draws a segment from each vertex to the incenter, which is found as in the incircle command.
	''' Here the radius only serves to reject collinear (0) or coinciding (NaN) vertices.
	''' </summary>
	Private Sub DoMenuPlaceAngleLines()
		
		Dim bEnable As Boolean
		Dim mySelectF As MfMake
		Dim n As MfMake
		
		If MfActive Is Nothing Then
			bEnable = True
		Else
			If MfActive.FigType = FigTypeConstants.FIG_GROUP And MfActive.FundType = "" Then
				If MfActive.ChildrenCount = 1 Then
					mySelectF = MfActive.Children.Item(1)
				End If
			Else
				mySelectF = MfActive
			End If
			
			If mySelectF Is Nothing Then
				bEnable = True
			Else
				With mySelectF
					If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
						Select Case .FundType
							Case "triup", "tridown", "trileft", "triright"
								bEnable = False
							Case Else
								bEnable = True
						End Select
					ElseIf .FigType <> FigTypeConstants.FIG_LINE Then 
						bEnable = True
					ElseIf .DataCount <> 4 Then 
						bEnable = True
					ElseIf mySelectF(0) <> mySelectF(3) Or .DataY(0) <> .DataY(3) Then 
						bEnable = True
					End If
				End With
			End If
		End If
		If bEnable Then
			'miss#
			GMsgBox("このコマンドは単一の直線オブジェクトで描いた三角形に内心（内角の二等分線の交点）を描きます。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		Dim iX1, iY1 As Double
		Dim iX2, iY2 As Double
		Dim iX3, iY3 As Double
		
		With mySelectF
			If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				Select Case .FundType
					Case "triup"
						.GetTriangleUp(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "tridown"
						.GetTriangleDown(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "trileft"
						.GetTriangleLeft(iX1, iY1, iX2, iY2, iX3, iY3)
					Case "triright"
						.GetTriangleRight(iX1, iY1, iX2, iY2, iX3, iY3)
				End Select
			Else
				iX1 = mySelectF(0)
				iY1 = .DataY(0)
				iX2 = mySelectF(1)
				iY2 = .DataY(1)
				iX3 = mySelectF(2)
				iY3 = .DataY(2)
			End If
		End With
		
		Dim length1, length2, length3 As Double
		length1 = Math.Sqrt((iX2 - iX3) * (iX2 - iX3) + (iY2 - iY3) * (iY2 - iY3))
		length2 = Math.Sqrt((iX3 - iX1) * (iX3 - iX1) + (iY3 - iY1) * (iY3 - iY1))
		length3 = Math.Sqrt((iX1 - iX2) * (iX1 - iX2) + (iY1 - iY2) * (iY1 - iY2))
		
		Dim iCX, iCY As Double
		Dim r As Double
		iCX = (length1 * iX1 + length2 * iX2 + length3 * iX3) / (length1 + length2 + length3)
		iCY = (length1 * iY1 + length2 * iY2 + length3 * iY3) / (length1 + length2 + length3)
		If iX1 = iX2 Then
			r = Math.Abs(iCX - iX1)
		Else
			Dim m As Double
			Dim b As Double
			m = (iY1 - iY2) / (iX1 - iX2)
			b = iY1 - m * iX1
			r = Math.Abs(m * iCX - iCY + b) / Math.Sqrt(m * m + 1)
		End If
		
		If r = 0 Or Double.IsNaN(r) Then
			GMsgBox("内心は描けません。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_FAIL, 0)
			Exit Sub
		End If
		
		'undo
		SetUndo(Nothing)
		
		'add item
		n = New MfMake
		CopyStyle(n, MfTemplate)
		With n
			.FigType = FigTypeConstants.FIG_LINE
			' A template with an invisible line style would leave the segments unseen, so it is
			' switched to solid; other styles are kept.
			If .LineStyle = LineStyleConstants.Invisible Then
				.LineStyle = LineStyleConstants.Solid
			End If
			' Each segment holds two data points, from one vertex to the incenter, and is inserted
			' after the triangle. SetUndo is called once, ahead of all three insertions.
			.AddData(iX1, iY1)
			.AddData(iCX, iCY)
			.CalcPoints(False)
		End With
		AddMfItemAfter(n, mySelectF)
		
		n = New MfMake
		CopyStyle(n, MfTemplate)
		With n
			.FigType = FigTypeConstants.FIG_LINE
			If .LineStyle = LineStyleConstants.Invisible Then
				.LineStyle = LineStyleConstants.Solid
			End If
			.AddData(iX2, iY2)
			.AddData(iCX, iCY)
			.CalcPoints(False)
		End With
		AddMfItemAfter(n, mySelectF)
		
		n = New MfMake
		CopyStyle(n, MfTemplate)
		With n
			.FigType = FigTypeConstants.FIG_LINE
			If .LineStyle = LineStyleConstants.Invisible Then
				.LineStyle = LineStyleConstants.Solid
			End If
			.AddData(iX3, iY3)
			.AddData(iCX, iCY)
			.CalcPoints(False)
		End With
		AddMfItemAfter(n, mySelectF)
		
		'drawing
		Redraw(False)
		bEditFlag = True
		
		' The segments stop at the incenter; the message points the user to the command that
		' extends them to the triangle's sides.
		GMsgBox("角の二等分線を三角形の辺まで延長するには、延長したい線と三角形を選択して、メニューの<Blue>[頂点]→[直線の延長]→[閉鎖図形の境界線まで延長]</Col>コマンドを実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
		
	End Sub
	
	Private Sub MenuDrawOuterCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDrawOuterCenter.Click
		pubDialogTitle = GetMenuName(MenuDrawOuterCenter)
		DoMenuPlaceRightLines()
		pubDialogTitle = ""
	End Sub
End Class
