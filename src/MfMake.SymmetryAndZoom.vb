' Applies geometric edits to a figure, its child figures and the figures chained to it through
' MfPrev and MfNext: mirroring about a line, scaling on one or both axes, scaling with an offset,
' and a quarter-turn rotation. Each public method sets Operated first and returns at once if it
' was already set. This lets the recursive walk into Children and both neighbours reach each
' figure once, and the flag must be cleared before the same figure can be edited again. In the
' scaling and rotation methods, types below FIG_FUNDAMENTAL move all dn points and their tangent
' angles, while other types move only the four corners in dx(0..3). A method that does not leave
' early calls CalcPoints(True) on the updated coordinates before passing the call to the
' neighbours.
Option Strict Off
Option Explicit On

Partial Friend Class MfMake

	''' <summary>
	''' Mirrors across the line y = lm*x + ln. ny is the mirrored y, and nx = x + lm*(y - ny) keeps
	''' each point's move perpendicular to the line. Example: lm = 1, ln = 0 gives ny = x and nx =
	''' y, which swaps the coordinates. lm = 0 gives ny = 2*ln - y with x unchanged. A vertical
	''' mirror line cannot be expressed by these parameters.
	''' </summary>
	Public Sub Symmetry(ByVal lm As Single, ByVal ln As Single)

		Dim i As Integer
		Dim m_x As Single
		Dim m_y As Single
		Dim nx As Single
		Dim ny As Single

		' Neighbours call back into this figure through MfPrev/MfNext, and without this flag the
		' walk would never end.
		If Operated = True Then Exit Sub
		Operated = True

		' Data source figures are marked as done but are neither changed nor passed on to their
		' neighbours.
		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

		Select Case FigType
			Case FigTypeConstants.FIG_GROUP
				' Only groups with an empty FundType or "polypolygon" are mirrored. Other groups
				' leave here after the flag is set, so this call does not reach their neighbours
				' through them.
				If FundType <> "" And FundType <> "polypolygon" Then Exit Sub

				Dim child As MfMake
				For Each child In Children
					child.Symmetry(lm, ln)
				Next child

                ' Runs only after every child has moved, so it works from the mirrored child
                ' coordinates.
                GetChildrenRange()
			Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
				' Both new values are computed into nx and ny before either array slot is
				' overwritten, because nx needs the old y.
				For i = 0 To dn - 1
					ny = (2 * lm * dx(i) + (lm * lm - 1) * dy(i) + 2 * ln) / (lm * lm + 1)
					nx = dx(i) - ny * lm + dy(i) * lm
					dx(i) = nx
					dy(i) = ny
				Next 

				If FigType = FigTypeConstants.FIG_CURVE Then
					If (UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
						' Angles are in degrees with y pointing down, so the unit tangent is (cos,
						' -sin). Its tip is mirrored with the same formula as the points.
						m_x = System.Math.Cos(StartVector * (System.Math.PI / 180.0))
						m_y = -System.Math.Sin(StartVector * (System.Math.PI / 180.0))

						ny = (2 * lm * m_x + (lm * lm - 1) * m_y + 2 * ln) / (lm * lm + 1)
						nx = m_x - ny * lm + m_y * lm

						' This is the mirror of the origin: with x = y = 0 the formulas give ny =
						' 2*ln/(lm²+1) and nx = -ny*lm. Subtracting it from the mirrored tip
						' removes the line's offset and leaves only the mirrored direction.
						m_y = +2 * ln / (lm * lm + 1)
						m_x = -m_y * lm

						' Example: lm = 0, ln = 5, StartVector = 90 gives tip (0, 11) and origin
						' (0, 10). The difference (0, 1) yields atan2(-1, 0) = -90 degrees, so a
						' tangent pointing up now points down.
						StartVector = modMain.LimitAngle(CSng(System.Math.Atan2(-(ny - m_y), nx - m_x) * (180 / System.Math.PI)))
					End If

					If (UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
						m_x = System.Math.Cos(EndVector * (System.Math.PI / 180.0))
						m_y = -System.Math.Sin(EndVector * (System.Math.PI / 180.0))

						ny = (2 * lm * m_x + (lm * lm - 1) * m_y + 2 * ln) / (lm * lm + 1)
						nx = m_x - ny * lm + m_y * lm

						m_y = +2 * ln / (lm * lm + 1)
						m_x = -m_y * lm

						EndVector = modMain.LimitAngle(CSng(System.Math.Atan2(-(ny - m_y), nx - m_x) * (180 / System.Math.PI)))
					End If
				End If
			Case FigTypeConstants.FIG_FUNDAMENTAL
				' The mirrored points are not stored; only their bounding box is kept in the
				' dxmin..dymax fields. Starting the bounds at ±1E+33 lets the first point set both
				' bounds.
				dxmin = 1.0E+33
				dxmax = -1.0E+33
				dymin = 1.0E+33
				dymax = -1.0E+33

				For i = 0 To dn - 1
					ny = (2 * lm * dx(i) + (lm * lm - 1) * dy(i) + 2 * ln) / (lm * lm + 1)
					nx = dx(i) - ny * lm + dy(i) * lm

					If nx > dxmax Then dxmax = nx
					If nx < dxmin Then dxmin = nx
					If ny > dymax Then dymax = ny
					If ny < dymin Then dymin = ny
				Next 

				' Corners are written as (min,min), (min,max), (max,max), (max,min), so the shape
				' remains an axis-aligned box.
				dx(0) = dxmin
				dy(0) = dymin
				dx(1) = dxmin
				dy(1) = dymax
				dx(2) = dxmax
				dy(2) = dymax
				dx(3) = dxmax
				dy(3) = dymin

        End Select

        ' Runs after all coordinate and angle changes and before the neighbours are visited.
        CalcPoints(True)

        ' The Operated flag stops the neighbours from calling back into this figure.
        If Not MfPrev Is Nothing Then MfPrev.Symmetry(lm, ln)
		If Not MfNext Is Nothing Then MfNext.Symmetry(lm, ln)

	End Sub
	
	''' <summary>
	''' Scales about (cx, cy): each coordinate becomes c + k*(v - c), so the centre stays fixed.
	''' Example: cx = 10, kx = 2 maps x = 15 to 20 and leaves x = 10 at 10. On Error Resume Next
	''' lets execution continue past any failing statement below.
	''' </summary>
	Public Sub Zoom(ByVal cx As Single, ByVal cy As Single, ByVal kx As Single, ByVal ky As Single)

		If Operated = True Then Exit Sub
		Operated = True

		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

		On Error Resume Next

		Dim i As Integer
		Dim child As MfMake
		Dim tempstartx As Single
		Dim tempstarty As Single
		Dim dTheta As Single

		' Children are scaled with the same centre and factors before this figure's own points.
		If ChildrenCount <> 0 Then
			For Each child In Children
				child.Zoom(cx, cy, kx, ky)
			Next 
		End If

        Dim blnzoomFONT As Boolean

        ' Len(Caption) counts as true for any non-empty caption. Captioned figures and groups with
        ' a FundType have their font scaled by ky only, so text height follows vertical scaling
        ' and kx has no effect on the font.
        If Len(Caption) Then
            blnzoomFONT = True
        Else
            If (FigType = FigTypeConstants.FIG_GROUP) Then
                blnzoomFONT = (FundType <> "")
            End If
        End If
        If blnzoomFONT Then
            ' A new Font is built with the scaled point size, keeping the name, style, character
            ' set and vertical flag.
            m_Font = New Font(m_Font.Name, m_Font.SizeInPoints * ky, m_Font.Style, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)
        End If

        If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then 'SYMBOL TO FIGCURVE

			For i = 0 To dn - 1
				dx(i) = cx + kx * (dx(i) - cx)
				dy(i) = cy + ky * (dy(i) - cy)
			Next 
			' The unit tangent (cos θ, sin θ) is scaled by (kx, ky). atan2 gives the new angle and
			' the vector's norm gives the length factor. Example: θ = 45°, kx = 2, ky = 1 gives
			' (1.414, 0.707), a new angle of about 26.6° and a length about 1.58 times longer.
			' Results fall within -180..180 degrees.
			If (UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
				dTheta = StartVector * (System.Math.PI / 180.0)
				tempstartx = System.Math.Cos(dTheta) * kx
				tempstarty = System.Math.Sin(dTheta) * ky

				StartVector = System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI)
				StartVecLength = StartVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty)
			End If

			If (UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
				dTheta = EndVector * (System.Math.PI / 180.0)
				tempstartx = System.Math.Cos(dTheta) * kx
				tempstarty = System.Math.Sin(dTheta) * ky

				EndVector = System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI)
				EndVecLength = EndVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty)
			End If

		Else
			' Only corners 0 to 3 are scaled, whatever value dn holds.
			For i = 0 To 3
				dx(i) = cx + kx * (dx(i) - cx)
				dy(i) = cy + ky * (dy(i) - cy)
			Next 
		End If

		If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            ' Tables also pass kx and ky to frmMain.EditTable in the no-dialog mode, after their
            ' box has been scaled.
            If FundType = "table" Then
                frmMain.EditTable(Me, frmMain.ConvertModeConstants.CONVERT_NODIALOG, 0, kx, ky)
            End If
		End If

        CalcPoints(True)

        If Not MfPrev Is Nothing Then
			MfPrev.Zoom(cx, cy, kx, ky)
		End If
		If Not MfNext Is Nothing Then
			MfNext.Zoom(cx, cy, kx, ky)
		End If

	End Sub

	''' <summary>
	''' Scales about the origin and then shifts, v' = offset + k*v, whereas Zoom scales about a
	''' centre. Example: kZoomX = 2, vOffsetX = 10 maps x = 5 to 20. Zoom about c equals this method
	''' with offset = c*(1 - k).
	''' </summary>
	Public Sub ZoomAndOffset(ByVal kZoomX As Single, ByVal kZoomY As Single, ByVal vOffsetX As Single, ByVal vOffsetY As Single)

		If Operated = True Then Exit Sub
		Operated = True

		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

		On Error Resume Next

		Dim i As Integer
		Dim child As MfMake
		Dim tempstartx As Single
		Dim tempstarty As Single
		Dim dTheta As Single

		If ChildrenCount <> 0 Then
			For Each child In Children
				child.ZoomAndOffset(kZoomX, kZoomY, vOffsetX, vOffsetY)
			Next 
		End If
		' Here only a non-empty caption scales the font, by kZoomY, so groups without a caption
		' keep their font. Tables are not passed to frmMain.EditTable.
		If Len(Caption) > 0 Then
			m_Font = New Font(m_Font.Name, m_Font.SizeInPoints * kZoomY, m_Font.Style, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)

		End If

		If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then 'SYMBOL TO FIGCURVE

			For i = 0 To dn - 1
				dx(i) = vOffsetX + (kZoomX * dx(i))
				dy(i) = vOffsetY + (kZoomY * dy(i))
			Next 
			' Same tangent update as in Zoom, with explicit conversions to Single.
			If (UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
				dTheta = StartVector * (System.Math.PI / 180.0)
				tempstartx = CSng(System.Math.Cos(dTheta) * kZoomX)
				tempstarty = CSng(System.Math.Sin(dTheta) * kZoomY)

				StartVector = CSng(System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI))
				StartVecLength = CSng(StartVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty))
			End If

			If (UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
				dTheta = EndVector * (System.Math.PI / 180.0)
				tempstartx = CSng(System.Math.Cos(dTheta) * kZoomX)
				tempstarty = CSng(System.Math.Sin(dTheta) * kZoomY)

				EndVector = CSng(System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI))
				EndVecLength = CSng(EndVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty))
			End If

		Else
			For i = 0 To 3
				dx(i) = vOffsetX + (kZoomX * dx(i))
				dy(i) = vOffsetY + (kZoomY * dy(i))
			Next 
			
		End If


        CalcPoints(True)

        If Not MfPrev Is Nothing Then
			MfPrev.ZoomAndOffset(kZoomX, kZoomY, vOffsetX, vOffsetY)
		End If
		If Not MfNext Is Nothing Then
			MfNext.ZoomAndOffset(kZoomX, kZoomY, vOffsetX, vOffsetY)
		End If

	End Sub
	
	''' <summary>
	''' Scales y only, about cy: y' = cy + ky*(y - cy). The x values, the font size and tables are
	''' left as they are.
	''' </summary>
	Public Sub ZoomY(ByVal cy As Single, ByVal ky As Single)

		If Operated = True Then Exit Sub
		Operated = True

		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

		On Error Resume Next

		Dim i As Integer
		Dim child As MfMake
		Dim tempstartx As Single
		Dim tempstarty As Single
		Dim dTheta As Single


		If ChildrenCount <> 0 Then
			For Each child In Children
				child.ZoomY(cy, ky)
			Next
        End If

        If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then

            For i = 0 To dn - 1
                dy(i) = cy + ky * (dy(i) - cy)
            Next

            ' The tangent's x component stays cos θ, so only its vertical part is scaled. Example:
            ' θ = 90°, ky = 0.5 keeps the angle at 90° and halves the length, while θ = 0° stays
            ' unchanged.
            If (UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
                dTheta = StartVector * (System.Math.PI / 180.0)
                tempstartx = System.Math.Cos(dTheta)
                tempstarty = System.Math.Sin(dTheta) * ky

                StartVector = System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI)
                StartVecLength = StartVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty)
            End If

            If (UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
                dTheta = EndVector * (System.Math.PI / 180.0)
                tempstartx = System.Math.Cos(dTheta)
                tempstarty = System.Math.Sin(dTheta) * ky

                EndVector = System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI)
                EndVecLength = EndVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty)
            End If

        Else
			For i = 0 To 3
				dy(i) = cy + ky * (dy(i) - cy)
			Next 
		End If


        CalcPoints(True)

        If Not MfPrev Is Nothing Then
			MfPrev.ZoomY(cy, ky)
		End If
		If Not MfNext Is Nothing Then
			MfNext.ZoomY(cy, ky)
		End If

	End Sub
	
	''' <summary>
	''' Does for x what ZoomY does for y: x' = cx + kx*(x - cx). The y values, the font and tables
	''' are left alone.
	''' </summary>
	Public Sub ZoomX(ByVal cx As Single, ByVal kx As Single)

		If Operated = True Then Exit Sub
		Operated = True

		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

		On Error Resume Next

		Dim i As Integer
		Dim child As MfMake
		Dim tempstartx As Single
		Dim tempstarty As Single
		Dim dTheta As Single


		If ChildrenCount() <> 0 Then
			For Each child In Children
				child.ZoomX(cx, kx)
			Next
        End If

        If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then

            For i = 0 To dn - 1
                dx(i) = cx + kx * (dx(i) - cx)
            Next

            ' With Option Strict Off, a nonzero mask result counts as true, so this test behaves
            ' like the "<> 0" form used elsewhere.
            If (UseVector And VectorStyleConstants.VECTOR_START) Then
                dTheta = StartVector * (System.Math.PI / 180.0)
                tempstartx = System.Math.Cos(dTheta) * kx
                tempstarty = System.Math.Sin(dTheta)

                StartVector = System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI)
                StartVecLength = StartVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty)
            End If

            If (UseVector And VectorStyleConstants.VECTOR_END) Then
                dTheta = EndVector * (System.Math.PI / 180.0)
                tempstartx = System.Math.Cos(dTheta) * kx
                tempstarty = System.Math.Sin(dTheta)

                EndVector = System.Math.Atan2(tempstarty, tempstartx) * (180 / System.Math.PI)
                EndVecLength = EndVecLength * System.Math.Sqrt(tempstartx * tempstartx + tempstarty * tempstarty)
            End If

        Else
			For i = 0 To 3
				dx(i) = cx + kx * (dx(i) - cx)
			Next 
		End If


        CalcPoints(True)

        If Not MfPrev Is Nothing Then
			MfPrev.ZoomX(cx, kx)
		End If
		If Not MfNext Is Nothing Then
			MfNext.ZoomX(cx, kx)
		End If

	End Sub
	
	''' <summary>
	''' Turns the figure a quarter turn: each point (x, y) becomes (fw + y, fh - x). Because y grows
	''' downward, a point to the right of the fixed point ends up above it, so every angle grows by
	''' 90. Example: lx = 10, ly = 4, ux = 6 gives fw = 6 and fh = 10, so (2, 3) maps to (9, 8).
	''' Lengths do not change, so the vector lengths are left as they are.
	''' </summary>
	Public Sub RotateLeft(ByVal lx As Single, ByVal ly As Single, ByVal ux As Single)

		Dim i As Integer
		Dim child As MfMake

		If Operated = True Then Exit Sub
		Operated = True

		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub


		If ChildrenCount > 0 Then
			For Each child In Children
				child.RotateLeft(lx, ly, ux)
			Next
		End If

		If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

		Dim v As Integer
		Dim vtemp As Integer
		' Bits 4–7 hold a step value. (v + 3) Mod 4 moves it back by one of four steps (0→3, 1→0,
		' 2→1, 3→2) while the low four bits are kept. And binds tighter than Or, so the next line
		' reads (PicDirection And 15) Or (16 * v).
		v = (PicDirection And 240) \ 16
		v = (v + 3) Mod 4
		PicDirection = PicDirection And 15 Or 16 * v

		' The text angle turns together with the shape.
		FontEscapement = modMain.LimitAngle(FontEscapement + 90)

		Dim fw As Single
		Dim fh As Single
		Dim ftemp1 As Single

		fw = lx - ly
		fh = ly + ux

		If FigType < FigTypeConstants.FIG_FUNDAMENTAL Then 'SYMBOL TO FIGCURVE

			For i = 0 To dn - 1
				' The old x is saved because dx(i) is overwritten before dy(i) needs it.
				ftemp1 = dx(i)
				dx(i) = fw + dy(i)
				dy(i) = fh - ftemp1
			Next 
			If (UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
				StartVector = modMain.LimitAngle(StartVector + 90)
			End If
			If (UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
				EndVector = modMain.LimitAngle(EndVector + 90)
			End If
		Else
			' The corners are copied first because each new corner is read from a different old
			' corner, and swapping in place would read values that were already overwritten.
			Dim TempDX() As Single
			Dim TempDY() As Single

			ReDim TempDX(3)
			ReDim TempDY(3)

			For i = 0 To 3
				TempDX(i) = dx(i)
				TempDY(i) = dy(i)
			Next 

            If (FundType = "bargraph") Then
                For i = 0 To 3
                    ' Choose is 1-based, so i + 1 selects the source corner. For bar graphs, new
                    ' corners 0..3 take old corners 2, 1, 0, 3; for other shapes they take old
                    ' corners 0, 3, 2, 1.
                    vtemp = Choose(i + 1, 2, 1, 0, 3)
                    dx(i) = fw + TempDY(vtemp)
                    dy(i) = fh - TempDX(vtemp)
                Next 
            Else
                For i = 0 To 3
                    vtemp = Choose(i + 1, 0, 3, 2, 1)
                    dx(i) = fw + TempDY(vtemp)
                    dy(i) = fh - TempDX(vtemp)
                Next 
            End If
            ' The box's axes swap on each quarter turn, so two turns toggle this back.
            ExchangeXY = Not ExchangeXY
        End If

        If (FigType = FigTypeConstants.FIG_FUNDAMENTAL) Then
            ' Triangle kinds step up → left → down → right → up, so four turns restore the
            ' original. Other kinds keep their name.
            Select Case FundType
                Case "triup"
                    FundType = "trileft"
                Case "trileft"
                    FundType = "tridown"
                Case "tridown"
                    FundType = "triright"
                Case "triright"
                    FundType = "triup"

            End Select
        End If

        'Set FillStyle
        Select Case FillStyle
            ' Hatching swaps horizontal/vertical and the two diagonals. One-way gradients step
            ' right → up → left → down → right, two-way gradients swap, and corner gradients
            ' cycle. Any style not listed stays unchanged.
            Case FillStyleConstants.FSHorizontal
                FillStyle = FillStyleConstants.FSVertical
            Case FillStyleConstants.FSVertical
                FillStyle = FillStyleConstants.FSHorizontal
            Case FillStyleConstants.FSLeftDiagonal
                FillStyle = FillStyleConstants.FSRightDiagonal
            Case FillStyleConstants.FSRightDiagonal
                FillStyle = FillStyleConstants.FSLeftDiagonal

            Case FillStyleConstants.FSGradationRight
                FillStyle = FillStyleConstants.FSGradationUp
            Case FillStyleConstants.FSGradationUp
                FillStyle = FillStyleConstants.FSGradationLeft
            Case FillStyleConstants.FSGradationLeft
                FillStyle = FillStyleConstants.FSGradationDown
            Case FillStyleConstants.FSGradationDown
                FillStyle = FillStyleConstants.FSGradationRight

            Case FillStyleConstants.FSGradationLeftRight
                FillStyle = FillStyleConstants.FSGradationUpDown
            Case FillStyleConstants.FSGradationUpDown
                FillStyle = FillStyleConstants.FSGradationLeftRight

            Case FillStyleConstants.FSGradationRightDown
                FillStyle = FillStyleConstants.FSGradationRightUp
            Case FillStyleConstants.FSGradationRightUp
                FillStyle = FillStyleConstants.FSGradationLeftUp
            Case FillStyleConstants.FSGradationLeftUp
                FillStyle = FillStyleConstants.FSGradationLeftDown
            Case FillStyleConstants.FSGradationLeftDown
                FillStyle = FillStyleConstants.FSGradationRightDown
        End Select

        Dim alpha As AlphaStyleConstants

        'Set FillAlpha
        alpha = CType(FillAlpha \ 65536, AlphaStyleConstants)
        ' The alpha style is stored above the low 16 bits, and integer division by 65536 extracts
        ' it. Zero means there is no directional style, so the value is left alone.
        If alpha <> 0 Then
            Select Case alpha
                ' The directions turn the same way as the fill styles: down→right, up→left,
                ' right→up, left→down. Corner styles cycle, and the horizontal and vertical pairs
                ' swap.
                Case AlphaStyleConstants.AlphaDown
                    alpha = AlphaStyleConstants.AlphaRight
                Case AlphaStyleConstants.AlphaUp
                    alpha = AlphaStyleConstants.AlphaLeft
                Case AlphaStyleConstants.AlphaRight
                    alpha = AlphaStyleConstants.AlphaUp
                Case AlphaStyleConstants.AlphaLeft
                    alpha = AlphaStyleConstants.AlphaDown

                Case AlphaStyleConstants.AlphaRightDown
                    alpha = AlphaStyleConstants.AlphaRightUp
                Case AlphaStyleConstants.AlphaRightUp
                    alpha = AlphaStyleConstants.AlphaLeftUp
                Case AlphaStyleConstants.AlphaLeftUp
                    alpha = AlphaStyleConstants.AlphaLeftDown
                Case AlphaStyleConstants.AlphaLeftDown
                    alpha = AlphaStyleConstants.AlphaRightDown

                Case AlphaStyleConstants.AlphaHorzOuter
                    alpha = AlphaStyleConstants.AlphaVertOuter
                Case AlphaStyleConstants.AlphaHorzCenter
                    alpha = AlphaStyleConstants.AlphaVertCenter
                Case AlphaStyleConstants.AlphaVertOuter
                    alpha = AlphaStyleConstants.AlphaHorzOuter
                Case AlphaStyleConstants.AlphaVertCenter
                    alpha = AlphaStyleConstants.AlphaHorzCenter
            End Select
            ' The value is rebuilt with its low 16 bits unchanged. Example: a style s with low
            ' part 200 becomes (new s)*65536 + 200.
            FillAlpha = alpha * 65536 + (FillAlpha And &HFFFF)
        End If

        'Set AlphaInverse
        alpha = CType(AlphaInverse \ 65536, AlphaStyleConstants)
        ' AlphaInverse uses the same packing and the same mapping as FillAlpha.
        If (alpha <> 0) Then
            Select Case alpha
                Case AlphaStyleConstants.AlphaDown
                    alpha = AlphaStyleConstants.AlphaRight
                Case AlphaStyleConstants.AlphaUp
                    alpha = AlphaStyleConstants.AlphaLeft
                Case AlphaStyleConstants.AlphaRight
                    alpha = AlphaStyleConstants.AlphaUp
                Case AlphaStyleConstants.AlphaLeft
                    alpha = AlphaStyleConstants.AlphaDown

                Case AlphaStyleConstants.AlphaRightDown
                    alpha = AlphaStyleConstants.AlphaRightUp
                Case AlphaStyleConstants.AlphaRightUp
                    alpha = AlphaStyleConstants.AlphaLeftUp
                Case AlphaStyleConstants.AlphaLeftUp
                    alpha = AlphaStyleConstants.AlphaLeftDown
                Case AlphaStyleConstants.AlphaLeftDown
                    alpha = AlphaStyleConstants.AlphaRightDown

                Case AlphaStyleConstants.AlphaHorzOuter
                    alpha = AlphaStyleConstants.AlphaVertOuter
                Case AlphaStyleConstants.AlphaHorzCenter
                    alpha = AlphaStyleConstants.AlphaVertCenter
                Case AlphaStyleConstants.AlphaVertOuter
                    alpha = AlphaStyleConstants.AlphaHorzOuter
                Case AlphaStyleConstants.AlphaVertCenter
                    alpha = AlphaStyleConstants.AlphaHorzCenter
            End Select
            AlphaInverse = alpha * 65536 + (AlphaInverse And &HFFFF)
        End If


        ' Runs after all coordinates and styles are updated and before the neighbours are turned.
        CalcPoints(True)

        If Not MfPrev Is Nothing Then
			MfPrev.RotateLeft(lx, ly, ux)
		End If
		If Not MfNext Is Nothing Then
			MfNext.RotateLeft(lx, ly, ux)
		End If


	End Sub
End Class
