' Draws a pair of tall brackets, built from stacked Symbol-font pieces, around the bracketed text
' argument that follows a PAR tag, and sizes them to the measured height of that argument. The
' work is split into two passes keyed on hdc. With hdc = 0 the height ratio, the glyph outputs and
' the content corners are queued in sctl. With a real hdc the same values are read back from sctl
' in that order and replayed. An empty argument instead renders a child MfMake whose caption
' carries the $PAR$FIT$ marker, which fits the brackets to this object's own size.
Imports System.Runtime.InteropServices.ComTypes


Partial Friend Class MfMake

#Region "--MEMBER VARIABLE---------------------------------------------------"

#End Region

    ''' <summary>
    ''' On return w holds the normalised tag. i is left on the closing "]" of the argument, or past
    ''' the end of outstr when no match is found, or on the character after the tag when no "["
    ''' follows. When the normalised tag is longer than five characters, nothing beyond that
    ''' normalisation is done.
    ''' </summary>
    Private Sub ParenthesisTask(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByVal tc As Integer, ByVal bm As Integer, ByVal bc As Integer, ByVal fName As String, ByVal fChar As Short, ByVal fBold As Boolean, ByVal fItalic As Boolean, ByVal fUnder As Boolean, ByVal fStrike As Boolean, ByVal fWidth As Single, ByVal tw As Single, ByVal wp As Boolean, ByVal fk As Single, ByVal ff As Single, ByVal fontfactor As Single, ByVal sc As Single, ByRef ptprev As Integer, ByRef w As String, ByRef w0 As String, ByRef outstr As String, ByRef i As Integer)
        Dim renderPts(,) As Single
        Dim renderTypes() As Byte
        Dim renderCount As Integer
        Dim endX, innerX, innerAsc, innerW, innerDesc, rcRight, rcLeft, rcTop, rcBottom As Single
        Dim openChar As Short = 0
        Dim closeChar As Short = 0
        Dim openFit As Boolean = False
        Dim closeFit As Boolean = False
        Dim dummyTag As String = ""

        ' A bare PAR defaults to round brackets; otherwise the text after the first three
        ' characters is trimmed, so "PAR {" becomes "PAR{" with an opening brace and no closing
        ' one.
        If w = "PAR" Then
            w = "PAR()"
        Else
            w = "PAR" & Trim(Mid(w, 4))
        End If

        ' Only one opening and one closing character fit in five characters; a tag such as "PAR[
        ' ]" (length 6) skips all drawing.
        If Len(w) <= 5 Then
            Dim depth, chCode As Integer
            Dim ch As String
            Dim subMf As MfMake
            Dim curPos() As Single
            Dim startX, startY, yPos, lineRatio, bottomY, topY, midY As Single
            Dim outByte() As Byte
            Dim pxPerPt As Single

            ' Each code is the top piece of a bracket; the drawing below writes code+1 for the
            ' middle and code+2 for the bottom, except 239, which is repeated for all three. Any
            ' other character leaves 0, so that side is not drawn.
            Select Case Mid(w, 4, 1)
                Case "("
                    openChar = 230
                Case ")"
                    openChar = 246
                Case "["
                    openChar = 233
                Case "]"
                    openChar = 249
                Case "{"
                    openChar = 236
                Case "}"
                    openChar = 252
                Case "|"
                    openChar = 239
                Case "I"
                    openChar = 243
            End Select

            Select Case Mid(w, 5, 1)
                Case "("
                    closeChar = 230
                Case ")"
                    closeChar = 246
                Case "["
                    closeChar = 233
                Case "]"
                    closeChar = 249
                Case "{"
                    closeChar = 236
                Case "}"
                    closeChar = 252
                Case "|"
                    closeChar = 239
                Case "I"
                    closeChar = 243
            End Select

            ' The argument is collected from the character right after the tag, but only when that
            ' character is "[".
            w0 = ""
            i = i + 1
            ' Brackets nest, so "[a[b]c]" yields w0 = "a[b]c" with i on the final "]"; running off
            ' the end of outstr stops the scan with what was collected.
            If Mid(outstr, i, 1) = "[" Then
                depth = 1
                Do
                    i = i + 1
                    ch = Mid(outstr, i, 1)
                    If Len(ch) = 0 Then Exit Do
                    chCode = AscW(ch)
                    If chCode = 93 Then
                        If depth = 1 Then Exit Do
                        depth = depth - 1
                    ElseIf chCode = 91 Then
                        depth = depth + 1
                    End If
                    w0 = w0 & ch
                Loop
            End If

            ' The child object carries the inner content; MfCopySource links it back to this
            ' object.
            subMf = New MfMake
            subMf.MfCopySource = Me
            ' Without an argument, the child is rendered with the same tag plus the $PAR$FIT$
            ' caption, so the nested call takes the fit path below and sizes the brackets to that
            ' object.
            If Len(w0) = 0 Then
                CopyObject(subMf, True, True)
                With subMf
                    .Caption = "<" & w & ">[$PAR$FIT$]"
                    .TextAlign = modMain.TextAlignConstants.TA_TOP
                    .WrapMode = WrapModeConstants.WRAP_NOFOLD
                    .Render(hdc, renderPts, renderTypes, renderCount, False)
                End With
                Exit Sub
            End If

            curPos = New Single(1) {}
            outByte = New Byte(1) {}
            ' The child receives the caller's current text colour, background and font, with the
            ' size scaled by fk, so the content is measured and drawn as the surrounding text
            ' would be.
            CopyObject(subMf, False, True)
            With subMf
                .PreserveDef = True
                .TextColor = tc
                .BkMode = CType(bm, BkModeConstants)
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
            ' The pen position on hdc_ref marks where the opening bracket starts; the content's
            ' baseline is measured from startY.
            GetCurrentPositionEx2(hdc_ref, curPos)
            startX = curPos(0)
            startY = curPos(1)

            ' In fit mode there is no content to measure: the size comes from this object's SizeX
            ' and SizeY scaled by sc, and the caption is cleared so the content-rendering step at
            ' the end is skipped.
            If subMf.Caption = "$PAR$FIT$" Then
                subMf.Caption = Nothing
                innerW = SizeX() * sc
                innerAsc = SizeY() * sc
                innerDesc = 0
                ' A side left empty borrows the other side's glyph and is flagged, so it is
                ' written with the "\\pltx\dmy\" tag instead of as a normal glyph.
                If openChar = 0 Then
                    openChar = closeChar
                    openFit = True
                End If
                If closeChar = 0 Then
                    closeChar = openChar
                    closeFit = True
                End If
            Else
                ' TextSize2 returns the content's width, ascent and descent, already scaled by sc.
                With subMf
                    .TextSize2(innerW, innerAsc, innerDesc, sc)
                End With
            End If

            ' The ratio counts how many glyph heights the content spans beyond one line. For
            ' example, ascent plus descent 40, fonth 16 and ff 12 gives (40-16+12)/12 = 3, which
            ' selects the stacked-glyph branch.
            lineRatio = (innerAsc + innerDesc - sctl.fonth + ff) / ff
            topY = startY - innerDesc - sc
            ' The bottom piece is raised by one glyph height in pixels (ff points times pixels per
            ' inch over 72, e.g. 12 pt at 96 dpi is 16 px), so that piece ends at the content's
            ' bottom.
            bottomY = startY + innerAsc - ff * modMain.pubLogPixelsY / 72 - sc
            midY = (topY + bottomY) / 2

            ' The first pass queues the ratio as text and the second pass reads it back. Both
            ' passes therefore pick the same branch, even if sctl.fonth differs between them.
            If hdc = 0 Then
                sctl.AddStr(0, 0, CStr(lineRatio), 0, fk, False)
            Else
                lineRatio = CSng(Val(sctl.GetStr(True)))
            End If

            ' Short content is drawn with exactly three pieces, using a Symbol font shrunk so that
            ' each piece is a third of the content height.
            If lineRatio < 3 Then
                lineRatio = (innerAsc + innerDesc) / ff
                modMain.pubNoUpdateY = True
                ' The font size works out to (innerAsc+innerDesc)/3; for example, 24 px of content
                ' gives ratio 2 and size 8.
                SetFont(hdc, hdc_ref, 2, "Symbol", 1, ff * lineRatio / 3, fBold, fItalic, fUnder, fStrike, fWidth)
                topY = startY - innerDesc - sc
                bottomY = startY + innerAsc - ff * lineRatio / 3 * modMain.pubLogPixelsY / 72 - sc
                midY = (topY + bottomY) / 2

                ' The pieces are placed top, middle and bottom at startX. The pen position after
                ' the bottom piece gives innerX, where the content begins.
                If openChar <> 0 Then
                    If openFit Then
                        dummyTag = "\\pltx\dmy\"
                    Else
                        dummyTag = Nothing
                    End If
                    MoveToEx2(hdc_ref, startX, topY)
                    outByte(0) = CByte(openChar)
                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                    MoveToEx2(hdc_ref, startX, midY)
                    ' The vertical bar code 239 has no separate pieces, so the same byte is
                    ' written three times.
                    If openChar <> 239 Then
                        outByte(0) = CByte(openChar + 1)
                    End If
                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                    MoveToEx2(hdc_ref, startX, bottomY)
                    If openChar <> 239 Then
                        outByte(0) = CByte(openChar + 2)
                    End If
                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                    GetCurrentPositionEx2(hdc_ref, curPos)
                    innerX = curPos(0)
                Else
                    innerX = startX
                End If

                ' The closing bracket is placed at innerX + innerW, so the measured content width
                ' lies between the two brackets; endX is where the text after the tag continues.
                If closeChar <> 0 Then
                    If closeFit Then
                        dummyTag = "\\pltx\dmy\"
                    Else
                        dummyTag = Nothing
                    End If
                    MoveToEx2(hdc_ref, innerX + innerW, topY)
                    outByte(0) = CByte(closeChar)
                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                    MoveToEx2(hdc_ref, innerX + innerW, midY)
                    If closeChar <> 239 Then
                        outByte(0) = CByte(closeChar + 1)
                    End If
                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                    MoveToEx2(hdc_ref, innerX + innerW, bottomY)
                    If closeChar <> 239 Then
                        outByte(0) = CByte(closeChar + 2)
                    End If
                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                    GetCurrentPositionEx2(hdc_ref, curPos)
                    endX = curPos(0)
                Else
                    endX = innerX + innerW
                End If
                ' pubNoUpdateY is held True only while the three-piece glyphs are written.
                modMain.pubNoUpdateY = False
            Else
                ' Tall content keeps the Symbol font at the normal size ff and fills the gaps
                ' between the top, middle and bottom pieces with repeated extension glyphs;
                ' pxPerPt times ff is the vertical step of one glyph.
                pxPerPt = modMain.pubLogPixelsY / 74
                SetFont(hdc, hdc_ref, 2, "Symbol", 1, ff, fBold, fItalic, fUnder, fStrike, fWidth)
                ' Only the first pass computes positions and writes the glyphs, which are queued
                ' in sctl; the second pass replays that queue up to the end marker.
                If hdc = 0 Then
                    If openChar <> 0 Then
                        If openFit Then
                            dummyTag = "\\pltx\dmy\"
                        Else
                            dummyTag = ""
                        End If
                        MoveToEx2(hdc_ref, startX, topY)
                        outByte(0) = CByte(openChar)
                        OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                        ' Braces use 239 as the extension glyph between pieces, because their
                        ' code+1 is the middle hook; the other brackets extend with their middle
                        ' piece.
                        If openChar = 236 Or openChar = 252 Then
                            outByte(0) = 239
                        ElseIf openChar <> 239 Then
                            outByte(0) = CByte(openChar + 1)
                        End If
                        ' Extension glyphs are added only when the content is at least three glyph
                        ' steps tall; otherwise the three pieces cover it.
                        If (innerDesc + innerAsc) / (pxPerPt * ff) >= 3 Then
                            ' A ratio below 6 leaves room for only one extension glyph, centred
                            ' between the top and middle pieces. Braces are nudged up by a third
                            ' of a step and the others down by a quarter of a step.
                            If lineRatio - 3 < 3 Then
                                If openChar = 236 Or openChar = 252 Then
                                    MoveToEx2(hdc_ref, startX, (topY + midY - pxPerPt * ff / 3) / 2 - 1)
                                Else
                                    MoveToEx2(hdc_ref, startX, (topY + midY + pxPerPt * ff / 4) / 2 - 1)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            Else
                                ' For taller content, extension glyphs are stacked one step apart
                                ' from just below the top piece. A final glyph at midY minus one
                                ' step closes any gap; the Do loop always writes at least one.
                                yPos = topY + pxPerPt * ff
                                Do
                                    MoveToEx2(hdc_ref, startX, yPos)
                                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                                    yPos = yPos + pxPerPt * ff
                                Loop While yPos < midY - pxPerPt * ff
                                MoveToEx2(hdc_ref, startX, midY - pxPerPt * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            End If
                        End If
                        ' The middle piece sits at midY; for braces this overwrites the 239 filler
                        ' byte with code+1.
                        MoveToEx2(hdc_ref, startX, midY)
                        If openChar <> 239 Then
                            outByte(0) = CByte(openChar + 1)
                        End If
                        OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                        If openChar = 236 Or openChar = 252 Then
                            outByte(0) = 239
                        ElseIf openChar <> 239 Then
                            outByte(0) = CByte(openChar + 1)
                        End If
                        ' The lower half repeats the upper-half filling between midY and bottomY,
                        ' with the offsets mirrored.
                        If (innerDesc + innerAsc) / (pxPerPt * ff) >= 3 Then
                            If lineRatio - 3 < 3 Then
                                If openChar = 236 Or openChar = 252 Then
                                    MoveToEx2(hdc_ref, startX, (midY + bottomY + pxPerPt * ff / 3) / 2 + 2)
                                Else
                                    MoveToEx2(hdc_ref, startX, (midY + bottomY - pxPerPt * ff / 4) / 2 + 2)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            Else
                                yPos = midY + pxPerPt * ff
                                Do
                                    MoveToEx2(hdc_ref, startX, yPos)
                                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                                    yPos = yPos + pxPerPt * ff
                                Loop While yPos < bottomY - pxPerPt * ff
                                MoveToEx2(hdc_ref, startX, bottomY - pxPerPt * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            End If
                        End If
                        MoveToEx2(hdc_ref, startX, bottomY)
                        If openChar <> 239 Then
                            outByte(0) = CByte(openChar + 2)
                        End If
                        OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                        ' The pen position after the bottom piece gives innerX, the content's left
                        ' edge.
                        GetCurrentPositionEx2(hdc_ref, curPos)
                        innerX = curPos(0)
                    Else
                        innerX = startX
                    End If

                    ' The closing side repeats the opening logic at x = innerX + innerW.
                    If closeChar <> 0 Then
                        If closeFit Then
                            dummyTag = "\\pltx\dmy\"
                        Else
                            dummyTag = Nothing
                        End If
                        MoveToEx2(hdc_ref, innerX + innerW, topY)
                        outByte(0) = CByte(closeChar)
                        OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                        If closeChar = 236 Or closeChar = 252 Then
                            outByte(0) = 239
                        ElseIf closeChar <> 239 Then
                            outByte(0) = CByte(closeChar + 1)
                        End If
                        If (innerDesc + innerAsc) / (pxPerPt * ff) >= 3 Then
                            If lineRatio - 3 < 3 Then
                                If closeChar = 236 Or closeChar = 252 Then
                                    MoveToEx2(hdc_ref, innerX + innerW, (topY + midY - pxPerPt * ff / 3) / 2 - 1)
                                Else
                                    MoveToEx2(hdc_ref, innerX + innerW, (topY + midY + pxPerPt * ff / 4) / 2 - 1)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            Else
                                yPos = topY + pxPerPt * ff
                                Do
                                    MoveToEx2(hdc_ref, innerX + innerW, yPos)
                                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                                    yPos = yPos + pxPerPt * ff
                                Loop While yPos < midY - pxPerPt * ff
                                MoveToEx2(hdc_ref, innerX + innerW, midY - pxPerPt * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            End If
                        End If
                        MoveToEx2(hdc_ref, innerX + innerW, midY)
                        If closeChar <> 239 Then
                            outByte(0) = CByte(closeChar + 1)
                        End If
                        OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                        If closeChar = 236 Or closeChar = 252 Then
                            outByte(0) = 239
                        ElseIf closeChar <> 239 Then
                            outByte(0) = CByte(closeChar + 1)
                        End If
                        If (innerDesc + innerAsc) / (pxPerPt * ff) >= 3 Then
                            If lineRatio - 3 < 3 Then
                                If closeChar = 236 Or closeChar = 252 Then
                                    MoveToEx2(hdc_ref, innerX + innerW, (midY + bottomY + pxPerPt * ff / 3) / 2 + 2)
                                Else
                                    MoveToEx2(hdc_ref, innerX + innerW, (midY + bottomY - pxPerPt * ff / 4) / 2 + 2)
                                End If
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            Else
                                yPos = midY + pxPerPt * ff
                                Do
                                    MoveToEx2(hdc_ref, innerX + innerW, yPos)
                                    OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                                    yPos = yPos + pxPerPt * ff
                                Loop While yPos < bottomY - pxPerPt * ff
                                MoveToEx2(hdc_ref, innerX + innerW, bottomY - pxPerPt * ff)
                                OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                            End If
                        End If
                        MoveToEx2(hdc_ref, innerX + innerW, bottomY)
                        If closeChar <> 239 Then
                            outByte(0) = CByte(closeChar + 2)
                        End If
                        OutOneByte2(hdc, hdc_ref, ptprev, outByte(0), CInt(tw), wp, dummyTag, fk, fontfactor)
                        GetCurrentPositionEx2(hdc_ref, curPos)
                        endX = curPos(0)
                    Else
                        endX = innerX + innerW
                    End If
                    ' The marker ends this tag's queued glyphs, so that the replay loop knows
                    ' where to stop.
                    sctl.AddStr(0, 0, "\\pltx\end\", 0, fk, False)
                Else
                    ' Queued glyph entries are played onto the real device until the marker is
                    ' next in the queue; the marker itself is then consumed so the next reader
                    ' starts after it.
                    With sctl
                        Do While .GetStr(False) <> "\\pltx\end\"
                            .PlayText(hdc)
                        Loop
                        .GetStr(True)
                    End With
                End If
            End If

            ' The caller's own font is restored for the text that follows the tag.
            SetFont(hdc, hdc_ref, fChar, fName, 1, ff, fBold, fItalic, fUnder, fStrike, fWidth)
            If Len(subMf.Caption) > 0 Then
                ' The first pass queues the content box as two points, the top-left with ascent
                ' and descent and the bottom-right, then moves the pen past the closing bracket.
                If hdc = 0 Then
                    sctl.AddStr2(innerX, startY, fk, innerAsc, innerDesc)
                    sctl.AddStr2(innerX + innerW, startY + innerAsc, fk, 0, 0)
                    MoveToEx2(hdc_ref, endX, startY)
                    Exit Sub
                End If
                ' The second pass reads the box back, makes it the child's outline as four corners
                ' and renders the inner caption into it; the render offsets are then reset to
                ' zero.
                sctl.PlayTextLine(rcLeft, rcTop, rcRight, rcBottom)
                With subMf
                    .ClearData()
                    .AddData(rcLeft, rcTop)
                    .AddData(rcRight, rcTop)
                    .AddData(rcRight, rcBottom)
                    .AddData(rcLeft, rcBottom)
                    .CalcPoints(False)
                    .Render(hdc, renderPts, renderTypes, renderCount, False)
                    .RenderOffsetX = 0
                    .RenderOffsetY = 0
                End With
            End If
        End If
    End Sub
End Class
