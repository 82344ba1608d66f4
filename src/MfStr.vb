' Records positioned text fragments, each either a string or a single character code, together
' with line widths and batch counts, and then replays them to draw text inside a rotated area.
' Recording starts with Clear; AddLine, AddStr, AddStr2, AppendStr and AddBatch then fill parallel
' arrays while tracking the vertical and left extents of full-size text. Callers set SetAngle,
' SetStrAlign, SetScaling and the public area, size and font fields, then call StartPlay to rewind
' the cursors m and bm. Each PlayText, PlayTextLine, GetPoint or GetStr call then consumes
' fragments in recorded order. The aligned offset of each fragment is rotated about the area's
' center and sent to GDI, GDI+, PowerPoint or EPS output.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Text

Class MfStr
	' Store Strings
	Private Declare Function Rectangle Lib "gdi32" (ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer

	''' <summary>
	''' Font is used only by the GDI+ drawing path in PlayText, while FontName names the font for
	''' the PowerPoint labels.
	''' </summary>
	Public Font As Font
	Public FontName As String
	Public FontCharset As Byte
	Public FontStyle As System.Drawing.FontStyle
	Public FontSize As Single
	''' <summary>
	''' Horizontal stretch in percent for the GDI+ path, where 0 means no scaling. For fonts whose
	''' name starts with @, it stretches the y axis instead.
	''' </summary>
	Public FontWidth As Single

	Public bRecorded As Boolean
	''' <summary>
	''' dxmin..dymax define the area whose center is the pivot and origin of every replayed
	''' position. tw and th are the width and height that alignment offsets are measured against.
	''' fonth is the base font height, zc is the scale stored with each new fragment, and GetX/GetY
	''' receive the GetPoint results.
	''' </summary>
	Public dxmin As Single, dxmax As Single, dymin As Single, dymax As Single, fonth, tw, th, zc, GetX, GetY As Single
	Public TextOutColor As Integer
	Public Italic, Bold, Underline, StrikeThrough As Boolean
	Public CharSet As Integer
	' DropShadow
    Public DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle As Integer

    Private Const BKM_TRANSPARENT As Integer = 1
	''' <summary>
	''' Arrays indexed by fragment: X and Y hold the position, s the text, c the character code, l
	''' the line index, fh the size factor and scc the zc at record time. lw holds widths indexed by
	''' line and b holds batch counts. n counts fragments and m is the playback cursor; bn and bm
	''' are the write and read cursors for batches.
	''' </summary>
	Private maxh, maxw, minh, minw, XOffset, yoffset As Single, eCos, eSin As Double, X(), Y() As Single, s() As String, c(), b(), l() As Integer, lw(), fh(), scc() As Single, n, m, ln As Integer, kScale As Single, bn, bm As Integer, fang As Single, StrAlign As TextAlignConstants
	Private fname As String
	''' <summary>
	''' Horizontal stretch in percent applied only to EPS output; 0 skips the scale command.
	''' </summary>
	Public fWidth As Single
	''' <summary>
	''' Shrinks the font size given to PowerPoint: with fonth 20 and size factor 1 the label uses
	''' 17.2.
	''' </summary>
	Private Const FontAdjust As Single = 0.86

	Private Declare Function GetTextColor Lib "gdi32" (ByVal hdc As Integer) As Integer
	Private Declare Function GetBkColor Lib "gdi32" (ByVal hdc As Integer) As Integer
	Private Declare Function GetBkMode Lib "gdi32" (ByVal hdc As Integer) As Integer
	''' <summary>
	''' Resets all recording and playback state. Arrays restart with 100 fragment slots and 10 line
	''' and batch slots. The extents restart at 0, so maxh never falls below 0 and minh and minw
	''' never rise above it.
	''' </summary>
	Public Sub Clear()
		ReDim X(99), Y(99), s(99), c(99), l(99), fh(99), scc(99), lw(9), b(9)
		ln = 0
		bn = 0
        bm = 0
		n = 0
		m = 0
		maxw = 0
		minw = 0
		maxh = 0
		minh = 0
		bRecorded = False
	End Sub
	''' <summary>
	''' Appends a count that GetNumBatch reads back in order. Storage grows by 10 whenever bn
	''' reaches a multiple of 10; for example, at bn = 10 the upper bound becomes 19.
	''' </summary>
	Public Sub AddBatch(ByVal num As Integer)
		If bn Mod 10 = 0 Then
			ReDim Preserve b(bn + 9)
		End If
		b(bn) = num
		bn += 1
	End Sub
	''' <summary>
	''' Starts a new line, so fragments added afterwards are tagged with this line's index. A
	''' negative width is treated by justification as a line to leave flush left, and maxw tracks
	''' the largest absolute width.
	''' </summary>
	Public Sub AddLine(ByVal linew As Single)

		If ln Mod 10 = 0 Then
			ReDim Preserve lw(ln + 9)
		End If
		lw(ln) = linew
		ln += 1
		If Math.Abs(linew) > maxw Then maxw = Math.Abs(linew)
	End Sub
	Public Sub DecrementStr(ByVal ndec As Integer)

	End Sub
	''' <summary>
	''' Returns the code of the fragment before the most recent one, or 0 when fewer than two exist.
	''' </summary>
	Public Function LastCode() As Integer
		If n > 1 Then
			LastCode = c(n - 2)
		End If
	End Function
	''' <summary>
	''' Returns the UTF-16 value of the last character of the fragment before the most recent one,
	''' or 0 when there is none or its text is empty.
	''' </summary>
	Public Function LastChar() As Integer
		If n > 1 Then
			Dim w As String
			w = s(n - 2)
			If Not String.IsNullOrEmpty(w) Then
				LastChar = AscW(w.Chars(w.Length - 1))
			End If
		End If
	End Function
	''' <summary>
	''' Appends one fragment with its size factor fk and the current zc. All arrays grow together in
	''' blocks of 100, so every index below n is valid in each of them.
	''' </summary>
	Public Sub AddStr(ByVal xpos As Single, ByVal ypos As Single, ByVal tstr As String, ByVal tcode As Integer, ByVal fk As Single, Optional ByVal NoUpdateY As Boolean = False)
		' Monitor minimum and maximim limits of writing
		If n Mod 100 = 0 Then
			ReDim Preserve X(n + 99), Y(n + 99), s(n + 99), c(n + 99), l(n + 99), fh(n + 99), scc(n + 99)
		End If
		X(n) = xpos
		Y(n) = ypos
		s(n) = tstr
		c(n) = tcode
		l(n) = ln
		fh(n) = fk
		scc(n) = zc
		n = n + 1
		' Extents change only for non-empty fragments at the base size (fk within 0.001 of 1), and
		' only when neither pubNoUpdateY nor the argument suppresses them. Horizontally, only the
		' left edge is tracked.
		If Not (pubNoUpdateY Or NoUpdateY) Then
			If ((Len(tstr) > 0) Or (tcode <> 0)) And (Math.Abs(fk - 1) < 0.001) Then
				If ypos > maxh Then maxh = ypos
				If ypos < minh Then minh = ypos
				If xpos < minw Then minw = xpos
			End If
		End If
	End Sub
	''' <summary>
	''' Concatenates onto the most recent fragment; does nothing before the first AddStr.
	''' </summary>
	Public Sub AppendStr(ByVal w As String)
		If n > 0 Then
			s(n - 1) &= w ' Add to last string
		End If
	End Sub
	''' <summary>
	''' Records an empty placeholder whose extent is sizeh above and sizet below. For example, ypos
	''' 10, sizeh 30 and fonth 12 raise maxh to at least 28, because GetMaxH later adds fonth back.
	''' </summary>
	Public Sub AddStr2(ByVal xpos As Single, ByVal ypos As Single, ByVal fk As Single, ByVal sizeh As Single, ByVal sizet As Single)
		' Monitor minimum and maximum limits of writing
		If n Mod 100 = 0 Then
			ReDim Preserve X(n + 99), Y(n + 99), s(n + 99), c(n + 99), l(n + 99), fh(n + 99), scc(n + 99)
		End If
		X(n) = xpos
		Y(n) = ypos
		' Empty text with code 0 ends PlayText's right-hand gap scan. Len of Nothing is 0, so
		' GetPoint's scan stops here as well.
		s(n) = Nothing
		c(n) = 0
		l(n) = ln
		fh(n) = fk
		scc(n) = zc
		n = n + 1
		If Not pubNoUpdateY Then
			If (Math.Abs(fk - 1) < 0.001) Then
				If ypos + sizeh - fonth > maxh Then maxh = ypos + sizeh - fonth
				If ypos - sizet < minh Then minh = ypos - sizet
				If xpos < minw Then minw = xpos
			End If
		End If
	End Sub
	''' <summary>
	''' Returns batch counts in the order AddBatch stored them; StartPlay rewinds bm.
	''' </summary>
	Public Function GetNumBatch() As Integer
		GetNumBatch = b(bm)
		bm += 1
	End Function
	Public Function NumStr() As Integer
		NumStr = n
	End Function
	''' <summary>
	''' Takes degrees and converts them to radians, so 90 gives eCos of about 0 and eSin of 1.
	''' </summary>
	Public Sub SetAngle(ByVal e As Single)
		fang = e
		eCos = Math.Cos(e * 0.017453292519943295)
		eSin = Math.Sin(e * 0.017453292519943295)
	End Sub
	Public Sub SetStrAlign(ByVal a As TextAlignConstants)
		StrAlign = a
	End Sub
	''' <summary>
	''' kScale multiplies PlayText's device positions and divides fonth in GetPoint2.
	''' </summary>
	Public Sub SetScaling(ByVal scl As Single)
		kScale = scl
	End Sub

	''' <summary>
	''' Must run before replay so that playback starts from the first fragment and the first batch.
	''' </summary>
	Public Sub StartPlay()
		bRecorded = True
		m = 0
        bm = 0
    End Sub
	''' <summary>
	''' Consumes up to two fragments and returns their positions as the end points of a segment,
	''' each divided by its stored zc. If only one fragment remains, bx2 and by2 are left untouched.
	''' </summary>
	Public Sub PlayTextLine(ByRef bx As Single, ByRef by As Single, ByRef bx2 As Single, ByRef by2 As Single)
		' Playback string content
		Dim sx, sy As Single
		If m < n Then
			' Left alignment puts X at the left edge of width tw, right alignment ends the line at
			' the right edge, and otherwise the line is centered on its own width. For example,
			' with tw 100 and X 5, left gives -45, and a line of width 80 aligned right gives 50 -
			' 80 + 5 = -25.
			If (StrAlign And TextAlignConstants.TA_LEFT) Then
				sx = X(m) - tw / 2
			ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
				sx = tw / 2 - Math.Abs(lw(l(m))) + X(m)
			Else
				sx = -Math.Abs(lw(l(m))) / 2 + X(m)
			End If
			' Vertically, the top extent plus one font height serves as the height of the text
			' block.
			If (StrAlign And TextAlignConstants.TA_TOP) Then
				sy = Y(m) - th / 2
			ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
				sy = th / 2 - (maxh + fonth) + Y(m)
			Else
				sy = -(maxh + fonth) / 2 + Y(m)
			End If
			' Rotates (sx, sy) about the center of dxmin..dymax. At 0 degrees this is just center
			' plus offset; at 90 degrees, bx = center + sy and by = center - sx.
			bx = ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy) / scc(m)
			by = ((dymin + dymax) / 2 - eSin * sx + eCos * sy) / scc(m)
			m += 1
			If m < n Then
				If (StrAlign And TextAlignConstants.TA_LEFT) Then
					sx = X(m) - tw / 2
				ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
					sx = tw / 2 - Math.Abs(lw(l(m))) + X(m)
				Else
					sx = -Math.Abs(lw(l(m))) / 2 + X(m)
				End If
				If (StrAlign And TextAlignConstants.TA_TOP) Then
					sy = Y(m) - th / 2
				ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
					sy = th / 2 - (maxh + fonth) + Y(m)
				Else
					sy = -(maxh + fonth) / 2 + Y(m)
				End If
				bx2 = ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy) / scc(m)
				by2 = ((dymin + dymax) / 2 - eSin * sx + eCos * sy) / scc(m)
				m += 1
			End If
		End If
	End Sub
	''' <summary>
	''' Same as PlayTextLine, but it also returns the first fragment's text and uses the line width
	''' with its sign rather than its absolute value.
	''' </summary>
	Public Sub PlayTextLineString(ByRef bx As Single, ByRef by As Single, ByRef bx2 As Single, ByRef by2 As Single, ByRef sRet As String)
		' Playback string content
		Dim sx, sy As Single
		If m < n Then
			sRet = s(m)
			If (StrAlign And TextAlignConstants.TA_LEFT) Then
				sx = X(m) - tw / 2
			ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
				sx = tw / 2 - lw(l(m)) + X(m)
			Else
				sx = -lw(l(m)) / 2 + X(m)
			End If
			If (StrAlign And TextAlignConstants.TA_TOP) Then
				sy = Y(m) - th / 2
			ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
				sy = th / 2 - (maxh + fonth) + Y(m)
			Else
				sy = -(maxh + fonth) / 2 + Y(m)
			End If
			bx = ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy) / scc(m)
			by = ((dymin + dymax) / 2 - eSin * sx + eCos * sy) / scc(m)
			m += 1
			If m < n Then
				If (StrAlign And TextAlignConstants.TA_LEFT) Then
					sx = X(m) - tw / 2
				ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
					sx = tw / 2 - lw(l(m)) + X(m)
				Else
					sx = -lw(l(m)) / 2 + X(m)
				End If
				If (StrAlign And TextAlignConstants.TA_TOP) Then
					sy = Y(m) - th / 2
				ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
					sy = th / 2 - (maxh + fonth) + Y(m)
				Else
					sy = -(maxh + fonth) / 2 + Y(m)
				End If
				bx2 = ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy) / scc(m)
				by2 = ((dymin + dymax) / 2 - eSin * sx + eCos * sy) / scc(m)
				m += 1
			End If
		End If
	End Sub
	''' <summary>
	''' Draws the current fragment and advances m by one. Positions here are multiplied by kScale
	''' instead of being divided by the stored zc.
	''' </summary>
	Public Sub PlayText(hdc As Integer)
		' Playback string content
		Dim sx, sy, ex, ey As Single, w As String, kk As Integer
		Dim ax, ay, bx, by As Single
		Dim ah, fback As Single, gr As Graphics, gb As Brush, dOld As Brush, sf1 As StringFormat
		Dim shp As Object

		If m < n Then
			' Placeholders set by GetPrevPos and the gap markers <_> are consumed without drawing
			' anything.
			If s(m) = "\\pltx\dmy\" Then
				m += 1
				Exit Sub
			End If
			If s(m) = "<_>" Then
				m += 1
				Exit Sub
			End If
			' Justified text: the slack dab = tw - |line width| is shared among the line's <_>
			' gaps, and each fragment shifts by the share belonging to the gaps on its left.
			If (StrAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH Then
				Dim dab As Single, numL, numR, jL, jR, nbatch As Integer, ml As Integer

				' left and right align
				' ... | xxxxx _ xxxxx | ...
				nbatch = l(m)
				' A negative line width, when more than one line exists, is set flush left without
				' stretching.
				If lw(nbatch) < 0 And ln > 1 Then
					sx = X(m) - tw / 2
				Else
					dab = tw - Math.Abs(lw(nbatch))
					numL = 0
					jL = 0
					' Counts gap markers earlier on the same line, stopping at the line start or
					' the array start.
					Do
						ml = m - (numL + 1)
						If ml >= 0 Then
							If l(ml) <> nbatch Then Exit Do
							If s(ml) = "<_>" Then
								jL = jL + 1
							End If
							numL = numL + 1
						Else
							Exit Do
						End If
					Loop
					numR = 0
					jR = 0
					' Counts later gaps, stopping at the end, a new line or an empty placeholder.
					' A gap just before the stop is trailing, so it is dropped from jR and takes
					' no slack.
					Do
						ml = m + (numR + 1)
						If ml >= n Then
							If ml > 0 AndAlso jR > 0 AndAlso s(ml - 1) = "<_>" Then
								jR = jR - 1
							End If
							Exit Do
						End If
						If l(ml) <> nbatch Then
							If ml > 0 AndAlso jR > 0 AndAlso s(ml - 1) = "<_>" Then
								jR = jR - 1
							End If
							Exit Do
						ElseIf Len(s(ml)) = 0 AndAlso c(ml) = 0 Then
							If ml > 0 AndAlso jR > 0 AndAlso s(ml - 1) = "<_>" Then
								jR = jR - 1
							End If
							Exit Do
						End If
						If s(ml) = "<_>" Then
							jR = jR + 1 ' number of gaps next to current blank
						End If
						numR = numR + 1
					Loop
					If (jL + jR) <= 0 Then
						sx = X(m) - tw / 2
					Else
						' For example, with tw 100, width 80, jL 1 and jR 3, sx moves by 20 * 1 /
						' 4 = 5.
						sx = X(m) - tw / 2 + dab * jL / (jL + jR)
					End If
				End If
			ElseIf (StrAlign And TextAlignConstants.TA_LEFT) Then
				sx = X(m) - tw / 2
			ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
				sx = tw / 2 - Math.Abs(lw(l(m))) + X(m)
			Else
				sx = -Math.Abs(lw(l(m))) / 2 + X(m)
			End If
			If (StrAlign And TextAlignConstants.TA_TOP) Then
				sy = Y(m) - th / 2
			ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
				sy = th / 2 - (maxh + fonth) + Y(m)
			Else
				sy = -(maxh + fonth) / 2 + Y(m)
			End If
			ex = kScale * ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy)
			ey = kScale * ((dymin + dymax) / 2 - eSin * sx + eCos * sy)

			' When collecting text, codes 1-255 go through Chr, larger codes through ChrW, and
			' otherwise the string itself is used.
			If bCopyFaceText Then
				If 0 < c(m) AndAlso c(m) < 256 Then
					sCopyFaceText &= Chr(c(m))
				ElseIf c(m) <> 0 Then
					sCopyFaceText &= ChrW(c(m))
				ElseIf Not String.IsNullOrEmpty(s(m)) Then
					sCopyFaceText &= s(m)
				End If
			End If
			' GDI path: codes below 256 use TextOutNum, larger codes use TextOutW, and strings use
			' TextOut. A positive DropShadowMode draws the shadow first so the text covers it,
			' while a negative one draws it afterwards.
			If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
				If 0 < c(m) AndAlso c(m) < 256 Then
					TextOutNum(hdc, ex, ey, c(m), 1)
				ElseIf c(m) <> 0 Then
					TextOutW(hdc, ex, ey, ChrW(c(m)), 1)
				ElseIf Not String.IsNullOrEmpty(s(m)) Then
					If DropShadowMode > 0 Then
						DropShadowText(hdc, ex, ey, s(m), eCos, eSin, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
					End If
					TextOut(hdc, ex, ey, s(m), lstrlen(s(m)))		' Draw a string of text
					If DropShadowMode < 0 Then
						DropShadowText(hdc, ex, ey, s(m), eCos, eSin, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
					End If
				End If
			Else
				' GDI+ path: codes up to 255 are decoded as windows-1252. If the result keeps the
				' same value (65 decodes to U+0041), GDI draws it and w is cleared. Only codes
				' that decode to another value, larger codes and strings reach GDI+.
				w = ""
				If 0 < c(m) AndAlso c(m) <= 255 Then
					w = System.Text.Encoding.GetEncoding("windows-1252").GetString({CByte(c(m))}) '	 Convert windows characters with accents (128-255) to Unicode
					If AscW(w) = c(m) Then
						TextOutNum(hdc, ex, ey, c(m), 1)
						w = ""
					End If
				ElseIf c(m) <> 0 Then
					w = ChrW(c(m))
				ElseIf Len(s(m)) > 0 Then
					w = s(m)
				End If
				If Not String.IsNullOrEmpty(w) Then
					If DropShadowMode > 0 Then
						DropShadowGText(hdc, Font, ex, ey, w, eCos, eSin, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, FontWidth)
					End If
					' Text colour and background come from the device context. A background brush
					' is created only when the background mode is not transparent.
					fback = GetFontRotation(hdc)
					gr = Graphics.FromHdc(hdc)
					gb = New SolidBrush(ColorTranslator.FromOle(GetTextColor(hdc)))
					If (GetBkMode(hdc) <> BKM_TRANSPARENT) Then
						dOld = New SolidBrush(ColorTranslator.FromOle(GetBkColor(hdc)))
					End If
					' Transforms are prepended, so a point is first shifted by -ah, then
					' stretched, rotated by -fback, and finally moved to (ex, ey).
					gr.ResetTransform()
					gr.TextRenderingHint = TextRenderingHint.AntiAlias
					ah = LeadingWidth(gr, Font)
					' Font names starting with @ use a vertical format. They are rotated a further
					' 90 degrees and shifted back by their measured width.
					If Left(Font.OriginalFontName, 1) = "@" Then
						' Reference for vertical alignment
						sf1 = New StringFormat()
						Dim sz1 As SizeF
						sf1.FormatFlags = StringFormatFlags.DirectionVertical
						sz1 = gr.MeasureString(w, Font, New PointF(0, 0), sf1)
						gr.TranslateTransform(ex, ey)
						gr.RotateTransform(-fback - 90)
						If FontWidth <> 0 Then gr.ScaleTransform(1, FontWidth / 100.0)
						gr.TranslateTransform(-sz1.Width, -ah)
						If Not dOld Is Nothing Then
							TextBackground(gr, Font, dOld, w)
						End If
						gr.DrawString(w, Font, gb, 0.0, 0.0, sf1)
						sf1.Dispose()
					Else
						gr.TranslateTransform(ex, ey)
						If fback <> 0 Then gr.RotateTransform(-fback)
						If FontWidth <> 0 Then gr.ScaleTransform(FontWidth / 100.0, 1)
						gr.TranslateTransform(-ah, 0)
						If Not dOld Is Nothing Then
							TextBackground(gr, Font, dOld, w)
						End If
						gr.DrawString(w, Font, gb, 0.0, 0.0)
					End If
					gr.Dispose()
					gb.Dispose()
					If Not dOld Is Nothing Then dOld.Dispose()
					If DropShadowMode < 0 Then
						DropShadowGText(hdc, Font, ex, ey, w, eCos, eSin, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle, FontWidth)
					End If
	            End If
	        End If
			' PowerPoint output: each fragment becomes its own auto-sized label, rotated opposite
			' to fang.
			If outPPT Then
				shp = outPPTSlide.Shapes.AddLabel(Orientation:=1, Left:=0, Top:=0, Width:=10, Height:=10)
				shp.TextFrame.AutoSize = 1
				shp.Rotation = -fang
				With shp.TextFrame.TextRange
					If c(m) > 255 Then
						.InsertSymbol(FontName, c(m), -1)
					ElseIf c(m) Then
						' Symbol font codes are offset by 61440. With CharSet 0, the listed codes
						' from 128 to 159 are replaced by the values in the table, and every other
						' code passes unchanged.
						If FontName = "Symbol" Then
							.InsertSymbol(FontName, 61440 + c(m), -1)
						Else
							If CharSet = 0 Then
								Select Case c(m)
									Case 128
										.InsertSymbol(FontName, 8364, -1)
									Case 130
										.InsertSymbol(FontName, 130 + 8088, -1)
									Case 131
										.InsertSymbol(FontName, 402, -1)
									Case 132
										.InsertSymbol(FontName, 8222, -1)
									Case 133
										.InsertSymbol(FontName, 8230, -1)
									Case 134
										.InsertSymbol(FontName, 8224, -1)
									Case 135
										.InsertSymbol(FontName, 8225, -1)
									Case 136
										.InsertSymbol(FontName, 710, -1)
									Case 137
										.InsertSymbol(FontName, 8240, -1)
									Case 138
										.InsertSymbol(FontName, 352, -1)
									Case 139
										.InsertSymbol(FontName, 8249, -1)
									Case 140
										.InsertSymbol(FontName, 338, -1)
									Case 142
										.InsertSymbol(FontName, 381, -1)
									Case 145
										.InsertSymbol(FontName, 8216, -1)
									Case 146
										.InsertSymbol(FontName, 8217, -1)
									Case 147
										.InsertSymbol(FontName, 8220, -1)
									Case 148
										.InsertSymbol(FontName, 8221, -1)
									Case 149
										.InsertSymbol(FontName, 8226, -1)
									Case 150
										.InsertSymbol(FontName, 8211, -1)
									Case 151
										.InsertSymbol(FontName, 8212, -1)
									Case 152
										.InsertSymbol(FontName, 732, -1)
									Case 153
										.InsertSymbol(FontName, 8482, -1)
									Case 154
										.InsertSymbol(FontName, 353, -1)
									Case 155
										.InsertSymbol(FontName, 8250, -1)
									Case 156
										.InsertSymbol(FontName, 339, -1)
									Case 158
										.InsertSymbol(FontName, 382, -1)
									Case 159
										.InsertSymbol(FontName, 376, -1)
									Case Else
										.InsertSymbol(FontName, c(m), -1)
								End Select
							Else
								.InsertSymbol(FontName, c(m), -1)
							End If
						End If
					Else
						.Text = s(m)
					End If
					.Font.NameFarEast = FontName
					.Font.Name = FontName
					.Font.Size = fonth * fh(m) * FontAdjust
					.Font.Color.RGB = TextOutColor
					If Bold Then .Font.Bold = True
					If Italic Then .Font.Italic = True
					If Underline Then .Font.Underline = True
					ax = .BoundLeft
					ay = .BoundTop
					bx = .BoundWidth
					by = .BoundHeight
				End With
				' The label is placed by its text bounds only at 0, 90, 180 and 270 degrees; any
				' other angle leaves it where AddLabel put it.
				Select Case fang
					Case 0
	                    shp.Left = ex - ax  ' adjusted to fit bound box of text
						shp.Top = ey - ay
					Case 90
	                    shp.Left = ex - 0.5 * by
	                    shp.Top = ey - 0.5 * (bx + by)
	                Case 180
	                    shp.Left = ex - bx 'adjusted to fit bound box of text
	                    shp.Top = ey - by
	                Case 270
	                    shp.Left = ex - 0.5 * (bx + by + 10)
	                    shp.Top = ey + 0.5 * by - 10
	            End Select
	        End If
			' EPS output: x is taken relative to xminEPS and y is flipped against ymaxEPS, because
			' PostScript y grows upward. The pen then moves down one scaled font height.
			If fidEPS Then							' EPS output
				If c(m) Then					' Generate PS code for ANSI string
					' fang and fWidth act as conditions, so any nonzero value adds the rotate or
					' scale command wrapped in gsave/grestore.
					If fang Then PrintLine(fidEPS, "gsave")
					Print(fidEPS, "newpath ")
					Print(fidEPS, CStr(ex - xminEPS) & " " & CStr(ymaxEPS - ey) & " moveto ")		' start of line
					If fang Then
						Print(fidEPS, CStr(fang) & " rotate ")
					End If
					PrintLine(fidEPS, "0 " & -fonth * fh(m) / ppEPS & " rmoveto")
					If fWidth Then
						PrintLine(fidEPS, "gsave")
						PrintLine(fidEPS, (fWidth / 100) & " 1 scale")
					End If
					' Single codes are written as a two-digit hex string; for example, 65 gives
					' <41> show.
					PrintLine(fidEPS, "<" & Right("0" & Hex(c(m)), 2) & "> show")
					If fang Then
						PrintLine(fidEPS, "grestore")
					End If
					If fWidth Then
						PrintLine(fidEPS, "grestore")
					End If
				Else
					' Backslashes are escaped first so that the ones added before parentheses are
					' not doubled again. kk += 2 skips the inserted backslash and the escaped
					' character, so a(b) becomes a\(b\).
					w = s(m)
					kk = 1
					Do
						kk = InStr(kk, w, "\", CompareMethod.Binary)
						If kk = 0 Then Exit Do
						w = Left(w, kk - 1) & "\" & Mid(w, kk)
						kk += 2
					Loop
					kk = 1
					Do
						kk = InStr(kk, w, ")", CompareMethod.Binary)
						If kk = 0 Then Exit Do
						w = Left(w, kk - 1) & "\" & Mid(w, kk)
						kk += 2
					Loop

					kk = 1
					Do
						kk = InStr(kk, w, "(", CompareMethod.Binary)
						If kk = 0 Then Exit Do
						w = Left(w, kk - 1) & "\" & Mid(w, kk)
						kk += 2
					Loop
					If fang Then PrintLine(fidEPS, "gsave")
					Print(fidEPS, "newpath ")
					Print(fidEPS, CStr(ex - xminEPS) & " " & CStr(ymaxEPS - ey) & " moveto ")		' start of line
					If fang Then
						Print(fidEPS, CStr(fang) & " rotate ")
					End If
					PrintLine(fidEPS, "0 " & -fonth * fh(m) / ppEPS & " rmoveto")
					If fWidth Then
						PrintLine(fidEPS, "gsave")
						PrintLine(fidEPS, (fWidth / 100) & " 1 scale")
					End If
					PrintLine(fidEPS, "(" & w & ") show")
					If fWidth Then
						PrintLine(fidEPS, "grestore")
					End If
					If fang Then
						PrintLine(fidEPS, "grestore")
					End If
				End If
			End If
			m += 1
		End If
	End Sub
	''' <summary>
	''' Builds a three-digit octal escape; for example, 65 gives \101 and 8 gives \010.
	''' </summary>
	Private Function EPSCode(ByVal ASCIICode As Short) As String
		EPSCode = "\" & Right$("00" & Oct$(ASCIICode), 3)
	End Function
	''' <summary>
	''' Reads the current fragment's text and consumes it only when bRemove is True; past the end it
	''' returns an empty string.
	''' </summary>
	Public Function GetStr(Optional ByRef bRemove As Boolean = False) As String
		' Playback text strings
		If m >= n Then
			GetStr = ""
		Else
			GetStr = s(m)
			If bRemove Then m += 1
		End If
	End Function
	''' <summary>
	''' Like PlayText's position, but adds (dx, dy) scaled by the stored zc and writes the result to
	''' GetX and GetY divided by that zc. Justification counts neighbours on the line by X position,
	''' stopping at the first fragment with empty text. A negative width is always flush left here.
	''' </summary>
	Public Sub GetPoint(ByVal dx As Single, ByVal dy As Single)
		' Playback position
		Dim sx, sy As Single
		Dim dab As Single, nbatch As Integer, numL As Integer, numR As Integer, ml As Integer, jL As Integer, jR As Integer
		If m < n Then
			If (StrAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH Then
				' left and right align
				' ... | xxxxx _ xxxxx | ...
				nbatch = l(m)
				If lw(nbatch) < 0 Then
					sx = X(m) - tw / 2 + dx * scc(m)
				Else
					dab = tw - Math.Abs(lw(nbatch))
					numL = 0
					jL = 0
					Do
						ml = m - (numL + 1)
						If ml >= 0 Then
							If l(ml) <> nbatch Then Exit Do
							If X(ml) < X(m) Then
								jL = jL + 1
							End If
							numL = numL + 1
						Else
							Exit Do
						End If
					Loop
					numR = 0
					jR = 0
					Do
						ml = m + (numR + 1)
						If ml >= n Then Exit Do
						If l(ml) <> nbatch Then Exit Do
						If Len(s(ml)) = 0 Then Exit Do
						If X(ml) > X(m) Then jR = jR + 1
						numR = numR + 1
					Loop
					If (jL + jR) <= 0 Then
						sx = X(m) - tw / 2 + dx * scc(m)
					Else
						sx = X(m) - tw / 2 + dab * jL / (jL + jR) + dx * scc(m)
					End If
				End If
			ElseIf (StrAlign And TextAlignConstants.TA_LEFT) Then
				sx = X(m) - tw / 2 + dx * scc(m)
			ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
				sx = tw / 2 - Math.Abs(lw(l(m))) + X(m) + dx * scc(m)
			Else
				sx = -Math.Abs(lw(l(m))) / 2 + X(m) + dx * scc(m)
			End If
			If (StrAlign And TextAlignConstants.TA_TOP) Then
				sy = Y(m) - th / 2 + dy * scc(m)
			ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
				sy = th / 2 - (maxh + fonth) + Y(m) + dy * scc(m)
			Else
				sy = -(maxh + fonth) / 2 + Y(m) + dy * scc(m)
			End If
			GetX = ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy) / scc(m)
			GetY = ((dymin + dymax) / 2 - eSin * sx + eCos * sy) / scc(m)
			m += 1
		End If
	End Sub
	''' <summary>
	''' Unlike GetPoint, it uses the current zc instead of each fragment's stored value, divides
	''' fonth by kScale and keeps the width's sign. It does not advance m, so repeated calls return
	''' the same fragment.
	''' </summary>
	Public Sub GetPoint2(ByVal dx As Single, ByVal dy As Single)
		' Playback position
		Dim sx, sy As Integer
		Dim dab As Single, nbatch As Integer, numL As Integer, numR As Integer, ml As Integer, jL As Integer, jR As Integer
		If m < n Then
			If (StrAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH Then
				' left and right align
				' ... | xxxxx _ xxxxx | ...
				nbatch = l(m)
				If lw(nbatch) < 0 Then
					sx = X(m) - tw / 2 + zc * dx
				Else
					dab = tw - Math.Abs(lw(nbatch))
					numL = 0
					jL = 0
					Do
						ml = m - (numL + 1)
						If ml >= 0 Then
							If l(ml) <> nbatch Then Exit Do
							If X(ml) < X(m) Then
								jL = jL + 1
							End If
							numL = numL + 1
						Else
							Exit Do
						End If
					Loop
					numR = 0
					jR = 0
					Do
						ml = m + (numR + 1)
						If ml >= n Then Exit Do
						If l(ml) <> nbatch Then Exit Do
						If Len(s(ml)) = 0 Then Exit Do
						If X(ml) > X(m) Then jR = jR + 1
						numR = numR + 1
					Loop
					If (jL + jR) <= 0 Then
						sx = X(m) - tw / 2 + zc * dx
					Else
						sx = X(m) - tw / 2 + dab * jL / (jL + jR) + zc * dx
					End If
				End If
			ElseIf (StrAlign And TextAlignConstants.TA_LEFT) Then
				sx = X(m) - tw / 2 + zc * dx
			ElseIf (StrAlign And TextAlignConstants.TA_RIGHT) Then
				sx = tw / 2 - lw(l(m)) + X(m) + zc * dx
			Else
				sx = -lw(l(m)) / 2 + X(m) + zc * dx
			End If
			If (StrAlign And TextAlignConstants.TA_TOP) Then
				sy = Y(m) - th / 2 + zc * dy
			ElseIf (StrAlign And TextAlignConstants.TA_BOTTOM) Then
				sy = th / 2 - (maxh + fonth / kScale) + Y(m) + zc * dy
			Else
				sy = -(maxh + fonth / kScale) / 2 + Y(m) + zc * dy
			End If
			GetX = ((dxmin + dxmax) / 2 + eCos * sx + eSin * sy) / zc
			GetY = ((dymin + dymax) / 2 - eSin * sx + eCos * sy) / zc
		End If
	End Sub
	Public Function GetMaxW() As Single
		GetMaxW = maxw
	End Function
	''' <summary>
	''' Adds one font height to the top extent. GetMinH negates minh, which Clear keeps at or below
	''' 0, so its result is never negative.
	''' </summary>
	Public Function GetMaxH() As Single
		GetMaxH = maxh + fonth
	End Function
	Public Function GetMinH() As Single
		GetMinH = -minh
	End Function

	''' <summary>
	''' Turns the last fragment into a placeholder that PlayText skips and returns its position
	''' rounded to integers. With no fragments, the outputs are left unchanged.
	''' </summary>
	Public Sub GetPrevPos(ByRef gx As Integer, ByRef gy As Integer)
		' Get previous point
		If n Then
			s(n - 1) = "\\pltx\dmy\"
			gx = X(n - 1)
			gy = Y(n - 1)
		End If
	End Sub
End Class
