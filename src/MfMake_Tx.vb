' Renders a string marked up with angle-bracket tags for font, color, size, position, symbols,
' tabs, numbering, macros and inserted values. It works in one of two passes, chosen by the device
' handle passed to GTextOutEx2. With a zero handle the text is measured on a private Graphics
' built over pubBitmap1x1, wrapped at sctl.tw, and recorded into sctl through AddStr, AddLine and
' AddBatch. With a nonzero handle the same tag walk runs, but text is output by calling
' sctl.PlayText and device state is set with GDI calls. Macro definitions in pub_sdef and pub_ndef
' persist across calls unless PreserveDef is false, and a measuring call leaves its ending font,
' color and pen position in the tLast fields. Many tags pass their work to sibling helpers such as
' TabsTag, FracTag, OutGreek and NumberTag, handing over the running font size, line position and
' indent that this loop owns.
Partial Friend Class MfMake

    ''' <summary>
    ''' Walks outstr once, left to right, alternating between plain-text chunks and tags. phdc
    ''' selects the pass: zero means measure and record, any other value means output on that
    ''' device. fontfactor is the base font size before scaling by sc, and bWrap enables line
    ''' breaking at sctl.tw. Both exit paths reset the font through SetFont with mode 2 and dispose
    ''' the measuring Graphics. phdc is ByRef but is only copied into hdc, so the caller's handle is
    ''' never changed here.
    ''' </summary>
    Private Sub GTextOutEx2(ByRef phdc As Integer, ByVal outstr As String, ByVal fontfactor As Single, ByVal sc As Single, ByVal bWrap As Boolean)
        Dim line1 As String
        Dim lx1 As Single
        Dim divPoint(,) As Single
        Dim divBox() As Byte
        Dim divNo As Integer
        Dim hdc As Integer
        Dim fchorg As Integer
        Dim fTabW As Single
        Dim lposy As Single
        Dim FieldNoX() As Integer
        Dim FieldNoY() As Integer
        Dim pntmax As Integer
        Dim bBulletOn As Boolean
        Dim bNumberOn As Boolean
        Dim clw As Single
        Dim olddc As Integer
        Dim modemg As Integer
        Dim mode2 As Integer
        Dim vpe As Boolean
        Dim nIndent As Integer
        Dim nTmidCount As Integer
        Dim openchar As Boolean
        Dim lBreakPt As Integer
        Dim lBreakX As Single
        Dim pobj As MfMake
        Dim txMfDC As New MfCompDC
        Dim glsm0, npt, lnofs, l, ucode As Integer
        Dim i2, cont1, ltxtmp, bbname, outword, cNext, chf As String
        Dim code1(1) As Byte
        Dim bUnder, bBold, bItalic, bStrike As Boolean
        Dim TextOutFontName As String
        Dim ch0, ch1 As Short
        Dim FieldPoint(1) As Single
        Dim ExtPoint(1) As Single
        Dim ang, fsz, angf As Single
        Dim orgx1, orgy As Single
        Dim nVOfs As Integer
        Dim pasteDx, pasteDy As Single
        Dim nPos, nComma, pasteMode, mxc, ln0, ldef, tglinew, nBatch, elapsed As Integer
        Dim bWordBreak As Boolean
        Dim l0, nDepth, ls As Integer
        Dim sp1, sp2 As Integer
        Dim theMode As Integer
        Dim ch, nPlus As Integer
        Dim fWidth As Single
        Dim bPropOk As Boolean
        Dim sbf As New MfStringBuilder
        Dim sbf2 As New MfStringBuilder
        Dim inames, inames2 As String
        Dim bDone As Boolean
        Dim nLen, kk As Integer
        Dim nBatchLine As Integer
        ' Base point size read from PointStr. Only the BH and BHN tags use it, and only when
        ' FundType is "table", where each break step becomes fst0 * sc times the factor instead of
        ' a multiple of the font size.
        Dim fst0 As Single = Val(PointStr)
        ' Defaults for the bullet and numbering state. BULLET and NUMBER tags with parameters
        ' overwrite them, and because they are locals they last only for this call, so a list
        ' started in one call does not continue in the next. The Bullets value is itself tag
        ' markup, which BulletTag receives as it stands.
        Dim BulletChar As Single = 2.0
        Dim Bullets As String = "<Symbol><0xB7>"
        Dim numValue As Integer = 0
        Dim numWidth As Single = 3.0
        Dim numPrefix As String = ""
        ' numPrefix and numSuffix surround the number that NumberTag prints. A NUMBER tag whose
        ' third parameter contains "#" splits that parameter there: the text before the "#"
        ' becomes the prefix and the text after it the suffix.
        Dim numSuffix As String = "."

        ' Without PreserveDef, every call starts with no macros and with the default fraction line
        ' width and margins, so DEF tags and FRAC parameters from earlier calls are forgotten.
        ' With PreserveDef set, pub_sdef keeps the definitions and keeps growing across calls.
        If Not PreserveDef Then
            pub_sdef = Nothing
            pub_ndef = 0
            Frac_LineWidth = 0.5
            Frac_XMargin = 15
            Frac_YMargin = 10
        End If

        ' Device setup happens only in the drawing pass. The previous alignment, background mode
        ' and background color returned by the GDI setters are kept in olddc, modemg and mode2 so
        ' the justified early exit and the normal end can put them back.
        If phdc <> 0 Then
            hdc = phdc
            olddc = SetTextAlign(hdc, 0)
            ' When pubTransparentIfFilled is set and the object's FillStyle is above 1, the
            ' background mode is forced to 1 (TRANSPARENT in GDI) so text does not paint a box
            ' over the fill. Otherwise the object's own m_BkMode is used.
            If pubTransparentIfFilled Then
                If FillStyle > 1 Then
                    modemg = SetBkMode(hdc, 1)
                Else
                    modemg = SetBkMode(hdc, m_BkMode)
                End If
            Else
                modemg = SetBkMode(hdc, m_BkMode)
            End If
            mode2 = SetBkColor(hdc, m_BkColor)
        End If

        ' The starting attributes are copied from m_Font into locals because tags change them
        ' freely, and no tag handler here writes back to m_Font. A GDI vertical font gets the "@"
        ' prefix that GDI uses for vertical face names.
        With m_Font
            bBold = .Bold
            bItalic = .Italic
            bUnder = .Underline
            bStrike = .Strikeout
            If .GdiVerticalFont Then
                TextOutFontName = "@" & .Name
            Else
                TextOutFontName = .Name
            End If
            ch0 = .GdiCharSet
        End With

        ' LastFontFactor keeps the unscaled size. From here on fontfactor holds the scaled size:
        ' for example 12 with sc 2 becomes 24. Every line step, baseline shift and percentage tag
        ' below uses this scaled value.
        LastFontFactor = fontfactor
        fontfactor = sc * fontfactor
        TextOutColor = m_TextColor

        'Current background color and mode
        '----------------
        sp1 = m_BkColor
        ' sp1 and sp2 are the working background color and mode. BK tags set them and /BKCOL
        ' returns them to the object's values. PASTE reapplies them after rendering a child, and
        ' the measuring pass turns them into tLastBkColor at the end.
        sp2 = m_BkMode
        ' tglinew is the wrap limit, in the same units as the pen x position. A piece of text
        ' moves to the next line when its right edge passes this limit, unless the piece starts at
        ' x 0.
        tglinew = CInt(sctl.tw)
        ' ang is the current font size and angf its ratio to the starting size, where 1 means
        ' unchanged. SUP, SUB, SMALL, BIG and FSIZE scale both: ang 24 under SUP becomes 16 and
        ' angf becomes 2/3. angf is passed to every AddStr, and at a line break a value other than
        ' 1 makes the code keep the current vertical offset.
        ang = fontfactor
        angf = 1

        'Create the graphics used to measure the text
        txMfDC.g = Graphics.FromImage(pubBitmap1x1)
        ' Measuring happens on a Graphics over a 1x1 bitmap, so nothing visible is drawn there.
        ' Anti-aliased hinting is set so that measured widths follow that rendering mode. The
        ' Graphics is disposed before both returns, so any new exit path has to dispose it too.
        txMfDC.g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        'Set default font
        '------------------
        SetFont(hdc, txMfDC, ch0, TextOutFontName, 0, ang, bBold, bItalic, bUnder, bStrike, clw)

        ' The starting pen y depends on the charset. With charset 128, text starts at y 0.
        ' Otherwise the pen is offset by -fontfactor * FontBaseline / 100: fontfactor 24 and
        ' FontBaseline 10 give y -2.4. Every later font switch between charset 128 and another
        ' charset moves y by the same amount, so baselines stay aligned.
        If ch0 = 128 Then
            MoveToEx2(txMfDC, 0, 0)
        Else
            MoveToEx2(txMfDC, 0, -fontfactor * FontBaseline / 100)
        End If
        ' Only the measuring pass sets these values. fchorg is the rounded width of "2" in the
        ' starting font and is the unit for TAB, LTEXT, INDENT and the TabsTag widths;
        ' LastTabWidth exposes it. LastBreakHeight is the measured height divided by sc, so it is
        ' in unscaled units.
        If hdc = 0 Then
            'Get the character width of the current font
            GetTextExtentPoint32(txMfDC, "2", 1, FieldPoint)
            fchorg = CInt(FieldPoint(0))
            sctl.fonth = FieldPoint(1)
            LastTabWidth = fchorg
            LastBreakHeight = FieldPoint(1) / sc
        End If

        'Create break character lists
        '---------------------------
        inames = "[0-9A-Za-z.']"
        ' inames is a Like pattern for characters that build a Latin word, which is then measured
        ' and wrapped as one unit. inames2 lists characters that may not begin a line: when one of
        ' them would overflow, it stays on the current line past the limit instead. DOBREAK
        ' removes characters from inames2 and NOBREAK adds them, but only for this call.
        inames2 = ")>]}" + ChrW(&H3015) + ChrW(&H3011) + ChrW(&HFF09) + ChrW(&H3009) + ChrW(&HFF3D) + ChrW(&HFF5D) + ChrW(&H300B) + ChrW(&H300D) + ChrW(&H300F) + ChrW(&H226B) + "、。ー､｡ｰ." + ",:;．，：；"

        'For a justified text, mark every space as <_>
        '------------------------------
        If (TextAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH Then
            ' For justified alignment, the text is rewritten before the main loop. An empty string
            ' exits here instead, after restoring the device state and disposing the Graphics,
            ' because the rewrite below reads outstr(nLen - 1).
            If String.IsNullOrEmpty(outstr) Then
                If hdc <> 0 AndAlso Not pubRenderMetafile Then
                    SetTextAlign(hdc, olddc)
                    SetBkMode(hdc, modemg)
                    SetBkColor(hdc, mode2)
                End If
                SetFont(hdc, txMfDC, 0, Nothing, 2, ang, bBold, bItalic, bUnder, bStrike, clw)
                txMfDC.g.Dispose()
                Exit Sub
            End If
            nLen = outstr.Length
            ' A trailing "<" is removed during the rewrite and appended again afterwards. This
            ' keeps it from raising the depth counter npt, which would otherwise stop a final
            ' space from being converted.
            If outstr(nLen - 1) = "<"c Then
                nLen = nLen - 1
                outstr = outstr.Substring(0, nLen)
                openchar = True
            End If
            ' vpe marks justified text for the rest of the call. BR, BH and the final line store
            ' their line end with AddLine of a negated x, and the wrap code can fall back to the
            ' position just before a run of <_> tags.
            vpe = True
            sbf.InitBuffer(1024, 1024)
            ' Both loops track tag depth the same way. When lstrlen agrees with the character
            ' count, the first loop only turns spaces outside tags into <_>. Otherwise the second
            ' loop also appends an empty tag "<>" after each character above 255, except the last
            ' one, which gives the wrap code a break point between such characters.
            If lstrlen(outstr) = nLen Then
                npt = 0
                ' npt counts how deep the scan is inside angle brackets, so spaces inside tag
                ' parameters such as "<FONT Arial>" are left alone. For example, "a b<B c>d e"
                ' becomes "a<_>b<B c>d<_>e".
                For l = 0 To nLen - 1
                    cont1 = CStr(outstr(l))
                    ch = AscW(cont1)
                    Select Case ch
                        Case 60
                            npt = npt + 1
                        Case 62
                            npt = npt - 1
                        Case Else
                            If npt = 0 Then
                                If ch = 32 Then
                                    cont1 = "<_>"
                                End If
                            End If
                    End Select
                    sbf.AddString(cont1)
                Next
            Else
                'Non ascii strings
                npt = 0
                For l = 0 To nLen - 1
                    cont1 = CStr(outstr(l))
                    ch = AscW(cont1)
                    Select Case ch
                        Case 60
                            npt = npt + 1
                        Case 62
                            npt = npt - 1
                        Case Else
                            If npt = 0 Then
                                If ch = 32 Then
                                    cont1 = "<_>"
                                ElseIf ch > 255 Then
                                    If l < nLen - 1 Then cont1 = cont1 & "<>"
                                End If
                            End If
                    End Select
                    sbf.AddString(cont1)
                Next
            End If
            If openchar Then
                outstr = sbf.Value & "<"
            Else
                outstr = sbf.Value
            End If
        End If

        ' Main scan. l is a 1-based index into outstr and glsm0 is its length. Both are updated
        ' when macro expansion, GETPROP, GETCELL, GETPARAM or GETCOMMENT rewrite outstr during the
        ' loop.
        glsm0 = Len(outstr)
        l = 1
        sbf.InitBuffer(1024, 1024)
        sbf2.InitBuffer(1024, 1024)
        lnofs = 0
        ' lnofs = 1 enables open-bracket handling when wrapping with bit 0 of WrapOption set. An
        ' open bracket at the start of a chunk then joins the following word, and a bracket left
        ' at a line end moves down with the next word. With lnofs = 0 the "npt = lnofs" test
        ' further down can never hold, because npt starts at 1.
        If bWrap Then
            If (WrapOption And 1) = 1 Then
                lnofs = 1
            End If
        End If
        Do While l <= glsm0
            'Collect the text up to the next control tag
            '----------------------------------
            cont1 = CStr(outstr(l - 1))
            ' Ordinary characters are buffered in sbf, and nothing is measured or output until a
            ' "<" arrives. Text after the last tag is therefore laid out only if the string ends
            ' with "<", which is why the justified rewrite keeps a trailing "<".
            If cont1 <> "<" Then
                sbf.AddString(cont1)
            Else
                ' A "<" first flushes the buffered chunk, and mxc is the chunk's length. A zero
                ' length means this tag directly follows another tag, which the <_> run counting
                ' below relies on.
                mxc = sbf.Length
                If mxc <> 0 Then
                    With sctl
                        If hdc <> 0 Then
                            'Draw the batched text on the device
                            '-----------------------------------------
                            nBatch = .GetNumBatch()
                            ' GetNumBatch returns a count, and PlayText is called that many times.
                            ' The measuring pass records these counts with AddBatch, and the
                            ' drawing pass does no measuring or wrapping of its own.
                            nBatchLine = nBatch
                            For npt = 1 To nBatchLine
                                .PlayText(hdc)
                            Next
                        Else
                            ' Measuring pass. The chunk is split into Latin words, collected in
                            ' chf, and single other characters, held in i2. Each piece is drawn on
                            ' the measuring Graphics to advance the pen, then either appended to
                            ' sbf2 if it fits or made to end the line if it does not. orgx1 and
                            ' orgy hold where the current line's stored text begins.
                            nBatch = 0
                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                            orgx1 = FieldPoint(0)
                            orgy = FieldPoint(1)

                            chf = ""
                            sbf2.SetNullString()

                            ' The loop takes one step past the end of the chunk. On that last step
                            ' the else branch measures and stores a word still collecting in chf.
                            mxc = mxc + 1
                            npt = 1
                            Do
                                i2 = sbf.MidStr(npt, 1)
                                ' Letters, digits, "." and "'" extend the current word and are not
                                ' measured one by one, so a word such as "3.14" or "don't" is kept
                                ' whole when it wraps.
                                If i2 Like inames Then
                                    'Alphanumeric character
                                    chf = chf & i2
                                    i2 = ""
                                ElseIf (i2 Like "[(<{[]") AndAlso npt = lnofs Then
                                    'Open brace at the line head
                                    chf = chf & i2
                                    i2 = ""
                                Else
                                    ' A space or hyphen is added to the end of the word before it,
                                    ' so the break falls after it; "well-" is measured together
                                    ' with its hyphen. Any other character ends the word and is
                                    ' handled on its own as i2 once the word is stored.
                                    If i2 = " " OrElse i2 = "-" Then
                                        'White space and hyphen
                                        chf = chf & i2
                                        i2 = ""
                                    End If

                                    'Print the Latin word
                                    '---------------------------------------------
                                    ln0 = Len(chf)
                                    ' The word's width is found by drawing it on the measuring
                                    ' Graphics and reading the pen before and after. lx1 is its
                                    ' left edge, and FieldPoint(0) after TextOut is its right
                                    ' edge.
                                    If ln0 <> 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        lx1 = FieldPoint(0)
                                        TextOut(txMfDC, 0, 0, chf, lstrlen(chf))
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)

                                        ' A word stays on the line when it starts at x 0, so a
                                        ' word wider than the whole line is still placed; when its
                                        ' right edge is within tglinew; or when wrapping is off.
                                        If lx1 = 0 OrElse FieldPoint(0) <= tglinew OrElse Not bWrap Then
                                            sbf2.AddString(chf)
                                        Else
                                            'The word passes the line end: store the line and break
                                            '-------------------------------------------
                                            bDone = False
                                            ' With bracket handling on, an open bracket at the end
                                            ' of the stored line is carried down with the word. kk
                                            ' counts the bracket plus the spaces before it. For
                                            ' "abc (", kk is 2, "abc" is stored, the line ends at
                                            ' lx1 minus the width of " (", and chf becomes "("
                                            ' followed by the word with its leading spaces
                                            ' removed.
                                            ldef = sbf2.Length
                                            If lnofs = 1 AndAlso ldef > 0 Then
                                                If sbf2.RightStr(1) Like "[(<{[]" Then
                                                    ' When the bracket is the only stored text, it is
                                                    ' stored alone on the current line and is not
                                                    ' carried down.
                                                    If ldef = 1 Then
                                                        .AddStr(orgx1, orgy, sbf2.RightStr(1), 0, angf, False)
                                                        .AddLine(lx1)
                                                    Else
                                                        'Skip the spaces at the end of sbf2
                                                        kk = 1
                                                        Do Until ldef - kk = 0 OrElse sbf2.MidStr(ldef - kk, 1) <> " "
                                                            kk += 1
                                                        Loop
                                                        .AddStr(orgx1, orgy, sbf2.LeftStr(ldef - kk), 0, angf, False)
                                                        GetTextExtentPoint32(txMfDC, sbf2.RightStr(kk), kk, ExtPoint)
                                                        .AddLine(lx1 - ExtPoint(0))
                                                        'Move the open brace to the head of the word
                                                        chf = sbf2.RightStr(1) & LTrim(chf)
                                                    End If
                                                    bDone = True
                                                End If
                                            End If

                                            ' When no bracket was carried, the line is stored
                                            ' without its trailing spaces. kk counts those spaces,
                                            ' and their measured width is subtracted from lx1 so
                                            ' the recorded line end is at the last visible
                                            ' character. For example, "go  " stores "go" and ends
                                            ' two space-widths left of lx1.
                                            If Not bDone Then
                                                ' In justified text the spaces have become <_> tags,
                                                ' so sbf2 can be empty when the overflowing word
                                                ' follows a run of them. In that case DecrementStr
                                                ' is called with the run length lBreakPt, and the
                                                ' line ends at lBreakX, the pen x taken before the
                                                ' first <_> of the run.
                                                If vpe Then
                                                    If sbf2.Length > 0 Then
                                                        kk = 0
                                                        ldef = sbf2.Length
                                                        Do Until ldef - kk = 0 OrElse sbf2.MidStr(ldef - kk, 1) <> " "
                                                            kk += 1
                                                        Loop
                                                        If kk > 0 Then
                                                            .AddStr(orgx1, orgy, sbf2.LeftStr(sbf2.Length - kk), 0, angf, False)
                                                            GetTextExtentPoint32(txMfDC, sbf2.RightStr(kk), kk, ExtPoint)
                                                            .AddLine(lx1 - ExtPoint(0))
                                                        Else
                                                            .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                            .AddLine(lx1)
                                                        End If
                                                    ElseIf lBreakPt > 0 Then
                                                        .DecrementStr(lBreakPt)
                                                        .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                        .AddLine(lBreakX)
                                                    Else
                                                        .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                        .AddLine(lx1)
                                                    End If
                                                Else
                                                    kk = 0
                                                    ldef = sbf2.Length
                                                    Do Until ldef - kk = 0 OrElse sbf2.MidStr(ldef - kk, 1) <> " "
                                                        kk += 1
                                                    Loop
                                                    If kk > 0 Then
                                                        .AddStr(orgx1, orgy, sbf2.LeftStr(sbf2.Length - kk), 0, angf, False)
                                                        GetTextExtentPoint32(txMfDC, sbf2.RightStr(kk), kk, ExtPoint)
                                                        .AddLine(lx1 - ExtPoint(0))
                                                    Else
                                                        .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                        .AddLine(lx1)
                                                    End If
                                                End If
                                            End If
                                            ' sbf2 starts over for the new line, and nBatch counts
                                            ' the strings stored so far, to be passed to AddBatch.
                                            sbf2.SetNullString()
                                            nBatch += 1

                                            'Move to the next line
                                            '-----------------------------------------------
                                            If angf = 1 Then
                                                nVOfs = 0
                                            Else
                                                ' While the font is scaled (angf not 1), nVOfs keeps
                                                ' the pen's current offset from the line position,
                                                ' so a superscript that wraps stays raised on the
                                                ' next line. At the normal size, the new line sits
                                                ' exactly on lposy.
                                                nVOfs = CInt(FieldPoint(1) - lposy)
                                            End If
                                            ' lposy steps by fontfactor * BreakHeight: 24 * 1.5
                                            ' gives 36. For charsets other than 128, the same
                                            ' baseline offset used at the start is applied to the
                                            ' new y.
                                            lposy += fontfactor * BreakHeight
                                            If ch0 = 128 Then
                                                FieldPoint(1) = lposy + nVOfs
                                            Else
                                                FieldPoint(1) = lposy - fontfactor * FontBaseline / 100 + nVOfs
                                            End If
                                            ' The new line starts at the indent. The overflowing
                                            ' word is drawn again there to advance the pen and
                                            ' becomes the first stored text, except a lone space,
                                            ' which is dropped so the line does not start with a
                                            ' blank.
                                            MoveToEx2(txMfDC, nIndent, FieldPoint(1))
                                            orgx1 = nIndent
                                            orgy = FieldPoint(1)
                                            If chf <> " " Then
                                                TextOut(txMfDC, 0, 0, chf, lstrlen(chf))
                                                sbf2.AddString(chf)
                                            End If
                                        End If
                                    End If
                                    chf = ""
                                End If

                                ' Any character that is not part of a word, such as symbols,
                                ' brackets or characters outside Latin text, is measured on its
                                ' own, so each one is a possible break point.
                                If Len(i2) <> 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    lx1 = FieldPoint(0)
                                    TextOut(txMfDC, 0, 0, i2, lstrlen(i2))
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)

                                    'Characters that may not begin a line
                                    '--------------------
                                    bWordBreak = False
                                    ' A character listed in inames2 is never moved to a new line;
                                    ' it is kept past the limit instead. The flag is computed only
                                    ' when wrapping is on.
                                    If bWrap Then
                                        bWordBreak = inames2.IndexOf(i2, StringComparison.Ordinal) >= 0

                                        'Combine a pair of such characters
                                        '-----------------------------------
                                        If bWordBreak Then
                                            ' Two such characters in a row are joined, so ")," is
                                            ' kept on the line as one piece. The lookahead reads
                                            ' the next character of sbf and skips it by advancing
                                            ' npt.
                                            If npt + 1 <= mxc Then
                                                cNext = sbf.MidStr(npt + 1, 1)
                                                If inames2.IndexOf(cNext, StringComparison.Ordinal) >= 0 Then
                                                    i2 = i2 & cNext
                                                    npt = npt + 1
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' This is the same fit test as for words, plus the rule that a
                                    ' character listed in inames2 always stays.
                                    If lx1 = 0 OrElse FieldPoint(0) <= tglinew OrElse Not bWrap OrElse bWordBreak Then
                                        sbf2.AddString(i2)
                                    Else
                                        ' Bracket carry works as it does for words, except that
                                        ' the bracket is put in front of the single character i2
                                        ' instead of a word.
                                        bDone = False
                                        ldef = sbf2.Length
                                        If lnofs = 1 AndAlso ldef > 0 Then
                                            If sbf2.RightStr(1) Like "[(<{[]" Then
                                                If ldef = 1 Then
                                                    .AddStr(orgx1, orgy, sbf2.RightStr(1), 0, angf, False)
                                                    .AddLine(lx1)
                                                Else
                                                    kk = 1
                                                    Do Until ldef - kk = 0 OrElse sbf2.MidStr(ldef - kk, 1) <> " "
                                                        kk += 1
                                                    Loop
                                                    .AddStr(orgx1, orgy, sbf2.LeftStr(ldef - kk), 0, angf, False)
                                                    GetTextExtentPoint32(txMfDC, sbf2.RightStr(kk), kk, ExtPoint)
                                                    .AddLine(lx1 - ExtPoint(0))
                                                    i2 = sbf2.RightStr(1) & i2
                                                End If
                                                bDone = True
                                            End If
                                        End If

                                        If Not bDone Then
                                            If vpe Then
                                                If sbf2.Length > 0 Then
                                                    kk = 0
                                                    ldef = sbf2.Length
                                                    Do Until ldef - kk = 0 OrElse sbf2.MidStr(ldef - kk, 1) <> " "
                                                        kk += 1
                                                    Loop
                                                    If kk > 0 Then
                                                        .AddStr(orgx1, orgy, sbf2.LeftStr(sbf2.Length - kk), 0, angf, False)
                                                        GetTextExtentPoint32(txMfDC, sbf2.RightStr(kk), kk, ExtPoint)
                                                        .AddLine(lx1 - ExtPoint(0))
                                                    Else
                                                        .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                        .AddLine(lx1)
                                                    End If
                                                ElseIf lBreakPt > 0 Then
                                                    .DecrementStr(lBreakPt)
                                                    .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                    .AddLine(lBreakX)
                                                Else
                                                    .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                    .AddLine(lx1)
                                                End If
                                            Else
                                                kk = 0
                                                ldef = sbf2.Length
                                                Do Until ldef - kk = 0 OrElse sbf2.MidStr(ldef - kk, 1) <> " "
                                                    kk += 1
                                                Loop
                                                If kk > 0 Then
                                                    .AddStr(orgx1, orgy, sbf2.LeftStr(sbf2.Length - kk), 0, angf, False)
                                                    GetTextExtentPoint32(txMfDC, sbf2.RightStr(kk), kk, ExtPoint)
                                                    .AddLine(lx1 - ExtPoint(0))
                                                Else
                                                    .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                                    .AddLine(lx1)
                                                End If
                                            End If
                                        End If
                                        sbf2.SetNullString()
                                        nBatch += 1

                                        'Move to the next line
                                        '-----------------------------------------------
                                        If angf = 1 Then
                                            nVOfs = 0
                                        Else
                                            nVOfs = CInt(FieldPoint(1) - lposy)
                                        End If
                                        lposy += fontfactor * BreakHeight
                                        If ch0 = 128 Then
                                            FieldPoint(1) = lposy + nVOfs
                                        Else
                                            FieldPoint(1) = lposy - fontfactor * FontBaseline / 100 + nVOfs
                                        End If
                                        MoveToEx2(txMfDC, nIndent, FieldPoint(1))
                                        orgx1 = nIndent
                                        orgy = FieldPoint(1)
                                        ' The overflowing character is redrawn at the start of the
                                        ' new line to advance the pen, and is stored as the new
                                        ' line's first text.
                                        TextOut(txMfDC, 0, 0, i2, lstrlen(i2))
                                        sbf2.AddString(i2)
                                    End If
                                End If
                                npt += 1
                            Loop While npt <= mxc
                            ' Whatever remains of the last line is stored. AddBatch then records
                            ' how many strings this chunk produced, which is the count the drawing
                            ' pass later reads back through GetNumBatch.
                            If sbf2.Length <> 0 Then
                                .AddStr(orgx1, orgy, sbf2.Value, 0, angf, False)
                                nBatch += 1
                            End If
                            .AddBatch(nBatch)
                        End If
                    End With
                End If

                'Reset buffer
                '-------------
                sbf.SetNullString()

                '========================
                '***Control tag***
                '========================
                outword = line1
                ' Clearing sbf just before this means that text which tag handlers add to it (GT,
                ' LT, DATE, PAGE, CALC results and others) becomes the start of the next chunk and
                ' is laid out with the text that follows. outword keeps the previous tag's text so
                ' a <_> directly after another <_> can be recognized.
                line1 = ""
                ' The tag ends at the ">" that matches its "<", counting nested brackets, so "<A
                ' <B> C>" yields line1 "A <B> C". If the string ends first, line1 is emptied and
                ' the tag behaves as "<>".
                nDepth = 1
                Do
                    l += 1
                    cont1 = Mid(outstr, l, 1)
                    If Len(cont1) = 0 Then
                        line1 = ""
                        Exit Do
                    End If
                    ch = AscW(cont1)
                    If ch = AscW(">"c) Then
                        If nDepth = 1 Then Exit Do
                        nDepth -= 1
                    ElseIf ch = AscW("<"c) Then
                        nDepth += 1
                    End If
                    line1 &= cont1
                Loop

                ' i2 is the upper-case form used for matching. line1 keeps the original spelling,
                ' which is read by the Greek tags (for letter case), FONT (face name), DEF (macro
                ' body), OVW, BULLET, NUMBER and DAGGER.
                i2 = UCase(line1)
                'If the tag begins with a defined macro name, replace it with its text
                '-------------------------------------------------------------
                ltxtmp = i2 & " "
                ' Macro expansion. The tag plus a space is compared with the start of each
                ' definition, newest first, so a later DEF of the same name wins. On a match,
                ' outstr becomes the body followed by the text after the tag, l is set so that the
                ' final l += 1 resumes at 1, and i2 = "0" makes the Select below do nothing. With
                ' "<DEF HI Hello>" followed by "<hi>", the key "HI " matches and scanning
                ' continues with "Hello".
                ls = Len(ltxtmp)
                For l0 = pub_ndef - 1 To 0 Step -1
                    If Strings.Left(pub_sdef(l0), ls) = ltxtmp Then
                        outstr = Mid(pub_sdef(l0), ls + 1) & Mid(outstr, l + 1)
                        l = 0
                        glsm0 = Len(outstr)
                        i2 = "0"
                        Exit For
                    End If
                Next

                'Count repeated <_> tags
                '--------------------
                If i2 = "_" Then
                    ' lBreakPt counts consecutive <_> tags with no text between them: the previous
                    ' tag was "_" and no chunk was flushed. Any other tag resets it to 0. The
                    ' first tag of a run records lBreakX. Each tag stores a "<_>" marker and
                    ' advances the pen by one space.
                    If outword = "_" AndAlso mxc = 0 Then
                        lBreakPt += 1
                    Else
                        lBreakPt = 1
                    End If
                    If hdc <> 0 Then
                        sctl.PlayText(hdc)
                    Else
                        If lBreakPt = 1 Then
                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                            lBreakX = FieldPoint(0)
                        End If
                        sctl.AddStr(0, 0, "<_>", 0, angf, False)
                        TextOut(txMfDC, 0, 0, " ", 1)
                    End If
                Else
                    lBreakPt = 0
                End If

                ' Tags are dispatched on their first letter, then matched by exact name or a Like
                ' pattern. A tag that matches no case is ignored, so misspelled tags disappear
                ' silently.
                Select Case Strings.Left(i2, 1)
                    ' An empty tag "<>", such as the ones inserted between wide characters in
                    ' justified text, stores a "<_>" marker without moving the pen. It does not
                    ' take part in the lBreakPt run counting.
                    Case ""
                        If hdc <> 0 Then
                            sctl.PlayText(hdc)
                        Else
                            sctl.AddStr(0, 0, "<_>", 0, angf, False)
                        End If

                    ' "<0xNN>" outputs one byte code and "<0UNNNN>" one UTF-16 code unit. Both are
                    ' measured, wrapped and stored with Nothing as the text and the code as the
                    ' separate argument, and the drawing pass only calls PlayText for them.
                    Case "0"
                        ' Val with an "&H" prefix parses hexadecimal, so "<0x41>" gives 65. CByte
                        ' throws OverflowException for values above 255, such as "<0x141>".
                        If i2.StartsWith("0X", StringComparison.Ordinal) Then
                            If hdc <> 0 Then
                                sctl.PlayText(hdc)
                            Else
                                'Get the 8bit character code after "0x"
                                '----------------------------------------------------
                                code1(0) = CByte(Val("&H" & Mid(i2, 3)))
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                lx1 = FieldPoint(0)
                                TextOutNum(txMfDC, 0, 0, code1(0), 1)
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                ' If the code does not fit, only AddLine ends the line. sbf2
                                ' already went out with the chunk before this tag, so there is no
                                ' pending text to split. After the line advance, the code is drawn
                                ' and stored at the indent.
                                If lx1 = 0 Or FieldPoint(0) <= tglinew Or Not bWrap Then
                                    sctl.AddStr(lx1, FieldPoint(1), Nothing, code1(0), angf, False)
                                Else
                                    sctl.AddLine(lx1)
                                    If angf = 1 Then
                                        nVOfs = 0
                                    Else
                                        nVOfs = CInt(FieldPoint(1) - lposy)
                                    End If
                                    lposy += fontfactor * BreakHeight
                                    If ch0 = 128 Then
                                        FieldPoint(1) = lposy + nVOfs
                                    Else
                                        FieldPoint(1) = lposy - fontfactor * FontBaseline / 100 + nVOfs
                                    End If
                                    MoveToEx2(txMfDC, nIndent, FieldPoint(1))
                                    TextOutNum(txMfDC, 0, 0, code1(0), 1)
                                    sctl.AddStr(nIndent, FieldPoint(1), Nothing, code1(0), angf, False)
                                End If
                            End If
                        ElseIf i2.StartsWith("0U", StringComparison.Ordinal) Then
                            If hdc <> 0 Then
                                sctl.PlayText(hdc)
                            Else
                                'Get the 16bit character code after "0U"
                                '------------------------------------------------
                                ucode = CInt(Val("&H" & Mid(i2, 3)))
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                lx1 = FieldPoint(0)
                                ' ChrW accepts 0 through 65535, so a value with more than four
                                ' hexadecimal digits throws.
                                TextOutW(txMfDC, 0, 0, ChrW(ucode), 1)
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                If lx1 = 0 Or FieldPoint(0) <= tglinew Or Not bWrap Then
                                    sctl.AddStr(lx1, FieldPoint(1), Nothing, ucode, angf, False)
                                Else
                                    sctl.AddLine(lx1)
                                    If angf = 1 Then
                                        nVOfs = 0
                                    Else
                                        nVOfs = CInt(FieldPoint(1) - lposy)
                                    End If
                                    lposy += fontfactor * BreakHeight
                                    If ch0 = 128 Then
                                        FieldPoint(1) = lposy + nVOfs
                                    Else
                                        FieldPoint(1) = lposy - fontfactor * FontBaseline / 100 + nVOfs
                                    End If
                                    MoveToEx2(txMfDC, nIndent, FieldPoint(1))
                                    TextOutW(txMfDC, 0, 0, ChrW(ucode), 1)
                                    sctl.AddStr(nIndent, FieldPoint(1), Nothing, ucode, angf, False)
                                End If
                            End If
                        End If

                    ' Switching from a charset 128 font to Arial, which is given charset 0, moves
                    ' the pen by -fontfactor * FontBaseline / 100, the same offset that non-128
                    ' text received at the start.
                    Case "A"
                        If i2 = "ARIAL" Then
                            TextOutFontName = "Arial"
                            If hdc = 0 Then
                                If ch0 = 128 And FontBaseline <> 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                End If
                            End If
                            ch0 = 0
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                        ElseIf i2 = "ALPHA" Then
                            ' Greek tags choose the letter case from IsLowerCase applied to the
                            ' tag as written, because i2 is always upper case. OutGreek then
                            ' outputs the Latin key letter it receives, with the full font state
                            ' passed along.
                            If IsLowerCase(line1) Then i2 = "a" Else i2 = "A"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End If

                    Case "B"
                        ' BR ends the line. The measuring pass stores the line end, steps lposy,
                        ' returns x to the indent and outputs the next number or bullet. An
                        ' argument after BR replaces BreakHeight as the step factor: "<BR 2>" with
                        ' fontfactor 24 steps 48.
                        If i2.StartsWith("BR", StringComparison.Ordinal) Then
                            If i2 = "BR" OrElse i2 Like "BR[ +-]*" Then
                                'Line break
                                '----------
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    If angf = 1 Then
                                        nVOfs = 0
                                    Else
                                        nVOfs = CInt(FieldPoint(1) - lposy)
                                    End If
                                    ' In justified text the line end is stored as a negated x, the
                                    ' same form used for the final line, while wrapped lines store
                                    ' positive values.
                                    If vpe Then
                                        sctl.AddLine(-FieldPoint(0))
                                    Else
                                        sctl.AddLine(FieldPoint(0))
                                    End If
                                    i2 = Trim(Mid(i2, 3))
                                    If Len(i2) <> 0 Then
                                        lposy = lposy + fontfactor * Eval(i2).Real
                                    Else
                                        lposy += fontfactor * BreakHeight
                                    End If
                                    If ch0 = 128 Then
                                        FieldPoint(1) = lposy + nVOfs
                                    Else
                                        FieldPoint(1) = lposy - fontfactor * FontBaseline / 100 + nVOfs
                                    End If
                                    FieldPoint(0) = nIndent
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    ' numValue advances only in the measuring pass. The drawing
                                    ' pass calls NumberTag with the value unchanged.
                                    If bNumberOn Then
                                        numValue += 1
                                        NumberTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, numPrefix, numSuffix, numValue, numWidth, fchorg, sc)
                                    End If
                                    If bBulletOn Then
                                        BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                                    End If
                                Else
                                    ' Only the drawing pass appends "<BR>" to sCopyFaceText, and
                                    ' only when bCopyFaceText is set.
                                    If bCopyFaceText Then sCopyFaceText &= "<BR>"
                                    If bNumberOn Then
                                        NumberTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, numPrefix, numSuffix, numValue, numWidth, fchorg, sc)
                                    End If
                                    If bBulletOn Then
                                        BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                                    End If
                                End If
                            ElseIf i2 = "BRN" OrElse i2 Like "BRN[ +-]*" Then
                                'Line break without justification mark
                                '------------------------------------
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    If angf = 1 Then
                                        nVOfs = 0
                                    Else
                                        nVOfs = CInt(FieldPoint(1) - lposy)
                                    End If
                                    ' BRN is BR without the justified form: the line end is always
                                    ' stored as a positive x. The spacing argument starts after
                                    ' "BRN", which is why Mid starts at 4.
                                    sctl.AddLine(FieldPoint(0))
                                    i2 = Trim(Mid(i2, 4))
                                    If Len(i2) <> 0 Then
                                        lposy = lposy + fontfactor * Eval(i2).Real
                                    Else
                                        lposy += fontfactor * BreakHeight
                                    End If
                                    If ch0 = 128 Then
                                        FieldPoint(1) = lposy + nVOfs
                                    Else
                                        FieldPoint(1) = lposy - fontfactor * FontBaseline / 100 + nVOfs
                                    End If
                                    FieldPoint(0) = nIndent
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    If bNumberOn Then
                                        numValue += 1
                                        NumberTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, numPrefix, numSuffix, numValue, numWidth, fchorg, sc)
                                    End If
                                    If bBulletOn Then
                                        BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                                    End If
                                Else
                                    If bNumberOn Then
                                        NumberTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, numPrefix, numSuffix, numValue, numWidth, fchorg, sc)
                                    End If
                                    If bBulletOn Then
                                        BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                                    End If
                                End If
                            End If
                        ElseIf i2.StartsWith("BULLET ", StringComparison.Ordinal) Then
                            ' "BULLET ..." with parameters. A trailing " ON" or ",ON" turns
                            ' bullets on for later breaks and is cut from line1. In the measuring
                            ' pass, the text after "BULLET " gives the bullet size and then the
                            ' bullet markup, each optional and read in that order. A bullet is
                            ' output at once in both passes.
                            If Strings.Right(i2, 3) Like "[ ,]ON" Then
                                bBulletOn = True
                                line1 = Strings.Left(line1, Len(line1) - 3)
                            End If
                            If hdc = 0 Then
                                line1 = Trim(Mid(line1, 8))
                                If IsParam(line1) Then BulletChar = GetParamLine(line1, ",")
                                If IsParam(line1) Then Bullets = GetParamString(line1, ",")
                            End If
                            BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                        ElseIf i2.StartsWith("BH", StringComparison.Ordinal) Then
                            If i2 = "BH" OrElse i2 Like "BH[ +-]*" Then
                                'Line break by a height factor
                                '------------------------------------
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    If angf = 1 Then
                                        nVOfs = 0
                                    Else
                                        nVOfs = CInt(FieldPoint(1) - lposy)
                                    End If
                                    If vpe Then
                                        sctl.AddLine(-FieldPoint(0))
                                    Else
                                        sctl.AddLine(FieldPoint(0))
                                    End If
                                    i2 = Trim(Mid(i2, 3))
                                    If FundType = "table" Then
                                        If Len(i2) <> 0 Then
                                            lposy = lposy + Eval(i2).Real * fst0 * sc
                                        Else
                                            lposy += fst0 * sc
                                        End If
                                    ElseIf Len(i2) <> 0 Then
                                        lposy = lposy + fontfactor * BreakHeight * Eval(i2).Real
                                    Else
                                        lposy += fontfactor * BreakHeight
                                    End If
                                    FieldPoint(0) = nIndent
                                    FieldPoint(1) = lposy + nVOfs
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                End If
                            ElseIf i2 = "BHN" OrElse i2 Like "BHN[ +-]*" Then
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    If angf = 1 Then
                                        nVOfs = 0
                                    Else
                                        nVOfs = CInt(FieldPoint(1) - lposy)
                                    End If
                                    ' BHN is BH with the line end always stored as a positive x.
                                    sctl.AddLine(FieldPoint(0))
                                    i2 = Trim(Mid(i2, 4))
                                    If FundType = "table" Then
                                        If Len(i2) <> 0 Then
                                            lposy = lposy + Eval(i2).Real * fst0 * sc
                                        Else
                                            lposy += fst0 * sc
                                        End If
                                    ElseIf Len(i2) <> 0 Then
                                        lposy = lposy + fontfactor * BreakHeight * Eval(i2).Real
                                    Else
                                        lposy += fontfactor * BreakHeight
                                    End If
                                    FieldPoint(0) = nIndent
                                    FieldPoint(1) = lposy + nVOfs
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                End If
                            End If
                        Else
                            ' BK tags set the working background, where sp2 = 2 is OPAQUE and 1 is
                            ' TRANSPARENT for SetBkMode. The drawing pass applies them at once.
                            ' The measuring pass only keeps sp1 and sp2 for the helper calls and
                            ' for tLastBkColor.
                            If i2.StartsWith("BK", StringComparison.Ordinal) Then
                                'Background color and mode
                                '-------------------------
                                Select Case i2
                                    Case "BKRED"
                                        sp1 = 255
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKBLUE"
                                        sp1 = 16711680
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKGREEN"
                                        sp1 = 32768
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKYELLOW"
                                        sp1 = 65535
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKBLACK"
                                        sp1 = 0
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKWHITE"
                                        sp1 = 16777215
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKCYAN"
                                        sp1 = 16776960
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKMAGENTA"
                                        sp1 = 16711935
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKGRAY"
                                        sp1 = 8421504
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKLGREEN"
                                        sp1 = 65280
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKLGRAY"
                                        sp1 = 12632256
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKDGRAY"
                                        sp1 = 4210752
                                        sp2 = 2
                                        If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                    Case "BKNULL"
                                        sp2 = 1
                                        If hdc <> 0 Then SetBkMode(hdc, 1)
                                    Case Else
                                        ' BKCOL0X takes a hexadecimal color. The "&" suffix makes
                                        ' Val read it as a Long, so a four-digit value such as
                                        ' FFFF is not read as a negative 16-bit number:
                                        ' "<BKCOL0XFF0000>" gives 16711680.
                                        If i2.StartsWith("BKCOL0X", StringComparison.Ordinal) Then
                                            sp1 = CInt(Val("&H" & Mid(i2, 8) & "&"))
                                            sp2 = 2
                                            If hdc <> 0 Then SetBkMode(hdc, 2) : SetBkColor(hdc, sp1)
                                        End If
                                End Select
                            End If

                            ' BK tags reach this second Select too, but they match none of its
                            ' cases.
                            Select Case i2
                                Case "B"
                                    'Bold type
                                    '----------------------
                                    bBold = True
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                    If outPPT <> 0 Then
                                        sctl.Bold = True
                                    End If
                                Case "BETA"
                                    If IsLowerCase(line1) Then i2 = "b" Else i2 = "B"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                ' BIG multiplies the size by 3/2 and moves y up by a third of the
                                ' new size; /BIG reverses both. At ang 24, BIG gives 36 with y -
                                ' 12, and /BIG moves y + 12 before returning ang to 24.
                                Case "BIG"
                                    'Bigger font size
                                    '----------------
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    ang = ang * 3 / 2
                                    angf = angf * 3 / 2
                                    FieldPoint(1) = FieldPoint(1) - ang * 4 / 12
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                Case "BLUE"
                                    TextOutColor = ColorTranslator.ToOle(Color.Blue)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then
                                            EPSSetColor(TextOutColor)
                                        End If
                                    End If
                                Case "BLACK"
                                    TextOutColor = ColorTranslator.ToOle(Color.Black)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then
                                            EPSSetColor(TextOutColor)
                                        End If
                                    End If
                                Case "BULLET"
                                    BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                                Case "BULLET ON"
                                    'Start the bullet display
                                    '-------------------
                                    bBulletOn = True
                                    BulletTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, Bullets, BulletChar, fchorg, sc)
                                ' BLINK only has an effect in the drawing pass when pubBlink is
                                ' set, where the device text color becomes TextColor.
                                Case "BLINK"
                                    If pubBlink Then
                                        If hdc <> 0 Then
                                            SetTextColor(hdc, TextColor)
                                        End If
                                    End If
                            End Select
                        End If

                    Case "C"
                        ' CUR moves x by a percentage of the current size: "<CUR 50>" with ang 24
                        ' moves 12. Only the measuring pass moves the pen.
                        If i2 Like "CUR[ +-]*" Then
                            'Move the current position by a factor of the font size
                            '--------------------------------
                            If hdc = 0 Then
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(0) = FieldPoint(0) + ang * Eval(Mid(i2, 4)).Real / 100
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            End If
                        ElseIf i2.StartsWith("COL0X", StringComparison.Ordinal) Then
                            'Change the color by a hex color code
                            '------------------------------------------
                            TextOutColor = CInt(Val("&H" & Mid(i2, 6) & "&"))
                            ' COL0X sets the text color from hexadecimal, parsed the same way as
                            ' BKCOL0X. The drawing pass also sends it to EPSSetColor when fidEPS
                            ' is open.
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then
                                    EPSSetColor(TextOutColor)
                                End If
                            End If
                        ElseIf i2.StartsWith("CTAB ", StringComparison.Ordinal) Then
                            ' CTAB, CTEXT, CSTR, CENTER, LTEXT, LSTR, TAB, RTAB, RTEXT, RSTR and
                            ' RIGHT all go to TabsTag. They pass mode numbers 3, 4, 11, 6, 8, 10,
                            ' 9, 1, 2, 12 and 7 respectively, together with the width, outstr,
                            ' line1 and the scan index l. A CTAB or RTAB width of 0 becomes 8.
                            theMode = 3
                            fTabW = Eval(Trim(Mid(i2, 6))).Real
                            If fTabW = 0 Then fTabW = 8
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                        ElseIf i2 Like "CTEXT[ +-]*" Then
                            'Print the text centered on the position
                            '-------------------------------------------
                            theMode = 4
                            fTabW = Eval(Trim(Mid(i2, 6))).Real
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                        ElseIf i2 Like "CSTR[ +-]*" Then
                            theMode = 11
                            fTabW = Eval(Trim(Mid(i2, 5))).Real
                            ' In CSTR, LSTR and RSTR, a "+0*" marker adds a field width without
                            ' changing the tab value. For "<CSTR 10+0*5>", the whole expression
                            ' evaluates to 10 under usual precedence, and the text after the
                            ' marker gives fWidth 5.
                            nPlus = InStr(i2, "+0*", CompareMethod.Binary)
                            If nPlus <> 0 Then
                                fWidth = Eval(Mid(i2, nPlus + 3)).Real
                            Else
                                fWidth = 0
                            End If
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, fWidth)
                        ElseIf i2 = "CALC" OrElse i2.StartsWith("CALC ", StringComparison.Ordinal) Then
                            'Calculate the formula in square brackets
                            '--------------------------------
                            i2 = Trim(Mid(i2, 5))
                            line1 = ""
                            l += 1
                            ' CALC reads a bracketed expression that must follow the tag directly,
                            ' counting nested brackets; any tags inside are first expanded through
                            ' CopyTextOut. An optional format after "CALC" goes to FormatEx. When
                            ' no "[" follows, l is stepped back so that character is scanned
                            ' normally.
                            If Mid(outstr, l, 1) = "[" Then
                                nDepth = 1
                                Do
                                    l += 1
                                    cont1 = Mid(outstr, l, 1)
                                    If Len(cont1) = 0 Then Exit Do
                                    ch = AscW(cont1)
                                    If ch = AscW("]"c) Then
                                        If nDepth = 1 Then Exit Do
                                        nDepth -= 1
                                    ElseIf ch = AscW("["c) Then
                                        nDepth += 1
                                    End If
                                    line1 &= cont1
                                Loop
                                If InStr(line1, "<", CompareMethod.Binary) > 0 Then
                                    line1 = CopyTextOut(Me, line1)
                                End If
                                ' Errors are suppressed only around the evaluation, and the
                                ' evaluator's own error display is switched off and restored to
                                ' the default afterwards. A failure replaces the result with the
                                ' expression, ":" and either the evaluator's message or "error".
                                On Error Resume Next
                                SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
                                If Len(i2) > 0 Then
                                    ' SetString replaces the contents of sbf, which is empty at
                                    ' this point, so the result becomes the start of the next
                                    ' chunk and is wrapped with the text after it.
                                    sbf.SetString(FormatEx(Eval(line1).Real, i2))
                                Else
                                    sbf.SetString(CStr(Eval(line1).Real))
                                End If
                                If EvalError() > 0 Then
                                    sbf.SetString(line1 & ":" & EvalErrorMessage(EvalError()))
                                ElseIf Err.Number <> 0 Then
                                    sbf.SetString(line1 & ":error")
                                End If
                                SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                                On Error GoTo 0
                            Else
                                l -= 1
                            End If
                        ElseIf i2 = "CENTER" Then
                            theMode = 6
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                        ElseIf i2 = "COURIER" Then
                            TextOutFontName = "Courier New"
                            If hdc = 0 Then
                                If ch0 = 128 And FontBaseline <> 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                End If
                            End If
                            ch0 = 0
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                        ElseIf i2 = "CHI" Then
                            If IsLowerCase(line1) Then i2 = "c" Else i2 = "C"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "CTAB" Then
                            theMode = 3
                            fTabW = 8
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                        ElseIf i2 = "CYAN" Then
                            TextOutColor = ColorTranslator.ToOle(Color.Cyan)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then
                                    EPSSetColor(TextOutColor)
                                End If
                            End If
                        End If

                    Case "D"
                        ' DEF name body. The name is stored upper-cased and followed by a space,
                        ' matching the key built for lookup, and the body keeps its spelling.
                        ' Storage grows by 10 entries whenever pub_ndef reaches a multiple of 10.
                        ' A body rejected by CheckDef is replaced by "<lt>DEF error<gt>", which
                        ' becomes visible text. A name with no body is stored as "NAME ", so its
                        ' tag expands to nothing.
                        If i2.StartsWith("DEF ", StringComparison.Ordinal) Then
                            'Define a macro text
                            '--------------------------------
                            If pub_ndef Mod 10 = 0 Then
                                ReDim Preserve pub_sdef(pub_ndef + 9)
                            End If
                            ltxtmp = Trim(Mid(line1, 5))
                            nPos = InStr(ltxtmp, " ", CompareMethod.Binary)
                            If nPos <> 0 Then
                                If CheckDef(ltxtmp) Then
                                    pub_sdef(pub_ndef) = UCase(Strings.Left(ltxtmp, nPos)) & Mid(ltxtmp, nPos + 1)
                                Else
                                    pub_sdef(pub_ndef) = UCase(Strings.Left(ltxtmp, nPos)) & "<lt>DEF error<gt>"
                                End If
                            Else
                                pub_sdef(pub_ndef) = UCase(ltxtmp) & " "
                            End If
                            pub_ndef += 1
                        ElseIf i2 = "DATE" OrElse i2.StartsWith("DATE ", StringComparison.Ordinal) Then
                            'Date
                            '---------------
                            i2 = Trim(Mid(i2, 5))
                            ' DATE appends today's date, formatted by MyFormat when a format
                            ' follows the tag, or in the default string form otherwise.
                            If Len(i2) <> 0 Then
                                sbf.AddString(MyFormat(Today, i2))
                            Else
                                sbf.AddString(CStr(Today))
                            End If
                        ElseIf i2.StartsWith("DOBREAK ", StringComparison.Ordinal) Then
                            'Allow a line break before these characters
                            '----------------------
                            For nPos = 9 To Len(line1)
                                ' DOBREAK and NOBREAK read the characters from position 9 of
                                ' line1, just after "DOBREAK " or "NOBREAK ". "<DOBREAK ,.>"
                                ' removes "," and "." from inames2, so lines may start with them
                                ' again.
                                inames2 = Replace(inames2, Mid(line1, nPos, 1), "")
                            Next
                        ElseIf i2 = "DGRAY" Then
                            TextOutColor = RGB(64, 64, 64)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then
                                    EPSSetColor(TextOutColor)
                                End If
                            End If
                        ElseIf i2 = "DELTA" Then
                            If IsLowerCase(line1) Then i2 = "d" Else i2 = "D"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "DOT" Then
                            If ch0 = 128 Then
                                i2 = ChrW(&HFF65)
                                OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                            ElseIf ch0 = 2 Then
                                code1(0) = 215
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            Else
                                code1(0) = 183
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            End If
                        ElseIf i2 = "DAGGER" Then
                            ' DAGGER chooses by spelling: exactly "dagger" gives one code, and any
                            ' other spelling gives the code that DBLDAGGER also uses.
                            If line1 = "dagger" Then code1(0) = 134 Else code1(0) = 135
                            OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                        ElseIf i2 = "DBLDAGGER" Then
                            code1(0) = 135
                            OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                        End If

                    Case "E"
                        If i2 = "EPSILON" Then
                            If IsLowerCase(line1) Then i2 = "e" Else i2 = "E"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "ETA" Then
                            If IsLowerCase(line1) Then i2 = "h" Else i2 = "H"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "EXCG" Then
                            'Exchange the last two stored points
                            '---------
                            If hdc = 0 And pntmax > 1 Then
                                ' EXCG swaps the two most recent points on the PUSH stack, so the
                                ' next POP or GET returns the older one. It needs at least two
                                ' points.
                                LSwap(FieldNoX(pntmax - 2), FieldNoX(pntmax - 1))
                                LSwap(FieldNoY(pntmax - 2), FieldNoY(pntmax - 1))
                            End If
                        End If

                    Case "F"
                        ' FRAC takes up to three comma-separated numbers: the fraction line width,
                        ' then the x margin, then the y margin, each optional. They stay in effect
                        ' for later FRAC tags in this call, and in later calls when PreserveDef is
                        ' set. FracTag then receives the font state, outstr, line1 and l.
                        If i2 = "FRAC" OrElse i2.StartsWith("FRAC ", StringComparison.Ordinal) Then
                            ltxtmp = Mid(i2, 6)
                            If IsParam(ltxtmp) Then Frac_LineWidth = GetParamLine(ltxtmp, ",")
                            If IsParam(ltxtmp) Then Frac_XMargin = GetParamLine(ltxtmp, ",")
                            If IsParam(ltxtmp) Then Frac_YMargin = GetParamLine(ltxtmp, ",")
                            'Fraction
                            '-------------------
                            FracTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, ang, sc, outstr, line1, l)
                        ElseIf i2.StartsWith("FWIDTH ", StringComparison.Ordinal) Then
                            'Character width factor
                            '--------------------
                            clw = Eval(Mid(i2, 8)).Real
                            ' FWIDTH sets a character width factor that every later SetFont uses
                            ' and that is also stored on sctl; /FWIDTH sets it back to 0.
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            sctl.fWidth = clw
                        ElseIf i2.StartsWith("FSIZE ", StringComparison.Ordinal) Then
                            'Relative character size
                            '----------------------
                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                            ' FSIZE sets the size as a percentage of the starting size, not of the
                            ' current size. With fontfactor 24, "<FSIZE 150>" gives ang 36 and
                            ' scales angf by 36/ang, and y moves by ang - 36, which is -12 from
                            ' 24. A result of 0 or less is ignored.
                            fsz = fontfactor * Eval(Mid(i2, 7)).Real / 100
                            If fsz > 0 Then
                                angf = angf * fsz / ang
                                FieldPoint(1) -= fsz - ang
                                ang = fsz
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            End If
                        ElseIf i2 = "FORMAT" OrElse i2.StartsWith("FORMAT ", StringComparison.Ordinal) Then
                            'Formatted output of the text in square brackets
                            '------------------
                            i2 = Mid(i2, 8)
                            line1 = ""
                            l += 1
                            ' FORMAT reads bracketed text the same way as CALC, but formats the
                            ' text itself with FormatEx. With no format given, the text is
                            ' inserted unchanged. Mid(i2, 8) skips "FORMAT ".
                            If Mid(outstr, l, 1) = "[" Then
                                nDepth = 1
                                Do
                                    l += 1
                                    cont1 = Mid(outstr, l, 1)
                                    If Len(cont1) = 0 Then Exit Do
                                    ch = AscW(cont1)
                                    If ch = AscW("]"c) Then
                                        If nDepth = 1 Then Exit Do
                                        nDepth -= 1
                                    ElseIf ch = AscW("["c) Then
                                        nDepth += 1
                                    End If
                                    line1 &= cont1
                                Loop
                                If InStr(line1, "<", CompareMethod.Binary) > 0 Then
                                    line1 = CopyTextOut(Me, line1)
                                End If
                                If Len(i2) = 0 Then
                                    sbf.SetString(line1)
                                Else
                                    sbf.SetString(FormatEx(line1, i2))
                                End If
                            Else
                                l -= 1
                            End If
                        ElseIf i2.StartsWith("FONT ", StringComparison.Ordinal) Then
                            'Change the font
                            '----------------
                            TextOutFontName = Trim(Mid(line1, 6))
                            ' FONT name[,charset] reads the face name from line1 to keep its case;
                            ' without a charset, 128 is assumed. Surrounding double quotes are
                            ' removed. When the charset changes between 128 and another value, the
                            ' pen moves by the baseline offset in the matching direction so text
                            ' stays on the same line.
                            nPos = InStr(TextOutFontName, ",", CompareMethod.Binary)
                            If nPos > 0 Then
                                ch1 = CShort(Val(Mid(TextOutFontName, nPos + 1)))
                                TextOutFontName = Trim(Strings.Left(TextOutFontName, nPos - 1))
                            Else
                                ch1 = 128
                            End If
                            If IsDoubleQuoted(TextOutFontName) Then TextOutFontName = TextOutFontName.Substring(1, TextOutFontName.Length - 2)

                            If ch1 = 128 Then
                                If hdc = 0 Then
                                    If ch0 <> 128 And FontBaseline <> 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                    End If
                                End If
                            ElseIf hdc = 0 Then
                                If ch0 = 128 And FontBaseline <> 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                End If
                            End If
                            ch0 = ch1
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                        ElseIf i2 = "FILENAME" Then
                            i2 = GetTitle(pubCommonFileName)
                            If Len(i2) <> 0 Then
                                nPos = InStrRev(i2, ".", -1, CompareMethod.Binary)
                                If nPos <> 0 Then i2 = Strings.Left(i2, nPos - 1)
                            Else
                                i2 = "無題"
                            End If
                            sbf.AddString(i2)
                        End If

                    Case "G"
                        Select Case i2
                            ' GOT, GOTP, MIN, MINP and MEIRYO select fixed face names with charset
                            ' 128. The pen moves by the baseline offset only when leaving a
                            ' non-128 font.
                            Case "GOT"
                                TextOutFontName = "ＭＳ ゴシック"
                                If hdc = 0 Then
                                    If ch0 <> 128 And FontBaseline <> 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                    End If
                                End If
                                ch0 = 128
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            Case "GOTP"
                                TextOutFontName = "ＭＳ Ｐゴシック"
                                If hdc = 0 Then
                                    If ch0 <> 128 And FontBaseline <> 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                    End If
                                End If
                                ch0 = 128
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            ' GT, LT or LFT, RT or RGT, LB and RB append the literal bracket to
                            ' the text buffer, so it is printed as text instead of being read as
                            ' markup.
                            Case "GT"
                                sbf.AddString(">")
                            Case "GE"
                                i2 = "³"
                                OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                            Case "GAMMA"
                                If IsLowerCase(line1) Then i2 = "g" Else i2 = "G"
                                OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                            Case "GREEN"
                                TextOutColor = &H8000
                                If hdc <> 0 Then
                                    SetTextColor(hdc, TextOutColor)
                                    If fidEPS <> 0 Then
                                        EPSSetColor(TextOutColor)
                                    End If
                                End If
                            Case "GRAY"
                                TextOutColor = &H808080
                                If hdc <> 0 Then
                                    SetTextColor(hdc, TextOutColor)
                                    If fidEPS <> 0 Then
                                        EPSSetColor(TextOutColor)
                                    End If
                                End If
                            Case Else
                                ' GBOX and GFILL pass the point arguments and the PUSH stack to
                                ' GBoxTask, with False for an outline and True for a filled shape.
                                If i2 = "GBOX" Or i2 Like "GBOX[ +-]*" Then
                                    'Draw a polygon
                                    '---------------------------
                                    ltxtmp = Trim(Mid(i2, 5))
                                    GBoxTask(hdc, txMfDC, TextOutColor, angf, ang, ltxtmp, FieldNoX, FieldNoY, pntmax, False)
                                ElseIf i2 = "GFILL" Or i2 Like "GFILL[ +-]*" Then
                                    'Draw a filled polygon
                                    '--------------------
                                    ltxtmp = Trim(Mid(i2, 6))
                                    GBoxTask(hdc, txMfDC, TextOutColor, angf, ang, ltxtmp, FieldNoX, FieldNoY, pntmax, True)
                                ElseIf i2 = "GET" Or i2 Like "GET *" Then
                                    'Move the pen to a stored point
                                    '-----------------------
                                    If Len(i2) > 4 Then
                                        ' GET n moves to the nth most recent pushed point, clamped
                                        ' to 1..pntmax. With 3 points, "<GET 2>" uses index 1 and
                                        ' "<GET 9>" uses the oldest. GETX and GETY take only one
                                        ' coordinate. None of them removes the point.
                                        nPos = CInt(Eval(Mid(i2, 5)).Real)
                                        If nPos < 1 Then nPos = 1
                                        If nPos > pntmax Then nPos = pntmax
                                    Else
                                        nPos = 1
                                    End If
                                    If hdc = 0 And pntmax > 0 Then
                                        MoveToEx2(txMfDC, FieldNoX(pntmax - nPos), FieldNoY(pntmax - nPos))
                                    End If
                                ElseIf i2 = "GETX" Or i2 Like "GETX *" Then
                                    If Len(i2) > 4 Then
                                        nPos = CInt(Eval(Mid(i2, 5)).Real)
                                        If nPos < 1 Then nPos = 1
                                        If nPos > pntmax Then nPos = pntmax
                                    Else
                                        nPos = 1
                                    End If
                                    If hdc = 0 And pntmax > 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        MoveToEx2(txMfDC, FieldNoX(pntmax - nPos), FieldPoint(1))
                                    End If
                                ElseIf i2 = "GETY" Or i2 Like "GETY *" Then
                                    If Len(i2) > 4 Then
                                        nPos = CInt(Eval(Mid(i2, 5)).Real)
                                        If nPos < 1 Then nPos = 1
                                        If nPos > pntmax Then nPos = pntmax
                                    Else
                                        nPos = 1
                                    End If
                                    If hdc = 0 And pntmax > 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldNoY(pntmax - nPos))
                                    End If
                                ElseIf i2 Like "GETPROP *" Then
                                    ' GETPROP [name,] [direction] property. A name before a comma
                                    ' is kept together with its comma and put in front of the
                                    ' property for FindProp. Otherwise a leading UP, DOWN, LEFT,
                                    ' RIGHT or GROUP word, or its initial, picks the matching Find
                                    ' helper. Only NUMDATA, BGQTL1 to BGQTL3, NAME, BGVALUE and
                                    ' BGSTD are accepted, some under another name; any other
                                    ' property gives "N/A".
                                    ltxtmp = UCase(Trim(Mid(i2, 9)))
                                    bbname = ""
                                    nPos = 0
                                    nComma = InStr(ltxtmp, ",", CompareMethod.Binary)
                                    If nComma <> 0 Then
                                        'Object name before the comma
                                        bbname = Strings.Left(ltxtmp, nComma)
                                        ltxtmp = Trim(Mid(ltxtmp, nComma + 1))
                                    End If

                                    'Direction of the object to search
                                    '-------------------------------------------
                                    If nComma = 0 Then
                                        nComma = InStr(ltxtmp, " ", CompareMethod.Binary)
                                        If nComma <> 0 Then
                                            Select Case Strings.Left(ltxtmp, nComma - 1)
                                                Case "UP", "U" : nPos = 1
                                                Case "DOWN", "D" : nPos = 2
                                                Case "LEFT", "L" : nPos = 3
                                                Case "RIGHT", "R" : nPos = 4
                                                Case "GROUP", "G" : nPos = 5
                                            End Select
                                            ltxtmp = Trim(Mid(ltxtmp, nComma + 1))
                                        End If
                                    End If

                                    bPropOk = True
                                    Select Case ltxtmp
                                        Case "NUMDATA", "BGQTL1", "BGQTL2", "BGQTL3"
                                        Case "NAME"
                                            ltxtmp = "OBJECTNAME"
                                        Case "BGVALUE"
                                            ltxtmp = "BGVALUE2"
                                        Case "BGSTD"
                                            ltxtmp = "BGSTD2"
                                        Case Else
                                            bPropOk = False
                                    End Select
                                    If bPropOk Then
                                        Select Case nPos
                                            Case 1
                                                line1 = FindPropUp(Me, ltxtmp)
                                            Case 2
                                                line1 = FindPropDown(Me, ltxtmp)
                                            Case 3
                                                line1 = FindPropLeft(Me, ltxtmp)
                                            Case 4
                                                line1 = FindPropRight(Me, ltxtmp)
                                            Case 5
                                                line1 = FindPropGroup(Me, ltxtmp)
                                            Case Else
                                                line1 = FindProp(Me, bbname & ltxtmp)
                                        End Select
                                    Else
                                        line1 = "N/A"
                                    End If
                                    'Insert the value into the text
                                    '-----------------------------
                                    glsm0 = glsm0 + Len(line1)
                                    ' The value is inserted into outstr just after the tag's ">"
                                    ' and glsm0 grows by its length, so the main loop scans it
                                    ' next as ordinary text, and any tags inside it are processed
                                    ' too. GETCELL, GETPARAM and GETCOMMENT insert their values
                                    ' the same way.
                                    outstr = Strings.Left(outstr, l) & line1 & Mid(outstr, l + 1)
                                    i2 = ""
                                    line1 = ""
                                    sbf.SetNullString()
                                ElseIf i2 Like "GETCELL *" Then
                                    line1 = GetTableCell(Me, Trim(Mid(i2, 9)))
                                    glsm0 = glsm0 + Len(line1)
                                    outstr = Strings.Left(outstr, l) & line1 & Mid(outstr, l + 1)
                                    i2 = ""
                                    line1 = ""
                                    sbf.SetNullString()
                                ElseIf i2 Like "GETPARAM *" Then
                                    line1 = GetFunctionParam(Me, Trim(Mid(i2, 10)))
                                    glsm0 = glsm0 + Len(line1)
                                    outstr = Strings.Left(outstr, l) & line1 & Mid(outstr, l + 1)
                                    i2 = ""
                                    line1 = ""
                                    sbf.SetNullString()
                                ElseIf i2 Like "GETCOMMENT *" Then
                                    line1 = GetFunctionCmt(Me, Trim(Mid(i2, 12)))
                                    glsm0 = glsm0 + Len(line1)
                                    outstr = Strings.Left(outstr, l) & line1 & Mid(outstr, l + 1)
                                    i2 = ""
                                    line1 = ""
                                    sbf.SetNullString()
                                End If
                        End Select

                    Case "I"
                        ' INDENT sets the indent in fchorg units: fchorg 10 and "<INDENT 4>" give
                        ' 40. If the pen is at the old indent, meaning the line start, it moves to
                        ' the new indent at once; otherwise the new indent applies from the next
                        ' line. /INDENT resets it to 0 in the same way.
                        If i2 Like "INDENT[ +-]*" Then
                            'Indent
                            '-------------------
                            If hdc = 0 Then
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                If FieldPoint(0) = nIndent Then
                                    nIndent = CInt(Eval(Trim(Mid(i2, 7))).Real * fchorg)
                                    MoveToEx2(txMfDC, nIndent, FieldPoint(1))
                                Else
                                    nIndent = CInt(Eval(Trim(Mid(i2, 7))).Real * fchorg)
                                End If
                            End If
                        ElseIf i2 = "I" Then
                            'Italic type
                            '----------------------
                            bItalic = True
                            ' Italic, like bold and underline, also sets the matching flag on sctl
                            ' when outPPT is nonzero, and the end tag clears it again.
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            If outPPT <> 0 Then
                                sctl.Italic = True
                            End If
                        ElseIf i2 = "IOTA" Then
                            If IsLowerCase(line1) Then i2 = "i" Else i2 = "I"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End If

                    Case "K"
                        If i2 = "KAPPA" Then
                            If IsLowerCase(line1) Then i2 = "k" Else i2 = "K"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End If

                    Case "L"
                        ' LINE and ULINE go to LineTask with the point stack. The last argument is
                        ' 0 for LINE and 1 for ULINE.
                        If i2 = "LINE" Or i2 Like "LINE[ +-]*" Then
                            'Draw a line through the given points
                            '-------------------------
                            ltxtmp = Trim(Mid(i2, 5))
                            LineTask(hdc, txMfDC, TextOutColor, angf, ang, ltxtmp, FieldNoX, FieldNoY, pntmax, 0)
                        ElseIf i2 Like "LTEXT[ +-]*" Then
                            If Mid(outstr, l + 1, 1) = "[" Then
                                theMode = 8
                                fTabW = Eval(Trim(Mid(i2, 6))).Real
                                TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                            ElseIf hdc = 0 Then
                                fTabW = Eval(Trim(Mid(i2, 6))).Real
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                MoveToEx2(txMfDC, fTabW * fchorg, FieldPoint(1))
                            End If
                        ElseIf i2 Like "LSTR[ +-]*" Then
                            If Mid(outstr, l + 1, 1) = "[" Then
                                theMode = 10
                                fTabW = Eval(Trim(Mid(i2, 5))).Real
                                nPlus = InStr(i2, "+0*", CompareMethod.Binary)
                                If nPlus <> 0 Then
                                    fWidth = Eval(Mid(i2, nPlus + 3)).Real
                                Else
                                    fWidth = 0
                                End If
                                TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, fWidth)
                            ElseIf hdc = 0 Then
                                fTabW = Eval(Trim(Mid(i2, 5))).Real
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                MoveToEx2(txMfDC, fTabW * sc, FieldPoint(1))
                            End If
                        Else
                            Select Case i2
                                Case "LFT", "LT"
                                    sbf.AddString("<")
                                Case "LB"
                                    sbf.AddString("[")
                                Case "LE"
                                    'Pound mark
                                    '----------
                                    i2 = "£"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "LGRAY"
                                    TextOutColor = RGB(192, 192, 192)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then
                                            EPSSetColor(TextOutColor)
                                        End If
                                    End If
                                Case "LGREEN"
                                    TextOutColor = ColorTranslator.ToOle(Color.Lime)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then
                                            EPSSetColor(TextOutColor)
                                        End If
                                    End If
                                Case "LAMBDA"
                                    If IsLowerCase(line1) Then i2 = "l" Else i2 = "L"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                            End Select
                        End If

                    Case "M"
                        ' MOV moves by dx, or by dx,dy, in unscaled units multiplied by sc. "<MOV
                        ' 5,-2>" with sc 2 moves 10 in x and -4 in y.
                        If i2 Like "MOV[ +-]*" Then
                            'Relative pen move (X or X,Y)
                            '--------------------
                            If hdc = 0 Then
                                ltxtmp = Mid(i2, 4)
                                nPos = InStr(ltxtmp, ",", CompareMethod.Binary)
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                If nPos = 0 Then
                                    FieldPoint(0) = FieldPoint(0) + sc * Eval(ltxtmp).Real
                                Else
                                    FieldPoint(0) = FieldPoint(0) + sc * Eval(Strings.Left(ltxtmp, nPos - 1)).Real
                                    FieldPoint(1) = FieldPoint(1) + sc * Eval(Mid(ltxtmp, nPos + 1)).Real
                                End If
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            End If
                        ElseIf i2 = "MAXPAGE" Or i2 Like "MAXPAGE[ +-]*" Then
                            'Number of pages
                            '----------------------------
                            i2 = Trim(Mid(i2, 8))
                            ' MAXPAGE and PAGE print one more than MfPageMax or MfPage, plus an
                            ' optional offset: MfPage 0 and "<PAGE +1>" give 2. PRINTPAGE uses
                            ' pubPrintPage without the extra 1.
                            If Len(i2) <> 0 Then
                                nPos = CInt(1 + MfPageMax + Eval(i2).Real)
                                sbf.AddString(CStr(nPos))
                            Else
                                sbf.AddString(CStr(1 + MfPageMax))
                            End If
                        Else
                            Select Case i2
                                Case "MIN"
                                    TextOutFontName = "ＭＳ 明朝"
                                    If hdc = 0 Then
                                        If ch0 <> 128 And FontBaseline <> 0 Then
                                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    ch0 = 128
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                Case "MINP"
                                    TextOutFontName = "ＭＳ Ｐ明朝"
                                    If hdc = 0 Then
                                        If ch0 <> 128 And FontBaseline <> 0 Then
                                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    ch0 = 128
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                Case "MEIRYO"
                                    TextOutFontName = "メイリオ"
                                    If hdc = 0 Then
                                        If ch0 <> 128 And FontBaseline <> 0 Then
                                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    ch0 = 128
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                Case "MU"
                                    If IsLowerCase(line1) Then i2 = "m" Else i2 = "M"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "MICRO"
                                    i2 = "m"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                ' For charset 0 the minus is a byte code followed by an extra gap
                                ' of ang/10. Charset 2 outputs "-" with the same gap, and other
                                ' charsets output "-" with no gap. The "<->" tag does the same.
                                Case "MINUS"
                                    'Minus character
                                    '-------------------
                                    If ch0 = 0 Then
                                        code1(0) = 150
                                        OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        FieldPoint(0) = FieldPoint(0) + ang / 10
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    ElseIf ch0 = 2 Then
                                        i2 = "-"
                                        OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        FieldPoint(0) = FieldPoint(0) + ang / 10
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    Else
                                        i2 = "-"
                                        OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                    End If
                                Case "MAGENTA"
                                    TextOutColor = ColorTranslator.ToOle(Color.Magenta)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then
                                            EPSSetColor(TextOutColor)
                                        End If
                                    End If
                            End Select
                        End If

                    Case "N"
                        ' NUMBER start,width,prefix#suffix turns numbering on for later breaks and
                        ' outputs the first number at once. Each parameter is optional, and the
                        ' third is split at "#": "(#)" gives "(" and ")". A third parameter
                        ' without "#" leaves the prefix and suffix unchanged.
                        If i2 Like "NUMBER *" Then
                            'Numbering with parameters
                            '-------------
                            bNumberOn = True
                            line1 = Mid(line1, 8)
                            If IsParam(line1) Then numValue = CInt(GetParamLine(line1, ","))
                            If IsParam(line1) Then numWidth = GetParamLine(line1, ",")
                            If IsParam(line1) Then
                                nPos = InStr(line1, "#", CompareMethod.Binary)
                                If nPos <> 0 Then
                                    numPrefix = Strings.Left(line1, nPos - 1)
                                    numSuffix = Mid(line1, nPos + 1)
                                End If
                            End If
                            NumberTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, numPrefix, numSuffix, numValue, numWidth, fchorg, sc)
                        ElseIf i2 Like "NOBREAK *" Then
                            'Forbid a line break before these characters
                            For nPos = 9 To Len(line1)
                                If InStr(inames2, Mid(line1, nPos, 1), CompareMethod.Binary) = 0 Then
                                    inames2 &= Mid(line1, nPos, 1)
                                End If
                            Next
                        ElseIf i2 = "NU" Then
                            If IsLowerCase(line1) Then i2 = "n" Else i2 = "N"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "NUMBER" Then
                            ' A bare NUMBER also turns numbering on and advances the number, but
                            ' only in the measuring pass.
                            bNumberOn = True
                            'Each Number tag increases the number
                            If hdc = 0 Then numValue += 1
                            NumberTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, numPrefix, numSuffix, numValue, numWidth, fchorg, sc)
                        End If

                    Case "O"
                        ' OVW and OVWRT record the text after the first space of line1 at the
                        ' current pen position, without measuring it or moving the pen, so it
                        ' overlays the text that follows.
                        If i2 Like "OVW *" Or i2 Like "OVWRT *" Then
                            'Overwrite the string at the current position
                            '------------------------
                            If hdc = 0 Then
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                sctl.AddStr(FieldPoint(0), FieldPoint(1), Mid(line1, InStr(line1, " ", CompareMethod.Binary) + 1), 0, angf, False)
                            Else
                                sctl.PlayText(hdc)
                            End If
                        ElseIf i2 = "OMEGA" Then
                            If IsLowerCase(line1) Then i2 = "w" Else i2 = "W"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "OHM" Then
                            i2 = "W"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        ElseIf i2 = "OMICRON" Then
                            If IsLowerCase(line1) Then i2 = "o" Else i2 = "O"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End If

                    Case "P"
                        ' POS moves y by a percentage of the current size: "<POS 50>" with ang 24
                        ' subtracts 12 from y.
                        If i2 Like "POS[ +-]*" Then
                            'Vertical shift by a factor of the font size
                            '--------------------
                            If hdc = 0 Then
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(1) = FieldPoint(1) - ang * Eval(Mid(i2, 4)).Real / 100
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            End If
                        ElseIf i2 Like "POSUPDATE *" Then
                            ' POSUPDATE OFF or 0 sets pubNoUpdateY; any other argument clears it.
                            i2 = Trim(Mid(i2, 11))
                            If i2 = "OFF" Or i2 = "0" Then
                                pubNoUpdateY = True
                            Else
                                pubNoUpdateY = False
                            End If
                        ElseIf i2 = "PAGE" Or i2 Like "PAGE[ +-]*" Then
                            'Current page number
                            '----------------------------------------------
                            i2 = Trim(Mid(i2, 5))
                            If Len(i2) <> 0 Then
                                nPos = CInt(1 + MfPage + Eval(i2).Real)
                                sbf.AddString(CStr(nPos))
                            Else
                                sbf.AddString(CStr(1 + MfPage))
                            End If
                        ElseIf i2 = "PRINTPAGE" OrElse i2 Like "PRINTPAGE[ +-]*" Then
                            'Current print page number
                            '--------------------------------------------
                            i2 = Trim(Mid(i2, 10))
                            If Len(i2) <> 0 Then
                                nPos = CInt(pubPrintPage + Eval(i2).Real)
                                sbf.AddString(CStr(nPos))
                            Else
                                sbf.AddString(CStr(pubPrintPage))
                            End If
                        ElseIf i2 = "PAR" Or i2 Like "PAR[ I.([{|]*" Then
                            ' PAR and its bracket variants go to ParenthesisTask with the full
                            ' font state, the wrap settings, outstr and l.
                            ParenthesisTask(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, clw, tglinew, bWrap, angf, ang, fontfactor, sc, lx1, i2, line1, outstr, l)
                        ElseIf i2 Like "PASTE *" Or i2 Like "PASTEX *" Then
                            'Paste an object (PASTE name, dx, dy)
                            '--------------
                            nPos = InStr(i2, " ", CompareMethod.Binary)
                            ' PASTE name[,dx,dy] places a child object found by ObjectName. The
                            ' position of the first space tells PASTE (6) from PASTEX (7), and
                            ' only PASTEX advances the pen by the object's width. Offsets are in
                            ' unscaled units multiplied by sc. The first child with a matching
                            ' name is used, and if none matches, nothing happens.
                            If nPos = 6 Then pasteMode = 0 Else pasteMode = 1
                            ltxtmp = Trim(Mid(i2, nPos))
                            nPos = InStr(ltxtmp, ",", CompareMethod.Binary)
                            If nPos = 0 Then
                                i2 = ltxtmp
                                ltxtmp = Nothing
                            Else
                                i2 = Trim(Strings.Left(ltxtmp, nPos - 1))
                                ltxtmp = Trim(Mid(ltxtmp, nPos + 1))
                            End If
                            pasteDx = 0
                            pasteDy = 0
                            If IsParam(ltxtmp) Then pasteDx = GetParamLine(ltxtmp, ",")
                            If IsParam(ltxtmp) Then pasteDy = GetParamLine(ltxtmp, ",")

                            If hdc = 0 Then
                                For Each pobj In Children
                                    If pobj.ObjectName = i2 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        ' The measuring pass records an empty entry at the
                                        ' object's center point, shifted by the offsets.
                                        sctl.AddStr(FieldPoint(0) + sc * (pasteDx + pobj.SizeX() / 2), FieldPoint(1) + sc * (pasteDy + pobj.SizeY() / 2), Nothing, 0, angf, False)
                                        If pasteMode = 1 Then
                                            FieldPoint(0) = FieldPoint(0) + sc * pobj.SizeX()
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                        End If
                                        Exit For
                                    End If
                                Next
                            Else
                                For Each pobj In Children
                                    If pobj.ObjectName = i2 Then
                                        ' The drawing pass reads a point from sctl through
                                        ' GetPoint, GetX and GetY, and sets the child's render
                                        ' offsets so its center lands there. The offsets are reset
                                        ' to 0 afterwards so later renders of the child are
                                        ' unaffected.
                                        sctl.GetPoint(0, 0)
                                        pobj.RenderOffsetX = sctl.GetX - pobj.MinX() - pobj.SizeX() / 2
                                        pobj.RenderOffsetY = sctl.GetY - pobj.MinY() - pobj.SizeY() / 2
                                        pobj.Render(hdc, divPoint, divBox, divNo, False)
                                        pobj.RenderOffsetX = 0
                                        pobj.RenderOffsetY = 0
                                        Exit For
                                    End If
                                Next
                                ' After Render, the text color, background and font are set again
                                ' from the tag state, so the text that follows keeps them.
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then
                                    EPSSetColor(TextOutColor)
                                End If
                                SetBkColor(hdc, sp1)
                                SetBkMode(hdc, sp2)
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            End If
                        Else
                            Select Case i2
                                Case "PI"
                                    If IsLowerCase(line1) Then i2 = "p" Else i2 = "P"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "PHI"
                                    If IsLowerCase(line1) Then i2 = "f" Else i2 = "F"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "PSI"
                                    If IsLowerCase(line1) Then i2 = "y" Else i2 = "Y"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "PHI#"
                                    i2 = "j"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "PI#"
                                    i2 = "v"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "PLUSMN"
                                    If ch0 = 0 Then
                                        code1(0) = 177
                                        OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                                    ElseIf ch0 = 2 Then
                                        code1(0) = 177
                                        OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                                    Else
                                        i2 = "±"
                                        OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                    End If
                                ' PUSH stores the pen position, rounded to integers, on a stack
                                ' that grows by 10 entries at a time. POP, POPX and POPY remove
                                ' the top entry and move to it, fully or along one axis, and do
                                ' nothing when the stack is empty.
                                Case "PUSH"
                                    'Push the current point
                                    '------------------
                                    If hdc = 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        If pntmax Mod 10 = 0 Then
                                            ReDim Preserve FieldNoX(pntmax + 9)
                                            ReDim Preserve FieldNoY(pntmax + 9)
                                        End If
                                        FieldNoX(pntmax) = CInt(FieldPoint(0))
                                        FieldNoY(pntmax) = CInt(FieldPoint(1))
                                        pntmax += 1
                                    End If
                                Case "POP"
                                    'Pop the current point
                                    '-----------------
                                    If hdc = 0 And pntmax > 0 Then
                                        pntmax -= 1
                                        MoveToEx2(txMfDC, FieldNoX(pntmax), FieldNoY(pntmax))
                                    End If
                                Case "POPX"
                                    If hdc = 0 And pntmax > 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        pntmax -= 1
                                        MoveToEx2(txMfDC, FieldNoX(pntmax), FieldPoint(1))
                                    End If
                                Case "POPY"
                                    If hdc = 0 And pntmax > 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        pntmax -= 1
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldNoY(pntmax))
                                    End If
                            End Select
                        End If

                    Case "R"
                        If i2 Like "RTAB *" Then
                            theMode = 1
                            fTabW = Eval(Trim(Mid(i2, 6))).Real
                            If fTabW = 0 Then fTabW = 8
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                        ElseIf i2 Like "RTEXT[ +-]*" Then
                            'Print the text aligned to the right of the field
                            '-----------------------------------
                            theMode = 2
                            fTabW = Eval(Trim(Mid(i2, 6))).Real
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                        ElseIf i2 Like "RSTR[ +-]*" Then
                            theMode = 12
                            fTabW = Eval(Trim(Mid(i2, 5))).Real
                            nPlus = InStr(i2, "+0*", CompareMethod.Binary)
                            If nPlus <> 0 Then
                                fWidth = Eval(Mid(i2, nPlus + 3)).Real
                            Else
                                fWidth = 0
                            End If
                            TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, fWidth)
                        Else
                            Select Case i2
                                Case "RIGHT"
                                    theMode = 7
                                    TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                                Case "RED"
                                    TextOutColor = ColorTranslator.ToOle(Color.Red)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then
                                            EPSSetColor(TextOutColor)
                                        End If
                                    End If
                                Case "RGT", "RT"
                                    sbf.AddString(">")
                                Case "RB"
                                    sbf.AddString("]")
                                Case "RHO"
                                    If IsLowerCase(line1) Then i2 = "r" Else i2 = "R"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "ROUND"
                                    i2 = "¶"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "RTAB"
                                    theMode = 1
                                    fTabW = 8
                                    TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                            End Select
                        End If

                    Case "S"
                        Select Case i2
                            ' SYM and SYMBOL select the Symbol face with charset 2. Leaving a
                            ' charset 128 font moves the pen by the baseline offset.
                            Case "SYM", "SYMBOL"
                                'Symbol font
                                '-----------------------------------------------------
                                TextOutFontName = "Symbol"
                                If hdc = 0 Then
                                    If ch0 = 128 And FontBaseline <> 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                    End If
                                End If
                                ch0 = 2
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            ' SUP, SUB and SMALL move y using the current size, then shrink the
                            ' size to 2/3. The matching end tags grow it by 3/2 and move y back
                            ' using the restored size. At ang 24, SUB moves y by +14 and /SUB by
                            ' -14.
                            Case "SUP", "SUB", "SMALL"
                                'Superscript, subscript, small size
                                '----------------------------------
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                If i2 = "SUP" Then
                                    FieldPoint(1) = FieldPoint(1) - ang / 12
                                ElseIf i2 = "SUB" Then
                                    FieldPoint(1) = FieldPoint(1) + ang * 7 / 12
                                Else
                                    FieldPoint(1) = FieldPoint(1) + ang * 3 / 12
                                End If
                                ang = ang * 2 / 3
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                angf = angf * 2 / 3
                            Case "STRIKE"
                                bStrike = True
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            Case "SIGMA"
                                If IsLowerCase(line1) Then i2 = "s" Else i2 = "S"
                                OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                            Case "SIGMA#"
                                i2 = "V"
                                OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End Select

                    Case "T"
                        ' TIME appends the current time, formatted by MyFormat when a format
                        ' follows the tag.
                        If i2 = "TIME" Or i2 Like "TIME *" Then
                            i2 = Trim(Mid(i2, 5))
                            If Len(i2) <> 0 Then
                                sbf.AddString(MyFormat(TimeOfDay, i2))
                            Else
                                sbf.AddString(CStr(TimeOfDay))
                            End If
                        ElseIf i2 = "TIMER" Then
                            ' TIMER prints the time since nTimerStart as minutes and seconds in
                            ' steps of ten. At 125 seconds the minutes are 2 and the seconds part
                            ' is 10 * 12 Mod 60 = 0, and the last two digits of BIN100 plus that
                            ' value are shown. With nTimerStart 0 the word "TIMER" is printed
                            ' instead.
                            If nTimerStart <> 0 Then
                                elapsed = CInt(DateAndTime.Timer - nTimerStart)
                                sbf.AddString(CStr(elapsed \ 60) & ":" & Strings.Right(CStr(BIN100 + 10 * (elapsed \ 10) Mod 60), 2))
                            Else
                                sbf.AddString("TIMER")
                            End If
                        ElseIf i2 Like "TAB[ +-]*" Then
                            ' TAB n without "[" jumps to the next multiple of n * fchorg, using 8
                            ' when n is 0, and always moves forward: with fchorg 10 and n 8, x 35
                            ' goes to 80 and x 80 goes to 160.
                            If Mid(outstr, l + 1, 1) = "[" Then
                                theMode = 9
                                fTabW = Eval(Mid(i2, 4)).Real
                                TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                            ElseIf hdc = 0 Then
                                fTabW = Eval(Mid(i2, 4)).Real
                                If fTabW = 0 Then fTabW = 8
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(0) = (Int(FieldPoint(0) / (fTabW * fchorg)) + 1) * (fTabW * fchorg)
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            End If
                        ElseIf i2 Like "TCUR[ +-]*" Then
                            ' TCUR moves x by a percentage of the starting size fontfactor,
                            ' whereas CUR uses the current size ang.
                            If hdc = 0 Then
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(0) = FieldPoint(0) + fontfactor * Eval(Mid(i2, 5)).Real / 100
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            End If
                        ElseIf i2 Like "TMID *" Then
                            ' TMID n moves the pen down to center text in taller lines when
                            ' BreakHeight is not 1. The shift is (BreakHeight * n - 1.33) *
                            ' fontfactor / 2, so BreakHeight 1.5, n 1 and fontfactor 24 give about
                            ' 2.04.
                            If hdc = 0 And BreakHeight <> 1 Then
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(1) = FieldPoint(1) + (BreakHeight * Eval(Mid(i2, 5)).Real - 1.33) * fontfactor / 2
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            End If
                        Else
                            Select Case i2
                                Case "TIMES"
                                    TextOutFontName = "Times New Roman"
                                    If hdc = 0 Then
                                        If ch0 = 128 And FontBaseline <> 0 Then
                                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    ch0 = 0
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                Case "TAHOMA"
                                    TextOutFontName = "Tahoma"
                                    If hdc = 0 Then
                                        If ch0 = 128 And FontBaseline <> 0 Then
                                            GetCurrentPositionEx2(txMfDC, FieldPoint)
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    ch0 = 0
                                    SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                Case "THETA"
                                    If IsLowerCase(line1) Then i2 = "q" Else i2 = "Q"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "TAU"
                                    If IsLowerCase(line1) Then i2 = "t" Else i2 = "T"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                Case "THETA#"
                                    i2 = "J"
                                    OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                                ' A bare TAB uses a tab width of 8 characters; in the drawing pass
                                ' it also appends "<TAB>" to sCopyFaceText when bCopyFaceText is
                                ' set.
                                Case "TAB"
                                    If Mid(outstr, l + 1, 1) = "[" Then
                                        theMode = 9
                                        fTabW = 8
                                        TabsTag(hdc, txMfDC, TextOutColor, sp2, sp1, TextOutFontName, ch0, bBold, bItalic, bUnder, bStrike, angf, sc, fchorg, fTabW, outstr, line1, l, theMode, 0)
                                    ElseIf hdc = 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        FieldPoint(0) = (Int(FieldPoint(0) / (8 * fchorg)) + 1) * (8 * fchorg)
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    End If
                                    If bCopyFaceText Then
                                        If hdc <> 0 Then
                                            sCopyFaceText &= "<TAB>"
                                        End If
                                    End If
                                Case "TMID"
                                    If hdc = 0 AndAlso BreakHeight <> 1 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        FieldPoint(1) = FieldPoint(1) + (BreakHeight - 1.33) * fontfactor / 2
                                        MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                    End If
                                    ' A bare TMID is also counted. Once the count exceeds the
                                    ' value of LimY2Str (BIN100 when that value is 0), outstr is
                                    ' cleared and the main loop is left, so the remaining text is
                                    ' dropped while the closing code below still runs.
                                    nTmidCount += 1
                                    nPos = CInt(Eval(LimY2Str).Real)
                                    If nPos = 0 Then nPos = BIN100
                                    If nTmidCount > nPos Then
                                        outstr = ""
                                        l = glsm0 + 1
                                        Exit Do
                                    End If
                                ' TS1 is accepted and does nothing. TS2 moves the pen back to the
                                ' position that sctl.GetPrevPos returns.
                                Case "TS1"
                                Case "TS2"
                                    If hdc = 0 Then
                                        sctl.GetPrevPos(orgx1, orgy)
                                        MoveToEx2(txMfDC, orgx1, orgy)
                                    End If
                            End Select
                        End If

                    Case "U"
                        If i2 = "ULINE" Or i2 Like "ULINE *" Then
                            'Draw an underline to the given point
                            '---------------------------
                            ltxtmp = Trim(Mid(i2, 6))
                            LineTask(hdc, txMfDC, TextOutColor, angf, ang, ltxtmp, FieldNoX, FieldNoY, pntmax, 1)
                        ElseIf Strings.Left(i2, 2) = "U." Then
                            'Unicode characters
                            Select Case i2
                                ' Each U. tag passes a fixed Unicode code to OutUnicode. Tags that
                                ' have a case form pass line1, and the others pass an empty
                                ' string. U.PHI and U.DAGGER choose between two codes by exact
                                ' lower-case spelling.
                                Case "U.ALPHA"
                                    OutUnicode(hdc, txMfDC, lx1, 913, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.BETA"
                                    OutUnicode(hdc, txMfDC, lx1, 914, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.GAMMA"
                                    OutUnicode(hdc, txMfDC, lx1, 915, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.DELTA"
                                    OutUnicode(hdc, txMfDC, lx1, 916, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.EPSILON"
                                    OutUnicode(hdc, txMfDC, lx1, 917, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.ZETA"
                                    OutUnicode(hdc, txMfDC, lx1, 918, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.ETA"
                                    OutUnicode(hdc, txMfDC, lx1, 919, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.THETA"
                                    OutUnicode(hdc, txMfDC, lx1, 920, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.THETA#"
                                    OutUnicode(hdc, txMfDC, lx1, 977, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.IOTA"
                                    OutUnicode(hdc, txMfDC, lx1, 921, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.KAPPA"
                                    OutUnicode(hdc, txMfDC, lx1, 922, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.LAMBDA"
                                    OutUnicode(hdc, txMfDC, lx1, 923, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.MU"
                                    OutUnicode(hdc, txMfDC, lx1, 924, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.MICRO"
                                    OutUnicode(hdc, txMfDC, lx1, 956, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.NU"
                                    OutUnicode(hdc, txMfDC, lx1, 925, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.XI"
                                    OutUnicode(hdc, txMfDC, lx1, 926, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.OMICRON"
                                    OutUnicode(hdc, txMfDC, lx1, 927, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.PI"
                                    OutUnicode(hdc, txMfDC, lx1, 928, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.PI#"
                                    OutUnicode(hdc, txMfDC, lx1, 982, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.RHO"
                                    OutUnicode(hdc, txMfDC, lx1, 929, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.RHO#"
                                    OutUnicode(hdc, txMfDC, lx1, 1009, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.SIGMA#"
                                    OutUnicode(hdc, txMfDC, lx1, 962, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.SIGMA"
                                    OutUnicode(hdc, txMfDC, lx1, 931, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.TAU"
                                    OutUnicode(hdc, txMfDC, lx1, 932, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.UPSILON"
                                    OutUnicode(hdc, txMfDC, lx1, 933, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.PHI#"
                                    OutUnicode(hdc, txMfDC, lx1, 966, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.PHI"
                                    If line1 = "u.phi" Then
                                        OutUnicode(hdc, txMfDC, lx1, 949, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                    Else
                                        OutUnicode(hdc, txMfDC, lx1, 934, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                    End If
                                Case "U.CHI"
                                    OutUnicode(hdc, txMfDC, lx1, 935, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.PSI"
                                    OutUnicode(hdc, txMfDC, lx1, 936, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.OMEGA"
                                    OutUnicode(hdc, txMfDC, lx1, 937, i2, line1, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.ROUND"
                                    OutUnicode(hdc, txMfDC, lx1, 8706, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.DAGGER"
                                    If line1 = "u.dagger" Then
                                        OutUnicode(hdc, txMfDC, lx1, 8224, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                    Else
                                        OutUnicode(hdc, txMfDC, lx1, 8225, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                    End If
                                Case "U.DBLDAGGER"
                                    OutUnicode(hdc, txMfDC, lx1, 8225, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.HYPHEN"
                                    OutUnicode(hdc, txMfDC, lx1, 8208, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.FIGDASH"
                                    OutUnicode(hdc, txMfDC, lx1, 8210, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.NDASH"
                                    OutUnicode(hdc, txMfDC, lx1, 8211, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.MDASH"
                                    OutUnicode(hdc, txMfDC, lx1, 8212, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                Case "U.MINUS"
                                    OutUnicode(hdc, txMfDC, lx1, 8722, i2, "", tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                            End Select
                        ElseIf i2 = "U" Then
                            'Underline
                            bUnder = True
                            ' Underline sets the font flag and, when outPPT is nonzero, the
                            ' matching sctl flag as well.
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            If outPPT <> 0 Then
                                sctl.Underline = True
                            End If
                        ElseIf i2 = "UPSILON" Then
                            If IsLowerCase(line1) Then i2 = "u" Else i2 = "U"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End If

                    Case "W"
                        If i2 = "WHITE" Then
                            TextOutColor = ColorTranslator.ToOle(Color.White)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then
                                    EPSSetColor(TextOutColor)
                                End If
                            End If
                        End If

                    Case "Y"
                        If i2 = "YELLOW" Then
                            TextOutColor = ColorTranslator.ToOle(Color.Yellow)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then
                                    EPSSetColor(TextOutColor)
                                End If
                            End If
                        End If

                    Case "X"
                        ' XI sets the font again after OutGreek, using the unchanged state.
                        If i2 = "XI" Then
                            If IsLowerCase(line1) Then i2 = "x" Else i2 = "X"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                            SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                        ElseIf i2 = "X" Then
                            'Multiplication sign
                            '----------------
                            If ch0 = 0 Then
                                code1(0) = 215
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            ElseIf ch0 = 2 Then
                                code1(0) = 180
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            Else
                                i2 = "×"
                                OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                            End If
                        End If

                    Case "Z"
                        If i2 = "ZETA" Then
                            If IsLowerCase(line1) Then i2 = "z" Else i2 = "Z"
                            OutGreek(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, TextOutFontName, ch0, ang, bBold, bItalic, bUnder, bStrike, clw, lposy, nIndent)
                        End If

                    ' End tags clear the matching flag or restore the starting value. An end tag
                    ' without an opening tag simply turns the attribute off.
                    Case "/"
                        'End tags
                        Select Case i2
                            Case "/B"
                                bBold = False
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                If outPPT <> 0 Then
                                    sctl.Bold = False
                                End If
                            Case "/I"
                                bItalic = False
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                If outPPT <> 0 Then
                                    sctl.Italic = False
                                End If
                            Case "/INDENT"
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(txMfDC, FieldPoint)
                                    If FieldPoint(0) = nIndent Then
                                        nIndent = 0
                                        MoveToEx2(txMfDC, nIndent, FieldPoint(1))
                                    Else
                                        nIndent = 0
                                    End If
                                End If
                            Case "/U"
                                bUnder = False
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                                If outPPT <> 0 Then
                                    sctl.Underline = False
                                End If
                            Case "/SUP", "/SUB", "/SMALL"
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                ang = ang * 3 / 2
                                angf = angf * 3 / 2
                                ' After growing back, a size within 10% of fontfactor is snapped
                                ' to it and angf is set to 1. This removes rounding drift from
                                ' repeated 2/3 and 3/2 scaling, so later line breaks stop keeping
                                ' a vertical offset.
                                If Math.Abs(ang - fontfactor) / fontfactor < 0.1 Then
                                    ang = fontfactor
                                    angf = 1
                                End If
                                If i2 = "/SUP" Then
                                    FieldPoint(1) = FieldPoint(1) + ang / 12
                                ElseIf i2 = "/SUB" Then
                                    FieldPoint(1) = FieldPoint(1) - ang * 7 / 12
                                Else
                                    FieldPoint(1) = FieldPoint(1) - ang * 3 / 12
                                End If
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            Case "/BIG"
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(1) = FieldPoint(1) + ang * 4 / 12
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                ang = ang * 2 / 3
                                angf = angf * 2 / 3
                                If Math.Abs(ang - fontfactor) / fontfactor < 0.1 Then
                                    ang = fontfactor
                                    angf = 1
                                End If
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            ' /FSIZE returns to fontfactor in one step, however many FSIZE tags
                            ' came before it.
                            Case "/FSIZE"
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                fsz = fontfactor
                                angf = angf * fsz / ang
                                ' angf within 0.01 of 1 is snapped to exactly 1, because the
                                ' line-break code compares it with 1 exactly.
                                If Math.Abs(angf - 1) < 0.01 Then
                                    angf = 1
                                End If
                                FieldPoint(1) -= fsz - ang
                                ang = fsz
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            Case "/STRIKE"
                                bStrike = False
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            ' /FONT returns to FontName and FontCharSet, moving the pen by the
                            ' baseline offset only when the charset changes between 128 and
                            ' another value.
                            Case "/FONT"
                                'Return to the main font
                                TextOutFontName = FontName
                                If hdc = 0 Then
                                    If FontBaseline <> 0 Then
                                        GetCurrentPositionEx2(txMfDC, FieldPoint)
                                        If FontCharSet = 128 And ch0 <> 128 Then
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) + fontfactor * FontBaseline / 100)
                                        ElseIf FontCharSet <> 128 And ch0 = 128 Then
                                            MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1) - fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                End If
                                ch0 = FontCharSet
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            Case "/FWIDTH"
                                clw = 0
                                SetFont(hdc, txMfDC, ch0, TextOutFontName, 1, ang, bBold, bItalic, bUnder, bStrike, clw)
                            ' /COL and /BKCOL restore the object's own text color and background;
                            ' the drawing pass applies them to the device at once.
                            Case "/COL"
                                TextOutColor = m_TextColor
                                If hdc <> 0 Then
                                    SetTextColor(hdc, TextOutColor)
                                    If fidEPS <> 0 Then
                                        EPSSetColor(TextOutColor)
                                    End If
                                End If
                            Case "/BKCOL"
                                sp1 = m_BkColor
                                sp2 = m_BkMode
                                If hdc <> 0 Then
                                    SetBkMode(hdc, sp2)
                                    SetBkColor(hdc, sp1)
                                End If
                            ' /BULLET and /NUMBER only stop bullets or numbers at later breaks.
                            ' numValue keeps its value, so a later bare NUMBER continues the
                            ' count.
                            Case "/BULLET"
                                bBulletOn = False
                            Case "/NUMBER"
                                bNumberOn = False
                        End Select

                    ' "+/-" uses the same code for charsets 0 and 2, and OutOneChar for all other
                    ' charsets.
                    Case "+"
                        If i2 = "+/-" Then
                            If ch0 = 0 Then
                                code1(0) = 177
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            ElseIf ch0 = 2 Then
                                code1(0) = 177
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            Else
                                i2 = "±"
                                OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                            End If
                        End If

                    ' "<->" works like MINUS, and only a tag of exactly one character matches
                    ' here.
                    Case "-"
                        If Len(i2) = 1 Then
                            If ch0 = 0 Then
                                code1(0) = 150
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(0) = FieldPoint(0) + ang / 10
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            ElseIf ch0 = 2 Then
                                i2 = "-"
                                OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                                GetCurrentPositionEx2(txMfDC, FieldPoint)
                                FieldPoint(0) = FieldPoint(0) + ang / 10
                                MoveToEx2(txMfDC, FieldPoint(0), FieldPoint(1))
                            Else
                                i2 = "-"
                                OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                            End If
                        End If

                    ' "<.>" works like DOT. Longer tags starting with "." are ignored.
                    Case "."
                        'Middle dot
                        If Len(i2) = 1 Then
                            If ch0 = 128 Then
                                i2 = ChrW(&HFF65)
                                OutOneChar(hdc, txMfDC, lx1, i2, tglinew, bWrap, angf, fontfactor, ch0, lposy, nIndent)
                            ElseIf ch0 = 2 Then
                                code1(0) = 215
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            Else
                                code1(0) = 183
                                OutOneByte(hdc, txMfDC, lx1, code1(0), tglinew, bWrap, angf, fontfactor, ch0, lposy)
                            End If
                        End If
                End Select
            End If
            ' Steps past the ">" of a tag or past a buffered character. After macro expansion l
            ' was 0, so the scan resumes at 1.
            l += 1
        Loop

        ' The drawing pass restores the alignment, background mode and background color it saved,
        ' unless pubRenderMetafile is set.
        If hdc <> 0 Then
            'Restore the device settings
            '--------------------
            If Not pubRenderMetafile Then
                SetTextAlign(hdc, olddc)
                SetBkMode(hdc, modemg)
                SetBkColor(hdc, mode2)
            End If
        Else
            'Store the final state of the text
            '-----------------------------------------------------------
            GetCurrentPositionEx2(txMfDC, FieldPoint)
            ' The measuring pass stores the last line end, negated for justified text, then
            ' records the ending size, font, color, width factor, pen position and background in
            ' the tLast fields.
            If vpe Then
                sctl.AddLine(-FieldPoint(0))
            Else
                sctl.AddLine(FieldPoint(0))
            End If
            ' tLastBkColor is -1 unless the background mode is 2 (opaque).
            tLastFactor = ang
            tLastFontName = TextOutFontName
            tLastCharSet = ch0
            tLastBold = bBold
            tLastItalic = bItalic
            tLastUnder = bUnder
            tLastStrike = bStrike
            tLastWidth = clw
            tLastColor = TextOutColor
            tLastOffsetX = FieldPoint(0)
            tLastOffsetY = FieldPoint(1)
            If sp2 = 2 Then
                tLastBkColor = sp1
            Else
                tLastBkColor = -1 'Transparent
            End If
        End If
        'Reset the font
        '----------------------
        SetFont(hdc, txMfDC, 0, Nothing, 2, ang, bBold, bItalic, bUnder, bStrike, clw)
        ' Mode 2 resets the font in both passes, and then the measuring Graphics is disposed.
        txMfDC.g.Dispose()
    End Sub

End Class
