' Draws two inline decorations for MfMake text: stretchable delimiters such as parentheses,
' brackets, braces and bars around a bracketed run of text, and a rectangle around a span of text
' that is already laid out. Both routines run twice. With hdc = 0 they measure, and push positions
' and marker strings onto the shared sctl queue through AddStr and AddStr2. With a real hdc they
' read the same entries back, in the same order, through GetStr, PlayText and PlayTextLine. Each
' drawing call must therefore consume exactly what the matching measuring call stored, and the
' ByRef parameters carry the parser's cursor and pen state back to the caller.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Math
Partial Friend Class MfMake

    ''' <summary>
    ''' Handles a PAR tag whose delimiter characters follow "PAR" in w, so "PAR(]" gives a left "("
    ''' and a right "]". The bracketed text that follows in outstr is measured as a nested MfMake,
    ''' the delimiters are built from Symbol font pieces sized to its height, and the text is drawn
    ''' between them. i is the cursor into outstr, w0 receives the bracketed text, and ptprev is
    ''' threaded through every OutOneByte2 call.
    ''' </summary>
    Private Sub ParenthesisTask(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByVal tc As Integer, ByVal bm As Integer, ByVal bc As Integer, ByVal fName As String, ByVal fChar As Short, ByVal fBold As Boolean, ByVal fItalic As Boolean, ByVal fUnder As Boolean, ByVal fStrike As Boolean, ByVal fWidth As Single, ByVal tw As Single, ByVal wp As Boolean, ByVal fk As Single, ByVal ff As Single, ByVal fontfactor As Single, ByVal sc As Single, ByRef ptprev As Integer, ByRef w As String, ByRef w0 As String, ByRef outstr As String, ByRef i As Integer)
        ' cd and cdref hold the glyph codes for the left and right delimiters, where 0 means
        ' nothing is drawn on that side; ff1 and ff2 mark a side whose code was borrowed from the
        ' other side.
        Dim cd As Short
        Dim cdref As Short
        Dim ff1 As Boolean
        Dim ff2 As Boolean
        Dim pv As String
        Dim ix0 As Single
        Dim ix1 As Single
        Dim ix2 As Single
        Dim iy0 As Single
        Dim iy1 As Single
        Dim iy2 As Single
        Dim tlx0 As Single
        Dim tly0 As Single
        Dim tlx1 As Single
        Dim tly1 As Single

        cd = 0
        cdref = 0
        ff1 = False
        ff2 = False
        pv = ""
        ' A bare "PAR" defaults to round delimiters; otherwise the text after PAR is trimmed at
        ' both ends, so "PAR ()" becomes "PAR()".
        If w = "PAR" Then
            w = "PAR()"
        Else
            w = "PAR" & Trim(Mid(w, 4))
        End If

        ' Only tags with at most two delimiter characters are handled; a longer tag falls through,
        ' and nothing is drawn and no text is consumed.
        If Len(w) <= 5 Then
            Dim w1 As String
            Dim jj As Integer
            Dim jjj As Integer
            Dim mf2 As MfMake
            Dim ppts(1) As Single
            Dim ptexy(1) As Byte
            Dim x0 As Single
            Dim y0 As Single
            Dim x01 As Single
            Dim x02 As Single
            Dim fw As Single
            ' The fourth character chooses the left code c, with c as the top piece, c + 1 as the
            ' middle and c + 2 as the bottom. The exception is 239 (&HEF), which is reused for all
            ' three pieces. An unrecognised or missing character leaves 0.
            Select Case Mid$(w, 4, 1)
                Case "("
                    cd = 230
                Case ")"
                    cd = 246
                Case "["
                    cd = 233
                Case "]"
                    cd = 249
                Case "{"
                    cd = 236
                Case "}"
                    cd = 252
                Case "|"
                    cd = 239
                Case "I"
                    cd = 243
            End Select
            ' The fifth character chooses the right code in the same way; "PAR(" alone leaves
            ' cdref at 0, so only a left delimiter is drawn.
            Select Case Mid$(w, 5, 1)
                Case "("
                    cdref = 230
                Case ")"
                    cdref = 246
                Case "["
                    cdref = 233
                Case "]"
                    cdref = 249
                Case "{"
                    cdref = 236
                Case "}"
                    cdref = 252
                Case "|"
                    cdref = 239
                Case "I"
                    cdref = 243
            End Select

            w0 = ""
            ' Steps past the tag, and if the next character is "[", copies up to the matching "]"
            ' into w0, counting nested pairs so that "[a[b]c]" yields "a[b]c". The closing bracket
            ' is not copied, and i is left on it; if the string ends first, w0 holds everything
            ' that remained.
            i = i + 1
            If Mid$(outstr, i, 1) = "[" Then
                jj = 1
                Do
                    i = i + 1
                    w1 = Mid$(outstr, i, 1)
                    If Len(w1) = 0 Then Exit Do
                    jjj = AscW(w1)
                    If jjj = 93 Then
                        If jj = 1 Then Exit Do
                        jj = jj - 1
                    ElseIf jjj = 91 Then
                        jj = jj + 1
                    End If
                    w0 = w0 & w1
                Loop
            End If
            mf2 = New MfMake
            mf2.MfCopySource = Me
            ' With no bracketed text, renders a copy of this object whose caption wraps the same
            ' tag around the placeholder "$PAR$FIT$". That nested call reaches the placeholder
            ' branch below and sizes the delimiters to the whole object rather than to a run of
            ' text.
            If Len(w0) = 0 Then
                CopyObject(mf2, True, True)
                With mf2
                    .Caption = "<" & w & ">[$PAR$FIT$]"
                    .TextAlign = TextAlignConstants.TA_TOP
                    .WrapMode = WrapModeConstants.WRAP_NOFOLD
                    .Render(hdc, Nothing, Nothing, 0, False)
                End With
                Exit Sub
            End If
            ' The nested object takes the current colours, background and font, with the size
            ' scaled by fk, so its measured extent matches the surrounding text.
            CopyObject(mf2, False, True)
            With mf2
                .PreserveDef = True
                .TextColor = tc
                .BkMode = bm
                .BkColor = bc
                .FontName = fName
                .FontCharSet = fChar
                .FontItalic = fItalic
                .FontBold = fBold
                .FontUnderline = fUnder
                .FontStrikethru = fStrike
                .FontSize = FontSize * fk
                .Caption = w0
            End With
            ' The pen position on the reference DC is the origin (x0, y0) from which all piece
            ' positions are derived.
            GetCurrentPositionEx2(hdc_ref, ppts)
            x0 = ppts(0)
            y0 = ppts(1)
            ' The placeholder case has no text. Width fw and height ix1 come from this object's
            ' size times sc, and ix0 is 0. A side without a delimiter takes the other side's code
            ' and is flagged, so its pieces are output with the marker string pv. Otherwise
            ' TextSize2 returns fw, the extent ix0 above y0 and the extent ix1 below it.
            If mf2.Caption = "$PAR$FIT$" Then
                mf2.Caption = Nothing
                fw = SizeX() * sc
                ix1 = SizeY() * sc
                ix0 = 0
                If cd = 0 Then
                    cd = cdref
                    ff1 = True
                End If
                If cdref = 0 Then
                    cdref = cd
                    ff2 = True
                End If
            Else
                mf2.TextSize2(fw, ix1, ix0, sc)
            End If
            ' ix2 is the run height in multiples of ff after one line is removed: with ix1 + ix0 =
            ' 40, sctl.fonth = 20 and ff = 10 it is (40 - 20 + 10) / 10 = 3. iy1 is the top
            ' piece's y, iy0 is the bottom piece's y raised by one ff-point line (ff * dpi / 72
            ' pixels), and iy2 is their midpoint, used for the middle piece.
            ix2 = (ix1 + ix0 - sctl.fonth + ff) / ff
            iy1 = y0 - ix0 - sc
            iy0 = y0 + ix1 - ff * pubLogPixelsY / 72 - sc
            iy2 = (iy1 + iy0) / 2
            ' The measuring pass stores ix2 in sctl and the drawing pass reads it back, so both
            ' passes choose the same branch below.
            If hdc = 0 Then
                sctl.AddStr(0, 0, ix2, 0, fk, False)
            Else
                ix2 = Val(sctl.GetStr(True))
            End If
            ' For a short run each piece is drawn once, in a Symbol font shrunk to ff * ix2 / 3
            ' points, where ix2 is recomputed as the full height over ff. For example, a height of
            ' 20 with ff = 10 gives a 6.67-point font. The y positions are recomputed for that
            ' font size, and pubNoUpdateY stays True while these glyphs are output.
            If ix2 < 3 Then
                ix2 = (ix1 + ix0) / ff
                pubNoUpdateY = True
                SetFont(hdc, hdc_ref, 2, "Symbol", 1, ff * ix2 / 3, fBold, fItalic, fUnder, fStrike, fWidth)
                iy1 = y0 - ix0 - sc
                iy0 = y0 + ix1 - ff * ix2 / 3 * pubLogPixelsY / 72 - sc
                iy2 = (iy1 + iy0) / 2
                ' The left pieces go at x0, and the pen x after the bottom piece becomes x01,
                ' where the text and the right side start; with no left delimiter, x01 is simply
                ' x0.
                If cd <> 0 Then
                    If ff1 Then
                        pv = "\\pltx\dmy\"
                    Else
                        pv = Nothing
                    End If
                    MoveToEx2(hdc_ref, x0, iy1)
                    ptexy(0) = cd
                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                    MoveToEx2(hdc_ref, x0, iy2)
                    If cd <> &HEF Then ptexy(0) = cd + 1
                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                    MoveToEx2(hdc_ref, x0, iy0)
                    If cd <> &HEF Then ptexy(0) = cd + 2
                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                    GetCurrentPositionEx2(hdc_ref, ppts)
                    x01 = ppts(0)
                Else
                    x01 = x0
                End If
                ' The right pieces start at x01 + fw, past the text, and x02 is where the pen
                ' ends, which is the position handed back to the caller afterward.
                If cdref <> 0 Then
                    If ff2 Then
                        pv = "\\pltx\dmy\"
                    Else
                        pv = Nothing
                    End If
                    MoveToEx2(hdc_ref, x01 + fw, iy1)
                    ptexy(0) = cdref
                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                    MoveToEx2(hdc_ref, x01 + fw, iy2)
                    If cdref <> &HEF Then ptexy(0) = cdref + 1
                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                    MoveToEx2(hdc_ref, x01 + fw, iy0)
                    If cdref <> &HEF Then ptexy(0) = cdref + 2
                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                    GetCurrentPositionEx2(hdc_ref, ppts)
                    x02 = ppts(0)
                Else
                    x02 = x01 + fw
                End If
                pubNoUpdateY = False
            Else
                ' For a tall run the pieces use the full ff size, and jkoeff * ff is the vertical
                ' step between stacked pieces. Only the measuring pass emits glyphs, closing the
                ' group with the "\\pltx\end\" marker. The drawing pass replays sctl entries up to
                ' that marker and then consumes it.
                Dim jkoeff As Single = pubLogPixelsY / 74
                SetFont(hdc, hdc_ref, 2, "Symbol", 1, ff, fBold, fItalic, fUnder, fStrike, fWidth)
                If hdc = 0 Then
                    If cd <> 0 Then
                        If ff1 Then
                            pv = "\\pltx\dmy\"
                        Else
                            pv = ""
                        End If
                        MoveToEx2(hdc_ref, x0, iy1)
                        ptexy(0) = cd
                        OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                        ' Between the top and middle pieces, the codes chosen for "{" and "}" (236
                        ' and 252) are extended with 239, while other delimiters repeat their
                        ' middle code.
                        If (cd = 236) Or (cd = 252) Then
                            ptexy(0) = 239
                        ElseIf cd <> &HEF Then
                            ptexy(0) = cd + 1
                        End If
                        ' Filler pieces are added only when the run is at least three steps tall.
                        ' Below ix2 = 6, a single filler sits halfway between the top and middle
                        ' pieces, nudged by a third or a quarter of a step depending on the code.
                        ' Otherwise fillers repeat every step from one step below iy1, with at
                        ' least one always drawn, and a last one is pinned one step above iy2 so
                        ' the column meets the middle piece.
                        If (ix0 + ix1) / (jkoeff * ff) >= 3 Then
                            If ix2 - 3 < 3 Then
                                If (cd = 236) Or (cd = 252) Then
                                    MoveToEx2(hdc_ref, x0, (iy1 + iy2 - jkoeff * ff / 3) / 2)
                                Else
                                    MoveToEx2(hdc_ref, x0, (iy1 + iy2 + jkoeff * ff / 4) / 2)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            Else
                                Dim jjy As Single = iy1 + jkoeff * ff
                                Do
                                    MoveToEx2(hdc_ref, x0, jjy)
                                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                                    jjy = jjy + jkoeff * ff
                                Loop While jjy < iy2 - jkoeff * ff
                                MoveToEx2(hdc_ref, x0, iy2 - jkoeff * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            End If
                        End If
                        ' The middle piece goes at iy2, and then the same filling is repeated
                        ' between iy2 and the bottom piece at iy0, with the nudges mirrored.
                        MoveToEx2(hdc_ref, x0, iy2)
                        If cd <> &HEF Then ptexy(0) = cd + 1
                        OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                        If (cd = 236) Or (cd = 252) Then
                            ptexy(0) = 239
                        ElseIf cd <> &HEF Then
                            ptexy(0) = cd + 1
                        End If
                        If (ix0 + ix1) / (jkoeff * ff) >= 3 Then
                            If ix2 - 3 < 3 Then
                                If (cd = 236) Or (cd = 252) Then
                                    MoveToEx2(hdc_ref, x0, (iy2 + iy0 + jkoeff * ff / 3) / 2)
                                Else
                                    MoveToEx2(hdc_ref, x0, (iy2 + iy0 - jkoeff * ff / 4) / 2)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            Else
                                Dim jjy As Single = iy2 + jkoeff * ff
                                Do
                                    MoveToEx2(hdc_ref, x0, jjy)
                                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                                    jjy = jjy + jkoeff * ff
                                Loop While jjy < iy0 - jkoeff * ff
                                MoveToEx2(hdc_ref, x0, iy0 - jkoeff * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            End If
                        End If
                        ' After the bottom piece, the pen x is taken as x01, so the text begins
                        ' just past the delimiter's actual glyph width.
                        MoveToEx2(hdc_ref, x0, iy0)
                        If cd <> &HEF Then ptexy(0) = cd + 2
                        OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                        GetCurrentPositionEx2(hdc_ref, ppts)
                        x01 = ppts(0)
                    Else
                        x01 = x0
                    End If
                    ' The right delimiter repeats the left-side steps, using cdref at x01 + fw.
                    If cdref <> 0 Then
                        If ff2 Then
                            pv = "\\pltx\dmy\"
                        Else
                            pv = Nothing
                        End If
                        MoveToEx2(hdc_ref, x01 + fw, iy1)
                        ptexy(0) = cdref
                        OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                        If (cdref = 236) Or (cdref = 252) Then
                            ptexy(0) = 239
                        ElseIf cdref <> &HEF Then
                            ptexy(0) = cdref + 1
                        End If
                        If (ix0 + ix1) / (jkoeff * ff) >= 3 Then
                            If ix2 - 3 < 3 Then
                                If (cdref = 236) Or (cdref = 252) Then
                                    MoveToEx2(hdc_ref, x01 + fw, (iy1 + iy2 - jkoeff * ff / 3) / 2)
                                Else
                                    MoveToEx2(hdc_ref, x01 + fw, (iy1 + iy2 + jkoeff * ff / 4) / 2)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            Else
                                Dim jjy As Single = iy1 + jkoeff * ff
                                Do
                                    MoveToEx2(hdc_ref, x01 + fw, jjy)
                                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                                    jjy = jjy + jkoeff * ff
                                Loop While jjy < iy2 - jkoeff * ff
                                MoveToEx2(hdc_ref, x01 + fw, iy2 - jkoeff * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            End If
                        End If
                        MoveToEx2(hdc_ref, x01 + fw, iy2)
                        If cdref <> &HEF Then ptexy(0) = cdref + 1
                        OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                        If (cdref = 236) Or (cdref = 252) Then
                            ptexy(0) = 239
                        ElseIf cdref <> &HEF Then
                            ptexy(0) = cdref + 1
                        End If
                        If (ix0 + ix1) / (jkoeff * ff) >= 3 Then
                            If ix2 - 3 < 3 Then
                                If (cdref = 236) Or (cdref = 252) Then
                                    MoveToEx2(hdc_ref, x01 + fw, (iy2 + iy0 + jkoeff * ff / 3) / 2)
                                Else
                                    MoveToEx2(hdc_ref, x01 + fw, (iy2 + iy0 - jkoeff * ff / 4) / 2)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            Else
                                Dim jjy As Single = iy2 + jkoeff * ff
                                Do
                                    MoveToEx2(hdc_ref, x01 + fw, jjy)
                                    OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                                    jjy = jjy + jkoeff * ff
                                Loop While jjy < iy0 - jkoeff * ff
                                MoveToEx2(hdc_ref, x01 + fw, iy0 - jkoeff * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                            End If
                        End If
                        MoveToEx2(hdc_ref, x01 + fw, iy0)
                        If cdref <> &HEF Then ptexy(0) = cdref + 2
                        OutOneByte2(hdc, hdc_ref, ptprev, ptexy(0), tw, wp, pv, fk, fontfactor)
                        GetCurrentPositionEx2(hdc_ref, ppts)
                        x02 = ppts(0)
                    Else
                        x02 = x01 + fw
                    End If
                    ' This marker ends the delimiter group in sctl; the drawing-pass loop below
                    ' stops on it.
                    sctl.AddStr(0, 0, "\\pltx\end\", 0, fk, False)
                Else
                    With sctl
                        Do While .GetStr(False) <> "\\pltx\end\"
                            .PlayText(hdc)
                        Loop
                        .GetStr(True)
                    End With
                End If
            End If
            ' Restores the caller's font after the Symbol font that was used for the pieces.
            Call SetFont(hdc, hdc_ref, CInt(fChar), fName, 1, ff, fBold, fItalic, fUnder, fStrike, fWidth)
            ' Only real text is laid out here; the placeholder's caption was cleared above. The
            ' measuring pass records (x01, y0) with the run's extents and (x01 + fw, y0 + ix1),
            ' then moves the pen to x02. The drawing pass reads the rectangle back through
            ' PlayTextLine and renders the nested object inside its four corners.
            If Len(mf2.Caption) > 0 Then
                If hdc = 0 Then
                    sctl.AddStr2(x01, y0, fk, ix1, ix0)
                    sctl.AddStr2(x01 + fw, y0 + ix1, fk, 0, 0)
                    Call MoveToEx2(hdc_ref, x02, y0)
                Else
                    sctl.PlayTextLine(tlx0, tly0, tlx1, tly1)
                    With mf2
                        .ClearData()
                        .AddData(tlx0, tly0)
                        .AddData(tlx1, tly0)
                        .AddData(tlx1, tly1)
                        .AddData(tlx0, tly1)
                        .CalcPoints(False)
                        .Render(hdc, Nothing, Nothing, 0, False)
                        .RenderOffsetX = 0
                        .RenderOffsetY = 0
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a rectangle around text laid out since a matching push, filled with tc when bGFill is
    ''' set. ww may hold five comma-separated values: horizontal padding, vertical padding, line
    ''' width, line style and line pitch. The measuring pass pops the start point from pushx and
    ''' pushy and records the box; the drawing pass reads the corners back from sctl.
    ''' </summary>
    Private Sub GBoxTask(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByVal tc As Integer, ByVal fk As Single, ByVal ff As Single, ByRef ww As String, ByRef pushx() As Integer, ByRef pushy() As Integer, ByRef ipush As Integer, ByVal bGFill As Boolean)
        Dim bx As Single
        Dim by As Single
        Dim lw As Single
        Dim ls As String = "0"
        Dim lp As String = "2"
        Dim ppts(1) As Single
        Dim mf2 As New MfMake
        If True Then
            ' Defaults are no padding, a width of 1, style "0" and pitch "2".
            bx = 0 : by = 0 : lw = 1
            ' Parameters are read in order while IsParam(ww) holds, and any that are absent keep
            ' the defaults.
            If IsParam(ww) Then bx = GetParamLine(ww, ",")
            If IsParam(ww) Then by = GetParamLine(ww, ",")
            If IsParam(ww) Then lw = GetParamLine(ww, ",")
            If IsParam(ww) Then ls = GetParamString(ww, ",")
            If IsParam(ww) Then lp = GetParamString(ww, ",")
            If hdc = 0 Then
                Dim x1 As Single
                Dim y1 As Single
                Dim x2 As Single
                Dim y2 As Single
                ' Pops the start corner from the push stack, and with an empty stack the box
                ' starts at (0, 0); the end corner is the current pen position.
                If ipush >= 1 Then
                    ipush = ipush - 1
                    x1 = pushx(ipush)
                    y1 = pushy(ipush)
                Else
                    x1 = 0
                    y1 = 0
                End If
                GetCurrentPositionEx2(hdc_ref, ppts)
                x2 = ppts(0)
                y2 = ppts(1)
                ' Padding is a percentage of ff, so bx = 50 with ff = 20 adds 10 units. Each
                ' corner moves away from the other whichever order they are in, so x1 = 100 and x2
                ' = 40 become 110 and 30.
                bx *= ff / 100
                by *= ff / 100
                If x1 < x2 Then
                    x1 = x1 - bx
                    x2 = x2 + bx
                Else
                    x1 = x1 + bx
                    x2 = x2 - bx
                End If
                If y1 < y2 Then
                    y1 = y1 - by
                    y2 = y2 + by
                Else
                    y1 = y1 + by
                    y2 = y2 - by
                End If
                ' Both corners are queued in sctl, and the drawing pass reads them back with a
                ' single PlayTextLine call.
                sctl.AddStr(x1, y1, Nothing, 0, fk, False)
                sctl.AddStr(x2, y2, Nothing, 0, fk, False)
            Else
                Dim tx0 As Single
                Dim ty0 As Single
                Dim tx1 As Single
                Dim ty1 As Single
                ' The drawing pass leaves the push stack alone and relies only on the corners
                ' recorded during measuring.
                sctl.PlayTextLine(tx0, ty0, tx1, ty1)
                With mf2
                    .GeometricPen = GeometricPen
                    .LineColor = tc
                    If bGFill Then
                        .FillColor = tc
                        .FillStyle = FillStyleConstants.FSSolid
                    Else
                        .FillStyle = FillStyleConstants.FSTransparent
                    End If
                    ' A width of 0 gives an invisible outline, leaving only the fill if there is
                    ' one. Otherwise ls and lp accept either a number or a name, and any
                    ' unrecognised value gives a solid line or a pitch of 2.
                    If lw = 0 Then
                        .LineWidth = 1
                        .LineStyle = LineStyleConstants.Invisible
                    Else
                        .LineWidth = lw
                        Select Case ls
                            Case "1", "DASH"
                                If True Then .LineStyle = LineStyleConstants.Dash
                            Case "2", "DOT"
                                If True Then .LineStyle = LineStyleConstants.Dot
                            Case "3", "DASHDOT"
                                If True Then .LineStyle = LineStyleConstants.DashDot
                            Case "4", "DASHDOTDOT"
                                If True Then .LineStyle = LineStyleConstants.DashDotDot
                            Case "100", "C"
                                If True Then .LineStyle = LineStyleConstants.Circle
                            Case "101", "B"
                                If True Then .LineStyle = LineStyleConstants.Box
                            Case "102", "T"
                                If True Then .LineStyle = LineStyleConstants.Triangle
                            Case "103", "D"
                                If True Then .LineStyle = LineStyleConstants.Rhombus
                            Case "104", "X"
                                If True Then .LineStyle = LineStyleConstants.Cross
                            Case "105", "+"
                                If True Then .LineStyle = LineStyleConstants.Plus
                            Case Else
                                If True Then .LineStyle = LineStyleConstants.Solid
                        End Select
                        Select Case lp
                            Case "1", "NARROW"
                                If True Then .LinePitch = 1
                            Case "3", "WIDE"
                                If True Then .LinePitch = 3
                            Case Else
                                If True Then .LinePitch = 2
                        End Select
                    End If
                    .ClearData()
                    ' The corners are sorted so that tx0 <= tx1 and ty0 <= ty1, and the closed
                    ' path then visits all four corners and returns to its starting point.
                    If ty0 > ty1 Then
                        modMain.FSwap(ty0, ty1)
                    End If
                    If tx0 > tx1 Then
                        modMain.FSwap(tx0, tx1)
                    End If
                    .FigType = FigTypeConstants.FIG_LINE
                    .AddData(tx0, ty1)
                    .AddData(tx1, ty1)
                    .AddData(tx1, ty0)
                    .AddData(tx0, ty0)
                    .AddData(tx0, ty1)
                    .GeometricPen = GeometricPenConstants.GPEN_RECT
                    .Closed = True
                    .CalcPoints(False)
                    .Render(hdc, Nothing, Nothing, 0, False)
                End With
            End If
        End If
    End Sub

End Class
