' Turns a command script stored in a figure's comment text into child drawing objects of that
' figure. The script is a list of items separated by <BR>; each item has a command word and
' '|'-separated arguments that the expression evaluator computes. Data coordinates are mapped onto
' the page through the figure's own axis limits, log flags and corner points, and the results
' become lines, polygons, marks, text, pies, arcs and chords. Style commands change a shared
' working style that later shapes copy, so command order decides how each shape looks. A
' name/value table mirrors the evaluator variables so captions can print them and the table can be
' written back after function figures.
Option Strict Off
Option Explicit On
Partial Module modMain

    ''' <summary>
    ''' Rebuilds every child of gg from its command text. With bAddItem True the new children and gg
    ''' itself are also placed in the current page collection, in the slot gg held before the call;
    ''' with False only gg.Children is filled and the page is not touched. The old children are
    ''' deleted first, so the result depends only on the current commands.
    ''' </summary>
    Public Sub UpdateDrawPlot(ByVal gg As MfMake, Optional ByVal bAddItem As Boolean = True)
        ' mfAux1 and mfAux2 stay Nothing in this routine and are only handed on to CompleteDonut;
        ' mfInner holds the inner arc of a ring-shaped pie.
        Dim mfAux1 As MfMake = Nothing, mfAux2 As MfMake = Nothing, mfInner As MfMake
        ' C_Name and C_Value are a parallel table of names known to the evaluator and their
        ' values, with nname entries in use. It starts with 101 slots and grows in LET. Captions
        ' look names up here, and the pie and arc commands write the whole table back to the
        ' evaluator after building their function figure.
        Dim C_Name(100) As String
        Dim C_Value(100) As Double
        Dim nname As Integer
        ' bn is an empty placeholder marking gg's position in the page collection. Every new child
        ' is inserted before it, and at the end gg is put back before it and bn removed, so the
        ' page order becomes children first, then gg.
        Dim bn As New MfMake()
        If bAddItem Then
            ' If gg is already on the page, the placeholder takes its slot and gg is taken out for
            ' now; otherwise the placeholder is appended with AddMfItem and gg will land in that
            ' spot at the end.
            If MfCollection(MfPage).Exists(gg.Key) Then
                AddMfItemAfter(bn, gg)
                RemoveMfItem(gg, False)
            Else
                AddMfItem(bn)
            End If
        End If

        ' Drops the children made by an earlier run before they are built again.
        gg.DeleteChildren(False)

        ' mfStyle is the working style. It starts as a copy of gg's line, fill, font and arrow
        ' settings, style commands change it, and each new shape copies from it when it is
        ' created. Shapes made earlier keep the style they had, so a style command affects only
        ' the shapes listed after it.
        Dim mfStyle As New MfMake
        CopyStyle(mfStyle, gg)
        CopyFontStyle(mfStyle, gg)
        CopyArrowStyle(mfStyle, gg)
        ' Alignment is carried as well, since the text and corner-based shapes copy it from
        ' mfStyle.
        mfStyle.TextAlign = gg.TextAlign

        ' mfm is the marker template. The line commands attach a copy of it to each line they
        ' create whenever its FundType is not empty. strMarker is the marker kind used when MARKER
        ' gives no valid type index, and it keeps the last chosen kind from one MARKER command to
        ' the next.
        Dim mfm As New MfMake
        Dim strMarker = FUND_ELLIPSE
        CopyStyle(mfm, gg)
        ' An empty FundType means markers are off until a MARKER command with a positive size.
        mfm.FigType = FigTypeConstants.FIG_FUNDAMENTAL : mfm.FundType = ""

        VarClear()

        ' TRUE, FALSE and REVERT go into the local table here and into the evaluator below through
        ' NumSet. REVERT is -1, which the style commands that test for a negative value read as a
        ' request to copy gg's own setting.
        C_Name(0) = "TRUE"
        C_Value(0) = 1.0#
        C_Name(1) = "FALSE"
        C_Value(1) = 0.0#
        C_Name(2) = "REVERT"
        C_Value(2) = -1.0#

        ' nname is the count of entries in use; lookups and the write-back loops scan only indices
        ' below it.
        nname = 3

        ' NumSet makes the same names usable inside the command expressions.
        NumSet("TRUE", 1)
        NumSet("FALSE", 0)
        NumSet("REVERT", -1)
        EvalCallback(EvalCallbackKeep)

        ' mfTarget is the object that line, fill, background and alpha style commands write to. It
        ' is mfStyle until a MARKER with a positive size points it at the marker template, and a
        ' MARKER of size 0 points it back.
        Dim mfTarget As MfMake = mfStyle
        Dim mf As MfMake
        mf = gg

        ' x0,y0 and x1,y1 are the page positions of the figure's data points 0 and 2; the axis
        ' minimum maps onto x0,y0 and the axis maximum onto x1,y1.
        Dim x0 As Single = mf(0), y0 As Single = mf.DataY(0), x1 As Single = mf(2), y1 As Single = mf.DataY(2)
        Dim logx00 As Boolean = mf.LogX, logy00 As Boolean = mf.LogY
        ' Axis limits are evaluated from their expression strings and passed through LogIf with
        ' the axis's log flag. Every data coordinate below goes through the same LogIf before the
        ' linear map, so limits and points are always in the same space.
        Dim xxmin As Single = LogIf(CSng(Eval(mf.LimX1Str).Real), logx00), yymin As Single = LogIf(CSng(Eval(mf.LimY1Str).Real), logy00)
        Dim xxmax As Single = LogIf(CSng(Eval(mf.LimX2Str).Real), logx00), yymax As Single = LogIf(CSng(Eval(mf.LimY2Str).Real), logy00)
        ' sx is page units per data unit on x, and a value maps as x0 + sx*(value - xxmin).
        ' Example: x0=10, x1=110 and limits 0 to 50 give sx=2, so the value 20 lands at
        ' 10+2*20=50.
        Dim sx As Single = (x1 - x0) / (xxmax - xxmin), sy As Single
        ' With GVAlign non-zero the y scale uses the frame's width instead of its height, so the
        ' whole y range spans the same page distance as the x range while keeping the direction of
        ' y1-y0. GVAlign -1 then centres that span between y0 and y1, and 1 makes it end at y1;
        ' other non-zero values keep y0. Example: x0=0, x1=100, y0=0, y1=200 and y limits 0 to 50
        ' give sy=2; with -1, y0 becomes 100-50=50, so y runs from 50 to 150.
        If mf.GVAlign Then
            sy = Math.Abs(x1 - x0) / (yymax - yymin) * Math.Sign(y1 - y0)
            If mf.GVAlign = -1 Then
                y0 = 0.5 * (y0 + y1) - 0.5 * Math.Abs(x1 - x0) * Math.Sign(y1 - y0)
            ElseIf mf.GVAlign = 1 Then
                y0 = y1 - Math.Abs(x1 - x0) * Math.Sign(y1 - y0)
            End If
        Else
            sy = (y1 - y0) / (yymax - yymin)
        End If
        ' drawPX and drawPY are the inverse scales, data units per page unit, and are always
        ' positive. Example: sx=2 gives drawPX=0.5. The pie and arc commands use them to turn a
        ' size given in page units into a data offset.
        drawPX = Math.Abs(1.0! / sx) : drawPY = Math.Abs(1.0! / sy)
        C_Name(3) = "PX" : C_Value(3) = drawPX
        C_Name(4) = "PY" : C_Value(4) = drawPY

        nname = 5

        ' PX and PY are defined only once the scale is known, so an argument such as 3*PX means a
        ' distance of 3 page units expressed in x data units.
        NumSet("PX", drawPX)
        NumSet("PY", drawPY)

        Dim st As String, i As Integer, items() As String, ItemsX() As String, res() As Single, j As Integer, k As Integer
        Dim mfc As MfMake

        ' Each <BR>-separated item is a command word, a space, then arguments separated by '|'. An
        ' item without a space is skipped, so every command has at least one argument, even if it
        ' is empty.
        items = Split(mf.CommentStr, "<BR>")
        ' An evaluation error leaves this loop through the Exit For below, so no item after a
        ' failing one is processed.
        For i = 0 To UBound(items) + 1 - 1
            j = InStr(items(i), " ")
            If j > 0 Then
                st = UCase(Trim(Left(items(i), j - 1)))
                ' A leading $ is shorthand for the LTRB_ prefix, so $BOX is read as LTRB_BOX; the
                ' LTRB_ forms take two corner points instead of a centre and size.
                If Left(st, 1) = "$" Then st = "LTRB_" + Mid(st, 2)
                ItemsX = Split(Mid(items(i), j + 1), "|")
                Dim nItemsX As Integer = UBound(ItemsX) + 1
                ' FONTNAME arguments are plain text, not expressions, so nothing is evaluated;
                ' setting j to nItemsX lets the error check below pass.
                If st = "FONTNAME" Then
                    j = nItemsX
                Else
                    ' res holds the evaluated arguments by position, starting at zero after the
                    ' ReDim. Errors are not shown during this pass; instead the loop leaves with j
                    ' below nItemsX at the first failing argument, and the check after this block
                    ' reports it once.
                    ReDim res(nItemsX - 1)
                    SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
                    ' For TEXT every fifth argument (index 4, 9, ...) is caption text and is not
                    ' evaluated; (j+1) Mod 5 is zero exactly at those positions, and their res
                    ' slots stay 0.
                    If st = "TEXT" OrElse st = "LTRB_TEXT" Then
                        For j = 0 To nItemsX - 1
                            If ((j + 1) Mod 5) Then
                                res(j) = CSng(Eval(ItemsX(j)).Real)
                                If EvalError() Then Exit For
                            End If
                        Next
                    ElseIf st = "LTRB_ROUNDBOX" Then
                        For j = 0 To nItemsX - 1
                            If j <= 5 Then
                                res(j) = CSng(Eval(ItemsX(j)).Real)
                                If EvalError() Then Exit For
                            End If
                        Next
                    Else
                        ' All other commands evaluate every argument, except that a five-argument
                        ' LTRB_ command keeps argument 4 as caption text.
                        For j = 0 To nItemsX - 1
                            If j = 4 Then
                                If Not (st Like "LTRB_*" AndAlso nItemsX = 5) Then
                                    res(j) = CSng(Eval(ItemsX(j)).Real)
                                End If
                            Else
                                res(j) = CSng(Eval(ItemsX(j)).Real)
                            End If
                            If EvalError() Then Exit For
                        Next
                    End If
                    ' LET evaluates its values again below, after this point, so that second
                    ' evaluation runs under the default error display.
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                End If
                ' On a failed argument, shows the evaluator's error text together with the
                ' offending item and stops the whole command list; shapes made by earlier items
                ' stay.
                If j < nItemsX Then GMsgBox(EvalErrorText() + vbCrLf + items(i), MsgBoxStyle.OkOnly, "", Nothing, 0) : Exit For
                Dim x As Single, y As Single, x1e As Single, y1e As Single, nValue As Double, m As Integer
                Dim el As String
                ' Dispatch on the command word. Unknown words do nothing, as do known commands
                ' whose argument count matches none of their forms.
                Select Case st
                    ' LET takes name|expression pairs and sets each name both in the evaluator and
                    ' in the local table, updating an existing entry or appending a new one. A
                    ' trailing name with no expression is ignored.
                    Case "LET"
                        For j = 0 To nItemsX - 2 Step 2
                            ' Names are trimmed and upper-cased, so a and A are the same variable;
                            ' every C_Name entry is upper case, so the comparison below finds
                            ' them.
                            ItemsX(j) = Trim(ItemsX(j).ToUpper)
                            ' Each value is evaluated after the earlier pairs of the same LET have
                            ' been set with NumSet.
                            nValue = Eval(ItemsX(j + 1)).Real
                            NumSet(ItemsX(j), nValue)
                            For k = 0 To nname - 1
                                If ItemsX(j) = C_Name(k) Then
                                    C_Value(k) = nValue
                                    Exit For
                                End If
                            Next
                            ' k equals nname only when no entry matched. The arrays grow by
                            ' C_UMAXSER whenever the count is a multiple of C_NMAXSER, before the
                            ' new entry is written.
                            If k = nname Then
                                If (k Mod C_NMAXSER) = 0 Then
                                    ReDim Preserve C_Name(k + C_UMAXSER), C_Value(k + C_UMAXSER)
                                End If
                                C_Name(k) = ItemsX(j)
                                C_Value(k) = nValue
                                nname += 1
                            End If
                        Next
                    ' POLYLINE joins all x|y pairs into one line and needs at least two points and
                    ' an even count. If markers are on, a copy of the marker template becomes the
                    ' line's child and enters the page just before the line.
                    Case "POLYLINE"
                        If nItemsX >= 4 AndAlso (nItemsX Mod 2) = 0 Then
                            mfc = New MfMake : CopyStyle(mfc, mfStyle) : CopyArrowStyle(mfc, mfStyle)
                            With mfc
                                .FigType = FigTypeConstants.FIG_LINE
                                For j = 0 To nItemsX - 2 Step 2
                                    .AddData(x0 + sx * (LogIf(res(j), logx00) - xxmin), y0 + sy * (LogIf(res(j + 1), logy00) - yymin))
                                Next
                                .CalcPoints(False)
                                If mfm.FundType <> "" Then
                                    Dim mfInArrow00 As New MfMake()
                                    mfm.CopyObject(mfInArrow00, False, False)
                                    ' The marker copy is parented to the line, not to gg.
                                    .Children.Add(mfInArrow00, Nothing, Nothing, Nothing) : mfInArrow00.MfParent = mfc
                                    If bAddItem Then AddMfItemBefore(mfInArrow00, bn)
                                End If
                                ' Each finished child goes into the page before the placeholder
                                ' when bAddItem is set and always into gg.Children, with MfParent
                                ' pointing back to gg.
                                If bAddItem Then AddMfItemBefore(mfc, bn)
                                gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                            End With
                        End If
                    ' LINE makes one separate segment for each x1|y1|x2|y2 group, each with its
                    ' own marker copy when markers are on; a count that is not a multiple of four
                    ' draws nothing.
                    Case "LINE"
                        If nItemsX >= 4 AndAlso (nItemsX Mod 4) = 0 Then
                            For j = 0 To nItemsX - 4 Step 4
                                mfc = New MfMake : CopyStyle(mfc, mfStyle) : CopyArrowStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(x0 + sx * (LogIf(res(j), logx00) - xxmin), y0 + sy * (LogIf(res(j + 1), logy00) - yymin))
                                    .AddData(x0 + sx * (LogIf(res(j + 2), logx00) - xxmin), y0 + sy * (LogIf(res(j + 3), logy00) - yymin))
                                    .CalcPoints(False)
                                    If mfm.FundType <> "" Then
                                        Dim mfb As New MfMake()
                                        mfm.CopyObject(mfb, False, False)
                                        .Children.Add(mfb, Nothing, Nothing, Nothing) : mfb.MfParent = mfc
                                        If bAddItem Then AddMfItemBefore(mfb, bn)
                                    End If
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                            Next
                        End If
                    ' HLINE groups are xstart|xend|y, and both ends share the y value. Example:
                    ' 0|10|5 draws from (0,5) to (10,5) in data units.
                    Case "HLINE"
                        If nItemsX >= 3 AndAlso (nItemsX Mod 3) = 0 Then
                            For j = 0 To nItemsX - 3 Step 3
                                mfc = New MfMake : CopyStyle(mfc, mfStyle) : CopyArrowStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(x0 + sx * (LogIf(res(j), logx00) - xxmin), y0 + sy * (LogIf(res(j + 2), logy00) - yymin))
                                    .AddData(x0 + sx * (LogIf(res(j + 1), logx00) - xxmin), y0 + sy * (LogIf(res(j + 2), logy00) - yymin))
                                    .CalcPoints(False)
                                    If mfm.FundType <> "" Then
                                        Dim mfb As New MfMake()
                                        mfm.CopyObject(mfb, False, False)
                                        .Children.Add(mfb, Nothing, Nothing, Nothing) : mfb.MfParent = mfc
                                        If bAddItem Then AddMfItemBefore(mfb, bn)
                                    End If
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                            Next
                        End If
                    ' VLINE groups are x|ystart|yend, and both ends share the x value.
                    Case "VLINE"
                        If nItemsX >= 3 AndAlso (nItemsX Mod 3) = 0 Then
                            For j = 0 To nItemsX - 3 Step 3
                                mfc = New MfMake : CopyStyle(mfc, mfStyle) : CopyArrowStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(x0 + sx * (LogIf(res(j), logx00) - xxmin), y0 + sy * (LogIf(res(j + 1), logy00) - yymin))
                                    .AddData(x0 + sx * (LogIf(res(j), logx00) - xxmin), y0 + sy * (LogIf(res(j + 2), logy00) - yymin))
                                    .CalcPoints(False)
                                    If mfm.FundType <> "" Then
                                        Dim mfb As New MfMake()
                                        mfm.CopyObject(mfb, False, False)
                                        .Children.Add(mfb, Nothing, Nothing, Nothing) : mfb.MfParent = mfc
                                        If bAddItem Then AddMfItemBefore(mfb, bn)
                                    End If
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                            Next
                        End If
                    ' POLYGON needs at least three x|y points and an even count. It copies only
                    ' the base style, with no arrows, and never gets markers.
                    Case "POLYGON"
                        If nItemsX >= 6 AndAlso (nItemsX Mod 2) = 0 Then
                            mfc = New MfMake()
                            CopyStyle(mfc, mfStyle)
                            With mfc
                                .FigType = FigTypeConstants.FIG_LINE
                                For j = 0 To nItemsX - 2 Step 2
                                    .AddData(x0 + sx * (LogIf(res(j), logx00) - xxmin), y0 + sy * (LogIf(res(j + 1), logy00) - yymin))
                                Next
                                ' Closes the outline by appending the first point when the last
                                ' point differs from it; a list that already ends where it starts
                                ' is left as is.
                                If (.StartX <> .TermX) Or (.StartY <> .TermY) Then .AddData(.StartX, .StartY)
                                .Closed = True
                                .CalcPoints(False)
                                If bAddItem Then AddMfItemBefore(mfc, bn)
                                gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                            End With
                        End If
                    ' These are set by property name through CallByName on mfTarget, so the
                    ' command word must match a property name; LINEPITCHMODE is renamed to
                    ' PITCHMODE for that. Only a single value is accepted, and a negative one
                    ' copies gg's own setting instead.
                    Case "LINESTYLE", "LINEWIDTH", "LINEPITCH", "LINEPITCHMODE", "FILLSTYLE", "FILLWIDTH", "GRADATIONMODE", "GEOMETRICPEN"
                        If st = "LINEPITCHMODE" Then st = "PITCHMODE"
                        If nItemsX = 1 Then
                            ' Example: LINEWIDTH REVERT passes -1, so gg's value is read by name
                            ' and written to mfTarget.
                            If res(0) < 0 Then res(0) = CSng(CallByName(gg, st, CallType.Get))
                            CallByName(mfTarget, st, CallType.Let, res(0))
                        End If
                    ' Same rule as above, except that zero also reverts to gg's value; BACKMODE
                    ' maps to the BKMODE property.
                    Case "BACKMODE", "POLYFILLMODE"
                        If st = "BACKMODE" Then st = "BKMODE"
                        If nItemsX = 1 Then
                            If res(0) <= 0 Then res(0) = CSng(CallByName(gg, st, CallType.Get))
                            CallByName(mfTarget, st, CallType.Let, res(0))
                        End If
                    ' A colour is either three components R|G|B, each passed through RGBElement
                    ' and packed with RGB, or one negative value that reverts to gg's colour; a
                    ' single non-negative value changes nothing. BACKCOLOR maps to BKCOLOR.
                    Case "LINECOLOR", "FILLCOLOR", "BACKCOLOR"
                        If st = "BACKCOLOR" Then st = "BKCOLOR"
                        If nItemsX = 1 Then
                            If res(0) < 0 Then CallByName(mfTarget, st, CallType.Let, CallByName(gg, st, CallType.Get))
                        ElseIf nItemsX = 3 Then
                            CallByName(mfTarget, st, CallType.Let, RGB(RGBElement(res(0)), RGBElement(res(1)), RGBElement(res(2))))
                        End If
                    ' One value n sets both ends by scaling ARROW_START_END_MUL, and a negative
                    ' one restores gg's arrow settings; two values start|end combine as start +
                    ' ARROW_END_MUL*end and must both be non-negative. When a style is set, an
                    ' arrow length, angle or line width still unset gets 15, 25 or 1. Arrow
                    ' settings always go to mfStyle, even while mfTarget is the marker template.
                    Case "ARROWSTYLE"
                        If nItemsX = 1 Then
                            If res(0) < 0 Then
                                CopyArrowStyle(mfStyle, gg)
                            Else
                                mfStyle.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_START_END_MUL * res(0)
                                If mfStyle.ArrowLength <= 0 Then mfStyle.ArrowLength = 15
                                If mfStyle.ArrowAngle = 0 Then mfStyle.ArrowAngle = 25
                                If mfStyle.ArrowLineWidth <= 0 Then mfStyle.ArrowLineWidth = 1
                            End If
                        ElseIf nItemsX = 2 Then
                            If res(0) >= 0 AndAlso res(1) >= 0 Then
                                mfStyle.ArrowStyle = res(0) + MfMake.ArrowStyleConstants.ARROW_END_MUL * res(1)
                                If mfStyle.ArrowLength <= 0 Then mfStyle.ArrowLength = 15
                                If mfStyle.ArrowAngle = 0 Then mfStyle.ArrowAngle = 25
                                If mfStyle.ArrowLineWidth <= 0 Then mfStyle.ArrowLineWidth = 1
                            End If
                        End If
                    ' Sets the arrow property of the same name on mfStyle with no revert rule, so
                    ' a negative value is stored unchanged; ARROWSIZE maps to ARROWLENGTH.
                    Case "ARROWANGLE", "ARROWSIZE", "ARROWLINEWIDTH", "ARROWROTATION"
                        If st = "ARROWSIZE" Then st = "ARROWLENGTH"
                        If nItemsX = 1 Then CallByName(mfStyle, st, CallType.Let, res(0))
                    ' FILLPITCH reverts on zero, not on a negative value, so REVERT stores -1.
                    Case "FILLPITCH"
                        If nItemsX = 1 Then
                            If res(0) = 0 Then res(0) = gg.FillPitch
                            mfTarget.FillPitch = res(0)
                        End If
                    ' Same colour rule as above, but always applied to mfStyle.
                    Case "TEXTCOLOR"
                        If nItemsX = 1 Then
                            If res(0) < 0 Then
                                mfStyle.TextColor = gg.TextColor
                            End If
                        ElseIf nItemsX = 3 Then
                            mfStyle.TextColor = RGB(RGBElement(res(0)), RGBElement(res(1)), RGBElement(res(2)))
                        End If
                    ' One value: negative reverts to gg's alignment, 0 to 2 set the horizontal
                    ' part and 3 sets TA_BOTH, both keeping gg's vertical bits rather than
                    ' mfStyle's; other values are ignored.
                    Case "TEXTALIGN"
                        If nItemsX = 1 Then
                            If res(0) < 0 Then
                                mfStyle.TextAlign = gg.TextAlign
                            ElseIf res(0) = 3 Then
                                ' And binds tighter than Or, so this reads as (gg.TextAlign And
                                ' TA_VERT_MASK) Or TA_BOTH.
                                mfStyle.TextAlign = gg.TextAlign And TextAlignConstants.TA_VERT_MASK Or TextAlignConstants.TA_BOTH
                            ElseIf res(0) <= 2 Then
                                mfStyle.TextAlign = (gg.TextAlign And TextAlignConstants.TA_VERT_MASK) Or CLng(res(0))
                            End If
                        ElseIf nItemsX = 2 Then
                            ' Two values are horizontal|vertical, with vertical in 0..2 stored as
                            ' 4 * vertical. Example: 1|2 gives 1 Or 8 = 9. A horizontal value of 3
                            ' uses TA_BOTH (17) in its place.
                            If ((0 <= res(1)) And (res(1) <= 2)) Then
                                If res(0) = 3 Then
                                    mfStyle.TextAlign = TextAlignConstants.TA_BOTH Or CLng(4 * res(1))
                                ElseIf ((0 <= res(0)) And (res(0) <= 2)) Then
                                    mfStyle.TextAlign = CLng(res(0)) Or CLng(4 * res(1))
                                End If
                            End If
                        End If
                    ' Zero or negative sizes revert to gg's font size.
                    Case "FONTSIZE"
                        If nItemsX = 1 Then
                            If res(0) <= 0 Then res(0) = gg.FontSize
                            mfStyle.FontSize = res(0)
                        End If
                    ' Maps to the FONTBOLD, FONTITALIC, FONTUNDERLINE and FONTSTRIKETHRU
                    ' properties of mfStyle; a negative value reverts to gg's setting.
                    Case "BOLD", "ITALIC", "UNDERLINE", "STRIKETHRU"
                        st = "FONT" + st
                        If nItemsX = 1 Then
                            If res(0) < 0 Then res(0) = CSng(CallByName(gg, st, CallType.Get))
                            CallByName(mfStyle, st, CallType.Let, res(0))
                        End If
                    ' The name is the raw text after the command word, not trimmed, and the word
                    ' REVERT in any case restores gg's font. A name containing '|' is split into
                    ' several arguments and then ignored, since only one is accepted.
                    Case "FONTNAME"
                        If nItemsX = 1 Then
                            If UCase(ItemsX(0)) = "REVERT" Then
                                mfStyle.FontName = gg.FontName
                            Else
                                mfStyle.FontName = ItemsX(0)
                            End If
                        End If
                    ' One value sets fill opacity: negative restores gg's alpha and fill style, 0
                    ' makes the fill transparent, 255 or more makes it solid, and anything between
                    ' blends with that alpha. With three values and a first of 0, the third is
                    ' used the same way; otherwise the three pass through CInt2 and are packed as
                    ' first*65536 + second*256 + third into FillAlpha with blend mode.
                    Case "FILLALPHA"
                        With mfTarget
                            If nItemsX = 1 Then
                                Select Case res(0)
                                    Case Is < 0
                                        .FillAlpha = gg.FillAlpha : .FillStyle = gg.FillStyle
                                    Case 0 : .FillStyle = FillStyleConstants.FSTransparent
                                    Case Is >= 255 : .FillStyle = FillStyleConstants.FSSolid
                                    Case Else : .FillStyle = FillStyleConstants.FSAlphaBlend : .FillAlpha = CInt(res(0))
                                End Select
                            ElseIf nItemsX = 3 Then
                                If res(0) = 0 Then
                                    If res(2) = 0 Then
                                        .FillStyle = FillStyleConstants.FSTransparent
                                    ElseIf res(2) >= 255 Then
                                        .FillStyle = FillStyleConstants.FSSolid
                                    Else
                                        .FillStyle = FillStyleConstants.FSAlphaBlend : .FillAlpha = CInt(res(2))
                                    End If
                                Else
                                    .FillStyle = FillStyleConstants.FSAlphaBlend : .FillAlpha = CInt2(res(0)) * 65536 + CInt2(res(1)) * 256 + CInt2(res(2))
                                End If
                            End If
                        End With
                    ' The value is stored as the font escapement with no range check or revert.
                    Case "TEXTROTATION"
                        If nItemsX = 1 Then mfStyle.FontEscapement = res(0)
                    ' Line opacity is stored inverted: 200 becomes LineAlphaInverse 55 and 255
                    ' becomes 0. A negative value restores gg's setting, and values above 255 are
                    ' ignored.
                    Case "LINEALPHA"
                        With mfTarget
                            If nItemsX = 1 Then
                                If res(0) < 0 Then
                                    .LineAlphaInverse = gg.LineAlphaInverse
                                ElseIf res(0) <= 255 Then
                                    .LineAlphaInverse = CInt(255 - res(0))
                                End If
                            End If
                        End With
                    ' Centre-based marks: x|y|size gives a square of that size around the mapped
                    ' point with a fixed aspect ratio, and x|y|width|height gives a rectangle. The
                    ' half sizes are added after mapping, so sizes are in page units. Example: a
                    ' point mapped to (50,80) with size 10 gives the diagonal (45,75)-(55,85).
                    Case "BOX", "CIRCLE", "RHOMBUS", "PLUS", "CROSS", "TRIANGLEUP", "TRIANGLEDOWN", "TRIANGLELEFT", _
                     "TRIANGLERIGHT", "CIRCLEPLUS", "CIRCLECROSS", "BOXPLUS", "BOXCROSS"
                        mfc = New MfMake() : CopyStyle(mfc, mfStyle)
                        With mfc
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL : .AllowSWBorder = True
                            Select Case st
                                Case "BOX" : .FundType = FUND_RECT
                                Case "CIRCLE" : .FundType = FUND_ELLIPSE
                                Case "RHOMBUS" : .FundType = FUND_RHOMBUS
                                Case "PLUS" : .FundType = FUND_CROSS
                                Case "CROSS" : .FundType = FUND_PRODUCT
                                Case "TRIANGLEUP" : .FundType = FUND_TRIANGLEUP
                                Case "TRIANGLEDOWN" : .FundType = FUND_TRIANGLEDOWN
                                Case "TRIANGLELEFT" : .FundType = FUND_TRIANGLELEFT
                                Case "TRIANGLERIGHT" : .FundType = FUND_TRIANGLERIGHT
                                Case "CIRCLEPLUS" : .FundType = FUND_ELLIPSE_CROSS
                                Case "CIRCLECROSS" : .FundType = FUND_ELLIPSE_PRODUCT
                                Case "BOXPLUS" : .FundType = FUND_RECT_CROSS
                                Case "BOXCROSS" : .FundType = FUND_RECT_PRODUCT
                            End Select
                            If nItemsX = 3 Then
                                x = x0 + sx * (LogIf(res(0), logx00) - xxmin)
                                y = y0 + sy * (LogIf(res(1), logy00) - yymin)
                                .SetDiagonal(x - 0.5 * res(2), y - 0.5 * res(2), x + 0.5 * res(2), y + 0.5 * res(2), False)
                                .Isotropic = True
                            ElseIf nItemsX = 4 Then
                                x = x0 + sx * (LogIf(res(0), logx00) - xxmin)
                                y = y0 + sy * (LogIf(res(1), logy00) - yymin)
                                .SetDiagonal(x - 0.5 * res(2), y - 0.5 * res(3), x + 0.5 * res(2), y + 0.5 * res(3), False)
                            End If
                            ' Only shapes that received data are calculated and added; with a
                            ' count other than 3 or 4 no SetDiagonal call is made above.
                            If .DataCount Then
                                .CalcPoints(False)
                                If bAddItem Then AddMfItemBefore(mfc, bn)
                                gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                            End If
                        End With
                    ' ROUNDBOX is x|y|size|value or x|y|width|height|value, placed like BOX; the
                    ' last value goes to MinStr with MaxStr fixed at 3.
                    Case "ROUNDBOX"
                        mfc = New MfMake() : CopyStyle(mfc, mfStyle)
                        With mfc
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL : .AllowSWBorder = True
                            .FundType = FUND_ROUNDRECT
                            If nItemsX = 4 Then
                                x = x0 + sx * (LogIf(res(0), logx00) - xxmin)
                                y = y0 + sy * (LogIf(res(1), logy00) - yymin)
                                .SetDiagonal(x - 0.5 * res(2), y - 0.5 * res(2), x + 0.5 * res(2), y + 0.5 * res(2), False)
                                .MinStr = res(3) : .MaxStr = 3
                                .Isotropic = True
                            ElseIf nItemsX = 5 Then
                                x = x0 + sx * (LogIf(res(0), logx00) - xxmin)
                                y = y0 + sy * (LogIf(res(1), logy00) - yymin)
                                .SetDiagonal(x - 0.5 * res(2), y - 0.5 * res(3), x + 0.5 * res(2), y + 0.5 * res(3), False)
                                .MinStr = res(4) : .MaxStr = 3
                            End If
                            If .DataCount Then
                                .CalcPoints(False)
                                If bAddItem Then AddMfItemBefore(mfc, bn)
                                gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                            End If
                        End With
                    ' Corner-based marks: each x1|y1|x2|y2 group of data coordinates makes one
                    ' shape, copying font style as well so it can carry a caption. Exactly five
                    ' arguments means one shape plus caption text in the fifth. Example: $BOX
                    ' 0|10|5|0 uses (0,10) and (5,0) as opposite corners.
                    Case "LTRB_BOX", "LTRB_CIRCLE", "LTRB_RHOMBUS", "LTRB_PLUS", "LTRB_CROSS", "LTRB_TRIANGLEUP", _
                     "LTRB_TRIANGLEDOWN", "LTRB_TRIANGLELEFT", "LTRB_TRIANGLERIGHT", "LTRB_CIRCLEPLUS", "LTRB_CIRCLECROSS", _
                     "LTRB_BOXPLUS", "LTRB_BOXCROSS"
                        ' Strips the LTRB_ prefix so the same word table as the centre-based marks
                        ' picks the shape.
                        st = Mid(st, 6)
                        If ((nItemsX >= 4) And (nItemsX Mod 4 = 0)) Or nItemsX = 5 Then
                            For j = 0 To nItemsX - 4 Step 4
                                mfc = New MfMake() : CopyStyle(mfc, mfStyle) : CopyFontStyle(mfc, mfStyle)
                                With mfc : .TextAlign = mfStyle.TextAlign
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL : .AllowSWBorder = True
                                    Select Case st
                                        Case "BOX" : .FundType = FUND_RECT
                                        Case "CIRCLE" : .FundType = FUND_ELLIPSE
                                        Case "RHOMBUS" : .FundType = FUND_RHOMBUS
                                        Case "PLUS" : .FundType = FUND_CROSS
                                        Case "CROSS" : .FundType = FUND_PRODUCT
                                        Case "TRIANGLEUP" : .FundType = FUND_TRIANGLEUP
                                        Case "TRIANGLEDOWN" : .FundType = FUND_TRIANGLEDOWN
                                        Case "TRIANGLELEFT" : .FundType = FUND_TRIANGLELEFT
                                        Case "TRIANGLERIGHT" : .FundType = FUND_TRIANGLERIGHT
                                        Case "CIRCLEPLUS" : .FundType = FUND_ELLIPSE_CROSS
                                        Case "CIRCLECROSS" : .FundType = FUND_ELLIPSE_PRODUCT
                                        Case "BOXPLUS" : .FundType = FUND_RECT_CROSS
                                        Case "BOXCROSS" : .FundType = FUND_RECT_PRODUCT
                                        Case "TEXT" : .FundType = FUND_STRINGALONE
                                    End Select
                                    x = x0 + sx * (LogIf(res(j), logx00) - xxmin)
                                    y = y0 + sy * (LogIf(res(j + 1), logy00) - yymin)
                                    x1e = x0 + sx * (LogIf(res(j + 2), logx00) - xxmin)
                                    y1e = y0 + sy * (LogIf(res(j + 3), logy00) - yymin)
                                    .SetDiagonal(x, y, x1e, y1e, False)
                                    .CalcPoints(False)
                                    If (nItemsX = 5) Then
                                        ' Caption rule: after DbqDecode, text wrapped in double
                                        ' quotes is shown without them; a bare word matching a
                                        ' table name in any case shows that name's current value,
                                        ' for example PX; anything else is shown as written.
                                        el = DbqDecode(ItemsX(4))
                                        If el Like """*""" Then
                                            .Caption = Mid(el, 2, Len(el) - 2)
                                        Else
                                            For k = 0 To nname - 1
                                                If el.ToUpper = C_Name(k) Then .Caption = C_Value(k) : el = "" : Exit For
                                            Next
                                            If Len(el) Then .Caption = el
                                        End If
                                    End If
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                            Next
                        End If
                    ' Both TEXT and $TEXT take x1|y1|x2|y2|caption groups with the corners in data
                    ' coordinates, and the caption follows the same rule as the corner-based
                    ' marks.
                    Case "TEXT", "LTRB_TEXT"
                        If nItemsX Mod 5 = 0 Then
                            For j = 0 To nItemsX - 5 Step 5
                                mfc = New MfMake() : CopyStyle(mfc, mfStyle) : CopyFontStyle(mfc, mfStyle)
                                With mfc : .TextAlign = mfStyle.TextAlign
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL : .AllowSWBorder = True
                                    .FundType = FUND_STRINGALONE
                                    x = x0 + sx * (LogIf(res(j), logx00) - xxmin)
                                    y = y0 + sy * (LogIf(res(j + 1), logy00) - yymin)
                                    x1e = x0 + sx * (LogIf(res(j + 2), logx00) - xxmin)
                                    y1e = y0 + sy * (LogIf(res(j + 3), logy00) - yymin)
                                    .SetDiagonal(x, y, x1e, y1e, False)
                                    .CalcPoints(False)
                                    el = DbqDecode(ItemsX(j + 4))
                                    If el Like """*""" Then
                                        .Caption = Mid(el, 2, Len(el) - 2)
                                    Else
                                        For k = 0 To nname - 1
                                            If el.ToUpper = C_Name(k) Then .Caption = C_Value(k) : el = "" : Exit For
                                        Next
                                        If Len(el) Then .Caption = el
                                    End If
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                            Next
                        End If
                    ' LTRB_ROUNDBOX takes x1|y1|x2|y2|value, optionally a sixth value for MaxStr
                    ' and a seventh as caption text.
                    Case "LTRB_ROUNDBOX"
                        If (nItemsX = 5 OrElse nItemsX = 6 OrElse nItemsX = 7) _
                         Then
                            mfc = New MfMake() : CopyStyle(mfc, mfStyle) : CopyFontStyle(mfc, mfStyle)
                            With mfc : .TextAlign = mfStyle.TextAlign
                                .FigType = FigTypeConstants.FIG_FUNDAMENTAL : .AllowSWBorder = True
                                .FundType = FUND_ROUNDRECT
                                x = x0 + sx * (LogIf(res(0), logx00) - xxmin)
                                y = y0 + sy * (LogIf(res(1), logy00) - yymin)
                                x1e = x0 + sx * (LogIf(res(2), logx00) - xxmin)
                                y1e = y0 + sy * (LogIf(res(3), logy00) - yymin)
                                .SetDiagonal(x, y, x1e, y1e, False)
                                .MinStr = res(4)
                                ' With five values, a fifth value below 1 is multiplied by 100
                                ' (0.25 gives 25) and MaxStr is 0. With six or seven, that scaling
                                ' happens only when the sixth value is below 3, and the sixth
                                ' value becomes MaxStr.
                                If nItemsX = 5 Then
                                    If (res(4) < 1) Then .MinStr = 100 * res(4) Else .MinStr = res(4)
                                    .MaxStr = 0
                                Else
                                    If (res(5) < 3) And (res(4) < 1) Then .MinStr = 100 * res(4) Else .MinStr = res(4)
                                    .MaxStr = res(5)
                                End If
                                If (nItemsX = 7) Then
                                    el = DbqDecode(ItemsX(6))
                                    If el Like """*""" Then
                                        .Caption = Mid(el, 2, Len(el) - 2)
                                    Else
                                        For k = 0 To nname - 1
                                            If el.ToUpper = C_Name(k) Then .Caption = C_Value(k) : el = "" : Exit For
                                        Next
                                        If Len(el) Then .Caption = el
                                    End If
                                End If
                                .CalcPoints(False)
                                If bAddItem Then AddMfItemBefore(mfc, bn)
                                gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                            End With
                        End If
                    ' PIE with five values x|y|diameter|start|end draws a filled sector; the
                    ' diameter must be positive and the angles must differ. t runs from -1 to n+1
                    ' and the factor r is 0 at both ends and 1 between, so the outline starts and
                    ' ends at the centre and sweeps from d1 to d2 in between; n+3 points cover
                    ' that range.
                    Case "PIE"
                        If nItemsX = 5 Then
                            If ((res(2) > 0) AndAlso (res(3) <> res(4))) Then
                                mfc = New MfMake : CopyStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_FUNC2
                                    ' Fixed limits of -1 to 1 with AutoRange off make the unit
                                    ' circle fill whatever box SetDiagonal gives, so the box alone
                                    ' sets position and size.
                                    .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                    .AutoRange = False : .MinStr = "-1" : .MaxStr = "n+1"
                                    .XFuncStr = "r = (0<=t)*(t<=n): d = d1+(d2-d1)*t/n: x = r*cos(d)"
                                    .YFuncStr = "y = r*sin(d)"
                                    ' The step count grows with the sweep: m = 50 +
                                    ' Int(200*|d2-d1|/C_PI), so a sweep of C_PI gives 250 steps
                                    ' and a full turn gives 450.
                                    m = 50 + Int(200 * Math.Abs(res(3) - res(4)) / C_PI)
                                    .LoopStr = "{d1=" + CStr(res(3)) + ": d2=" + CStr(res(4)) + ": n=" + CStr(m) + "}"
                                    .PointStr = "n+3"
                                    .Closed = True : .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    .MinMax(False) : .FuncRange()
                                    ' The box is the centre offset by half the diameter.
                                    ' Multiplying by drawPX and drawPY turns page units into data
                                    ' units and sx, sy turn them back, so the diameter is in page
                                    ' units. Example: sx=2 (PX=0.5) and diameter 20 give a data
                                    ' offset of 5 and a page offset of 10 on each side.
                                    x = x0 + sx * (LogIf(res(0), logx00) - 0.5 * res(2) * drawPX - xxmin)
                                    y = y0 + sy * (LogIf(res(1), logy00) + 0.5 * res(2) * drawPY - yymin)
                                    x1e = x0 + sx * (LogIf(res(0), logx00) + 0.5 * res(2) * drawPX - xxmin)
                                    y1e = y0 + sy * (LogIf(res(1), logy00) - 0.5 * res(2) * drawPY - yymin)
                                    .SetDiagonal(x, y, x1e, y1e, True)
                                    .CalcPoints(False)
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                                ' Writes every recorded name back to the evaluator with NumSet
                                ' once the function figure has been evaluated, so later commands
                                ' see the table's values again.
                                For k = 0 To nname - 1
                                    NumSet(C_Name(k), C_Value(k))
                                Next
                            End If
                        ElseIf nItemsX = 6 Then
                            If (res(2) > 0) AndAlso (res(3) > 0) AndAlso (res(4) <> res(5)) Then
                                If res(3) >= 1 Then
                                    mfc = New MfMake : CopyStyle(mfc, mfStyle)
                                    With mfc
                                        .FigType = FigTypeConstants.FIG_FUNC2
                                        .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                        .AutoRange = False : .MinStr = "-1" : .MaxStr = "n+1"
                                        .XFuncStr = "r = (0<=t)*(t<=n): d = d1+(d2-d1)*t/n: x = r*cos(d)"
                                        .YFuncStr = "y = r*sin(d)"
                                        m = 50 + Int(200 * Math.Abs(res(4) - res(5)) / C_PI)
                                        .LoopStr = "{d1=" + CStr(res(4)) + ": d2=" + CStr(res(5)) + ": n=" + CStr(m) + "}"
                                        .PointStr = "n+3"
                                        .Closed = True : .PointMode = InterpolateConstants.INTP_BYPOINTS
                                        .MinMax(False) : .FuncRange()
                                        x = x0 + sx * (LogIf(res(0), logx00) - 0.5 * res(2) * drawPX - xxmin)
                                        y = y0 + sy * (LogIf(res(1), logy00) + 0.5 * res(3) * drawPY - yymin)
                                        x1e = x0 + sx * (LogIf(res(0), logx00) + 0.5 * res(2) * drawPX - xxmin)
                                        y1e = y0 + sy * (LogIf(res(1), logy00) - 0.5 * res(3) * drawPY - yymin)
                                        .SetDiagonal(x, y, x1e, y1e, True)
                                        .CalcPoints(False)
                                        If bAddItem Then AddMfItemBefore(mfc, bn)
                                        gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                    End With
                                Else
                                    mfc = New MfMake : CopyStyle(mfc, mfStyle)
                                    With mfc
                                        .FigType = FigTypeConstants.FIG_FUNC2
                                        .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                        ' The outer ring arc runs t from 0 to n with radius 1 and
                                        ' is not marked closed.
                                        .AutoRange = False : .MinStr = "0" : .MaxStr = "n"
                                        .XFuncStr = "d = d1+(d2-d1)*t/n: x = cos(d)"
                                        .YFuncStr = "y = sin(d)"
                                        m = 50 + Int(200 * Math.Abs(res(4) - res(5)) / C_PI)
                                        .LoopStr = "{d1=" + CStr(res(4)) + ": d2=" + CStr(res(5)) + ": n=" + CStr(m) + "}"
                                        .PointStr = "n+1"
                                        .PointMode = InterpolateConstants.INTP_BYPOINTS
                                        .MinMax(False) : .FuncRange()
                                        x = x0 + sx * (LogIf(res(0), logx00) - 0.5 * res(2) * drawPX - xxmin)
                                        y = y0 + sy * (LogIf(res(1), logy00) + 0.5 * res(2) * drawPY - yymin)
                                        x1e = x0 + sx * (LogIf(res(0), logx00) + 0.5 * res(2) * drawPX - xxmin)
                                        y1e = y0 + sy * (LogIf(res(1), logy00) - 0.5 * res(2) * drawPY - yymin)
                                        .SetDiagonal(x, y, x1e, y1e, True)
                                        .CalcPoints(False)
                                        .MfParent = gg
                                    End With
                                    ' mfInner is filled from the outer arc by CopyObject, and only
                                    ' its range and radius factor change afterwards, so its box
                                    ' and loop values come from that copy. Running t from n back
                                    ' to 0 makes the inner arc go the opposite way.
                                    mfInner = New MfMake
                                    mfc.CopyObject(mfInner, False, False)
                                    With mfInner
                                        .MinStr = "n" : .MaxStr = "0"
                                        ' Example: a ratio of 0.5 gives x = 0.5*cos(d), an arc at
                                        ' half the outer radius.
                                        .XFuncStr = "d = d1+(d2-d1)*t/n: x = " + CStr(res(3)) + "*cos(d)"
                                        .YFuncStr = "y = " + CStr(res(3)) + "*sin(d)"
                                        .MinMax(False) : .FuncRange()
                                        .CalcPoints(False)
                                        .MfParent = gg
                                    End With
                                    ' Neither arc has been added to the page or to gg.Children in
                                    ' this branch; both go to CompleteDonut together with gg, the
                                    ' style, the placeholder and bAddItem.
                                    CompleteDonut(gg, mfStyle, bn, mfc, mfAux1, mfInner, mfAux2, bAddItem)
                                End If
                                For k = 0 To nname - 1
                                    NumSet(C_Name(k), C_Value(k))
                                Next
                            End If
                        ElseIf nItemsX = 7 Then
                            ' Seven values x|y|width|height|ratio|start|end give an elliptical
                            ' ring sector; a ratio outside 0 to 1 draws nothing, though the table
                            ' is still written back.
                            If (res(2) > 0) AndAlso (res(3) > 0) AndAlso (res(5) <> res(6)) Then
                                If 0 < res(4) AndAlso res(4) < 1 Then
                                    mfc = New MfMake : CopyStyle(mfc, mfStyle)
                                    With mfc
                                        .FigType = FigTypeConstants.FIG_FUNC2
                                        .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                        .AutoRange = False : .MinStr = "0" : .MaxStr = "n"
                                        .XFuncStr = "d = d1+(d2-d1)*t/n: x = cos(d)"
                                        .YFuncStr = "y = sin(d)"
                                        m = 50 + Int(200 * Math.Abs(res(5) - res(6)) / C_PI)
                                        .LoopStr = "{d1=" + CStr(res(5)) + ": d2=" + CStr(res(6)) + ": n=" + CStr(m) + "}"
                                        .PointStr = "n+1"
                                        .PointMode = InterpolateConstants.INTP_BYPOINTS
                                        .MinMax(False) : .FuncRange()
                                        x = x0 + sx * (LogIf(res(0), logx00) - 0.5 * res(2) * drawPX - xxmin)
                                        y = y0 + sy * (LogIf(res(1), logy00) + 0.5 * res(3) * drawPY - yymin)
                                        x1e = x0 + sx * (LogIf(res(0), logx00) + 0.5 * res(2) * drawPX - xxmin)
                                        y1e = y0 + sy * (LogIf(res(1), logy00) - 0.5 * res(3) * drawPY - yymin)
                                        .SetDiagonal(x, y, x1e, y1e, True)
                                        .CalcPoints(False)
                                        .MfParent = gg
                                    End With
                                    mfInner = New MfMake
                                    mfc.CopyObject(mfInner, False, False)
                                    With mfInner
                                        .MinStr = "n" : .MaxStr = "0"
                                        .XFuncStr = "d = d1+(d2-d1)*t/n: x = " + CStr(res(4)) + "*cos(d)"
                                        .YFuncStr = "y = " + CStr(res(4)) + "*sin(d)"
                                        .MinMax(False) : .FuncRange()
                                        .CalcPoints(False)
                                        .MfParent = gg
                                    End With
                                    CompleteDonut(gg, mfStyle, bn, mfc, mfAux1, mfInner, mfAux2, bAddItem)
                                End If
                                For k = 0 To nname - 1
                                    NumSet(C_Name(k), C_Value(k))
                                Next
                            End If
                        End If
                    ' Each x1|y1|x2|y2|start|end group gives one filled sector inside the box;
                    ' groups with zero width, zero height or equal angles are skipped. The y
                    ' values reach SetDiagonal in reverse order, fourth first, then second.
                    Case "LTRB_PIE"
                        If nItemsX >= 6 AndAlso nItemsX Mod 6 = 0 Then
                            For j = 0 To nItemsX - 6 Step 6
                                If (res(j) <> res(j + 2)) AndAlso (res(j + 1) <> res(j + 3)) AndAlso (res(j + 4) <> res(j + 5)) Then
                                    mfc = New MfMake : CopyStyle(mfc, mfStyle)
                                    With mfc
                                        .FigType = FigTypeConstants.FIG_FUNC2
                                        .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                        .AutoRange = False : .MinStr = "-1" : .MaxStr = "n+1"
                                        .XFuncStr = "r = (0<=t)*(t<=n): d = d1+(d2-d1)*t/n: x = r*cos(d)"
                                        .YFuncStr = "y = r*sin(d)"
                                        m = 50 + Int(200 * Math.Abs(res(j + 4) - res(j + 5)) / C_PI)
                                        .LoopStr = "{d1=" + CStr(res(j + 4)) + ": d2=" + CStr(res(j + 5)) + ": n=" + CStr(m) + "}"
                                        .PointStr = "n+3"
                                        .Closed = True : .PointMode = InterpolateConstants.INTP_BYPOINTS
                                        .MinMax(False) : .FuncRange()
                                        x = x0 + sx * (LogIf(res(j), logx00) - xxmin)
                                        y = y0 + sy * (LogIf(res(j + 3), logy00) - yymin)
                                        x1e = x0 + sx * (LogIf(res(j + 2), logx00) - xxmin)
                                        y1e = y0 + sy * (LogIf(res(j + 1), logy00) - yymin)
                                        .SetDiagonal(x, y, x1e, y1e, True)
                                        .CalcPoints(False)
                                        If bAddItem Then AddMfItemBefore(mfc, bn)
                                        gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                    End With
                                    For k = 0 To nname - 1
                                        NumSet(C_Name(k), C_Value(k))
                                    Next
                                End If
                            Next
                        ElseIf nItemsX = 7 AndAlso res(0) <> res(2) AndAlso res(1) <> res(3) AndAlso 0 < res(4) AndAlso res(4) < 1 AndAlso res(5) <> res(6) Then
                            mfc = New MfMake : CopyStyle(mfc, mfStyle)
                            With mfc
                                .FigType = FigTypeConstants.FIG_FUNC2
                                .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                .AutoRange = False : .MinStr = "0" : .MaxStr = "n"
                                .XFuncStr = "d = d1+(d2-d1)*t/n: x = cos(d)"
                                .YFuncStr = "y = sin(d)"
                                m = 50 + Int(200 * Math.Abs(res(5) - res(6)) / C_PI)
                                .LoopStr = "{d1=" + CStr(res(5)) + ": d2=" + CStr(res(6)) + ": n=" + CStr(m) + "}"
                                .PointStr = "n+1"
                                .PointMode = InterpolateConstants.INTP_BYPOINTS
                                .MinMax(False) : .FuncRange()
                                x = x0 + sx * (LogIf(res(0), logx00) - xxmin)
                                y = y0 + sy * (LogIf(res(3), logy00) - yymin)
                                x1e = x0 + sx * (LogIf(res(2), logx00) - xxmin)
                                y1e = y0 + sy * (LogIf(res(1), logy00) - yymin)
                                .SetDiagonal(x, y, x1e, y1e, True)
                                .CalcPoints(False)
                                .MfParent = gg
                            End With
                            mfInner = New MfMake
                            mfc.CopyObject(mfInner, False, False)
                            With mfInner
                                .MinStr = "n" : .MaxStr = "0"
                                .XFuncStr = "d = d1+(d2-d1)*t/n: x = " + CStr(res(4)) + "*cos(d)"
                                .YFuncStr = "y = " + CStr(res(4)) + "*sin(d)"
                                .MinMax(False) : .FuncRange()
                                .CalcPoints(False)
                                .MfParent = gg
                            End With
                            CompleteDonut(gg, mfStyle, bn, mfc, mfAux1, mfInner, mfAux2, bAddItem)
                            For k = 0 To nname - 1
                                NumSet(C_Name(k), C_Value(k))
                            Next
                        End If
                    ' ARC draws only the curve from start to end, t from 0 to n with n+1 points,
                    ' and takes the arrow style; CHORD is the same curve closed and without
                    ' arrows. Five values give a circle of the given diameter, six give width and
                    ' height.
                    Case "ARC", "CHORD"
                        If nItemsX = 5 Then
                            If (res(2) > 0) AndAlso (res(3) <> res(4)) Then
                                mfc = New MfMake : CopyStyle(mfc, mfStyle) : If st = "ARC" Then CopyArrowStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_FUNC2
                                    .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                    .AutoRange = False : .MinStr = "0" : .MaxStr = "n"
                                    .XFuncStr = "d = d1+(d2-d1)*t/n: x = cos(d)"
                                    .YFuncStr = "y = sin(d)"
                                    m = 50 + Int(200 * Math.Abs(res(3) - res(4)) / C_PI)
                                    .LoopStr = "{d1=" + CStr(res(3)) + ": d2=" + CStr(res(4)) + ": n=" + CStr(m) + "}"
                                    .PointStr = "n+1"
                                    ' Closed is True only for CHORD, which joins the curve's end
                                    ' back to its start.
                                    .Closed = (st = "CHORD") : .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    .MinMax(False) : .FuncRange()
                                    x = x0 + sx * (LogIf(res(0), logx00) - 0.5 * res(2) * drawPX - xxmin)
                                    y = y0 + sy * (LogIf(res(1), logy00) + 0.5 * res(2) * drawPY - yymin)
                                    x1e = x0 + sx * (LogIf(res(0), logx00) + 0.5 * res(2) * drawPX - xxmin)
                                    y1e = y0 + sy * (LogIf(res(1), logy00) - 0.5 * res(2) * drawPY - yymin)
                                    .SetDiagonal(x, y, x1e, y1e, True)
                                    .CalcPoints(False)
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                                For k = 0 To nname - 1
                                    NumSet(C_Name(k), C_Value(k))
                                Next
                            End If
                        ElseIf nItemsX = 6 Then
                            If (res(2) > 0) AndAlso (res(3) > 0) AndAlso (res(4) <> res(5)) Then
                                mfc = New MfMake : CopyStyle(mfc, mfStyle) : If st = "ARC" Then CopyArrowStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_FUNC2
                                    .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                    .AutoRange = False : .MinStr = "0" : .MaxStr = "n"
                                    .XFuncStr = "d = d1+(d2-d1)*t/n: x = cos(d)"
                                    .YFuncStr = "y = sin(d)"
                                    m = 50 + Int(200 * Math.Abs(res(4) - res(5)) / C_PI)
                                    .LoopStr = "{d1=" + CStr(res(4)) + ": d2=" + CStr(res(5)) + ": n=" + CStr(m) + "}"
                                    .PointStr = "n+1"
                                    .Closed = (st = "CHORD") : .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    .MinMax(False) : .FuncRange()
                                    x = x0 + sx * (LogIf(res(0), logx00) - 0.5 * res(2) * drawPX - xxmin)
                                    y = y0 + sy * (LogIf(res(1), logy00) + 0.5 * res(3) * drawPY - yymin)
                                    x1e = x0 + sx * (LogIf(res(0), logx00) + 0.5 * res(2) * drawPX - xxmin)
                                    y1e = y0 + sy * (LogIf(res(1), logy00) - 0.5 * res(3) * drawPY - yymin)
                                    .SetDiagonal(x, y, x1e, y1e, True)
                                    .CalcPoints(False)
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                                For k = 0 To nname - 1
                                    NumSet(C_Name(k), C_Value(k))
                                Next
                            End If
                        End If
                    ' Corner-based arcs and chords in groups of six; unlike LTRB_PIE there is no
                    ' check for empty boxes or equal angles.
                    Case "LTRB_ARC", "LTRB_CHORD"
                        If nItemsX >= 6 AndAlso (nItemsX Mod 6 = 0) Then
                            For j = 0 To nItemsX - 6 Step 6
                                mfc = New MfMake : CopyStyle(mfc, mfStyle) : If st = "LTRB_ARC" Then CopyArrowStyle(mfc, mfStyle)
                                With mfc
                                    .FigType = FigTypeConstants.FIG_FUNC2
                                    .LimX1Str = "-1" : .LimX2Str = "1" : .LimY1Str = "-1" : .LimY2Str = "1"
                                    .AutoRange = False : .MinStr = "0" : .MaxStr = "n"
                                    .XFuncStr = "d = d1+(d2-d1)*t/n: x = cos(d)"
                                    .YFuncStr = "y = sin(d)"
                                    m = 50 + Int(200 * Math.Abs(res(j + 4) - res(j + 5)) / C_PI)
                                    .LoopStr = "{d1=" + CStr(res(j + 4)) + ": d2=" + CStr(res(j + 5)) + ": n=" + CStr(m) + "}"
                                    .PointStr = "n+1"
                                    .Closed = (st = "LTRB_CHORD") : .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    .MinMax(False) : .FuncRange()
                                    x = x0 + sx * (LogIf(res(j), logx00) - xxmin)
                                    y = y0 + sy * (LogIf(res(j + 3), logy00) - yymin)
                                    x1e = x0 + sx * (LogIf(res(j + 2), logx00) - xxmin)
                                    y1e = y0 + sy * (LogIf(res(j + 1), logy00) - yymin)
                                    .SetDiagonal(x, y, x1e, y1e, True)
                                    .CalcPoints(False)
                                    If bAddItem Then AddMfItemBefore(mfc, bn)
                                    gg.Children.Add(mfc, Nothing, Nothing, Nothing) : .MfParent = gg
                                End With
                                For k = 0 To nname - 1
                                    NumSet(C_Name(k), C_Value(k))
                                Next
                            Next
                        End If
                    ' MARKER size|type turns line markers on or off. The size is clamped: 0 or
                    ' less turns them off, below 1 becomes 1, above 100 becomes 100. Example: 0.5
                    ' gives 1 and 150 gives 100.
                    Case "MARKER"
                        Dim sizeM As Single = 0
                        If nItemsX >= 1 Then
                            Select Case res(0)
                                Case Is <= 0 : sizeM = 0
                                Case Is < 1 : sizeM = 1
                                Case Is > 100 : sizeM = 100
                                Case Else : sizeM = res(0)
                            End Select
                        End If
                        ' Off: style commands write to mfStyle again, and the empty FundType stops
                        ' lines from getting marker copies.
                        If sizeM = 0 Then
                            mfTarget = mfStyle
                            mfm.FundType = ""
                        Else
                            ' On: the following line, fill, background and alpha style commands
                            ' change the marker template instead of the shapes, until a MARKER of
                            ' size 0. A type index from 1 to 22 picks the kind through frmMarker;
                            ' otherwise the last kind, initially FUND_ELLIPSE, stays.
                            mfTarget = mfm
                            If nItemsX >= 2 Then
                                If ((0 < res(1)) AndAlso (res(1) < 23)) Then
                                    strMarker = frmMarker.IndexToFundType(CInt(res(1)))
                                End If
                            End If
                            With mfm
                                ' The template is sized size by size from the origin; each line
                                ' copies it as it stands when that line is made, so later changes
                                ' do not reach earlier lines.
                                .SetDiagonal(0, 0, sizeM, sizeM, False)
                                ' FuncMarker is tried first; when it returns False the template
                                ' falls back to a plain fundamental figure of that kind with a
                                ' fixed aspect ratio.
                                If Not .FuncMarker(strMarker, True) Then
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                    .FundType = strMarker
                                    .Isotropic = True
                                End If
                                .CalcPoints(False)
                                .AllowSWBorder = True
                                .IsLineMarker = True
                            End With
                        End If
                End Select
            End If
        Next
        mf = Nothing
        ' gg goes back into the page just before the placeholder, after all of its children, and
        ' the placeholder is removed, leaving gg where it was.
        If bAddItem Then AddMfItemBefore(gg, bn) : RemoveMfItem(bn, False)
        ' Sets the evaluator callback to 0 after the EvalCallbackKeep set at the start; the
        ' routine has no earlier return, so this runs unless an exception escapes.
        EvalCallback(0)
    End Sub

End Module
