' Builds new figures from the active straight-line object and the guide cross: a bisector line,
' circles from a radius, a diameter, three points or a tangent, half circles, and an ellipse
' touching a horizontal guide. Each menu handler puts the menu caption in pubDialogTitle, runs its
' Do routine, and clears the title afterwards. The Do routines check MfActive and
' pubGuideX/pubGuideY, derive a centre and size, and the circle commands let MakeCircle ask which
' kind of curve to build. Each new MfMake takes MfTemplate's style, SetUndo runs before it is
' inserted, and then Redraw runs and bEditFlag is set.
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
#Region "メニュー選択処理"
	
	''' <summary>
	''' Adds a line across the canvas. At a vertex of MfActive lying exactly on the guide cross it
	''' is the bisector of the angle there; at a segment midpoint on the cross it is that segment's
	''' perpendicular bisector. At an open end point with no linked neighbour it is the
	''' perpendicular to the end segment.
	''' </summary>
	Private Sub DoMenuBisector()
		
		'選択されたオブジェクトの頂点に対してガイド線が指定されているか検査
		
		Const MsgStr As String = "このコマンドはアクティブな直線オブジェクトの頂点における角の二等分線または中点における線分の垂直二等分線を描きます。<BR>" & _
		"直線オブジェクトを選択した後、<Blue>F9</Col> または <Blue>Ctrl+F9</Col>" & _
		" でガイド線を頂点または中点に移動してから実行してください。"
		' Kept between calls; once frmMsgBox.Checked comes back True after the trimming hint, the
		' hint is not shown again.
		Static DM_ItemOrderedOrAdded As Boolean
		
		Dim mf1 As MfMake
		Dim X0, Y0 As Double
		
		If MfActive Is Nothing Or pubGuideShow = False Then
			GMsgBox(MsgStr, MsgBoxStyle.Information)
			Exit Sub
		End If
		
		Dim Index As Integer
		Dim DataNum As Integer
		Dim NoOfVertex As Integer
		Dim X1, Y1 As Double
		Dim X2, Y2 As Double
		Dim Len1, Len2, A, B As Double
		Dim Slope, XCept As Double
		Dim Pt(1), Ps(1) As Double
		Dim IndexCount As Integer
		Dim bVertical As Boolean
		Dim bVertex As Boolean
		
		With MfActive
			DataNum = .DataCount
			' Vertices are matched by exact equality with the guide position, so the guide must
			' already sit on the point. Exit For leaves Index on the first match, and the case
			' code below relies on that.
			For Index = 0 To DataNum - 1
				If .DataX(Index) = pubGuideX And .DataY(Index) = pubGuideY Then
					NoOfVertex = 1
					Exit For
				End If
			Next 
			
			If NoOfVertex = 0 Then
				' Only tried when no vertex matched; there are DataNum - 1 segment midpoints, and
				' Index again ends on the match.
				For Index = 0 To DataNum - 2
					If .DataMidX(Index) = pubGuideX And .DataMidY(Index) = pubGuideY Then
						NoOfVertex = 2
						Exit For
					End If
				Next 
			End If
			
			Select Case NoOfVertex
				Case 0
					GMsgBox(MsgStr, MsgBoxStyle.Information)
					Exit Sub
				' An end point counts as open only if the object is not closed and has no linked
				' object on that side; the end segment then runs from that point to its neighbour.
				Case 1
					'直線オブジェクトの両端
					If Index = 0 And .MfPrev Is Nothing And .Closed = False Then
						X1 = .DataX(0)
						Y1 = .DataY(0)
						X2 = .DataX(1)
						Y2 = .DataY(1)
						bVertex = True
					End If
					
					If Index = (DataNum - 1) And .MfNext Is Nothing And .Closed = False Then
						X1 = .DataX(DataNum - 1)
						Y1 = .DataY(DataNum - 1)
						X2 = .DataX(DataNum - 2)
						Y2 = .DataY(DataNum - 2)
						bVertex = True
					End If
					
					If bVertex = True Then
						' The line is perpendicular to the end segment: a horizontal segment gives
						' a vertical line at X1, a vertical one a horizontal line at Y1, and
						' otherwise the slope is the negative reciprocal, e.g. end (0,0) with
						' neighbour (2,1) gives slope -2. XCept is the line's y value at x = 0.
						If Y1 = Y2 Then
							Pt(0) = X1
							Ps(0) = 0
							Pt(1) = X1
							Ps(1) = CanvasHeight
						ElseIf X1 = X2 Then 
							Pt(0) = 0
							Ps(0) = Y1
							Pt(1) = CanvasWidth
							Ps(1) = Y1
						Else
							Slope = -(X2 - X1) / (Y2 - Y1)
							XCept = Y1 - Slope * X1
							bVertical = True
						End If
					Else
						'交点の両側の他の頂点を求める
						If Index = 0 Then
							' A closed object with no previous link uses DataX(DataNum - 2) as the
							' point before vertex 0, not the last stored point; a linked object
							' uses the point before the last of MfPrev instead.
							If .MfPrev Is Nothing Then
								X1 = .DataX(DataNum - 2) - .DataX(0)
								Y1 = .DataY(DataNum - 2) - .DataY(0)
								X2 = .DataX(1) - .DataX(0)
								Y2 = .DataY(1) - .DataY(0)
							Else
								mf1 = .MfPrev
								X1 = mf1.DataX(mf1.DataCount - 2) - .DataX(0)
								Y1 = mf1.DataY(mf1.DataCount - 2) - .DataY(0)
								X2 = .DataX(1) - .DataX(0)
								Y2 = .DataY(1) - .DataY(0)
							End If
						ElseIf Index = (DataNum - 1) Then 
							' Mirrors the start case: the point after the last vertex is DataX(1)
							' of this object, or of MfNext when one is linked.
							If .MfNext Is Nothing Then
								X1 = .DataX(DataNum - 2) - .DataX(DataNum - 1)
								Y1 = .DataY(DataNum - 2) - .DataY(DataNum - 1)
								X2 = .DataX(1) - .DataX(DataNum - 1)
								Y2 = .DataY(1) - .DataY(DataNum - 1)
							Else
								mf1 = .MfNext
								X1 = .DataX(DataNum - 2) - .DataX(DataNum - 1)
								Y1 = .DataY(DataNum - 2) - .DataY(DataNum - 1)
								X2 = mf1.DataX(1) - .DataX(DataNum - 1)
								Y2 = mf1.DataY(1) - .DataY(DataNum - 1)
							End If
						Else
							'通常交点
							X1 = .DataX(Index - 1) - .DataX(Index)
							Y1 = .DataY(Index - 1) - .DataY(Index)
							X2 = .DataX(Index + 1) - .DataX(Index)
							Y2 = .DataY(Index + 1) - .DataY(Index)
						End If
						
						Len1 = Math.Sqrt(X1 * X1 + Y1 * Y1)
						Len2 = Math.Sqrt(X2 * X2 + Y2 * Y2)
						
						' A zero A means the bisector is vertical, so it is drawn through the
						' vertex from y = 0 to CanvasHeight; this branch also keeps A out of the
						' divisions below.
						If Len1 * Y2 = Len2 * Y1 Then
							Pt(0) = .DataX(Index)
							Ps(0) = 0
							Pt(1) = .DataX(Index)
							Ps(1) = CanvasHeight
						Else
							' (A, B) is the difference of the two unit vectors, scaled by
							' Len1·Len2 and turned by a right angle, so it points along the
							' bisector. (X0, Y0) is its unit form with X0 not negative, and the
							' slope is B / A. Example: a vertex at the origin with neighbour
							' vectors (-1,0) and (0,1) gives A = 1, B = -1 and slope -1, the
							' direction (-1,1).
							A = Len1 * Y2 - Len2 * Y1
							B = Len2 * X1 - Len1 * X2
							X0 = Math.Sqrt(A * A / (A * A + B * B))
							Y0 = B * X0 / A
							
							Slope = Y0 / X0
							XCept = .DataY(Index) - Slope * .DataX(Index)
							' A zero slope is drawn straight across the canvas; only sloped lines
							' are left to the edge clipping below, through bVertical.
							If Slope = 0 Then
								Pt(0) = 0
								Ps(0) = .DataY(Index)
								Pt(1) = CanvasWidth
								Ps(1) = .DataY(Index)
							Else
								bVertical = True
							End If
						End If
					End If
				' The vectors from the midpoint to the two segment ends are equal and opposite, so
				' the same formula yields a direction perpendicular to the segment. For
				' (0,0)-(4,2) with midpoint (2,1): A = 2√5, B = -4√5, slope -2.
				Case 2
					X1 = .DataX(Index) - .DataMidX(Index)
					Y1 = .DataY(Index) - .DataMidY(Index)
					X2 = .DataX(Index + 1) - .DataMidX(Index)
					Y2 = .DataY(Index + 1) - .DataMidY(Index)
					
					Len1 = Math.Sqrt(X1 * X1 + Y1 * Y1)
					Len2 = Math.Sqrt(X2 * X2 + Y2 * Y2)
					
					If Len1 * Y2 = Len2 * Y1 Then
						Pt(0) = .DataMidX(Index)
						Ps(0) = 0
						Pt(1) = .DataMidX(Index)
						Ps(1) = CanvasHeight
					Else
						A = Len1 * Y2 - Len2 * Y1
						B = Len2 * X1 - Len1 * X2
						X0 = Math.Sqrt(A * A / (A * A + B * B))
						Y0 = B * X0 / A
						
						Slope = Y0 / X0
						XCept = .DataMidY(Index) - Slope * .DataMidX(Index)
						If Slope = 0 Then
							Pt(0) = 0
							Ps(0) = .DataMidY(Index)
							Pt(1) = CanvasWidth
							Ps(1) = .DataMidY(Index)
						Else
							bVertical = True
						End If
					End If
			End Select
		End With
		
		'キャンバス内に入っている座標を得る
		If bVertical = True Then
			' Collects where the line crosses the canvas edges: left (x = 0), right, top (y = 0)
			' and bottom, in that order. A corner is taken as a left or right crossing only.
			If 0 <= XCept And XCept <= CanvasHeight Then
				Pt(IndexCount) = 0
				Ps(IndexCount) = XCept
				IndexCount = IndexCount + 1
			End If
			' Y0 is the line's y at the right edge; X0 below is its x at the top and then at the
			' bottom edge. The IndexCount test keeps no more than two crossings.
			Y0 = Slope * CanvasWidth + XCept
			If 0 <= Y0 And Y0 <= CanvasHeight Then
				If IndexCount <= 1 Then
					Pt(IndexCount) = CanvasWidth
					Ps(IndexCount) = Y0
					IndexCount = IndexCount + 1
				End If
			End If
			X0 = -XCept / Slope
			If 0 < X0 And X0 < CanvasWidth Then
				If IndexCount <= 1 Then
					Pt(IndexCount) = X0
					Ps(IndexCount) = 0
					IndexCount = IndexCount + 1
				End If
			End If
			X0 = (CanvasHeight - XCept) / Slope
			If 0 < X0 And X0 < CanvasWidth Then
				If IndexCount <= 1 Then
					Pt(IndexCount) = X0
					Ps(IndexCount) = CanvasHeight
					IndexCount = IndexCount + 1
				End If
			End If
		End If
		
		' The result is a plain two-point FIG_LINE in the template style. An invisible template
		' line style is replaced by solid so that the new line shows.
		SetUndo()
		mf1 = New MfMake
		CopyStyle(mf1, MfTemplate)
		If mf1.LineStyle = LineStyleConstants.Invisible Then
			mf1.LineStyle = LineStyleConstants.Solid
		End If
		mf1.FigType = FigTypeConstants.FIG_LINE
		mf1.AddData(CSng(Pt(0)), CSng(Ps(0)))
		mf1.AddData(CSng(Pt(1)), CSng(Ps(1)))
		mf1.CalcPoints()
		
		AddMfItem(mf1)
		
		bEditFlag = True
		Redraw()
		If DM_ItemOrderedOrAdded = False Then
			frmMsgBox.SetFeedback()
			GMsgBox("直線オブジェクトの長さを調整するには、メニューの" & "<BLUE>" & "[頂点]→[ガイド線を基準にトリミング]</COL>を利用してください。", MsgBoxStyle.Information)
			DM_ItemOrderedOrAdded = frmMsgBox.Checked
		End If
	End Sub

	Private Sub MenuPutOnAxis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuPutOnAxis.Click
		pubDialogTitle = GetMenuName(MenuPutOnAxis)
		DoMenuPutOnAxis()
		pubDialogTitle = ""
	End Sub

	Private Sub MenuDrawCircleFromRadius_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawCircleFromRadius.Click
		pubDialogTitle = GetMenuName(MenuDrawCircleFromRadius)
		DoMenuPlaceCircByRadius()
		pubDialogTitle = ""
	End Sub

	''' <summary>
	''' Centred on the line's start point with its length as radius, e.g. a line from (1,1) to (4,5)
	''' gives radius 5.
	''' </summary>
	Private Sub DoMenuPlaceCircByRadius()
		
		' Anything other than a FIG_LINE with exactly two points jumps to the explanation message;
		' the other commands below check the same way.
		If MfActive Is Nothing Then
			GoTo ErrExit
		Else
			If MfActive.FigType <> FigTypeConstants.FIG_LINE Then
				GoTo ErrExit
			Else
				If MfActive.DataCount <> 2 Then
					GoTo ErrExit
				End If
			End If
		End If
		
		Dim Cx, Cy, Cr As Double
		Dim mf1 As MfMake
		
		With MfActive
			Cr = Math.Sqrt((.TermX - .StartX) ^ 2 + (.TermY - .StartY) ^ 2)
			Cx = .StartX
			Cy = .StartY
		End With
		
		mf1 = MakeCircle(Cx, Cy, Cr)
		
		' MakeCircle returns Nothing when the choice is cancelled; then no undo step is recorded
		' and nothing changes. The circle is inserted before MfActive.
		If Not mf1 Is Nothing Then
			SetUndo()
			AddMfItemBefore(mf1, MfActive)
			Redraw()
			bEditFlag = True
		End If
		Exit Sub
		
