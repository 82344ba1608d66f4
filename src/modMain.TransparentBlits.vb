' Colour helpers (interpolation, string conversion and tooltip names) sit beside GDI routines that
' copy a block from SrcDC to DstDC with one key colour left out, optionally alpha-blended,
' shadowed or drawn in a greyed style. Most blit routines first build a 1-bit mask: a
' colour-to-monochrome BitBlt gives 1 where the source equals the source DC's background colour.
' That mask is then used as a clip region, as an AND/OR mask, or read pixel by pixel. Each routine
' saves the text and background colours it changes and restores them at the end. It also reselects
' original bitmaps before deleting its temporary ones. TransparentAlpha finishes by calling
' TransparentBlt.
Imports System.Math
Imports System.Runtime.InteropServices

Partial Module modMain

    ''' <summary>
    ''' Blends Col1 and Col2 by a weight w1 taken from where i lies between i0 and i1, shaped by
    ''' nMode; each channel is w1·Col1 + (1−w1)·Col2. Example, mode 0, i0=0, i1=10, i=3: w1 = 0.3,
    ''' doubled to 0.6, so Col1 = RGB(255,0,0) and Col2 = RGB(0,0,255) give red 153 and blue 102.
    ''' </summary>
    Public Function ColorInterp2(Col1 As Integer, Col2 As Integer, i0 As Integer, i1 As Integer, i As Integer, Optional nMode As Integer = 0) As Integer

        ' Static values persist between calls and are shared by every caller; a colour's channels
        ' are split again only when it differs from the previous call's. They start at zero, which
        ' matches the channels of colour 0, so a first call with 0 needs no split.
        Static lastCol1 As Integer, lastCol2 As Integer, g1 As Integer, r1 As Integer, b1 As Integer, g2 As Integer, r2 As Integer, b2 As Integer
        Static g As Integer, r As Integer, b As Integer
        Static pos As Integer, w1 As Double, w2 As Double, span As Integer

        If lastCol1 <> Col1 Then
            lastCol1 = Col1
            r1 = (lastCol1 And &HFF)
            g1 = (lastCol1 And &HFF00&) \ &H100
            b1 = (lastCol1 And &HFF0000) \ &H10000
        End If
        If lastCol2 <> Col2 Then
            lastCol2 = Col2
            r2 = (lastCol2 And &HFF)
            g2 = (lastCol2 And &HFF00&) \ &H100
            b2 = (lastCol2 And &HFF0000) \ &H10000
        End If

        span = i1 - i0
        pos = i - i0
        ' A zero pos gives weight 0 without dividing, so i = i0 with i0 = i1 avoids 0/0.
        If pos = 0 Then w1 = 0 Else w1 = pos / span

        ' Mode 0 and Case Else give a triangle: 0 at both ends and 1 at the midpoint, so the
        ' result is Col2 at the ends and Col1 in the middle. Modes 1 to 6 send any w1 outside the
        ' open range 0..1 to 0. Modes 3 and 6 first replace w1 with 1 − w1, modes 3 and 4 square
        ' w1 inside Cos, and modes 5 and 6 take its square root.
        Select Case nMode
            Case 0
                w1 = 2# * w1
                If w1 > 1# Then w1 = 2# - w1
            Case 1
                If 0 < w1 And w1 < 1 Then
                    w1 = 0.5 * (1 - Cos(C_PI2 * w1))
                Else
                    w1 = 0
                End If
            Case 2
                If 0 < w1 And w1 < 1 Then
                    w1 = Sin(C_PI * w1)
                Else
                    w1 = 0
                End If
            Case 3
                w1 = 1 - w1
                If 0 < w1 And w1 < 1 Then
                    w1 = 0.5 * (1 - Cos(C_PI2 * w1 * w1))
                Else
                    w1 = 0
                End If
            Case 4
                If 0 < w1 And w1 < 1 Then
                    w1 = 0.5 * (1 - Cos(C_PI2 * w1 * w1))
                Else
                    w1 = 0
                End If
            Case 5
                If 0 < w1 And w1 < 1 Then
                    w1 = 0.5 * (1 - Cos(C_PI2 * Sqrt(w1)))
                Else
                    w1 = 0
                End If
            Case 6
                w1 = 1 - w1
                If 0 < w1 And w1 < 1 Then
                    w1 = 0.5 * (1 - Cos(C_PI2 * Sqrt(w1)))
                Else
                    w1 = 0
                End If
            Case Else
                w1 = 2# * w1
                If w1 > 1# Then w1 = 2# - w1
        End Select

        ' Clamping keeps the weight in 0..1 whatever the mode or an i outside i0..i1 produced, so
        ' each channel stays between the two colours' values.
        If w1 < 0 Then w1 = 0
        If w1 > 1 Then w1 = 1
        w2 = 1 - w1
        ' r1, g1, b1 are the red, green and blue of Col1, and r2, g2, b2 those of Col2. Assigning
        ' a Double to an Integer rounds.
        r = w1 * r1 + w2 * r2
        g = w1 * g1 + w2 * g2
        b = w1 * b1 + w2 * b2
        Return RGB(r, g, b)

    End Function

    ''' <summary>
    ''' Val skips leading spaces, so "255, 128, 0", as ToRGB writes it, gives RGB(255,128,0) =
    ''' &amp;H0080FF. Any split other than exactly three parts skips the Return, and the function
    ''' yields the Integer default 0.
    ''' </summary>
    Public Function ToColor(s As String) As Integer
        Dim X() As String
        X = Split(s, ",")
        If UBound(X) = 2 Then
            Return RGB(Val(X(0)), Val(X(1)), Val(X(2)))
        End If
    End Function

    ''' <summary>
    ''' Reads red from the low byte, as RGB packs it: &amp;H0080FF gives "255, 128, 0".
    ''' </summary>
    Public Function ToRGB(c As Integer) As String
        Return (c And &HFF) & ", " & (c And &HFF00&) \ &H100 & ", " & (c And &HFF0000) \ &H10000
    End Function

    ''' <summary>
    ''' Uses the R, G and B properties directly; alpha is not written.
    ''' </summary>
    Public Function ToRGB(c As Color) As String
        Return c.R & ", " & c.G & ", " & c.B
    End Function

    ''' <summary>
    ''' Only the low 24 bits are compared, so a byte above them does not change the match. Ten exact
    ''' values get a name; any other colour becomes "r,g,b" with no spaces, unlike ToRGB's output.
    ''' </summary>
    Public Function ColorTipText(c As Integer) As String
        Select Case c And &HFFFFFF
            Case 0
                Return "黒"
            Case &HFF
                Return "赤"
            Case &HFF00&
                Return "黄緑"
            Case &HFF0000
                Return "青"
            Case &HFFFF00
                Return "シアン"
            Case &HFFFF
                Return "黄"
            Case &HFF00FF
                Return "マゼンタ"
            Case &H808080
                Return "灰色"
            Case &HFFFFFF
                Return "白"
            Case &H80FF
                Return "オレンジ"
            Case Else
                Dim r As Integer = (c And &HFF)
                Dim g As Integer = (c And &HFF00&) \ &H100
                Dim b As Integer = (c And &HFF0000) \ &H10000
                Return r & "," & g & "," & b
        End Select
    End Function

    ''' <summary>
    ''' ColorTranslator.ToOle packs red into the low byte, the same layout the Integer overload
    ''' reads.
    ''' </summary>
    Public Function ColorTipText(c As Color) As String
        Return ColorTipText(ColorTranslator.ToOle(c))
    End Function

    '  描画関連
    Public Sub TransparentBlt(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer,
                              SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer)

        ' Copies the nWidth×nHeight block through TransparentBltAPI. Only when that returns zero
        ' does it run a BitBlt sequence with two monochrome masks instead.
        Dim mDC1 As Integer, mDC2 As Integer
        Dim mBMP1 As Integer, mBMP2 As Integer, mBmpOld1 As Integer, mBmpOld2 As Integer
        Dim oFC1 As Integer, oFC2 As Integer
        Dim oBC1 As Integer, oBC2 As Integer

        ' Any runtime error moves on to the next statement, so the restore and delete steps at the
        ' end still run.
        On Error Resume Next

        ' A nonzero result ends the call before any temporary object is created.
        If TransparentBltAPI(DstDC, DstX, DstY, nWidth, nHeight, SrcDC, SrcX, SrcY, nWidth, nHeight, TransparentColor) Then
            Exit Sub
        End If

        mDC1 = CreateCompatibleDC(DstDC)
        mDC2 = CreateCompatibleDC(DstDC)

        ' One plane at one bit per pixel makes monochrome masks. A colour-to-mono BitBlt sets 1
        ' where the source equals the source DC's background colour and 0 elsewhere.
        mBMP1 = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        mBMP2 = CreateBitmap(nWidth, nHeight, 1, 1, 0)

        mBmpOld1 = SelectObject(mDC1, mBMP1)
        mBmpOld2 = SelectObject(mDC2, mBMP2)

        ' Black text and key-colour background on SrcDC set both conversions. Colour to mono turns
        ' key pixels into 1. Mono to colour turns 0 bits into the text colour and 1 bits into the
        ' background colour.
        oFC1 = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oFC2 = SetTextColor(DstDC, ColorTranslator.ToOle(Color.Black))

        oBC1 = SetBkColor(SrcDC, TransparentColor)

        ' mDC1 becomes 1 on key pixels and mDC2, its inverse, 1 on drawn pixels.
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcCopy)
        BitBlt(mDC2, 0, 0, nWidth, nHeight, mDC1, 0, 0, RasterOpConstants.NotSrcCopy)
        ' With SrcDC's background white, mDC2 expands to white on drawn pixels and black on key
        ' pixels. ANDing it into SrcDC itself leaves the source bitmap with its key pixels black
        ' after this call.
        SetBkColor(SrcDC, ColorTranslator.ToOle(Color.White))
        BitBlt(SrcDC, SrcX, SrcY, nWidth, nHeight, mDC2, 0, 0, RasterOpConstants.SrcAnd)
        ' mDC1 expanded the same way and ANDed into DstDC makes the drawn area black and leaves
        ' key-pixel positions unchanged.
        oBC2 = SetBkColor(DstDC, ColorTranslator.ToOle(Color.White))
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, RasterOpConstants.SrcAnd)
        ' Combines the altered source with the prepared destination using raster operation
        ' &H660046.
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, SrcDC, SrcX, SrcY, &H660046)

        ' Restoring colours and reselecting the original bitmaps before DeleteObject returns both
        ' DCs to their earlier state; only deselected bitmaps are deleted.
        SetTextColor(SrcDC, oFC1)
        SetTextColor(DstDC, oFC2)
        SetBkColor(SrcDC, oBC1)
        SetBkColor(DstDC, oBC2)

        SelectObject(mDC1, mBmpOld1)
        DeleteObject(mBMP1)

        SelectObject(mDC2, mBmpOld2)
        DeleteObject(mBMP2)

        DeleteDC(mDC1)
        DeleteDC(mDC2)


    End Sub

    ''' <summary>
    ''' Alpha-blends the source over the destination only where source pixels differ from
    ''' TransparentColor. A clip region built from a monochrome mask limits AlphaBlendAPI, which
    ''' receives Alpha unchanged.
    ''' </summary>
    Public Sub TransparentAlpha_Region(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer,
                                SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer, Alpha As Integer)

        Dim mDC1 As Integer
        Dim mBMP As Integer, mBmpOld As Integer
        Dim oFC As Integer
        Dim oBC As Integer

        On Error Resume Next

        '透過したい部分の領域を求める
        mDC1 = CreateCompatibleDC(DstDC)
        mBMP = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        mBmpOld = SelectObject(mDC1, mBMP)
        oFC = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        ' The mask is 1 on key pixels and is deselected at once, because GetDIBits reads it below.
        oBC = SetBkColor(SrcDC, TransparentColor)
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcCopy)
        SelectObject(mDC1, mBmpOld)

        Dim BMI As tagBITMAPINFOHEADER
        ' A call with no lines and no buffer fills BMI from the bitmap, including biSizeImage used
        ' to size the row buffer.
        BMI.biSize = Len(BMI)
        GetDIBits(mDC1, mBMP, 0, 0, 0, BMI, DIB_RGB_COLORS)

        Dim BMAsk() As Byte
        ReDim BMAsk(7)
        Dim i As Integer
        ' A 1-bit DIB keeps the leftmost pixel in bit 7, so pixel i is bit BMAsk(i Mod 8) of byte
        ' i \ 8; pixel 10 is byte 1, mask &H20.
        For i = 0 To 7
            BMAsk(i) = 2 ^ (7 - i)
        Next i

        Dim sz As Integer = BMI.biSizeImage
        ' biSizeImage / nHeight is the padded byte count per row: width 20 needs 3 bytes, padded
        ' to 4. ReDim(nLine) gives nLine + 1 elements.
        Dim nLine As Integer = sz / nHeight
        Dim BMLine() As Byte
        ReDim BMLine(nLine)

        Dim BM0 As Integer
        Dim rgn0 As Integer, rgn As Integer

        ' x equal to BM0 (−1) means no run of drawn pixels is open.
        BM0 = -1 '透過色をはじめて発見したX座標
        rgn0 = CreateRectRgn(0, 0, 0, 0)

        Dim x As Integer, y As Integer
        For y = 0 To nHeight - 1
            ' DIB rows are stored bottom-up, so scan line nHeight − 1 − y is row y counted from
            ' the top, as the region uses it.
            GetDIBits(mDC1, mBMP, nHeight - 1 - y, 1, BMLine(0), BMI, DIB_RGB_COLORS)
            x = BM0
            ' A clear bit opens a run at its first drawn pixel. A set bit closes it as rectangle
            ' [x, i) one row tall, ORed into rgn0. A width-5 row with bits 1,0,0,1,0 adds x 1..3
            ' and 4..5.
            For i = 0 To nWidth - 1
                If BMLine(i \ 8) And BMAsk(i Mod 8) Then
                    If x <> BM0 Then
                        rgn = CreateRectRgn(x, y, i, y + 1)
                        CombineRgn(rgn0, rgn, rgn0, RGN_OR)
                        DeleteObject(rgn)
                        x = BM0
                    End If
                Else
                    If x = BM0 Then
                        x = i
                    End If
                End If
            Next i
            ' After the For loop, i equals nWidth, so a run reaching the right edge ends there.
            If x <> BM0 Then
                rgn = CreateRectRgn(x, y, i, y + 1)
                CombineRgn(rgn0, rgn, rgn0, RGN_OR)
                DeleteObject(rgn)
            End If
        Next y

        ' The region is built in mask coordinates and shifted to the destination. SelectClipRgn
        ' keeps its own copy, so rgn0 can be deleted once clipping is cleared.
        OffsetRgn(rgn0, DstX, DstY)
        SelectClipRgn(DstDC, rgn0) 'クリッピングする
        ' AlphaBlendAPI writes only inside the clip, so destination pixels under key-coloured
        ' source pixels keep their colour.
        AlphaBlendAPI(DstDC, DstX, DstY, nWidth, nHeight, SrcDC, SrcX, SrcY, nWidth, nHeight, Alpha)
        SelectClipRgn(DstDC, 0) 'クリッピング解除
        DeleteObject(rgn0)

        SetTextColor(SrcDC, oFC)
        SetBkColor(SrcDC, oBC)
        ' mBMP was deselected before GetDIBits, so it is deleted without another SelectObject.
        DeleteObject(mBMP)

        DeleteDC(mDC1)

    End Sub

    ''' <summary>
    ''' Copies the source block into a bitmap compatible with DstDC and passes every row out and
    ''' back through GetDIBits/SetDIBits. It then blends that copy onto the destination with
    ''' AlphaBlendAPI and the fixed value &amp;H1FF0000.
    ''' </summary>
    Public Sub TransparentAlpha_PerPixel(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer,
                SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer, Alpha As Integer)

        Dim mDC1 As Integer, mBMP1 As Integer, mBmpOld1 As Integer
        Dim oFC1 As Integer, oFC2 As Integer
        Dim oBC1 As Integer, oBC2 As Integer

        On Error Resume Next


        '元となるビットマップを生成し背景画像をコピー
        mDC1 = CreateCompatibleDC(DstDC)
        mBMP1 = CreateCompatibleBitmap(DstDC, nWidth, nHeight)
        mBmpOld1 = SelectObject(mDC1, mBMP1)

        oFC1 = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oFC2 = SetTextColor(DstDC, ColorTranslator.ToOle(Color.Black))
        SetTextColor(mDC1, ColorTranslator.ToOle(Color.Black))

        oBC1 = SetBkColor(SrcDC, ColorTranslator.ToOle(Color.White))
        oBC2 = SetBkColor(DstDC, ColorTranslator.ToOle(Color.White))
        SetBkColor(mDC1, ColorTranslator.ToOle(Color.White))

        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcCopy)
        SelectObject(mDC1, mBmpOld1)

        Dim BMI As tagBITMAPINFOHEADER
        BMI.biSize = Len(BMI)
        GetDIBits(mDC1, mBMP1, 0, 0, 0, BMI, DIB_RGB_COLORS)

        Dim c(nWidth) As Integer
        Dim x As Integer, y As Integer
        Dim keyColor As Integer
        ' TransparentColor has red in the low byte, but a DIB pixel read as an Integer has blue
        ' there, so keyColor swaps the low and high bytes: RGB(255,128,0) = &H0080FF becomes
        ' &HFF8000.
        keyColor = (TransparentColor And &HFF0000) \ &H10000 + (TransparentColor And &HFF00&) + (TransparentColor And &HFF) * &H10000
        For y = 0 To nHeight - 1
            GetDIBits(mDC1, mBMP1, nHeight - 1 - y, 1, c(0), BMI, DIB_RGB_COLORS)
            For x = 0 To nWidth - 1
                If c(x) <> keyColor Then
                    c(x) = c(x) Or 0
                End If
            Next x
            SetDIBits(mDC1, mBMP1, nHeight - 1 - y, 1, c(0), BMI, DIB_RGB_COLORS)
        Next y

        'BMPを背景上にアルファブレンディング
        SelectObject(mDC1, mBMP1)
        AlphaBlendAPI(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, nWidth, nHeight, &H1FF0000)


        SetTextColor(SrcDC, oFC1)
        SetTextColor(DstDC, oFC2)
        SetBkColor(SrcDC, oBC1)
        SetBkColor(DstDC, oBC2)

        SelectObject(mDC1, mBmpOld1)
        DeleteObject(mBMP1)

        DeleteDC(mDC1)

    End Sub

    ''' <summary>
    ''' Blends in software: copies the source into mBMP1 and the destination block into mBMP2, mixes
    ''' each non-key pixel with weights from Alpha, and copies key pixels from the destination. The
    ''' finished block is then BitBlt-ed back.
    ''' </summary>
    Public Sub TransparentAlpha_Calc(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer, SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer, Alpha As Integer)

        Dim mDC1 As Integer, mDC2 As Integer
        Dim mBMP1 As Integer, mBMP2 As Integer, mBmpOld1 As Integer, mBmpOld2 As Integer
        Dim oFC1 As Integer, oFC2 As Integer
        Dim oBC1 As Integer, oBC2 As Integer

        On Error Resume Next

        '元となるビットマップを生成し背景画像をコピー
        mDC1 = CreateCompatibleDC(DstDC)
        mBMP1 = CreateCompatibleBitmap(DstDC, nWidth, nHeight)
        mBmpOld1 = SelectObject(mDC1, mBMP1)
        mDC2 = CreateCompatibleDC(DstDC)
        mBMP2 = CreateCompatibleBitmap(DstDC, nWidth, nHeight)
        mBmpOld2 = SelectObject(mDC2, mBMP2)

        oFC1 = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oFC2 = SetTextColor(DstDC, ColorTranslator.ToOle(Color.Black))
        SetTextColor(mDC1, ColorTranslator.ToOle(Color.Black))
        SetTextColor(mDC2, ColorTranslator.ToOle(Color.Black))

        oBC1 = SetBkColor(SrcDC, ColorTranslator.ToOle(Color.White))
        oBC2 = SetBkColor(DstDC, ColorTranslator.ToOle(Color.White))
        SetBkColor(mDC1, ColorTranslator.ToOle(Color.White))
        SetBkColor(mDC2, ColorTranslator.ToOle(Color.White))

        ' Both copies are taken first and deselected, as GetDIBits and SetDIBits work on
        ' unselected bitmaps.
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcCopy)
        BitBlt(mDC2, 0, 0, nWidth, nHeight, DstDC, DstX, DstY, RasterOpConstants.SrcCopy)
        SelectObject(mDC1, mBmpOld1)
        SelectObject(mDC2, mBmpOld2)

        Dim BMI As tagBITMAPINFOHEADER
        BMI.biSize = Len(BMI)
        ' One BMI filled from mBMP1 also serves mBMP2, as both are compatible with DstDC and the
        ' same size.
        GetDIBits(mDC1, mBMP1, 0, 0, 0, BMI, DIB_RGB_COLORS)

        Dim c1(nWidth) As Integer, c2(nWidth) As Integer
        Dim x As Integer, y As Integer
        Dim keyColor As Integer, ir As Integer, ig As Integer, ib As Integer
        Dim i1 As Integer, i2 As Integer
        ' Same byte swap as the per-pixel routine, so keyColor matches DIB pixel order.
        keyColor = (TransparentColor And &HFF0000) \ &H10000 + (TransparentColor And &HFF00&) + (TransparentColor And &HFF) * &H10000
        ' i1 is Alpha shifted down 16 bits and i2 its complement to 255: Alpha = &H800000 gives
        ' 128 and 127.
        i1 = Alpha \ &H10000
        i2 = 255 - i1
        ' Rows are read and written back with the same index y, so their stored order makes no
        ' difference here.
        For y = 0 To nHeight - 1
            GetDIBits(mDC1, mBMP1, y, 1, c1(0), BMI, DIB_RGB_COLORS)
            GetDIBits(mDC2, mBMP2, y, 1, c2(0), BMI, DIB_RGB_COLORS)
            For x = 0 To nWidth - 1
                If c1(x) = keyColor Then
                    ' 透過色なら、変えない
                    c1(x) = c2(x)
                Else
                    '透過色じゃなかったら
                    '透過色じゃない色の、赤:b、緑:g,青:rを分ける
                    ir = (CShort(c1(x) And &HFF) * i1 + CShort(c2(x) And &HFF) * i2) \ 255
                    ' Green is left shifted by 8 bits, and dividing by &HFF00 removes the shift
                    ' and the 255 scale together. Green 200 over 100 with i1 = 128: (51200·128 +
                    ' 25600·127) \ 65280 = 150.
                    ig = ((c1(x) And &HFF00&) * i1 + (c2(x) And &HFF00&) * i2) \ &HFF00&
                    ib = (((c1(x) And &HFF0000) \ &H10000) * i1 + ((c2(x) And &HFF0000) \ &H10000) * i2) \ 255
                    ' Channels go back into the byte positions they came from, so the names ir and
                    ' ib need not match the colours they hold.
                    c1(x) = ir + 256 * ig + 65536 * ib
                End If
            Next x
            SetDIBits(mDC1, mBMP1, y, 1, c1(0), BMI, DIB_RGB_COLORS)
        Next y

        SelectObject(mDC1, mBMP1)
        ' The whole block is replaced; key pixels already hold the destination's earlier values.
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, RasterOpConstants.SrcCopy)

        SetTextColor(SrcDC, oFC1)
        SetTextColor(DstDC, oFC2)
        SetBkColor(SrcDC, oBC1)
        SetBkColor(DstDC, oBC2)

        SelectObject(mDC1, mBmpOld1)
        DeleteObject(mBMP1)
        DeleteDC(mDC1)

        DeleteObject(mBMP2)
        DeleteDC(mDC2)

    End Sub

    ''' <summary>
    ''' Builds the same clip region of non-key pixels as TransparentAlpha_Region, then blends a
    ''' black bitmap through it with Alpha five times, each shifted one more pixel down and right.
    ''' </summary>
    Public Sub CastShadow(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer, SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer, Alpha As Integer)

        Dim mDC1 As Integer, mBMP1 As Integer, mBmpOld1 As Integer
        Dim mDC2 As Integer, mBMP2 As Integer, mBmpOld2 As Integer
        Dim oFC As Integer
        Dim oBC As Integer

        Dim r(3) As Integer

        On Error Resume Next

        '透過したい部分の領域を求める
        mDC1 = CreateCompatibleDC(DstDC)
        mBMP1 = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        mBmpOld1 = SelectObject(mDC1, mBMP1)

        '塗りつぶし用のビットマップを作る
        mDC2 = CreateCompatibleDC(DstDC)
        ' A full-colour bitmap of the block's size, filled black; r(0) and r(1) stay 0, so the
        ' fill covers it all.
        mBMP2 = CreateCompatibleBitmap(DstDC, nWidth, nHeight)
        mBmpOld2 = SelectObject(mDC2, mBMP2)
        r(2) = nWidth : r(3) = nHeight
        ' BLACK_BRUSH makes the shadow black. r holds left, top, right, bottom.
        FillRect(mDC2, r(0), GetStockObject(BLACK_BRUSH))

        '透過したい色を黒に変換しておく
        oFC = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oBC = SetBkColor(SrcDC, TransparentColor)
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcCopy)
        SelectObject(mDC1, mBmpOld1)

        Dim BMI As tagBITMAPINFOHEADER
        BMI.biSize = Len(BMI)
        GetDIBits(mDC1, mBMP1, 0, 0, 0, BMI, DIB_RGB_COLORS)

        Dim BMAsk() As Byte
        ReDim BMAsk(7)
        Dim i As Integer
        For i = 0 To 7
            BMAsk(i) = 2 ^ (7 - i)
        Next i

        Dim sz As Integer = BMI.biSizeImage
        Dim nLine As Integer = sz / nHeight
        Dim BMLine() As Byte
        ReDim BMLine(nLine)

        Dim BM0 As Integer
        Dim rgn0 As Integer, rgn As Integer

        BM0 = -1 '透過色をはじめて発見したX座標
        rgn0 = CreateRectRgn(0, 0, 0, 0)

        Dim x As Integer, y As Integer
        For y = 0 To nHeight - 1
            GetDIBits(mDC1, mBMP1, nHeight - 1 - y, 1, BMLine(0), BMI, DIB_RGB_COLORS)
            x = BM0
            For i = 0 To nWidth - 1
                If BMLine(i \ 8) And BMAsk(i Mod 8) Then
                    If x <> BM0 Then
                        rgn = CreateRectRgn(x, y, i, y + 1)
                        CombineRgn(rgn0, rgn, rgn0, RGN_OR)
                        DeleteObject(rgn)
                        x = BM0
                    End If
                Else
                    If x = BM0 Then
                        x = i
                    End If
                End If
            Next i
            If x <> BM0 Then
                rgn = CreateRectRgn(x, y, i, y + 1)
                CombineRgn(rgn0, rgn, rgn0, RGN_OR)
                DeleteObject(rgn)
            End If
        Next y

        OffsetRgn(rgn0, DstX, DstY)
        SelectClipRgn(DstDC, rgn0) 'クリッピングする

        ' OffsetClipRgn moves the clip by 1,1 each pass, so on pass i it is offset by i, matching
        ' the draw at DstX + i, DstY + i. A pixel covered by several offsets is blended once per
        ' pass, five times at most.
        For i = 1 To 5
            OffsetClipRgn(DstDC, 1, 1)
            AlphaBlendAPI(DstDC, DstX + i, DstY + i, nWidth, nHeight, mDC2, 0, 0, nWidth, nHeight, Alpha)
        Next i

        SelectClipRgn(DstDC, 0) 'クリッピング解除
        DeleteObject(rgn0)


        SetTextColor(SrcDC, oFC)
        SetBkColor(SrcDC, oBC)
        ' mBMP1 was deselected before GetDIBits, so no SelectObject precedes its delete.
        DeleteObject(mBMP1)

        DeleteDC(mDC1)

        SelectObject(mDC2, mBmpOld2)
        DeleteObject(mBMP2)
        DeleteDC(mDC2)

    End Sub

    ''' <summary>
    ''' Same result as TransparentAlpha_Region, but the mask stays selected and is read with
    ''' GetPixel. A mask bit of 0 reads as black (0) and marks a non-key pixel.
    ''' </summary>
    Public Sub TransparentAlpha_GetPixel(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer, SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer, Alpha As Integer)

        Dim mDC1 As Integer
        Dim mBMP1 As Integer, mBmpOld1 As Integer
        Dim oFC As Integer
        Dim oBC As Integer

        Dim tmpRgn As Integer, RGN As Integer = 0
        Dim x1 As Integer

        On Error Resume Next

        '透過したい部分の領域を求める
        mDC1 = CreateCompatibleDC(DstDC)
        mBMP1 = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        mBmpOld1 = SelectObject(mDC1, mBMP1)
        oFC = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oBC = SetBkColor(SrcDC, TransparentColor)
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcCopy)
        Dim x As Integer, y As Integer
        For y = 0 To nHeight - 1
            x1 = -1
            For x = 0 To nWidth - 1
                If GetPixel(mDC1, x, y) = 0 Then
                    If x1 = -1 Then x1 = x
                Else
                    If x1 <> -1 Then
                        ' RGN stays 0 until the first run is found. If every pixel is key-coloured
                        ' an empty region is used after the scan, so nothing is drawn.
                        If RGN = 0 Then
                            RGN = CreateRectRgn(x1, y, x, y + 1)
                        Else
                            tmpRgn = CreateRectRgn(x1, y, x, y + 1)
                            CombineRgn(RGN, tmpRgn, RGN, RGN_OR)
                            DeleteObject(tmpRgn)
                        End If
                        x1 = -1
                    End If
                End If
            Next x
            ' After the inner loop, x equals nWidth, so a run reaching the right edge ends there.
            If x1 <> -1 Then
                If RGN = 0 Then
                    RGN = CreateRectRgn(x1, y, x, y + 1)
                Else
                    tmpRgn = CreateRectRgn(x1, y, x, y + 1)
                    CombineRgn(RGN, tmpRgn, RGN, RGN_OR)
                    DeleteObject(tmpRgn)
                End If
            End If
        Next y


        If RGN = 0 Then RGN = CreateRectRgn(0, 0, 0, 0)
        OffsetRgn(RGN, DstX, DstY)
        SelectClipRgn(DstDC, RGN) 'クリッピングする
        AlphaBlendAPI(DstDC, DstX, DstY, nWidth, nHeight, SrcDC, SrcX, SrcY, nWidth, nHeight, Alpha)
        SelectClipRgn(DstDC, 0) 'クリッピング解除
        DeleteObject(RGN)

        SetTextColor(SrcDC, oFC)
        SetBkColor(SrcDC, oBC)

        SelectObject(mDC1, mBmpOld1)
        DeleteObject(mBMP1)

        DeleteDC(mDC1)

    End Sub

    ''' <summary>
    ''' Blends with GDI+ onto a copy of the destination block and puts unblended key pixels back in.
    ''' TransparentBlt then draws the result with TransparentColor, so those pixels leave the
    ''' destination unchanged.
    ''' </summary>
    Public Sub TransparentAlpha(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer, SrcDC As Integer, SrcX As Integer, SrcY As Integer, TransparentColor As Integer, Alpha As Integer)

        On Error Resume Next

        Dim mDC As Integer
        Dim mBMP As Integer, mBmpOld As Integer

        '元となるビットマップを生成し背景画像をコピー
        mDC = CreateCompatibleDC(DstDC)
        mBMP = CreateCompatibleBitmap(DstDC, nWidth, nHeight)
        mBmpOld = SelectObject(mDC, mBMP)
        ' The destination block is copied first so DrawImage blends the source onto it.
        BitBlt(mDC, 0, 0, nWidth, nHeight, DstDC, DstX, DstY, RasterOpConstants.SrcCopy)

        Dim mSrcBMP As Integer, mSrcBmpOld As Integer
        Dim mSrcImage As System.Drawing.Bitmap


        ' Selecting a 1×1 bitmap into SrcDC returns the bitmap it held, which CopyImage duplicates
        ' for Image.FromHbitmap. Selecting it back returns the 1×1 bitmap, which is deleted at
        ' once.
        mSrcBMP = CreateCompatibleBitmap(SrcDC, 1, 1)
        mSrcBmpOld = SelectObject(SrcDC, mSrcBMP)
        Dim mCopyBMP As Integer = CopyImage(mSrcBmpOld, IMAGE_BITMAP, 0, 0, LR_COPYFROMSOURCE)
        mSrcImage = Image.FromHbitmap(mCopyBMP)
        DeleteObject(mCopyBMP)
        DeleteObject(SelectObject(SrcDC, mSrcBmpOld))

        Dim ia As New System.Drawing.Imaging.ImageAttributes
        ' The first three rows keep red, green and blue, and the zero fourth row drops source
        ' alpha. The fifth row sets every pixel's alpha to (Alpha \ &H10000) / 255; Alpha =
        ' &H800000 gives about 0.50.
        Dim cm As New System.Drawing.Imaging.ColorMatrix(New Single()() {
                                     New Single() {1, 0, 0, 0, 0},
                                     New Single() {0, 1, 0, 0, 0},
                                     New Single() {0, 0, 1, 0, 0},
                                     New Single(4) {},
                                     New Single() {0, 0, 0, (Alpha \ &H10000) / 255, 1}
        })
        ia.SetColorMatrix(cm)

        Dim g As Graphics = Graphics.FromHdc(mDC)
        g.DrawImage(mSrcImage,
            New System.Drawing.Rectangle(0, 0, nWidth, nHeight),
            0, 0, nWidth, nHeight, GraphicsUnit.Pixel, ia)
        g.Dispose()
        g = Nothing
        SelectObject(mDC, mBmpOld)

        Dim bmp As Bitmap = Image.FromHbitmap(mBMP)

        Dim bitmapData1 As System.Drawing.Imaging.BitmapData =
            mSrcImage.LockBits(
                New System.Drawing.Rectangle(0, 0, nWidth, nHeight),
                System.Drawing.Imaging.ImageLockMode.ReadOnly,
                System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim bitmapData2 As System.Drawing.Imaging.BitmapData =
            bmp.LockBits(
                New System.Drawing.Rectangle(0, 0, nWidth, nHeight),
                System.Drawing.Imaging.ImageLockMode.ReadWrite,
                System.Drawing.Imaging.PixelFormat.Format32bppArgb)

        ' At 32 bpp Stride is width·4, so this is width·height; both locks share size and format,
        ' so one count covers both arrays.
        Dim nPixels As Integer = bitmapData1.Stride * bitmapData1.Height \ 4
        Dim dat1(nPixels - 1) As Integer
        Dim dat2(nPixels - 1) As Integer
        Marshal.Copy(bitmapData1.Scan0, dat1, 0, nPixels)
        Marshal.Copy(bitmapData2.Scan0, dat2, 0, nPixels)

        Dim i As Integer
        For i = 0 To nPixels - 1
            ' dat1 holds pixels as &HAARRGGBB. Where the low 24 bits equal TransparentColor in
            ' that byte order, the unblended source pixel replaces the blended one.
            If (dat1(i) And &HFFFFFF) = (TransparentColor And &HFF) * &H10000 + (TransparentColor And &HFF00&) + (TransparentColor And &HFF0000) \ &H10000 Then
                dat2(i) = dat1(i)
            End If
        Next i
        Marshal.Copy(dat2, 0, bitmapData2.Scan0, nPixels)

        mSrcImage.UnlockBits(bitmapData1)
        bmp.UnlockBits(bitmapData2)

        Dim mTmpBMP As Integer

        ' The patched bitmap is selected into mDC so TransparentBlt can read it. Any change
        ' TransparentBlt makes to its source lands in this temporary DC.
        mTmpBMP = bmp.GetHbitmap.ToInt32
        SelectObject(mDC, mTmpBMP)
        TransparentBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC, 0, 0, TransparentColor)
        SelectObject(mDC, mBmpOld)

        DeleteObject(mTmpBMP)
        DeleteObject(mBMP)
        DeleteDC(mDC)
        bmp.Dispose()
        mSrcImage.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the destination block with ButtonColor, then builds a mask from six source colours. It
    ''' ORs that mask in white at a 1-pixel offset and at the origin, then applies raster operation
    ''' &amp;H220326 with a grey background.
    ''' </summary>
    Public Sub DisableBlt(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer, SrcDC As Integer, SrcX As Integer, SrcY As Integer, ButtonColor As Integer)

        Dim mDC1 As Integer, mBMP1 As Integer, mBmpOld1 As Integer
        Dim hBrush As Integer
        Dim r(3) As Integer
        Dim oFC1 As Integer, oFC2 As Integer
        Dim oBC1 As Integer, oBC2 As Integer

        'マスクビットマップを作成
        mDC1 = CreateCompatibleDC(SrcDC)
        mBMP1 = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        mBmpOld1 = SelectObject(mDC1, mBMP1)

        'ボタンの色で塗りつぶす
        hBrush = CreateSolidBrush(ButtonColor)
        ' r is passed as left, top, right, bottom in destination coordinates.
        r(0) = DstX : r(1) = DstY : r(2) = DstX + nWidth : r(3) = DstY + nHeight
        FillRect(DstDC, r(0), hBrush)
        DeleteObject(hBrush)

        '内側（0,0,0）と外側(0,0,1)を作る
        oFC1 = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oFC2 = SetTextColor(DstDC, ColorTranslator.ToOle(Color.Black))
        oBC1 = SetBkColor(SrcDC, RGB(0, 0, 0))
        ' SrcPaint is an OR. Each pass adds a 1 wherever the source equals the current
        ' background colour, so the mask ends as 1 on pixels in any of the six colours.
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&HFF, 0, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&H80, 0, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&HFF, &HFF, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&H80, &H80, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(0, 0, &H80))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        ' With DstDC's background white and text black, mask 1 bits become white and 0 bits black,
        ' so SrcPaint whitens mask pixels and leaves the rest.
        oBC2 = SetBkColor(DstDC, RGB(&HFF, &HFF, &HFF))

        'マスク部分の背景を白くする
        BitBlt(DstDC, DstX + 1, DstY + 1, nWidth - 1, nHeight - 1, mDC1, 0, 0, RasterOpConstants.SrcPaint)

        'マスクして描画
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, RasterOpConstants.SrcPaint)
        '同じ色で描画して暗くする
        SetBkColor(DstDC, &H808080)
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, &H220326)

        SetTextColor(SrcDC, oFC1)
        SetTextColor(DstDC, oFC2)
        SetBkColor(SrcDC, oBC1)
        SetBkColor(DstDC, oBC2)

        SelectObject(mDC1, mBmpOld1)
        DeleteObject(mBMP1)
        DeleteDC(mDC1)

    End Sub

    ''' <summary>
    ''' Same mask and drawing steps as DisableBlt without the ButtonColor fill, so the existing
    ''' destination shows under the result.
    ''' </summary>
    Public Sub DisableBltT(DstDC As Integer, DstX As Integer, DstY As Integer, nWidth As Integer, nHeight As Integer, SrcDC As Integer, SrcX As Integer, SrcY As Integer)

        Dim mDC1 As Integer, mBMP1 As Integer, mBmpOld1 As Integer
        Dim oFC1 As Integer, oFC2 As Integer
        Dim oBC1 As Integer, oBC2 As Integer

        'マスクビットマップを作成
        mDC1 = CreateCompatibleDC(SrcDC)
        mBMP1 = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        mBmpOld1 = SelectObject(mDC1, mBMP1)

        '内側（0,0,0）と外側(0,0,1)を作る
        oFC1 = SetTextColor(SrcDC, ColorTranslator.ToOle(Color.Black))
        oFC2 = SetTextColor(DstDC, ColorTranslator.ToOle(Color.Black))
        oBC1 = SetBkColor(SrcDC, RGB(0, 0, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&HFF, 0, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&H80, 0, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&HFF, &HFF, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(&H80, &H80, 0))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, RGB(0, 0, &H80))
        BitBlt(mDC1, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        oBC2 = SetBkColor(DstDC, RGB(&HFF, &HFF, &HFF))

        'マスク部分の背景を白くする
        BitBlt(DstDC, DstX + 1, DstY + 1, nWidth - 1, nHeight - 1, mDC1, 0, 0, RasterOpConstants.SrcPaint)

        'マスクして描画
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, RasterOpConstants.SrcPaint)
        '同じ色で描画して暗くする
        SetBkColor(DstDC, &H808080)
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, mDC1, 0, 0, &H220326)

        SetTextColor(SrcDC, oFC1)
        SetTextColor(DstDC, oFC2)
        SetBkColor(SrcDC, oBC1)
        SetBkColor(DstDC, oBC2)

        SelectObject(mDC1, mBmpOld1)
        DeleteObject(mBMP1)
        DeleteDC(mDC1)

    End Sub

End Module
