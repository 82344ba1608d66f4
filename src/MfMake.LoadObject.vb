Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports MetafileComposer.modMain
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Text

Partial Friend Class MfMake

    ''' <summary>
    ''' Reads one object's properties from the sequential text file nf and stores them in the
    ''' class's fields until the keyword line "END OBJECT" arrives. Each pass reads a keyword, and
    ''' the matching case reads its value or values with further Input calls. A keyword that no case
    ''' matches is skipped, and its value is not read. Point data under DATA comes either as "x,y"
    ''' text lines or, when the count is -1 and nf2 is nonzero, as two blocks of Singles read from
    ''' the binary file nf2. On END OBJECT, FuncRange runs, and some fundamental figures get a
    ''' transparent fill before the method returns.
    ''' </summary>
    Sub LoadObject(ByVal nf As Integer, ByVal nf2 As Integer)
        Dim i As Integer
        Dim KeepBlank As Integer
        Dim s, FaceName As String
        Dim CharSet As Integer
        Dim PointSize As Single
        Dim fBold, Itatic, Underline, Strikeout As Boolean
        Dim fs As FontStyle
        Dim f() As Single

        s = ""
' Every case falls through to the GoTo at the end and jumps back here, so END OBJECT is the only
' way out of the loop.
readfig:
        Input(nf, s)

        Select Case s
            Case "END OBJECT"
                ' FuncRange runs once every property of the object has been read, whatever the
                ' figure type.
                FuncRange()

                ' For fundamental figures of type "rectarea" or "pagearea", the fill style is
                ' forced to transparent, overriding any FILLSTYLE value read earlier.
                If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    If FundType = "rectarea" Or FundType = "pagearea" Then
                        m_FillStyle = FillStyleConstants.FSTransparent
                        Exit Sub
                    End If
                End If
                Exit Sub
            Case "FIGTYPE"
                Input(nf, FigType)
            Case "FUNDAMENTAL"
                Input(nf, s)
                FundType = s
            Case "MIN"
                Input(nf, MinStr)
            Case "MAX"
                Input(nf, MaxStr)
            Case "XFUNC"
                Input(nf, XFuncStr)
            Case "YFUNC"
                Input(nf, YFuncStr)
            Case "LOOP"
                Input(nf, LoopStr)
            Case "POINT"
                Input(nf, PointStr)
            Case "DISTANCE"
                Input(nf, DistanceStr)
            Case "LIMX1"
                Input(nf, LimX1Str)
            Case "LIMX2"
                Input(nf, LimX2Str)
            Case "LIMY1"
                Input(nf, LimY1Str)
            Case "LIMY2"
                Input(nf, LimY2Str)
            Case "LIMZ1"
                Input(nf, LimZ1Str)
            Case "LIMZ2"
                Input(nf, LimZ2Str)

            Case "KEEPLIMIT"
                Input(nf, KeepLimit)
            Case "COMMENT"
                Input(nf, CommentStr)

            Case "POINTMODE"
                Input(nf, PointMode)
            Case "CLOSED"
                Input(nf, Closed)
            Case "EXCHANGE"
                Input(nf, ExchangeXY)
            Case "AUTORANGE"
                Input(nf, AutoRange)
            Case "LOGX"
                Input(nf, LogX)
            Case "LOGY"
                Input(nf, LogY)
            Case "LOGZ"
                Input(nf, LogZ)

            Case "INVISIBLE"
                Input(nf, Invisible)

            Case "ISOTROPIC"
                Input(nf, Isotropic)
            Case "GVALIGN"
                Input(nf, GVAlign)
            Case "BACKMOST"
                Input(nf, Backmost)

            Case "LINESTYLE"
                Input(nf, m_LineStyle)
            Case "LINECOLOR"
                Input(nf, m_LineColor)
                ' A negative line color read from the file is clamped to 0.
                If m_LineColor < 0 Then m_LineColor = 0
            Case "LINEWIDTH"
                Input(nf, m_LineWidth)
            Case "LINEPITCH"
                Input(nf, m_LinePitch)
            Case "PITCHMODE"
                Input(nf, m_PitchMode)
            Case "LINEALPHAINV"
                Input(nf, m_LineAlphaInverse)

            Case "FILLCOLOR"
                Input(nf, m_FillColor)
            Case "FILLSTYLE"
                Input(nf, m_FillStyle)
            Case "FILLPITCH"
                Input(nf, m_FillPitch)
            Case "FILLWIDTH"
                Input(nf, m_FillWidth)
            Case "FILLALPHA"
                Input(nf, m_FillAlpha)
            Case "POLYFILLMODE"
                Input(nf, m_PolyFillMode)
            Case "BKMODE"
                Input(nf, m_BkMode)
            Case "BKCOLOR"
                Input(nf, m_BkColor)

            Case "NOPERIODIC"
                Input(nf, NoPeriodic)

            Case "CLICKCOUNT"
                Input(nf, ClickCount)
            Case "CLICKTIMING"
                Input(nf, ClickTiming)
            Case "CLICKANIMATION"
                Input(nf, ClickAnimation)
            Case "CLICKANIMTIME"
                Input(nf, ClickAnimationTime)

            Case "HIDECOUNT"
                Input(nf, HideCount)
            Case "HIDETIMING"
                Input(nf, HideTiming)
            Case "HIDEANIMATION"
                Input(nf, HideAnimation)
            Case "HIDEANIMTIME"
                Input(nf, HideAnimationTime)

            Case "VERTEXLOCKED"
                Input(nf, m_Locked)
            Case "POSLOCKED"
                Input(nf, m_PosLocked)
            Case "SWBORDER"
                Input(nf, AllowSWBorder)

            Case "DATA"
                ' The first DATA number sizes dx and dy to KeepBlank+1 elements, because ReDim
                ' takes an upper bound, and any earlier contents are discarded; KeepBlank is
                ' reused below as a comma position.
                Input(nf, KeepBlank)
                ReDim dx(KeepBlank)
                ReDim dy(KeepBlank)
                Input(nf, dn)
                ' A count of -1 marks binary storage, which is honoured only when a binary file
                ' number nf2 is given, and the real point count then follows in the text stream;
                ' with nf2 = 0 and dn = -1 neither branch runs and the arrays stay as sized above.
                If dn = -1 And nf2 <> 0 Then
                    'binary data
                    Input(nf, dn)
                    ' f holds exactly dn Singles, so each FileGet fills one full block: the first
                    ' gives all X values and the second all Y values.
                    ReDim f(dn - 1)
                    ' The arrays grow only when the reserved size is too small: KeepBlank 10 gives
                    ' indices 0..10, so dn 20 reallocates them to 0..19, while dn 5 keeps the 11
                    ' slots.
                    If UBound(dx) < dn - 1 Then
                        ReDim dx(dn - 1)
                        ReDim dy(dn - 1)
                    End If

                    FileGet(nf2, f)
                    ' 4 * dn is the byte count of dn four-byte Singles, copied from the buffer
                    ' into dx starting at index 0.
                    RtlMoveMemorySS(dx(0), f(0), 4 * dn)
                    FileGet(nf2, f)
                    RtlMoveMemorySS(dy(0), f(0), 4 * dn)
                ElseIf dn > 0 Then
                    ' In text form each point is one "x,y" line, for example "1.5,2" puts the
                    ' comma at position 4, giving x = CSng("1.5") and y = CSng("2").
                    For i = 0 To dn - 1
                        s = LineInput(nf)
                        KeepBlank = InStr(s, ",")
                        dx(i) = CSng(Left(s, KeepBlank - 1))
                        dy(i) = CSng(Mid(s, KeepBlank + 1))
                    Next i
                End If

            Case "CAPTION"
                Input(nf, Caption)
                ' DbqDecode runs before the tag rewrite, so the replacements see decoded text; the
                ' closing tags </Sym>, </Arial> and </Times> all become the generic </Font>, and
                ' opening tags are left as they are.
                Caption = DbqDecode(Caption)
                If InStr(Caption, "</Sym>") <> 0 Then
                    Caption = Replace(Caption, "</Sym>", "</Font>")
                End If
                If InStr(Caption, "</Arial>") <> 0 Then
                    Caption = Replace(Caption, "</Arial>", "</Font>")
                End If
                If InStr(Caption, "</Times>") <> 0 Then
                    Caption = Replace(Caption, "</Times>", "</Font>")
                End If

            ' FONT fields are read in a fixed order: char set, face name, point size, bold,
            ' italic; each flag ORs its style into fs.
            Case "FONT"
                fs = FontStyle.Regular
                Input(nf, CharSet)
                Input(nf, FaceName)
                ' A stored char set of 0 becomes 128 only when Len and lstrlen measure the face
                ' name differently; any nonzero char set is kept.
                If Len(FaceName) <> lstrlen(FaceName) Then
                    If CharSet = 0 Then CharSet = 128
                End If
                Input(nf, PointSize)
                Input(nf, fBold)
                If fBold Then fs = fs Or FontStyle.Bold
                Input(nf, Itatic)
                If Itatic Then fs = fs Or FontStyle.Italic
                ' Face names starting with "@" pass True as the gdiVerticalFont argument of the
                ' Font constructor.
                If FaceName Like "@*" Then
                    m_Font = New Font(FaceName, PointSize, fs, GraphicsUnit.Point, CType(CharSet, Byte), True)
                Else
                    m_Font = New Font(FaceName, PointSize, fs, GraphicsUnit.Point, CType(CharSet, Byte))
                End If

            ' FONT2 reads the same fields as FONT, then strikeout and underline, in that order.
            Case "FONT2"
                fs = FontStyle.Regular
                Input(nf, CharSet)
                Input(nf, FaceName)
                If Len(FaceName) <> lstrlen(FaceName) Then
                    If CharSet = 0 Then CharSet = 128
                End If
                Input(nf, PointSize)
                Input(nf, fBold)
                If fBold Then fs = fs Or FontStyle.Bold
                Input(nf, Itatic)
                If Itatic Then fs = fs Or FontStyle.Italic
                Input(nf, Strikeout)
                If Strikeout Then fs = fs Or FontStyle.Strikeout
                Input(nf, Underline)
                If Underline Then fs = fs Or FontStyle.Underline
                If FaceName Like "@*" Then
                    m_Font = New Font(FaceName, PointSize, fs, GraphicsUnit.Point, CType(CharSet, Byte), True)
                Else
                    m_Font = New Font(FaceName, PointSize, fs, GraphicsUnit.Point, CType(CharSet, Byte))
                End If

            Case "FONTBASELINE"
                Input(nf, FontBaseline)
            Case "ESCAPEMENT"
                Input(nf, FontEscapement)
            Case "TEXTCOLOR"
                Input(nf, m_TextColor)
            Case "TEXTALIGN"
                Input(nf, m_TextAlign)
            Case "TEXTCHAREXTRA"
                Input(nf, m_TextCharacterExtra)

            Case "AUTOSIZE"
                Input(nf, WrapMode)
                ' AUTOSIZE holds a flag: any nonzero value becomes WRAP_AUTOSIZE, and 0 leaves
                ' WrapMode at 0.
                If 0 <> WrapMode Then WrapMode = WrapModeConstants.WRAP_AUTOSIZE
            Case "WRAPMODE"
                Input(nf, WrapMode)
            Case "WRAPOPTION"
                Input(nf, WrapOption)
            Case "BREAKHEIGHT"
                Input(nf, BreakHeight)

            Case "LINEWISE"
                ' The LINEWISE value is read into the local fBold and never used, which keeps the
                ' stream aligned on the next keyword.
                Input(nf, fBold)
            Case "ISLINEMARKER"
                Input(nf, IsLineMarker)
            Case "NUMECHOS"
                Input(nf, EchoNumEchos)
            Case "ECHOXY"
                Input(nf, EchoX)
                Input(nf, EchoY)
            Case "ECHOSIZE"
                Input(nf, EchoSize)
            Case "ECHORGB"
                Input(nf, EchoRed)
                Input(nf, EchoGreen)
                Input(nf, EchoBlue)
            Case "ECHOLINEMODE"
                Input(nf, EchoLineMode)
            Case "ECHOBACKWORD"
                Input(nf, EchoBackword)
            Case "ECHOSIZEMODE"
                Input(nf, EchoSizeMode)

            Case "ARROWSTYLE"
                Input(nf, m_ArrowStyle)
            ' ARROWSTYLE, ARROWSTYLE2 and ARROWSTYLE3 all load m_ArrowStyle, so whichever appears
            ' last in the file wins.
            Case "ARROWSTYLE2"
                Input(nf, m_ArrowStyle)
            Case "ARROWSTYLE3"
                Input(nf, m_ArrowStyle)
            Case "ARROWLENGTH"
                Input(nf, m_ArrowLength)
            Case "ARROWANGLE"
                Input(nf, m_ArrowAngle)
            Case "ARROWLINEWIDTH"
                Input(nf, m_ArrowLineWidth)
            Case "ARROWROTATION"
                Input(nf, m_ArrowRotation)

            Case "USEVECTOR"
                Input(nf, UseVector)
            Case "STARTVECTOR"
                Input(nf, StartVector)
            Case "ENDVECTOR"
                Input(nf, EndVector)
            Case "STARTVECLEN"
                Input(nf, StartVecLength)
            Case "ENDVECLEN"
                Input(nf, EndVecLength)

                ' This conversion runs on ENDVECLEN and uses whatever UseVector, StartVector and
                ' StartVecLength were read before it; for example StartVector 80 with
                ' StartVecLength 3 gives PicSizePercent 80 and PicSizeMode 103, and StartVector 0
                ' gives 100 and 111.
                If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    If UseVector Then
                        If StartVector = 0 Then
                            PicSizePercent = 100
                            PicSizeMode = 111
                        Else
                            PicSizePercent = StartVector
                            PicSizeMode = 100 + StartVecLength
                        End If
                    End If
                    ' The vector settings are cleared for every fundamental figure, even when
                    ' UseVector was off, so only the picture size fields keep the values.
                    UseVector = VectorStyleConstants.VECTOR_NONE
                    StartVector = 0
                    StartVecLength = 0
                End If


            Case "GEOMETRICPEN"
                Input(nf, GeometricPen)
            ' All three GEOMETRICPEN keywords load the same field, so the last one read takes
            ' effect.
            Case "GEOMETRICPEN2"
                Input(nf, GeometricPen)
            Case "GEOMETRICPEN3"
                Input(nf, GeometricPen)

            Case "GRADATIONMODE"
                Input(nf, GradationMode)

            Case "OBJECTNAME"
                Input(nf, ObjectName)

            Case "PICTURENAME"
                Input(nf, PictureName)
            Case "PICDIRECTION"
                Input(nf, PicDirection)
            Case "PICSIZEMODE"
                ' PICSIZEMODE and PICPERCENT, if they come after ENDVECLEN, overwrite the values
                ' derived there.
                Input(nf, PicSizeMode)
            Case "PICPERCENT"
                Input(nf, PicSizePercent)
            Case "PICSIZECLIP"
                Input(nf, PicSizeClip)
            Case "USETRPCOLOR"
                Input(nf, UseTrpColor)
            Case "TRPCOLOR"
                Input(nf, TrpColor)
            Case "ALPHAINVERSE"
                Input(nf, AlphaInverse)

            Case "DROPSHADOWMODE"
                Input(nf, DropShadowMode)
            Case "DROPSHADOWWIDTH"
                Input(nf, m_DropShadowWidth)
            Case "DROPSHADOWCOLOR"
                Input(nf, m_DropShadowColor)
            Case "DROPSHADOWDISTANCE"
                Input(nf, DropShadowDistance)
            Case "DROPSHADOWANGLE"
                Input(nf, DropShadowAngle)
            Case "DROPSHADOWFRAME"
                Input(nf, DropShadowFrame)

            Case "SELECTED"
                Input(nf, Selected)

            Case "ACTIVATE"
                Input(nf, Activate)
        End Select

        GoTo readfig
    End Sub


End Class
