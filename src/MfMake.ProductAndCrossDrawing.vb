' Draws and hit-tests two shape kinds held in the shared extent fields dxmin, dxmax, dymin and
' dymax: a product symbol, whose PowerPoint export and hit test use the box's two diagonals, and a
' cross, which uses the box's two centre lines. Each Draw routine first turns the extent into a
' scaled box, adding RenderOffsetX/Y and, for Isotropic shapes, making a square sized by the
' width. It then sends the shape to whichever targets are switched on: a drop shadow before or
' after the stroke depending on the sign of DropShadowMode, PowerPoint lines when outPPT is set,
' EPS path text for the HDC cross, and a GDI or GDI+ stroke through Product or Cross. The hit
' tests rebuild the same box in unscaled coordinates and ask HitLine whether the point falls in a
' band around each stroke. RenderFocusRect draws a black-outlined, white-filled rectangle over the
' scaled extent.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D

Partial Friend Class MfMake
	
	'**********************************************************************************************
	' DrawProduct
	'**********************************************************************************************
	Private Sub DrawProduct(ByVal g As System.Drawing.Graphics, ByVal sc As Single, ByVal lw As Single, Optional ByVal bInside As Boolean = False, Optional ByVal bInEllipse As Boolean = False)
		
		Dim xmin As Single
		Dim ymin As Single
		Dim Risotropic As Single
			
		Dim pty1 As Single
		Dim rdx As Single
		Dim rdy As Single
			
		' xmin and rdx are the left edge and width in device units: the extent plus RenderOffsetX,
		' times sc. Example: dxmin 10, dxmax 60, offset 0 and sc 2 give xmin 20 and rdx 100.
		xmin = sc * (dxmin + RenderOffsetX)
		rdx = sc * (dxmax - dxmin)
		' isotropic
		If Isotropic Then
			' For isotropic shapes the box becomes a square whose side is the width. Risotropic is
			' half that side and pty1 is the square's vertical centre, chosen by GVAlign: 0
			' centres it in the extent, 1 puts its top at dymin, and 2 puts its bottom at dymax.
			' Any other GVAlign leaves pty1 at zero.
			Risotropic = (dxmax - dxmin) / 2
			Select Case GVAlign
			Case 0
				Dim dymid As Single
				dymid = (dymin + dymax) / 2
				pty1 = dymid
			Case 1
				pty1 = dymin + Risotropic
			Case 2
				pty1 = dymax - Risotropic
			End Select
			' The top edge is the centre minus the half side, and rdy copies rdx so the square
			' keeps the scaled width. Example: dymin 0, dymax 100, width 50 and GVAlign 2 give
			' Risotropic 25, pty1 75 and a top of 50 before scaling.
			ymin = sc * (pty1 - Risotropic + RenderOffsetY)
			rdy = rdx
		Else
			ymin = sc * (dymin + RenderOffsetY)
			rdy = sc * (dymax - dymin)
		End If
		
		' Shrinks the box to the square inscribed in the ellipse that the box bounds. Each side is
		' divided by the square root of 2, and the origin moves in by (1 - 1/√2)/2 of the side,
		' which keeps the centre. Example: xmin 0 and rdx 100 become xmin 14.64 and rdx 70.71,
		' with the centre still at 50.
		If bInEllipse Then
			xmin += 0.1464466094067275 * rdx
			rdx /= 1.4142135623731
			ymin += 0.1464466094067275 * rdy
			rdy /= 1.4142135623731
		End If
			
		' m_Area is cleared unless the caller is drawing this shape inside another one.
		If Not bInside Then m_Area = 0
				
		' A positive DropShadowMode draws the shadow before the stroke so the stroke covers it; a
		' negative one draws it afterwards. The HDC taken from g must be released before g is
		' drawn on again.
		If DropShadowMode > 0 Then
			DropShadowProduct(g.GetHdc.ToInt32, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
			g.ReleaseHdc()
		End If
		' PowerPoint export adds the box's two diagonals as separate line shapes: top-left to
		' bottom-right, then top-right to bottom-left.
		If outPPT Then
			Call SetPPTLineStyle(outPPTSlide.Shapes.AddLine(BeginX:=xmin, BeginY:=ymin, EndX:=xmin + rdx, EndY:=ymin + rdy), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
			Call SetPPTLineStyle(outPPTSlide.Shapes.AddLine(BeginX:=xmin + rdx, BeginY:=ymin, EndX:=xmin, EndY:=ymin + rdy), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
		End If
		g.SmoothingMode = SmoothingMode.HighQuality
		
		Dim hPen As Pen
		' m_LineAlphaInverse stores transparency, so the alpha is 255 minus it. Zero gives an
		' opaque pen built from the OLE colour alone.
		If m_LineAlphaInverse > 0 Then
			hPen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
		Else
			hPen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
		End If
		' Only styles below 5 are copied into DashStyle; higher styles keep the pen's solid
		' default.
		If m_LineStyle < 5 Then hPen.DashStyle = m_LineStyle
		
		Call Product(g, hPen, xmin, ymin, xmin + rdx, ymin + rdy)

		hPen.Dispose()
		If DropShadowMode < 0 Then
			DropShadowProduct(g.GetHdc.ToInt32, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
			g.ReleaseHdc()
		End If
	End Sub

	'**********************************************************************************************
	' HitLine
	'**********************************************************************************************
	Private Function HitLine(ByVal X As Single, ByVal Y As Single, ByVal LineX1 As Single, ByVal LineY1 As Single, ByVal LineX2 As Single, ByVal LineY2 As Single) As Boolean
		
		' ptsBand is Static, so every call reuses the same four corner points instead of
		' allocating new ones.
		Static ptsBand(3, 1) As Integer
		Dim hpen As Integer
		Dim DX As Single
		Dim DY As Single
		Dim scl As Single
			
		' DX and DY become the segment's direction scaled to length 2 + m_LineWidth. Swapping them
		' with a sign change gives the perpendicular offset used for the band's sides. Example:
		' (0,0) to (10,0) with m_LineWidth 1 gives DX 3 and DY 0, so the band corners are (0,3),
		' (10,3), (10,-3) and (0,-3).
		DX = LineX2 - LineX1
		DY = LineY2 - LineY1
		scl = CSng(System.Math.Sqrt(DX * DX + DY * DY))
		DX = DX * (2 + m_LineWidth) / scl
		DY = DY * (2 + m_LineWidth) / scl
		' SetRect packs two corners at a time into ptsBand as x,y pairs, so ptsBand holds the four
		' polygon corners in drawing order.
		SetRect(ptsBand(0, 0), CInt(LineX1 - DY), CInt(LineY1 + DX), CInt(LineX2 - DY), CInt(LineY2 + DX))
		SetRect(ptsBand(2, 0), CInt(LineX2 + DY), CInt(LineY2 - DX), CInt(LineX1 + DY), CInt(LineY1 - DX))
		' Builds a GDI region from the four corners with fill mode 2 (winding), tests the point
		' against it, then deletes the region so no GDI handle is left behind. The band does not
		' reach past either endpoint.
		hpen = CreatePolygonRgn(ptsBand(0, 0), 4, 2)
		HitLine = PtInRegion(hpen, CInt(X), CInt(Y))
		DeleteObject(hpen)
	End Function
	
	'**********************************************************************************************
	' HitProduct
	'**********************************************************************************************
	Private Function HitProduct(ByVal X As Single, ByVal Y As Single) As Boolean
		
		Dim Risotropic As Single
		Dim xmin As Single
		Dim xmax As Single
		Dim ymin As Single
		Dim ymax As Single
		
		' Orders the extent so that xmin <= xmax and ymin <= ymax even when the extent is stored
		' right-to-left or bottom-up.
		If dxmax > dxmin Then
			xmin = dxmin
			xmax = dxmax
		Else
			xmin = dxmax
			xmax = dxmin
		End If
		If dymax > dymin Then
			ymin = dymin
			ymax = dymax
		Else
			ymin = dymax
			ymax = dymin
		End If
		
		Dim ymid As Single
		Dim ptx1 As Single
		Dim pty1 As Single
		Dim ptx2 As Single
		Dim pty2 As Single
		
		' Rebuilds the same box as DrawProduct, but without sc, so X and Y are compared in
		' unscaled coordinates that include the render offsets.
		If Isotropic Then
			Risotropic = (xmax - xmin) / 2
			Select Case GVAlign
			Case 0
				ymid = (ymin + ymax) / 2
			Case 1
				ymid = dymin + Risotropic
			Case 2
				ymid = dymax - Risotropic
			End Select
			ptx1 = xmin + RenderOffsetX
			pty1 = ymid - Risotropic + RenderOffsetY
			ptx2 = xmax + RenderOffsetX
			pty2 = ymid + Risotropic + RenderOffsetY
		Else
			ptx1 = dxmin + RenderOffsetX
			pty1 = dymin + RenderOffsetY
			ptx2 = dxmax + RenderOffsetX
			pty2 = dymax + RenderOffsetY
		End If
		
		' A hit on either diagonal counts. The second call swaps the x ends, so it tests the
		' top-right to bottom-left line.
		If HitLine(X, Y, ptx1, pty1, ptx2, pty2) Then
			HitProduct = True
		Else
			If HitLine(X, Y, ptx2, pty1, ptx1, pty2) Then HitProduct = True
		End If
		
	End Function

	'**********************************************************************************************
	' DrawProduct2
	'**********************************************************************************************
	Private Sub DrawProduct2(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single)

		Dim cx As Single
		Dim cy As Single
		Dim Rsize As Single
		Dim Risotropic As Single
		Dim ptx1 As Single
		Dim pty1 As Single
		Dim rdx As Single
		Dim rdy As Single
        Dim hpen As Integer
        Dim Oldpen As Integer

		' Unlike DrawProduct, this box is centred on the extent's centre. Each side is the
		' extent's side divided by the square root of 2, which gives the square inscribed in a
		' circle of that diameter. The isotropic case uses the width for both sides and ignores
		' GVAlign. Example: width 100 and sc 1 give Rsize 35.36 and rdx 70. Fix and the +1 snap
		' the origin to whole device pixels.
		If Isotropic Then
			cx = (dxmax + dxmin) / 2
			cy = (dymin + dymax) / 2
			Rsize = Math.Abs(dxmax - dxmin) / 1.41421356 / 2
			ptx1 = Fix(sc * (cx - Rsize + RenderOffsetX)) + 1
			pty1 = Fix(sc * (cy - Rsize + RenderOffsetY)) + 1
			rdx = Fix(sc * (Rsize + Rsize))
			rdy = rdx
		Else
			cx = (dxmax + dxmin) / 2
			cy = (dymin + dymax) / 2
			Rsize = Math.Abs(dxmax - dxmin) / 1.41421356 / 2
			Risotropic = Math.Abs(dymax - dymin) / 1.41421356 / 2
			ptx1 = Fix(sc * (cx - Rsize + RenderOffsetX)) + 1
			pty1 = Fix(sc * (cy - Risotropic + RenderOffsetY)) + 1
			rdx = Fix(sc * (Rsize + Rsize))
			rdy = Fix(sc * (Risotropic + Risotropic))
		End If
		
		' The GDI pen path is used while converting to lines, while rendering a metafile, or when
		' writing anything but EMF. Otherwise a GDI+ Graphics is wrapped around the HDC to get
		' anti-aliasing and alpha, and it is disposed before returning so the HDC is free again.
		If PubInConvertToLine Or PubRenderMetafile Or Not PubOutEMF Then
            hpen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, Oldpen)
			Product(phdc, CInt(ptx1), CInt(pty1), CInt((ptx1 + rdx)), CInt((pty1 + rdy)))
            RestoreObjects(phdc, Oldpen, hpen)
        Else
            Dim g As Graphics = Graphics.FromHdc(phdc)
			g.SmoothingMode = SmoothingMode.HighQuality
			Dim drawPen As Pen
			If m_LineAlphaInverse > 0 Then
				drawPen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
			Else
				drawPen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
			End If
			If m_LineStyle < 5 Then drawPen.DashStyle = m_LineStyle
			
			Call Product(g, drawPen, ptx1, pty1, ptx1 + rdx, pty1 + rdy)

            drawPen.Dispose()
            g.Dispose()
        End If
        
	End Sub
	
	'**********************************************************************************************
	' DrawCross
	'**********************************************************************************************
	Private Sub DrawCross(ByRef phdc As Integer, ByVal sc As Single, ByVal lw As Single, Optional ByVal bInside As Boolean = False)

		Dim xmin As Single
		Dim ymin As Single
		Dim Risotropic As Single
		Dim pty1 As Single
		Dim rdx As Single
		Dim rdy As Single
        Dim hpen As Integer
        Dim Oldpen As Integer

		' Builds the same box as the Graphics overload below, but every value is truncated with
		' Fix to whole device units, because the GDI path and the drop shadow take integers.
		xmin = Fix(sc * (dxmin + RenderOffsetX))
		rdx = Fix(sc * (dxmax - dxmin))
		
		If Isotropic Then
			Risotropic = (dxmax - dxmin) / 2
			Select Case GVAlign
			Case 0
				Dim ymid As Single
				ymid = (dymin + dymax) / 2
				pty1 = ymid
			Case 1
				pty1 = dymin + Risotropic
			Case 2
				pty1 = dymax - Risotropic
			End Select
			ymin = Fix(sc * (pty1 - Risotropic + RenderOffsetY))
			rdy = rdx
		Else
			ymin = Fix(sc * (dymin + RenderOffsetY))
			rdy = Fix(sc * (dymax - dymin))
		End If
		
		If Not bInside Then m_Area = 0
		
		If DropShadowMode > 0 Then
			DropShadowCross(phdc, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
		End If

		' PowerPoint export adds the horizontal centre line, then the vertical one.
		If outPPT Then
			Call SetPPTLineStyle(outPPTSlide.Shapes.AddLine(BeginX:=xmin, BeginY:=ymin + 0.5 * rdy, EndX:=xmin + rdx, EndY:=ymin + 0.5 * rdy), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
			Call SetPPTLineStyle(outPPTSlide.Shapes.AddLine(BeginX:=xmin + 0.5 * rdx, BeginY:=ymin, EndX:=xmin + 0.5 * rdx, EndY:=ymin + rdy), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
		End If
		
		' Uses the same choice between GDI pen and GDI+ drawing as DrawProduct2.
		If PubInConvertToLine Or PubRenderMetafile Or Not PubOutEMF Then
            hpen = SelectPen(phdc, lw, m_LineStyle, m_LineColor, Oldpen)
            Cross(phdc, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy))
            RestoreObjects(phdc, Oldpen, hpen)
        Else
            Dim g As Graphics = Graphics.FromHdc(phdc)
			g.SmoothingMode = SmoothingMode.HighQuality
			Dim drawPen As Pen
			If m_LineAlphaInverse > 0 Then
                drawPen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
            Else
                drawPen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
            End If
            If m_LineStyle < 5 Then drawPen.DashStyle = m_LineStyle
            Cross(g, drawPen, xmin, ymin, xmin + rdx, ymin + rdy)
            drawPen.Dispose()
            g.Dispose()
        End If

		' fidEPS is a file number that is nonzero while an EPS file is open. The cross is written
		' as two moveto/lineto subpaths, with x shifted by xminEPS and y flipped as ymaxEPS - y
		' because PostScript's y axis points up. EPSDrawLine then strokes the path with the
		' current style and colour.
		If fidEPS Then
			Print(fidEPS, CStr(xmin - xminEPS) & " " & CStr(ymaxEPS - (ymin + rdy / 2)) & " moveto ")
			Print(fidEPS, CStr(xmin + rdx - xminEPS) & " " & CStr(ymaxEPS - (ymin + rdy / 2)) & " lineto ")
			Print(fidEPS, CStr(xmin + rdx / 2 - xminEPS) & " " & CStr(ymaxEPS - ymin) & " moveto ")
			PrintLine(fidEPS, CStr(xmin + rdx / 2 - xminEPS) & " " & CStr(ymaxEPS - (ymin + rdy)) & " lineto")
			
			EPSDrawLine(lw, m_LineStyle, m_LineColor)
		End If

		' A negative DropShadowMode draws the shadow over the finished stroke.
		If DropShadowMode < 0 Then
			DropShadowCross(phdc, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
		End If
	End Sub

	''' <summary>
	''' This Graphics overload keeps fractional coordinates and has no EPS output. Otherwise it
	''' follows the HDC version step for step, taking the HDC from g and releasing it only around
	''' each drop shadow call.
	''' </summary>
	Private Sub DrawCross(ByVal g As System.Drawing.Graphics, ByVal sc As Single, ByVal lw As Single, Optional ByVal bInside As Boolean = False)

		Dim xmin As Single
		Dim ymin As Single
		Dim Risotropic As Single
			
		Dim pty1 As Single
		Dim rdx As Single
		Dim rdy As Single
			
		xmin = sc * (dxmin + RenderOffsetX)
		rdx = sc * (dxmax - dxmin)
		' isotropic
		If Isotropic Then
			Risotropic = (dxmax - dxmin) / 2
			Select Case GVAlign
			Case 0
				Dim dymid As Single
				dymid = (dymin + dymax) / 2
				pty1 = dymid
			Case 1
				pty1 = dymin + Risotropic
			Case 2
				pty1 = dymax - Risotropic
			End Select
			ymin = sc * (pty1 - Risotropic + RenderOffsetY)
			rdy = rdx
		Else
			ymin = sc * (dymin + RenderOffsetY)
			rdy = sc * (dymax - dymin)
		End If
			
		If Not bInside Then m_Area = 0
		
		If DropShadowMode > 0 Then
			DropShadowCross(g.GetHdc.ToInt32, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
			g.ReleaseHdc()
		End If
		If outPPT Then
			Call SetPPTLineStyle(outPPTSlide.Shapes.AddLine(BeginX:=xmin, BeginY:=ymin + 0.5 * rdy, EndX:=xmin + rdx, EndY:=ymin + 0.5 * rdy), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
			Call SetPPTLineStyle(outPPTSlide.Shapes.AddLine(BeginX:=xmin + 0.5 * rdx, BeginY:=ymin, EndX:=xmin + 0.5 * rdx, EndY:=ymin + rdy), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
		End If

		g.SmoothingMode = SmoothingMode.HighQuality
		Dim hpen As Pen
		If m_LineAlphaInverse > 0 Then
			hpen = New Pen(Color.FromArgb(255 - m_LineAlphaInverse, ColorTranslator.FromOle(m_LineColor)), lw)
		Else
			hpen = New Pen(ColorTranslator.FromOle(m_LineColor), lw)
		End If
		
		If m_LineStyle < 5 Then hpen.DashStyle = m_LineStyle
		Call Cross(g, hpen, xmin, ymin, xmin + rdx, ymin + rdy)

		hpen.Dispose()

		If DropShadowMode < 0 Then
			DropShadowCross(g.GetHdc.ToInt32, CInt(xmin), CInt(ymin), CInt(xmin + rdx), CInt(ymin + rdy), sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
			g.ReleaseHdc()
		End If
	End Sub

	'**********************************************************************************************
	' HitCross
	'**********************************************************************************************
	Private Function HitCross(ByVal X As Single, ByVal Y As Single) As Boolean
			
		Dim Risotropic As Single
		Dim xmin As Single
		Dim xmax As Single
		Dim ymin As Single
		Dim ymax As Single
		Dim cx1 As Single
		Dim cy1 As Single
		Dim w As Integer
			
		w = 2 + m_LineWidth
		' Orders the extent the same way as HitProduct; in the isotropic branch, GVAlign here
		' works from the ordered ymin and ymax.
		If dxmax > dxmin Then
			xmin = dxmin
			xmax = dxmax
		Else
			xmin = dxmax
			xmax = dxmin
		End If
		If dymax > dymin Then
			ymin = dymin
			ymax = dymax
		Else
			ymin = dymax
			ymax = dymin
		End If
			
		Dim ymid As Single
		Dim ptx1 As Single
		Dim pty1 As Single
		Dim ptx2 As Single
		Dim pty2 As Single
		
		If Isotropic Then
			Risotropic = (xmax - xmin) / 2
			Select Case GVAlign
			Case 0
				ymid = (ymin + ymax) / 2
			Case 1
				ymid = ymin + Risotropic
			Case 2
				ymid = ymax - Risotropic
			End Select
			ptx1 = xmin + RenderOffsetX
			pty1 = ymid - Risotropic + RenderOffsetY
			ptx2 = xmax + RenderOffsetX
			pty2 = ymid + Risotropic + RenderOffsetY
		Else
			ptx1 = xmin + RenderOffsetX
			pty1 = ymin + RenderOffsetY
			ptx2 = xmax + RenderOffsetX
			pty2 = ymax + RenderOffsetY
		End If
		' cx1 and cy1 are the box centre. The point hits if it lies in the band of the vertical
		' centre line or of the horizontal one. Example: a box from (0,0) to (20,10) gives centre
		' lines at x = 10 and y = 5.
		cx1 = (ptx1 + ptx2) / 2
		cy1 = (pty1 + pty2) / 2

		If HitLine(X, Y, cx1, pty1, cx1, pty2) Then
			HitCross = True
		Else
			If HitLine(X, Y, ptx1, cy1, ptx2, cy1) Then HitCross = True
		End If
	End Function
	
	Private Function RenderFocusRect(ByRef phdc As Integer) As Boolean
        Dim pi(3) As Integer
        Dim hpen As Integer
        Dim Oldpen As Integer
        Dim hbrush As Integer
        Dim oldbrush As Integer
		
        ' The extent is scaled by pubRenderScaling without RenderOffsetX/Y. Option Strict Off lets
        ' the Single products round into the Integer slots.
        pi(0) = dxmin * pubRenderScaling
        pi(1) = dymin * pubRenderScaling
        pi(2) = dxmax * pubRenderScaling
        pi(3) = dymax * pubRenderScaling

        ' Selects a black pen of width 1 and style 2, and a white brush. The +1 on the right and
        ' bottom lets GDI's Rectangle, which leaves out those edges, reach dxmax and dymax. The
        ' pen and brush are restored afterwards so the caller's HDC gets its own objects back.
        hpen = SelectPen(phdc, 1, 2, ColorTranslator.ToOle(Color.Black), Oldpen)
        hbrush = SelectBrush(phdc, 1, ColorTranslator.ToOle(Color.White), oldbrush)
        Rectangle(phdc, pi(0), pi(1), pi(2) + 1, pi(3) + 1)
        RestoreObjects(phdc, Oldpen, hpen)
        RestoreObjects(phdc, oldbrush, hbrush)
	End Function
End Class