ErrExit: 
		GMsgBox("このコマンドは始点と終点のみからなる直線オブジェクトの始点を中心として、線分" & "の長さを半径とする円を描きます。" & "<BR>" & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
		
	End Sub

	''' <summary>
	''' Asks through ChooseBox which kind of circle to build and returns it styled from MfTemplate.
	''' It returns Nothing for the cancel choice or any other result.
	''' </summary>
	Private Function MakeCircle(ByVal cx As Double, ByVal cy As Double, ByVal cr As Double) As MfMake
		
		Dim mf1 As MfMake
		Const b1 As String = "ベジェ曲線で円を描画(&B)"
		Const c1 As String = "関数で円を描画(&F)"
		Const d1 As String = "基本図形で円を描画(&C)|" & "基本図形の円は、位置が少しずれることがあります。"
		Select Case ChooseBox(Nothing, b1 + "*", c1, d1, "キャンセル#")
			Case 0
				mf1 = New MfMake
				CopyStyle(mf1, MfTemplate)
				With mf1
					.FigType = FigTypeConstants.FIG_CURVE
					.FundType = "bezier"
					.AddBezierCircle(CSng(cx), CSng(cy), CSng(cr))
					' The point count is π·r truncated, e.g. 31 for radius 10.
					.PointStr = CStr(Int(Math.PI * cr))
					.CalcPoints()
				End With
			Case 1
				mf1 = New MfMake
				CopyStyle(mf1, MfTemplate)
				With mf1
					' A parametric unit circle with T from 0 to 2π over the range -1..1, placed
					' with SetDiagonal on the square from (cx - r, cy - r) to (cx + r, cy + r).
					' The point count is π·r passed through Limit with 32 and 1000.
					.FigType = FigTypeConstants.FIG_FUNC2
					.MinStr = "0"
					.MaxStr = "2*PI"
					.LimX1Str = "-1"
					.LimX2Str = "1"
					.LimY1Str = "-1"
					.LimY2Str = "1"
					.AutoRange = False
					.XFuncStr = "X=COS(T)"
					.YFuncStr = "Y=SIN(T)"
					.PointStr = CStr(Limit(CInt2(Math.PI * cr), 32, 1000))
					.Closed = True
					.SetDiagonal(CSng(cx - cr), CSng(cy - cr), CSng(cx + cr), CSng(cy + cr), False)
					.FuncRange()
					.CalcPoints()
				End With
			Case 2
				mf1 = New MfMake
				CopyStyle(mf1, MfTemplate)
				With mf1
					.FigType = FigTypeConstants.FIG_FUNDAMENTAL
					.FundType = "ellipse"
					' The far corner is one unit past the bounding square on each axis.
					.SetDiagonal(CSng(cx - cr), CSng(cy - cr), CSng(cx + cr + 1), CSng(cy + cr + 1), False)
					.CalcPoints()
				End With
			Case Else
				Return Nothing
		End Select
		Return mf1
	End Function

	Private Sub MenuDrawCircleFromDiameter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawCircleFromDiameter.Click
		pubDialogTitle = GetMenuName(MenuDrawCircleFromDiameter)
		DoMenuPlaceCircByDiameter()
		pubDialogTitle = ""
	End Sub

	Private Sub DoMenuPlaceCircByDiameter()
		If MfActive Is Nothing Then
			GoTo ErrExit
		Else
			If MfActive.FigType <> FigTypeConstants.FIG_LINE Then
				GoTo ErrExit
			Else
				If MfActive.DataCount <> 2 Then
					GoTo ErrExit
				End If
			End If
		End If
		
		Dim Cx, Cy, Cr As Double
		Dim mf1 As MfMake
		
		With MfActive
			Cx = .CenterX
			Cy = .CenterY
			' The radius is half the line's length; the centre comes from CenterX and CenterY.
			Cr = Math.Sqrt((.TermX - .StartX) ^ 2 + (.TermY - .StartY) ^ 2) / 2
		End With
		
		mf1 = MakeCircle(Cx, Cy, Cr)
		
		If Not mf1 Is Nothing Then
			SetUndo()
			AddMfItemBefore(mf1, MfActive)
			Redraw()
			bEditFlag = True
		End If
		Exit Sub
		
ErrExit: 
		GMsgBox("このコマンドは始点と終点のみからなる直線オブジェクトを直径とする円を描き" & "ます。" & "<BR>" & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
		
	End Sub

	Private Sub MenuDrawCircleGuide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawCircleGuide.Click
		pubDialogTitle = GetMenuName(MenuDrawCircleGuide)
		DoMenuPlaceCircTriPoints()
		pubDialogTitle = ""
	End Sub

	Private Sub DoMenuPlaceCircTriPoints()
		'ガイド線と始点・終点と同一円上にある円を追加する
		Dim Cx, Cy, X2, Y2, R1, R3 As Double
		Dim X4, Y4, R4 As Double

		Dim MsgStr As String
		MsgStr = "このコマンドはガイド線の交点と、始点と終点のみからなる直線オブジェクトの両端の3点を通る円を描きます。" & "<BR>"
		
		If MfActive Is Nothing Then
			GoTo ErrExit2
		Else
			If MfActive.FigType <> FigTypeConstants.FIG_LINE Then
				GoTo ErrExit2
			Else
				If MfActive.DataCount <> 2 Then
					GoTo ErrExit2
				End If
			End If
		End If
		
		If pubGuideShow = False Then
			GMsgBox(MsgStr & "ガイド線を表示した状態で実行してください。", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		' (X2,Y2) is the guide point P, (X4,Y4) the start S and (R3,R4) the end T.
		X2 = pubGuideX : Y2 = pubGuideY
		With MfActive
			X4 = .StartX : Y4 = .StartY
			R3 = .TermX : R4 = .TermY
		End With
		' This is the cross product of P - S and T - S. Zero means the three points lie on one
		' line, or two of them coincide, and no circle exists.
		If (X2 - X4) * (R4 - Y4) - (X4 - R3) * (Y4 - Y2) = 0 Then
			GMsgBox("ガイド線の交点と直線の両端が同一直線上にあるので3点を通る円は描け" & "ません。", , , My.Resources.MSG_FAIL)
			Exit Sub
		End If
		' Cx solves the two perpendicular-bisector equations. Cy then uses the bisector of P and
		' S, or that of P and T when P and S share a y value, so it never divides by zero.
		' Example: P = (0,0), S = (2,0), T = (0,2) gives Cx = 1, Cy = 1 and radius √2.
		Cx = ((X2 + X4) * (X2 - X4) * (R4 - Y4) - (X4 + R3) * (X4 - R3) * (Y4 - Y2) - (Y4 - Y2) * (Y2 - R4) * (R4 - Y4)) / 2 / ((X2 - X4) * (R4 - Y4) - (X4 - R3) * (Y4 - Y2))
		If Not Y4 = Y2 Then
			Cy = (Y2 + Y4 - (X2 + X4 - 2 * Cx) * (X2 - X4) / (Y4 - Y2)) / 2
		Else
			Cy = (Y2 + R4 - (X2 + R3 - 2 * Cx) * (X2 - R3) / (R4 - Y2)) / 2
		End If
		R1 = Math.Sqrt((X2 - Cx) ^ 2 + (Y2 - Cy) ^ 2)
		
		Dim Mf As MfMake
		Mf = MakeCircle(Cx, Cy, R1)
		
		If Not Mf Is Nothing Then
			SetUndo()
			AddMfItemBefore(Mf, MfActive)
			Redraw()
			bEditFlag = True
		End If
		Exit Sub
		
ErrExit2: 
		GMsgBox(MsgStr & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
		Exit Sub
	End Sub

	Private Sub MenuDrawCircleTangent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawCircleTangent.Click
		pubDialogTitle = GetMenuName(MenuDrawCircleTangent)
		DoMenuPlaceCircTangent()
		pubDialogTitle = ""
	End Sub

	''' <summary>
	''' Draws a circle centred on the guide cross whose radius is the distance from the cross to the
	''' infinite line through the active line's ends.
	''' </summary>
	Private Sub DoMenuPlaceCircTangent()
		
		Dim MsgStr As String
		
		MsgStr = "このコマンドはガイド線の交点を中心として、始点と終点のみからなる直線オブジェ" & "クト（またはその延長線）に接する円（ベジェ曲線）を描きます。" & "<BR>"
		
		If MfActive Is Nothing Then
			GoTo ErrExit2
		Else
			If MfActive.FigType <> FigTypeConstants.FIG_LINE Then
				GoTo ErrExit2
			Else
				If MfActive.DataCount <> 2 Then
					GoTo ErrExit2
				End If
			End If
		End If
		
		If pubGuideShow = False Then
			GMsgBox(MsgStr & "ガイド線を表示してから実行してください。", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		Dim X2, Y2 As Double
		Dim Mf As MfMake
		Dim A, B, C As Double
		Dim S1 As Double
		
		X2 = pubGuideX
		Y2 = pubGuideY
		' The line is written as A·x + B·y + C = 0, with the vertical and horizontal cases set
		' directly.
		With MfActive
			If .StartX = .TermX Then
				A = 1 : B = 0 : C = -.StartX
			ElseIf .StartY = .TermY Then 
				A = 0 : B = 1 : C = -.StartY
			Else
				A = .StartY - .TermY : B = -(.StartX - .TermX)
				C = -.StartX * (.StartY - .TermY) + .StartY * (.StartX - .TermX)
			End If
		End With
		
		' S1 is the distance from the point to the line. Example: the line (0,0)-(4,0) and a guide
		' at (1,3) give A = 0, B = 1, C = 0 and radius 3. Zero means the guide lies on the line.
		S1 = Math.Abs(A * X2 + B * Y2 + C) / Math.Sqrt(A * A + B * B)
		If S1 = 0 Then
			GMsgBox("ガイド線の交点が直線オブジェクト（またはその延長線）上にあるので、" & "線分に接する円は描けません。", , , My.Resources.MSG_FAIL)
			Exit Sub
		End If
		
		Mf = MakeCircle(X2, Y2, S1)
		
		If Not Mf Is Nothing Then
			SetUndo()
			' Unlike the other circle commands, the result is added with AddMfItem and not before
			' MfActive.
			AddMfItem(Mf)
			Redraw()
			bEditFlag = True
		End If
		Exit Sub
		
ErrExit2: 
		GMsgBox(MsgStr & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
		Exit Sub
	End Sub
	
	Private Sub MenuDrawHemicircle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawHemicircle.Click
		pubDialogTitle = GetMenuName(MenuDrawHemicircle)
		DoMenuPlaceHemisphere(True)
		pubDialogTitle = ""
	End Sub
	
	''' <summary>
	''' Builds a half circle with the active line as diameter. bCloseHemisphere is True for the
	''' hemicircle menu and False for the arc menu.
	''' </summary>
	Private Sub DoMenuPlaceHemisphere(ByVal bCloseHemisphere As Boolean)
		
		If MfActive Is Nothing Then
			GoTo ErrExit
		Else
			If MfActive.FigType <> FigTypeConstants.FIG_LINE Then
				GoTo ErrExit
			Else
				If MfActive.DataCount <> 2 Then
					GoTo ErrExit
				End If
			End If
		End If
		
		Dim Ori_X, Ori_Y, Ctr_X, Ctr_Y As Double
		Dim RotateAngle As Double
		Dim RotRadius As Double
		Dim RotCount As Double
		Dim CosVal, SinVal As Double
		Dim CvType As Integer
		
		Dim mf1 As MfMake
		
		' RotRadius is minus half the line's length. Rotated by the line's angle about the
		' midpoint, local point (RotRadius, 0) lands on the start point and (-RotRadius, 0) on the
		' end point.
		With MfActive
			RotateAngle = Math.Atan2(.TermY - .StartY, .TermX - .StartX)
			Ori_X = .CenterX
			Ori_Y = .CenterY
			RotRadius = -Math.Sqrt((.TermX - .StartX) ^ 2 + (.TermY - .StartY) ^ 2) / 2
			Ctr_X = Math.Abs(RotRadius)
		End With
		
		CosVal = Math.Cos(RotateAngle)
		SinVal = Math.Sin(RotateAngle)
		
		CvType = ChooseBox(Nothing, "ベジェ曲線で半円を描画(&B)*", "関数で半円を描画(&F)", "キャンセル#")
		' Any result but 0 or 1, such as the cancel choice, leaves without changes.
		If CvType < 0 Or CvType > 1 Then
			Exit Sub
		End If
		
		mf1 = New MfMake
		CopyStyle(mf1, MfTemplate)
		With mf1
			If CvType = 0 Then
				'円ベジェによる円
				.FigType = FigTypeConstants.FIG_CURVE
				.FundType = "bezier"
				RotCount = RotRadius
				Ctr_Y = 0
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				Ctr_Y = RotRadius * 0.5522847498#
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				RotCount = RotRadius * 0.5522847498#
				Ctr_Y = RotRadius
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				RotCount = 0
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				RotCount = -RotRadius * 0.5522847498#
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				RotCount = -RotRadius
				Ctr_Y = RotRadius * 0.5522847498#
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				Ctr_Y = 0
				.AddData(CSng(Ori_X + RotCount * CosVal - Ctr_Y * SinVal), CSng(Ori_Y + RotCount * SinVal + Ctr_Y * CosVal))
				.Closed = False
				.CalcPoints()
			Else
				' T sweeps half a turn from the negated line angle, on the square of side 2r
				' around the midpoint; the point count is r·π/2 truncated.
				.FigType = FigTypeConstants.FIG_FUNC2
				.MinStr = CStr(CSng(-RotateAngle))
				.MaxStr = CStr(CSng(-RotateAngle)) + "+PI"
				.LimX1Str = "-1"
				.LimX2Str = "1"
				.LimY1Str = "-1"
				.LimY2Str = "1"
				.AutoRange = False
				.XFuncStr = "X=COS(T)"
				.YFuncStr = "Y=SIN(T)"
				.PointStr = CStr(Int(Ctr_X * Math.PI / 2))
				.Closed = bCloseHemisphere
				.SetDiagonal(CSng(Ori_X - Ctr_X), CSng(Ori_Y - Ctr_X), CSng(Ori_X + Ctr_X), CSng(Ori_Y + Ctr_X), False)
				.FuncRange()
				.CalcPoints()
			End If
		End With
		
		SetUndo()
		AddMfItemBefore(mf1, MfActive)
		
		'ベジェ曲線の半円の場合は始点=終点を付加する
		If CvType = 0 And bCloseHemisphere Then
			'直線を追加する
			Dim mf2 As MfMake
			' A closed Bézier half circle gets a separate straight line from its end back to its
			' start, linked to it through MfPrev and MfNext. The curve is then marked closed and
			' recomputed with CalcPointsAll, and the line is also inserted before MfActive.
			mf2 = New MfMake
			CopyStyle(mf2, MfTemplate)
			With mf2
				.FigType = FigTypeConstants.FIG_LINE
				.AddData(mf1.TermX, mf1.TermY)
				.AddData(mf1.StartX, mf1.StartY)
				.MfPrev = mf1
				mf1.MfNext = mf2
				mf1.Closed = True
				mf1.CalcPointsAll()
			End With
			AddMfItemBefore(mf2, MfActive)
		End If
		Redraw()
		bEditFlag = True
		Exit Sub
		
ErrExit: 
		GMsgBox("このコマンドは始点と終点のみからなる直線オブジェクトを直径とする半円を始" & "点から時計回りに描きます。" & "<BR>" & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
		
	End Sub
	
	Private Sub MenuDrawHemicircleArc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawHemicircleArc.Click
		pubDialogTitle = GetMenuName(MenuDrawHemicircleArc)
		DoMenuPlaceHemisphere(False)
		pubDialogTitle = ""
	End Sub
	
	Private Sub MenuDrawEllipseHorzGuide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawEllipseHorzGuide.Click
		pubDialogTitle = GetMenuName(MenuDrawEllipseHorzGuide)
		DoMenuPlaceEllipseHorz()
		pubDialogTitle = ""
	End Sub

	''' <summary>
	''' Draws a closed Bézier ellipse with the active line as one axis. The other half axis is sized
	''' so that the curve just reaches the horizontal guide line.
	''' </summary>
	Private Sub DoMenuPlaceEllipseHorz()
		
		Dim MsgStr As String
		
		MsgStr = "このコマンドは始点と終点のみからなる直線オブジェクトを短軸または長軸として水平" & "ガイド線に接する楕円を描きます。" & "<BR>"
		
		If MfActive Is Nothing Then
			GoTo ErrExit
		Else
			If MfActive.FigType <> FigTypeConstants.FIG_LINE Then
				GoTo ErrExit
			Else
				If MfActive.DataCount <> 2 Then
					GoTo ErrExit
				End If
			End If
		End If
		
		If pubGuideShow = False Then
			GMsgBox(MsgStr & "ガイド線を表示してから実行してください。", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		Dim xs, ys, x0, y0, xre, re, th, ra, sr, sx, ex, ey, dx, ddx, tmp, wk As Double
		Dim i As Integer
		Dim mf1 As MfMake
		
		With MfActive
			xs = .StartX : ys = .StartY
			xre = .TermX : re = .TermY
		End With
		' Both ends must lie strictly on the same side of the guide; a product of zero or less
		' means the line touches or crosses it.
		If (ys - pubGuideY) * (re - pubGuideY) <= 0 Then
			GMsgBox(MsgStr & "直線オブジェクトと水平ガイド線が交わっているので、水平ガイド線" & "に接するような楕円は描けません。", , , My.Resources.MSG_FAIL)
			Exit Sub
		End If
		
		' A vertical line would make Math.Cos(th) zero in the bound below.
		If xs = xre Then
			GMsgBox(MsgStr & "直線オブジェクトが垂直なので、これを軸に水平ガイド線に接するよう" & "な楕円は描けません。", , , My.Resources.MSG_FAIL)
			Exit Sub
		End If
		
		x0 = (xs + xre) / 2
		y0 = (ys + re) / 2
		th = Math.Atan2(re - ys, xre - xs)
		ra = Math.Cos(th)
		sr = Math.Sin(th)
		sx = Math.Sqrt((xs - xre) ^ 2 + (ys - re) ^ 2) / 2
		tmp = 0
		' Starting upper bound: the end of the other axis lies at y0 + dx·cos(th), so this dx
		' already reaches the guide. For a horizontal line (0,0)-(4,0) and a guide at y = 3 it is
		' 3, and the search converges toward 3.
		dx = Math.Abs((pubGuideY - y0) / Math.Cos(th))
		
		Dim Conv As Double
		
		Dim NoOfPoints As Integer
		Conv = 8 * Math.Atan(1)
		' Bisection between tmp, which stays short of the guide, and dx, which reaches or passes
		' it. Each midpoint ddx is tested on 10·(sx + ddx) sample points: any point on the far
		' side of the guide from the centre lowers dx, otherwise tmp rises. The loop stops once
		' the midpoint no longer changes in Double precision; ddx starts at 0.
		Do
			wk = ddx
			ddx = (tmp + dx) / 2
			If ddx = wk Then
				Exit Do
			End If
			NoOfPoints = CInt2(10 * (sx + ddx))
			For i = 0 To NoOfPoints - 1
				ex = sx * Math.Cos(i * Conv / NoOfPoints)
				ey = ddx * Math.Sin(i * Conv / NoOfPoints)
				If (y0 + ex * sr + ey * ra - pubGuideY) * (y0 - pubGuideY) < 0 Then
					dx = ddx
					Exit For
				End If
			Next 
			' i equals NoOfPoints only when the For loop ran to its end without finding a
			' crossing.
			If i = NoOfPoints Then
				tmp = ddx
			End If
		Loop 
		
		mf1 = New MfMake
		CopyStyle(mf1, MfTemplate)
		' Twelve points form four quarter arcs in the local frame (ex along the line, ey across
		' it), rotated by th about the midpoint and using the converged dx. The first point is
		' repeated at the end to close the curve.
		With mf1
			.FigType = FigTypeConstants.FIG_CURVE
			.FundType = "bezier"
			ex = sx
			ey = 0
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ey = dx * 0.5522847498#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = sx * 0.5522847498#
			ey = dx
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = 0#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = -sx * 0.5522847498#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = -sx
			ey = dx * 0.5522847498#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ey = 0#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ey = -dx * 0.5522847498#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = -sx * 0.5522847498#
			ey = -dx
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = 0#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = sx * 0.5522847498#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			ex = sx
			ey = -dx * 0.5522847498#
			.AddData(CSng(x0 + ex * ra - ey * sr), CSng(y0 + ex * sr + ey * ra))
			
			.AddData(.DataX(0), .DataY(0))
			.Closed = True
			.CalcPoints()
		End With
		
		SetUndo()
		AddMfItemBefore(mf1, MfActive)
		Redraw()
		bEditFlag = True
		Exit Sub
		
ErrExit: 
		GMsgBox(MsgStr & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
		Exit Sub
	End Sub
	
	Private Sub MenuDrawEllipseVertGuide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDrawEllipseVertGuide.Click
		pubDialogTitle = GetMenuName(MenuDrawEllipseVertGuide)
		DoMenuPlaceEllipseVert()
		pubDialogTitle = ""
	End Sub

#End Region
End Class
