' Removes, trims or shifts the points of line and curve figures against a horizontal limit yTop or
' a vertical limit xLeft, working on the shared point arrays dx and dy, of which the first dn
' entries are in use. Group figures with an empty FundType pass each call on to every child, and
' data-source figures are left alone. In modes 1 to 3 the work is limited to a stretch of the
' other coordinate, which must then be monotone. A descending figure is reversed into ascending
' order first and put back in its own direction at the end. Return value 1 means the figure was
' not monotone.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Math
Partial Friend Class MfMake

	
	''' <summary>
	''' Drops the points in the selected x range whose y is below yTop, or with bInterpolate keeps
	''' their x and moves them onto the line between the nearest kept neighbours. Returns 1 when x
	''' is not monotone in modes 1 to 3. Otherwise it returns 0, including when too few points would
	''' remain.
	''' </summary>
	Function TopDeletePoints(ByVal yTop As Single, ByVal bInterpolate As Boolean, ByVal nMode As Integer, ByVal xValue As Single, ByVal xValue2 As Single) As Integer
		Dim indx2, nIndex, nBound As Integer
		Dim dx2(), dy2() As Single
		Dim i, j, nLast, nFirst As Integer
		Dim dx3(), dy3() As Single
		
		If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
		If nMode = 3 AndAlso xValue2 = 0 Then Exit Function
		
		' A group returns the last nonzero result of its children, so one failing child is enough
		' to make the group return 1.
		If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
			For Each fig As MfMake In Children
				Dim nRet As Integer = fig.TopDeletePoints(yTop, bInterpolate, nMode, xValue, xValue2)
				If nRet <> 0 Then
					TopDeletePoints = nRet
				End If
			Next
			Exit Function
		End If
		If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Function
		If yTop < dymin Or dymax < yTop Then Exit Function
		
		' Range modes need x in order. Equal first and last x, or any turn in direction, returns
		' 1. A descending figure is copied reversed into dx2 and dy2 and written back, and a
		' nonzero nBound marks this reversal for every later exit.
		If nMode > 0 Then
			If dx(0) < dx(dn - 1) Then
				For i = 0 To dn - 2
					If dx(i) > dx(i + 1) Then
						TopDeletePoints = 1
						Exit Function
					End If
				Next
			ElseIf dx(0) > dx(dn - 1) Then
				For i = 0 To dn - 2
					If dx(i) < dx(i + 1) Then
						TopDeletePoints = 1
						Exit Function
					End If
				Next
				nBound = dn - 1
				ReDim dx2(nBound)
				ReDim dy2(nBound)
				For i = 0 To nBound
					dx2(i) = dx(nBound - i)
					dy2(i) = dy(nBound - i)
				Next
				' RtlMoveMemory copies bytes, and each Single takes 4 of them.
				RtlMoveMemorySS(dx(0), dx2(0), 4 * dn)
				RtlMoveMemorySS(dy(0), dy2(0), 4 * dn)
			Else
				TopDeletePoints = 1
				Exit Function
			End If
		End If
		
		' [nIndex, indx2) is the half-open index range to work on. Example with dx = 0,1,2,3 and
		' mode 3, xValue = 1, xValue2 = 1: the backward scan stops at i = 0, so nIndex = 1; the
		' forward scan stops at i = 3, so indx2 = 3. Only points 1 and 2 are tested. Any other
		' nMode matches no case, which leaves both at 0.
		Select Case nMode
			Case 0
				nIndex = 0
				indx2 = dn
			Case 1
				For i = 0 To dn - 1
					If dx(i) > xValue Then Exit For
				Next
				nIndex = 0
				indx2 = i
			Case 2
				For i = dn - 1 To 0 Step -1
					If dx(i) < xValue Then Exit For
				Next
				nIndex = i + 1
				indx2 = dn
			Case 3
				For i = dn - 1 To 0 Step -1
					If dx(i) < xValue Then Exit For
				Next
				nIndex = i + 1
				For i = 0 To dn - 1
					If dx(i) > xValue + xValue2 Then Exit For
				Next
				indx2 = i
		End Select
		
		' An empty range changes nothing, but the arrays still need their original direction back.
		If nIndex = indx2 Then
			If nBound <> 0 Then RestoreReversedPoints(dx2, dy2, nBound)
		Else
			' dx3 and dy3 are sized to the full capacity of dx, so kept points can stay at their
			' original indexes.
			ReDim dx3(UBound(dx))
			ReDim dy3(UBound(dx))
			If bInterpolate Then
				If nIndex > 0 Then
					For i = 0 To nIndex - 1
						dx3(i) = dx(i)
						dy3(i) = dy(i)
					Next
				End If
				' nLast is the last kept index, starting just before the range. Example with dx =
				' 0..3, dy = 5,1,1,5, yTop = 3: points 0 and 3 are kept. Points 1 and 2 get y = 5
				' + 0/3*(x-0) = 5, so the dip is flattened and dn stays 4.
				nLast = nIndex - 1
				For i = nIndex To indx2 - 1
					If dy(i) >= yTop Then
						dx3(i) = dx(i)
						dy3(i) = dy(i)
						If i > nLast + 1 Then
							If nLast >= 0 Then
								For j = nLast + 1 To i - 1
									dx3(j) = dx(j)
									If dx(i) = dx(nLast) Then
										dy3(j) = dy(nLast)
									Else
										dy3(j) = dy(nLast) + (dy(i) - dy(nLast)) / (dx(i) - dx(nLast)) * (dx(j) - dx(nLast))
									End If
								Next
							Else
								' Removed points with no kept point before them are cut off:
								' nFirst moves the start of the result past them.
								nFirst = i
							End If
						End If
						nLast = i
					End If
				Next
				' Removed points at the end of the range are interpolated toward the first point
				' past the range when there is one. Otherwise they are cut off by ending the
				' result at nLast + 1.
				If indx2 < dn Then
					If indx2 > nLast + 1 Then
						If nLast >= 0 Then
							For j = nLast + 1 To indx2 - 1
								dx3(j) = dx(j)
								If dx(indx2) = dx(nLast) Then
									dy3(j) = dy(nLast)
								Else
									dy3(j) = dy(nLast) + (dy(indx2) - dy(nLast)) / (dx(indx2) - dx(nLast)) * (dx(j) - dx(nLast))
								End If
							Next
						Else
							nFirst = indx2
						End If
					End If
					For i = indx2 To dn - 1
						dx3(i) = dx(i)
						dy3(i) = dy(i)
					Next
					j = dn
				Else
					j = nLast + 1
				End If
				' At least two points must remain. If not, the arrays are restored, the user is
				' told, and the figure is left as it was.
				If j - nFirst < 2 Then
					If nBound <> 0 Then RestoreReversedPoints(dx2, dy2, nBound)
					modMain.GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
					Exit Function
				End If
				dn = j - nFirst
				' If the arrays were reversed, the result is copied back in reverse, so the figure
				' keeps its original direction.
				If nBound = 0 Then
					RtlMoveMemorySS(dx(0), dx3(nFirst), 4 * dn)
					RtlMoveMemorySS(dy(0), dy3(nFirst), 4 * dn)
				Else
					nBound = dn - 1
					For i = 0 To nBound
						dx(i) = dx3(nFirst + nBound - i)
						dy(i) = dy3(nFirst + nBound - i)
					Next
				End If
			Else
				' Without interpolation, removed points are simply skipped. In the example above
				' the result would be dx = 0,3 and dy = 5,5.
				If nIndex > 0 Then
					For i = 0 To nIndex - 1
						dx3(i) = dx(i)
						dy3(i) = dy(i)
					Next
				End If
				j = nIndex
				For i = nIndex To indx2 - 1
					If dy(i) >= yTop Then
						dx3(j) = dx(i)
						dy3(j) = dy(i)
						j = j + 1
					End If
				Next
				For i = indx2 To dn - 1
					dx3(j) = dx(i)
					dy3(j) = dy(i)
					j = j + 1
				Next
				If j < 2 Then
					If nBound <> 0 Then RestoreReversedPoints(dx2, dy2, nBound)
					modMain.GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
					Exit Function
				End If
				dn = j
				If nBound = 0 Then
					RtlMoveMemorySS(dx(0), dx3(0), 4 * dn)
					RtlMoveMemorySS(dy(0), dy3(0), 4 * dn)
				Else
					nBound = dn - 1
					For i = 0 To nBound
						dx(i) = dx3(nBound - i)
						dy(i) = dy3(nBound - i)
					Next
				End If
			End If
			If dn <= 1 Then
				dx(1) = dx(0) + 10
				dy(1) = dy(0) + 10
				dn = 2
			End If
			' CalcPoints runs only when the point list has changed.
			CalcPoints(False)
		End If
		
	End Function
	
	''' <summary>
	''' Clips the selected x range at the level yTop. Each run of points with dy &lt;= yTop becomes
	''' two points on yTop where the line enters and leaves the run, joined by a flat segment. The
	''' return rules are the same as in TopDeletePoints.
	''' </summary>
	Function TopTrimPoints(ByVal yTop As Single, ByVal nMode As Integer, ByVal xValue As Single, ByVal xValue2 As Single) As Integer
		Dim i, nIndex, nBound As Integer
		Dim indx2 As Integer
		Dim bOverTop As Boolean
		Dim dx2(), dy2() As Single
		
		If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
		If nMode = 3 AndAlso xValue2 = 0 Then Exit Function
		
		If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
			For Each fig As MfMake In Children
				Dim nRet As Integer = fig.TopTrimPoints(yTop, nMode, xValue, xValue2)
				If nRet <> 0 Then
					TopTrimPoints = nRet
				End If
			Next
			Exit Function
		End If
		If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Function
		If dymax < yTop Or yTop < dymin Then Exit Function
		
		If nMode > 0 Then
			If dx(0) < dx(dn - 1) Then
				For i = 0 To dn - 2
					If dx(i) > dx(i + 1) Then
						TopTrimPoints = 1
						Exit Function
					End If
				Next
			ElseIf dx(0) > dx(dn - 1) Then
				For i = 0 To dn - 2
					If dx(i) < dx(i + 1) Then
						TopTrimPoints = 1
						Exit Function
					End If
				Next
				nBound = dn - 1
				ReDim dx2(nBound)
				ReDim dy2(nBound)
				For i = 0 To nBound
					dx2(i) = dx(nBound - i)
					dy2(i) = dy(nBound - i)
				Next
				RtlMoveMemorySS(dx(0), dx2(0), 4 * dn)
				RtlMoveMemorySS(dy(0), dy2(0), 4 * dn)
			Else
				TopTrimPoints = 1
				Exit Function
			End If
		End If
		
		Select Case nMode
			Case 0
				nIndex = 0
				indx2 = dn
			' indx2 = i + 1 takes in the first point past the bound, capped at dn, so the segment
			' that crosses the bound can still be clipped.
			Case 1
				For i = 0 To dn - 1
					If dx(i) > xValue Then Exit For
				Next
				nIndex = 0
				indx2 = i + 1
				If indx2 > dn Then indx2 = dn
			Case 2
				For i = dn - 1 To 0 Step -1
					If dx(i) < xValue Then Exit For
				Next
				' Max(i, 0) starts the range at the last point before xValue for the same reason.
				nIndex = Max(i, 0)
				indx2 = dn
			Case 3
				For i = dn - 1 To 0 Step -1
					If dx(i) < xValue Then Exit For
				Next
				nIndex = Max(i, 0)
				For i = 0 To dn - 1
					If dx(i) > xValue + xValue2 Then Exit For
				Next
				indx2 = i + 1
				If indx2 > dn Then indx2 = dn
		End Select
		
		' The reversal is undone here inline, using dx2 and dy2 as they were filled above.
		If nIndex = indx2 Then
			If nBound > 0 Then
				For i = 0 To nBound
					dx(i) = dx2(nBound - i)
					dy(i) = dy2(nBound - i)
				Next
			End If
		Else
			i = nIndex
			' A point at or beyond yTop counts as over the edge. In modes 2 and 3 a first point that
			' lies before the range is never treated as over the edge.
			bOverTop = dy(i) <= yTop AndAlso (nMode < 2 OrElse dx(i) >= xValue)
			' Example with dx = 0..3, dy = 5,1,1,5, yTop = 3: at i = 1 a crossing (0.5, 3) is
			' inserted; the first 1 is deleted; the second becomes (2 + 1*2/4, 3) = (2.5, 3). The
			' result is (0,5), (0.5,3), (2.5,3), (3,5).
			Do
				i = i + 1
				If i = indx2 Then Exit Do
				If bOverTop Then
					If dy(i) <= yTop Then
						' While still over the edge, the previous point is removed by shifting the
						' tail left. i, dn and indx2 all step back, so a run shrinks to its last
						' point.
						RtlMoveMemorySS(dx(i - 1), dx(i), (dn - i) * 4)
						RtlMoveMemorySS(dy(i - 1), dy(i), (dn - i) * 4)
						i = i - 1
						dn = dn - 1
						indx2 = indx2 - 1
					Else
						' The point kept from the run slides along its segment to where the line
						' crosses yTop, leaving the run.
						dx(i - 1) = dx(i - 1) + (dx(i) - dx(i - 1)) * (yTop - dy(i - 1)) / (dy(i) - dy(i - 1))
						dy(i - 1) = yTop
						bOverTop = False
					End If
				ElseIf dy(i) < yTop Then
					' No point is inserted when the previous point already lies exactly on yTop.
					If dy(i - 1) <> yTop Then
						' When dn is a multiple of BIN100, capacity is added before the tail is
						' shifted right to make room for the entering crossing.
						If dn Mod BIN100 = 0 Then
							ReDim Preserve dx(dn + BIN99)
							ReDim Preserve dy(dn + BIN99)
						End If
						RtlMoveMemorySS(dx(i + 1), dx(i), (dn - i) * 4)
						RtlMoveMemorySS(dy(i + 1), dy(i), (dn - i) * 4)
						dy(i) = yTop
						dx(i) = dx(i - 1) + (dx(i + 1) - dx(i - 1)) * (dy(i - 1) - yTop) / (dy(i - 1) - dy(i + 1))
						i = i + 1
						dn = dn + 1
						indx2 = indx2 + 1
					End If
					bOverTop = True
				End If
			Loop
			' A run still open at the end of the range loses its last point, so it ends at its
			' entering crossing. Mode 1 keeps that point.
			If bOverTop And Not nMode = 1 Then
				If indx2 < dn Then
					RtlMoveMemorySS(dx(indx2 - 1), dx(indx2), (dn - indx2) * 4)
					RtlMoveMemorySS(dy(indx2 - 1), dy(indx2), (dn - indx2) * 4)
				End If
				dn = dn - 1
			End If
			' The count has changed, so the reversed copy is rebuilt from the new dn before the
			' original direction is restored.
			If nBound > 0 Then
				nBound = dn - 1
				ReDim dx2(nBound)
				ReDim dy2(nBound)
				For i = 0 To nBound
					dx2(i) = dx(nBound - i)
					dy2(i) = dy(nBound - i)
				Next
				RtlMoveMemorySS(dx(0), dx2(0), 4 * dn)
				RtlMoveMemorySS(dy(0), dy2(0), 4 * dn)
			End If
			RemoveOverwrappedPoints()
		End If
	End Function
	
	''' <summary>
	''' Moves points left of xLeft onto xLeft. Mode 0 moves all of them, mode 1 only those with dy
	''' &lt; yValue, and mode 2 only those with dy &gt; yValue. Nothing is returned, and groups just
	''' pass the call on.
	''' </summary>
	Sub LeftAlignPoints(ByVal xLeft As Single, ByVal nMode As Integer, ByVal yValue As Single, ByVal yValue2 As Single)
		Dim i As Integer
		
		If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub
		If nMode = 3 AndAlso yValue2 = 0 Then Exit Sub
		
		If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
			For Each fig As MfMake In Children
				fig.LeftAlignPoints(xLeft, nMode, yValue, yValue2)
			Next
		ElseIf FigType = modMain.FigTypeConstants.FIG_LINE Or FigType = modMain.FigTypeConstants.FIG_CURVE Then
			Select Case nMode
				Case 0
					For i = 0 To dn - 1
						If dx(i) < xLeft Then
							dx(i) = xLeft
						End If
					Next
				Case 1
					For i = 0 To dn - 1
						If dx(i) < xLeft And dy(i) < yValue Then
							dx(i) = xLeft
						End If
					Next
				Case 2
					For i = 0 To dn - 1
						If dx(i) < xLeft And dy(i) > yValue Then
							dx(i) = xLeft
						End If
					Next
			End Select
			RemoveOverwrappedPoints()
		End If
	End Sub
	
	''' <summary>
	''' The same as TopDeletePoints with the axes swapped. Ranges are chosen on y, which must be
	''' monotone, and points with dx &lt; xLeft are removed or moved onto the line between kept
	''' neighbours.
	''' </summary>
	Function LeftDeletePoints(ByVal xLeft As Single, ByVal bInterpolate As Boolean, ByVal nMode As Integer, ByVal yValue As Single, ByVal yValue2 As Single) As Integer
		Dim indx2, nIndex, nBound As Integer
		Dim dx2(), dy2() As Single
		Dim i, j, nLast, nFirst As Integer
		Dim dx3(), dy3() As Single
		
		If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
		If nMode = 3 AndAlso yValue2 = 0 Then Exit Function
		
		If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
			For Each fig As MfMake In Children
				Dim nRet As Integer = fig.LeftDeletePoints(xLeft, bInterpolate, nMode, yValue, yValue2)
				If nRet <> 0 Then
					LeftDeletePoints = nRet
				End If
			Next
			Exit Function
		End If
		If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Function
		' Nothing happens when xLeft is outside the cached horizontal extent dxmin..dxmax.
		If xLeft < dxmin Or dxmax < xLeft Then Exit Function
		
		' The monotonicity test and the reversal are done on dy here, because the range modes
		' select by y.
		If nMode > 0 Then
			If dy(0) < dy(dn - 1) Then
				For i = 0 To dn - 2
					If dy(i) > dy(i + 1) Then
						LeftDeletePoints = 1
						Exit Function
					End If
				Next
			ElseIf dy(0) > dy(dn - 1) Then
				For i = 0 To dn - 2
					If dy(i) < dy(i + 1) Then
						LeftDeletePoints = 1
						Exit Function
					End If
				Next
				nBound = dn - 1
				ReDim dx2(nBound)
				ReDim dy2(nBound)
				For i = 0 To nBound
					dx2(i) = dx(nBound - i)
					dy2(i) = dy(nBound - i)
				Next
				RtlMoveMemorySS(dx(0), dx2(0), 4 * dn)
				RtlMoveMemorySS(dy(0), dy2(0), 4 * dn)
			Else
				LeftDeletePoints = 1
				Exit Function
			End If
		End If
		
		Select Case nMode
			Case 0
				nIndex = 0
				indx2 = dn
			Case 1
				For i = 0 To dn - 1
					If dy(i) > yValue Then Exit For
				Next
				nIndex = 0
				indx2 = i
			Case 2
				For i = dn - 1 To 0 Step -1
					If dy(i) < yValue Then Exit For
				Next
				nIndex = i + 1
				indx2 = dn
			Case 3
				For i = dn - 1 To 0 Step -1
					If dy(i) < yValue Then Exit For
				Next
				nIndex = i + 1
				For i = 0 To dn - 1
					If dy(i) > yValue + yValue2 Then Exit For
				Next
				indx2 = i
		End Select
		
		If nIndex = indx2 Then
			If nBound <> 0 Then RestoreReversedPoints(dx2, dy2, nBound)
		Else
			ReDim dx3(UBound(dx))
			ReDim dy3(UBound(dx))
			If bInterpolate Then
				If nIndex > 0 Then
					For i = 0 To nIndex - 1
						dx3(i) = dx(i)
						dy3(i) = dy(i)
					Next
				End If
				nLast = nIndex - 1
				For i = nIndex To indx2 - 1
					' A point is kept when it lies at or to the right of xLeft.
					If xLeft <= dx(i) Then
						dx3(i) = dx(i)
						dy3(i) = dy(i)
						If i > nLast + 1 Then
							If nLast >= 0 Then
								For j = nLast + 1 To i - 1
									' Interpolation is done along y: each moved point keeps its
									' own dy, and its dx is taken from the line through the kept
									' neighbours at that height.
									dx3(j) = dx(nLast) + (dx(i) - dx(nLast)) / (dy(i) - dy(nLast)) * (dy(j) - dy(nLast))
									dy3(j) = dy(j)
								Next
							Else
								nFirst = i
							End If
						End If
						nLast = i
					End If
				Next
				If indx2 < dn Then
					If indx2 > nLast + 1 Then
						If nLast >= 0 Then
							For j = nLast + 1 To indx2 - 1
								dx3(j) = dx(nLast) + (dx(indx2) - dx(nLast)) / (dy(indx2) - dy(nLast)) * (dy(j) - dy(nLast))
								dy3(j) = dy(j)
							Next
						Else
							nFirst = indx2
						End If
					End If
					For i = indx2 To dn - 1
						dx3(i) = dx(i)
						dy3(i) = dy(i)
					Next
					j = dn
				Else
					j = nLast + 1
				End If
				' As in TopDeletePoints, fewer than two remaining points leaves the figure
				' unchanged and informs the user.
				If j - nFirst < 2 Then
					If nBound <> 0 Then RestoreReversedPoints(dx2, dy2, nBound)
					modMain.GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
					Exit Function
				End If
				dn = j - nFirst
				If nBound = 0 Then
					RtlMoveMemorySS(dx(0), dx3(nFirst), 4 * dn)
					RtlMoveMemorySS(dy(0), dy3(nFirst), 4 * dn)
				Else
					nBound = dn - 1
					For i = 0 To nBound
						dx(i) = dx3(nFirst + nBound - i)
						dy(i) = dy3(nFirst + nBound - i)
					Next
				End If
			Else
				If nIndex > 0 Then
					For i = 0 To nIndex - 1
						dx3(i) = dx(i)
						dy3(i) = dy(i)
					Next
				End If
				j = nIndex
				For i = nIndex To indx2 - 1
					If xLeft <= dx(i) Then
						dx3(j) = dx(i)
						dy3(j) = dy(i)
						j = j + 1
					End If
				Next
				For i = indx2 To dn - 1
					dx3(j) = dx(i)
					dy3(j) = dy(i)
					j = j + 1
				Next
				If j < 2 Then
					If nBound <> 0 Then RestoreReversedPoints(dx2, dy2, nBound)
					modMain.GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
					Exit Function
				End If
				dn = j
				If nBound = 0 Then
					RtlMoveMemorySS(dx(0), dx3(0), 4 * dn)
					RtlMoveMemorySS(dy(0), dy3(0), 4 * dn)
				Else
					nBound = dn - 1
					For i = 0 To nBound
						dx(i) = dx3(nBound - i)
						dy(i) = dy3(nBound - i)
					Next
				End If
			End If
			If dn <= 1 Then
				dx(1) = dx(0) + 10
				dy(1) = dy(0) + 10
				dn = 2
			End If
			CalcPoints(False)
		End If

	End Function
End Class
