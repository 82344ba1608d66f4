' Handles point-level editing and hit-testing for figures: it finds the control point, path
' segment or path vertex under a canvas position, and it deletes or inserts control points.
' Control points are held in dx/dy with count dn. Segment and vertex hit tests run over the
' zpx/zpy polyline with count zn. Each Can* function applies the same rules as its delete or
' insert routine. Deletions remove three entries for "bezier" figures and one otherwise, cut
' MfPrev/MfNext links when an end is removed, and then call CalcPoints. Groups pass the work on to
' the children at a chain end, or remove error-bar children directly.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Friend Class MfMake


	'=========================================================
	'			　　　　子オブジェクト 
	'=========================================================

	'=========================================================
	'			　基本オブジェクトでのデータ
	'=========================================================

	'=========================================================
	'                取得されたデータ
	'=========================================================

	'=========================================================
	'		　　　　スプライン用実体
	'=========================================================

	Public Function NearPoint(ByVal X As Single, ByVal Y As Single) As Integer
		' Only non-fundamental figures have editable control points; every other type reports no
		' hit.
		If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then
			Dim i As Integer
			Dim nearest As Integer = -1
			Dim dist As Single, ddx As Single, ddy As Single
			' Squared tolerance, so the hit radius is 5 divided by ZoomCanvas; at zoom 2 the
			' radius is 2.5 and minDist starts at 6.25. Shrinking minDist on each hit makes the
			' closest point within range win.
			Dim minDist As Single = 25 / ZoomCanvas / ZoomCanvas
			For i = 0 To dn - 1
				ddx = dx(i) - X
				ddy = dy(i) - Y
				dist = ddx * ddx + ddy * ddy
				If dist < minDist Then
					minDist = dist
					nearest = i
				End If
			Next
			NearPoint = nearest
		Else
			NearPoint = -1
		End If
	End Function

	''' <summary>
	''' Same search as NearPoint, but it has no figure-type guard and scans dnn points instead of
	''' dn.
	''' </summary>
	Public Function NearPoint2(ByVal X As Single, ByVal Y As Single) As Integer
		Dim i As Integer
		Dim nearest As Integer = -1
		Dim dist As Single, ddx As Single, ddy As Single
		Dim minDist As Single = 25 / ZoomCanvas / ZoomCanvas
		' Isotropic groups test only the first four entries of dx/dy.
		If FigType = FigTypeConstants.FIG_GROUP AndAlso Isotropic Then
			For i = 0 To 3
				ddx = dx(i) - X
				ddy = dy(i) - Y
				dist = ddx * ddx + ddy * ddy
				If dist < minDist Then
					minDist = dist
					nearest = i
				End If
			Next
			NearPoint2 = nearest
		Else
			For i = 0 To dnn - 1
				ddx = dx(i) - X
				ddy = dy(i) - Y
				dist = ddx * ddx + ddy * ddy
				If dist < minDist Then
					minDist = dist
					nearest = i
				End If
			Next
			NearPoint2 = nearest
		End If
	End Function

	''' <summary>
	''' Returns the index i of the polyline segment from zpx(i),zpy(i) to the following vertex that
	''' is closest within tolerance, or -1 when there is none.
	''' </summary>
	Public Function OnLine(ByVal X As Single, ByVal Y As Single) As Integer
		Dim nearest As Integer = -1
		If zn < 2 Then
			OnLine = nearest
		Else
			Dim i As Integer
			Dim dist As Double
			Dim minDist As Double = 5
			' The tolerance is divided only when zoomed in, so zoomed-out views keep the full 5.
			If ZoomCanvas > 1 Then
				minDist = minDist / ZoomCanvas
			End If
			' Triangle returns 10 for points outside a segment's box, and 10 never beats a
			' tolerance of at most 5.
			For i = 0 To zn - 2
				dist = Triangle(zpx(i), zpy(i), zpx(i + 1), zpy(i + 1), X, Y)
				If dist < minDist Then
					minDist = dist
					nearest = i
				End If
			Next
			' Fundamental figures are closed, so the segment from the last vertex back to vertex 0
			' is also tested, and it reports index zn-1.
			If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				dist = Triangle(zpx(zn - 1), zpy(zn - 1), zpx(0), zpy(0), X, Y)
				If dist < minDist Then
					minDist = dist
					nearest = zn - 1
				End If
			End If
			' Fallback for a figure with a single line-marker child: a click inside the marker's
			' box, centred on a vertex, returns that vertex index.
			If nearest < 0 AndAlso ChildrenCount() = 1 Then
				Dim marker As MfMake = Children.First
				If marker.IsLineMarker Then
					Dim halfW As Single = 0.5 * marker.SizeX()
					Dim halfH As Single = 0.5 * marker.SizeY()
					For i = 0 To zn - 1
						If zpx(i) - halfW <= X AndAlso X <= zpx(i) + halfW AndAlso zpy(i) - halfH <= Y AndAlso Y <= zpy(i) + halfH Then
							OnLine = i
							Exit Function
						End If
					Next
				End If
			End If
			OnLine = nearest
		End If
	End Function

	''' <summary>
	''' Returns the nearest zpx/zpy vertex whose CAbs of the offset is below the same tolerance
	''' OnLine uses, or -1.
	''' </summary>
	Public Function OnVertex(ByVal X As Single, ByVal Y As Single) As Integer
		Dim i As Integer
		Dim nearest As Integer = -1
		If zn < 2 Then
			OnVertex = nearest
		Else
			Dim dist As Double
			Dim minDist As Double = 5
			If ZoomCanvas > 1 Then
				minDist = minDist / ZoomCanvas
			End If
			For i = 0 To zn - 1
				dist = CAbs(zpx(i) - X, zpy(i) - Y)
				If dist < minDist Then
					minDist = dist
					nearest = i
				End If
			Next
			OnVertex = nearest
		End If
	End Function

	''' <summary>
	''' Distance from point 3 to the segment from point 1 to point 2, with Double precision
	''' throughout.
	''' </summary>
	Private Function TriangleHeight(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal x3 As Double, ByVal y3 As Double) As Double
		Dim ddx As Double = X2 - X1
		Dim dBase As Double
		Dim ddy As Double = Y2 - Y1
		dBase = Math.Sqrt(ddx * ddx + ddy * ddy)
		' A degenerate segment falls back to the distance from point 3 to point 2.
		If dBase = 0 Then
			ddx = x3 - X2
			ddy = y3 - Y2
			TriangleHeight = Math.Sqrt(ddx * ddx + ddy * ddy)
		Else
			Dim v1x As Double = X1 - x3
			Dim v1y As Double = Y1 - y3
			Dim v2x As Double = X2 - x3
			Dim v2y As Double = Y2 - y3
			Dim len1 As Double = Math.Sqrt(v1x * v1x + v1y * v1y)
			Dim len2 As Double = Math.Sqrt(v2x * v2x + v2y * v2y)
			' When point 3 coincides with an endpoint, nothing is assigned and the function
			' returns its default of 0.
			If Not (len1 = 0 Or len2 = 0) Then
				' A non-negative cosine means the angle at point 3 is at most 90 degrees, so the
				' shorter endpoint distance is used. For the segment (0,0)-(10,0) and the point
				' (12,0), the dot product is 24 and the result is 2.
				If (v1x * v2x + v1y * v2y) / len1 / len2 >= 0 Then
					If len1 < len2 Then
						TriangleHeight = len1
					Else
						TriangleHeight = len2
					End If
				Else
					' Twice the triangle's area divided by the base gives the height. For
					' (0,0)-(10,0) and (5,1), this is 10/10 = 1.
					TriangleHeight = Math.Abs(X1 * Y2 - X2 * Y1 + (X2 * y3 - x3 * Y2) + (x3 * Y1 - X1 * y3)) / dBase
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Perpendicular distance from (x3,y3) to the line through the two endpoints. When the point
	''' lies outside the segment's bounding box grown by 2 on each side, it returns 10 instead.
	''' </summary>
	Private Function Triangle(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal x3 As Single, ByVal y3 As Single) As Single
		Dim tmp As Single
		If X1 = X2 Then
			If Y1 > Y2 Then
				tmp = Y1
				Y1 = Y2
				Y2 = tmp
			End If
			' Vertical segments only need a range check on y and a horizontal distance.
			If y3 < Y1 - 2 Or y3 > Y2 + 2 Then
				Triangle = 10
			Else
				Triangle = Math.Abs(x3 - X1)
			End If
		ElseIf Y1 = Y2 Then
			If X1 > X2 Then
				tmp = X1
				X1 = X2
				X2 = tmp
			End If
			If x3 < X1 - 2 Or x3 > X2 + 2 Then
				Triangle = 10
			Else
				Triangle = Math.Abs(y3 - Y1)
			End If
		Else
			Dim lc As Single
			Dim la As Single = Y2 - Y1
			Dim lb As Single = -(X2 - X1)
			' The line coefficients are computed before the swaps below. Swapping X and Y on their
			' own no longer keeps the real endpoints, which would turn a rising line into a
			' falling one.
			lc = -lb * Y1 - la * X1
			If X1 > X2 Then
				tmp = X1
				X1 = X2
				X2 = tmp
			End If
			If Y1 > Y2 Then
				tmp = Y1
				Y1 = Y2
				Y2 = tmp
			End If
			If x3 < X1 - 2 Or x3 > X2 + 2 Or y3 < Y1 - 2 Or y3 > Y2 + 2 Then
				Triangle = 10
			Else
				' Distance to the line la*x+lb*y+lc=0. For (0,0)-(10,10) and (6,4): la=10, lb=-10,
				' lc=0, so |60-40|/14.14 gives about 1.41.
				Triangle = CSng(Math.Abs(la * x3 + lb * y3 + lc) / Math.Sqrt(la * la + lb * lb))
			End If
		End If
	End Function

	''' <summary>
	''' Groups can lose their first data only when every child that starts a chain can. Other
	''' figures need more than two points, and "bezier" figures need more than four. The function
	''' returns False by default.
	''' </summary>
	Public Function CanDeleteFirstData() As Boolean
		If FigType = FigTypeConstants.FIG_GROUP Then
			If FundType = "" Then
				For Each child As MfMake In Children
					If child.MfPrev Is Nothing AndAlso Not child.CanDeleteFirstData() Then
						Exit Function
					End If
				Next
				CanDeleteFirstData = True
			End If
		ElseIf FigType < FigTypeConstants.FIG_FUNDAMENTAL AndAlso dn > 2 Then
			If FundType <> "bezier" OrElse dn > 4 Then
				CanDeleteFirstData = True
			End If
		End If
	End Function

	''' <summary>
	''' When bSetVector is set on an open plain spline, SplineCut(1) does the work. Otherwise the
	''' start vector is cleared before point 0 is removed. If the figure has only two points, it
	''' gives way to the next figure in its chain.
	''' </summary>
	Public Sub DeleteFirstData(ByVal bSetVector As Boolean)
		Dim mf As MfMake
		Dim bVertical As Boolean
		Dim target As MfMake
		If FigType = FigTypeConstants.FIG_GROUP Then
			If FundType = "" Then
				' Error-bar groups drop their first child. The new first child is also dropped if
				' its orientation (StartX = TermX marks it vertical) differs, so a mixed pair goes
				' together. Children is indexed from 1 here.
				If IsErrorBarGroup() Then
					If ChildrenCount() > 0 Then
						bVertical = Children(1).StartX = Children(1).TermX
						target = Children(1)
						DeleteChild(target)
					End If
					If ChildrenCount() > 0 AndAlso (Children(1).StartX = Children(1).TermX) <> bVertical Then
						target = Children(1)
						DeleteChild(target)
					End If
				Else
					' Only children that start a chain are trimmed, so linked pieces lose just the
					' chain's first point.
					For Each mf In Children
						If mf.MfPrev Is Nothing Then
							mf.DeleteFirstData(bSetVector)
						End If
					Next
				End If
			End If
		ElseIf FigType < FigTypeConstants.FIG_FUNDAMENTAL Then
			If FigType = FigTypeConstants.FIG_CURVE And Len(FundType) = 0 And Not Closed Then
				If bSetVector Then
					If dn <= 2 Then
						GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
						pubErrorOccurred = True
						Exit Sub
					End If
					SplineCut(1)
					Exit Sub
				End If
				' Keeps only the VECTOR_END_TOLINE bit, so the end vector survives while the start
				' vector goes.
				UseVector = UseVector And VectorStyleConstants.VECTOR_END_TOLINE
				StartVector = 0
				StartVecLength = 0
			End If
			' DeleteData(0) also unlinks MfPrev and opens the figure; LinkDeleteFirst runs after
			' the arrays have shrunk.
			If dn > 2 Then
				DeleteData(0)
				LinkDeleteFirst()
				Exit Sub
			End If
			' With only two points left, this figure is removed and the next figure in the chain
			' becomes active, without its start link.
			If MfNext IsNot Nothing Then
				mf = MfNext
				mf.MfPrev = Nothing
				MfNext = Nothing
				RemoveMfItem(Me, False)
				My.Forms.frmMain.SetMfActive(mf, False)
				Exit Sub
			End If
			GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
		End If
	End Sub

	''' <summary>
	''' Removes control point nIndex. A "bezier" figure keeps anchors at multiples of 3 (dn = 3k+1),
	''' so each removal takes an anchor together with two handles. Removing the first or last point
	''' cuts the chain link on that side and clears Closed.
	''' </summary>
	Public Sub DeleteData(ByVal nIndex As Integer)
		If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then
			If dn <= 2 Then
				GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
				pubErrorOccurred = True
				Exit Sub
			End If
			If FundType = "bezier" Then
				If dn <= 4 Then
					GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
					pubErrorOccurred = True
					Exit Sub
				End If
				' Only anchors, the indices that are multiples of 3, can be removed.
				If nIndex Mod 3 <> 0 Then
					GMsgBox("ベジェ曲線のハンドルは削除できません。", MsgBoxStyle.Information, "", Nothing, 0)
					pubErrorOccurred = True
					Exit Sub
				End If
				If nIndex = 0 Then
					If MfPrev IsNot Nothing Then
						MfPrev.MfNext = Nothing
						MfPrev = Nothing
					End If
					Closed = False
				ElseIf nIndex = dn - 1 Then
					If MfNext IsNot Nothing Then
						MfNext.MfPrev = Nothing
						MfNext = Nothing
					End If
					Closed = False
				End If
				Select Case nIndex
					Case 0
						' The first anchor goes with indices 1 and 2, so anchor 3 becomes index 0.
						' The copy length is counted in bytes, at 4 per Single.
						RtlMoveMemorySS(dx(0), dx(nIndex + 3), (dn - (nIndex + 3)) * 4)
						RtlMoveMemorySS(dy(0), dy(nIndex + 3), (dn - (nIndex + 3)) * 4)
						dn = dn - 3
					' The last anchor goes with the two handles before it, which only needs a
					' shorter count.
					Case dn - 1
						dn = dn - 3
					Case Else
						' An interior anchor goes with its in-handle and out-handle. With dn=7 and
						' nIndex=3, indices 5 and 6 move to 2 and 3, leaving dn=4.
						RtlMoveMemorySS(dx(nIndex - 1), dx(nIndex + 2), (dn - (nIndex + 2)) * 4)
						RtlMoveMemorySS(dy(nIndex - 1), dy(nIndex + 2), (dn - (nIndex + 2)) * 4)
						dn = dn - 3
				End Select
			Else
				If nIndex = 0 Then
					If MfPrev IsNot Nothing Then
						MfPrev.MfNext = Nothing
						MfPrev = Nothing
					End If
					Closed = False
				ElseIf nIndex = dn - 1 Then
					If MfNext IsNot Nothing Then
						MfNext.MfPrev = Nothing
						MfNext = Nothing
					End If
					Closed = False
				End If
				' The last point needs no shift; only dn drops.
				If nIndex < dn - 1 Then
					RtlMoveMemorySS(dx(nIndex), dx(nIndex + 1), (dn - (nIndex + 1)) * 4)
					RtlMoveMemorySS(dy(nIndex), dy(nIndex + 1), (dn - (nIndex + 1)) * 4)
				End If
				dn = dn - 1
			End If
			' The derived points are rebuilt from the shortened control arrays.
			CalcPoints(False)
		End If
	End Sub

	''' <summary>
	''' Reports exactly the cases where DeleteData passes its guards.
	''' </summary>
	Public Function CanDeleteData(ByVal nIndex As Integer) As Boolean
		If FigType < FigTypeConstants.FIG_FUNDAMENTAL AndAlso dn > 2 Then
			If FundType <> "bezier" OrElse (dn > 4 AndAlso nIndex Mod 3 = 0) Then
				CanDeleteData = True
			End If
		End If
	End Function

	Public Function CanDeleteLastData() As Boolean
		If FigType = FigTypeConstants.FIG_GROUP Then
			If FundType = "" Then
				For Each child As MfMake In Children
					If child.MfNext Is Nothing AndAlso Not child.CanDeleteLastData() Then
						Exit Function
					End If
				Next
				CanDeleteLastData = True
			End If
		ElseIf FigType < FigTypeConstants.FIG_FUNDAMENTAL AndAlso dn > 2 Then
			Dim nLast As Integer = dn - 1
			' In a valid "bezier" figure the last index is dn-1 = 3k, an anchor, and more than
			' four points must remain.
			If FundType <> "bezier" OrElse (dn > 4 AndAlso nLast Mod 3 = 0) Then
				CanDeleteLastData = True
			End If
		End If
	End Function

	''' <summary>
	''' Mirrors DeleteFirstData for the chain end. Here the two-point case is handled first: this
	''' figure is removed and the previous figure becomes active.
	''' </summary>
	Public Sub DeleteLastData(ByVal bSetVector As Boolean)
		Dim mf As MfMake
		Dim nCount As Integer
		Dim bVertical As Boolean
		Dim target As MfMake
		If FigType = FigTypeConstants.FIG_GROUP Then
			If FundType = "" Then
				If IsErrorBarGroup() Then
					nCount = ChildrenCount()
					If nCount > 0 Then
						bVertical = Children(nCount).StartX = Children(nCount).TermX
						target = Children(nCount)
						DeleteChild(target)
					End If
					nCount = ChildrenCount()
					' Same paired removal as for the first data, working from the last child,
					' Children(nCount).
					If nCount > 0 AndAlso (Children(nCount).StartX = Children(nCount).TermX) <> bVertical Then
						target = Children(nCount)
						DeleteChild(target)
					End If
				Else
					For Each mf In Children
						If mf.MfNext Is Nothing Then
							mf.DeleteLastData(bSetVector)
						End If
					Next
				End If
			End If
		ElseIf FigType < FigTypeConstants.FIG_FUNDAMENTAL Then
			If dn <= 2 Then
				If MfPrev IsNot Nothing Then
					mf = MfPrev
					mf.MfNext = Nothing
					MfPrev = Nothing
					RemoveMfItem(Me, False)
					My.Forms.frmMain.SetMfActive(mf, False)
					Exit Sub
				End If
				GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
				pubErrorOccurred = True
				Exit Sub
			End If
			' On open plain splines, bSetVector hands the work to SplineDel(1). Otherwise the end
			' vector is cleared, keeping only the VECTOR_START_FROMLINE bit.
			If FigType = FigTypeConstants.FIG_CURVE And Len(FundType) = 0 And Not Closed Then
				If bSetVector Then
					SplineDel(1)
					Exit Sub
				End If
				UseVector = UseVector And VectorStyleConstants.VECTOR_START_FROMLINE
				EndVector = 0
				EndVecLength = 0
			End If
			If FundType = "bezier" Then
				If dn <= 4 Then
					GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
					pubErrorOccurred = True
					Exit Sub
				End If
				If (dn - 1) Mod 3 <> 0 Then
					GMsgBox("ベジェ曲線のハンドルは削除できません。", MsgBoxStyle.Information, "", Nothing, 0)
					pubErrorOccurred = True
					Exit Sub
				End If
				If MfNext IsNot Nothing Then
					MfNext.MfPrev = Nothing
					MfNext = Nothing
				End If
				Closed = False
				' Dropping the count by 3 removes the last anchor and its two in-handles.
				dn = dn - 3
			Else
				If MfNext IsNot Nothing Then
					MfNext.MfPrev = Nothing
					MfNext = Nothing
				End If
				Closed = False
				' LinkDeleteLast runs before dn shrinks, while the old last point is still
				' counted.
				LinkDeleteLast()
				dn = dn - 1
			End If
			CalcPoints(False)
		End If
	End Sub

	''' <summary>
	''' Insertion is allowed only when the point exactly matches neither the point at nIndex nor the
	''' one before it. nIndex may equal dn, which appends.
	''' </summary>
	Public Function CanInsertData(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single) As Boolean
		If FigType < FigTypeConstants.FIG_FUNDAMENTAL AndAlso nIndex <= dn Then
			If nIndex >= dn OrElse dx(nIndex) <> X OrElse dy(nIndex) <> Y Then
				If nIndex <= 0 OrElse dx(nIndex - 1) <> X OrElse dy(nIndex - 1) <> Y Then
					CanInsertData = True
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Same guard as CanInsertData, but points closer than 0.0001 on both axes count as duplicates.
	''' No CalcPoints call follows here.
	''' </summary>
	Public Sub InsertData(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single)
		If FigType < FigTypeConstants.FIG_FUNDAMENTAL AndAlso nIndex <= dn Then
			If nIndex >= dn OrElse Not (Math.Abs(dx(nIndex) - X) < 0.0001) OrElse Not (Math.Abs(dy(nIndex) - Y) < 0.0001) Then
				If nIndex <= 0 OrElse Not (Math.Abs(dx(nIndex - 1) - X) < 0.0001) OrElse Not (Math.Abs(dy(nIndex - 1) - Y) < 0.0001) Then
					If FundType = "bezier" Then
						' For "bezier", only an nIndex of 3m+1 (just after anchor 3m) becomes an
						' anchor slot 3(m+1); any other index inserts nothing.
						nIndex = nIndex - 1 + 3
						If nIndex Mod 3 = 0 Then
							Dim k As Short
							' The check runs before each of the three increments, so the array
							' grows whenever dn reaches a multiple of BIN100 and no boundary is
							' skipped.
							If dn Mod BIN100 = 0 Then
								ReDim Preserve dx(dn + BIN99)
								ReDim Preserve dy(dn + BIN99)
							End If
							dn = dn + 1
							If dn Mod BIN100 = 0 Then
								ReDim Preserve dx(dn + BIN99)
								ReDim Preserve dy(dn + BIN99)
							End If
							dn = dn + 1
							If dn Mod BIN100 = 0 Then
								ReDim Preserve dx(dn + BIN99)
								ReDim Preserve dy(dn + BIN99)
							End If
							dn = dn + 1
							' Shifts the old entries from the in-handle nIndex-1 up to the end by
							' three, working backwards so nothing is overwritten.
							For k = dn - 4 To nIndex - 1 Step -1
								dx(k + 3) = dx(k)
								dy(k + 3) = dy(k)
							Next
							dx(nIndex) = X
							dy(nIndex) = Y
							' The new in-handle sits midway between the previous out-handle and
							' the new anchor. The out-handle mirrors it across the anchor. If
							' dx(1)=2 and X=10, then dx(2)=6 and dx(4)=14.
							dx(nIndex - 1) = (dx(nIndex - 2) + dx(nIndex)) / 2
							dy(nIndex - 1) = (dy(nIndex - 2) + dy(nIndex)) / 2
							dx(nIndex + 1) = 2 * dx(nIndex) - dx(nIndex - 1)
							dy(nIndex + 1) = 2 * dy(nIndex) - dy(nIndex - 1)
						End If
					Else
						' The array grows once dn reaches a multiple of BIN100, so index dn stays
						' writable.
						If dn Mod BIN100 = 0 Then
							ReDim Preserve dx(dn + BIN99)
							ReDim Preserve dy(dn + BIN99)
						End If
						If nIndex < dn Then
							' Moves nIndex..dn-1 up by one slot; with dn=3 and nIndex=1, this is
							' two elements, or 8 bytes.
							RtlMoveMemorySS(dx(nIndex + 1), dx(nIndex), (dn - nIndex) * 4)
							RtlMoveMemorySS(dy(nIndex + 1), dy(nIndex), (dn - nIndex) * 4)
						End If
						dx(nIndex) = X
						dy(nIndex) = Y
						dn = dn + 1
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Inserts a point without changing the drawn shape. Curves pass nIndex-1 to the spline or
	''' bezier inserter. Lines snap the point onto the segment it splits. The duplicate check here
	''' rejects only a match on both axes.
	''' </summary>
	Public Sub InsertDataNoChange(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single)
		Dim i As Integer, best As Integer
		If FigType < FigTypeConstants.FIG_FUNDAMENTAL AndAlso nIndex <= dn Then
			If nIndex >= dn OrElse Not (Math.Abs(dx(nIndex) - X) < 0.0001 And Math.Abs(dy(nIndex) - Y) < 0.0001) Then
				If nIndex <= 0 OrElse Not (Math.Abs(dx(nIndex - 1) - X) < 0.0001 And Math.Abs(dy(nIndex - 1) - Y) < 0.0001) Then
					If FigType = FigTypeConstants.FIG_CURVE Then
						If FundType = "" Then
							InsertSplinePoint(nIndex - 1, X, Y)
							Exit Sub
						End If
						InsertBezierPoint(nIndex - 1, X, Y)
						Exit Sub
					End If
					Dim dist As Single
					Dim minDist As Single = 1.0E+33F
					Dim px As Single, py As Single
					' Lines read dx(nIndex-1) and dx(nIndex), so nIndex must be an interior index.
					' The search samples 999 interior thousandths of the segment and keeps the
					' closest. For (0,0)-(10,0) and a click at (3.3,2), i=330 gives (3.3,0).
					If FigType = FigTypeConstants.FIG_LINE Then
						For i = 1 To 999
							px = (dx(nIndex - 1) * (1000 - i) + dx(nIndex) * i) / 1000 - X
							py = (dy(nIndex - 1) * (1000 - i) + dy(nIndex) * i) / 1000 - Y
							dist = px * px + py * py
							If dist < minDist Then
								minDist = dist
								best = i
							End If
						Next
						px = (dx(nIndex - 1) * (1000 - best) + dx(nIndex) * best) / 1000
						py = (dy(nIndex - 1) * (1000 - best) + dy(nIndex) * best) / 1000
					Else
						' Other non-curve types insert the point exactly as given.
						px = X
						py = Y
					End If
					' Same grow-shift-store steps as the non-bezier branch of InsertData.
					If dn Mod BIN100 = 0 Then
						ReDim Preserve dx(dn + BIN99)
						ReDim Preserve dy(dn + BIN99)
					End If
					If nIndex < dn Then
						RtlMoveMemorySS(dx(nIndex + 1), dx(nIndex), (dn - nIndex) * 4)
						RtlMoveMemorySS(dy(nIndex + 1), dy(nIndex), (dn - nIndex) * 4)
					End If
					dx(nIndex) = px
					dy(nIndex) = py
					dn = dn + 1
				End If
			End If
		End If
	End Sub

End Class
