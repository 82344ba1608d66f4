' Draws a marked-up string so that each visible character sits on a polyline and is turned to
' follow the local segment direction. The string first loses an optional prefix of placement flags
' and has its tag markup rewritten. It is then walked one character at a time, and a second MfMake
' instance measures growing prefixes to record each output character's offset, advance, ascender
' and font attributes in parallel arrays. The cumulative polyline length is computed, the
' characters are spread along it by the alignment flags, and each one is drawn either through GDI
' with a per-character escapement or through GDI+ transforms. FontEscapement is saved on entry and
' restored at exit.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Math

Partial Friend Class MfMake

    ''' <summary>
    ''' pts(0, n) holds x and pts(1, n) holds y, and only points istart through istart + nPoints - 1
    ''' are read. sc scales both the text metrics and the curve coordinates. When bFlagClosed is
    ''' set, the method draws nothing unless the flag prefix contains "Z".
    ''' </summary>
    Private Sub DrawCurvedString(ByVal phdc As Integer, ByVal s0 As String, ByRef pts(,) As Single, ByVal istart As Integer, ByVal nPoints As Integer, ByVal sc As Single, Optional ByVal bFlagClosed As Boolean = False)

        Dim cr, cs, i, j, k, r, id As Integer
        Dim sq, ss, sm, sn, sy As Single
        Dim st As String

        Dim lc, ln As Integer
        Dim s1 As String

        Dim sf, sg, sh, si, x, y As Single
        Dim iHorizontalAlign As Integer
        Dim maxN, cgap As Single
        Dim ic As Integer
        Dim sl, fontSet, ca, c, cb As Integer

        Dim smax As Integer
        Dim str As String = ""

        ' Any runtime error continues at the next statement, so a failed measurement or draw call
        ' does not stop the rest of the characters, and the cleanup and escapement restore at the
        ' end still run.
        On Error Resume Next

        If String.IsNullOrEmpty(s0) Then Exit Sub

        ' In VB the literal "\\" is two backslash characters, and j is the 1-based position of the
        ' first one. For example, "MW\\Text" gives j = 3, s1 = "MW" and s0 = "Text". With no
        ' separator the flags default to "BC".
        j = s0.IndexOf("\\", StringComparison.Ordinal) + 1
        If j = 0 Then
            s1 = "BC"
        Else
            s1 = s0.Substring(0, j - 1)
            s0 = s0.Substring(j + 1)
        End If
        If bFlagClosed Then
            ' The default "BC" has no "Z", so a closed curve whose string lacks an explicit flag
            ' prefix is not drawn.
            If String.IsNullOrEmpty(s1) Then Exit Sub
            If s1.IndexOf("Z") < 0 Then Exit Sub
        End If

        ' Convert some primitive TEX-like commands:
        ConvertGreekTag(s0, "alpha", "a", False, False)
        ConvertGreekTag(s0, "beta", "b", False, False)
        ConvertGreekTag(s0, "chi", "c", False, False)
        ConvertGreekTag(s0, "delta", "d", False, False)
        ConvertGreekTag(s0, "epsilon", "e", False, False)
        ConvertGreekTag(s0, "phi", "f", False, False)
        ConvertGreekTag(s0, "gamma", "g", False, False)
        ConvertGreekTag(s0, "eta", "h", False, False)
        ConvertGreekTag(s0, "iota", "i", False, False)
        ConvertGreekTag(s0, "kappa", "k", False, False)
        ConvertGreekTag(s0, "lambda", "l", False, False)
        ConvertGreekTag(s0, "mu", "m", False, False)
        ConvertGreekTag(s0, "micro", "m", True, False)
        ConvertGreekTag(s0, "nu", "n", False, False)
        ConvertGreekTag(s0, "omicron", "o", False, False)
        ConvertGreekTag(s0, "pi", "p", False, False)
        ConvertGreekTag(s0, "theta", "q", False, False)
        ConvertGreekTag(s0, "rho", "r", False, False)
        ConvertGreekTag(s0, "sigma", "s", False, False)
        ConvertGreekTag(s0, "tau", "t", False, False)
        ConvertGreekTag(s0, "upsilon", "u", False, False)
        ConvertGreekTag(s0, "pi#", "v", True, False)
        ConvertGreekTag(s0, "sigma#", "V", False, False)
        ConvertGreekTag(s0, "omega", "w", False, False)
        ConvertGreekTag(s0, "xi", "x", False, False)
        ConvertGreekTag(s0, "psi", "y", False, False)
        ConvertGreekTag(s0, "zeta", "z", False, False)
        ConvertGreekTag(s0, "ohm", "Z", False, False)
        ConvertGreekTag(s0, "phi#", "j", True, False) ' using Symbol font for rendering
        ConvertGreekTag(s0, "theta#", "J", True, False) ' using Symbol font for rendering
        ConvertGreekTag(s0, "le", "£", True, False) ' <=
        ConvertGreekTag(s0, "ge", "³", True, False) ' >=
        ConvertGreekTag(s0, "+/-", "±", True, False)
        ConvertGreekTag(s0, "plusmn", "±", True, False)
        ConvertGreekTag(s0, "x", "´", True, False) ' x
        ConvertGreekTag(s0, "dot", "×", True, False)
        ConvertGreekTag(s0, ".", "×", True, False)
        ConvertGreekTag(s0, "-", "-", True, False) ' -
        ConvertGreekTag(s0, "minus", "-", True, False)

        ' Convert unicode greek text:
        ConvertUnicodeGreekTag(s0, "alpha", 913, False)
        ConvertUnicodeGreekTag(s0, "beta", 914, False)
        ConvertUnicodeGreekTag(s0, "gamma", 915, False)
        ConvertUnicodeGreekTag(s0, "delta", 916, False)
        ConvertUnicodeGreekTag(s0, "epsilon", 917, False)
        ConvertUnicodeGreekTag(s0, "zeta", 918, False)
        ConvertUnicodeGreekTag(s0, "eta", 919, False)
        ConvertUnicodeGreekTag(s0, "theta", 920, False)
        ConvertUnicodeGreekTag(s0, "iota", 921, False)
        ConvertUnicodeGreekTag(s0, "kappa", 922, False)
        ConvertUnicodeGreekTag(s0, "lambda", 923, False)
        ConvertUnicodeGreekTag(s0, "mu", 924, False)
        ConvertUnicodeGreekTag(s0, "nu", 925, False)
        ConvertUnicodeGreekTag(s0, "xi", 926, False)
        ConvertUnicodeGreekTag(s0, "omicron", 927, False)
        ConvertUnicodeGreekTag(s0, "pi", 928, False)
        ConvertUnicodeGreekTag(s0, "rho", 929, False)
        ConvertUnicodeGreekTag(s0, "sigma", 931, False)
        ConvertUnicodeGreekTag(s0, "tau", 932, False)
        ConvertUnicodeGreekTag(s0, "upsilon", 933, False)
        ConvertUnicodeGreekTag(s0, "chi", 935, False)
        ConvertUnicodeGreekTag(s0, "psi", 936, False)
        ConvertUnicodeGreekTag(s0, "omega", 937, False)
        ConvertUnicodeGreekTag(s0, "micro", 956, True)
        ConvertUnicodeGreekTag(s0, "theta#", 977, True)
        ConvertUnicodeGreekTag(s0, "pi#", 982, True)
        ConvertUnicodeGreekTag(s0, "rho#", 1009, True)
        ConvertUnicodeGreekTag(s0, "sigma#", 962, True)
        ConvertUnicodeGreekTag(s0, "phi#", 966, True)

        ConvertUnicodeGreekTag(s0, "round", 8706, True)
        ConvertUnicodeGreekTag(s0, "hyphen", 8208, True)
        ConvertUnicodeGreekTag(s0, "figdash", 8210, True)
        ConvertUnicodeGreekTag(s0, "ndash", 8211, True)
        ConvertUnicodeGreekTag(s0, "mdash", 8212, True)
        ConvertUnicodeGreekTag(s0, "minus", 8722, True)

        ' DecodeDefTag runs after all the tag conversions, so the loop below measures prefixes of
        ' the rewritten markup and not of the caller's original text.
        DecodeDefTag(s0)

        lc = s0.Length
        ' These arrays hold one entry per output character, indexed like str. Each input character
        ' adds at most one output character, so lc + 1 slots are always enough.
        Dim LineScale(lc) As Single
        Dim LineFonts(lc) As String
        Dim LineCharSet(lc) As Integer
        Dim LineBold(lc), LineItalic(lc), LineUnderline(lc), LineStrikethru(lc) As Boolean
        Dim LineWidth(lc) As Single
        Dim LineColor(lc) As Integer
        Dim LineAscenders(lc) As Single
        Dim LineBkColor(lc) As Integer
        Dim LineOffsetX(lc) As Single
        Dim LineDeltaX(lc) As Single
        Dim LineLengths(lc) As Integer
        Dim LineMagnitudes(lc) As Single

        Dim afc As Boolean
        Dim achar As Char
        Dim s2 As String
        ' Reference measures ever longer prefixes of s0. tMf measures a lone "A" once, so that its
        ' tLastFactor (aScale) can serve as the unit size when character gaps are weighted.
        Dim Reference As New MfMake
        Dim tMf As New MfMake
        Dim aScale As Single

        j = 0
        ln = 0

        CopyFontStyle(tMf, Me) 'copy relevant details to dummy attributes
        With tMf
            .Caption = "A"
            .TextSize(cr, cs)
            aScale = .tLastFactor
        End With
        CopyFontStyle(Reference, Me) 'copy relevant details to dummy attributes

        ' j is the angle-bracket nesting depth. Characters at depth 0 go straight to str.
        ' Characters inside brackets gather in s2 and are read only when the depth returns to 0,
        ' so nested brackets become part of a single tag.
        For i = 1 To lc

            afc = False
            achar = CChar(s0.Substring(i - 1, 1))

            If achar = "<" Then
                j = j + 1
            ElseIf achar = ">" Then
                j = j - 1
                If j = 0 Then
                    ' A tag starting with "0u" or "0x" is read as a hexadecimal code point, so
                    ' "<0x41>" appends "A".
                    If s2.StartsWith("0u", StringComparison.OrdinalIgnoreCase) Then  ' parse a Unicode character:
                        str = str & ChrW(CInt(Val("&H" & s2.Substring(2))))
                    ElseIf s2.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                        str = str & ChrW(CInt(Val("&H" & s2.Substring(2))))
                    Else
                        ' A tag that matches none of these cases appends nothing but still sets
                        ' afc. The prefix is then measured, but no entry is recorded because str
                        ' did not grow.
                        Select Case s2.ToUpper
                            Case "LT", "LFT" : str = str & "<"
                            Case "GT", "RGT", "RT" : str = str & ">"
                            Case "LB" : str = str & "["
                            Case "RB" : str = str & "]"
                            Case "ROUND" : str = str & "∂"
                            Case "DAGGER", "U.DAGGER"
                                ' The tag text is checked in its original case. A lowercase tag
                                ' gives a single dagger, and any other casing gives a double
                                ' dagger.
                                If IsLowerCase(s2) Then
                                    str = str & "†"
                                Else
                                    str = str & "‡"
                                End If
                            Case "DBLDAGGER", "U.DBLDAGGER" : str = str & "‡"
                            Case "U.PHI"
                                If IsLowerCase(s2) Then
                                    str = str & "ϕ"
                                Else
                                    str = str & "Φ"
                                End If
                        End Select
                    End If
                    afc = True
                    s2 = ""
                End If
            ElseIf j = 0 Then
                str = str & achar
                afc = True
            Else
                s2 = s2 & achar
            End If

            If afc Then
                ' sf and sg keep the reference offsets from before this prefix is measured, which
                ' is where the new character begins.
                sf = Reference.tLastOffsetX
                sg = Reference.tLastOffsetY
                Reference.Caption = s0.Substring(0, i)
                ' Measuring the whole raw prefix lets the reference carry along any formatting
                ' that tags earlier in the string set up. The largest width seen becomes the
                ' overall text width used for alignment.
                Reference.TextSize(cr, cs)  ' get reference metric at current position
                If cr > smax Then smax = cr
            End If

            ' str grows by at most one character per pass, so entry ln always describes
            ' str.Chars(ln), and the final ln equals str.Length.
            If str.Length > sl Then
                sl = str.Length
                LineLengths(ln) = sl
                With Reference
                    LineOffsetX(ln) = sf * sc
                    ' The advance is the reference offset after this character minus the offset
                    ' before it, scaled by sc like the start offset.
                    LineDeltaX(ln) = (.tLastOffsetX - sf) * sc
                    sf = .tLastOffsetX
                    LineScale(ln) = .tLastFactor
                    LineFonts(ln) = .tLastFontName
                    LineCharSet(ln) = .tLastCharSet
                    LineBold(ln) = .tLastBold
                    LineItalic(ln) = .tLastItalic
                    LineUnderline(ln) = .tLastUnder
                    LineStrikethru(ln) = .tLastStrike
                    LineWidth(ln) = .tLastWidth
                    LineColor(ln) = .tLastColor
                    LineAscenders(ln) = sg
                    sg = .tLastOffsetY
                    LineBkColor(ln) = .tLastBkColor
                End With
                ln = ln + 1
            End If

        Next

        ' line length calc:
        maxN = smax * sc  ' max metric of string

        r = ln

        ' CurveLengths(i) is the scaled distance along the polyline from its first point to point
        ' i. With sc = 1, the points (0,0), (3,4) and (3,10) give 0, 5 and 11.
        Dim CurveLengths(nPoints) As Single
        'get length along curve:
        j = istart
        CurveLengths(0) = 0
        For i = 1 To nPoints - 1
            j = istart + i
            sm = pts(0, j) - pts(0, j - 1)
            sn = pts(1, j) - pts(1, j - 1)
            CurveLengths(i) = CSng(CurveLengths(i - 1) + sc * System.Math.Sqrt(sm * sm + sn * sn))
        Next i
        ss = CurveLengths(nPoints - 1)

        Dim ImageMap = New Bitmap(1, 1)
        Dim g As Graphics = Graphics.FromImage(ImageMap)
        Dim GraphToMF As Integer = g.GetHdc.ToInt32
        Dim rc As Integer
        rc = phdc

        ' Rotate text along line:
        sq = FontEscapement

        ' k sets the vertical anchor. "M" takes precedence over "B", and "B" over "T". Later, sy =
        ' (k + 1) * 0.5 * cs gives cs for B, cs / 2 for M and 0 for T. The default "BC" gives B,
        ' and a prefix with none of the three letters leaves k at 0.
        If s1.IndexOf("M", StringComparison.Ordinal) >= 0 Then
            k = 0
        ElseIf s1.IndexOf("B", StringComparison.Ordinal) >= 0 Then
            k = 1
        ElseIf s1.IndexOf("T", StringComparison.Ordinal) >= 0 Then
            k = -1
        End If

        iHorizontalAlign = 0
        ' "W" stretches the text over the whole curve, "S" packs it at the start and "E" packs it
        ' at the end. Otherwise the text is centred. Earlier tests win when several letters are
        ' present.
        If s1.IndexOf("W", StringComparison.Ordinal) >= 0 Then          ' whole width
            iHorizontalAlign = 1
        ElseIf s1.IndexOf("S", StringComparison.Ordinal) >= 0 Then
            iHorizontalAlign = 2
        ElseIf s1.IndexOf("E", StringComparison.Ordinal) >= 0 Then
            iHorizontalAlign = 3
        End If

        ' The escapement is zeroed here and reset for each character on the GDI path. The value
        ' saved in sq is put back at the end.
        FontEscapement = 0

        ' Force minimum separation between words
        ' (assuming that the space is set to minimum of 1 character)
        For i = 1 To r - 1
            ' LineMagnitudes(i) counts the gaps before character i, with each gap weighted by the
            ' previous character's scale relative to aScale, so a character at twice the reference
            ' size adds 2. A character whose offset does not advance adds no gap. cgap ends up as
            ' the largest total.
            If LineOffsetX(i) > LineOffsetX(i - 1) Then
                LineMagnitudes(i) = LineMagnitudes(i - 1) + LineScale(i - 1) / aScale
                If LineMagnitudes(i) > cgap Then cgap = LineMagnitudes(i)
            Else
                LineMagnitudes(i) = LineMagnitudes(i - 1)
            End If
        Next i
        ' Unless the flags contain "R", one more gap unit is added to cgap. In centred and end
        ' alignment this reserves one more unit of character spacing, and in whole-width alignment
        ' it keeps the last character short of the full slack.
        If If(s1, "").IndexOf("R") < 0 Then
            cgap += 1
        End If
        Select Case iHorizontalAlign
            Case 0
                ' The slack is the curve length minus the spacing and the text width, and half of
                ' it goes before the text. For example, ss = 200, maxN = 100, cgap = 4,
                ' m_TextCharacterExtra = 2 and sc = 1 give y = (200 - 8 - 100) / 2 = 46.
                y = (ss - sc * cgap * m_TextCharacterExtra - maxN) / 2
                For i = 0 To r - 1
                    LineOffsetX(i) += (y + (sc * LineMagnitudes(i) * m_TextCharacterExtra))
                Next i
            Case 1
                ' For whole width, the slack ss - maxN is shared out in proportion to each
                ' character's gap count over cgap, and m_TextCharacterExtra is ignored.
                y = ss - maxN
                For i = 0 To r - 1
                    LineOffsetX(i) += (y * LineMagnitudes(i) / cgap)
                Next i
            Case 2
                For i = 0 To r - 1
                    LineOffsetX(i) += (sc * LineMagnitudes(i) * m_TextCharacterExtra)
                Next i
            Case 3
                ' For end alignment, all of the slack comes before the first character.
                y = ss - sc * cgap * m_TextCharacterExtra - maxN
                For i = 0 To r - 1
                    LineOffsetX(i) += (y + (sc * LineMagnitudes(i) * m_TextCharacterExtra))
                Next i
        End Select

        ic = TextColor
        Dim jc As Integer
        ' jc = -1 means no background fill. Each character's background is compared against this
        ' value below.
        If m_BkMode = BkModeConstants.BKM_OPAQUE Then
            jc = m_BkColor
        Else
            jc = -1 'NULL_C
        End If

        ln = 0

        ' GDI text calls are used when converting to lines, when rendering a metafile or when not
        ' writing EMF. In every other case the GDI+ branch draws antialiased text.
        If pubInConvertToLine OrElse pubRenderMetafile OrElse (Not pubOutEMF) Then

            ' &H4 Or &H2 is TA_CENTER with the implied TA_TOP, so each glyph is centred
            ' horizontally on its reference point and hangs below it.
            SetTextAlign(rc, &H4 Or &H2) 'center
            SetTextColor(rc, ic)

            SetBkMode(rc, m_BkMode)
            SetBkColor(rc, m_BkColor)

            For i = 0 To r - 1

                st = CStr(str.Chars(i))

                ca = AscW(st)
                ' x is the midpoint of the character's advance along the curve. The search finds
                ' the first cumulative length above x and keeps cb at least 1, so the segment runs
                ' from point cb - 1 to point cb. If x is past the end, the last segment is used.
                ' With lengths 0, 5 and 11 and x = 7, the search gives cb = 2.
                x = LineOffsetX(i) + 0.5 * LineDeltaX(i)
                c = 0
                Do
                    If CurveLengths(c) > x Then
                        If c = 0 Then
                            cb = 1
                        Else
                            cb = c
                        End If
                        Exit Do
                    End If
                    If c = nPoints - 1 Then
                        cb = c
                        Exit Do
                    End If
                    c = c + 1
                Loop
                j = istart + cb - 1
                ' dy is negated because device y grows downward, so a segment rising on screen
                ' gives a positive angle. The angle is converted to degrees.
                FontEscapement = CSng(Atan2(-pts(1, j + 1) + pts(1, j), pts(0, j + 1) - pts(0, j)) * (180 / PI))
                If m_Font.GdiVerticalFont Then
                    SetFont(rc, 0, LineCharSet(i), "@" & LineFonts(i), fontSet, LineScale(i) * sc,
                        LineBold(i), LineItalic(i), LineUnderline(i), LineStrikethru(i), LineWidth(i))
                Else
                    SetFont(rc, 0, LineCharSet(i), LineFonts(i), fontSet, LineScale(i) * sc,
                        LineBold(i), LineItalic(i), LineUnderline(i), LineStrikethru(i), LineWidth(i))
                End If
                ' SetFont receives 0 as this argument on its first call and 1 on later calls. The
                ' final restore passes 2.
                fontSet = 1
                ' The point is interpolated linearly along the segment by x. In the example above,
                ' (7 - 5) / 6 of the way from point 1 to point 2. An x past the end extrapolates
                ' along the last segment. RenderOffset is added before scaling.
                si = sc * (RenderOffsetX + (pts(0, j + 1) * (x - CurveLengths(cb - 1)) + pts(0, j) * (CurveLengths(cb) - x)) / (CurveLengths(cb) - CurveLengths(cb - 1)))
                sh = sc * (RenderOffsetY + (pts(1, j + 1) * (x - CurveLengths(cb - 1)) + pts(1, j) * (CurveLengths(cb) - x)) / (CurveLengths(cb) - CurveLengths(cb - 1)))
                ' The anchor is moved perpendicular to the segment by sy. For a horizontal segment
                ' the sine term is 0 and the point moves straight up by sy * sc.
                sy = (k + 1) * 0.5 * cs - LineAscenders(i)
                si = si + (sy * sc * System.Math.Sin(-FontEscapement * (PI / 180)))
                sh = sh - (sy * sc * System.Math.Cos(-FontEscapement * (PI / 180)))
                ' The text and background settings change only when a character's value differs
                ' from the current one, which avoids a DC call for every glyph.
                If LineColor(i) <> ic Then
                    ic = LineColor(i)
                    SetTextColor(rc, ic)
                End If
                If LineBkColor(i) <> jc Then
                    jc = LineBkColor(i)
                    If jc >= 0 Then
                        SetBkMode(rc, BkModeConstants.BKM_OPAQUE)
                        SetBkColor(rc, jc)
                    Else
                        SetBkMode(rc, BkModeConstants.BKM_TRANSPARENT)
                    End If
                End If

                ' Code points below 256 are sent as a numeric code through TextOutNum, and all
                ' others as a one-character string.
                If (ca >= 0) AndAlso (ca < 256) Then
                    id = ca
                    modMain.TextOutNum(rc, si, sh, id, 1)
                Else
                    modMain.TextOut(rc, si, sh, st, lstrlen(st))
                End If

            Next i

            ' The DC font is restored to this object's own font at the scaled size, because the
            ' loop left the last character's font selected.
            With m_Font
                If .GdiVerticalFont Then
                    SetFont(rc, 0, .GdiCharSet, "@" & .Name, 2, FontSize * sc, .Bold, .Italic, .Underline, .Strikeout, 0)
                Else
                    SetFont(rc, 0, .GdiCharSet, .Name, 2, FontSize * sc, .Bold, .Italic, .Underline, .Strikeout, 0)
                End If
            End With

        Else  ' Special smoothed rendering via GDI+:
            ' Centre alignment with Near line alignment matches the GDI TA_CENTER and top
            ' alignment, so both branches use the same reference point.
            Dim StrFormat As New System.Drawing.StringFormat
            StrFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or
                                        StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            StrFormat.Alignment = StringAlignment.Center
            StrFormat.LineAlignment = StringAlignment.Near
            Dim aBrush As New SolidBrush(System.Drawing.ColorTranslator.FromOle(ic))
            Dim aFont As New Font(FontName, FontSize * sc, CombineFontStyle(FontBold,
                FontItalic, FontUnderline, FontStrikethru))
            Dim bBrush As Brush
            If jc >= 0 Then bBrush = New SolidBrush(System.Drawing.ColorTranslator.FromOle(jc))
            Using newGraphics As Drawing.Graphics = Drawing.Graphics.FromHdc(rc)
                With newGraphics
                    .TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    For i = 0 To r - 1
                        st = CStr(str.Chars(i))
                        x = LineOffsetX(i) + 0.5 * LineDeltaX(i)
                        c = 0
                        Do
                            If CurveLengths(c) > x Then
                                If c = 0 Then
                                    cb = 1
                                Else
                                    cb = c
                                End If
                                Exit Do
                            End If
                            If c = nPoints - 1 Then
                                cb = c
                                Exit Do
                            End If
                            c = c + 1
                        Loop
                        j = istart + cb - 1
                        ' The transform is rebuilt for each character: move to the curve point,
                        ' rotate to the segment angle, then lift by sy * sc in the rotated frame.
                        .ResetTransform()
                        si = sc * (RenderOffsetX + (pts(0, j + 1) * (x - CurveLengths(cb - 1)) + pts(0, j) * (CurveLengths(cb) - x)) / (CurveLengths(cb) - CurveLengths(cb - 1)))
                        sh = sc * (RenderOffsetY + (pts(1, j + 1) * (x - CurveLengths(cb - 1)) + pts(1, j) * (CurveLengths(cb) - x)) / (CurveLengths(cb) - CurveLengths(cb - 1)))
                        sy = (k + 1) * 0.5 * cs - LineAscenders(i)
                        .TranslateTransform(si, sh)
                        ' This angle is the negative of the GDI escapement, because GDI+
                        ' RotateTransform turns clockwise in y-down device space.
                        .RotateTransform(CSng(-Atan2(-pts(1, j + 1) + pts(1, j), pts(0, j + 1) - pts(0, j)) * (180 / PI)))
                        .TranslateTransform(0, -sy * sc)
                        ' LineWidth is a percentage of normal width, and 0 leaves the glyph
                        ' unscaled.
                        If LineWidth(i) <> 0 Then .ScaleTransform(LineWidth(i) / 100, 1)
                        If LineBkColor(i) <> jc Then
                            jc = LineBkColor(i)
                            If bBrush IsNot Nothing Then bBrush.Dispose()
                            If jc >= 0 Then
                                bBrush = New SolidBrush(System.Drawing.ColorTranslator.FromOle(jc))
                            Else
                                bBrush = Nothing
                            End If
                        End If
                        ' The font is rebuilt for every character from its recorded attributes.
                        ' The font created from FontName above is only disposed on the first pass.
                        If aFont IsNot Nothing Then aFont.Dispose()
                        aFont = New Font(LineFonts(i), LineScale(i) * sc,
                            CombineFontStyle(LineBold(i), LineItalic(i), LineUnderline(i), LineStrikethru(i)))
                        If bBrush IsNot Nothing Then
                            ' The glyph's bounds are measured at the origin with the same format
                            ' used to draw it, so the filled rectangle sits behind the glyph under
                            ' the current transform.
                            Dim rRange = New CharacterRange() {New CharacterRange(0, st.Length)}
                            StrFormat.SetMeasurableCharacterRanges(rRange)

                            Dim rCollection As Drawing.Region() =
                                .MeasureCharacterRanges(st, aFont, New RectangleF(0, 0, 0, 0), StrFormat)

                            Dim Rect As RectangleF = rCollection(0).GetBounds(newGraphics)
                            .FillRectangle(bBrush, Rect)
                            For Each rItem As Drawing.Region In rCollection
                                rItem.Dispose()
                            Next
                        End If
                        If LineColor(i) <> ic Then
                            ic = LineColor(i)
                            aBrush.Dispose()
                            aBrush = New SolidBrush(System.Drawing.ColorTranslator.FromOle(ic))
                        End If
                        .DrawString(st, aFont, aBrush, 0, 0, StrFormat)
                    Next i
                    If bBrush IsNot Nothing Then bBrush.Dispose()
                    aFont.Dispose()
                    aBrush.Dispose()
                End With
            End Using
        End If

        ' The bitmap, its Graphics and the handle obtained from it are released here, after both
        ' drawing branches have finished.
        g.ReleaseHdc()
        g.Dispose()
        ImageMap.Dispose()

        ' The caller's escapement is restored because it was overwritten during layout and
        ' drawing.
        FontEscapement = sq

    End Sub


End Class
