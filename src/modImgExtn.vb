' Draws images with colour-keyed transparency and fills rectangles with a constant or gradient
' translucent colour. TransparentBltEx_Adobe stretches the source twice, once smoothed and once
' without mixing pixels. It copies the exact key-colour pixels from the unmixed copy into the
' smoothed one, so the key survives smoothing, then hands the result to a transparent blit.
' ImgEx_AlphaBlendFill first tries the native AlphaBlendFill export. Only if that returns zero
' does it build 400×400 tiles of premultiplied pixels and alpha-blend them onto the target, asking
' AlphaInterp for each pixel's alpha from its position along the gradient.
Option Strict Off
Option Explicit On

Module modImgExtn
	
	''' <summary>
	''' Copies nByte bytes from a tagBGRA to the raw address lpDest; with nByte 4 it writes one
	''' 32-bit pixel into DIB memory.
	''' </summary>
	Private Declare Sub CopyInteger Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByRef valSrc As tagBGRA, ByVal nByte As Integer)
	Private Declare Function AlphaBlendAPI Lib "msimg32" Alias "AlphaBlend" (ByVal hDCDest As Integer, ByVal nDestX As Integer, ByVal nDestY As Integer, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByVal hdcSrc As Integer, ByVal nSrcX As Integer, ByVal nSrcY As Integer, ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal nBlend As tagBLENDFUNCTION) As Integer
	Private Declare Sub BitBlt Lib "gdi32" (ByVal hdcDest As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal hdcSrc As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal nRop As Integer)
	Private Declare Sub FillRect Lib "user32"  (ByVal hdc As Integer, ByRef lpRect As Integer, ByVal hBrush As Integer)
	Private Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal w As Integer, ByVal h As Integer) As Integer
	
	
	Private Const STRETCH_ANDSCANS As Short = 1
	Private Const STRETCH_ORSCANS As Short = 2
	Private Const STRETCH_DELETESCANS As Short = 3
	Private Const STRETCH_HALFTONE As Short = 4
	
	Public Declare Function AlphaBlendFill Lib "imgextn" (ByVal phdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal Alpha As Integer, ByVal FillColor As Integer, ByVal nGradationMode As Integer) As Integer
	Public Declare Function StretchBltEx Lib "imgextn" (ByVal hdc1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal H1 As Integer, ByVal hdc2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal W2 As Integer, ByVal H2 As Integer, ByVal TransparentColor As Integer) As Integer
	Public Declare Function TransparentBltEx Lib "imgextn" (ByVal hdc1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal H1 As Integer, ByVal hdc2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal W2 As Integer, ByVal H2 As Integer, ByVal TransparentColor As Integer) As Integer
	
	''' <summary>
	''' Four bytes in the BLENDFUNCTION order, passed by value to AlphaBlendAPI.
	''' </summary>
	Public Structure tagBLENDFUNCTION
		Dim BlendOp As Byte
		Dim BlendFlags As Byte
		Dim SourceConstantAlpha As Byte
		Dim AlphaFormat As Byte
	End Structure
	
	''' <summary>
	''' Returns 1 after drawing, or 0 when a DC or bitmap cannot be created, deleting whatever was
	''' created before the failure.
	''' </summary>
	Public Function TransparentBltEx_Adobe(ByVal hdc1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal H1 As Integer, ByVal hdc2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal W2 As Integer, ByVal H2 As Integer, ByVal TransparentColor As Integer) As Integer
		Dim hdc3 As Integer
		Dim hdc4 As Integer
		Dim hbmp3 As Integer
		Dim hbmp4 As Integer
		Dim lpPrevObj As Integer
		Dim lpPrevObj2 As Integer
		Dim DibBuf() As tagBGRA
		Dim DibBuf2() As tagBGRA
		' Each buffer holds one scanline of W1 pixels, so W1 must be at least 1.
		ReDim DibBuf(0 To W1 - 1)
		ReDim DibBuf2(0 To W1 - 1)
		Dim bi As tagBITMAPINFOHEADER
		Dim YY As Integer
		Dim XX As Integer
		Dim TRed As Integer
		Dim TGreen As Integer
		Dim TBlue As Integer
		Const SRCCOPY As Integer = &HCC0020
		Const oldmode As Integer = COLORONCOLOR
		Dim newmode As Integer
		Dim Flag As Integer
		
		' hdc3 receives the smoothed copy and hdc4 the unmixed copy, both already scaled to W1×H1.
		hdc3 = CreateCompatibleDC(hdc1)
		If hdc3 = 0 Then TransparentBltEx_Adobe = 0 : Exit Function
		hdc4 = CreateCompatibleDC(hdc1)
		If hdc4 = 0 Then
			DeleteDC(hdc3)
			TransparentBltEx_Adobe = 0 : Exit Function
		End If
		
		hbmp3 = CreateCompatibleBitmap(hdc1, W1, H1)
		If hbmp3 = 0 Then
			DeleteDC(hdc3)
			DeleteDC(hdc4)
			TransparentBltEx_Adobe = 0 : Exit Function
		End If
		hbmp4 = CreateCompatibleBitmap(hdc1, W1, H1)
		If hbmp4 = 0 Then
			DeleteDC(hdc3)
			DeleteDC(hdc4)
			DeleteObject(hbmp3)
			TransparentBltEx_Adobe = 0 : Exit Function
		End If
		
		lpPrevObj = SelectObject(hdc3, hbmp3)
		' Halftone stretching averages neighbouring pixels, so key-colour pixels near edges become
		' mixed colours that the transparent blit would no longer drop.
		newmode = SetStretchBltMode(hdc3, HALFTONE)
		Call StretchBlt(hdc3, 0, 0, W1, H1, hdc2, X2, Y2, W2, H2, SRCCOPY)
		Call SetStretchBltMode(hdc3, newmode)
		' The bitmap is deselected before GetDIBits reads it, because GetDIBits needs a bitmap
		' that is not selected into a DC.
		Call SelectObject(hdc3, lpPrevObj)
		
		lpPrevObj2 = SelectObject(hdc4, hbmp4)
		' Deleting scans drops whole rows and columns instead of averaging them, so every
		' surviving key-colour pixel keeps its exact value.
		newmode = SetStretchBltMode(hdc4, STRETCH_DELETESCANS)
		Call StretchBlt(hdc4, 0, 0, W1, H1, hdc2, X2, Y2, W2, H2, SRCCOPY)
		Call SetStretchBltMode(hdc4, newmode)
		Call SelectObject(hdc4, lpPrevObj2)
		
		' The call with no bit buffer only fills bi with the bitmap's size; forcing 32-bit BI_RGB
		' afterwards makes each pixel map to one tagBGRA.
		bi.biSize = Len(bi)
		Call GetDIBits(hdc3, hbmp3, 0, 0, 0, bi, 0)
		bi.biBitCount = 32
		bi.biCompression = BI_RGB
		
		' TransparentColor is a COLORREF laid out as 0x00BBGGRR, e.g. &HFF00FF gives TRed 255,
		' TGreen 0, TBlue 255.
		TRed = CInt(TransparentColor And &HFF)
		TGreen = CInt(TransparentColor And &HFF00&) \ (2 ^ 8)
		TBlue = CInt(TransparentColor And &HFF0000) \ (2 ^ 16)
		
		For YY = 0 To H1 - 1
			' The same YY and the same bi are used for both bitmaps, so the two buffers hold
			' matching rows.
			If GetDIBits(hdc3, hbmp3, YY, 1, DibBuf(0), bi, 0) > 0 AndAlso GetDIBits(hdc3, hbmp4, YY, 1, DibBuf2(0), bi, 0) > 0 Then
				Flag = 0
				For XX = 0 To W1 - 1
					If DibBuf2(XX).Red = TRed Then
						If DibBuf2(XX).Green = TGreen Then
							If DibBuf2(XX).Blue = TBlue Then
								DibBuf(XX) = DibBuf2(XX)
								Flag = 1
							End If
						End If
					End If
				Next XX
				' A row is written back only when at least one key pixel was copied into it.
				If Flag = 1 Then
					Call SetDIBits(hdc3, hbmp3, YY, 1, DibBuf(0), bi, 0)
				End If
			End If
		Next YY
		
		lpPrevObj = SelectObject(hdc3, hbmp3)
		' The merged bitmap is reselected and drawn with TransparentColor as the key; the blit's
		' result is not checked, and the function returns 1.
		Call TransparentBltAPI(hdc1, X1, Y1, W1, H1, hdc3, 0, 0, W1, H1, TransparentColor)
		Call SelectObject(hdc3, lpPrevObj)
		
		Call DeleteObject(hbmp3)
		Call DeleteDC(hdc3)
		Call DeleteObject(hbmp4)
		Call DeleteDC(hdc4)
		TransparentBltEx_Adobe = 1
	End Function
	
	
	''' <summary>
	''' Alpha packs the start alpha in bits 0–7, the end alpha in bits 8–15 and the gradient shape
	''' in bits 16–23. Returns 1 when the native export or the tiled drawing has run, and 0 only
	''' when the DIB section cannot be created.
	''' </summary>
	Function ImgEx_AlphaBlendFill(ByVal phdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal Alpha As Integer, ByVal FillColor As Integer, ByVal nGradationMode As GradationConstants) As Integer
		On Error Resume Next
		Dim BoxW As Integer
		Dim BoxH As Integer
		Dim W0 As Integer
		Dim H0 As Integer
		
		' The native export takes the same packed arguments; a nonzero result means it already
		' drew the fill.
		If AlphaBlendFill(phdc, x, y, w, h, Alpha, FillColor, nGradationMode) Then
			ImgEx_AlphaBlendFill = 1
			Exit Function
		End If
		
		Dim Alpha1 As Integer
		
		' E.g. Alpha = &H340FF gives Alpha1 255, Alpha2 64 and shape 3.
		Alpha1 = Alpha And &HFF
		Dim Alpha2 As Integer
		Alpha2 = (Alpha And &HFF00&) \ &H100&
		Dim AlphaW As Integer
		AlphaW = Alpha2 - Alpha1
		
		Dim Wf As Single
		Dim Hf As Single
		Dim RWf As Single
		
		' Wf and Hf are the last pixel index on each axis; every gradient position is measured
		' against them.
		Wf = w - 1
		Hf = h - 1
		RWf = Math.Sqrt(Wf * Wf + Hf * Hf)
		Dim Wf2 As Single
		Dim Hf2 As Single
		Dim RWf2 As Single
		
		Wf2 = Wf / 2
		Hf2 = Hf / 2
		RWf2 = RWf / 2
		
		Dim shan As Single
		Dim alp As Integer
		Dim a As Single
		
		Const SRCCOPY As Integer = &HCC0020
		' The target is covered in BOX×BOX tiles, the last one on each axis clipped to what
		' remains; e.g. w = 900 gives strips at 0, 400 and 800 with widths 400, 400 and 100.
		Const BOX As Integer = 400
		
		Dim bi As tagBITMAPINFOHEADER
		bi.biSize = Len(bi)
		bi.biBitCount = 32
		bi.biPlanes = 1
		bi.biWidth = BOX
		' A positive height makes the DIB bottom-up: memory row 0 is the tile's bottom row, which
		' is why the vertical cases use J + BOX - 1 - row as the distance from the top.
		bi.biHeight = BOX
		
		Dim lpBit As Integer
		
		Dim BGRA As tagBGRA
		' FillColor is a COLORREF, unpacked into the DIB's blue-green-red order with full alpha.
		BGRA.Red = FillColor And &HFF
		BGRA.Green = (FillColor And &HFF00&) \ &H100
		BGRA.Blue = (FillColor And &HFF0000) \ &H10000
		BGRA.Alpha = 255
		
		Dim bBGRA As tagBGRA
		
		Dim hBoxDIB As Integer
		' lpBit receives the address of the DIB's pixel memory; each case writes it through
		' CopyInteger, advancing p by 4 bytes per pixel.
		hBoxDIB = CreateDIBSection(0, bi, 0, lpBit, 0, 0)
		If hBoxDIB = 0 Then
			ImgEx_AlphaBlendFill = 0
			Exit Function
		End If
		Dim hBoxDC As Integer
		hBoxDC = CreateCompatibleDC(phdc)
		Dim lpPrevObj As Integer
		lpPrevObj = SelectObject(hBoxDC, hBoxDIB)
		
		Dim i As Integer
		Dim J As Integer
		Dim ii As Integer
		Dim jj As Integer
		Dim SSn As Integer
		Dim Alphaf As Integer
		Dim Jj2 As Integer
		Dim ii2 As Integer
		Dim iif As Single
		Dim jjf As Single
		Dim p As Integer
		Dim Row As Integer
		Dim Col As Integer
		
		Dim bf As tagBLENDFUNCTION
		
		bf.BlendOp = 0 '= AC_SRC_OVER;
		bf.BlendFlags = 0
		bf.SourceConstantAlpha = 255
		' Per-pixel alpha mode treats source colours as already multiplied by alpha, so each
		' gradient case scales RGB by SSn/256 before storing it.
		bf.AlphaFormat = 1 'AC_SRC_ALPHA 'or 0
		
		' Each pair of shape values draws the same gradient, the second with the start and end
		' alpha swapped.
		Select Case (Alpha And &HFF0000) \ &H10000
			Case 0 '塗りつぶし
				' A flat fill paints the tile once with the opaque colour; a constant
				' SourceConstantAlpha with AlphaFormat 0 then applies the start alpha evenly. Both
				' are restored afterwards for the other cases.
				p = lpBit
				For J = 0 To BOX - 1
					For i = 0 To BOX - 1
						Call CopyInteger(p, BGRA, 4)
						p = p + 4
					Next i
				Next 
				bf.SourceConstantAlpha = Alpha And &HFF
				bf.AlphaFormat = 0
				
				For ii = 0 To w Step BOX
					BoxW = w - ii
					If BoxW > BOX Then BoxW = BOX
					For jj = 0 To h Step BOX
						BoxH = h - jj
						If BoxH > BOX Then BoxH = BOX
						Call AlphaBlendAPI(phdc, x + ii, y + jj, BoxW, BoxH, hBoxDC, 0, 0, BoxW, BoxH, bf)
					Next 
				Next 
				bf.SourceConstantAlpha = 255
				bf.AlphaFormat = 1
				
			Case 1, 2 '横
				If (Alpha And &HFF0000) \ &H10000 = 2 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				
				' Horizontal gradient: alpha depends only on the column ii + J, so the tile is
				' rebuilt once per column strip and then blitted down every row strip.
				For ii = 0 To w Step BOX
					i = w - ii
					If i > BOX Then i = BOX
					p = lpBit
					For Row = 0 To BOX - 1
						For J = 0 To BOX - 1
							Alphaf = CInt2(Wf) 'm*i/Wf+n
							' E.g. Wf = 100 and column 50, with Alpha1 0 and Alpha2 255 in linear
							' mode, gives t = 0.5 and 127.5 before rounding.
							SSn = AlphaInterp((Alpha1), (Alpha2), 0, CInt2(Wf), (ii + J), nGradationMode)
							
							' Premultiplies the colour, e.g. red 200 with SSn 128 gives
							' 200*128\256 = 100.
							bBGRA.Red = BGRA.Red * SSn \ &H100
							bBGRA.Green = BGRA.Green * SSn \ &H100
							bBGRA.Blue = BGRA.Blue * SSn \ &H100
							bBGRA.Alpha = SSn
							
							Call CopyInteger(p, bBGRA, 4)
							p = p + 4
						Next 
					Next 
					
					For J = 0 To h Step BOX
						jj = h - J
						If jj > BOX Then jj = BOX
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 3, 4 '縦
				If ((Alpha And &HFF0000) \ &H10000) = 4 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				' Vertical gradient: alpha depends only on the row, so one tile per row strip is
				' reused across every column strip.
				For J = 0 To h Step BOX
					jj = h - J
					If jj > BOX Then jj = BOX
					p = lpBit
					For i = 0 To BOX - 1
						Alphaf = CInt2(Hf)
						' The alpha is computed once per memory row and shared by all of that
						' row's columns.
						SSn = AlphaInterp((Alpha1), (Alpha2), 0, CInt2(Hf), (J + BOX - 1 - i), nGradationMode)
						For Col = 0 To BOX - 1
							bBGRA.Red = BGRA.Red * SSn \ &H100
							bBGRA.Green = BGRA.Green * SSn \ &H100
							bBGRA.Blue = BGRA.Blue * SSn \ &H100
							bBGRA.Alpha = SSn
							Call CopyInteger(p, bBGRA, 4)
							p = p + 4
						Next 
					Next 
					For ii = 0 To w Step BOX
						i = w - ii
						If i > BOX Then i = BOX
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 5, 8
				If (Alpha And &HFF0000) \ &H10000 = 8 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				' Diagonal gradient: iif + jjf runs from 0 at the top-left to 2 at the
				' bottom-right. Scaled by 1000 against 2000, the gradient spans that diagonal, and
				' the tile must be rebuilt for every tile.
				For J = 0 To h Step BOX
					jj = h - J
					If jj > BOX Then jj = BOX
					For ii = 0 To w Step BOX
						i = w - ii
						If i > BOX Then i = BOX
						p = lpBit
						For jj2 = 0 To BOX - 1
							ii2 = (J + BOX - 1 - jj2)
							jjf = ii2 / Hf
							For Col = 0 To BOX - 1
								iif = (ii + Col)
								iif = iif / Wf
								SSn = AlphaInterp((Alpha1), (Alpha2), 0, 2000, CInt2(1000 * (iif + jjf)), nGradationMode)
								
								bBGRA.Red = BGRA.Red * SSn \ &H100
								bBGRA.Green = BGRA.Green * SSn \ &H100
								bBGRA.Blue = BGRA.Blue * SSn \ &H100
								bBGRA.Alpha = SSn
								Call CopyInteger(p, bBGRA, 4)
								p = p + 4
							Next 
						Next 
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 6, 7
				If (Alpha And &HFF0000) \ &H10000 = 7 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				For J = 0 To h Step BOX
					jj = h - J
					If jj > BOX Then jj = BOX
					For ii = 0 To w Step BOX
						i = w - ii
						If i > BOX Then i = BOX
						p = lpBit
						For jj2 = 0 To BOX - 1
							' Measuring the row from the bottom (Hf minus the distance from the
							' top) turns the diagonal to run from bottom-left to top-right.
							ii2 = CInt2(Hf - (J + BOX - 1 - jj2))
							jjf = CInt2(ii2) / Hf
							
							For Col = 0 To BOX - 1
								iif = (ii + Col)
								iif = iif / Wf
								
								SSn = AlphaInterp((Alpha1), (Alpha2), 0, 2000, CInt2(1000 * (iif + jjf)), nGradationMode)
								
								bBGRA.Red = BGRA.Red * SSn \ &H100
								bBGRA.Green = BGRA.Green * SSn \ &H100
								bBGRA.Blue = BGRA.Blue * SSn \ &H100
								bBGRA.Alpha = SSn
								
								Call CopyInteger(p, bBGRA, 4)
								p = p + 4
							Next 
						Next 
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 9, 10
				If (Alpha And &HFF0000) \ &H10000 = 10 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				' Centre-out horizontal gradient: t is the distance from the centre column over
				' Wf2. E.g. with Wf = 100, columns 0 and 100 get Alpha2 and column 50 gets Alpha1.
				For ii = 0 To w Step BOX
					i = w - ii
					If i > BOX Then i = BOX
					p = lpBit
					For Row = 0 To BOX - 1
						For J = 0 To BOX - 1
							ii2 = (ii + J)
							If ii2 > Wf2 Then
								SSn = AlphaInterp((Alpha1), (Alpha2), 0, CInt2(Wf2), CInt2(ii2 - Wf2), nGradationMode)
							Else
								SSn = AlphaInterp((Alpha1), (Alpha2), 0, CInt2(Wf2), CInt2(Wf2 - ii2), nGradationMode)
							End If
							
							bBGRA.Red = BGRA.Red * SSn \ &H100
							bBGRA.Green = BGRA.Green * SSn \ &H100
							bBGRA.Blue = BGRA.Blue * SSn \ &H100
							bBGRA.Alpha = SSn
							Call CopyInteger(p, bBGRA, 4)
							p = p + 4
						Next 
					Next 
					For J = 0 To h Step BOX
						jj = h - J
						If jj > BOX Then jj = BOX
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 11, 12
				If (Alpha And &HFF0000) \ &H10000 = 12 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				' The same centre-out gradient measured along rows, rebuilt once per row strip.
				For J = 0 To h Step BOX
					jj = h - J
					If jj > BOX Then jj = BOX
					p = lpBit
					For i = 0 To BOX - 1
						jj2 = (J + BOX - 1 - i)
						If jj2 > Hf2 Then
							SSn = AlphaInterp((Alpha1), (Alpha2), 0, CInt2(Hf2), CInt2(jj2 - Hf2), nGradationMode)
						Else
							SSn = AlphaInterp((Alpha1), (Alpha2), 0, CInt2(Hf2), CInt2(Hf2 - jj2), nGradationMode)
						End If
						For Col = 0 To BOX - 1
							bBGRA.Red = BGRA.Red * SSn \ &H100
							bBGRA.Green = BGRA.Green * SSn \ &H100
							bBGRA.Blue = BGRA.Blue * SSn \ &H100
							bBGRA.Alpha = SSn
							Call CopyInteger(p, bBGRA, 4)
							p = p + 4
						Next 
					Next 
					For ii = 0 To w Step BOX
						i = w - ii
						If i > BOX Then i = BOX
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 13, 14
				If (Alpha And &HFF0000) \ &H10000 = 14 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				' The larger of the normalised horizontal and vertical distances from the centre
				' sets the alpha, giving rectangular rings.
				For J = 0 To h Step BOX
					jj = h - J
					If jj > BOX Then jj = BOX
					For ii = 0 To w Step BOX
						i = w - ii
						If i > BOX Then i = BOX
						p = lpBit
						For jj2 = 0 To BOX - 1
							ii2 = (J + BOX - 1 - jj2)
							If ii2 > Hf2 Then
								jjf = (ii2 - Hf2) / Hf2
							Else
								jjf = (Hf2 - ii2) / Hf2
							End If
							
							For Col = 0 To BOX - 1
								iif = (ii + Col)
								If iif > Wf2 Then
									iif = (iif - Wf2) / Wf2
								Else
									iif = (Wf2 - iif) / Wf2
								End If
								
								If iif < jjf Then
									SSn = AlphaInterp((Alpha1), (Alpha2), 0, 1000, CInt2(1000 * jjf), nGradationMode)
								Else
									SSn = AlphaInterp((Alpha1), (Alpha2), 0, 1000, CInt2(1000 * iif), nGradationMode)
								End If
								
								bBGRA.Red = BGRA.Red * SSn \ &H100
								bBGRA.Green = BGRA.Green * SSn \ &H100
								bBGRA.Blue = BGRA.Blue * SSn \ &H100
								bBGRA.Alpha = SSn
								Call CopyInteger(p, bBGRA, 4)
								p = p + 4
							Next 
						Next 
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
			Case 15, 16
				If (Alpha And &HFF0000) \ &H10000 = 16 Then
					SSn = Alpha2
					Alpha2 = Alpha1
					Alpha1 = SSn
					AlphaW = Alpha2 - Alpha1
				End If
				' Radial gradient: the Euclidean length of the normalised offsets over 2000 gives
				' t = r/2, so the centre has t = 0 and the corners (r ≈ 1.41) reach t ≈ 0.71.
				For J = 0 To h Step BOX
					jj = h - J
					If jj > BOX Then jj = BOX
					For ii = 0 To w Step BOX
						i = w - ii
						If i > BOX Then i = BOX
						p = lpBit
						For jj2 = 0 To BOX - 1
							ii2 = (J + BOX - 1 - jj2)
							jjf = (ii2 - Hf2) / Hf2
							For Col = 0 To BOX - 1
								iif = (ii + Col)
								iif = (iif - Wf2) / Wf2
								SSn = AlphaInterp((Alpha1), (Alpha2), 0, 2000, CInt2(1000 * System.Math.Sqrt(iif * iif + jjf * jjf)), nGradationMode)
								bBGRA.Red = BGRA.Red * SSn \ &H100
								bBGRA.Green = BGRA.Green * SSn \ &H100
								bBGRA.Blue = BGRA.Blue * SSn \ &H100
								bBGRA.Alpha = SSn
								Call CopyInteger(p, bBGRA, 4)
								p = p + 4
							Next 
						Next 
						Call AlphaBlendAPI(phdc, x + ii, y + J, i, jj, hBoxDC, 0, 0, i, jj, bf)
					Next 
				Next 
				
		End Select
		
		' The DIB is deselected before the DC and bitmap are deleted.
		Call SelectObject(hBoxDC, lpPrevObj)
		Call DeleteDC(hBoxDC)
		Call DeleteObject(hBoxDIB)
		
		ImgEx_AlphaBlendFill = 1
	End Function
	
	''' <summary>
	''' Alpha
	''' </summary>
	''' <param name="Alpha1">The alpha1.</param>
	''' <param name="Alpha2">The alpha2.</param>
	''' <param name="i0">The i0.</param>
	''' <param name="i1">The i1.</param>
	''' <param name="i">The i.</param>
	''' <param name="nMode">The n mode.</param>
	''' <returns>System.Int32.</returns>
	Function AlphaInterp(ByVal Alpha1 As Integer, ByVal Alpha2 As Integer, ByVal i0 As Integer, ByVal i1 As Integer, ByVal i As Integer, ByVal nMode As GradationConstants) As Integer
		Dim W As Integer
		W = i1 - i0
		Dim t As Double
		' t is the fraction of the way from i0 to i1. Positions outside that range give t below 0
		' or above 1.
		t = (i - i0) / W
		
		Select Case nMode
			Case modMain.GradationConstants.NonLinear1
				' Cosine easing applies only for 0 < t < 1; e.g. t = 0.25 becomes 0.5*(1 -
				' cos(π/4)) ≈ 0.146.
				If (0 < t) And (t < 1) Then
					'駆け上がり立ちがる
					t = 0.5 * (1 - Math.Cos(t * Math.PI))
				End If
			Case modMain.GradationConstants.NonLinear2
				' With u = 1 - 2t, the result is 0.5 - atan(u/(1-u²))/π; e.g. t = 0.25 gives u =
				' 0.5, atan(0.667) ≈ 0.588 and t ≈ 0.313.
				If (0 < t) And (t < 1) Then
					'0<t<0.5-> 駆け上がる
					t = 1 - 2 * t
					t = 0.5 - Math.Atan(t / (1 - t * t)) / Math.PI
				End If
		End Select
		
		Dim p As Integer
		' Linear blend clamped to a byte; e.g. Alpha1 0, Alpha2 255 and t = 1.2 give 306, which is
		' returned as 255.
		p = CInt2((1 - t) * Alpha1 + t * Alpha2)
		If p < 0 Then
			AlphaInterp = 0
		ElseIf p > 255 Then 
			AlphaInterp = 255
		Else
			AlphaInterp = p
		End If
	End Function
	
	''' <summary>
	''' The field order matches a 32-bit DIB pixel's byte order, so a 4-byte copy writes the whole
	''' pixel.
	''' </summary>
	Public Structure tagBGRA
		Dim Blue As Byte 'bmpの配列は逆順
		Dim Green As Byte
		Dim Red As Byte
		Dim Alpha As Byte
	End Structure
	
End Module
