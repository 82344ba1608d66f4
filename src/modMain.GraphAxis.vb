' Rebuilds all generated children of a graph-axis object from its stored settings. These are an
' optional axis area, a 3D back-wall group, the frame, and for each axis the major ticks or grid
' lines, numeric labels and minor ticks. UpdateGraphAxis parses the per-axis settings strings and
' maps the data limits, linear or natural-log, onto the object's drawing rectangle. Each new shape
' goes into the page list just before a placeholder that holds gg's old slot, so stacking order is
' kept. Frame edges and tick positions pass through AxisAdd into four side lists, and a tick is
' drawn only when AxisAdd returns True. Unless bNoRecursive is set, it then copies gg's shared
' scale settings to aligned neighbouring axis groups and redraws each of them once with recursion
' turned off.
Option Strict Off
Option Explicit On

Partial Module modMain

    ''' <summary>
    ''' gg is the axis object whose children are thrown away and rebuilt here. Pass bNoRecursive =
    ''' True to skip the final step that pushes gg's scale settings onto neighbouring axis groups.
    ''' The recursive calls at the end pass True so the propagation stops after one level.
    ''' </summary>
    Public Sub UpdateGraphAxis(ByVal gg As MfMake, Optional ByVal bNoRecursive As Boolean = False)
        Dim axgridcolor As Integer, axstyle As Integer
        Dim a As MfMake, b As MfMake
        Dim bLogx As Boolean, bLogy As Boolean
        Dim xbeg As Double, xend As Double, ybeg As Double, yend As Double
        Dim xRef As Double, xstep As Double, xTickLen As Double, xMiniStep As Double, xMiniLen As Double
        Dim yRef As Double, ystep As Double, yTickLen As Double, yMiniStep As Double, yMiniLen As Double
        Dim xLabels As Integer, xLabelDist As Double
        Dim yLabels As Integer, yLabelDist As Double
        Dim xFormat As String, yFormat As String
        Dim axywidth As Double, gridwidth As Double
        Dim axforegridcol As Boolean
        Dim pos As Double
        Dim strx As String, stry As String
        Dim Width As Double, Height As Double
        Dim esc As Single
        Dim strxbeg As String, strxend As String, strybeg As String, stryend As String
        Dim tmsxint As Double, tmsyint As Double
        Dim pao As MfMake
        Dim axa As List(Of Single), axb As List(Of Single), axc As List(Of Single), axd As List(Of Single)
        Dim added As Boolean
        Dim gx As MfMake, cx As MfMake
        Dim las As Integer, sh As Integer, SaveLas As Integer
        Dim gfX As Double, xlast As Double, xfirst As Double, wx As Double, gfY As Double
        Dim ylast As Double, yfirst As Double, wy As Double, lbt As Double, ltr As Double
        Dim draw As Boolean
        Dim bas As Integer, wcnt As Integer
        Dim afx As MfPageObj, pmb As MfPageObj
        Dim ew As Boolean

        ' Measures "00000" in gg's font on the work picture box. The resulting Width and Height,
        ' in that Graphics object's units, become the fixed box size for every tick label,
        ' whatever the caption's real length.
        Using gr As Graphics = frmMain.picWork.CreateGraphics()
            Using fnt As New Font(gg.FontName, gg.FontSize, FontStyle.Regular, GraphicsUnit.Point, CByte(gg.FontCharSet))
                Dim sz As SizeF = gr.MeasureString("00000", fnt)
                Width = sz.Width
                Height = sz.Height
            End Using
        End Using

        ' pao is a placeholder that takes gg's position in the page list. If gg is already on the
        ' page, pao goes right after it and gg is removed, so everything inserted before pao lands
        ' where gg was. Otherwise pao is appended at the end.
        pao = New MfMake
        If MfCollection(MfPage).Exists(gg.Key) Then
            AddMfItemAfter(pao, gg)
            RemoveMfItem(gg, False)
        Else
            AddMfItem(pao)
        End If

        With gg
            ' Negative escapements are lifted by whole turns so the angle tests below can compare
            ' against 90, 180 and 270, e.g. -90 becomes 270.
            esc = .FontEscapement
            Do While esc < 0
                esc = esc + 360
            Loop
            ' At 90 or 270 degrees the roles swap. The horizontal drawing axis then takes its
            ' settings string, limits and log flag from the Y side of gg, and the vertical drawing
            ' axis takes them from the X side.
            Select Case esc
                Case 90, 270
                    strx = .GAYData
                    stry = .GAXData
                    xbeg = .DataX(2)
                    xend = .DataX(0)
                    strxbeg = .LimY1Str
                    strxend = .LimY2Str
                    If (.GAStyle And 128) = 0 Then
                        ybeg = .DataY(2)
                        yend = .DataY(0)
                        strybeg = .LimX1Str
                        stryend = .LimX2Str
                    Else
                        ybeg = .DataY(0)
                        yend = .DataY(2)
                        strybeg = .LimX2Str
                        stryend = .LimX1Str
                    End If
                    bLogx = .LogY
                    bLogy = .LogX
                Case Else
                    strx = .GAXData
                    stry = .GAYData
                    ' Not rotated: bit 128 reverses the horizontal axis by swapping
                    ' DataX(0)/DataX(2) and LimX1Str/LimX2Str. The vertical axis keeps DataY(0) as
                    ' ybeg and DataY(2) as yend.
                    If (.GAStyle And 128) = 0 Then
                        xbeg = .DataX(0)
                        xend = .DataX(2)
                        strxbeg = .LimX1Str
                        strxend = .LimX2Str
                    Else
                        xbeg = .DataX(2)
                        xend = .DataX(0)
                        strxbeg = .LimX2Str
                        strxend = .LimX1Str
                    End If
                    ybeg = .DataY(0)
                    yend = .DataY(2)
                    strybeg = .LimY1Str
                    stryend = .LimY2Str
                    bLogx = .LogX
                    bLogy = .LogY
            End Select
            ' The successive GetParam calls on strx give, in this fixed order, the reference
            ' value, major step, major tick length, minor step, minor tick length, label switch,
            ' label distance, label format and 3D offset. Reordering these lines changes which
            ' setting lands in which variable.
            xRef = Eval(GetParam(strx)).Real
            xstep = Eval(GetParam(strx)).Real
            ' Multiplying by the sign of (yend - ybeg) ties the tick direction to the frame rather
            ' than to the page. Ticks are drawn from yend toward yend - xTickLen, so a positive
            ' length points toward the ybeg side however the rectangle is oriented.
            xTickLen = Eval(GetParam(strx)).Real * Math.Sign(yend - ybeg)
            xMiniStep = Eval(GetParam(strx)).Real
            xMiniLen = Eval(GetParam(strx)).Real * Math.Sign(yend - ybeg)
            xLabels = CInt(Eval(GetParam(strx)).Real)
            xLabelDist = Eval(GetParam(strx)).Real
            ' X labels are placed relative to yend. When bit 128 has swapped the vertical edges
            ' (the rotated case), the distance is negated so the labels follow the edge to its new
            ' side.
            If (.GAStyle And 128) = 128 AndAlso (esc = 90 Or esc = 270) Then
                xLabelDist = -xLabelDist
            End If
            xFormat = GetParam(strx)
            tmsxint = Eval(GetParam(strx)).Real
            yRef = Eval(GetParam(stry)).Real
            ystep = Eval(GetParam(stry)).Real
            ' As for x, the y tick and minor lengths take the sign of (xend - xbeg). Y ticks run
            ' from xbeg to xbeg + length, so positive lengths point toward xend.
            yTickLen = Eval(GetParam(stry)).Real * Math.Sign(xend - xbeg)
            yMiniStep = Eval(GetParam(stry)).Real
            yMiniLen = Eval(GetParam(stry)).Real * Math.Sign(xend - xbeg)
            yLabels = CInt(Eval(GetParam(stry)).Real)
            yLabelDist = Eval(GetParam(stry)).Real
            ' Y labels are placed relative to xbeg. In the unrotated case bit 128 swaps the
            ' horizontal edges, so the distance is negated here to match.
            If (.GAStyle And 128) = 128 AndAlso (esc <> 90 And esc <> 270) Then
                yLabelDist = -yLabelDist
            End If
            yFormat = GetParam(stry)
            tmsyint = Eval(GetParam(stry)).Real
            ' The frame and the solid ticks use gg's own line width. Grid and 3D wall lines use
            ' gridwidth, which is parsed from GAGridWidth.
            axywidth = .LineWidth
            gridwidth = Eval(.GAGridWidth).Real
            ' An empty GAGridColor means grid lines keep the colour copied from gg's style.
            ' Otherwise the string is converted to an integer colour and applied to grid and 3D
            ' lines.
            If Len(.GAGridColor) <> 0 Then
                axforegridcol = True
                axgridcolor = CInt(.GAGridColor)
            Else
                axforegridcol = False
            End If
            ' Bit 256 works as a one-shot flag. When it is set, the 3D offsets just parsed from
            ' the settings strings are used and the bit is cleared. When it is clear, the offsets
            ' parsed above are discarded and recovered from the existing 3D group instead, or left
            ' at 0 if there is none.
            If (.GAStyle And 256) = 256 Then
                .GAStyle = .GAStyle Xor 256
            Else
                tmsxint = 0
                tmsyint = 0
                For Each a In .Children
                    If a.ObjectName = "%%3DAXIS%%" Then
                        With a.Children.First
                            tmsxint = .DataX(1) - .DataX(0)
                            tmsyint = -(.DataY(1) - .DataY(0))
                        End With
                        Exit For
                    End If
                Next
            End If
            ' Old generated children are deleted only after the 3D offsets have been read from
            ' them. Moving this call earlier would always lose the offsets when bit 256 is clear.
            .DeleteChildren(False)
        End With

        ' axa and axb collect horizontal positions of x ticks pointing one way or the other
        ' (chosen by the sign of the tick length). axc and axd do the same for y. The frame edges
        ' are seeded into axa and axc first, so later AxisAdd calls on those lists see them.
        axa = New List(Of Single)
        axb = New List(Of Single)
        axc = New List(Of Single)
        axd = New List(Of Single)
        gx = New MfMake
        cx = New MfMake

        ' On a log axis the limits are stored as natural logarithms. Tick values below are also
        ' natural logs of powers of ten, so the linear position formula works unchanged on the log
        ' scale. The limit strings must then evaluate to positive numbers.
        If bLogx Then
            xfirst = Math.Log(Eval(strxbeg).Real)
            xlast = Math.Log(Eval(strxend).Real)
        Else
            xfirst = Eval(strxbeg).Real
            xlast = Eval(strxend).Real
        End If
        If bLogy Then
            yfirst = Math.Log(Eval(strybeg).Real)
            ylast = Math.Log(Eval(stryend).Real)
        Else
            yfirst = Eval(strybeg).Real
            ylast = Eval(stryend).Real
        End If
        ' Turns the style code (low seven bits) into the bit set read by the rest of the method.
        ' Bit 1 enables x ticks and labels, bit 2 y ticks and labels, bit 8 turns major ticks into
        ' full grid lines, and the WS_EX_TRANSPARENT bit enables minor ticks. Codes not listed
        ' leave axstyle at 0, so nothing is drawn for either axis.
        Select Case gg.GAStyle And 127
            Case 0
                axstyle = 47
            Case 1
                axstyle = 15
            Case 8
                axstyle = 55
            Case 9
                axstyle = 23
            Case 2
                axstyle = 51
            Case 3
                axstyle = 19
            Case 4
                axstyle = 49
            Case 5
                axstyle = 17
            Case 6, 10
                axstyle = 50
            Case 7, 11
                axstyle = 18
        End Select

        ' Bit 512 suppresses the axis area, the frame and all ticks and labels; only the 3D group
        ' can still be built. The open frame styles get a transparent FUND_AXISAREA rectangle
        ' covering the whole diagonal as a direct child of gg.
        If (gg.GAStyle And 512) = 0 Then
            Select Case gg.GAStyle And 127
                Case 2, 3, 4, 5, 6, 7, 10, 11
                    a = New MfMake
                    With a
                        .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                        .FundType = FUND_AXISAREA
                        .FillStyle = FillStyleConstants.FSTransparent
                        .SetDiagonal(xbeg, ybeg, xend, yend, False)
                        .CalcPoints(False)
                        AddMfItemBefore(a, pao)
                        gg.Children.Add(a, Nothing, Nothing, Nothing)
                        .MfParent = gg
                    End With
            End Select
        End If

        ' The 3D back walls are built only when both offsets are non-zero. A wall point is the
        ' front point moved by (+tmsxint, -tmsyint), and all wall lines go into the group cx.
        If tmsxint <> 0 And tmsyint <> 0 Then
            With cx
                .FigType = FigTypeConstants.FIG_GROUP
                .ObjectName = "%%3DAXIS%%"
                .SetDiagonal(xbeg, ybeg, xend, yend, False)
                .CalcPoints(False)
            End With
            CopyStyle(cx, gg)

            a = New MfMake
            CopyStyle(a, cx)
            With a
                .FigType = FigTypeConstants.FIG_LINE
                .GeometricPen = GeometricPenConstants.GPEN_NONE
                .LineWidth = gridwidth
                If axforegridcol Then .LineColor = axgridcolor
                .AddData(xbeg, yend)
                .AddData(xbeg + tmsxint, yend - tmsyint)
                .AddData(xend + tmsxint, yend - tmsyint)
                .AddData(xend, yend)
                .CalcPoints(False)
                AddMfItemBefore(a, pao)
                cx.Children.Add(a, Nothing, Nothing, Nothing)
                .MfParent = cx
            End With

            ' Second wall line follows the ybeg edge, from (xbeg, ybeg) back and across to the
            ' offset xend corner, leaving the front xend corner open.
            a = New MfMake
            CopyStyle(a, cx)
            With a
                .FigType = FigTypeConstants.FIG_LINE
                .GeometricPen = GeometricPenConstants.GPEN_NONE
                .LineWidth = gridwidth
                If axforegridcol Then .LineColor = axgridcolor
                .AddData(xbeg, ybeg)
                .AddData(xbeg + tmsxint, ybeg - tmsyint)
                .AddData(xend + tmsxint, ybeg - tmsyint)
                .CalcPoints(False)
                AddMfItemBefore(a, pao)
                cx.Children.Add(a, Nothing, Nothing, Nothing)
                .MfParent = cx
            End With

            ' The two vertical back edges, at xbeg + tmsxint here and at xend + tmsxint next, join
            ' the offset yend and ybeg levels.
            a = New MfMake
            CopyStyle(a, cx)
            With a
                .FigType = FigTypeConstants.FIG_LINE
                .GeometricPen = GeometricPenConstants.GPEN_NONE
                .LineWidth = gridwidth
                If axforegridcol Then .LineColor = axgridcolor
                .AddData(xbeg + tmsxint, yend - tmsyint)
                .AddData(xbeg + tmsxint, ybeg - tmsyint)
                .CalcPoints(False)
                AddMfItemBefore(a, pao)
                cx.Children.Add(a, Nothing, Nothing, Nothing)
                .MfParent = cx
            End With

            a = New MfMake
            CopyStyle(a, cx)
            With a
                .FigType = FigTypeConstants.FIG_LINE
                .GeometricPen = GeometricPenConstants.GPEN_NONE
                .LineWidth = gridwidth
                If axforegridcol Then .LineColor = axgridcolor
                .AddData(xend + tmsxint, yend - tmsyint)
                .AddData(xend + tmsxint, ybeg - tmsyint)
                .CalcPoints(False)
                AddMfItemBefore(a, pao)
                cx.Children.Add(a, Nothing, Nothing, Nothing)
                .MfParent = cx
            End With

            ' Y grid lines on the walls are drawn only for linear axes with a positive step; with
            ' a zero or negative step the walk-down loop below would never end. lbt and ltr hold
            ' the lower and upper limit whatever the axis direction.
            If (axstyle And 2) > 0 And ystep > 0 AndAlso Not bLogy Then
                If ylast > yfirst Then
                    lbt = yfirst
                    ltr = ylast
                Else
                    lbt = ylast
                    ltr = yfirst
                End If
                gfY = yRef
                ' Walks from yRef down to at or below lbt, then steps up and skips values within
                ' 1% of a step of either limit, which are the frame edges. Example: yRef 0, step
                ' 10, limits 5 and 42 give grid values 10, 20, 30 and 40; 50 exceeds 41.9 and ends
                ' the loop.
                Do While gfY > lbt
                    gfY = gfY - ystep
                Loop
                Do
                    gfY = gfY + ystep
                    If gfY > (ltr - 0.01 * ystep) Then Exit Do
                    If gfY > (lbt + 0.01 * ystep) Then
                        a = New MfMake
                        CopyStyle(a, cx)
                        With a
                            .FigType = FigTypeConstants.FIG_LINE
                            .GeometricPen = GeometricPenConstants.GPEN_NONE
                            .LineWidth = gridwidth
                            If axforegridcol Then .LineColor = axgridcolor
                            ' Maps a value to a vertical position with yfirst at yend and ylast at
                            ' ybeg. Example: ybeg 400, yend 100, yfirst 0, ylast 10, gfY 4 gives
                            ' 100 + (300)(0.4) = 220.
                            wy = yend + (ybeg - yend) * (gfY - yfirst) / (ylast - yfirst)
                            .AddData(xbeg, wy)
                            .AddData(xbeg + tmsxint, wy - tmsyint)
                            .AddData(xend + tmsxint, wy - tmsyint)
                            .CalcPoints(False)
                            AddMfItemBefore(a, pao)
                            cx.Children.Add(a, Nothing, Nothing, Nothing)
                            .MfParent = cx
                        End With
                    End If
                Loop
            End If
            ' Same walk for x grid lines on the walls. Each line runs from the front yend edge
            ' back along the offset and down to the offset ybeg level.
            If (axstyle And 1) > 0 And xstep > 0 AndAlso Not bLogx Then
                If xlast > xfirst Then
                    lbt = xfirst
                    ltr = xlast
                Else
                    lbt = xlast
                    ltr = xfirst
                End If
                gfX = xRef
                Do While gfX > lbt
                    gfX = gfX - xstep
                Loop
                Do
                    gfX = gfX + xstep
                    If gfX > (ltr - 0.01 * xstep) Then Exit Do
                    If gfX > (lbt + 0.01 * xstep) Then
                        a = New MfMake
                        CopyStyle(a, cx)
                        With a
                            .FigType = FigTypeConstants.FIG_LINE
                            .GeometricPen = GeometricPenConstants.GPEN_NONE
                            .LineWidth = gridwidth
                            If axforegridcol Then .LineColor = axgridcolor
                            wx = xbeg + (xend - xbeg) * (gfX - xfirst) / (xlast - xfirst)
                            .AddData(wx, yend)
                            .AddData(wx + tmsxint, yend - tmsyint)
                            .AddData(wx + tmsxint, ybeg - tmsyint)
                            .CalcPoints(False)
                            AddMfItemBefore(a, pao)
                            cx.Children.Add(a, Nothing, Nothing, Nothing)
                            .MfParent = cx
                        End With
                    End If
                Loop
            End If
            AddMfItemBefore(cx, pao)
            gg.Children.Add(cx, Nothing, Nothing, Nothing)
            cx.MfParent = gg
        End If

        If (gg.GAStyle And 512) = 0 Then
            CopyStyle(gx, gg)
            With gx
                .FigType = FigTypeConstants.FIG_LINE
                .LineStyle = LineStyleConstants.Solid
                .LineWidth = axywidth
                Select Case gg.GAStyle And 127
                    ' Frame shape by style code: 0, 1, 8 and 9 give a closed rectangle; 2, 3, 10
                    ' and 11 give the xbeg and yend edges; 4 and 5 give only the yend edge; 6 and
                    ' 7 give only the xbeg edge. The matching edge positions are seeded into axa
                    ' (horizontal) and axc (vertical).
                    Case 0, 1, 8, 9
                        .AddData(xbeg, ybeg)
                        .AddData(xbeg, yend)
                        .AddData(xend, yend)
                        .AddData(xend, ybeg)
                        .AddData(xbeg, ybeg)
                        .Closed = True
                        AxisAdd(axa, xbeg, False)
                        AxisAdd(axa, xend, False)
                        AxisAdd(axc, ybeg, False)
                        AxisAdd(axc, yend, False)
                    Case 2, 3, 10, 11
                        .AddData(xbeg, ybeg)
                        .AddData(xbeg, yend)
                        .AddData(xend, yend)
                        AxisAdd(axa, xbeg, False)
                        AxisAdd(axc, yend, False)
                    Case 4, 5
                        .AddData(xbeg, yend)
                        .AddData(xend, yend)
                        AxisAdd(axc, yend, False)
                    Case 6, 7
                        .AddData(xbeg, ybeg)
                        .AddData(xbeg, yend)
                        AxisAdd(axa, xbeg, False)
                End Select
                .CalcPoints(False)
            End With
            ' A filled closed frame is split in two. A copy with an invisible line keeps the fill
            ' and is inserted now, under the ticks, while gx itself becomes transparent. This way
            ' the fill does not cover ticks or grid lines added later.
            If gx.FillStyle <> FillStyleConstants.FSTransparent Then
                If gx.Closed Then
                    a = New MfMake
                    gx.CopyObject(a, False, False)
                    a.LineStyle = LineStyleConstants.Invisible
                    a.LineWidth = 1
                    AddMfItemBefore(a, pao)
                    gg.Children.Add(a, Nothing, Nothing, Nothing)
                    a.MfParent = gg
                    gx.FillStyle = FillStyleConstants.FSTransparent
                End If
            End If

            ' Major x ticks or grid lines, all collected into group b. In grid mode (bit 8) they
            ' use gg's line style with the grid width and colour. Otherwise they are solid lines
            ' of the frame width.
            If (axstyle And 1) > 0 And xstep <> 0 Then
                b = New MfMake
                CopyStyle(b, gg)
                With b
                    .FigType = FigTypeConstants.FIG_GROUP
                    If (axstyle And 8) <> 0 Then
                        .LineStyle = gg.LineStyle
                        .LineWidth = gridwidth
                        If axforegridcol Then .LineColor = axgridcolor
                    Else
                        .LineStyle = LineStyleConstants.Solid
                        .LineWidth = axywidth
                    End If
                End With
                ' Grid lines run across the whole frame from yend to ybeg and are always drawn.
                ' Plain ticks run from yend to yend - xTickLen and are skipped entirely when the
                ' length is 0.
                If (axstyle And 8) <> 0 Then
                    gfY = ybeg
                    draw = True
                Else
                    gfY = yend - xTickLen
                    draw = xTickLen <> 0
                End If
                If draw Then
                    ' bas is the step direction in value terms. Starting from the reference tick
                    ' (las = 0), las walks backwards until IfLT, given the axis direction as its
                    ' third argument, accepts the value against xfirst; then it takes one more
                    ' step back, which the loop's first increment undoes. On a log axis tick
                    ' values are powers of ten, so las is the decade exponent.
                    bas = Math.Sign(xlast - xfirst)
                    las = 0
                    If bLogx Then
                        Do While Not IfLT(Math.Log(Math.Pow(10, las)), xfirst, (xlast > xfirst))
                            las = las - bas
                        Loop
                    Else
                        Do While Not IfLT(xRef + las * xstep, xfirst, (xlast > xfirst))
                            las = las - bas
                        Loop
                    End If
                    las = las - bas
                    Do
                        las = las + bas
                        If bLogx Then
                            gfX = Math.Log(Math.Pow(10, las))
                        Else
                            gfX = xRef + las * xstep
                        End If
                        ' The loop ends past xlast and draws from xfirst on, with both bounds
                        ' widened by C_INSERTLIMIT times the span. Ticks a little outside the
                        ' exact limits are therefore still accepted.
                        If IfGT(gfX, xlast + C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then Exit Do
                        If IfGE(gfX, xfirst - C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then
                            ' Linear map from value to horizontal position. Example: xbeg 100,
                            ' xend 300, xfirst 0, xlast 50, gfX 20 gives 100 + 0.4 * 200 = 180.
                            pos = xbeg + (gfX - xfirst) / (xlast - xfirst) * (xend - xbeg)
                            ' The sign of the tick length picks the side list (axa or axb). A tick
                            ' is drawn only if AxisAdd returns True for that position; the frame
                            ' edges were recorded in axa earlier.
                            If xTickLen > 0 Then
                                added = AxisAdd(axa, pos, (axstyle And 8) <> 0)
                            Else
                                added = AxisAdd(axb, pos, (axstyle And 8) <> 0)
                            End If
                            If added Then
                                a = New MfMake
                                CopyStyle(a, b)
                                With a
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(pos, yend)
                                    .AddData(pos, gfY)
                                    .CalcPoints(False)
                                End With
                                AddMfItemBefore(a, pao)
                                b.Children.Add(a, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Loop
                    ' A group with several lines is finished and linked under gg. A single line is
                    ' taken out of b with DeleteChild1 and linked to gg directly, so no one-member
                    ' group is created. An empty b is dropped.
                    If b.ChildrenCount() > 1 Then
                        b.GroupComplete(0, 0, 0, 0)
                        AddMfItemBefore(b, pao)
                        gg.Children.Add(b, Nothing, Nothing, Nothing)
                        b.MfParent = gg
                    ElseIf b.ChildrenCount() = 1 Then
                        a = b.DeleteChild1()
                        gg.Children.Add(a, Nothing, Nothing, Nothing)
                        a.MfParent = gg
                    End If
                End If
            End If

            ' X labels need labels switched on as well as x ticks. Text uses gg's font, and each
            ' label is a stand-alone string object inside group b.
            If (axstyle And 1) > 0 And xstep <> 0 And xLabels <> 0 Then
                b = New MfMake
                CopyFontStyle(b, gg)
                b.FigType = FigTypeConstants.FIG_GROUP
                bas = Math.Sign(xlast - xfirst)
                las = 0
                If bLogx Then
                    Do While Not IfLT(Math.Log(Math.Pow(10, las)), xfirst, (xlast > xfirst))
                        las = las - bas
                    Loop
                Else
                    Do While Not IfLT(xRef + las * xstep, xfirst, (xlast > xfirst))
                        las = las - bas
                    Loop
                End If
                las = las - bas
                ' Two passes over the same tick values: the first only counts them, starting from
                ' SaveLas. If the count exceeds C_NMAXSER no label is made at all, because the
                ' jump skips straight to the grouping step, which then finds b empty.
                SaveLas = las
                wcnt = 0
                Do
                    las = las + bas
                    If bLogx Then
                        gfX = Math.Log(Math.Pow(10, las))
                    Else
                        gfX = xRef + las * xstep
                    End If
                    If IfGT(gfX, xlast + C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then Exit Do
                    wcnt = wcnt + 1
                Loop
                If wcnt > C_NMAXSER Then GoTo nxtjob_1
                las = SaveLas
                Do
                    las = las + bas
                    If bLogx Then
                        gfX = Math.Log(Math.Pow(10, las))
                    Else
                        gfX = xRef + las * xstep
                    End If
                    If IfGT(gfX, xlast + C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then Exit Do
                    If IfGE(gfX, xfirst - C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then
                        a = New MfMake
                        CopyFontStyle(a, b)
                        With a
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                            .FundType = FUND_STRINGALONE
                            .WrapMode = MfMake.WrapModeConstants.WRAP_NOFOLD
                            .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            .BkColor = &HFFFFFF
                            If xLabelDist >= 0 Then .TextAlign = TextAlignConstants.TA_TOP Else .TextAlign = TextAlignConstants.TA_BOTTOM
                            If bLogx Then
                                ' On a log axis the caption shows the actual power of ten
                                ' (10^las), not the natural-log value used for placement.
                                .Caption = AxisFormat(Math.Pow(10, las), xFormat)
                            Else
                                .Caption = AxisFormat(gfX, xFormat)
                            End If
                            pos = xbeg + (gfX - xfirst) / (xlast - xfirst) * (xend - xbeg)
                            ' Each label box is the measured "00000" size around pos, offset from
                            ' yend by xLabelDist. At 90 and 270 degrees width and height swap. The
                            ' sign of the distance picks the text alignment and which side of the
                            ' offset the box grows. Example at 0 degrees: pos 180, yend 400,
                            ' distance 5, Width 40, Height 15 gives a top-aligned box from (160,
                            ' 405) to (200, 420).
                            Select Case Int(esc)
                                Case 90
                                    If xLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_RIGHT
                                        .SetDiagonal(pos - Height / 2, yend + xLabelDist + Width, pos + Height / 2, yend + xLabelDist, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_LEFT
                                        .SetDiagonal(pos - Height / 2, yend + xLabelDist - Width, pos + Height / 2, yend + xLabelDist, False)
                                    End If
                                Case 270
                                    If xLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_RIGHT
                                        .SetDiagonal(pos - Height / 2, yend - xLabelDist - Width, pos + Height / 2, yend - xLabelDist, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_LEFT
                                        .SetDiagonal(pos - Height / 2, yend - xLabelDist + Width, pos + Height / 2, yend - xLabelDist, False)
                                    End If
                                Case 180
                                    If xLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_TOP
                                        .SetDiagonal(pos - Width / 2, yend - xLabelDist - Height, pos + Width / 2, yend - xLabelDist, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_BOTTOM
                                        .SetDiagonal(pos - Width / 2, yend - xLabelDist, pos + Width / 2, yend - xLabelDist + Height, False)
                                    End If
                                Case Else
                                    If xLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_TOP
                                        .SetDiagonal(pos - Width / 2, yend + xLabelDist, pos + Width / 2, yend + xLabelDist + Height, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_BOTTOM
                                        .SetDiagonal(pos - Width / 2, yend + xLabelDist - Height, pos + Width / 2, yend + xLabelDist, False)
                                    End If
                            End Select
                            .CalcPoints(False)
                        End With
                        AddMfItemBefore(a, pao)
                        b.Children.Add(a, Nothing, Nothing, Nothing)
                    End If
                Loop
' Reached after the label loop or directly from the count check. The same one-member collapse rule
' as for ticks applies here.
nxtjob_1:
                If b.ChildrenCount() > 1 Then
                    b.GroupComplete(0, 0, 0, 0)
                    AddMfItemBefore(b, pao)
                    gg.Children.Add(b, Nothing, Nothing, Nothing)
                    b.MfParent = gg
                ElseIf b.ChildrenCount() = 1 Then
                    a = b.DeleteChild1()
                    gg.Children.Add(a, Nothing, Nothing, Nothing)
                    a.MfParent = gg
                End If
            End If

            ' Major y ticks or grid lines, mirroring the x block. Grid lines run from xbeg across
            ' to xend. Plain ticks run from xbeg to xbeg + yTickLen and are skipped when the
            ' length is 0.
            If (axstyle And 2) > 0 And ystep <> 0 Then
                b = New MfMake
                CopyStyle(b, gg)
                With b
                    .FigType = FigTypeConstants.FIG_GROUP
                    If (axstyle And 8) <> 0 Then
                        .LineStyle = gg.LineStyle
                        .LineWidth = gridwidth
                        If axforegridcol Then .LineColor = axgridcolor
                    Else
                        .LineStyle = LineStyleConstants.Solid
                        .LineWidth = axywidth
                    End If
                End With
                If (axstyle And 8) <> 0 Then
                    gfX = xend
                    draw = True
                Else
                    gfX = xbeg + yTickLen
                    draw = yTickLen <> 0
                End If
                If draw Then
                    bas = Math.Sign(ylast - yfirst)
                    las = 0
                    If bLogy Then
                        Do While Not IfLT(Math.Log(Math.Pow(10, las)), yfirst, (ylast > yfirst))
                            las = las - bas
                        Loop
                    Else
                        Do While Not IfLT(yRef + las * ystep, yfirst, (ylast > yfirst))
                            las = las - bas
                        Loop
                    End If
                    las = las - bas
                    Do
                        las = las + bas
                        If bLogy Then
                            gfY = Math.Log(Math.Pow(10, las))
                        Else
                            gfY = yRef + las * ystep
                        End If
                        If IfGT(gfY, ylast + C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then Exit Do
                        If IfGE(gfY, yfirst - C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then
                            pos = ybeg + (gfY - ylast) / (yfirst - ylast) * (yend - ybeg)
                            ' Positive lengths go to axc, which already holds the frame's yend
                            ' edge, and negative lengths to axd.
                            If yTickLen > 0 Then
                                added = AxisAdd(axc, pos, (axstyle And 8) <> 0)
                            Else
                                added = AxisAdd(axd, pos, (axstyle And 8) <> 0)
                            End If
                            If added Then
                                a = New MfMake
                                CopyStyle(a, b)
                                With a
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(xbeg, pos)
                                    .AddData(gfX, pos)
                                    .CalcPoints(False)
                                End With
                                AddMfItemBefore(a, pao)
                                b.Children.Add(a, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Loop
                    If b.ChildrenCount() > 1 Then
                        b.GroupComplete(0, 0, 0, 0)
                        AddMfItemBefore(b, pao)
                        gg.Children.Add(b, Nothing, Nothing, Nothing)
                        b.MfParent = gg
                    ElseIf b.ChildrenCount() = 1 Then
                        a = b.DeleteChild1()
                        gg.Children.Add(a, Nothing, Nothing, Nothing)
                        a.MfParent = gg
                    End If
                End If
            End If

            ' Y labels use the same count-then-build passes as x labels, with the same C_NMAXSER
            ' cap, placed relative to xbeg by yLabelDist.
            If (axstyle And 2) > 0 And ystep <> 0 And yLabels <> 0 Then
                b = New MfMake
                CopyFontStyle(b, gg)
                b.FigType = FigTypeConstants.FIG_GROUP
                bas = Math.Sign(ylast - yfirst)
                las = 0
                If bLogy Then
                    Do While Not IfLT(Math.Log(Math.Pow(10, las)), yfirst, (ylast > yfirst))
                        las = las - bas
                    Loop
                Else
                    Do While Not IfLT(yRef + las * ystep, yfirst, (ylast > yfirst))
                        las = las - bas
                    Loop
                End If
                las = las - bas
                SaveLas = las
                wcnt = 0
                Do
                    las = las + bas
                    If bLogy Then
                        gfY = Math.Log(Math.Pow(10, las))
                    Else
                        gfY = yRef + las * ystep
                    End If
                    If IfGT(gfY, ylast + C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then Exit Do
                    wcnt = wcnt + 1
                Loop
                If wcnt > C_NMAXSER Then GoTo nxtjob_2
                las = SaveLas
                Do
                    las = las + bas
                    If bLogy Then
                        gfY = Math.Log(Math.Pow(10, las))
                    Else
                        gfY = yRef + las * ystep
                    End If
                    If IfGT(gfY, ylast + C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then Exit Do
                    If IfGE(gfY, yfirst - C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then
                        a = New MfMake
                        CopyFontStyle(a, b)
                        With a
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                            .FundType = FUND_STRINGALONE
                            .WrapMode = MfMake.WrapModeConstants.WRAP_NOFOLD
                            .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            .BkColor = &HFFFFFF
                            If bLogy Then
                                .Caption = AxisFormat(Math.Pow(10, las), yFormat)
                            Else
                                .Caption = AxisFormat(gfY, yFormat)
                            End If
                            pos = ybeg + (gfY - ylast) / (yfirst - ylast) * (yend - ybeg)
                            ' Y label boxes are centred vertically on pos and sit yLabelDist from
                            ' xbeg. At 90 and 270 degrees the box is Height wide and Width tall.
                            ' In the unrotated case a positive distance puts a right-aligned box
                            ' ending at xbeg - yLabelDist.
                            Select Case Int(esc)
                                Case 90
                                    If yLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_TOP
                                        .SetDiagonal(xbeg + yLabelDist, pos - Width / 2, xbeg + yLabelDist + Height, pos + Width / 2, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_BOTTOM
                                        .SetDiagonal(xbeg + yLabelDist - Height, pos - Width / 2, xbeg + yLabelDist, pos + Width / 2, False)
                                    End If
                                Case 270
                                    If yLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_BOTTOM
                                        .SetDiagonal(xbeg - yLabelDist, pos - Width / 2, xbeg - yLabelDist - Height, pos + Width / 2, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_TOP
                                        .SetDiagonal(xbeg - yLabelDist, pos - Width / 2, xbeg - yLabelDist + Height, pos + Width / 2, False)
                                    End If
                                Case 180
                                    If yLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_RIGHT
                                        .SetDiagonal(xbeg + yLabelDist, pos - Height / 2, xbeg + yLabelDist + Width, pos + Height / 2, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_LEFT
                                        .SetDiagonal(xbeg + yLabelDist - Width, pos - Height / 2, xbeg + yLabelDist, pos + Height / 2, False)
                                    End If
                                Case Else
                                    If yLabelDist >= 0 Then
                                        .TextAlign = TextAlignConstants.TA_RIGHT
                                        .SetDiagonal(xbeg - yLabelDist - Width, pos - Height / 2, xbeg - yLabelDist, pos + Height / 2, False)
                                    Else
                                        .TextAlign = TextAlignConstants.TA_LEFT
                                        .SetDiagonal(xbeg - yLabelDist, pos - Height / 2, xbeg - yLabelDist + Width, pos + Height / 2, False)
                                    End If
                            End Select
                            .CalcPoints(False)
                        End With
                        AddMfItemBefore(a, pao)
                        b.Children.Add(a, Nothing, Nothing, Nothing)
                    End If
                Loop
nxtjob_2:
                If b.ChildrenCount() > 1 Then
                    b.GroupComplete(0, 0, 0, 0)
                    AddMfItemBefore(b, pao)
                    gg.Children.Add(b, Nothing, Nothing, Nothing)
                    b.MfParent = gg
                ElseIf b.ChildrenCount() = 1 Then
                    a = b.DeleteChild1()
                    gg.Children.Add(a, Nothing, Nothing, Nothing)
                    a.MfParent = gg
                End If
            End If

            ' Minor x ticks need x ticks enabled, the WS_EX_TRANSPARENT bit in axstyle, and a
            ' non-zero minor step and length. They are always solid, use the frame width, and run
            ' from yend to yend - xMiniLen.
            If (axstyle And 1) > 0 And (axstyle And WS_EX_TRANSPARENT) > 0 And xMiniStep <> 0 And xMiniLen <> 0 Then
                b = New MfMake
                CopyStyle(b, gg)
                With b
                    .FigType = FigTypeConstants.FIG_GROUP
                    .LineStyle = LineStyleConstants.Solid
                    .LineWidth = axywidth
                End With
                gfY = yend - xMiniLen
                If bLogx Then
                    bas = Math.Sign(xlast - xfirst)
                    las = 0
                    Do While Not IfLT(Math.Log(Math.Pow(10, las)), xfirst, (xlast > xfirst))
                        las = las - bas
                    Loop
                    las = las - bas
                    Do
                        las = las + bas
                        ' On a log axis each decade gets minor ticks at 1 to 9 times its power of
                        ' ten, at the natural log of each. The exit test leaves only the inner
                        ' loop, and the outer loop stops once a value passes xlast.
                        sh = 1
                        Do
                            gfX = Math.Log(sh * Math.Pow(10, las))
                            If IfGT(gfX, xlast + C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then Exit Do
                            If IfGE(gfX, xfirst - C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then
                                pos = xbeg + (gfX - xfirst) / (xlast - xfirst) * (xend - xbeg)
                                If xMiniLen > 0 Then
                                    ' Minor ticks share axa and axb with the major ticks. A
                                    ' position already taken by a major tick or frame edge can
                                    ' therefore be refused by AxisAdd rather than drawn twice.
                                    added = AxisAdd(axa, pos, False)
                                Else
                                    added = AxisAdd(axb, pos, False)
                                End If
                                If added Then
                                    a = New MfMake
                                    CopyStyle(a, b)
                                    With a
                                        .FigType = FigTypeConstants.FIG_LINE
                                        .AddData(pos, yend)
                                        .AddData(pos, gfY)
                                        .CalcPoints(False)
                                    End With
                                    AddMfItemBefore(a, pao)
                                    b.Children.Add(a, Nothing, Nothing, Nothing)
                                End If
                            End If
                            sh = sh + 1
                        Loop While sh <= 9
                    Loop Until IfGT(gfX, xlast, (xlast > xfirst))
                Else
                    ' A linear minor scale walks from xRef in steps of xMiniStep using the same
                    ' back-off and widened-range tests as the major ticks.
                    bas = Math.Sign(xlast - xfirst)
                    las = 0
                    Do While Not IfLT(xRef + las * xMiniStep, xfirst, (xlast > xfirst))
                        las = las - bas
                    Loop
                    las = las - bas
                    Do
                        las = las + bas
                        gfX = xRef + las * xMiniStep
                        If IfGT(gfX, xlast + C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then Exit Do
                        If IfGE(gfX, xfirst - C_INSERTLIMIT * (xlast - xfirst), (xlast > xfirst)) Then
                            pos = xbeg + (gfX - xfirst) / (xlast - xfirst) * (xend - xbeg)
                            If xMiniLen > 0 Then
                                added = AxisAdd(axa, pos, False)
                            Else
                                added = AxisAdd(axb, pos, False)
                            End If
                            If added Then
                                a = New MfMake
                                CopyStyle(a, b)
                                With a
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(pos, yend)
                                    .AddData(pos, gfY)
                                    .CalcPoints(False)
                                End With
                                AddMfItemBefore(a, pao)
                                b.Children.Add(a, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Loop
                End If
                If b.ChildrenCount() > 1 Then
                    b.GroupComplete(0, 0, 0, 0)
                    AddMfItemBefore(b, pao)
                    gg.Children.Add(b, Nothing, Nothing, Nothing)
                    b.MfParent = gg
                ElseIf b.ChildrenCount() = 1 Then
                    a = b.DeleteChild1()
                    gg.Children.Add(a, Nothing, Nothing, Nothing)
                    a.MfParent = gg
                End If
            End If

            ' Minor y ticks mirror the x block: they run from xbeg to xbeg + yMiniLen and record
            ' into axc or axd by the sign of the length.
            If (axstyle And 2) > 0 And (axstyle And WS_EX_TRANSPARENT) > 0 And yMiniStep <> 0 And yMiniLen <> 0 Then
                b = New MfMake
                CopyStyle(b, gg)
                With b
                    .FigType = FigTypeConstants.FIG_GROUP
                    .LineStyle = LineStyleConstants.Solid
                    .LineWidth = axywidth
                End With
                gfX = xbeg + yMiniLen
                If bLogy Then
                    bas = Math.Sign(ylast - yfirst)
                    las = 0
                    Do While Not IfLT(Math.Log(Math.Pow(10, las)), yfirst, (ylast > yfirst))
                        las = las - bas
                    Loop
                    las = las - bas
                    Do
                        las = las + bas
                        sh = 1
                        Do
                            gfY = Math.Log(sh * Math.Pow(10, las))
                            If IfGT(gfY, ylast + C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then Exit Do
                            If IfGE(gfY, yfirst - C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then
                                pos = ybeg + (gfY - ylast) / (yfirst - ylast) * (yend - ybeg)
                                If yMiniLen > 0 Then
                                    added = AxisAdd(axc, pos, False)
                                Else
                                    added = AxisAdd(axd, pos, False)
                                End If
                                If added Then
                                    a = New MfMake
                                    CopyStyle(a, b)
                                    With a
                                        .FigType = FigTypeConstants.FIG_LINE
                                        .AddData(xbeg, pos)
                                        .AddData(gfX, pos)
                                        .CalcPoints(False)
                                    End With
                                    AddMfItemBefore(a, pao)
                                    b.Children.Add(a, Nothing, Nothing, Nothing)
                                End If
                            End If
                            sh = sh + 1
                        Loop While sh <= 9
                    Loop Until IfGT(gfY, ylast, (ylast > yfirst))
                Else
                    bas = Math.Sign(ylast - yfirst)
                    las = 0
                    Do While Not IfLT(yRef + las * yMiniStep, yfirst, (ylast > yfirst))
                        las = las - bas
                    Loop
                    las = las - bas
                    Do
                        las = las + bas
                        gfY = yRef + las * yMiniStep
                        If IfGT(gfY, ylast + C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then Exit Do
                        If IfGE(gfY, yfirst - C_INSERTLIMIT * (ylast - yfirst), (ylast > yfirst)) Then
                            pos = ybeg + (gfY - ylast) / (yfirst - ylast) * (yend - ybeg)
                            If yMiniLen > 0 Then
                                added = AxisAdd(axc, pos, False)
                            Else
                                added = AxisAdd(axd, pos, False)
                            End If
                            If added Then
                                a = New MfMake
                                CopyStyle(a, b)
                                With a
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .AddData(xbeg, pos)
                                    .AddData(gfX, pos)
                                    .CalcPoints(False)
                                End With
                                AddMfItemBefore(a, pao)
                                b.Children.Add(a, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Loop
                End If
                If b.ChildrenCount() > 1 Then
                    b.GroupComplete(0, 0, 0, 0)
                    AddMfItemBefore(b, pao)
                    gg.Children.Add(b, Nothing, Nothing, Nothing)
                    b.MfParent = gg
                ElseIf b.ChildrenCount() = 1 Then
                    a = b.DeleteChild1()
                    gg.Children.Add(a, Nothing, Nothing, Nothing)
                    a.MfParent = gg
                End If
            End If

            ' The frame is inserted after every tick, label and fill, so it is stacked on top of
            ' them.
            AddMfItemBefore(gx, pao)
            gg.Children.Add(gx, Nothing, Nothing, Nothing)
            gx.MfParent = gg
        End If
        ' gg goes back into the page list before pao, after all the children just inserted there.
        ' The placeholder is then removed, leaving the rebuilt axis in its original slot.
        AddMfItemBefore(gg, pao)
        RemoveMfItem(pao, False)

        ' Propagation step: other axis groups on the page that line up with gg get gg's matching
        ' scale settings and are redrawn.
        If Not bNoRecursive Then
            afx = New MfPageObj
            ' Collects the axis groups on the page other than gg.
            For Each a In MfCollection(MfPage)
                If a.FigType = FigTypeConstants.FIG_GROUP Then
                    If a.FundType = GROUP_AXIS Then
                        If a IsNot gg Then
                            afx.Add(a, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            Next
            ' Candidates are collected into afx before anything is changed, so the page collection
            ' is not modified while it is being enumerated.
            If afx.Count() <> 0 Then
                pmb = New MfPageObj
                For Each a In afx
                    With a
                        ' Side by side: same MinY and MaxY as gg and overlapping horizontally.
                        ' Such a group must share gg's vertical scale, so it is marked in ew when
                        ' its style low bit, bit 128, Y settings string, Y limits or Y log flag
                        ' differ.
                        If .MinY() = gg.MinY() And .MaxY() = gg.MaxY() AndAlso Not (.MaxX() < gg.MinX() Or gg.MaxX() < .MinX()) Then
                            ew = False
                            ' The right side is the neighbour's style code with its lowest bit
                            ' replaced by gg's, so the test fires only when the two low bits
                            ' differ. Example: neighbour 4, gg 3 gives 2 * 2 + 1 = 5, which is not
                            ' 4.
                            If (.GAStyle And 127) <> 2 * ((.GAStyle And 127) \ 2) + (gg.GAStyle And 127) Mod 2 Then ew = True
                            If (.GAStyle And 128) <> (gg.GAStyle And 128) Then ew = True
                            If .GAYData <> gg.GAYData Then ew = True
                            If .LimY1Str <> gg.LimY1Str Then ew = True
                            If .LimY2Str <> gg.LimY2Str Then ew = True
                            If .LogY <> gg.LogY Then ew = True
                            If ew Then pmb.Add(a, Nothing, Nothing, Nothing)
                        End If
                        ' Stacked: same MinX and MaxX as gg and overlapping vertically. The X-side
                        ' settings are compared instead. A group meeting both conditions can be
                        ' added to pmb twice.
                        If .MinX() = gg.MinX() And .MaxX() = gg.MaxX() AndAlso Not (.MaxY() < gg.MinY() Or gg.MaxY() < .MinY()) Then
                            ew = False
                            If (.GAStyle And 127) <> 2 * ((.GAStyle And 127) \ 2) + (gg.GAStyle And 127) Mod 2 Then ew = True
                            If (.GAStyle And 128) <> (gg.GAStyle And 128) Then ew = True
                            If .GAXData <> gg.GAXData Then ew = True
                            If .LimX1Str <> gg.LimX1Str Then ew = True
                            If .LimX2Str <> gg.LimX2Str Then ew = True
                            If .LogX <> gg.LogX Then ew = True
                            If ew Then pmb.Add(a, Nothing, Nothing, Nothing)
                        End If
                    End With
                Next
                If pmb.Count() <> 0 Then
                    For Each a In pmb
                        With a
                            If .MinY() = gg.MinY() And .MaxY() = gg.MaxY() AndAlso Not (.MaxX() < gg.MinX() Or gg.MaxX() < .MinX()) Then
                                ' The new style keeps the neighbour's low seven bits with gg's
                                ' lowest bit, plus gg's bit 128; any of the neighbour's bits above
                                ' 128 are not kept. Example: neighbour 4, gg 3 | 128 gives 5 Or
                                ' 128 = 133.
                                .GAStyle = (2 * ((.GAStyle And 127) \ 2) + (gg.GAStyle And 127) Mod 2) Or (gg.GAStyle And 128)
                                .GAYData = gg.GAYData
                                .LimY1Str = gg.LimY1Str
                                .LimY2Str = gg.LimY2Str
                                .LogY = gg.LogY
                            End If
                            If .MinX() = gg.MinX() And .MaxX() = gg.MaxX() AndAlso Not (.MaxY() < gg.MinY() Or gg.MaxY() < .MinY()) Then
                                .GAStyle = (2 * ((.GAStyle And 127) \ 2) + (gg.GAStyle And 127) Mod 2) Or (gg.GAStyle And 128)
                                .GAXData = gg.GAXData
                                .LimX1Str = gg.LimX1Str
                                .LimX2Str = gg.LimX2Str
                                .LogX = gg.LogX
                            End If
                        End With
                    Next
                    ' Each changed neighbour is rebuilt with bNoRecursive = True, so its own
                    ' redraw does not push settings on to further groups.
                    For Each a In pmb
                        UpdateGraphAxis(a, True)
                    Next
                End If
            End If
        End If
    End Sub
End Module
