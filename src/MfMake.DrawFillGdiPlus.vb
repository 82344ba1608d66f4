' Fills a region with the current fill style: hatch lines, a gradient built line by line, a
' gradient handed to GDI+ helpers, or an alpha-blended fill drawn through the raw device context.
' A second routine restores and deletes GDI objects selected into a device context. Hatch and
' line-built gradients test the region pixel by pixel with IsVisible. The flag k tracks whether a
' run of visible pixels is open, and one segment is drawn when the run closes. In EMF mode the
' region becomes the clip and segments overshoot their runs; otherwise segments are pulled in by
' half the pen width. DrawFill disposes the region it receives on every path, so callers must not
' use it afterwards.
Option Strict Off
Option Explicit On
Partial Friend Class MfMake

	''' <summary>
	''' sc scales FillWidth and FillPitch into device units, and it is also the pen width used for
	''' the line-built gradient fills.
	''' </summary>
	Private Sub DrawFill(ByVal g As Graphics, ByVal gRegion As Region, ByVal sc As Single)

		Dim myPen As Pen
		Dim lineWidth As Integer
		Dim i, j, k, n, k1, k3 As Integer
		Dim c1, c2, mStart, mEnd, col, lastCol As Integer
		Dim y1, x1 As Integer
		Dim fs As FillStyleConstants
		Dim pitch As Single
		Dim Rect(3) As Integer
		' The region's bounding box is rounded to integers in Rect as left, top, right, bottom,
		' and every scan loop below walks this box.
		Dim RectF As RectangleF = gRegion.GetBounds(g)
		Rect(0) = CInt(RectF.Left)
		Rect(1) = CInt(RectF.Top)
		Rect(2) = CInt(RectF.Right)
		Rect(3) = CInt(RectF.Bottom)
		' lineWidth is kept at 1 or more, so a tiny or zero FillWidth still gives a visible pen.
		lineWidth = CInt(FillWidth * sc)
		If lineWidth < 1 Then lineWidth = 1
		' In EMF mode x1 and y1 are negative, so each segment is stretched by lineWidth past both
		' ends of its run and the clip trims it back to the region edge. For example, lineWidth 4
		' and a run covering x 10..19 (first hidden pixel 20) draws from 6 to 24.
		If pubOutEMF Then
			y1 = -lineWidth
			x1 = -lineWidth
			g.Clip = gRegion
		Else
			' Without a clip, segments are pulled in by half the width, rounded down by Int. With
			' width 4 the same run draws from 12 to 18, so the pen's square ends stay inside the
			' region.
			x1 = Int(FillWidth * sc / 2)
			y1 = Int(FillWidth * sc / 2)
		End If
		pitch = FillPitch * sc
		' A zero FillPitch falls back to a spacing of 2 device units per scale step.
		If pitch = 0 Then pitch = 2 * sc
		' Pitch magnitudes below 1 are raised to 1, because CInt of such a value can round to 0
		' and a For loop with Step 0 never ends. For example, 0.4 becomes 1. The sign, which picks
		' the scan direction, is kept.
		If 0 < pitch And pitch < 1 Then pitch = 1
		If -1 < pitch And pitch < 0 Then pitch = -1
		fs = FillStyle
		Select Case fs
			' Every hatch style has an enum value up to FSDiagonalCross. The four blocks below are
			' tested independently, so FSCross runs two of them and FSDiagonalCross runs the two
			' diagonal ones. A value in this range that matches none of them draws nothing.
			Case Is <= FillStyleConstants.FSDiagonalCross
				If fs = FillStyleConstants.FSHorizontal Or fs = FillStyleConstants.FSCross Then
					myPen = New Pen(ColorTranslator.FromOle(FillColor), lineWidth)
					' When an EPS file is open, each hatch direction is written as its own path:
					' newpath opens it here, and EPSDrawLine closes it after the scan.
					If fidEPS Then PrintLine(fidEPS, "newpath")
					If 0 < pitch Then
						' A positive pitch places rows from one pitch below the top edge down to
						' the bottom.
						For i = CInt(Rect(1) + pitch) To Rect(3) - 1 Step CInt(pitch)
							' The scan runs one pixel past the right edge, so a run that reaches
							' the edge is closed by a hidden sample and k is back to 0 before the
							' next row.
							For j = Rect(0) To Rect(2) + 1
								If gRegion.IsVisible(j, i) Then
									If k = 0 Then
										k1 = j
										k = 1
									End If
								ElseIf k = 1 Then
									' k1 is the first visible pixel and j is the first hidden one
									' after it, adjusted by the mode offsets worked out above.
									g.DrawLine(myPen, k1 + x1, i, j - y1, i)
									k = 0
								End If
							Next
						Next
					Else
						' A negative pitch places rows from the bottom edge upward, with the first
						' row one pitch above the bottom.
						For i = CInt(Rect(3) + pitch) To Rect(1) + 1 Step CInt(pitch)
							For j = Rect(0) To Rect(2) + 1
								If gRegion.IsVisible(j, i) Then
									If k = 0 Then
										k1 = j
										k = 1
									End If
								ElseIf k = 1 Then
									g.DrawLine(myPen, k1 + x1, i, j - y1, i)
									k = 0
								End If
							Next
						Next
					End If
					If fidEPS Then EPSDrawLine(lineWidth, 0, FillColor)
					myPen.Dispose()
				End If
				' Vertical hatching mirrors the horizontal scan, with columns as the outer loop
				' and runs found down each column.
				If fs = FillStyleConstants.FSVertical Or fs = FillStyleConstants.FSCross Then
					myPen = New Pen(ColorTranslator.FromOle(FillColor), lineWidth)
					If fidEPS Then PrintLine(fidEPS, "newpath")
					If 0 < pitch Then
						For j = CInt(Rect(0) + pitch) To Rect(2) - 1 Step CInt(pitch)
							For i = Rect(1) To Rect(3) + 1
								If gRegion.IsVisible(j, i) Then
									If k = 0 Then
										k3 = i
										k = 1
									End If
								ElseIf k = 1 Then
									g.DrawLine(myPen, j, k3 + x1, j, i - y1)
									k = 0
								End If
							Next
						Next
					Else
						For j = CInt(Rect(2) + pitch) To Rect(0) + 1 Step CInt(pitch)
							For i = Rect(1) To Rect(3) + 1
								If gRegion.IsVisible(j, i) Then
									If k = 0 Then
										k3 = i
										k = 1
									End If
								ElseIf k = 1 Then
									g.DrawLine(myPen, j, k3 + x1, j, i - y1)
									k = 0
								End If
							Next
						Next
					End If
					If fidEPS Then EPSDrawLine(lineWidth, 0, FillColor)
					myPen.Dispose()
				End If
				If fs = FillStyleConstants.FSRightDiagonal Or fs = FillStyleConstants.FSDiagonalCross Then
					myPen = New Pen(ColorTranslator.FromOle(FillColor), lineWidth)
					If fidEPS Then PrintLine(fidEPS, "newpath")
					' n is the box height plus one. It is both the length of each diagonal walk
					' and how far left of the box the start columns begin, so diagonals entering
					' through the left edge still reach the box.
					n = Rect(3) - Rect(1) + 1
					If 0 < pitch Then
						For j = Rect(0) - n To Rect(2) Step CInt(pitch)
							For i = 0 To n
								' Each diagonal starts at column j on the top edge and steps one
								' pixel right and one down per i.
								If gRegion.IsVisible(j + i, Rect(1) + i) Then
									If k = 0 Then
										k3 = i
										k = 1
									End If
								ElseIf k = 1 Then
									' Because x and y change together along the diagonal, the same
									' offsets are added to both coordinates of each end.
									g.DrawLine(myPen, j + (k3 + x1), Rect(1) + (k3 + x1), j + (i - y1), Rect(1) + (i - y1))
									k = 0
								End If
							Next
						Next
					Else
						' With a negative pitch the start columns run from the right edge back to
						' Rect(0) - n.
						For j = Rect(2) To Rect(0) - n Step CInt(pitch)
							For i = 0 To n
								If gRegion.IsVisible(j + i, Rect(1) + i) Then
									If k = 0 Then
										k3 = i
										k = 1
									End If
								ElseIf k = 1 Then
									g.DrawLine(myPen, j + (k3 + x1), Rect(1) + (k3 + x1), j + (i - y1), Rect(1) + (i - y1))
									k = 0
								End If
							Next
						Next
					End If
					If fidEPS Then EPSDrawLine(lineWidth, 0, FillColor)
					myPen.Dispose()
				End If
				If fs = FillStyleConstants.FSLeftDiagonal Or fs = FillStyleConstants.FSDiagonalCross Then
					myPen = New Pen(ColorTranslator.FromOle(FillColor), lineWidth)
					If fidEPS Then PrintLine(fidEPS, "newpath")
					n = Rect(3) - Rect(1) + 1
					If 0 < pitch Then
						For j = Rect(0) - n To Rect(2) Step CInt(pitch)
							For i = 0 To n
								' Left diagonals start on the bottom edge and climb one pixel up
								' per step right.
								If gRegion.IsVisible(j + i, Rect(3) - i) Then
									If k = 0 Then
										k3 = i
										k = 1
									End If
								ElseIf k = 1 Then
									g.DrawLine(myPen, j + (k3 + x1), Rect(3) - (k3 + x1), j + (i - y1), Rect(3) - (i - y1))
									k = 0
								End If
							Next
						Next
					Else
						For j = Rect(2) To Rect(0) - n Step CInt(pitch)
							For i = 0 To n
								If gRegion.IsVisible(j + i, Rect(3) - i) Then
									If k = 0 Then
										k3 = i
										k = 1
									End If
								ElseIf k = 1 Then
									g.DrawLine(myPen, j + (k3 + x1), Rect(3) - (k3 + x1), j + (i - y1), Rect(3) - (i - y1))
									k = 0
								End If
							Next
						Next
					End If
					If fidEPS Then EPSDrawLine(lineWidth, 0, FillColor)
					myPen.Dispose()
				End If
			Case FillStyleConstants.FSGradationRight, FillStyleConstants.FSGradationLeft
				' Right fades from FillColor to the background colour, and Left swaps the two
				' ends.
				If fs = FillStyleConstants.FSGradationRight Then
					c1 = FillColor
					c2 = BkColor
					' With a transparent background, colour value 0 stands in for the background
					' end.
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c2 = 0
				Else
					c2 = FillColor
					c1 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c1 = 0
				End If
				' With EPS output open, the GDI+ gradient call is skipped and the line-built path
				' runs. The GDI+ branch returns early, so it repeats the disposal and clip reset
				' done at the end of the method.
				If fidEPS Then
					PrintLine(fidEPS, "newpath")
				ElseIf pubOutEMF And pubUseGradientFillApi Then
					Gdip_GradationFillRgn(g, gRegion, c1, c2, FillStyle, GradationMode)
					gRegion.Dispose()
					g.ResetClip()
					Return
				End If
				' The first pass only measures the gradient span. mStart is the first column in
				' which a run closes, and mEnd is updated at each later closing column, so it ends
				' as the last one.
				mStart = -1
				For j = Rect(0) To Rect(2) + 1
					For i = Rect(1) To Rect(3) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								If mStart = -1 Then
									mStart = j
								Else
									mEnd = j
								End If
								k = 0
							End If
						End If
					Next
				Next
				' The second pass colours each closed run by its column's position in that span.
				' lastCol starts at -1 to force a pen on the first run, and a new pen is made only
				' when the colour changes.
				lastCol = -1
				For j = Rect(0) To Rect(2) + 1
					For i = Rect(1) To Rect(3) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								col = ColorInterp(c1, c2, mStart, mEnd, j, GradationMode)
								If col <> lastCol Then
									If myPen IsNot Nothing Then myPen.Dispose()
									myPen = New Pen(ColorTranslator.FromOle(col), sc)
									lastCol = col
								End If
								' The segment runs from the first visible pixel to one past the
								' closing pixel, so adjacent colour lines leave no gap.
								g.DrawLine(myPen, j, k3, j, i + 1)
								k = 0
							End If
						End If
					Next
				Next
				If myPen IsNot Nothing Then myPen.Dispose()
			' These styles use the same two-pass method over rows, so colour varies with y.
			Case FillStyleConstants.FSGradationDown, FillStyleConstants.FSGradationUp
				If fs = FillStyleConstants.FSGradationDown Then
					c1 = FillColor
					c2 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c2 = 0
				Else
					c2 = FillColor
					c1 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c1 = 0
				End If
				If fidEPS Then
					PrintLine(fidEPS, "newpath")
				ElseIf pubOutEMF And pubUseGradientFillApi Then
					Gdip_GradationFillRgn(g, gRegion, c1, c2, FillStyle, GradationMode)
					gRegion.Dispose()
					g.ResetClip()
					Return
				End If
				mStart = -1
				For i = Rect(1) To Rect(3) + 1
					For j = Rect(0) To Rect(2) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k1 = j
								k = 1
							End If
						Else
							If k = 1 Then
								If mStart = -1 Then
									mStart = i
								Else
									mEnd = i
								End If
								k = 0
							End If
						End If
					Next
				Next
				lastCol = -1
				For i = Rect(1) To Rect(3) + 1
					For j = Rect(0) To Rect(2) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k1 = j
								k = 1
							End If
						Else
							If k = 1 Then
								col = ColorInterp(c1, c2, mStart, mEnd, i, GradationMode)
								If col <> lastCol Then
									If myPen IsNot Nothing Then myPen.Dispose()
									myPen = New Pen(ColorTranslator.FromOle(col), sc)
									lastCol = col
								End If
								g.DrawLine(myPen, k1, i, j + 1, i)
								k = 0
							End If
						End If
					Next
				Next
				If myPen IsNot Nothing Then myPen.Dispose()
			' Diagonal gradients reuse the left-diagonal walk, and the start column j serves as
			' the gradient position.
			Case FillStyleConstants.FSGradationRightDown, FillStyleConstants.FSGradationLeftUp
				If fs = FillStyleConstants.FSGradationRightDown Then
					c1 = FillColor
					c2 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c2 = 0
				Else
					c2 = FillColor
					c1 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c1 = 0
				End If
				If fidEPS Then
					PrintLine(fidEPS, "newpath")
				ElseIf pubOutEMF And pubUseGradientFillApi Then
					Gdip_GradationFillRgn(g, gRegion, c1, c2, FillStyle, GradationMode)
					gRegion.Dispose()
					g.ResetClip()
					Return
				End If
				mStart = -1
				n = Rect(3) - Rect(1) + 1
				For j = Rect(0) - n To Rect(2)
					For i = 0 To n
						If gRegion.IsVisible(j + i, Rect(3) - i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								If mStart = -1 Then
									mStart = j
								Else
									mEnd = j
								End If
								k = 0
							End If
						End If
					Next
				Next
				n = Rect(3) - Rect(1) + 1
				lastCol = -1
				For j = Rect(0) - n To Rect(2)
					For i = 0 To n
						If gRegion.IsVisible(j + i, Rect(3) - i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								col = ColorInterp(c1, c2, mStart, mEnd, j, GradationMode)
								If col <> lastCol Then
									If myPen IsNot Nothing Then myPen.Dispose()
									myPen = New Pen(ColorTranslator.FromOle(col), sc)
									lastCol = col
								End If
								g.DrawLine(myPen, j + (k3 + x1), Rect(3) - (k3 + x1), j + (i - y1), Rect(3) - (i - y1))
								k = 0
							End If
						End If
					Next
				Next
				If myPen IsNot Nothing Then myPen.Dispose()
			Case FillStyleConstants.FSGradationRightUp, FillStyleConstants.FSGradationLeftDown
				If fs = FillStyleConstants.FSGradationRightUp Then
					c1 = FillColor
					c2 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c2 = 0
				Else
					c2 = FillColor
					c1 = BkColor
					If BkMode = BkModeConstants.BKM_TRANSPARENT Then c1 = 0
				End If
				If fidEPS Then
					PrintLine(fidEPS, "newpath")
				ElseIf pubOutEMF And pubUseGradientFillApi Then
					' Unlike the other one-way gradients, this call passes the colour pair in the
					' order c2, c1.
					Gdip_GradationFillRgn(g, gRegion, c2, c1, FillStyle, GradationMode)
					gRegion.Dispose()
					g.ResetClip()
					Return
				End If
				mStart = -1
				n = Rect(3) - Rect(1) + 1
				For j = Rect(0) - n To Rect(2)
					For i = 0 To n
						If gRegion.IsVisible(j + i, Rect(1) + i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								If mStart = -1 Then
									mStart = j
								Else
									mEnd = j
								End If
								k = 0
							End If
						End If
					Next
				Next
				n = Rect(3) - Rect(1) + 1
				lastCol = -1
				For j = Rect(0) - n To Rect(2)
					For i = 0 To n
						If gRegion.IsVisible(j + i, Rect(1) + i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								col = ColorInterp(c1, c2, mStart, mEnd, j, GradationMode)
								If col <> lastCol Then
									If myPen IsNot Nothing Then myPen.Dispose()
									myPen = New Pen(ColorTranslator.FromOle(col), sc)
									lastCol = col
								End If
								g.DrawLine(myPen, j + (k3 + x1), Rect(1) + (k3 + x1), j + (i - y1), Rect(1) + (i - y1))
								k = 0
							End If
						End If
					Next
				Next
				If myPen IsNot Nothing Then myPen.Dispose()
			' Two-ended styles have no reversed variant, and they compute colours with
			' ColorInterp2 and Gdip_GradationFillRgn2 rather than the one-way versions.
			Case FillStyleConstants.FSGradationLeftRight
				c1 = FillColor
				c2 = BkColor
				If BkMode = BkModeConstants.BKM_TRANSPARENT Then c2 = 0
				If fidEPS Then
					PrintLine(fidEPS, "newpath")
				ElseIf pubOutEMF And pubUseGradientFillApi Then
					Gdip_GradationFillRgn2(g, gRegion, c1, c2, FillStyle, GradationMode)
					gRegion.Dispose()
					g.ResetClip()
					Return
				End If
				mStart = -1
				For j = Rect(0) To Rect(2) + 1
					For i = Rect(1) To Rect(3) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								If mStart = -1 Then
									mStart = j
								Else
									mEnd = j
								End If
								k = 0
							End If
						End If
					Next
				Next
				lastCol = -1
				For j = Rect(0) To Rect(2) + 1
					For i = Rect(1) To Rect(3) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k3 = i
								k = 1
							End If
						Else
							If k = 1 Then
								col = ColorInterp2(c1, c2, mStart, mEnd, j, GradationMode)
								If col <> lastCol Then
									If myPen IsNot Nothing Then myPen.Dispose()
									myPen = New Pen(ColorTranslator.FromOle(col), sc)
									lastCol = col
								End If
								g.DrawLine(myPen, j, k3, j, i + 1)
								k = 0
							End If
						End If
					Next
				Next
				If myPen IsNot Nothing Then myPen.Dispose()
			Case FillStyleConstants.FSGradationUpDown
				c1 = FillColor
				c2 = BkColor
				If BkMode = BkModeConstants.BKM_TRANSPARENT Then c2 = 0
				If fidEPS Then
					PrintLine(fidEPS, "newpath")
				ElseIf pubOutEMF And pubUseGradientFillApi Then
					Gdip_GradationFillRgn2(g, gRegion, c1, c2, FillStyle, GradationMode)
					gRegion.Dispose()
					g.ResetClip()
					Return
				End If
				mStart = -1
				For i = Rect(1) To Rect(3) + 1
					For j = Rect(0) To Rect(2) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k1 = j
								k = 1
							End If
						Else
							If k = 1 Then
								If mStart = -1 Then
									mStart = i
								Else
									mEnd = i
								End If
								k = 0
							End If
						End If
					Next
				Next
				lastCol = -1
				For i = Rect(1) To Rect(3) + 1
					For j = Rect(0) To Rect(2) + 1
						If gRegion.IsVisible(j, i) Then
							If k = 0 Then
								k1 = j
								k = 1
							End If
						Else
							If k = 1 Then
								col = ColorInterp2(c1, c2, mStart, mEnd, i, GradationMode)
								If col <> lastCol Then
									If myPen IsNot Nothing Then myPen.Dispose()
									myPen = New Pen(ColorTranslator.FromOle(col), sc)
									lastCol = col
								End If
								g.DrawLine(myPen, k1, i, j + 1, i)
								k = 0
							End If
						End If
					Next
				Next
				If myPen IsNot Nothing Then myPen.Dispose()
			Case FillStyleConstants.FSAlphaBlend
				Dim hRgn, hDC, tmpHrgn, tmpClipRgn As Integer
				' The region and the Graphics are lowered to a Win32 region and device context, so
				' the blend helper can be clipped by the region.
				hRgn = gRegion.GetHrgn(g)
				hDC = g.GetHdc.ToInt32
				tmpHrgn = CreateRectRgn(0, 0, 1, 1)
				' GetClipRgn copies any existing clip into tmpHrgn. Its result is nonzero only
				' when the device context already had a clip.
				tmpClipRgn = GetClipRgn(hDC, tmpHrgn)
				' Mode 1 is RGN_AND, which intersects the region with any existing clip. The blend
				' then fills the whole bounding box but only the region is painted.
				ExtSelectClipRgn(hDC, hRgn, 1)
				ImgEx_AlphaBlendFill(hDC, Rect(0), Rect(1), Rect(2) - Rect(0), Rect(3) - Rect(1), FillAlpha, FillColor, GradationMode)
				' The saved clip is put back, or the clip is removed when none existed before.
				If tmpClipRgn Then
					SelectClipRgn(hDC, tmpHrgn)
				Else
					SelectClipRgn(hDC, 0)
				End If
				DeleteObject(tmpHrgn)
				DeleteObject(hRgn)
				' The device context must be released before the Graphics is used again. Release
				' happens after the clip is restored and the temporary regions are deleted.
				g.ReleaseHdc()
			' Rectangular and elliptical gradients are handed whole to GDI+ helpers, again with 0
			' in place of the background when it is transparent.
			Case FillStyleConstants.FSGradationRect
				If BkMode = BkModeConstants.BKM_TRANSPARENT Then
					Gdip_GradientFillRectRgn(g, gRegion, FillColor, 0, GradationMode)
				Else
					Gdip_GradientFillRectRgn(g, gRegion, FillColor, BkColor, GradationMode)
				End If
			Case FillStyleConstants.FSGradationEllipse
				If BkMode = BkModeConstants.BKM_TRANSPARENT Then
					Gdip_RadialFillRgn(g, gRegion, FillColor, 0, GradationMode)
				Else
					Gdip_RadialFillRgn(g, gRegion, FillColor, BkColor, GradationMode)
				End If
		End Select
		' The region is owned and disposed here. The clip is reset only in EMF mode, because only
		' that mode set it.
		gRegion.Dispose()
		If pubOutEMF Then g.ResetClip()
	End Sub

	''' <summary>
	''' Both handles are ByRef and are set to 0 once released, so a second call with the same
	''' variables does nothing.
	''' </summary>
	Private Sub RestoreObjects(ByVal phdc As Integer, ByRef hObjOld As Integer, ByRef hObjNew As Integer)

		Dim hOldObj As Integer

		If hObjOld Then
			' Selecting the saved object back returns the object that was selected until now, and
			' that object is then deleted.
			hOldObj = modMain.SelectObject(phdc, hObjOld)
			hObjOld = 0
			DeleteObject(hOldObj)
			' If the deleted object was hObjNew, clearing it stops the block below from deleting
			' it a second time.
			If hOldObj = hObjNew Then hObjNew = 0
		End If
		' hObjNew is deleted here when there was no saved object, or when a different object was
		' the one selected.
		If hObjNew Then
			DeleteObject(hObjNew)
			hObjNew = 0
		End If
	End Sub
End Class
