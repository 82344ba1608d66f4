' Serializes one drawing object as a block of quoted keyword lines between BEGIN OBJECT and END
' OBJECT, and fills the object's point buffers from caller arrays. CopyData loads dx, dy, dn, dnn
' and the d-range fields, which SaveObject later reads to write the DATA section. CopyPoints fills
' the separate zpx/zpy/zpp buffers and the f-range fields, which SaveObject does not write.
' SaveObject writes text to nf and, for large point counts only, writes raw Single bytes to nf2.
' It calls SkipDQ first so the comment can sit inside quotes.
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Partial Friend Class MfMake



    ''' <summary>
    ''' Replaces dx and dy with new arrays of nsbound + 1 elements each, because ReDim takes an
    ''' upper bound. It then block-copies snn points if snn is nonzero, otherwise sn points. The
    ''' move takes a byte count of 4 per Single, so snn = 0 and sn = 100 copies 400 bytes per array.
    ''' Nothing here checks that count against nsbound + 1 or the source lengths, so the caller must
    ''' keep the copied count within both.
    ''' </summary>
    Public Sub CopyData(sn As Integer, snn As Integer, ByRef sx() As Single, ByRef sy() As Single, nsbound As Integer, sxmin As Single, symin As Single, sxmax As Single, symax As Single)

        ' from nsbound point data of sx and sy are used.

        If nsbound = 0 Then
            dx = Nothing
            dy = Nothing
        Else
            ReDim dx(nsbound)
            ReDim dy(nsbound)

            If snn <> 0 Then
                RtlMoveMemorySS(dx(0), sx(0), 4 * snn)    ' dx() = sx()
                RtlMoveMemorySS(dy(0), sy(0), 4 * snn)    ' dy() = sy()
            Else
                RtlMoveMemorySS(dx(0), sx(0), 4 * sn)    ' dx() = sx()
                RtlMoveMemorySS(dy(0), sy(0), 4 * sn)    ' dy() = sy()
            End If
        End If

        ' The counts are stored exactly as passed, whichever of them chose the copy length.
        dn = sn
        dnn = snn

        dxmin = sxmin
        dxmax = sxmax
        dymin = symin
        dymax = symax

    End Sub

    ''' <summary>
    ''' Follows the same pattern as CopyData for the zpx/zpy/zpp buffers plus a one-byte-per-point
    ''' array. The copy length is always sn. For sn = 10 that is 40 bytes for each Single array and
    ''' 10 bytes for sp. The same precondition holds: sn must not exceed nsbound + 1.
    ''' </summary>
    Public Sub CopyPoints(sn As Integer, ByRef sx() As Single, ByRef sy() As Single, ByRef sp() As Byte, nsbound As Integer, sxmin As Single, symin As Single, sxmax As Single, symax As Single)

        ' from nsbound point data of sx and sy are used.

        If nsbound = 0 Then
            zpx = Nothing
            zpy = Nothing
            zpp = Nothing
        Else
            ReDim zpx(nsbound)
            ReDim zpy(nsbound)
            ReDim zpp(nsbound)

            RtlMoveMemorySS(zpx(0), sx(0), 4 * sn)    ' zpx() = sx()
            RtlMoveMemorySS(zpy(0), sy(0), 4 * sn)    ' zpy() = sy()
            RtlMoveMemoryBB(zpp(0), sp(0), sn) ' zpp() = sp()
        End If

        zn = sn
        fxMin = sxmin
        fyMin = symin
        fxMax = sxmax
        fyMax = symax

    End Sub

    ''' <summary>
    ''' Removes every double quote from CommentStr, one per pass. InStr gives the 1-based position
    ''' of the first quote, and Left and Mid join the text on either side of it. For example, a"b"c
    ''' becomes ab"c and then abc. An empty string or one without quotes makes InStr return 0, so
    ''' the loop exits at once.
    ''' </summary>
    Private Sub SkipDQ()

        Do
            Dim p As Integer = InStr(CommentStr, """")
            If p = 0 Then Exit Do
            CommentStr = Left(CommentStr, p - 1) & Mid(CommentStr, p + 1)
        Loop

    End Sub

    ''' <summary>
    ''' Lines take the form "KEY",value, with string values in quotes and numbers bare. Most
    ''' optional keys are written only when their field is non-empty, true or nonzero, so a missing
    ''' key means that default. bClipboard adds the selection state at the end.
    ''' </summary>
    Public Sub SaveObject(nf As StreamWriter, nf2 As BinaryWriter, Optional bClipboard As Boolean = False)

        nf.WriteLine("""{0}""", "BEGIN OBJECT")
        nf.WriteLine("""{0}"",{1}", "FIGTYPE", CInt2(FigType))
        nf.WriteLine("""{0}"",""{1}""", "FUNDAMENTAL", FundType)

        ' Stop breaks into an attached debugger when FundType contains "ERROR". This happens after the
        ' header lines and before any range or formula is written.
        If FundType Like "*ERROR*" AndAlso Debugger.IsAttached Then Stop

        If Not String.IsNullOrEmpty(MinStr) Then nf.WriteLine("""{0}"",""{1}""", "MIN", MinStr)
        If Not String.IsNullOrEmpty(MaxStr) Then nf.WriteLine("""{0}"",""{1}""", "MAX", MaxStr)
        If Not String.IsNullOrEmpty(XFuncStr) Then nf.WriteLine("""{0}"",""{1}""", "XFUNC", XFuncStr)
        If Not String.IsNullOrEmpty(YFuncStr) Then nf.WriteLine("""{0}"",""{1}""", "YFUNC", YFuncStr)
        If Not String.IsNullOrEmpty(LoopStr) Then nf.WriteLine("""{0}"",""{1}""", "LOOP", LoopStr)
        If Not String.IsNullOrEmpty(PointStr) Then nf.WriteLine("""{0}"",""{1}""", "POINT", PointStr)
        If Not String.IsNullOrEmpty(DistanceStr) Then nf.WriteLine("""{0}"",""{1}""", "DISTANCE", DistanceStr)
        If Not String.IsNullOrEmpty(LimX1Str) Then nf.WriteLine("""{0}"",""{1}""", "LIMX1", LimX1Str)
        If Not String.IsNullOrEmpty(LimX2Str) Then nf.WriteLine("""{0}"",""{1}""", "LIMX2", LimX2Str)
        If Not String.IsNullOrEmpty(LimY1Str) Then nf.WriteLine("""{0}"",""{1}""", "LIMY1", LimY1Str)
        If Not String.IsNullOrEmpty(LimY2Str) Then nf.WriteLine("""{0}"",""{1}""", "LIMY2", LimY2Str)
        If Not String.IsNullOrEmpty(LimZ1Str) Then nf.WriteLine("""{0}"",""{1}""", "LIMZ1", LimZ1Str)
        If Not String.IsNullOrEmpty(LimZ2Str) Then nf.WriteLine("""{0}"",""{1}""", "LIMZ2", LimZ2Str)
        ' KeepLimit is written through the default Boolean formatting rather than BoolStr, unlike
        ' the flags below.
        If KeepLimit Then nf.WriteLine("""{0}"",{1}", "KEEPLIMIT", KeepLimit)

        ' This changes the stored CommentStr permanently, not just the written copy. A quote
        ' inside the value would end the quoted field early.
        SkipDQ()

        If Not String.IsNullOrEmpty(CommentStr) Then nf.WriteLine("""{0}"",""{1}""", "COMMENT", CommentStr)
        nf.WriteLine("""{0}"",{1}", "POINTMODE", CInt2(PointMode))
        If Closed Then nf.WriteLine("""{0}"",{1}", "CLOSED", BoolStr(Closed))
        If ExchangeXY Then nf.WriteLine("""{0}"",{1}", "EXCHANGE", BoolStr(ExchangeXY))
        If AutoRange Then nf.WriteLine("""{0}"",{1}", "AUTORANGE", BoolStr(AutoRange))
        If NoPeriodic Then nf.WriteLine("""{0}"",{1}", "NOPERIODIC", BoolStr(NoPeriodic))
        If LogX Then nf.WriteLine("""{0}"",{1}", "LOGX", BoolStr(LogX))
        If LogY Then nf.WriteLine("""{0}"",{1}", "LOGY", BoolStr(LogY))
        If LogZ Then nf.WriteLine("""{0}"",{1}", "LOGZ", BoolStr(LogZ))
        If Invisible Then nf.WriteLine("""{0}"",{1}", "INVISIBLE", BoolStr(Invisible))
        If Isotropic Then nf.WriteLine("""{0}"",{1}", "ISOTROPIC", BoolStr(Isotropic))
        If GVAlign <> 0 Then nf.WriteLine("""{0}"",{1}", "GVALIGN", GVAlign)
        If Backmost Then nf.WriteLine("""{0}"",{1}", "BACKMOST", BoolStr(Backmost))
        If ClickCount <> 0 Then nf.WriteLine("""{0}"",{1}", "CLICKCOUNT", ClickCount)
        If ClickTiming <> 0 Then nf.WriteLine("""{0}"",{1}", "CLICKTIMING", ClickTiming)
        If ClickAnimation <> 0 Then nf.WriteLine("""{0}"",{1}", "CLICKANIMATION", ClickAnimation)
        If ClickAnimationTime <> 0 Then nf.WriteLine("""{0}"",{1}", "CLICKANIMTIME", ClickAnimationTime)
        If HideCount <> 0 Then nf.WriteLine("""{0}"",{1}", "HIDECOUNT", HideCount)
        If HideTiming <> 0 Then nf.WriteLine("""{0}"",{1}", "HIDETIMING", HideTiming)
        If HideAnimation <> 0 Then nf.WriteLine("""{0}"",{1}", "HIDEANIMATION", HideAnimation)
        If HideAnimationTime <> 0 Then nf.WriteLine("""{0}"",{1}", "HIDEANIMTIME", HideAnimationTime)
        If m_Locked Then nf.WriteLine("""{0}"",{1}", "VERTEXLOCKED", BoolStr(m_Locked))
        If m_PosLocked Then nf.WriteLine("""{0}"",{1}", "POSLOCKED", BoolStr(m_PosLocked))
        If AllowSWBorder Then nf.WriteLine("""{0}"",{1}", "SWBORDER", BoolStr(AllowSWBorder))
        ' These numbers use the writer's own format provider; only the point pairs below force
        ' invariant culture.
        nf.WriteLine("""{0}"",{1}", "LINESTYLE", m_LineStyle)
        nf.WriteLine("""{0}"",{1}", "LINECOLOR", m_LineColor)
        nf.WriteLine("""{0}"",{1}", "LINEWIDTH", m_LineWidth)
        ' When the GPEN_GDI bit is set, the pitch is saved as 1 whatever m_LinePitch holds.
        If (GeometricPen And GeometricPenConstants.GPEN_GDI) = GeometricPenConstants.GPEN_GDI Then
            nf.WriteLine("""{0}"",{1}", "LINEPITCH", 1)
        Else
            nf.WriteLine("""{0}"",{1}", "LINEPITCH", m_LinePitch)
        End If
        If m_LineAlphaInverse > 0 Then nf.WriteLine("""{0}"",{1}", "LINEALPHAINV", m_LineAlphaInverse)
        If m_PitchMode Then nf.WriteLine("""{0}"",{1}", "PITCHMODE", m_PitchMode)
        nf.WriteLine("""{0}"",{1}", "FILLSTYLE", m_FillStyle)
        nf.WriteLine("""{0}"",{1}", "FILLCOLOR", m_FillColor)
        nf.WriteLine("""{0}"",{1}", "FILLPITCH", m_FillPitch)
        nf.WriteLine("""{0}"",{1}", "FILLWIDTH", m_FillWidth)
        ' FILLALPHA is written only for fill style 18.
        If m_FillStyle = 18 Then nf.WriteLine("""{0}"",{1}", "FILLALPHA", m_FillAlpha)
        nf.WriteLine("""{0}"",{1}", "POLYFILLMODE", m_PolyFillMode)
        nf.WriteLine("""{0}"",{1}", "BKMODE", m_BkMode)
        nf.WriteLine("""{0}"",{1}", "BKCOLOR", m_BkColor)

        nf.WriteLine("""{0}""", "DATA")
        ' Writes the buffer's upper bound, which equals nsbound from CopyData, or 0 when dx is
        ' Nothing. The separate point count follows.
        nf.WriteLine("{0}", If(dx Is Nothing, 0, UBound(dx)))

        ' There are three layouts. A negative count or one above ten million writes count 0 and a
        ' single 0,0 pair. A count below 10000 writes the count and then one "x,y" line per point.
        ' Any other count writes -1 as a marker, then the count, and sends the data to nf2.
        If dn < 0 Or dn > 10000000 Then
            nf.WriteLine("{0}", 0)
            nf.WriteLine("{0},{1}", 0, 0)
        ElseIf dn < 10000 Then
            nf.WriteLine("{0}", dn)
            Dim i As Integer
            For i = 0 To dn - 1
                ' Invariant culture keeps the decimal separator a period whatever the current
                ' culture is.
                nf.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1}", dx(i), dy(i)))
            Next i
        Else
            nf.WriteLine("{0}", -1)
            nf.WriteLine("{0}", dn)
            ' The buffer is reused for both arrays, so the binary stream holds all x values and
            ' then all y values. For dn = 20000 that is 80000 bytes of each.
            Dim bytes(4 * dn - 1) As Byte
            RtlMoveMemoryBS(bytes(0), dx(0), 4 * dn)    ' bytes() = dx()
            nf2.Write(bytes)
            RtlMoveMemoryBS(bytes(0), dy(0), 4 * dn)    ' bytes() = dy()
            nf2.Write(bytes)
        End If

        If Not String.IsNullOrEmpty(Caption) Then
            ' Only the caption passes through DbqEncode; the other string values are written as
            ' stored.
            nf.WriteLine("""{0}"",""{1}""", "CAPTION", DbqEncode(Caption))
            With m_Font
                ' A vertical GDI font is saved by prefixing its face name with "@".
                If .GdiVerticalFont = True Then
                    nf.WriteLine("""{0}"",{1},""{2}"",{3},{4},{5},{6},{7}", "FONT2", .GdiCharSet, "@" & .Name, .SizeInPoints, BoolStr(.Bold), BoolStr(.Italic), BoolStr(.Strikeout), BoolStr(.Underline))
                Else
                    nf.WriteLine("""{0}"",{1},""{2}"",{3},{4},{5},{6},{7}", "FONT2", .GdiCharSet, .Name, .SizeInPoints, BoolStr(.Bold), BoolStr(.Italic), BoolStr(.Strikeout), BoolStr(.Underline))
                End If
            End With
            If FontEscapement Then nf.WriteLine("""{0}"",{1}", "ESCAPEMENT", FontEscapement)
            nf.WriteLine("""{0}"",{1}", "TEXTCOLOR", m_TextColor)
            nf.WriteLine("""{0}"",{1}", "TEXTALIGN", CInt2(m_TextAlign))
            If m_TextCharacterExtra Then nf.WriteLine("""{0}"",{1}", "TEXTCHAREXTRA", m_TextCharacterExtra)
            If WrapMode Then nf.WriteLine("""{0}"",{1}", "WRAPMODE", CInt2(WrapMode))
            If WrapOption Then nf.WriteLine("""{0}"",{1}", "WRAPOPTION", WrapOption)
            nf.WriteLine("""{0}"",{1}", "BREAKHEIGHT", BreakHeight)
            If FontBaseline Then nf.WriteLine("""{0}"",{1}", "FONTBASELINE", FontBaseline)
        Else
            ' A group with no caption still saves its font, escapement, text colour, alignment and
            ' baseline. It does not save the wrap, break-height or character-extra keys.
            If FigType = FigTypeConstants.FIG_GROUP Then
                With m_Font
                    If .GdiVerticalFont = True Then
                        nf.WriteLine("""{0}"",{1},""{2}"",{3},{4},{5},{6},{7}", "FONT2", .GdiCharSet, "@" & .Name, .SizeInPoints, BoolStr(.Bold), BoolStr(.Italic), BoolStr(.Strikeout), BoolStr(.Underline))
                    Else
                        nf.WriteLine("""{0}"",{1},""{2}"",{3},{4},{5},{6},{7}", "FONT2", .GdiCharSet, .Name, .SizeInPoints, BoolStr(.Bold), BoolStr(.Italic), BoolStr(.Strikeout), BoolStr(.Underline))
                    End If
                End With
                If FontEscapement Then nf.WriteLine("""{0}"",{1}", "ESCAPEMENT", FontEscapement)
                nf.WriteLine("""{0}"",{1}", "TEXTCOLOR", m_TextColor)
                nf.WriteLine("""{0}"",{1}", "TEXTALIGN", CInt2(m_TextAlign))
                If FontBaseline Then nf.WriteLine("""{0}"",{1}", "FONTBASELINE", FontBaseline)
            End If
        End If

        If IsLineMarker Then nf.WriteLine("""{0}"",{1}", "ISLINEMARKER", BoolStr(IsLineMarker))
        If EchoNumEchos > 0 Then
            nf.WriteLine("""{0}"",{1}", "NUMECHOS", EchoNumEchos)
            nf.WriteLine("""{0}"",{1},{2}", "ECHOXY", EchoX, EchoY)
            nf.WriteLine("""{0}"",{1}", "ECHOSIZE", EchoSize)
            nf.WriteLine("""{0}"",{1},{2},{3}", "ECHORGB", EchoRed, EchoGreen, EchoBlue)
            nf.WriteLine("""{0}"",{1}", "ECHOLINEMODE", EchoLineMode)
            nf.WriteLine("""{0}"",{1}", "ECHOBACKWORD", BoolStr(EchoBackword))
            nf.WriteLine("""{0}"",{1}", "ECHOSIZEMODE", EchoSizeMode)
        End If
        If m_ArrowStyle Then
            ' The two older keys are derived from m_ArrowStyle through OldArrow and OldArrow2,
            ' while ARROWSTYLE3 carries the raw value.
            nf.WriteLine("""{0}"",{1}", "ARROWSTYLE", CInt2(OldArrow(m_ArrowStyle)))
            nf.WriteLine("""{0}"",{1}", "ARROWSTYLE2", CInt2(OldArrow2(m_ArrowStyle)))
            nf.WriteLine("""{0}"",{1}", "ARROWSTYLE3", m_ArrowStyle)
            nf.WriteLine("""{0}"",{1}", "ARROWLENGTH", m_ArrowLength)
            nf.WriteLine("""{0}"",{1}", "ARROWANGLE", m_ArrowAngle)
            nf.WriteLine("""{0}"",{1}", "ARROWLINEWIDTH", m_ArrowLineWidth)
            nf.WriteLine("""{0}"",{1}", "ARROWROTATION", m_ArrowRotation)
        End If
        If UseVector Then
            nf.WriteLine("""{0}"",{1}", "USEVECTOR", CInt2(UseVector))
            nf.WriteLine("""{0}"",{1}", "STARTVECTOR", StartVector)
            nf.WriteLine("""{0}"",{1}", "ENDVECTOR", EndVector)
            nf.WriteLine("""{0}"",{1}", "STARTVECLEN", StartVecLength)
            nf.WriteLine("""{0}"",{1}", "ENDVECLEN", EndVecLength)
        End If
        If GeometricPen Then
            ' Values 1 to 3 are saved directly. A larger value is reduced through GPEN_MASK to 1,
            ' 2 or 3, and then its low four bits and its full value follow; for example, 35 And 15
            ' gives 3. If the masked value matches none of the six cases, the GEOMETRICPEN line is
            ' skipped but GEOMETRICPEN2 and GEOMETRICPEN3 are still written.
            If GeometricPen <= 3 Then
                nf.WriteLine("""{0}"",{1}", "GEOMETRICPEN", CInt2(GeometricPen))
            Else
                Select Case GeometricPen And GeometricPenConstants.GPEN_MASK
                Case GeometricPenConstants.GPEN_COMPLEX, GeometricPenConstants.GPEN_EROUND_JFLAT
                    nf.WriteLine("""{0}"",{1}", "GEOMETRICPEN", CInt2(1))
                Case GeometricPenConstants.GPEN_ERECT_JROUND, GeometricPenConstants.GPEN_ERECT_JFLAT
                    nf.WriteLine("""{0}"",{1}", "GEOMETRICPEN", CInt2(2))
                Case GeometricPenConstants.GPEN_EFLAT_JROUND, GeometricPenConstants.GPEN_EFLAT_JRECT
                    nf.WriteLine("""{0}"",{1}", "GEOMETRICPEN", CInt2(3))
                End Select
                nf.WriteLine("""{0}"",{1}", "GEOMETRICPEN2", CInt2(GeometricPen And 15))
                nf.WriteLine("""{0}"",{1}", "GEOMETRICPEN3", CInt2(GeometricPen))
            End If
        End If
        If GradationMode Then nf.WriteLine("""{0}"",{1}", "GRADATIONMODE", GradationMode)
        If Len(ObjectName) > 0 Then nf.WriteLine("""{0}"",""{1}""", "OBJECTNAME", ObjectName)
        If DropShadowMode Then
            nf.WriteLine("""{0}"",{1}", "DROPSHADOWMODE", DropShadowMode)
            nf.WriteLine("""{0}"",{1}", "DROPSHADOWWIDTH", m_DropShadowWidth)
            nf.WriteLine("""{0}"",{1}", "DROPSHADOWCOLOR", m_DropShadowColor)
            nf.WriteLine("""{0}"",{1}", "DROPSHADOWDISTANCE", DropShadowDistance)
            nf.WriteLine("""{0}"",{1}", "DROPSHADOWANGLE", DropShadowAngle)
            nf.WriteLine("""{0}"",{1}", "DROPSHADOWFRAME", DropShadowFrame)
        End If
        If Not String.IsNullOrEmpty(PictureName) Then
            nf.WriteLine("""{0}"",""{1}""", "PICTURENAME", PictureName)
            nf.WriteLine("""{0}"",{1}", "PICDIRECTION", PicDirection)
            nf.WriteLine("""{0}"",{1}", "PICSIZEMODE", PicSizeMode)
            nf.WriteLine("""{0}"",{1}", "PICPERCENT", PicSizePercent)
            nf.WriteLine("""{0}"",{1}", "PICSIZECLIP", PicSizeClip)
            nf.WriteLine("""{0}"",{1}", "USETRPCOLOR", BoolStr(UseTrpColor))
            nf.WriteLine("""{0}"",{1}", "TRPCOLOR", TrpColor)
            nf.WriteLine("""{0}"",{1}", "ALPHAINVERSE", AlphaInverse)
        Else
            ' Without a picture, PICSIZECLIP is still kept for a group whose FundType is empty and
            ' whose AutoRange is set.
            If FigType = FigTypeConstants.FIG_GROUP Then
                If FundType = "" Then
                    If AutoRange Then
                        nf.WriteLine("""{0}"",{1}", "PICSIZECLIP", PicSizeClip)
                    End If
                End If
            End If
        End If

        ' Selection and activation state are written only for clipboard copies.
        If bClipboard = True Then
            nf.WriteLine("""{0}"",{1}", "SELECTED", BoolStr(Selected))
            nf.WriteLine("""{0}"",{1}", "ACTIVATE", BoolStr(Activate))
        End If

        nf.WriteLine("""{0}""", "END OBJECT")

    End Sub

End Class
