' Provides figure properties and point hit-testing for MfMake nodes. BGQTL and BGStd2 parse the
' comma-separated BGValue and compute quartile or spread figures for "bunpu" groups. Many public
' properties are aliases over shared generic fields: BGStyle and GAStyle both use PointMode, and
' PageName and GAGridColor both use MaxStr, so writing one changes the other and what IsSameAs
' compares. Hit dispatches on FigType and FundType and then falls back to an outline or
' bounding-box test. The shape helpers each build a GDI region, query it with PtInRegion and free
' it with DeleteObject before returning.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class MfMake
	

	'Bar Graph
	Private ReadOnly Property BGQTL(ByVal nIndex As Integer) As String
		Get
			' Stays empty unless this is a group of FundType "bunpu" whose BGMark parameter 5
			' equals 2. Each value is parsed with CSng, so an empty or non-numeric entry raises a
			' conversion error rather than being skipped.
			Dim s As String = ""
			If FigType = FigTypeConstants.FIG_GROUP Then
				If FundType = "bunpu" Then
					If GetParamLByIndex(BGMark, 5, 0) = 2 Then
						Dim buf() As String
						buf = Split(SingleComma(BGValue), ",")
						Dim n As Integer
						n = UBound(buf) + 1
						Dim y() As Single
						ReDim y(n - 1)
						Dim i As Integer
						Dim mxV As Single
						Dim mnV As Single
						' Seeding both extremes from the first value rather than from zero keeps
						' all-negative or all-positive data correct; for example, 3,7,5 gives mnV
						' 3 and mxV 7.
						mxV = CSng(buf(0))
						mnV = CSng(buf(0))
						For i = 0 To n - 1
							y(i) = CSng(buf(i))
							If y(i) > mxV Then mxV = y(i)
							If y(i) < mnV Then mnV = y(i)
						Next i
						Dim Q0, Q1, Q2, Q3, Q4 As Single
						Dim Wm As Integer
						' BGMark parameter 8 (2 when absent) is passed to GetQuartile unchanged,
						' together with the parsed array and its count.
						Wm = GetParamLByIndex(BGMark, 8, 2)
						GetQuartile(y, n, Q0, Q1, Q2, Q3, Q4, Wm)
						' The index does not follow the quartile numbering: -1 gives the minimum,
						' 0 gives Q3, 1 gives Q1, 2 gives Q0, 3 gives Q2, 4 gives Q4 and 5 gives
						' the maximum. Any other index returns an empty string.
						Select Case nIndex
							Case -1
								s = CStr(mnV)
							Case 0
								s = CStr(Q3)
							Case 1
								s = CStr(Q1)
							Case 2
								s = CStr(Q0)
							Case 3
								s = CStr(Q2)
							Case 4
								s = CStr(Q4)
							Case 5
								s = CStr(mxV)
						End Select
					End If
				End If
			End If
			BGQTL = s
		End Get
	End Property
	Public ReadOnly Property BGQTLM1() As String
		Get
			BGQTLM1 = BGQTL(-1)
		End Get
	End Property
	Public ReadOnly Property BGQTL0() As String
		Get
			BGQTL0 = BGQTL(0)
		End Get
	End Property
	Public ReadOnly Property BGQTL1() As String
		Get
			BGQTL1 = BGQTL(1)
		End Get
	End Property
	Public ReadOnly Property BGQTL2() As String
		Get
			BGQTL2 = BGQTL(2)
		End Get
	End Property
	Public ReadOnly Property BGQTL3() As String
		Get
			BGQTL3 = BGQTL(3)
		End Get
	End Property
	Public ReadOnly Property BGQTL4() As String
		Get
			BGQTL4 = BGQTL(4)
		End Get
	End Property
	Public ReadOnly Property BGQTL5() As String
		Get
			BGQTL5 = BGQTL(5)
		End Get
	End Property
	''' <summary>
	''' A "bargraph" returns BGStd as stored, while a "bunpu" computes the spread from its own
	''' values. For values 2,4,6 the mean is 4 and s2 is 8, so mode 1 gives 2, mode 0 gives 2/√3 ≈
	''' 1.155 and mode 3 gives √(8/3) ≈ 1.633.
	''' </summary>
	Public ReadOnly Property BGStd2() As String
		Get
			Dim i As Integer
			Dim avg As Double, s2 As Double
			Dim s As String = ""
			If FigType = FigTypeConstants.FIG_GROUP Then
				If FundType = "bargraph" Then
					s = BGStd
				ElseIf FundType = "bunpu" Then
					Dim buf() As String
					buf = Split(SingleComma(BGValue), ",")
					Dim n As Integer
					n = UBound(buf) + 1
					Dim y() As Single
					ReDim y(n - 1)
					For i = 0 To n - 1
						y(i) = CSng(buf(i))
						avg = avg + y(i)
					Next i
					avg = avg / n
					For i = 0 To n - 1
						s2 = s2 + (y(i) - avg) ^ 2
					Next i
					' Modes 0 and 1 divide by n-1, so a single value gives 0/0 in Double
					' arithmetic (NaN). Mode 2, which BGQTL uses, and any other mode return an
					' empty string.
					Select Case GetParamLByIndex(BGMark, 5, 0)
						Case 0
							s = CStr(CSng(System.Math.Sqrt(s2 / (n - 1)) / System.Math.Sqrt(n)))
						Case 1
							s = CStr(CSng(System.Math.Sqrt(s2 / (n - 1))))
						Case 3
							s = CStr(CSng(System.Math.Sqrt(s2 / n)))
					End Select
				End If
			End If
			BGStd2 = s
		End Get
	End Property
	Public Property BGStdWidth() As String
		Get
			BGStdWidth = LimY2Str
		End Get
		Set(ByVal Value As String)
			LimY2Str = Value
		End Set
	End Property
	Public Property BGMark() As String
		Get
			BGMark = Caption
		End Get
		Set(ByVal Value As String)
			Caption = Value
		End Set
	End Property
	Public ReadOnly Property IsBG3D() As Boolean
		Get
			' Only bit &H200 of PointMode is tested, and any nonzero result of the And counts as
			' True, so the other style bits stored in PointMode do not affect the result.
			IsBG3D = IIf(PointMode And &H200S, True, False)
		End Get
	End Property
	Public Property BGStyle() As Integer
		Get
			BGStyle = PointMode
		End Get
		Set(ByVal Value As Integer)
			PointMode = Value
		End Set
	End Property
	Public Property BGMarkPos() As String
		Get
			BGMarkPos = DistanceStr
		End Get
		Set(ByVal Value As String)
			DistanceStr = Value
		End Set
	End Property

	' 軸
	Public Property GAXData() As String
		Get
			GAXData = XFuncStr
		End Get
		Set(ByVal Value As String)
			XFuncStr = Value
		End Set
	End Property
	Public Property GAYData() As String
		Get
			GAYData = YFuncStr
		End Get
		Set(ByVal Value As String)
			YFuncStr = Value
		End Set
	End Property
	Public Property GAGridWidth() As String
		Get
			GAGridWidth = MinStr
		End Get
		Set(ByVal Value As String)
			MinStr = Value
		End Set
	End Property
	Public Property GAStyle() As Integer
		Get
			GAStyle = PointMode
		End Get
		Set(ByVal Value As Integer)
			PointMode = Value
		End Set
	End Property
	Public Property GAGridColor() As String
		Get
			GAGridColor = MaxStr
		End Get
		Set(ByVal Value As String)
			MaxStr = Value
		End Set
	End Property

	Public ReadOnly Property IsHead() As Boolean
		Get
			IsHead = (MfPrev Is Nothing)
		End Get
	End Property
	Public ReadOnly Property IsTail() As Boolean
		Get
			IsTail = (MfNext Is Nothing)
		End Get
	End Property
	
	''' <summary>
	''' The Do…Loop While runs its body before testing, so MfHead must not be Nothing when this node
	''' itself is unselected.
	''' </summary>
	Public ReadOnly Property SelectedAnyPart() As Boolean
		Get
			Dim mfo As MfMake
			If Selected Then
				SelectedAnyPart = True
			Else
				mfo = MfHead
				Do 
					If mfo.Selected Then
						SelectedAnyPart = True
						Exit Property
					End If
					mfo = mfo.MfNext
				Loop While Not mfo Is Nothing
			End If
		End Get
	End Property
	''' <summary>
	''' Returns False at the first unselected node reached from MfHead and True only if every node
	''' up to the end of the MfNext chain is selected. As above, MfHead must not be Nothing.
	''' </summary>
	Public ReadOnly Property SelectedInFull() As Boolean
		Get
			Dim mfo As MfMake
			mfo = MfHead
			Do 
				If Not mfo.Selected Then
					SelectedInFull = False
					Exit Property
				End If
				mfo = mfo.MfNext
			Loop While Not mfo Is Nothing
			SelectedInFull = True
		End Get
	End Property
	
	''' <summary>
	''' Line and curve figures return themselves. A FUNC1 with exactly one child returns that child
	''' without checking its type, and a plain group (empty FundType) returns its single child only
	''' if that child is a line or curve. All other cases return Nothing.
	''' </summary>
	Public ReadOnly Property VFigTarget() As MfMake
		Get
			If FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
				VFigTarget = Me
			ElseIf FigType = FigTypeConstants.FIG_FUNC1 Then
				If ChildrenCount = 1 Then
					VFigTarget = Children(1)
				Else
					VFigTarget = Nothing
				End If
			ElseIf FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
				If ChildrenCount = 1 Then
					If Children(1).FigType = FigTypeConstants.FIG_LINE Or Children(1).FigType = FigTypeConstants.FIG_CURVE Then
						VFigTarget = Children(1)
					Else
						VFigTarget = Nothing
					End If
				Else
					VFigTarget = Nothing
				End If
			Else
				VFigTarget = Nothing
			End If
		End Get
	End Property
	Public Property PageName() As String
		Get
			PageName = MaxStr
		End Get
		Set(ByVal Value As String)
			MaxStr = Value
		End Set
	End Property
	''' <summary>
	''' Inside the With block, dotted members belong to mCompare and bare ones to this instance.
	''' Every Exit Function leaves the result at its default False, so the function is True only if
	''' all checks pass.
	''' </summary>
	Public Function IsSameAs(ByVal mCompare As MfMake) As Boolean
		Dim i As Integer
		With mCompare
			If .FigType <> FigType Then Exit Function
			If .FundType <> FundType Then Exit Function
			If FigType = FigTypeConstants.FIG_GROUP Then
				If FundType = "" Then
					' Children are compared pairwise by position from index 1, recursing through
					' IsSameAs, so the same children in a different order count as different.
					If .ChildrenCount <> ChildrenCount Then Exit Function
					For i = 1 To ChildrenCount
						If Children(i).IsSameAs(.Children(i)) = False Then
							Exit Function
						End If
					Next i
				ElseIf FundType = "draw" Then
					If .CommentStr <> CommentStr Then
						Exit Function
					End If
				ElseIf FundType = "linksd" Then
					If .XFuncStr <> XFuncStr Then Exit Function
					If .YFuncStr <> YFuncStr Then Exit Function
				End If
			End If
			' The other figure's DataCount is checked against this figure's dn first, which keeps
			' the vertex loop below from reading past the shorter array.
			If .DataCount <> dn Then Exit Function
			'タイトルが違っていたらエラー
			If .Caption <> Caption Then Exit Function
			'範囲が違っていたらエラー
			If .MinX <> dxmin Then Exit Function
			If .MaxX <> dxmax Then Exit Function
			If .MinY <> dymin Then Exit Function
			If .MaxY <> dymax Then Exit Function
			
			'線や曲線の頂点が異なっていたらエラー
			If FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE Then
				For i = 0 To dn - 1
					If .DataX(i) <> dx(i) Then Exit Function
					If .DataY(i) <> dy(i) Then Exit Function
				Next i
			End If
			'計算式が異なっていたらエラー
			If FigType <> FigTypeConstants.FIG_FUNC1 And FigType <> FigTypeConstants.FIG_FUNC2 Then
				IsSameAs = True
				Exit Function
			End If
			If .XFuncStr <> XFuncStr Then Exit Function
			If .YFuncStr <> YFuncStr Then Exit Function
			If .LoopStr <> LoopStr Then Exit Function
			If .MinStr <> MinStr Then Exit Function
			If .MaxStr <> MaxStr Then Exit Function
			IsSameAs = True
		End With
	End Function
	
	Public Sub SetStart(ByVal X As Single, ByVal Y As Single)
		If FigType <> FigTypeConstants.FIG_LINE And FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub
		' CalcPoints runs only when the start point actually changes, so repeated calls with the
		' same point cost nothing.
		If dx(0) = X And dy(0) = Y Then Exit Sub
		dx(0) = X
		dy(0) = Y
		CalcPoints(False)
	End Sub
	Public Sub SetTerm(ByVal X As Single, ByVal Y As Single)
		If FigType <> FigTypeConstants.FIG_LINE And FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub
		' A terminal equal to the start point is ignored, as is any call when dn is 0. When dn is
		' 1, the last vertex is vertex 0, so this moves the start point.
		If (X = dx(0)) And (Y = dy(0)) Then
		ElseIf dn > 0 Then
			If (dx(dn - 1) <> X) Or (dy(dn - 1) <> Y) Then
				dx(dn - 1) = X
				dy(dn - 1) = Y
				CalcPoints(False)
			End If
		End If
	End Sub
	
	'引数で渡した座標が領域内にあるかどうか
	'X: 論理X座標
	'Y: 論理Y座標
	'ForceHit:
	' 　強制ヒットならばTrue
	Public Function Hit(ByVal X As Single, ByVal Y As Single, ByVal ForceHit As Boolean, Optional ByVal bAllowChild As Boolean = False) As Boolean
		Dim fTempVBW As Boolean
		
		' Only top-level figures are hit-tested unless bAllowChild is set; the group branch below
		' passes True so that its children can be tested.
		If bAllowChild = False And Not (MfParent Is Nothing) Then
			Exit Function
		End If

		Dim mfo As MfMake
		'図形区分ごと
		Select Case FigType
			Case FigTypeConstants.FIG_GROUP
				' For auto-ranged groups other than bar graphs, a point outside the stored
				' bounding box is rejected before any child is tried.
				If AutoRange Then
					If FundType <> "bargraph" Then
						'自動レンジならば
						If X < dxmin Then Exit Function
						If X > dxmax Then Exit Function
						If Y < dymin Then Exit Function
						If Y > dymax Then Exit Function
					End If

				End If

				'自身の子供に該当するならば
				For Each mfo In Children
					If mfo.Hit(X, Y, ForceHit, True) Then
						Hit = True
						Exit Function
					End If
				Next mfo
				Hit = False
				Exit Function
				
			' Outline testing through OnLine is used when the figure is transparent, when the
			' chain is not closed, or when IsZero reports a mismatch between the head's start and
			' the tail's end. Only a filled, closed chain whose ends meet falls through to the
			' bounding-box test at the end.
			Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
				If FillStyle = FillStyleConstants.FSTransparent Then
					fTempVBW = True
				ElseIf Not MfHead.Closed Then
					fTempVBW = True
				ElseIf Not IsZero(MfHead.StartX, MfTail.TermX) Then
					fTempVBW = True
				ElseIf Not IsZero(MfHead.StartY, MfTail.TermY) Then
					fTempVBW = True
				End If
			Case FigTypeConstants.FIG_FUNDAMENTAL
				If PictureName <> "" Or FundType = "table" Then
					Hit = HitRect(X, Y, True)
					Exit Function
				ElseIf FundType = "pagearea" Then
					Hit = PageHit(Me, X, Y)
					Exit Function
				ElseIf Caption <> "" Then
					If (LineStyle = LineStyleConstants.Invisible And FillStyle = FillStyleConstants.FSTransparent And FundType <> "table") Or FundType = "string" Then
						If WrapMode = WrapModeConstants.WRAP_NOFOLD Then
							Hit = HitCaption(X, Y)
						Else
							Hit = HitRect(X, Y, True)
						End If
					Else
						Select Case FundType
							Case "ellipse"
								Hit = HitEllipse(X, Y, True)
							Case "rrect"
								Hit = HitRoundRect(X, Y, True)
							Case "triup"
								Hit = HitTriangleUp(X, Y, True)
							Case "tridown"
								Hit = HitTriangleDown(X, Y, True)
							Case "trileft"
								Hit = HitTriangleLeft(X, Y, True)
							Case "triright"
								Hit = HitTriangleRight(X, Y, True)
							Case "rhombus"
								Hit = HitRhombus(X, Y, True)
							Case "dbl_ellipse", "ellipse_cross", "ellipse_product"
								Hit = HitEllipse(X, Y, True)
							Case "oellipse"
								Hit = HitOEllipse(X, Y, True)
							Case Else 'rect
								Hit = HitRect(X, Y, True)
						End Select
					End If
					Exit Function
				End If
				Select Case FundType
					Case "rect", "axisarea"
						' Without a caption, the fill decides the mode: a filled shape hits
						' anywhere inside, and a transparent one uses the helper's unfilled test.
						Hit = HitRect(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "ellipse"
						Hit = HitEllipse(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "rrect"
						Hit = HitRoundRect(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "triup"
						Hit = HitTriangleUp(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "tridown"
						Hit = HitTriangleDown(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "trileft"
						Hit = HitTriangleLeft(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "triright"
						Hit = HitTriangleRight(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "rhombus"
						Hit = HitRhombus(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case "cross"
						Hit = HitCross(X, Y)
						Exit Function
					Case "product"
						Hit = HitProduct(X, Y)
						Exit Function
					Case "dbl_ellipse", "ellipse_cross", "ellipse_product"
						Hit = HitEllipse(X, Y, True)
						Exit Function
					Case "dbl_rect", "rect_cross", "rect_product", "rect_rhombus"
						Hit = HitRect(X, Y, True)
						Exit Function
					Case "oellipse"
						Hit = HitOEllipse(X, Y, (FillStyle <> FillStyleConstants.FSTransparent))
						Exit Function
					Case Else
						' Any other FundType uses the outline test when transparent, but a name
						' containing "_" always uses the bounding-box test.
						fTempVBW = (FillStyle = FillStyleConstants.FSTransparent)
						If InStr(FundType, "_") Then
							fTempVBW = False
						End If
				End Select
		End Select
		' For example, with a box from (0,0) to (10,10), the point (10,5) hits because the bounds
		' are inclusive, and (10.1,5) misses.
		If fTempVBW Then
			Hit = (OnLine(X, Y) >= 0)
		Else
			If X < dxmin Then Exit Function
			If X > dxmax Then Exit Function
			If Y < dymin Then Exit Function
			If Y > dymax Then Exit Function
			Hit = True
		End If
	End Function

	''' <summary>
	''' X and Y are rounded to whole numbers by CInt before the region query. In the unfilled case
	''' the result is True only when the point lies in region 2 and not in region -2. Each handle is
	''' deleted right after use so that no GDI region is left allocated between calls.
	''' </summary>
	Private Function HitRoundRect(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnRoundRect(1) '境界線及び背景を含む
			HitRoundRect = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnRoundRect(2) '境界線を含まない
			HitRoundRect = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitRoundRect Then
				hRgn = hRgnRoundRect(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitRoundRect = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function
	''' <summary>
	''' Uses the same filled and unfilled region logic as HitRoundRect, applied to the regions from
	''' hRgnTriangleLeft.
	''' </summary>
	Private Function HitTriangleLeft(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnTriangleLeft(1) '境界線及び背景を含む
			HitTriangleLeft = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnTriangleLeft(2) '境界線を含まない
			HitTriangleLeft = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitTriangleLeft Then
				hRgn = hRgnTriangleLeft(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitTriangleLeft = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function
	''' <summary>
	''' Uses the same region logic as HitRoundRect, with the regions from hRgnTriangleUp.
	''' </summary>
	Private Function HitTriangleUp(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnTriangleUp(1) '境界線及び背景を含む
			HitTriangleUp = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnTriangleUp(2) '境界線を含まない
			HitTriangleUp = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitTriangleUp Then
				hRgn = hRgnTriangleUp(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitTriangleUp = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function
	''' <summary>
	''' Uses the same region logic as HitRoundRect, with the regions from hRgnTriangleDown.
	''' </summary>
	Private Function HitTriangleDown(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnTriangleDown(1) '境界線及び背景を含む
			HitTriangleDown = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnTriangleDown(2) '境界線を含まない
			HitTriangleDown = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitTriangleDown Then
				hRgn = hRgnTriangleDown(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitTriangleDown = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function
	''' <summary>
	''' Uses the same region logic as HitRoundRect, with the regions from hRgnTriangleRight.
	''' </summary>
	Private Function HitTriangleRight(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnTriangleRight(1) '境界線及び背景を含む
			HitTriangleRight = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnTriangleRight(2) '境界線を含まない
			HitTriangleRight = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitTriangleRight Then
				hRgn = hRgnTriangleRight(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitTriangleRight = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function
	''' <summary>
	''' Uses the same region logic as HitRoundRect, with the regions from hRgnEllipse. Hit also
	''' calls it for the compound ellipse FundTypes.
	''' </summary>
	Private Function HitEllipse(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnEllipse(1) '境界線及び背景を含む
			HitEllipse = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnEllipse(2) '境界線を含まない
			HitEllipse = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitEllipse Then
				hRgn = hRgnEllipse(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitEllipse = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function
	''' <summary>
	''' Uses the same region logic as HitRoundRect, with the regions from hRgnOEllipse.
	''' </summary>
	Private Function HitOEllipse(ByVal X As Single, ByVal Y As Single, ByVal bFilled As Boolean) As Boolean
		Dim hRgn As Integer

		'境界線及び背景を含む
		If bFilled Then
			hRgn = hRgnOEllipse(1) '境界線及び背景を含む
			HitOEllipse = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
		Else
			hRgn = hRgnOEllipse(2) '境界線を含まない
			HitOEllipse = (PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0)
			Call DeleteObject(hRgn)
			If HitOEllipse Then
				hRgn = hRgnOEllipse(-2) '境界線（閉じない）
				If PtInRegion(hRgn, CInt(X), CInt(Y)) <> 0 Then
					HitOEllipse = False
				End If
				Call DeleteObject(hRgn)
			End If
		End If
	End Function


End Class
