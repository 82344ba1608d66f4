Partial Friend Class MfMake
    ''' <summary>
    ''' TextOutEx2 lays out and draws one string of tagged text in two passes. With phdc = 0 it is
    ''' the measuring pass: glyphs go onto a private 1x1 bitmap DC only so the pen position gives
    ''' widths, and strings, line ends and item counts per run are recorded into sctl. With a
    ''' non-zero phdc it is the drawing pass: the same tags are walked again and the recorded items
    ''' are replayed onto phdc through sctl.PlayText. Both passes must therefore get the same
    ''' outstr, fontfactor, sc and bWrap and take the same branches.
    ''' </summary>
    Private Sub TextOutEx2(ByRef phdc As Integer, outstr As String, fontfactor As Single, sc As Single, bWrap As Boolean)
        ' tagText holds the body of the last tag read, between its "<" and ">", in its original
        ' case. Several branches then overwrite it with argument text: the bracket body for CALC
        ' and FORMAT, the tail after BULLET or NUMBER, or the value that a GET... tag inserts.
        ' prevTag copies it before the next tag is read.
        Dim tagText As String
        ' prevX is the pen x just before the last measured output. The width tests compare it with
        ' 0, so the first item on a line never wraps. It is also passed to the one-character
        ' helpers (OutGreek, OutOneChar, OutOneByte, OutUnicode) and to ParenthesisTask together
        ' with wrapWidth and bWrap.
        Dim prevX As Integer
        ' renderPts, renderTypes and renderCount are only handed to child.Render by PASTE in the
        ' drawing pass. Nothing else in this method reads or sets them.
        Dim renderPts(,) As Single
        Dim renderTypes() As Byte
        Dim renderCount As Integer
        ' hdc stays 0 for the whole measuring pass and equals phdc in the drawing pass. Every "hdc
        ' = 0" or "hdc <> 0" test below uses it to choose which pass's work to do.
        Dim hdc As Integer
        ' lineStartX and lineStartY mark where the line now collecting in lineBuf began on
        ' measureDC. Each AddStr for a finished or pending line records its text at this point.
        ' TS2 also overwrites them from sctl.GetPrevPos.
        Dim lineStartX As Integer
        Dim lineStartY As Integer
        Dim charWidth As Integer
        Dim tabPos As Single
        ' lineY is the baseline of the current line, counted from 0 at the first line. It grows by
        ' fontfactor times BreakHeight at each wrap, BR and BRN, or by the argument of BR, BRN, BH
        ' or BHN. Pen y values for new lines are derived from it, plus the character-set offset
        ' and yOffset.
        Dim lineY As Single
        ' stackX, stackY and stackCount form the position stack used by PUSH, POP, POPX, POPY,
        ' GET, GETX, GETY and EXCG, and passed to GBoxTask and LineTask. Only entries below
        ' stackCount are valid. The arrays start as Nothing and may be longer than stackCount.
        Dim stackX() As Integer
        Dim stackY() As Integer
        Dim stackCount As Integer
        ' bulletOn and numberOn stay set once a BULLET or NUMBER tag turns them on. Every later BR
        ' and BRN then calls BulletTag or NumberTag at the start of the new line, until /BULLET or
        ' /NUMBER clears them.
        Dim bulletOn As Boolean
        Dim numberOn As Boolean
        Dim fontWidth As Single
        Dim oldAlign As Integer
        Dim oldBkMode As Integer
        Dim oldBkColor As Integer
        ' justify is set only inside the TA_BOTH branch below. It makes hard line ends (BR, BH and
        ' the final line) store negated widths. At a wrap break with an empty line, it also closes
        ' the line at the start of a pending underscore run.
        Dim justify As Boolean
        ' indentX is the x at which every new line starts, whether the line comes from a wrap, BR,
        ' BRN, BH or BHN, or the byte, code-unit and one-character helpers. It is 0 until an
        ' INDENT tag sets it. /INDENT puts it back to 0.
        Dim indentX As Integer
        ' tmidCount counts TMID tags in this call, in both passes. It is compared with the limit
        ' taken from LimY2Str to cut the string short.
        Dim tmidCount As Integer
        Dim trailingTag As Boolean
        ' underscoreCount is the length of the current run of adjacent "<_>" tags. underscoreX is
        ' the pen x where the first of that run began. Only the justify wrap branch reads them.
        Dim underscoreCount As Integer
        Dim underscoreX As Integer
        Dim child As MfMake
        ' measureDC is the device context of the 1x1 bitmap. The measuring pass draws on it only
        ' to track the pen. The drawing pass still moves its pen for the size, POS and font tags,
        ' but reads no widths from it.
        Dim measureDC As Integer
        ' textLen bounds the main scan over outstr. Tags that splice text into outstr must change
        ' it in step with outstr.
        Dim textLen As Integer
        Dim idx As Integer
        ' keepFirst is 0 or 1 and is compared with idx, the 1-based index inside a text run. When
        ' it is 1, only the first character of a run can be an opening bracket that joins the
        ' following word.
        Dim keepFirst As Integer
        Dim pos As Integer
        Dim uniCode As Integer
        Dim tagName As String
        Dim ch As String
        Dim param As String
        Dim propPrefix As String
        Dim prevTag As String
        Dim nextChar As String
        Dim word As String
        ' bytes(0) holds the single byte written by the 0X tag and the byte-output symbol tags.
        ' bytes(1) is never used here.
        Dim bytes(1) As Byte
        Dim isUnder As Boolean
        Dim isBold As Boolean
        Dim isItalic As Boolean
        Dim isStrike As Boolean
        Dim curFontName As String
        Dim curCharSet As Short
        Dim newCharSet As Short
        ' pt receives pen positions from GetCurrentPositionEx2, with x in pt(0) and y in pt(1).
        ' GetTextExtentPoint32 writes a width and height into the same two slots. Many branches
        ' change one slot and pass both to MoveToEx2.
        Dim pt(1) As Integer
        ' ext receives the width of the trailing spaces or bracket cut from a line. That width is
        ' subtracted from prevX so the recorded line end excludes them.
        Dim ext(1) As Integer
        ' curSize is the current font size in scaled units. It starts at fontfactor, is multiplied
        ' by the size tags and is passed to every SetFont call.
        Dim curSize As Single
        Dim newSize As Single
        ' lineScale is curSize relative to fontfactor, kept as a running product and attached to
        ' every recorded item. It is exactly 1 outside size tags. The wrap code tests that value
        ' to decide whether the new line keeps a vertical offset.
        Dim lineScale As Single
        ' yOffset is the pen's distance from lineY at a line break. When lineScale is not 1, it is
        ' carried onto the new line.
        Dim yOffset As Integer
        Dim pasteDX As Single
        Dim pasteDY As Single
        Dim tmp As Integer
        Dim sep As Integer
        Dim pasteMode As Integer
        Dim bufLen As Integer
        Dim wordLen As Integer
        Dim lineLen As Integer
        Dim wrapWidth As Integer
        ' batchCount counts the AddStr items made for one text run in the measuring pass, or holds
        ' the count read back in the drawing pass.
        Dim batchCount As Integer
        Dim elapsed As Integer
        Dim isPunct As Boolean
        Dim defIdx As Integer
        Dim depth As Integer
        Dim keyLen As Integer
        Dim bkColor As Integer
        Dim bkMode As Integer
        Dim bulletParam As Single
        Dim bulletStr As String
        Dim numberValue As Integer
        Dim numberParam As Single
        Dim numberPrefix As String
        Dim numberSuffix As String
        Dim tabKind As Integer
        Dim pointSize As Single
        Dim charCode As Integer
        Dim starPos As Integer
        Dim strParam As Single
        Dim knownProp As Boolean
        ' textBuf collects plain characters between tags. Text-producing tags such as GT, LT,
        ' DATE, PAGE, CALC and FORMAT also write into it. lineBuf holds the part of the current
        ' run that sits on the current line while the measuring pass wraps it.
        Dim textBuf As MfStringBuilder = New MfStringBuilder
        Dim lineBuf As MfStringBuilder = New MfStringBuilder
        Dim gr As Graphics
        Dim wordPattern As String
        Dim noBreakChars As String
        Dim handled As Boolean
        Dim strLen As Integer
        Dim spaces As Integer

        ' pointSize is used only by BH and BHN inside a table.
        pointSize = Val(PointStr)
        ' Bullet and numbering defaults for this call. The BULLET and NUMBER tags replace them.
        bulletParam = 2
        ' The default bullet is itself tagged text, a font tag followed by a byte tag. It is
        ' passed to BulletTag as it stands unless a BULLET tag supplies another string.
        bulletStr = "<Symbol><0xB7>"
        ' The counter starts at 0. A bare NUMBER tag, and each BR or BRN while numbering is on,
        ' add one before NumberTag runs, so the first number shown is 1 unless a NUMBER tag gives
        ' a start value.
        numberValue = 0
        numberParam = 3
        numberPrefix = ""
        numberSuffix = "."

        ' Unless PreserveDef is set, DEF definitions and FRAC settings from earlier calls are
        ' discarded.
        If Not PreserveDef Then
            ' With the count back at 0, the next DEF passes the Mod 10 test and ReDim Preserve
            ' builds the array again from Nothing.
            pub_sdef = Nothing
            pub_ndef = 0
            ' These are the values FRAC keeps for any of its three parameters that a FRAC tag does
            ' not give.
            Frac_LineWidth = 0.5
            Frac_XMargin = 15
            Frac_YMargin = 10
        End If
        ' Only the drawing pass touches the caller's DC. Its previous alignment and background are
        ' saved here for the restore at the end.
        If phdc <> 0 Then
            ' From here on hdc, not phdc, tells which pass is running. phdc is only read again
            ' through hdc.
            hdc = phdc
            ' Alignment 0 draws at the given coordinates and leaves the pen where it is, since
            ' positions come from the recorded items.
            oldAlign = SetTextAlign(hdc, 0)
            ' With pubTransparentIfFilled set and FillStyle above 1, the background mode is forced
            ' to 1 (TRANSPARENT) whatever m_BkMode says.
            If pubTransparentIfFilled Then
                If FillStyle > FillStyleConstants.FSTransparent Then
                    oldBkMode = SetBkMode(hdc, BkModeConstants.BKM_TRANSPARENT)
                Else
                    oldBkMode = SetBkMode(hdc, m_BkMode)
                End If
            Else
                oldBkMode = SetBkMode(hdc, m_BkMode)
            End If
            ' The background colour always starts from m_BkColor. The BK tags change it later and
            ' /BKCOL returns to it.
            oldBkColor = SetBkColor(hdc, m_BkColor)
        End If

        ' The starting style is copied from m_Font. The B, I, U and STRIKE tags and their closing
        ' forms change only these local copies, never m_Font.
        With m_Font
            isBold = .Bold
            isItalic = .Italic
            isUnder = .Underline
            isStrike = .Strikeout
            ' The "@" prefix selects the vertical variant of a GDI font.
            If .GdiVerticalFont Then
                curFontName = "@" & .Name
            Else
                curFontName = .Name
            End If
            ' curCharSet decides the baseline offset applied below. It also decides which byte or
            ' character the symbol tags such as DOT, X, MINUS and PLUSMN write.
            curCharSet = .GdiCharSet
        End With

        ' LastFontFactor keeps the unscaled factor. From here on fontfactor includes sc and is the
        ' base size that the size tags return to.
        LastFontFactor = fontfactor
        fontfactor = sc * fontfactor
        ' /COL returns to this same m_TextColor. The colour tags overwrite TextOutColor in both
        ' passes, so both track the same colour.
        TextOutColor = m_TextColor
        ' bkColor and bkMode are local copies. The BK tags change them, PASTE re-applies them
        ' after a child draws, /BKCOL resets them, and the final tLastBkColor is derived from
        ' them.
        bkColor = m_BkColor
        bkMode = m_BkMode
        ' wrapWidth is the available line width, in the same scaled units as the pen x on
        ' measureDC. Widths are compared with "<=", so text that ends exactly at wrapWidth stays
        ' on the line.
        wrapWidth = CInt(sctl.tw)

        ' Size and scale start at the base, so lineScale 1 means the text is at fontfactor.
        curSize = fontfactor
        lineScale = 1

        ' measureDC is only a measuring surface, and nothing drawn on it is shown.
        gr = Graphics.FromImage(pubBitmap1x1)
        ' GetHdc locks the Graphics until ReleaseHdc. Both exits from this method release the HDC
        ' before disposing the Graphics. The IntPtr is converted to the Integer form that the DC
        ' helpers here take.
        measureDC = gr.GetHdc.ToInt32
        ' Alignment 1 is TA_UPDATECP. Every TextOut on measureDC then draws at the current
        ' position and moves it past the text, so reading the position before and after a TextOut
        ' gives the text's extent. All measuring below depends on this.
        SetTextAlign(measureDC, 1)
        ' Character spacing is scaled by sc so measured widths match the scaled output.
        SetTextCharacterExtra(measureDC, CInt(m_TextCharacterExtra * sc))
        ' SetFont gets both DCs and the full style, so the measuring pass and the drawing pass
        ' select the same font at the same tag and measured widths match the drawn text.
        SetFont(hdc, measureDC, curCharSet, curFontName, 0, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)

        ' Character set 128 starts at y = 0, and every other set starts FontBaseline percent of
        ' fontfactor higher. Example: fontfactor 100 and FontBaseline 20 start the pen at y = -20.
        ' Every later font switch across the 128 boundary moves the pen by the same amount, so
        ' both families share one line position.
        If curCharSet = 128 Then
            MoveToEx2(measureDC, 0, 0)
        Else
            MoveToEx2(measureDC, 0, -fontfactor * FontBaseline / 100)
        End If

        ' In the measuring pass only, charWidth is the width of "2" and becomes the unit for TAB,
        ' INDENT and LTEXT. In the drawing pass charWidth stays 0. LastBreakHeight is the line
        ' height without sc.
        If hdc = 0 Then
            ' GetTextExtentPoint32 writes the width and height of "2" into pt(0) and pt(1).
            ' charWidth therefore follows the starting font and size only, not fonts chosen by
            ' later tags.
            GetTextExtentPoint32(measureDC, "2", 1, pt(0))
            charWidth = pt(0)
            ' sctl.fonth receives the scaled height of that character.
            sctl.fonth = pt(1)
            LastTabWidth = charWidth
            LastBreakHeight = pt(1) / sc
        End If
        ' Word characters are ASCII letters, digits, period and apostrophe; they stick together
        ' and wrap as one word. Any other character is a break opportunity of its own.
        wordPattern = "[0-9A-Za-z.']"
        ' Closing brackets and punctuation that must not begin a line. NOBREAK and DOBREAK change
        ' this list for the rest of this call only.
        noBreakChars = ")>]}〕】）〉］｝》」』≫、。ー､｡ｰ.,:;．，：；"

        '*** analyze breaks
        If (TextAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH Then
            ' An empty or Nothing string in justify mode returns here, after restoring the
            ' caller's DC and releasing measureDC, so outstr(strLen - 1) below never runs on an
            ' empty string. Unlike the normal end, this return records no closing line and leaves
            ' the tLast fields unchanged. Outside justify mode an empty string skips the scan loop
            ' and ends normally.
            If String.IsNullOrEmpty(outstr) Then
                If hdc <> 0 AndAlso Not pubRenderMetafile Then
                    SetTextAlign(hdc, oldAlign)
                    SetBkMode(hdc, oldBkMode)
                    SetBkColor(hdc, oldBkColor)
                End If
                ' Mode 2 is the same closing SetFont call made at the normal end of the method.
                SetFont(hdc, measureDC, 0, Nothing, 2, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                gr.ReleaseHdc()
                gr.Dispose()
                Exit Sub
            End If
            strLen = outstr.Length
            ' A final "<" is taken off before the rewrite and put back after it. The rewritten
            ' string then still ends with the "<" that flushes the last text run.
            If outstr(strLen - 1) = "<"c Then
                strLen = strLen - 1
                outstr = outstr.Substring(0, strLen)
                trailingTag = True
            End If
            ' Justify mode rewrites the string before the scan. Each space outside a tag becomes a
            ' "<_>" tag so it is recorded as a separate item, while text inside tags is left
            ' untouched. idx counts "<" minus ">", so spaces inside tags such as "<FONT Times New
            ' Roman>" are not rewritten.
            justify = True
            ' textBuf is used for the rewrite here and is initialised again before the main scan.
            textBuf.InitBuffer(1024, 1024)

            ' When lstrlen reports the same length as the .NET string, this loop is used. It skips
            ' the test for characters above 255.
            If lstrlen(outstr) = strLen Then
                '単純な文字なら1バイトづつコピー
                idx = 0
                For pos = 0 To strLen - 1
                    ch = outstr.Chars(pos)
                    charCode = AscW(ch)
                    ' Code 60 is "<", 62 is ">" and 32 is a space.
                    If charCode = 60 Then
                        idx = idx + 1
                    ElseIf charCode = 62 Then
                        idx = idx - 1
                    ElseIf idx = 0 Then
                        ' Example: "a b<FONT x y>c d" becomes "a<_>b<FONT x y>c<_>d". The spaces
                        ' inside the FONT tag are kept because idx is 1 there.
                        If charCode = 32 Then ch = "<_>"
                    End If
                    textBuf.AddString(ch)
                Next pos
            Else
                '単純でないならUNICODEの判定を行う
                idx = 0
                ' This loop gives the same result as the first one for every character up to 255.
                ' It differs only in the branch for characters above 255.
                For pos = 0 To strLen - 1
                    ch = outstr.Chars(pos)
                    charCode = AscW(ch)
                    If charCode = 60 Then
                        idx = idx + 1
                    ElseIf charCode = 62 Then
                        idx = idx - 1
                    ElseIf idx = 0 Then
                        If charCode = 32 Then
                            ch = "<_>"
                        ElseIf charCode > 255 Then
                            ' An empty tag after each character above 255 ends the text run there.
                            ' Each such character is then measured and recorded on its own, and
                            ' the empty-tag case adds a "<_>" item after it.
                            If pos < strLen Then ch = ch & "<>"
                        End If
                    End If
                    textBuf.AddString(ch)
                Next pos
            End If
            ' outstr is replaced by the rewritten text, so the scan and any DEF expansion see
            ' "<_>" tags where the spaces were.
            If trailingTag Then
                outstr = textBuf.Value & "<"
            Else
                outstr = textBuf.Value
            End If
        End If

        ' textLen is the loop bound. Every rewrite of outstr (DEF expansion, the GET... tags,
        ' TMID's limit) must update it.
        textLen = Len(outstr)
        ' pos is 1-based to match Mid, while outstr(pos - 1) below indexes the 0-based characters.
        pos = 1

        'bWrap=TRUEならワード折り返し　9.5以降
        keepFirst = 0
        ' Wrap option bit 1 sets keepFirst to 1. This ties an opening bracket at the start of a
        ' run to the following word and carries an opening bracket at a line end to the next line.
        If bWrap Then
            'wrapoption=0 通常の折り返し
            'wrapoption=1 最初の文字位置を維持した折返し
            If (WrapOption And 1) = 1 Then keepFirst = 1
        End If

        textBuf.InitBuffer(1024, 1024)
        lineBuf.InitBuffer(1024, 1024)
        ' Main scan, with pos 1-based. Plain characters collect in textBuf, and a "<" flushes that
        ' run and then reads one tag. Nothing after the loop flushes textBuf, so text after the
        ' last tag is output only when the string ends with "<".
        Do While pos <= textLen
            ' outstr is read by index at every step. Tag handlers can therefore replace outstr and
            ' textLen during the scan, and the loop continues in the new string.
            ch = outstr(pos - 1)
            If ch <> "<" Then
                ' Plain characters are only buffered here. Nothing is measured or recorded until
                ' the next "<" is reached.
                textBuf.AddString(ch)
            Else
                ' bufLen also serves the underscore test after the tag is read. A value of 0 there
                ' means this tag directly follows the previous one.
                bufLen = textBuf.Length
                ' An empty run records nothing, not even an AddBatch. The drawing pass skips the
                ' same runs, provided both passes build the same textBuf.
                If bufLen <> 0 Then
                    With sctl
                        ' Drawing pass: replay as many recorded items as the measuring pass
                        ' counted for this run through AddBatch. Wrap decisions are taken from the
                        ' measuring pass, not recomputed here.
                        If hdc <> 0 Then
                            batchCount = .GetNumBatch()
                            For idx = 1 To batchCount
                                .PlayText(hdc)
                            Next
                        Else
                            batchCount = 0
                            ' The run's first line starts wherever the previous run or tag left
                            ' the pen, not at indentX.
                            GetCurrentPositionEx2(measureDC, pt)
                            lineStartX = pt(0)
                            lineStartY = pt(1)
                            ' word holds the current word. Nothing and "" both have Len 0, which
                            ' is all the tests below check.
                            word = Nothing
                            lineBuf.SetNullString()
                            ' One extra index past the buffer end makes the last pending word
                            ' flush through the non-word branch before the run is recorded.
                            bufLen = bufLen + 1
                            ' idx walks the run 1-based. It can skip one extra position when a
                            ' no-break character pulls in the character after it.
                            idx = 1
                            Do
                                ' tagName is reused to hold one character of the run. It is set to
                                ' "" whenever that character has been moved into word, so the
                                ' single-character block further down skips it.
                                tagName = textBuf.MidStr(idx, 1)
                                If tagName Like wordPattern Then
                                    word = word & tagName
                                    tagName = ""
                                ElseIf (tagName Like "[(<{[]") AndAlso (idx = keepFirst) Then
                                    word = word & tagName
                                    tagName = ""
                                Else
                                    ' A space or hyphen ends the word and stays with it, so a
                                    ' break falls after it.
                                    If tagName = " " OrElse tagName = "-" Then
                                        word = word & tagName
                                        tagName = ""
                                    End If
                                    ' word is measured only when a non-word character, or the end
                                    ' of the run, closes it.
                                    wordLen = Len(word)
                                    If wordLen <> 0 Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        prevX = pt(0)
                                        ' With TA_UPDATECP the 0,0 arguments are ignored. pt(0)
                                        ' afterwards is the right edge of the word on the current
                                        ' line.
                                        modMain.TextOut(measureDC, 0, 0, word, lstrlen(word))
                                        GetCurrentPositionEx2(measureDC, pt)
                                        ' A word stays on the current line when it ends within
                                        ' wrapWidth, when wrapping is off, or when it began at x =
                                        ' 0. The last rule keeps a word wider than wrapWidth from
                                        ' producing an empty line before it.
                                        If (prevX = 0) OrElse (pt(0) <= wrapWidth) OrElse Not bWrap Then
                                            ' A word that fits is drawn on measureDC and added to
                                            ' the pending line. Nothing is recorded in sctl until
                                            ' the line closes.
                                            lineBuf.AddString(word)
                                        Else
                                            ' handled is set when the bracket rule has already
                                            ' closed the line, so the justify and plain branches
                                            ' that follow are skipped.
                                            handled = False
                                            '最初の文字位置を保つWRAPモード wrapoption=1
                                            lineLen = lineBuf.Length
                                            ' With wrap option 1, when the line so far ends with
                                            ' an opening bracket, the bracket moves to the next
                                            ' line together with the word. A line holding only the
                                            ' bracket is closed as it is. Example: lineBuf "abc ("
                                            ' gives spaces = 2. "abc" is recorded, the line ends
                                            ' at prevX minus the width of " (", and word becomes
                                            ' "(" plus the word without leading spaces.
                                            If keepFirst = 1 AndAlso lineLen > 0 Then
                                                If lineBuf.RightStr(1) Like "[(<{[]" Then
                                                    ' When the bracket is the only thing on the line, it
                                                    ' becomes the whole recorded line, closed at prevX.
                                                    ' word keeps its value, so in this case the bracket
                                                    ' is not carried over.
                                                    If lineLen = 1 Then
                                                        .AddStr(lineStartX, lineStartY, lineBuf.RightStr(1), 0, lineScale, False)
                                                        .AddLine(prevX)
                                                    Else
                                                        spaces = 1
                                                        ' spaces starts at 1 so the bracket itself is
                                                        ' counted, then grows over the spaces just before
                                                        ' it.
                                                        Do
                                                            If lineLen - spaces = 0 Then Exit Do
                                                            If lineBuf.MidStr(lineLen - spaces, 1) <> " " Then Exit Do
                                                            spaces = spaces + 1
                                                        Loop
                                                        ' lineLen equals lineBuf.Length here, so this
                                                        ' records the line without the bracket and the
                                                        ' spaces before it.
                                                        .AddStr(lineStartX, lineStartY, lineBuf.LeftStr(lineBuf.Length - spaces), 0, lineScale, False)
                                                        ' The font on measureDC is still the one the line
                                                        ' was drawn in, because no tag occurs inside a run,
                                                        ' so this width matches what was drawn.
                                                        GetTextExtentPoint32(measureDC, lineBuf.RightStr(spaces), spaces, ext(0))
                                                        .AddLine(prevX - ext(0))
                                                        ' word now starts with the bracket. It is not a lone
                                                        ' space, so the step after the line move draws and
                                                        ' buffers it on the new line.
                                                        word = lineBuf.RightStr(1) & LTrim(word)
                                                    End If
                                                    handled = True
                                                End If
                                            End If

                                            ' Every path through this block calls AddStr once and
                                            ' closes the line once. That matches the single
                                            ' batchCount increment after it.
                                            If Not handled Then
                                                If justify Then
                                                    ' A non-empty lineBuf is trimmed and closed. The
                                                    ' underscore branch only applies when the line ran
                                                    ' out with nothing buffered.
                                                    If lineBuf.Length > 0 Then
                                                        '■後ろの空白文字をすべて取り除く2013.08.01
                                                        spaces = 0
                                                        ' Trailing spaces are left out of the recorded
                                                        ' string and their measured width is taken off the
                                                        ' line end. Example: lineBuf "ab  " records "ab" and
                                                        ' closes the line at prevX minus the width of two
                                                        ' spaces. The same trimming is repeated in each
                                                        ' branch below.
                                                        lineLen = lineBuf.Length
                                                        Do
                                                            If lineLen - spaces = 0 Then Exit Do
                                                            If lineBuf.MidStr(lineLen - spaces, 1) <> " " Then Exit Do
                                                            spaces = spaces + 1
                                                        Loop
                                                        If spaces > 0 Then
                                                            .AddStr(lineStartX, lineStartY, lineBuf.LeftStr(lineBuf.Length - spaces), 0, lineScale, False)
                                                            GetTextExtentPoint32(measureDC, lineBuf.RightStr(spaces), spaces, ext(0))
                                                            .AddLine(prevX - ext(0))
                                                        Else
                                                            .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                            .AddLine(prevX)
                                                        End If
                                                    ElseIf underscoreCount > 0 Then
                                                        ' In justify mode an empty lineBuf with pending
                                                        ' underscore tags means the line ran out on a row of
                                                        ' "<_>" spaces. DecrementStr is given the length of
                                                        ' that row, and the line is closed at underscoreX,
                                                        ' where the first of them started, so those spaces
                                                        ' do not count in the line width.
                                                        .DecrementStr(underscoreCount)
                                                        .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                        .AddLine(underscoreX)
                                                    Else
                                                        ' An empty lineBuf with no underscore run still
                                                        ' records an empty string, so the
                                                        ' one-item-per-closed-line count stays true.
                                                        .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                        .AddLine(prevX)
                                                    End If
                                                Else
                                                    '■後ろの空白文字をすべて取り除く2013.08.01
                                                    spaces = 0
                                                    ' Outside justify mode the same trimming applies. An
                                                    ' empty line is closed at prevX, and the underscore
                                                    ' position is never used.
                                                    lineLen = lineBuf.Length
                                                    Do
                                                        If lineLen - spaces = 0 Then Exit Do
                                                        If lineBuf.MidStr(lineLen - spaces, 1) <> " " Then Exit Do
                                                        spaces = spaces + 1
                                                    Loop
                                                    If spaces > 0 Then
                                                        .AddStr(lineStartX, lineStartY, lineBuf.LeftStr(lineBuf.Length - spaces), 0, lineScale, False)
                                                        GetTextExtentPoint32(measureDC, lineBuf.RightStr(spaces), spaces, ext(0))
                                                        .AddLine(prevX - ext(0))
                                                    Else
                                                        .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                        .AddLine(prevX)
                                                    End If
                                                End If
                                            End If
                                            ' The new line starts empty. The word that did not fit
                                            ' is added to it below.
                                            lineBuf.SetNullString()
                                            ' batchCount follows the AddStr just made. The drawing
                                            ' pass replays exactly this many items for the run, so
                                            ' a mismatch would shift every later item.
                                            batchCount = batchCount + 1
                                            If lineScale = 1 Then
                                                yOffset = 0
                                            Else
                                                ' With lineScale 1 the new line starts on its own
                                                ' baseline. Inside SUP, SUB, BIG or FSIZE the pen's
                                                ' offset from lineY is carried over, so raised or
                                                ' lowered text keeps its position on the next line.
                                                yOffset = CInt(pt(1) - lineY)
                                            End If
                                            ' The new baseline is one line lower in base-size
                                            ' units. fontfactor, not curSize, is used, so a break
                                            ' inside SUP or BIG still moves by a full line.
                                            lineY = lineY + fontfactor * BreakHeight
                                            If curCharSet = 128 Then
                                                ' Example in set 128 with fontfactor 100 and
                                                ' BreakHeight 1.1: the pen at y 110 on lineY 120
                                                ' under SUP gives yOffset -10. lineY becomes 230 and
                                                ' the pen moves to 220.
                                                pt(1) = CInt(lineY + yOffset)
                                            Else
                                                ' Fonts of any character set other than 128 sit
                                                ' FontBaseline percent of fontfactor above lineY,
                                                ' the same offset applied at the start.
                                                pt(1) = CInt(lineY - fontfactor * FontBaseline / 100 + yOffset)
                                            End If
                                            ' The new line starts at indentX, not at the x where
                                            ' the run began.
                                            MoveToEx2(measureDC, indentX, pt(1))
                                            lineStartX = indentX
                                            lineStartY = pt(1)
                                            ' A lone space that caused the break is dropped
                                            ' instead of starting the new line.
                                            If word <> " " Then
                                                ' The overflowing word is drawn again at the new
                                                ' line start, so the pen ends just past it and the
                                                ' next width test starts from there.
                                                modMain.TextOut(measureDC, 0, 0, word, lstrlen(word))
                                                lineBuf.AddString(word)
                                            End If
                                        End If
                                    End If
                                    ' word is cleared whether it stayed on the line or moved, so
                                    ' the next word starts empty.
                                    word = ""
                                End If
                                ' tagName here holds the single non-word character just read. Such
                                ' characters are measured and wrapped one at a time, which gives
                                ' each of them a break opportunity.
                                If Len(tagName) <> 0 Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    prevX = pt(0)
                                    modMain.TextOut(measureDC, 0, 0, tagName, lstrlen(tagName))
                                    GetCurrentPositionEx2(measureDC, pt)

                                    ' Characters in noBreakChars never start a line. They stay on
                                    ' the current line even past wrapWidth, and one directly
                                    ' following no-break character is pulled in with them.
                                    isPunct = False
                                    ' The no-break test runs only with wrapping on. With bWrap
                                    ' off, isPunct stays False and "Not bWrap" already keeps every
                                    ' character on the line.
                                    If bWrap Then
                                        '後ろの文字に句点等があれば、それらも含める
                                        isPunct = (noBreakChars.IndexOf(tagName, StringComparison.Ordinal) >= 0)
                                        If isPunct Then
                                            ' Example: "。」" in a run that reaches wrapWidth. "。"
                                            ' is in the list, "」" follows and is also in the list,
                                            ' so both stay on the current line and idx skips the
                                            ' second.
                                            If (idx + 1) <= bufLen Then
                                                nextChar = textBuf.MidStr(idx + 1, 1)
                                                If noBreakChars.IndexOf(nextChar, StringComparison.Ordinal) >= 0 Then
                                                    tagName = tagName & nextChar
                                                    idx = idx + 1
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' isPunct bypasses the width test, so a no-break character
                                    ' never triggers a line break.
                                    If (prevX = 0) OrElse (pt(0) <= wrapWidth) OrElse Not bWrap OrElse isPunct Then
                                        lineBuf.AddString(tagName)
                                    Else
                                        handled = False
                                        lineLen = lineBuf.Length
                                        ' This mirrors the word path above with tagName in place
                                        ' of word. Here the bracket is simply put before the
                                        ' character, since a single character has no leading
                                        ' spaces to trim.
                                        If keepFirst = 1 AndAlso lineLen > 0 Then
                                            If lineBuf.RightStr(1) Like "[(<{[]" Then
                                                If lineLen = 1 Then
                                                    .AddStr(lineStartX, lineStartY, lineBuf.RightStr(1), 0, lineScale, False)
                                                    .AddLine(prevX)
                                                Else
                                                    spaces = 1
                                                    Do
                                                        If lineLen - spaces = 0 Then Exit Do
                                                        If lineBuf.MidStr(lineLen - spaces, 1) <> " " Then Exit Do
                                                        spaces = spaces + 1
                                                    Loop
                                                    .AddStr(lineStartX, lineStartY, lineBuf.LeftStr(lineLen - spaces), 0, lineScale, False)
                                                    GetTextExtentPoint32(measureDC, lineBuf.RightStr(spaces), spaces, ext(0))
                                                    .AddLine(prevX - ext(0))
                                                    ' tagName now holds the bracket followed by the
                                                    ' character. Both are drawn on the new line below.
                                                    tagName = lineBuf.RightStr(1) & tagName
                                                End If
                                                handled = True
                                            End If
                                        End If

                                        If Not handled Then
                                            If justify Then
                                                If lineBuf.Length > 0 Then
                                                    '■後ろの空白文字をすべて取り除く2013.08.01
                                                    spaces = 0
                                                    lineLen = lineBuf.Length
                                                    Do
                                                        If lineLen - spaces = 0 Then Exit Do
                                                        If lineBuf.MidStr(lineLen - spaces, 1) <> " " Then Exit Do
                                                        spaces = spaces + 1
                                                    Loop
                                                    If spaces > 0 Then
                                                        .AddStr(lineStartX, lineStartY, lineBuf.LeftStr(lineBuf.Length - spaces), 0, lineScale, False)
                                                        GetTextExtentPoint32(measureDC, lineBuf.RightStr(spaces), spaces, ext(0))
                                                        .AddLine(prevX - ext(0))
                                                    Else
                                                        .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                        .AddLine(prevX)
                                                    End If
                                                ElseIf underscoreCount > 0 Then
                                                    ' As in the word path, the line is closed where the
                                                    ' underscore run began, so those spaces add nothing
                                                    ' to the line width.
                                                    .DecrementStr(underscoreCount)
                                                    .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                    .AddLine(underscoreX)
                                                Else
                                                    .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                    .AddLine(prevX)
                                                End If
                                            Else
                                                '■後ろの空白文字をすべて取り除く2013.08.01
                                                spaces = 0
                                                lineLen = lineBuf.Length
                                                Do
                                                    If lineLen - spaces = 0 Then Exit Do
                                                    If lineBuf.MidStr(lineLen - spaces, 1) <> " " Then Exit Do
                                                    spaces = spaces + 1
                                                Loop
                                                If spaces > 0 Then
                                                    .AddStr(lineStartX, lineStartY, lineBuf.LeftStr(lineBuf.Length - spaces), 0, lineScale, False)
                                                    GetTextExtentPoint32(measureDC, lineBuf.RightStr(spaces), spaces, ext(0))
                                                    .AddLine(prevX - ext(0))
                                                Else
                                                    .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                                    .AddLine(prevX)
                                                End If
                                            End If
                                        End If
                                        lineBuf.SetNullString()
                                        ' One AddStr on each branch above matches this single
                                        ' increment.
                                        batchCount = batchCount + 1

                                        If lineScale = 1 Then
                                            yOffset = 0
                                        Else
                                            yOffset = CInt(pt(1) - lineY)
                                        End If
                                        lineY = lineY + fontfactor * BreakHeight

                                        If curCharSet = 128 Then
                                            pt(1) = CInt(lineY + yOffset)
                                        Else
                                            pt(1) = CInt(lineY - fontfactor * FontBaseline / 100 + yOffset)
                                        End If
                                        MoveToEx2(measureDC, indentX, pt(1))
                                        lineStartX = indentX
                                        lineStartY = pt(1)

                                        ' Spaces and hyphens were moved into word above, so
                                        ' tagName here is never a lone space and no such check is
                                        ' needed before drawing it.
                                        modMain.TextOut(measureDC, 0, 0, tagName, lstrlen(tagName))
                                        lineBuf.AddString(tagName)
                                    End If
                                End If
                                idx = idx + 1
                            Loop While idx <= bufLen
                            ' The last line of the run is recorded without AddLine. The next run
                            ' or tag continues on that same line, and the line is closed by a
                            ' later break, a BR or the end of the call.
                            If lineBuf.Length <> 0 Then
                                .AddStr(lineStartX, lineStartY, lineBuf.Value, 0, lineScale, False)
                                batchCount = batchCount + 1
                            End If
                            ' Records how many AddStr items this run produced: one per closed line
                            ' plus one for the unfinished remainder. The drawing pass reads this
                            ' back through GetNumBatch, so every AddStr above must be matched by
                            ' an increment of batchCount.
                            .AddBatch(batchCount)
                        End If
                    End With
                End If
                ' Tag reader: depth counts nested "<", so a tag can hold other tags, as in a CALC
                ' expression. A tag left open at the end of the string is read as an empty tag.
                textBuf.SetNullString()
                ' prevTag keeps the previous tag for the underscore-run test.
                prevTag = tagText
                tagText = ""
                ' depth 1 stands for the "<" that started this tag.
                depth = 1
                Do
                    pos = pos + 1
                    ch = Mid(outstr, pos, 1)
                    ' Reaching the end of outstr with the tag still open discards what was read.
                    ' "abc<FONT" therefore ends with an empty tag after "abc" is flushed.
                    If Len(ch) = 0 Then
                        tagText = ""
                        Exit Do
                    End If
                    charCode = AscW(ch)
                    If charCode = 62 Then
                        ' Only the ">" that closes the outer level ends the tag. "<A<B>C>" reads
                        ' "A<B>C", with the inner brackets kept in tagText.
                        If depth = 1 Then Exit Do
                        depth = depth - 1
                    ElseIf charCode = 60 Then
                        depth = depth + 1
                    End If
                    tagText = tagText & ch
                Loop
                ' tagName is the upper-case form used for matching. tagText keeps the original
                ' case for font names, DEF bodies and the lower-case Greek test.
                tagName = UCase(tagText)
                param = tagName & " "
                keyLen = Len(param)

                ' The newest definition is tried first, so a later DEF of the same name wins. The
                ' key includes the trailing space that DEF stores, so "<AB>" does not match a
                ' definition named ABC. On a match the body replaces the tag and the remaining
                ' string becomes the whole input. Already processed text is dropped, pos 0 becomes
                ' 1 after the increment at the loop end, and the body is scanned for tags like any
                ' other input. tagName "0" routes to the "0" case, where a bare "0" does nothing.
                For defIdx = pub_ndef - 1 To 0 Step -1
                    If Left(pub_sdef(defIdx), keyLen) = param Then
                        ' Example: DEF "hi <B>hello</B>" is stored as "HI <B>hello</B>". For
                        ' outstr "x<HI>y", "x" was flushed at the "<" and pos is on ">", so outstr
                        ' becomes "<B>hello</B>y".
                        outstr = Mid(pub_sdef(defIdx), keyLen + 1) & Mid(outstr, pos + 1)
                        pos = 0
                        textLen = Len(outstr)
                        tagName = "0"
                        Exit For
                    End If
                Next defIdx

                ' Tags are matched in upper case, so "<b>" and "<B>" are the same tag. A tag whose
                ' first character has no case here, or whose full name matches nothing inside its
                ' case, is ignored silently in both passes.
                Select Case Left(tagName, 1)
                    ' An empty tag "<>" or a tag left open at the end. Measuring records a "<_>"
                    ' item, which the drawing pass plays back.
                    Case ""          'ESCAPE
                        If hdc <> 0 Then
                            sctl.PlayText(hdc)
                        Else
                            ' The placeholder is recorded at 0,0 without moving the measuring pen,
                            ' unlike the "_" tag, which also advances the pen by one space.
                            sctl.AddStr(0, 0, "<_>", 0, lineScale, False)
                        End If
                    Case "_"
                        ' Consecutive underscore tags with no text between them form one run,
                        ' because bufLen is the length of text flushed at this tag. underscoreX
                        ' keeps where the first of the run started, for the justify break.
                        If prevTag = "_" And bufLen = 0 Then
                            underscoreCount = underscoreCount + 1
                        Else
                            underscoreCount = 1
                        End If
                        ' The drawing pass replays the single "<_>" item recorded for this tag.
                        If hdc <> 0 Then
                            sctl.PlayText(hdc)
                        Else
                            ' Only the first tag of a run records underscoreX, so it stays at the
                            ' position before the whole run of spaces.
                            If underscoreCount = 1 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                underscoreX = pt(0)
                            End If
                            sctl.AddStr(0, 0, "<_>", 0, lineScale, False)
                            ' Advances the measuring pen by the width of one space.
                            modMain.TextOut(measureDC, 0, 0, " ", 1)
                        End If
                    Case "0"        'アスキー文字
                        If tagName Like "0X*" Then
                            If hdc <> 0 Then
                                ' The drawing pass replays the one item recorded for this tag.
                                sctl.PlayText(hdc)
                            Else
                                ' "<0xNN>" writes one byte in the current character set. The
                                ' measuring pass wraps it like a single character, starting a new
                                ' line at indentX when it passes wrapWidth.
                                bytes(0) = CByte(Val("&H" & Mid(tagName, 3)))
                                GetCurrentPositionEx2(measureDC, pt)
                                prevX = pt(0)
                                modMain.TextOutNum(measureDC, 0, 0, bytes(0), 1)
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Or evaluates all three operands, unlike the OrElse in the run
                                ' loop, but the result is the same.
                                If (prevX = 0) Or (pt(0) <= wrapWidth) Or Not bWrap Then
                                    ' The item stores its own position and the byte value with no
                                    ' string. Exactly one AddStr is made on either branch,
                                    ' matching the single PlayText of the drawing pass.
                                    sctl.AddStr(prevX, pt(1), Nothing, bytes(0), lineScale, False)
                                Else
                                    ' The line is closed at prevX, the x before this character, so
                                    ' its width excludes the character that moved.
                                    sctl.AddLine(prevX)
                                    If lineScale = 1 Then
                                        yOffset = 0
                                    Else
                                        yOffset = CInt(pt(1) - lineY)
                                    End If
                                    lineY = lineY + fontfactor * BreakHeight

                                    If curCharSet = 128 Then
                                        pt(1) = CInt(lineY + yOffset)
                                    Else
                                        pt(1) = CInt(lineY - fontfactor * FontBaseline / 100 + yOffset)
                                    End If
                                    MoveToEx2(measureDC, indentX, pt(1))
                                    modMain.TextOutNum(measureDC, 0, 0, bytes(0), 1)
                                    ' On the new line the byte is drawn and recorded at indentX.
                                    sctl.AddStr(indentX, pt(1), Nothing, bytes(0), lineScale, False)
                                End If
                            End If
                        ElseIf tagName Like "0U*" Then
                            If hdc <> 0 Then
                                sctl.PlayText(hdc)
                            Else
                                ' "<0uNNNN>" writes one UTF-16 code unit through TextOutW and is
                                ' wrapped the same way.
                                uniCode = CInt(Val("&H" & Mid(tagName, 3)))
                                GetCurrentPositionEx2(measureDC, pt)
                                prevX = pt(0)
                                modMain.TextOutW(measureDC, 0, 0, ChrW(uniCode), 1)
                                GetCurrentPositionEx2(measureDC, pt)
                                If (prevX = 0) Or (pt(0) <= wrapWidth) Or Not bWrap Then
                                    ' As with 0X, one AddStr is made on either branch, and the
                                    ' code unit is stored in place of a byte.
                                    sctl.AddStr(prevX, pt(1), Nothing, uniCode, lineScale, False)
                                Else
                                    sctl.AddLine(prevX)
                                    If lineScale = 1 Then
                                        yOffset = 0
                                    Else
                                        yOffset = CInt(pt(1) - lineY)
                                    End If
                                    lineY = lineY + fontfactor * BreakHeight
                                    If curCharSet = 128 Then
                                        pt(1) = CInt(lineY + yOffset)
                                    Else
                                        pt(1) = CInt(lineY - fontfactor * FontBaseline / 100 + yOffset)
                                    End If
                                    MoveToEx2(measureDC, indentX, pt(1))
                                    modMain.TextOutW(measureDC, 0, 0, ChrW(uniCode), 1)
                                    sctl.AddStr(indentX, pt(1), Nothing, uniCode, lineScale, False)
                                End If
                            End If
                        End If
                    Case "A"        'ARIAL,ALPHA
                        If tagName = "ARIAL" Then
                            curFontName = "Arial"
                            If hdc = 0 Then
                                ' Arial uses character set 0, so the pen is raised only when
                                ' leaving set 128.
                                If (curCharSet = 128) And (FontBaseline <> 0) Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                End If
                            End If
                            curCharSet = 0
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                        ElseIf tagName = "ALPHA" Then
                            ' Greek-letter tags choose the lower-case letter when IsLowerCase
                            ' accepts tagText as written. "<alpha>" and "<ALPHA>" share tagName
                            ' but output different letters.
                            If IsLowerCase(tagText) Then
                                tagName = "a"
                            Else
                                tagName = "A"
                            End If
                            ' OutGreek receives the current font state and the same wrap inputs
                            ' that the run loop uses for its width test (prevX, wrapWidth, bWrap,
                            ' lineY and indentX).
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End If
                    Case "B"        'BR,BRN,BULLET,BH,BHN,BK..,B,BETA,BIG,BLUE,BLACK,BLINK
                        ' "BR*" also matches BRN. The first inner test accepts only "BR" alone or
                        ' followed by a space, plus or minus, so "<BRN>" falls through to the
                        ' second test.
                        If tagName Like "BR*" Then
                            If tagName = "BR" Or tagName Like "BR[ +-]*" Then
                                If hdc = 0 Then
                                    ' The line being closed ends at the pen x, so its recorded
                                    ' width covers everything drawn on it, including items from
                                    ' tags outside text runs.
                                    GetCurrentPositionEx2(measureDC, pt)
                                    If lineScale = 1 Then
                                        yOffset = 0
                                    Else
                                        yOffset = CInt(pt(1) - lineY)
                                    End If
                                    ' Hard breaks store the line width negated in justify mode,
                                    ' while wrap breaks always store it positive. BRN never
                                    ' negates it.
                                    If justify Then
                                        sctl.AddLine(-pt(0))
                                    Else
                                        sctl.AddLine(pt(0))
                                    End If
                                    ' Example: "<BR 2>" leaves "2" and "<BR+1>" leaves "+1". Eval
                                    ' of that text gives the number of font sizes to move.
                                    tagName = Trim(Mid(tagName, 3))
                                    If Len(tagName) <> 0 Then
                                        ' The BR argument is in font sizes, not line heights. "<BR
                                        ' 2>" with fontfactor 100 moves 200, while a bare BR moves
                                        ' fontfactor times BreakHeight.
                                        lineY = lineY + fontfactor * Eval(tagName).Real
                                    Else
                                        lineY = lineY + fontfactor * BreakHeight
                                    End If
                                    If curCharSet = 128 Then
                                        pt(1) = CInt(lineY + yOffset)
                                    Else
                                        pt(1) = CInt(lineY - fontfactor * FontBaseline / 100 + yOffset)
                                    End If
                                    ' Every hard break starts the next line at indentX.
                                    pt(0) = indentX
                                    MoveToEx2(measureDC, pt(0), pt(1))
                                    If numberOn Then
                                        ' The counter advances only in the measuring pass. The
                                        ' drawing pass calls NumberTag with the value unchanged.
                                        numberValue = numberValue + 1
                                        NumberTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, numberPrefix, numberSuffix, numberValue, numberParam, charWidth, sc)
                                    End If
                                    If bulletOn Then
                                        BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)
                                    End If
                                Else
                                    ' In the drawing pass BR only replays the number and bullet
                                    ' items, in the same order as the measuring pass recorded
                                    ' them.
                                    If bCopyFaceText Then sCopyFaceText = sCopyFaceText & "<BR>"
                                    If numberOn Then NumberTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, numberPrefix, numberSuffix, numberValue, numberParam, charWidth, sc)
                                    If bulletOn Then BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)
                                End If
                            ElseIf tagName = "BRN" Or tagName Like "BRN[ +-]*" Then
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    If lineScale = 1 Then
                                        yOffset = 0
                                    Else
                                        yOffset = CInt(pt(1) - lineY)
                                    End If
                                    ' BRN moves down like BR and emits numbers and bullets the
                                    ' same way. Only the stored width is different.
                                    sctl.AddLine(pt(0))
                                    tagName = Trim(Mid(tagName, 4))
                                    If Len(tagName) <> 0 Then
                                        lineY = lineY + fontfactor * Eval(tagName).Real
                                    Else
                                        lineY = lineY + fontfactor * BreakHeight
                                    End If
                                    If curCharSet = 128 Then
                                        pt(1) = CInt(lineY + yOffset)
                                    Else
                                        pt(1) = CInt(lineY - fontfactor * FontBaseline / 100 + yOffset)
                                    End If
                                    pt(0) = indentX
                                    MoveToEx2(measureDC, pt(0), pt(1))
                                    If numberOn Then
                                        numberValue = numberValue + 1
                                        NumberTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, numberPrefix, numberSuffix, numberValue, numberParam, charWidth, sc)
                                    End If
                                    If bulletOn Then
                                        BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)
                                    End If
                                Else
                                    If numberOn Then NumberTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, numberPrefix, numberSuffix, numberValue, numberParam, charWidth, sc)
                                    If bulletOn Then BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)
                                End If
                            End If
                        ElseIf tagName Like "BULLET *" Then
                            ' A trailing " ON" or ",ON" switches on a bullet at every later BR. It
                            ' is cut from tagText before the parameters are read.
                            If Right(tagName, 3) Like "[ ,]ON" Then
                                bulletOn = True
                                tagText = Left(tagText, Len(tagText) - 3)
                            End If
                            If hdc = 0 Then
                                ' Character 8 is the first one after "BULLET ". tagText is used,
                                ' so the bullet string keeps its case.
                                tagText = Trim(Mid(tagText, 8))
                                ' Parameters are read only in the measuring pass, first the bullet
                                ' parameter and then the bullet string, each optional.
                                If IsParam(tagText) Then bulletParam = GetParamLine(tagText, ",")
                                If IsParam(tagText) Then bulletStr = GetParamString(tagText, ",")
                            End If
                            ' BulletTag runs in both passes at the same tag, so the drawing pass
                            ' finds the item that the measuring pass recorded here.
                            BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)

                        ElseIf tagName Like "BH*" Then
                            If tagName = "BH" OrElse tagName Like "BH[ +-]*" Then
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    If lineScale = 1 Then
                                        yOffset = 0
                                    Else
                                        yOffset = CInt(pt(1) - lineY)
                                    End If
                                    If justify Then
                                        sctl.AddLine(-pt(0))
                                    Else
                                        sctl.AddLine(pt(0))
                                    End If
                                    tagName = Trim(Mid(tagName, 3))
                                    ' In a table FundType, BH steps in units of pointSize, read
                                    ' from PointStr and scaled by sc, instead of line heights.
                                    If FundType = "table" Then
                                        If Len(tagName) <> 0 Then
                                            lineY = lineY + Eval(tagName).Real * pointSize * sc
                                        Else
                                            lineY = lineY + pointSize * sc
                                        End If
                                    ElseIf Len(tagName) <> 0 Then
                                        ' Elsewhere the BH argument multiplies the line height, so
                                        ' "<BH 0.5>" moves half a line.
                                        lineY = lineY + fontfactor * BreakHeight * Eval(tagName).Real
                                    Else
                                        lineY = lineY + fontfactor * BreakHeight
                                    End If
                                    pt(0) = indentX
                                    ' Unlike BR, BH places the pen at lineY plus yOffset without
                                    ' the character-set offset. It also emits no number or bullet.
                                    pt(1) = CInt(lineY + yOffset)
                                    MoveToEx2(measureDC, pt(0), pt(1))
                                End If

                            ElseIf tagName = "BHN" OrElse tagName Like "BHN[ +-]*" Then
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    If lineScale = 1 Then
                                        yOffset = 0
                                    Else
                                        yOffset = CInt(pt(1) - lineY)
                                    End If
                                    ' BHN moves like BH but stores the width without negation, as
                                    ' BRN does.
                                    sctl.AddLine(pt(0))
                                    tagName = Trim(Mid(tagName, 4))
                                    If FundType = "table" Then
                                        If Len(tagName) <> 0 Then
                                            lineY = lineY + Eval(tagName).Real * pointSize * sc
                                        Else
                                            lineY = lineY + pointSize * sc
                                        End If
                                    ElseIf Len(tagName) <> 0 Then
                                        lineY = lineY + fontfactor * BreakHeight * Eval(tagName).Real
                                    Else
                                        lineY = lineY + fontfactor * BreakHeight
                                    End If
                                    pt(0) = indentX
                                    pt(1) = CInt(lineY + yOffset)
                                    MoveToEx2(measureDC, pt(0), pt(1))
                                End If
                            End If
                        Else
                            ' The BK colour names are tested before the plain B tags. None of them
                            ' matches a case in the second Select below, so each BK tag is handled
                            ' only once.
                            If tagName Like "BK*" Then
                                Select Case tagName
                                    Case "BKRED"
                                        ' Colours are COLORREF values, 0x00BBGGRR, so 255 is pure
                                        ' red and 16711680 pure blue. Background mode 2 is OPAQUE
                                        ' and 1 is TRANSPARENT. bkColor and bkMode are kept
                                        ' locally because the drawing pass re-applies them after
                                        ' PASTE.
                                        bkColor = 255
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKBLUE"
                                        bkColor = 16711680
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKGREEN"
                                        bkColor = 32768
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKYELLOW"
                                        bkColor = 65535
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKBLACK"
                                        bkColor = 0
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKWHITE"
                                        bkColor = 16777215
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKCYAN"
                                        bkColor = 16776960
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKMAGENTA"
                                        bkColor = 16711935
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKGRAY"
                                        bkColor = 8421504
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKLGREEN"
                                        bkColor = 65280
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKLGRAY"
                                        bkColor = 12632256
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKDGRAY"
                                        bkColor = 4210752
                                        bkMode = 2
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                            SetBkColor(hdc, bkColor)
                                        End If
                                    Case "BKNULL"
                                        ' BKNULL changes only the mode. bkColor keeps its last
                                        ' value.
                                        bkMode = 1
                                        If hdc <> 0 Then
                                            SetBkMode(hdc, BkModeConstants.BKM_TRANSPARENT)
                                        End If
                                    Case Else
                                        If tagName Like "BKCOL0X*" Then
                                            ' The "&" suffix makes Val read the hex as a Long, so
                                            ' values of 8000 hex and above are not returned as
                                            ' negative Integers. The digits are in COLORREF order,
                                            ' blue-green-red: "<BKCOL0XFF>" gives red.
                                            bkColor = CInt(Val("&H" & Mid(tagName, 8) & "&"))
                                            ' Any BKCOL0X value turns the opaque mode on, as the
                                            ' named colours do.
                                            bkMode = 2
                                            If hdc <> 0 Then
                                                SetBkMode(hdc, BkModeConstants.BKM_OPAQUE)
                                                SetBkColor(hdc, bkColor)
                                            End If
                                        End If
                                End Select
                            End If

                            ' This second Select runs for every B tag that is not BR..., BULLET
                            ' with an argument or BH.... That includes the BK tags, which match
                            ' none of its cases.
                            Select Case tagName
                                Case "B"
                                    ' Style flags change identically in both passes, so text after
                                    ' "<B>" is measured in bold and drawn in bold.
                                    isBold = True        'BOLD START
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                    ' With outPPT non-zero, sctl also carries the bold flag, as it
                                    ' does for italic and underline. Strike-out is not passed to
                                    ' sctl.
                                    If outPPT <> 0 Then
                                        sctl.Bold = True
                                    End If
                                Case "BETA"
                                    If IsLowerCase(tagText) Then
                                        tagName = "b"
                                    Else
                                        tagName = "B"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "BIG"
                                    GetCurrentPositionEx2(measureDC, pt)
                                    ' The pen rises by 4/12 of the enlarged size, and /BIG lowers
                                    ' it by 4/12 of the same size before shrinking, so the pair
                                    ' cancels. Example: 100 becomes 150 and the pen rises 50.
                                    curSize = curSize * 3 / 2
                                    lineScale = lineScale * 3 / 2
                                    pt(1) = CInt(pt(1) - curSize * 4 / 12)
                                    MoveToEx2(measureDC, pt(0), pt(1))
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                Case "BLUE"
                                    ' ColorTranslator.ToOle gives the COLORREF integer that
                                    ' SetTextColor expects.
                                    TextOutColor = ColorTranslator.ToOle(Color.Blue)
                                    If hdc <> 0 Then
                                        ' Colour tags change TextOutColor in both passes, but only
                                        ' the drawing pass applies it to hdc. EPSSetColor receives
                                        ' it too when fidEPS is non-zero.
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                    End If
                                Case "BLACK"
                                    TextOutColor = ColorTranslator.ToOle(Color.Black)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                    End If
                                Case "BULLET"
                                    BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)
                                Case "BULLET ON"
                                    bulletOn = True
                                    BulletTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, bulletStr, bulletParam, charWidth, sc)
                                Case "BLINK"
                                    ' BLINK sets TextColor on hdc but leaves TextOutColor
                                    ' unchanged. A later PASTE or colour tag therefore sets the DC
                                    ' back to TextOutColor.
                                    If pubBlink Then
                                        If hdc <> 0 Then SetTextColor(hdc, TextColor)
                                    End If
                            End Select
                        End If

                    Case "C"        'CUR,COL0X,CTAB,CTEXT,CSTR,CALC,CENTER,COURIER,CHI,CYAN
                        ' "CUR[ +-]*" needs a space or sign after CUR. A bare "<CUR>" matches no
                        ' branch and does nothing.
                        If tagName Like "CUR[ +-]*" Then
                            If hdc = 0 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                ' CUR moves right by a percentage of the current size, so
                                ' "<CUR+50>" at size 100 moves 50.
                                pt(0) = CInt(pt(0) + curSize * Eval(Mid(tagName, 4)).Real / 100)
                                MoveToEx2(measureDC, pt(0), pt(1))
                            End If
                        ElseIf tagName Like "COL0X*" Then
                            ' The digits are in COLORREF order, as for BKCOL0X. "<COL0X0000FF>"
                            ' gives 255, pure red.
                            TextOutColor = CInt(Val("&H" & Mid(tagName, 6) & "&"))
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                            End If
                        ElseIf tagName Like "CTAB *" Then
                            ' tabKind only tells TabsTag which tab or alignment tag called it.
                            ' TabsTag also gets outstr, tagText and pos together with the style
                            ' state and charWidth.
                            tabKind = 3
                            ' A position of 0 means 8, as for RTAB.
                            tabPos = CSng(Eval(Trim(Mid(tagName, 6))).Real)
                            If tabPos = 0 Then
                                tabPos = 8
                            End If
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                        ElseIf tagName Like "CTEXT[ +-]*" Then
                            tabKind = 4
                            tabPos = CSng(Eval(Trim(Mid(tagName, 6))).Real)
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                        ElseIf tagName Like "CSTR[ +-]*" Then
                            ' CSTR, RSTR and LSTR take an optional "+0*n" suffix that carries a
                            ' second number without changing the position. For "<CSTR 10+0*3>",
                            ' Eval of "10+0*3" gives 10 for tabPos and the text after "+0*" gives
                            ' 3 for strParam.
                            tabKind = 11
                            ' Mid from 5 skips "CSTR". Eval receives the whole argument, including
                            ' any "+0*" suffix.
                            tabPos = CSng(Eval(Trim(Mid(tagName, 5))).Real)
                            starPos = InStr(tagName, "+0*")
                            If starPos <> 0 Then
                                strParam = CSng(Eval(Mid(tagName, starPos + 3)).Real)
                            Else
                                strParam = 0
                            End If
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, strParam)
                        ElseIf tagName = "CALC" OrElse tagName Like "CALC *" Then
                            ' The format text comes from tagName, so FormatEx receives it in upper
                            ' case.
                            tagName = Trim(Mid(tagName, 5))
                            tagText = ""
                            ' pos now points at the character just after ">". The branch checks
                            ' whether it opens a bracketed block.
                            pos = pos + 1
                            ' CALC and FORMAT take their argument from a bracketed block right
                            ' after the tag, as in "<CALC fmt>[expr]", with nested brackets
                            ' counted. Without "[" the pos step is undone and the tag outputs
                            ' nothing.
                            If Mid(outstr, pos, 1) = "[" Then
                                depth = 1
                                Do
                                    ' The loop stops on the "]" that matches the opening one, or
                                    ' at the end of the string. pos is then left on that "]", and
                                    ' the main loop's increment continues after it.
                                    pos = pos + 1
                                    ch = Mid(outstr, pos, 1)
                                    If Len(ch) = 0 Then
                                        Exit Do
                                    End If
                                    charCode = AscW(ch)
                                    If charCode = 93 Then
                                        If depth = 1 Then Exit Do
                                        depth = depth - 1
                                    ElseIf charCode = 91 Then
                                        depth = depth + 1
                                    End If
                                    tagText = tagText & ch
                                Loop
                                ' Tags inside the bracket are turned into plain text before
                                ' evaluation.
                                If InStr(tagText, "<") > 0 Then tagText = CopyTextOut(Me, tagText)

                                ' Errors stay inside this block. Evaluator errors show the
                                ' expression followed by the evaluator's message, and other
                                ' runtime errors show the expression followed by ":error". The
                                ' default error mode is restored before On Error GoTo 0.
                                On Error Resume Next
                                SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
                                If Len(tagName) > 0 Then
                                    ' The result replaces textBuf, which was emptied before the
                                    ' tag. It becomes the start of the next run and is measured
                                    ' and wrapped like typed text.
                                    textBuf.SetString(FormatEx(Eval(tagText).Real, tagName))
                                Else
                                    textBuf.SetString(CStr(Eval(tagText).Real))
                                End If
                                If EvalError() > 0 Then
                                    textBuf.SetString(tagText & ":" & EvalErrorMessage(EvalError()))
                                ElseIf Err.Number <> 0 Then
                                    textBuf.SetString(tagText & ":error")
                                End If
                                SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                                On Error GoTo 0
                            Else
                                pos = pos - 1
                            End If
                        ElseIf tagName = "CENTER" Then
                            tabKind = 6
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                        ElseIf tagName = "COURIER" Then
                            ' Set 0 is used, so leaving set 128 raises the pen as for ARIAL.
                            curFontName = "Courier New"
                            If hdc = 0 Then
                                If (curCharSet = 128) And (FontBaseline <> 0) Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                End If
                            End If
                            curCharSet = 0
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                        ElseIf tagName = "CHI" Then
                            If IsLowerCase(tagText) Then
                                tagName = "c"
                            Else
                                tagName = "C"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "CTAB" Then
                            tabKind = 3
                            tabPos = 8
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                        ElseIf tagName = "CYAN" Then
                            TextOutColor = ColorTranslator.ToOle(Color.Cyan)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                            End If
                        End If

                    Case "D"        'DEF,DATE,DOBREAK,DGRAY,DELTA,DOT,DAGGER,DBLDAGGER
                        If tagName Like "DEF *" Then
                            ' pub_sdef grows ten slots at a time. It may start as Nothing, which
                            ' ReDim Preserve accepts.
                            If pub_ndef Mod 10 = 0 Then
                                ' Example: the first DEF finds pub_ndef 0 and creates slots 0 to
                                ' 9. The eleventh finds 10 and grows the array to slots 0 to 19.
                                ReDim Preserve pub_sdef(pub_ndef + 9)
                            End If
                            ' Mid from 5 skips "DEF ". tagText is used so the body keeps its case,
                            ' and nested tags in the body were kept whole by the depth-counting
                            ' tag reader.
                            param = Trim(Mid(tagText, 5))
                            ' The first space ends the name, so names cannot contain spaces.
                            tmp = InStr(param, " ")
                            If tmp <> 0 Then
                                If CheckDef(param) Then
                                    ' Stored as the upper-case name with its trailing space, then
                                    ' the body in its original case, the form the lookup above
                                    ' expects. A body rejected by CheckDef is replaced by text
                                    ' that shows "<DEF error>" through the LT and GT tags.
                                    pub_sdef(pub_ndef) = UCase(Left(param, tmp)) & Mid(param, tmp + 1)
                                Else
                                    pub_sdef(pub_ndef) = UCase(Left(param, tmp)) & "<lt>DEF error<gt>"
                                End If
                            Else
                                ' A name without a body defines a tag that expands to nothing.
                                pub_sdef(pub_ndef) = UCase(param) & " "
                            End If
                            ' Definitions are only added. A repeated name is shadowed by the newer
                            ' entry through the backward search, not replaced.
                            pub_ndef = pub_ndef + 1
                        ElseIf tagName = "DATE" OrElse tagName Like "DATE *" Then
                            tagName = Trim(Mid(tagName, 5))
                            If Len(tagName) <> 0 Then
                                ' MyFormat receives the format text upper-cased, because it comes
                                ' from tagName.
                                textBuf.AddString(MyFormat(Today, tagName))
                            Else
                                textBuf.AddString(CStr(Today))
                            End If
                        ElseIf tagName Like "DOBREAK *" Then
                            ' DOBREAK removes each character after "DOBREAK " from noBreakChars.
                            For tmp = 9 To Len(tagText)
                                noBreakChars = Replace(noBreakChars, Mid(tagText, tmp, 1), "")
                            Next
                        ElseIf tagName = "DGRAY" Then
                            TextOutColor = RGB(64, 64, 64)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                            End If
                        ElseIf tagName = "DELTA" Then
                            If IsLowerCase(tagText) Then
                                tagName = "d"
                            Else
                                tagName = "D"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "DOT" Then
                            ' The output depends on curCharSet: set 128 gets a character through
                            ' OutOneChar, and set 2 and all other sets get one byte through
                            ' OutOneByte.
                            If curCharSet = 128 Then
                                tagName = "･"
                                OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                            ElseIf curCharSet = 2 Then
                                bytes(0) = 215
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            Else
                                bytes(0) = 183
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            End If
                        ElseIf tagName = "DAGGER" Then
                            ' Lower-case tag text picks 134. Any other case picks 135, the same
                            ' byte as DBLDAGGER.
                            If tagText = "dagger" Then
                                bytes(0) = 134
                            Else
                                bytes(0) = 135
                            End If
                            ' OutOneByte writes the chosen byte in the current font, whatever
                            ' curCharSet is.
                            OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                        ElseIf tagName = "DBLDAGGER" Then
                            bytes(0) = 135
                            OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                        End If

                    Case "E"        'EPSILON,ETA,EXCG
                        If tagName = "EPSILON" Then
                            If IsLowerCase(tagText) Then
                                tagName = "e"
                            Else
                                tagName = "E"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "ETA" Then
                            If IsLowerCase(tagText) Then
                                tagName = "h"
                            Else
                                tagName = "H"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "EXCG" Then
                            ' In the measuring pass, and only with at least two entries, EXCG
                            ' passes the two topmost stack slots to LSwap.
                            If (hdc = 0) And (stackCount > 1) Then
                                LSwap(stackX(stackCount - 2), stackX(stackCount - 1))
                                LSwap(stackY(stackCount - 2), stackY(stackCount - 1))
                            End If
                        End If

                    Case "F"        'FRAC,FWIDTH,FSIZE,FORMAT,FONT,FILENAME
                        If tagName = "FRAC" OrElse tagName Like "FRAC *" Then
                            ' FRAC takes up to three values in order: line width, x margin, y
                            ' margin. Omitted ones keep their previous values, which last across
                            ' calls while PreserveDef is set.
                            param = Mid(tagName, 6)
                            If IsParam(param) Then Frac_LineWidth = GetParamLine(param, ",")
                            If IsParam(param) Then Frac_XMargin = GetParamLine(param, ",")
                            If IsParam(param) Then Frac_YMargin = GetParamLine(param, ",")
                            ' FracTag gets outstr, tagText and pos together with the style and
                            ' size state.
                            FracTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, curSize, sc, outstr, tagText, pos)
                        ElseIf tagName Like "FWIDTH *" Then
                            ' fontWidth starts at 0, and /FWIDTH returns it to 0. The new width
                            ' takes effect through SetFont in both passes.
                            fontWidth = CSng(Eval(Mid(tagName, 8)).Real)
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            sctl.fWidth = fontWidth
                        ElseIf tagName Like "FSIZE *" Then
                            GetCurrentPositionEx2(measureDC, pt)
                            ' FSIZE is a percentage of the base size. "<FSIZE 150>" with
                            ' fontfactor 100 gives 150 and raises the pen by 50. Zero or negative
                            ' sizes are ignored.
                            newSize = CSng(fontfactor * Eval(Mid(tagName, 7)).Real / 100)
                            If newSize > 0 Then
                                ' Size tags multiply lineScale. SUP followed by "<FSIZE 150>" at
                                ' fontfactor 100 takes curSize from 100 to about 66.7 and then to
                                ' 150, and lineScale from 1 to about 0.667 and then to 1.5.
                                lineScale = lineScale * newSize / curSize
                                pt(1) = CInt(pt(1) - (newSize - curSize))
                                curSize = newSize
                                MoveToEx2(measureDC, pt(0), pt(1))
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            End If
                        ElseIf tagName = "FORMAT" OrElse tagName Like "FORMAT *" Then
                            ' Mid from 8 skips "FORMAT ". As with CALC, the format text is
                            ' upper-case.
                            tagName = Mid(tagName, 8)
                            tagText = ""
                            pos = pos + 1
                            If Mid(outstr, pos, 1) = "[" Then
                                depth = 1
                                Do
                                    pos = pos + 1
                                    ch = Mid(outstr, pos, 1)
                                    If Len(ch) = 0 Then
                                        Exit Do
                                    End If
                                    charCode = AscW(ch)
                                    If charCode = 93 Then
                                        If depth = 1 Then Exit Do
                                        depth = depth - 1
                                    ElseIf charCode = 91 Then
                                        depth = depth + 1
                                    End If
                                    tagText = tagText & ch
                                Loop
                                If InStr(tagText, "<") > 0 Then tagText = CopyTextOut(Me, tagText)
                                ' FORMAT without a format shows the bracket text as it is.
                                If Len(tagName) = 0 Then
                                    textBuf.SetString(tagText)
                                Else
                                    ' Unlike CALC, FormatEx receives the bracket text itself, not
                                    ' an evaluated number.
                                    textBuf.SetString(FormatEx(tagText, tagName))
                                End If
                            Else
                                pos = pos - 1
                            End If
                        ElseIf tagName Like "FONT *" Then
                            ' The name comes from tagText, so its case is kept. "<FONT Arial,0>"
                            ' gives the name Arial with set 0, and "<FONT Arial>" gives set 128.
                            curFontName = Trim(Mid(tagText, 6))
                            tmp = InStr(curFontName, ",")
                            If tmp > 0 Then
                                ' The character set follows a comma, and without one set 128 is
                                ' assumed.
                                newCharSet = CShort(Val(Mid(curFontName, tmp + 1)))
                                curFontName = Trim(Left(curFontName, tmp - 1))
                            Else
                                newCharSet = 128
                            End If
                            ' Double quotes around the name are stripped.
                            If IsDoubleQuoted(curFontName) Then curFontName = curFontName.Substring(1, curFontName.Length - 2)
                            ' Moving into set 128 shifts the pen down by the baseline offset, and
                            ' leaving it shifts the pen up. Switches within one family leave the
                            ' pen alone, and only the measuring pass moves it.
                            If newCharSet = 128 Then
                                If hdc = 0 Then
                                    If (curCharSet <> 128) And (FontBaseline <> 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                    End If
                                End If
                            ElseIf hdc = 0 Then
                                If (curCharSet = 128) And (FontBaseline <> 0) Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                End If
                            End If
                            ' curCharSet changes only after the pen move, which compares the old
                            ' set with the new one.
                            curCharSet = newCharSet
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                        ElseIf tagName = "FILENAME" Then
                            ' Only the text before the last period of GetTitle's result is shown.
                            tagName = GetTitle(pubCommonFileName)
                            If Len(tagName) <> 0 Then
                                ' The extension after the last period is dropped. Without a name,
                                ' a fixed title is shown instead.
                                tmp = InStrRev(tagName, ".")
                                If tmp <> 0 Then tagName = Left(tagName, tmp - 1)
                            Else
                                tagName = "無題"
                            End If
                            textBuf.AddString(tagName)
                        End If

                    Case "G"        'GOT,GOTP,GT,GE,GAMMA,GREEN,GRAY,GBOX,GFILL,GET..
                        Select Case tagName
                            Case "GOT"
                                ' GOT, GOTP, MIN, MINP and MEIRYO all switch to set 128. They move
                                ' the pen down only when coming from another set.
                                curFontName = "ＭＳ ゴシック"
                                If hdc = 0 Then
                                    If (curCharSet <> 128) And (FontBaseline <> 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                    End If
                                End If
                                curCharSet = 128
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "GOTP"
                                curFontName = "ＭＳ Ｐゴシック"
                                If hdc = 0 Then
                                    If (curCharSet <> 128) And (FontBaseline <> 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                    End If
                                End If
                                curCharSet = 128
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "GT"
                                ' GT adds a literal ">" to the next run. A typed ">" outside a tag
                                ' is plain text anyway, since only "<" starts a tag.
                                textBuf.AddString(">")
                            Case "GE"
                                tagName = Chr(179)
                                OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                            Case "GAMMA"
                                If IsLowerCase(tagText) Then
                                    tagName = "g"
                                Else
                                    tagName = "G"
                                End If
                                OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                            Case "GREEN"
                                TextOutColor = 32768
                                If hdc <> 0 Then
                                    SetTextColor(hdc, TextOutColor)
                                    If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                End If
                            Case "GRAY"
                                TextOutColor = 8421504
                                If hdc <> 0 Then
                                    SetTextColor(hdc, TextOutColor)
                                    If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                End If
                            Case Else
                                If (tagName = "GBOX") Or (tagName Like "GBOX[ +-]*") Then
                                    param = Trim(Mid(tagName, 5))
                                    ' GBoxTask and LineTask receive the position stack along with
                                    ' colour and size. The last GBoxTask argument is False for
                                    ' GBOX and True for GFILL.
                                    GBoxTask(hdc, measureDC, TextOutColor, lineScale, curSize, param, stackX, stackY, stackCount, False)
                                ElseIf (tagName = "GFILL") Or (tagName Like "GFILL[ +-]*") Then
                                    param = Trim(Mid(tagName, 6))
                                    GBoxTask(hdc, measureDC, TextOutColor, lineScale, curSize, param, stackX, stackY, stackCount, True)
                                ElseIf (tagName = "GET") Or (tagName Like "GET *") Then
                                    ' Example: "GET" has length 3 and uses entry 1. "GET 2" has
                                    ' length 5, so its argument is read.
                                    If Len(tagName) > 4 Then
                                        ' The argument counts from the top of the stack, where 1
                                        ' is the last PUSH, and is clamped to 1..stackCount.
                                        ' Example with three entries: "<GET 2>" moves to
                                        ' stackX(1), stackY(1). GET, GETX and GETY read without
                                        ' popping.
                                        tmp = CInt(Eval(Mid(tagName, 5)).Real)
                                        ' With an empty stack the clamp ends at 0. The stackCount
                                        ' > 0 test below then skips the move.
                                        If tmp < 1 Then tmp = 1
                                        If tmp > stackCount Then tmp = stackCount
                                    Else
                                        tmp = 1
                                    End If
                                    If (hdc = 0) And (stackCount > 0) Then
                                        MoveToEx2(measureDC, stackX(stackCount - tmp), stackY(stackCount - tmp))
                                    End If
                                ElseIf (tagName = "GETX") Or (tagName Like "GETX *") Then
                                    If Len(tagName) > 4 Then
                                        tmp = CInt(Eval(Mid(tagName, 5)).Real)
                                        If tmp < 1 Then tmp = 1
                                        If tmp > stackCount Then tmp = stackCount
                                    Else
                                        tmp = 1
                                    End If
                                    If (hdc = 0) And (stackCount > 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        ' GETX takes only the stored x and keeps the current y.
                                        ' GETY does the reverse.
                                        MoveToEx2(measureDC, stackX(stackCount - tmp), pt(1))
                                    End If
                                ElseIf (tagName = "GETY") Or (tagName Like "GETY *") Then
                                    If Len(tagName) > 4 Then
                                        tmp = CInt(Eval(Mid(tagName, 5)).Real)
                                        If tmp < 1 Then tmp = 1
                                        If tmp > stackCount Then tmp = stackCount
                                    Else
                                        tmp = 1
                                    End If
                                    If (hdc = 0) And (stackCount > 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        MoveToEx2(measureDC, pt(0), stackY(stackCount - tmp))
                                    End If

                                ElseIf tagName Like "GETPROP *" Then
                                    ' GETPROP accepts "prefix,name" or "direction name". The
                                    ' direction word, long or one letter, is read only when there
                                    ' is no comma.
                                    param = UCase(Trim(Mid(tagName, 9)))
                                    propPrefix = ""
                                    tmp = 0                                      '2005/04/04
                                    sep = InStr(param, ",")
                                    If sep <> 0 Then
                                        ' propPrefix keeps its comma. "<GETPROP a, name>"
                                        ' therefore calls FindProp with "A,NAME", and no direction
                                        ' word is read.
                                        propPrefix = Left(param, sep)
                                        param = Trim(Mid(param, sep + 1))
                                    End If
                                    '2005/04/04
                                    If sep = 0 Then
                                        sep = InStr(param, " ")
                                        If sep <> 0 Then
                                            ' Example: "<GETPROP U NAME>" sets tmp to 1 and param
                                            ' to "NAME". The name is then mapped to OBJECTNAME and
                                            ' looked up with FindPropUp.
                                            Select Case Left(param, sep - 1)
                                                Case "UP", "U"
                                                    tmp = 1
                                                Case "DOWN", "D"
                                                    tmp = 2
                                                Case "LEFT", "L"
                                                    tmp = 3
                                                Case "RIGHT", "R"
                                                    tmp = 4
                                                Case "GROUP", "G"           '2005/04/04
                                                    tmp = 5
                                            End Select
                                            param = Trim(Mid(param, sep + 1))
                                        End If
                                    End If
                                    knownProp = True
                                    ' Only these names are looked up, and NAME, BGVALUE and BGSTD
                                    ' are passed on under other names. Any other name gives "N/A".
                                    Select Case param
                                        Case "NUMDATA", "BGQTL1", "BGQTL2", "BGQTL3"
                                        Case "NAME"
                                            param = "OBJECTNAME"
                                        Case "BGVALUE"
                                            param = "BGVALUE2"
                                        Case "BGSTD"
                                            param = "BGSTD2"
                                        Case Else
                                            knownProp = False
                                    End Select
                                    If knownProp Then
                                        Select Case tmp
                                            Case 1
                                                tagText = FindPropUp(Me, param)
                                            Case 2
                                                tagText = FindPropDown(Me, param)
                                            Case 3
                                                tagText = FindPropLeft(Me, param)
                                            Case 4
                                                tagText = FindPropRight(Me, param)
                                            Case 5
                                                tagText = FindPropGroup(Me, param)   '2005/04/
                                            Case Else
                                                tagText = FindProp(Me, propPrefix & param)        '2005/05/16
                                        End Select
                                    Else
                                        tagText = "N/A"
                                    End If
                                    textLen = textLen + Len(tagText)
                                    ' The value is inserted right after the closing ">", so the
                                    ' next scan steps read it as input and interpret any tags
                                    ' inside it. textLen grows by the same length so the loop
                                    ' bound stays in step with outstr.
                                    outstr = Left(outstr, pos) & tagText & Mid(outstr, pos + 1)
                                    ' Clearing tagName and tagText leaves prevTag empty for the
                                    ' next tag, so the inserted text cannot extend an underscore
                                    ' run.
                                    tagName = ""
                                    tagText = ""
                                    textBuf.SetNullString()

                                ElseIf tagName Like "GETCELL *" Then
                                    ' GETCELL, GETPARAM and GETCOMMENT splice their value into
                                    ' outstr right after ">" in the same way as GETPROP.
                                    tagText = GetTableCell(Me, Trim(Mid(tagName, 9)))
                                    textLen = textLen + Len(tagText)
                                    outstr = Left(outstr, pos) & tagText & Mid(outstr, pos + 1)
                                    tagName = ""
                                    tagText = ""
                                    textBuf.SetNullString()

                                ElseIf tagName Like "GETPARAM *" Then
                                    tagText = GetFunctionParam(Me, Trim(Mid(tagName, 10)))
                                    textLen = textLen + Len(tagText)
                                    outstr = Left(outstr, pos) & tagText & Mid(outstr, pos + 1)
                                    tagName = ""
                                    tagText = ""
                                    textBuf.SetNullString()

                                ElseIf tagName Like "GETCOMMENT *" Then
                                    tagText = GetFunctionCmt(Me, Trim(Mid(tagName, 12)))
                                    textLen = textLen + Len(tagText)
                                    outstr = Left(outstr, pos) & tagText & Mid(outstr, pos + 1)
                                    tagName = ""
                                    tagText = ""
                                    textBuf.SetNullString()
                                End If
                        End Select

                    Case "I"        'INDENT,ITALIC,IOTA
                        If tagName Like "INDENT[ +-]*" Then
                            If hdc = 0 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Indent is in charWidth units, so "<INDENT 4>" with charWidth 10
                                ' gives 40. If the pen is at the current indent, at the start of a
                                ' line, it moves at once. Otherwise the new indent applies from
                                ' the next line.
                                If pt(0) = indentX Then
                                    indentX = CInt(Eval(Trim(Mid(tagName, 7))).Real * charWidth)
                                    MoveToEx2(measureDC, indentX, pt(1))
                                Else
                                    indentX = CInt(Eval(Trim(Mid(tagName, 7))).Real * charWidth)
                                End If
                            End If
                        ElseIf tagName = "I" Then          'ITALIC START
                            isItalic = True
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            If outPPT <> 0 Then
                                sctl.Italic = True
                            End If
                        ElseIf tagName = "IOTA" Then
                            If IsLowerCase(tagText) Then
                                tagName = "i"
                            Else
                                tagName = "I"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End If

                    Case "K"        'KAPPA
                        If tagName = "KAPPA" Then
                            If IsLowerCase(tagText) Then
                                tagName = "k"
                            Else
                                tagName = "K"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End If

                    Case "L"        'LINE,LTEXT,LSTR,LT,LFT,LB,LE,LGRAY,LGREEN,LAMBDA
                        If tagName = "LINE" OrElse tagName Like "LINE[ +-]*" Then
                            param = Trim(Mid(tagName, 5))
                            LineTask(hdc, measureDC, TextOutColor, lineScale, curSize, param, stackX, stackY, stackCount, 0)
                        ElseIf tagName Like "LTEXT[ +-]*" Then
                            ' Only a "[" immediately after the closing ">" sends LTEXT to TabsTag.
                            ' Otherwise the tag only moves the pen.
                            If Mid(outstr, pos + 1, 1) = "[" Then
                                tabKind = 8
                                tabPos = CSng(Eval(Trim(Mid(tagName, 6))).Real)
                                TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                            ElseIf hdc = 0 Then
                                tabPos = CSng(Eval(Trim(Mid(tagName, 6))).Real)
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Without a bracketed block, LTEXT only sets the pen x to tabPos
                                ' character widths.
                                MoveToEx2(measureDC, tabPos * charWidth, pt(1))
                            End If
                        ElseIf tagName Like "LSTR[ +-]*" Then
                            If Mid(outstr, pos + 1, 1) = "[" Then
                                tabKind = 10
                                tabPos = CSng(Eval(Trim(Mid(tagName, 5))).Real)
                                starPos = InStr(tagName, "+0*")
                                If starPos <> 0 Then
                                    strParam = CSng(Eval(Mid(tagName, starPos + 3)).Real)
                                Else
                                    strParam = 0
                                End If
                                TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, strParam)
                            ElseIf hdc = 0 Then
                                tabPos = CSng(Eval(Trim(Mid(tagName, 5))).Real)
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Without a bracketed block, LSTR sets the pen x to tabPos scaled
                                ' by sc, not to character widths.
                                MoveToEx2(measureDC, tabPos * sc, pt(1))
                            End If
                        Else
                            Select Case tagName
                                Case "LT", "LFT"
                                    ' LT and LFT are how a literal "<" gets into the text, since a
                                    ' typed "<" always starts a tag.
                                    textBuf.AddString("<")
                                Case "LB"
                                    textBuf.AddString("[")
                                Case "LE"
                                    tagName = Chr(163)
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "LGRAY"
                                    TextOutColor = RGB(192, 192, 192)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                    End If
                                Case "LGREEN"
                                    TextOutColor = ColorTranslator.ToOle(Color.Lime)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                    End If
                                Case "LAMBDA"
                                    If IsLowerCase(tagText) Then
                                        tagName = "l"
                                    Else
                                        tagName = "L"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                            End Select
                        End If

                    Case "M"        'MOV,MAXPAGE,MIN,MINP,MEIRYO,MU,MICRO,MINUS,MAGENTA
                        If tagName Like "MOV[ +-]*" Then
                            If hdc = 0 Then
                                ' MOV takes "dx" or "dx,dy" in unscaled units, multiplied by sc.
                                param = Mid(tagName, 4)
                                tmp = InStr(param, ",")
                                GetCurrentPositionEx2(measureDC, pt)
                                If tmp = 0 Then
                                    ' Example: "<MOV 10,-5>" with sc 2 moves the pen 20 right and
                                    ' 10 up.
                                    pt(0) = CInt(pt(0) + sc * Eval(param).Real)
                                Else
                                    pt(0) = CInt(pt(0) + sc * Eval(Left(param, tmp - 1)).Real)
                                    pt(1) = CInt(pt(1) + sc * Eval(Mid(param, tmp + 1)).Real)
                                End If
                                MoveToEx2(measureDC, pt(0), pt(1))
                            End If
                        ElseIf tagName = "MAXPAGE" Or tagName Like "MAXPAGE[ +-]*" Then
                            ' MAXPAGE shows MfPageMax plus 1, plus an optional offset, in the same
                            ' way PAGE uses MfPage.
                            tagName = Trim(Mid(tagName, 8))
                            If Len(tagName) <> 0 Then
                                ' Page numbers are 1-based from MfPage and MfPageMax, plus the
                                ' optional offset, so "<PAGE+1>" on the first page shows 2.
                                ' PRINTPAGE is used as it stands.
                                tmp = CInt(1 + MfPageMax + Eval(tagName).Real)
                                textBuf.AddString(CStr(tmp))
                            Else
                                textBuf.AddString(CStr(1 + MfPageMax))
                            End If
                        Else
                            Select Case tagName
                                Case "MIN"
                                    curFontName = "ＭＳ 明朝"
                                    If hdc = 0 Then
                                        If (curCharSet <> 128) And (FontBaseline <> 0) Then
                                            GetCurrentPositionEx2(measureDC, pt)
                                            MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    curCharSet = 128
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                Case "MINP"
                                    curFontName = "ＭＳ Ｐ明朝"
                                    If hdc = 0 Then
                                        If (curCharSet <> 128) And (FontBaseline <> 0) Then
                                            GetCurrentPositionEx2(measureDC, pt)
                                            MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    curCharSet = 128
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                Case "MEIRYO"
                                    curFontName = "メイリオ"
                                    If hdc = 0 Then
                                        If (curCharSet <> 128) And (FontBaseline <> 0) Then
                                            GetCurrentPositionEx2(measureDC, pt)
                                            MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    curCharSet = 128
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                Case "MU"
                                    If IsLowerCase(tagText) Then
                                        tagName = "m"
                                    Else
                                        tagName = "M"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "MICRO"
                                    tagName = "m"
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "MINUS"
                                    If curCharSet = 0 Then
                                        ' After the ANSI minus byte, the pen moves a further tenth
                                        ' of the current size.
                                        bytes(0) = 150
                                        OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                                        GetCurrentPositionEx2(measureDC, pt)
                                        pt(0) = CInt(pt(0) + curSize / 10)
                                        MoveToEx2(measureDC, pt(0), pt(1))
                                    ElseIf curCharSet = 2 Then
                                        ' In set 2 a hyphen character is drawn, and the pen is
                                        ' then moved by the same extra tenth of curSize.
                                        tagName = "-"
                                        OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                        GetCurrentPositionEx2(measureDC, pt)
                                        pt(0) = CInt(pt(0) + curSize / 10)
                                        MoveToEx2(measureDC, pt(0), pt(1))
                                    Else
                                        ' Any other set gets the hyphen with no extra space after
                                        ' it.
                                        tagName = "-"
                                        OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                    End If
                                Case "MAGENTA"
                                    TextOutColor = ColorTranslator.ToOle(Color.Magenta)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                    End If
                            End Select
                        End If

                    Case "N"        'NUMBER,NOBREAK,NU
                        If tagName Like "NUMBER *" Then
                            numberOn = True
                            ' Character 8 follows "NUMBER ". Unlike BULLET, these fields are read
                            ' in both passes, so the drawing pass gets the same start value,
                            ' parameter and format.
                            tagText = Mid(tagText, 8)
                            ' NUMBER takes a start value, a parameter and a format in which "#"
                            ' marks the number: "(#)" gives prefix "(" and suffix ")". Without "#"
                            ' the previous prefix and suffix stay.
                            If IsParam(tagText) Then numberValue = CInt(GetParamLine(tagText, ","))
                            If IsParam(tagText) Then numberParam = GetParamLine(tagText, ",")
                            If IsParam(tagText) Then
                                tmp = InStr(tagText, "#")
                                If tmp <> 0 Then
                                    numberPrefix = Left(tagText, tmp - 1)
                                    numberSuffix = Mid(tagText, tmp + 1)
                                End If
                            End If
                            NumberTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, numberPrefix, numberSuffix, numberValue, numberParam, charWidth, sc)
                        ElseIf tagName Like "NOBREAK *" Then
                            ' NOBREAK adds each character after "NOBREAK " to noBreakChars,
                            ' skipping ones already there.
                            For tmp = 9 To Len(tagText)
                                ' Characters already in the list are not added again, so repeated
                                ' NOBREAK tags do not grow the list.
                                If InStr(noBreakChars, Mid(tagText, tmp, 1)) = 0 Then
                                    noBreakChars = noBreakChars & Mid(tagText, tmp, 1)
                                End If
                            Next
                        ElseIf tagName = "NU" Then
                            If IsLowerCase(tagText) Then
                                tagName = "n"
                            Else
                                tagName = "N"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "NUMBER" Then
                            numberOn = True
                            If hdc = 0 Then
                                ' A bare NUMBER advances the counter in the measuring pass only.
                                numberValue = numberValue + 1
                            End If
                            NumberTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, numberPrefix, numberSuffix, numberValue, numberParam, charWidth, sc)
                        End If

                    Case "O"        'OVW,OVWRT,OMEGA,OHM,OMICRON
                        If tagName Like "OVW *" Or tagName Like "OVWRT *" Then
                            If hdc = 0 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                ' OVW records its text at the pen without moving the pen, so the
                                ' text overlays what follows.
                                sctl.AddStr(pt(0), pt(1), Mid(tagText, InStr(tagText, " ") + 1), 0, lineScale, False)
                            Else
                                sctl.PlayText(hdc)
                            End If
                        ElseIf tagName = "OMEGA" Then
                            If IsLowerCase(tagText) Then
                                tagName = "w"
                            Else
                                tagName = "W"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "OHM" Then
                            tagName = "W"
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        ElseIf tagName = "OMICRON" Then
                            If IsLowerCase(tagText) Then
                                tagName = "o"
                            Else
                                tagName = "O"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End If

                    Case "P"        'POS,POSUPDATE,PAGE,PRINTPAGE,PAR,PASTE,PI,PHI,PSI,PHI#,PI#,PLUSMN,PUSH,POP
                        If tagName Like "POS[ +-]*" Then
                            If hdc = 0 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                ' POS raises the pen by a percentage of the current size, so "<POS
                                ' 50>" at 100 raises 50.
                                pt(1) = CInt(pt(1) - curSize * Eval(Mid(tagName, 4)).Real / 100)
                                MoveToEx2(measureDC, pt(0), pt(1))
                            End If
                        ElseIf tagName Like "POSUPDATE *" Then
                            tagName = Trim(Mid(tagName, 11))
                            ' Any value other than OFF or 0 clears pubNoUpdateY. This method only
                            ' sets the flag and never reads it.
                            If tagName = "OFF" Or tagName = "0" Then
                                pubNoUpdateY = True
                            Else
                                pubNoUpdateY = False
                            End If
                        ElseIf tagName = "PAGE" OrElse tagName Like "PAGE[ +-]*" Then
                            tagName = Trim(Mid(tagName, 5))
                            If Len(tagName) <> 0 Then
                                tmp = CInt(1 + MfPage + Eval(tagName).Real)
                                textBuf.AddString(CStr(tmp))
                            Else
                                textBuf.AddString(CStr(1 + MfPage))
                            End If
                        ElseIf tagName = "PRINTPAGE" OrElse tagName Like "PRINTPAGE[ +-]*" Then
                            tagName = Trim(Mid(tagName, 10))
                            If Len(tagName) <> 0 Then
                                ' PRINTPAGE uses pubPrintPage as it stands, without the plus 1
                                ' that PAGE and MAXPAGE add.
                                tmp = CInt(pubPrintPage + Eval(tagName).Real)
                                textBuf.AddString(CStr(tmp))
                            Else
                                textBuf.AddString(CStr(pubPrintPage))
                            End If
                        ElseIf tagName = "PAR" Or tagName Like "PAR[ I.([{|]*" Then
                            ' Accepted forms are "PAR" alone or followed by a space, "I", a
                            ' period, an opening bracket or a bar. ParenthesisTask gets outstr and
                            ' pos with the full style and wrap state.
                            ParenthesisTask(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, fontWidth, wrapWidth, bWrap, lineScale, curSize, fontfactor, sc, prevX, tagName, tagText, outstr, pos)
                        ElseIf tagName Like "PASTE *" Or tagName Like "PASTEX *" Then
                            tmp = InStr(tagName, " ")
                            ' "PASTE " has its space at 6 and "PASTEX " at 7. Only PASTEX advances
                            ' the pen by the drawing's width.
                            If tmp = 6 Then
                                pasteMode = 0
                            Else
                                pasteMode = 1
                            End If
                            param = Trim(Mid(tagName, tmp))
                            tmp = InStr(param, ",")
                            If tmp = 0 Then
                                ' The object name comes from tagName, so it is upper-case when
                                ' compared with child.ObjectName.
                                tagName = param
                                param = Nothing
                            Else
                                tagName = Trim(Left(param, tmp - 1))
                                param = Trim(Mid(param, tmp + 1))
                            End If
                            pasteDX = 0
                            pasteDY = 0
                            ' Each IsParam test guards the read that follows it, so omitted
                            ' offsets stay 0.
                            If IsParam(param) Then pasteDX = GetParamLine(param, ",")
                            If IsParam(param) Then pasteDY = GetParamLine(param, ",")
                            If hdc = 0 Then
                                For Each child In Children
                                    If child.ObjectName = tagName Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        ' Records the centre of the pasted drawing, offset by dx
                                        ' and dy, all scaled by sc. Only the first child with a
                                        ' matching ObjectName is used, and no match records
                                        ' nothing in either pass.
                                        sctl.AddStr(pt(0) + sc * (pasteDX + child.SizeX() / 2), pt(1) + sc * (pasteDY + child.SizeY() / 2), Nothing, 0, lineScale, False)
                                        If pasteMode = 1 Then
                                            ' Only PASTEX moves the pen, by the child's width
                                            ' scaled by sc. PASTE leaves the next text overlapping
                                            ' the drawing.
                                            pt(0) = CInt(pt(0) + sc * child.SizeX())
                                            MoveToEx2(measureDC, pt(0), pt(1))
                                        End If
                                        Exit For
                                    End If
                                Next
                            Else
                                For Each child In Children
                                    If child.ObjectName = tagName Then
                                        sctl.GetPoint(0, 0)
                                        ' Offsets the child so its centre lands on the recorded
                                        ' point. The offsets are reset to 0 right after rendering
                                        ' so later renders of the child are not shifted.
                                        child.RenderOffsetX = sctl.GetX - child.MinX() - child.SizeX() / 2
                                        child.RenderOffsetY = sctl.GetY - child.MinY() - child.SizeY() / 2
                                        ' The child draws straight onto the caller's DC, between
                                        ' the text items replayed before and after it.
                                        child.Render(hdc, renderPts, renderTypes, renderCount, False)
                                        child.RenderOffsetX = 0
                                        child.RenderOffsetY = 0
                                        Exit For
                                    End If
                                Next
                                ' Text colour, background and font are set on hdc again after the
                                ' child has drawn into the same DC.
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                SetBkColor(hdc, bkColor)
                                SetBkMode(hdc, bkMode)
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            End If
                        Else
                            Select Case tagName
                                Case "PI"
                                    If IsLowerCase(tagText) Then
                                        tagName = "p"
                                    Else
                                        tagName = "P"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "PHI"
                                    If IsLowerCase(tagText) Then
                                        tagName = "f"
                                    Else
                                        tagName = "F"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "PSI"
                                    If IsLowerCase(tagText) Then
                                        tagName = "y"
                                    Else
                                        tagName = "Y"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "PHI#"
                                    tagName = "j"
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "PI#"
                                    tagName = "v"
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "PLUSMN"
                                    ' Sets 0 and 2 get a single byte, and any other set gets a
                                    ' character through OutOneChar.
                                    If curCharSet = 0 Then
                                        bytes(0) = 177
                                        OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                                    ElseIf curCharSet = 2 Then
                                        bytes(0) = 177
                                        OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                                    Else
                                        tagName = "±"
                                        OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                    End If
                                Case "PUSH"
                                    If hdc = 0 Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        ' The stacks grow ten slots at a time whenever stackCount
                                        ' reaches a multiple of 10. Positions are stored only in
                                        ' the measuring pass, and POP, GET and EXCG act only
                                        ' there.
                                        If stackCount Mod 10 = 0 Then
                                            ReDim Preserve stackX(stackCount + 9)
                                            ReDim Preserve stackY(stackCount + 9)
                                        End If
                                        stackX(stackCount) = pt(0)
                                        stackY(stackCount) = pt(1)
                                        stackCount = stackCount + 1
                                    End If
                                Case "POP"
                                    If (hdc = 0) And (stackCount > 0) Then
                                        stackCount = stackCount - 1
                                        ' POP removes the top entry and moves to it. POPX and POPY
                                        ' also remove it but restore only x or only y.
                                        MoveToEx2(measureDC, stackX(stackCount), stackY(stackCount))
                                    End If
                                Case "POPX"
                                    If (hdc = 0) And (stackCount > 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        stackCount = stackCount - 1
                                        MoveToEx2(measureDC, stackX(stackCount), pt(1))
                                    End If
                                Case "POPY"
                                    If (hdc = 0) And (stackCount > 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        stackCount = stackCount - 1
                                        MoveToEx2(measureDC, pt(0), stackY(stackCount))
                                    End If
                            End Select
                        End If

                    Case "R"        'RTAB,RTEXT,RSTR,RIGHT,RED,RGT,RT,RB,RHO,ROUND
                        If tagName Like "RTAB *" Then
                            tabKind = 1
                            ' Mid from 6 skips "RTAB ". Eval gives the position, and 0 is replaced
                            ' by 8.
                            tabPos = CSng(Eval(Trim(Mid(tagName, 6))).Real)
                            If tabPos = 0 Then
                                tabPos = 8
                            End If
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                        ElseIf tagName Like "RTEXT[ +-]*" Then
                            tabKind = 2
                            tabPos = CSng(Eval(Trim(Mid(tagName, 6))).Real)
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                        ElseIf tagName Like "RSTR[ +-]*" Then
                            tabKind = 12
                            tabPos = CSng(Eval(Trim(Mid(tagName, 5))).Real)
                            starPos = InStr(tagName, "+0*")
                            If starPos <> 0 Then
                                strParam = CSng(Eval(Mid(tagName, starPos + 3)).Real)
                            Else
                                strParam = 0
                            End If
                            TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, strParam)
                        Else
                            Select Case tagName
                                Case "RIGHT"
                                    tabKind = 7
                                    TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                                Case "RED"
                                    TextOutColor = ColorTranslator.ToOle(Color.Red)
                                    If hdc <> 0 Then
                                        SetTextColor(hdc, TextOutColor)
                                        If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                    End If
                                Case "RGT", "RT"
                                    textBuf.AddString(">")
                                Case "RB"
                                    textBuf.AddString("]")
                                Case "RHO"
                                    If IsLowerCase(tagText) Then
                                        tagName = "r"
                                    Else
                                        tagName = "R"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "ROUND"
                                    tagName = "ｶ"
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "RTAB"
                                    tabKind = 1
                                    tabPos = 8
                                    TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                            End Select
                        End If

                    Case "S"        'SYM,SYMBOL,SUP,SUB,SMALL,STRIKE,SIGMA
                        Select Case tagName
                            Case "SYM", "SYMBOL"
                                ' Set 2 is used, so leaving set 128 raises the pen as for the
                                ' other fonts outside that set.
                                curFontName = "Symbol"
                                If hdc = 0 Then
                                    If (curCharSet = 128) And (FontBaseline <> 0) Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                    End If
                                End If
                                curCharSet = 2
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "SUP", "SUB", "SMALL"
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Offsets are taken from the size before shrinking. The closing
                                ' tags compute them after enlarging again, so each pair cancels.
                                ' Example at curSize 120: SUP raises 10, SUB lowers 70, SMALL
                                ' lowers 30, and the new size is 80.
                                If tagName = "SUP" Then
                                    pt(1) = CInt(pt(1) - curSize / 12)
                                ElseIf tagName = "SUB" Then
                                    pt(1) = CInt(pt(1) + curSize * 7 / 12)
                                Else
                                    pt(1) = CInt(pt(1) + curSize * 3 / 12)
                                End If
                                ' curSize and lineScale shrink by the same 2/3, keeping lineScale
                                ' equal to curSize over fontfactor.
                                curSize = curSize * 2 / 3
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                lineScale = lineScale * 2 / 3
                                MoveToEx2(measureDC, pt(0), pt(1))
                            Case "STRIKE"
                                isStrike = True        'STRIKE START
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "SIGMA"
                                If IsLowerCase(tagText) Then
                                    tagName = "s"
                                Else
                                    tagName = "S"
                                End If
                                OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                            Case "SIGMA#"
                                tagName = "V"
                                OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End Select

                    Case "T"        'TIME,TIMER,TAB,TCUR,TMID,TIMES,TAHOMA,THETA,TAU,TS1,TS2
                        If tagName = "TIME" Or tagName Like "TIME *" Then
                            tagName = Trim(Mid(tagName, 5))
                            If Len(tagName) <> 0 Then
                                textBuf.AddString(MyFormat(TimeOfDay, tagName))
                            Else
                                textBuf.AddString(CStr(TimeOfDay))
                            End If
                        ElseIf tagName = "TIMER" Then
                            If nTimerStart <> 0 Then
                                ' DateAndTime.Timer gives seconds since midnight, so elapsed is
                                ' the whole seconds since nTimerStart.
                                elapsed = CInt(DateAndTime.Timer - nTimerStart)
                                textBuf.AddString(CStr(elapsed \ 60) & ":" & Right(CStr(BIN100 + 10 * (elapsed \ 10) Mod 60), 2))
                            Else
                                ' When no start time is set, the tag shows its own name.
                                textBuf.AddString("TIMER")
                            End If
                        ElseIf tagName Like "TAB[ +-]*" Then
                            If Mid(outstr, pos + 1, 1) = "[" Then
                                tabKind = 9
                                tabPos = CSng(Eval(Mid(tagName, 4)).Real)
                                TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                            ElseIf hdc = 0 Then
                                ' Without a bracketed block, TAB moves to the next tab stop. Mid
                                ' from 4 keeps the sign, so "<TAB+4>" gives 4.
                                tabPos = CSng(Eval(Mid(tagName, 4)).Real)
                                If tabPos = 0 Then
                                    tabPos = 8
                                End If
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Moves to the next tab stop strictly right of the pen. Example:
                                ' charWidth 10 and "<TAB 8>" give stops every 80, and a pen at 80
                                ' or at 85 moves to 160. A TAB argument of 0 means 8.
                                pt(0) = CInt((Int(pt(0) / (tabPos * charWidth)) + 1) * (tabPos * charWidth))
                                MoveToEx2(measureDC, pt(0), pt(1))
                            End If
                        ElseIf tagName Like "TCUR[ +-]*" Then
                            If hdc = 0 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                ' TCUR works like CUR but takes the percentage of the base size,
                                ' not the current one.
                                pt(0) = CInt(pt(0) + fontfactor * Eval(Mid(tagName, 5)).Real / 100)
                                MoveToEx2(measureDC, pt(0), pt(1))
                            End If
                        ElseIf tagName Like "TMID *" Then
                            If hdc = 0 And BreakHeight <> 1 Then
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Shifts the pen by half the line spacing beyond 1.33 font
                                ' heights, and BreakHeight 1 skips it. Example: BreakHeight 2 with
                                ' fontfactor 100 moves it down CInt(33.5) = 34. The TMID argument
                                ' multiplies BreakHeight.
                                pt(1) = CInt(pt(1) + (BreakHeight * Eval(Mid(tagName, 5)).Real - 1.33) * fontfactor / 2)
                                MoveToEx2(measureDC, pt(0), pt(1))
                            End If
                        Else
                            Select Case tagName
                                Case "TIMES"
                                    curFontName = "Times New Roman"
                                    If hdc = 0 Then
                                        If (curCharSet = 128) And (FontBaseline <> 0) Then
                                            GetCurrentPositionEx2(measureDC, pt)
                                            MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    curCharSet = 0
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                Case "TAHOMA"
                                    curFontName = "Tahoma"
                                    If hdc = 0 Then
                                        If (curCharSet = 128) And (FontBaseline <> 0) Then
                                            GetCurrentPositionEx2(measureDC, pt)
                                            MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                    curCharSet = 0
                                    SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                Case "THETA"
                                    If IsLowerCase(tagText) Then
                                        tagName = "q"
                                    Else
                                        tagName = "Q"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "TAU"
                                    If IsLowerCase(tagText) Then
                                        tagName = "t"
                                    Else
                                        tagName = "T"
                                    End If
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                Case "THETA#"
                                    tagName = "J"
                                    OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                                ' A bare TAB uses stops every 8 character widths. In the drawing
                                ' pass it also appends "<TAB>" to sCopyFaceText when bCopyFaceText
                                ' is set.
                                Case "TAB"
                                    If Mid(outstr, pos + 1, 1) = "[" Then
                                        tabKind = 9
                                        tabPos = 8
                                        TabsTag(hdc, measureDC, TextOutColor, bkMode, bkColor, curFontName, curCharSet, isBold, isItalic, isUnder, isStrike, lineScale, sc, charWidth, tabPos, outstr, tagText, pos, tabKind, 0)
                                    ElseIf hdc = 0 Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        ' Example: with charWidth 10 the stops fall every 80, so a
                                        ' pen at 0 moves to 80 and one at 80 moves to 160.
                                        pt(0) = CInt((Int(pt(0) / (8 * charWidth)) + 1) * (8 * charWidth))
                                        MoveToEx2(measureDC, pt(0), pt(1))
                                    End If
                                    If bCopyFaceText Then
                                        If hdc <> 0 Then sCopyFaceText = sCopyFaceText & "<TAB>"
                                    End If
                                Case "TMID"
                                    If hdc = 0 AndAlso BreakHeight <> 1 Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        pt(1) = CInt(pt(1) + (BreakHeight - 1.33) * fontfactor / 2)
                                        MoveToEx2(measureDC, pt(0), pt(1))
                                    End If
                                    ' tmidCount grows in both passes at the same tags, so both
                                    ' passes cut the string at the same TMID.
                                    tmidCount = tmidCount + 1
                                    ' The limit is evaluated from LimY2Str at each TMID, and a
                                    ' result of 0 means BIN100.
                                    tmp = CInt(Eval(LimY2Str).Real)
                                    If tmp = 0 Then tmp = BIN100
                                    ' Past the limit the rest of the string is discarded. Exit Do
                                    ' leaves the main scan without the final pos increment, and
                                    ' pending text in textBuf is not output.
                                    If tmidCount > tmp Then
                                        outstr = ""
                                        pos = textLen + 1
                                        Exit Do
                                    End If
                                Case "TS1"
                                Case "TS2"
                                    If hdc = 0 Then
                                        ' TS2 moves the pen back to the position returned by
                                        ' sctl.GetPrevPos. TS1 does nothing here.
                                        sctl.GetPrevPos(lineStartX, lineStartY)
                                        MoveToEx2(measureDC, lineStartX, lineStartY)
                                    End If
                            End Select
                        End If

                    Case "U"        'ULINE,U.xxx,U,UPSILON
                        If tagName = "ULINE" Or tagName Like "ULINE *" Then
                            ' LineTask gets 1 as its last argument here and 0 for LINE.
                            param = Trim(Mid(tagName, 6))
                            LineTask(hdc, measureDC, TextOutColor, lineScale, curSize, param, stackX, stackY, stackCount, 1)
                        ElseIf Left(tagName, 2) = "U." Then
                            Select Case tagName
                                Case "U.ALPHA"
                                    ' Code points are passed directly. tagText is passed for
                                    ' letters with two cases, and "" is passed for single-form
                                    ' symbols.
                                    OutUnicode(hdc, measureDC, prevX, 913, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.BETA"
                                    OutUnicode(hdc, measureDC, prevX, 914, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.GAMMA"
                                    OutUnicode(hdc, measureDC, prevX, 915, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.DELTA"
                                    OutUnicode(hdc, measureDC, prevX, 916, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.EPSILON"
                                    OutUnicode(hdc, measureDC, prevX, 917, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.ZETA"
                                    OutUnicode(hdc, measureDC, prevX, 918, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.ETA"
                                    OutUnicode(hdc, measureDC, prevX, 919, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.THETA"
                                    OutUnicode(hdc, measureDC, prevX, 920, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.THETA#"
                                    OutUnicode(hdc, measureDC, prevX, 977, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.IOTA"
                                    OutUnicode(hdc, measureDC, prevX, 921, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.KAPPA"
                                    OutUnicode(hdc, measureDC, prevX, 922, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.LAMBDA"
                                    OutUnicode(hdc, measureDC, prevX, 923, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.MU"
                                    OutUnicode(hdc, measureDC, prevX, 924, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.MICRO"
                                    OutUnicode(hdc, measureDC, prevX, 956, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.NU"
                                    OutUnicode(hdc, measureDC, prevX, 925, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.XI"
                                    OutUnicode(hdc, measureDC, prevX, 926, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.OMICRON"
                                    OutUnicode(hdc, measureDC, prevX, 927, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.PI"
                                    OutUnicode(hdc, measureDC, prevX, 928, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.PI#"
                                    OutUnicode(hdc, measureDC, prevX, 982, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.RHO"
                                    OutUnicode(hdc, measureDC, prevX, 929, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.RHO#"
                                    OutUnicode(hdc, measureDC, prevX, 1009, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.SIGMA#"
                                    OutUnicode(hdc, measureDC, prevX, 962, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.SIGMA"
                                    OutUnicode(hdc, measureDC, prevX, 931, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.TAU"
                                    OutUnicode(hdc, measureDC, prevX, 932, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.UPSILON"
                                    OutUnicode(hdc, measureDC, prevX, 933, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.PHI#"
                                    OutUnicode(hdc, measureDC, prevX, 966, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.PHI"
                                    ' U.PHI uses 949 only for the exact text "u.phi". Any other
                                    ' spelling, including mixed case, uses 934.
                                    If tagText = "u.phi" Then
                                        OutUnicode(hdc, measureDC, prevX, 949, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                    Else
                                        OutUnicode(hdc, measureDC, prevX, 934, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                    End If
                                Case "U.CHI"
                                    OutUnicode(hdc, measureDC, prevX, 935, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.PSI"
                                    OutUnicode(hdc, measureDC, prevX, 936, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.OMEGA"
                                    OutUnicode(hdc, measureDC, prevX, 937, tagName, tagText, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.ROUND"
                                    OutUnicode(hdc, measureDC, prevX, 8706, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.DAGGER"
                                    ' The same exact-text test applies: only "u.dagger" uses 8224,
                                    ' and every other spelling uses 8225.
                                    If tagText = "u.dagger" Then
                                        OutUnicode(hdc, measureDC, prevX, 8224, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                    Else
                                        OutUnicode(hdc, measureDC, prevX, 8225, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                    End If
                                Case "U.DBLDAGGER"
                                    OutUnicode(hdc, measureDC, prevX, 8225, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.HYPHEN"
                                    OutUnicode(hdc, measureDC, prevX, 8208, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.FIGDASH"
                                    OutUnicode(hdc, measureDC, prevX, 8210, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.NDASH"
                                    OutUnicode(hdc, measureDC, prevX, 8211, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.MDASH"
                                    OutUnicode(hdc, measureDC, prevX, 8212, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                Case "U.MINUS"
                                    OutUnicode(hdc, measureDC, prevX, 8722, tagName, "", wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                            End Select
                        ElseIf tagName = "U" Then
                            ' Underline changes the font in both passes and, with outPPT non-zero,
                            ' the sctl flag too.
                            isUnder = True        'UNDERLINE START
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            If outPPT <> 0 Then
                                sctl.Underline = True
                            End If
                        ElseIf tagName = "UPSILON" Then
                            If IsLowerCase(tagText) Then
                                tagName = "u"
                            Else
                                tagName = "U"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End If

                    Case "W"        'WHITE
                        If tagName = "WHITE" Then
                            TextOutColor = ColorTranslator.ToOle(Color.White)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                            End If
                        End If

                    Case "Y"        'YELLOW
                        If tagName = "YELLOW" Then
                            TextOutColor = ColorTranslator.ToOle(Color.Yellow)
                            If hdc <> 0 Then
                                SetTextColor(hdc, TextOutColor)
                                If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                            End If
                        End If

                    Case "X"        'XI,X
                        If tagName = "XI" Then
                            If IsLowerCase(tagText) Then
                                tagName = "x"
                            Else
                                tagName = "X"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                            ' XI alone selects the current font again after its letter is output.
                            SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                        ElseIf tagName = "X" Then
                            ' Sets 0 and 2 each get their own byte, and any other set gets a
                            ' character through OutOneChar.
                            If curCharSet = 0 Then
                                bytes(0) = 215
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            ElseIf curCharSet = 2 Then
                                bytes(0) = 180            '2005/04/04 02:45
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            Else
                                tagName = "×"              '2005/04/04 02:45
                                OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                            End If
                        End If

                    Case "Z"        'ZETA
                        If tagName = "ZETA" Then
                            If IsLowerCase(tagText) Then
                                tagName = "z"
                            Else
                                tagName = "Z"
                            End If
                            OutGreek(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curFontName, curCharSet, curSize, isBold, isItalic, isUnder, isStrike, fontWidth, lineY, indentX)
                        End If

                    Case "/"        '/B,/I,/INDENT,/U,/SUP,/SUB,/SMALL,/BIG,/FSIZE,/STRIKE,/FONT,/FWIDTH,/COL,/BKCOL,/BULLET,/NUMBER
                        Select Case tagName
                            Case "/B"
                                isBold = False           'BOLD STOP
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                If outPPT <> 0 Then
                                    sctl.Bold = False
                                End If
                            Case "/I"
                                isItalic = False           'ITALIC STOP
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                If outPPT <> 0 Then
                                    sctl.Italic = False
                                End If
                            Case "/INDENT"
                                If hdc = 0 Then
                                    GetCurrentPositionEx2(measureDC, pt)
                                    ' /INDENT moves the pen to 0 only when it sits at the indent.
                                    ' Otherwise the reset applies from the next line.
                                    If pt(0) = indentX Then
                                        indentX = 0
                                        MoveToEx2(measureDC, indentX, pt(1))
                                    Else
                                        indentX = 0
                                    End If
                                End If
                            Case "/U"
                                isUnder = False           'UNDERLINE STOP
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                                If outPPT <> 0 Then
                                    sctl.Underline = False
                                End If
                            Case "/SUP", "/SUB", "/SMALL"
                                GetCurrentPositionEx2(measureDC, pt)
                                ' Example at fontfactor 120: SUP took curSize to 80, and /SUP
                                ' brings it back to 120. That is within 10%, so curSize snaps to
                                ' exactly 120, lineScale to 1, and the pen drops 10, cancelling
                                ' the rise.
                                curSize = curSize * 3 / 2
                                lineScale = lineScale * 3 / 2
                                ' Sizes are multiplied by 2/3 and 3/2 step by step. Within 10% of
                                ' the base size they are snapped back to exactly fontfactor and
                                ' lineScale to 1. This removes rounding drift and lets the wrap
                                ' code take the lineScale = 1 branch again. Example: 100 goes to
                                ' 66.67 at SUP and back to 100 at /SUP.
                                If Math.Abs(curSize - fontfactor) / fontfactor < 0.1 Then
                                    curSize = fontfactor
                                    lineScale = 1
                                End If
                                If tagName = "/SUP" Then
                                    pt(1) = CInt(pt(1) + curSize / 12)
                                ElseIf tagName = "/SUB" Then
                                    pt(1) = CInt(pt(1) - curSize * 7 / 12)
                                Else
                                    pt(1) = CInt(pt(1) - curSize * 3 / 12)
                                End If
                                MoveToEx2(measureDC, pt(0), pt(1))
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "/BIG"
                                GetCurrentPositionEx2(measureDC, pt)
                                ' The drop uses the size before shrinking, matching the rise BIG
                                ' applied.
                                pt(1) = CInt(pt(1) + curSize * 4 / 12)
                                MoveToEx2(measureDC, pt(0), pt(1))
                                ' Example: BIG at 100 gave 150, and /BIG drops the pen 50 and then
                                ' returns to 100, snapped to fontfactor.
                                curSize = curSize * 2 / 3
                                lineScale = lineScale * 2 / 3
                                If Math.Abs(curSize - fontfactor) / fontfactor < 0.1 Then
                                    curSize = fontfactor
                                    lineScale = 1
                                End If
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "/FSIZE"
                                GetCurrentPositionEx2(measureDC, pt)
                                ' /FSIZE always returns to fontfactor, however the sizes were
                                ' nested. After "<FSIZE 150>" at base 100, lineScale goes from 1.5
                                ' to 1 and the pen drops 50.
                                newSize = fontfactor
                                lineScale = lineScale * newSize / curSize
                                ' The 1% snap drops rounding left by repeated ratios, so lineScale
                                ' returns to exactly 1.
                                If Math.Abs(lineScale - 1) < 0.01 Then lineScale = 1
                                pt(1) = CInt(pt(1) - (newSize - curSize))
                                curSize = newSize
                                MoveToEx2(measureDC, pt(0), pt(1))
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "/STRIKE"
                                isStrike = False           'STRIKE STOP
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "/FONT"
                                ' /FONT returns to FontName and FontCharSet, not to the font in
                                ' use when the call began.
                                curFontName = FontName
                                If hdc = 0 Then
                                    If FontBaseline <> 0 Then
                                        GetCurrentPositionEx2(measureDC, pt)
                                        ' Returns to FontName and FontCharSet, moving the pen by
                                        ' the baseline offset only when the switch crosses set
                                        ' 128.
                                        If (FontCharSet = 128) And (curCharSet <> 128) Then
                                            MoveToEx2(measureDC, pt(0), pt(1) + fontfactor * FontBaseline / 100)
                                        ElseIf (FontCharSet <> 128) And (curCharSet = 128) Then
                                            MoveToEx2(measureDC, pt(0), pt(1) - fontfactor * FontBaseline / 100)
                                        End If
                                    End If
                                End If
                                curCharSet = FontCharSet
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "/FWIDTH"
                                fontWidth = 0
                                SetFont(hdc, measureDC, curCharSet, curFontName, 1, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)
                            Case "/COL"
                                ' /COL returns to m_TextColor, the same colour the call started
                                ' with.
                                TextOutColor = m_TextColor
                                If hdc <> 0 Then
                                    SetTextColor(hdc, TextOutColor)
                                    If fidEPS <> 0 Then EPSSetColor(TextOutColor)
                                End If
                            Case "/BKCOL"
                                ' Returns to the background given by m_BkColor and m_BkMode.
                                bkColor = m_BkColor
                                bkMode = m_BkMode
                                If hdc <> 0 Then
                                    SetBkMode(hdc, bkMode)
                                    SetBkColor(hdc, bkColor)
                                End If
                            Case "/BULLET"
                                ' Clearing the flag only stops later BR and BRN from adding
                                ' bullets. Items already recorded stay.
                                bulletOn = False
                            Case "/NUMBER"
                                numberOn = False
                        End Select

                    Case "+"    'PLUS
                        If tagName = "+/-" Then
                            If curCharSet = 0 Then
                                ' "+/-" behaves like PLUSMN: sets 0 and 2 get a byte and any other
                                ' set a character.
                                bytes(0) = 177
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            ElseIf curCharSet = 2 Then
                                bytes(0) = 177
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            Else
                                tagName = "±"
                                OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                            End If
                        End If

                    Case "-"    'MINUS
                        ' Only the tag "-" itself is handled. Longer tags that start with "-" do
                        ' nothing.
                        If Len(tagName) = 1 Then
                            If curCharSet = 0 Then
                                bytes(0) = 150
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                                GetCurrentPositionEx2(measureDC, pt)
                                pt(0) = CInt(pt(0) + curSize / 10)
                                MoveToEx2(measureDC, pt(0), pt(1))
                            ElseIf curCharSet = 2 Then
                                tagName = "-"
                                OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                                GetCurrentPositionEx2(measureDC, pt)
                                pt(0) = CInt(pt(0) + curSize / 10)
                                MoveToEx2(measureDC, pt(0), pt(1))
                            Else
                                tagName = "-"
                                OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                            End If
                        End If

                    Case "."    'DOT/PERIOD
                        ' Only the tag "." itself is handled. It outputs the same items as DOT.
                        If Len(tagName) = 1 Then
                            If curCharSet = 128 Then
                                tagName = "･"
                                OutOneChar(hdc, measureDC, prevX, tagName, wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY, indentX)
                            ElseIf curCharSet = 2 Then
                                bytes(0) = 215			' For symbol font
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            Else
                                bytes(0) = 183
                                OutOneByte(hdc, measureDC, prevX, bytes(0), wrapWidth, bWrap, lineScale, fontfactor, curCharSet, lineY)
                            End If
                        End If
                End Select
            End If

            ' After a DEF expansion pos is 0 here, so scanning resumes at the first character of
            ' the expanded text.
            pos = pos + 1
        Loop

        ' The caller's alignment and background are restored, except when pubRenderMetafile is
        ' set.
        If hdc <> 0 Then
            ' With pubRenderMetafile set, the alignment and background chosen at the start remain
            ' on the caller's DC.
            If Not pubRenderMetafile Then
                SetTextAlign(hdc, oldAlign)
                SetBkMode(hdc, oldBkMode)
                SetBkColor(hdc, oldBkColor)
            End If
        Else
            ' The final pen position closes the last line and also becomes tLastOffsetX and
            ' tLastOffsetY.
            GetCurrentPositionEx2(measureDC, pt)
            ' Closes the last line the same way as BR, negated in justify mode.
            If justify Then
                sctl.AddLine(-pt(0))
            Else
                sctl.AddLine(pt(0))
            End If
            ' The final style, colour and pen position are left in the tLast fields, with
            ' tLastBkColor -1 meaning a transparent background.
            tLastFactor = curSize
            tLastFontName = curFontName
            tLastCharSet = curCharSet
            tLastBold = isBold
            tLastItalic = isItalic
            tLastUnder = isUnder
            tLastStrike = isStrike
            tLastWidth = fontWidth
            tLastColor = TextOutColor
            tLastOffsetX = pt(0)
            tLastOffsetY = pt(1)
            If bkMode = 2 Then
                tLastBkColor = bkColor
            Else
                tLastBkColor = -1
            End If
        End If
        ' Mode 0 was used once at the start and mode 1 for each change. This call runs before the
        ' measuring HDC is released below.
        SetFont(hdc, measureDC, 0, Nothing, 2, curSize, isBold, isItalic, isUnder, isStrike, fontWidth)

        ' GetHdc locks the Graphics, so the HDC is released before the Graphics is disposed.
        gr.ReleaseHdc()
        ' The Graphics is disposed only after ReleaseHdc, since GetHdc keeps it locked until then.
        gr.Dispose()
    End Sub
End Class
