' Draws a text table onto a device context and provides helpers that append scaled points to
' growable coordinate arrays. RenderTable reads style fields from XFuncStr and optional row/column
' counts and widths from YFuncStr. It splits Caption into row strings at <TMID, <BH or <BR tags,
' then builds cumulative column and row edges. It paints fills, LoopStr highlight rectangles and
' cell text through a separate string figure. Grid, partition and border lines are drawn last
' through one reused line figure, so later layers cover earlier ones. The CP helpers are not
' called by RenderTable.
Partial Class MfMake

    ''' <summary>
    ''' Swaps which data value feeds the page x and y coordinates in CPAddData.
    ''' </summary>
    Public ExchangeXY As Boolean
    ''' <summary>
    ''' Passed with RenderOffsetY to both helper figures in RenderTable, so every table part shares
    ''' this figure's offset.
    ''' </summary>
    Public RenderOffsetX!

    ''' <summary>
    ''' RenderTable sets this on its text helper from the table's TextBaseline field.
    ''' </summary>
    Public FontBaseline!

    ''' <summary>
    ''' Only element 0 is read here, as the page origin added to every scaled x coordinate in
    ''' CPAddData.
    ''' </summary>
    Private dx!()            ' auxiliary arrays for x- y- coord.
    ''' <summary>
    ''' Subtracted from the x data value, or from its natural log, before scaling; with ExchangeXY
    ''' it applies to the value that becomes the page y coordinate.
    ''' </summary>
    Private fxMin!

    ''' <summary>
    ''' When the figure is closed, copies the last stored point (index zdn-1) into zdxc/zdyc;
    ''' otherwise they keep their values.
    ''' </summary>
    Private Sub CPStoreClosePoint(ByRef zdxc!, ByRef zdyc!,
                                  ByRef zdx!(), ByRef zdy!(), zdn%)
        If ThisClosed() Then zdxc = zdx(zdn - 1) : zdyc = zdy(zdn - 1)
    End Sub

    ''' <summary>
    ''' Appends one point mapped to page units as origin plus scale times (value minus minimum);
    ''' e.g. dx(0)=10, kx=2, xdbl=5, fxMin=1 with LogX off gives zdx=18.
    ''' </summary>
    Private Sub CPAddData(ByRef zdx!(), ByRef zdy!(), ByRef zdn%, kx!, ky!, xdbl#, ydbl#)
        ' zdn is count of zdx()/zdy() containing information, and after-inc.
        If zdn Mod BIN100 = 0 Then
            ReDim Preserve zdx(zdn + BIN99)
            ReDim Preserve zdy(zdn + BIN99)
        End If

        ' With ExchangeXY, ydbl becomes page x and xdbl page y; LogX/LogY still choose the log per
        ' page axis, while each minimum stays with its own data value.
        If ExchangeXY Then
            If LogX Then zdx(zdn) = dx(0) + kx * (Math.Log(ydbl) - fyMin) Else zdx(zdn) = dx(0) + kx * (ydbl - fyMin)
            If LogY Then zdy(zdn) = dy(0) + ky * (Math.Log(xdbl) - fxMin) Else zdy(zdn) = dy(0) + ky * (xdbl - fxMin)
        Else
            If LogX Then zdx(zdn) = dx(0) + kx * (Math.Log(xdbl) - fxMin) Else zdx(zdn) = dx(0) + kx * (xdbl - fxMin)
            If LogY Then zdy(zdn) = dy(0) + ky * (Math.Log(ydbl) - fyMin) Else zdy(zdn) = dy(0) + ky * (ydbl - fyMin)
        End If

        ' Post-increment keeps zdn equal to the count of filled slots, which the growth test
        ' depends on.
        zdn += 1
    End Sub

    ''' <summary>
    ''' Repeats the last stored point once, growing with the same block rule as CPAddData; on an
    ''' empty list nothing is added, yet bDupOk is still set True.
    ''' </summary>
    Private Sub CPDuplicateData(
                    ByRef zdx!(), ByRef zdy!(), ByRef zdn%, ByRef bDupOk As Boolean)
        If zdn > 0 Then
            If zdn Mod BIN100 = 0 Then ReDim Preserve zdx(zdn + BIN99) : ReDim Preserve zdy(zdn + BIN99)
            zdx(zdn) = zdx(zdn - 1) : zdy(zdn) = zdy(zdn - 1) ' Note "-1"
            zdn += 1
        End If
        bDupOk = True
    End Sub

    Private Sub RenderTable(ByVal phdc%)
        Dim rows As New List(Of TableRow)
        Dim zdn%, bf$, sp$, i%, k%, cn%

        Dim xmin!, xmax!
        Dim bXAxis As Boolean, XAxisColor%, XAxisWidth!, XAxisLineType%, XAxisPitch%
        Dim bYAxis As Boolean, YAxisColor%, YAxisWidth!, YAxisLineType%, YAxisPitch%
        Dim bGridX As Boolean, GridXColor%, GridXWidth!, GridXLineType%, GridXPitch%
        Dim bGridY As Boolean, GridYColor%, GridYWidth!, GridYLineType%, GridYPitch%
        Dim bPartitionX As Boolean, PartitionXColor%, PartitionXWidth!, PartitionXLineType%, PartitionXPitch%
        Dim bPartitionY As Boolean, PartitionYColor%, PartitionYWidth!, PartitionYLineType%, PartitionYPitch%
        Dim TableFillColor%, CornerFillColor%, HeadRowFillColor%, HeadColFillColor%
        Dim bHeadRowHeight As Boolean, bHeadColWidth As Boolean, HeadRowHeight!, HeadColWidth!
        Dim TextBaseline!, deltaXa%, nMaxRows%
        Dim bReserved As Boolean, nReserved1%, nReserved2%
        Dim irc%
        Dim arr1$()
        Dim dblXPoint!(), dblYPoint!(), dblXPointX!(), dblYPointX!()

        ' 46 slots so fields 0..45 can be read even when XFuncStr supplies fewer; unfilled slots
        ' stay Nothing.
        Dim arr$(45)                            ' 29 + 11 + 6
        Dim arrIn$() = Split(XFuncStr, "|")
        For i = 0 To UBound(arrIn) : arr(i) = arrIn(i) : Next

        ' xmin and xmax serve as the default column width and default row height, as the layout
        ' loops below show, not as data range limits.
        xmin = Val(arr(0)) : xmax = Val(arr(1))
        bXAxis = Val(arr(2)) = 1 : XAxisColor = Val(arr(3)) : XAxisWidth = Val(arr(4))
        bYAxis = Val(arr(5)) = 1 : YAxisColor = Val(arr(6)) : YAxisWidth = Val(arr(7))
        TableFillColor = Val(arr(8)) : CornerFillColor = Val(arr(9))
        bGridX = Val(arr(10)) = 1 : GridXColor = Val(arr(11)) : GridXWidth = Val(arr(12))
        bGridY = Val(arr(13)) = 1 : GridYColor = Val(arr(14)) : GridYWidth = Val(arr(15))
        bPartitionX = Val(arr(16)) = 1 : PartitionXColor = Val(arr(17)) : PartitionXWidth = Val(arr(18))
        HeadRowFillColor = Val(arr(19))
        bPartitionY = Val(arr(20)) = 1 : PartitionYColor = Val(arr(21)) : PartitionYWidth = Val(arr(22))
        HeadColFillColor = Val(arr(23))
        TextBaseline = Val(arr(24))
        nReserved1 = Val(arr(25)) : nReserved2 = Val(arr(26))
        XAxisLineType = Val(arr(27)) : YAxisLineType = Val(arr(28)) : GridXLineType = Val(arr(29))
        GridYLineType = Val(arr(30)) : PartitionXLineType = Val(arr(31)) : PartitionYLineType = Val(arr(32))
        XAxisPitch = Val(arr(33)) : YAxisPitch = Val(arr(34)) : GridXPitch = Val(arr(35))
        GridYPitch = Val(arr(36)) : PartitionXPitch = Val(arr(37)) : PartitionYPitch = Val(arr(38))
        ' Header sizes apply when their flag is non-zero, unlike the line flags above, which must
        ' equal exactly 1.
        bHeadRowHeight = Val(arr(39)) <> 0 : HeadRowHeight = Val(arr(40))
        bHeadColWidth = Val(arr(41)) <> 0 : HeadColWidth = Val(arr(42))
        ' deltaXa is the horizontal inset on both sides of each cell's text box and also enters
        ' the visible-column test.
        deltaXa = Val(arr(43))
        bReserved = Val(arr(44)) = 1
        nMaxRows = Val(arr(45))

        ' YFuncStr format:
        ' nrow|ncol|colwidth|colwidth|...
        Dim nYUb% = -1, yyn%, xxn%
        ' With an empty YFuncStr the counts stay 0 and nYUb -1, so counts are inferred from the
        ' caption and all widths use defaults.
        If Len(YFuncStr) Then
            arr1 = Split(YFuncStr, "|")
            nYUb = UBound(arr1)
            yyn = arr1(0)
            xxn = arr1(1)
        End If
        ' A zero row cap falls back to GreaterL of the declared row count plus 10 and BIN100.
        If nMaxRows = 0 Then nMaxRows = GreaterL(yyn + 10, BIN100)

        bf = Trim$(Caption)
        ' InStr is 1-based, so Mid from zdn+7 keeps only the text after the seven-character
        ' <TABLE> tag; without the tag the whole caption is used.
        zdn = InStr(bf, "<TABLE>")
        If zdn Then bf = Mid$(bf, zdn + 7)
        ' Position tags become their STR forms so the column inference below, which counts STR
        ' tags, sees both kinds.
        bf = Replace(bf, "<LPOS ", "<LSTR ")
        bf = Replace(bf, "<CPOS ", "<CSTR ")
        bf = Replace(bf, "<RPOS ", "<RSTR ")

        ' p1 and p2 are 1-based; searching from 0-based index p2 resumes one character past the
        ' last match, and on the first pass skips a <TMID at index 0, so the first row keeps that
        ' tag instead of yielding an empty chunk.
        Dim p1% = 1, p2%
        p2 = 1
        Do
            p2 = bf.IndexOf("<TMID", p2, StringComparison.Ordinal) + 1
            If 0 = p2 Then
                ' At the end the remainder from p1 becomes the last row when any tag was seen, cut
                ' just after the last ']' followed by '<'; with no such pair the row is empty.
                If rows.Count > 0 OrElse bf.IndexOf("<TMID", StringComparison.Ordinal) >= 0 Then sp = bf.Substring(p1 - 1) : rows.Add(New TableRow With {.Row = sp.Substring(0, sp.LastIndexOf("]<") + 1)})  ' substring of all
                Exit Do
            End If
            ' bf(p2+4) is the character right after <TMID, so only <TMID followed by '+', space or
            ' '>' splits; other matches are passed over and the search resumes after them.
            If 0 <= "+ >".IndexOf(bf(p2 + 4)) Then                                                  ' "dT<TMID 2> abc"
                ' The chunk runs from p1 to just before this tag, so each later row starts with
                ' its own <TMID while the first holds any text before the first tag.
                sp = bf.Substring(p1 - 1, p2 - p1)                                 ' "dT<TMID 2> abc" with dT if exist
                rows.Add(New TableRow With {.Row = sp.Substring(0, sp.LastIndexOf("]<") + 1)})
                ' The cap is checked after adding, so up to nMaxRows+1 rows are collected.
                If rows.Count > nMaxRows Then Exit Do
                p1 = p2                                                            ' next start with <TMID ...
            End If
        Loop

        ' Without <TMID rows, split on <BH tags, then on <BR>; in both cases text after the last
        ' tag is not added as a row.
        If rows.Count = 0 Then ' str row

            p1 = 1
            p2 = 0
            Do While True
                p2 = InStr(p2 + 1, bf, "<BH", CompareMethod.Binary)
                If p2 = 0 Then Exit Do
                Select Case Mid$(bf, p2 + 3, 1)
                    Case ">", "+"
                        ' "doefdfaskfCamb<BH>" or "<BH++>12345"
                        rows.Add(New TableRow With {.Row = Mid$(bf, p1, p2 - p1)})
                        If rows.Count > nMaxRows Then Exit Do
                        ' The next row starts after the first '>' from the tag on, dropping the
                        ' tag; e.g. '<BH++>12345' resumes at '1'.
                        p1 = InStr(p2, bf, ">") + 1
                End Select
            Loop

            If rows.Count = 0 Then

                p1 = 1
                p2 = 0
                Do While True
                    p2 = InStr(p2 + 1, bf, "<BR>", CompareMethod.Binary)
                    If p2 = 0 Then Exit Do
                    rows.Add(New TableRow With {.Row = Mid$(bf, p1, p2 - p1)})
                    If rows.Count > nMaxRows Then Exit Do
                    ' Skips the four characters of <BR>.
                    p1 = p2 + 4
                Loop

            End If

        End If

        ' Row count defaults to the rows found; with none there is nothing to draw.
        If yyn = 0 Then yyn = rows.Count : If yyn = 0 Then Exit Sub

        If xxn = 0 Then
            ' infer column number
            bf = rows(0).Row
            k = 0
            Do
                ' k is the 1-based position of 'STR '; reused as a 0-based start it resumes one
                ' past the match. k<=2 means not found or no room for a two-character prefix.
                k = 1 + bf.IndexOf("STR ", k, StringComparison.Ordinal)
                If k <= 2 Then Exit Do
                ' The two characters before 'S' are at 0-based k-3 and k-2; e.g. '<LSTR x>' gives
                ' k=3 and prefix '<L', counted as one column.
                sp = bf.Substring(k - 3, 2)
                If sp = "<L" OrElse sp = "<C" OrElse sp = "<R" Then xxn += 1
            Loop
            If xxn = 0 Then Exit Sub
        End If

        ' Widths go in dblXPoint and cumulative left edges in dblYPoint, which has xxn+1 entries
        ' starting at 0; e.g. widths 30,50,50 give edges 0,30,80,130.
        ReDim dblXPoint(xxn), dblYPoint(xxn)
        ' set dblXPoint()
        For i = 0 To xxn - 1 : dblXPoint(i) = xmin : Next
        If bHeadColWidth Then dblXPoint(0) = HeadColWidth
        ' Widths from YFuncStr start at field 2 and override defaults, including the header column
        ' width set just above.
        If nYUb > 0 Then
            For k = 0 To xxn - 1
                If 2 + k <= nYUb Then
                    dblXPoint(k) = CSng(arr1(2 + k))
                End If
            Next
        End If

        ' cumulation
        For i = 1 To xxn
            dblYPoint(i) = dblYPoint(i - 1) + dblXPoint(i - 1)
        Next

        ' Rows use the same scheme: heights default to xmax, top edges accumulate in dblYPointX,
        ' and dblYPointX(yyn) is the total height.
        ReDim dblXPointX(yyn), dblYPointX(yyn)
        ' set dblXPointX()
        For i = 0 To yyn - 1 : dblXPointX(i) = xmax : Next
        If bHeadRowHeight Then dblXPointX(0) = HeadRowHeight

        ' cumulation
        For i = 1 To yyn
            dblYPointX(i) = dblYPointX(i - 1) + dblXPointX(i - 1)
        Next

        '////////////////////
        ' SecondPhase
        '////////////////////

        Dim goMfMake As New MfMake
        ' goMfMake is a line figure reused for every fill and line below; only its style and data
        ' change between Render calls, which all share tmXY, tmTypes and nXYn.
        CopyStyle(goMfMake, Me)
        goMfMake.LineWidth = 1
        goMfMake.SetRenderOffset(RenderOffsetX, RenderOffsetY)
        goMfMake.FigType = FigTypeConstants.FIG_LINE
        Dim tmXY As Single(,) = Nothing
        Dim tmTypes As Byte() = Nothing
        Dim nXYn% = 0
        ' Fills are painted as whole table, header column, header row, then corner, so each later
        ' fill covers its overlap with earlier ones; a negative color skips that fill.
        If TableFillColor >= 0 Then
            goMfMake.LineColor = TableFillColor
            goMfMake.LineStyle = LineStyleConstants.Solid
            goMfMake.FillColor = TableFillColor
            goMfMake.FillStyle = FillStyleConstants.FSSolid
            goMfMake.SetDiagonal(MinX(), MinY(), MinX() + dblYPoint(xxn), MinY() + dblYPointX(yyn), False)
            goMfMake.CloseData()
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
        End If

        If HeadColFillColor >= 0 Then
            goMfMake.LineColor = HeadColFillColor
            goMfMake.LineStyle = LineStyleConstants.Solid
            goMfMake.FillColor = HeadColFillColor
            goMfMake.FillStyle = FillStyleConstants.FSSolid
            goMfMake.SetDiagonal(MinX(), MinY(), MinX() + dblYPoint(1), MinY() + dblYPointX(yyn), False)
            goMfMake.CloseData()
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
        End If

        If HeadRowFillColor >= 0 Then
            goMfMake.LineColor = HeadRowFillColor
            goMfMake.LineStyle = LineStyleConstants.Solid
            goMfMake.FillColor = HeadRowFillColor
            goMfMake.FillStyle = FillStyleConstants.FSSolid
            goMfMake.SetDiagonal(MinX(), MinY(), MinX() + dblYPoint(xxn), MinY() + dblYPointX(1), False)
            goMfMake.CloseData()
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
        End If

        If CornerFillColor >= 0 Then
            goMfMake.LineColor = CornerFillColor
            goMfMake.LineStyle = LineStyleConstants.Solid
            goMfMake.FillColor = CornerFillColor
            goMfMake.FillStyle = FillStyleConstants.FSSolid
            goMfMake.SetDiagonal(MinX(), MinY(), MinX() + dblYPoint(1), MinY() + dblYPointX(1), False)
            goMfMake.CloseData()
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
        End If

        ' Each \brk\ entry is col1|row1|col2|row2|color, filling the rectangle between those
        ' column and row edges over the fills but under text and lines.
        If Len(LoopStr) Then
            Dim arrLoop$(), gf%, brk$, nCol1%, nRow1%, nCol2%, nRow2%, hyColor%
            arrLoop = Split(LoopStr, "\brk\")
            For gf = 0 To UBound(arrLoop)
                brk = arrLoop(gf)
                If Len(brk) Then
                    Dim lArr$()
                    lArr = Split(brk, "|")
                    nCol1 = Val(lArr(0)) : nRow1 = Val(lArr(1)) : nCol2 = Val(lArr(2)) : nRow2 = Val(lArr(3)) : hyColor = ColorByName(lArr(4))
                End If

                ' Invisible outline so only the fill shows.
                goMfMake.LineStyle = LineStyleConstants.Invisible
                goMfMake.FillColor = hyColor
                goMfMake.FillStyle = FillStyleConstants.FSSolid

                goMfMake.SetDiagonal(MinX() + dblYPoint(nCol1), MinY() + dblYPointX(nRow1), MinX() + dblYPoint(nCol2), MinY() + dblYPointX(nRow2), False)
                goMfMake.CloseData()
                goMfMake.CalcPoints(False)
                goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
            Next

        End If

        ' Column
        i = 0
        ' Counts columns whose left edge plus deltaXa stays on the canvas; e.g. edges 0,30,80,130,
        ' MinX 0, deltaXa 5 and width 60 stop at i=2, so only two columns get text.
        Do While MinX() + dblYPoint(i) + deltaXa <= CanvasWidth
            i += 1
            If i > xxn Then Exit Do
        Loop
        If i > xxn Then i = xxn
        irc = i
        ' Cells of each row are parsed concurrently before drawing; each iteration writes only
        ' into the row it receives, reads irc, and stores just the first irc cells.
        Parallel.ForEach(rows, Sub(row)
                                   Dim j%, gf%, mp$()

                                   mp = row.Cells()
                                   gf = irc - 1
                                   For j = 0 To gf
                                       row.Cell(j) = mp(j)
                                   Next
                               End Sub)

        Dim objFunTemp As New MfMake, bRectHoriMaskB As Boolean
        Dim sPosX As Single, sPosY As Single
        ' objFunTemp is a separate string figure for cell text, carrying the page, render offset,
        ' font style and the table's baseline.
        objFunTemp.PageObject = Me.PageObject
        objFunTemp.SetRenderOffset(RenderOffsetX, RenderOffsetY)
        objFunTemp.FigType = FigTypeConstants.FIG_FUNDAMENTAL
        objFunTemp.FundType = "string"
        objFunTemp.FontBaseline = TextBaseline

        CopyFontStyle(objFunTemp, Me)

        Dim tRow As TableRow
        For k = 0 To yyn - 1 ' the number of table rows
            tRow = rows(k)
            For i = 0 To irc - 1

                ' tRow(i) is the row's default property; only cells it reports true are drawn.
                If tRow(i) Then

                    objFunTemp.Caption = tRow.Cell(i)
                    objFunTemp.TextAlign = tRow.Align(i)
                    objFunTemp.FontBold = tRow.Bold(i)
                    objFunTemp.FontItalic = tRow.Italic(i)
                    objFunTemp.TextColor = tRow.Color(i)
                    ' The cell box spans column edges i and i+1, inset by deltaXa on each side,
                    ' and row edges k and k+1.
                    objFunTemp.SetDiagonal(MinX() + dblYPoint(i) + deltaXa, MinY() + dblYPointX(k), MinX() + dblYPoint(i + 1) - deltaXa, MinY() + dblYPointX(k + 1), False)
                    objFunTemp.CalcPoints(False)
                    ' bRectHoriMaskB marks an active cell clip: it persists across consecutive
                    ' clipped cells, is reset when an unclipped cell follows, and is reset after
                    ' each text for EPS output.
                    If pubClipCell AndAlso tRow.DoClip(i) Then
                        objFunTemp.DrawRect(phdc, pubRenderScaling, -2000, False, 0)
                        bRectHoriMaskB = True
                    ElseIf bRectHoriMaskB Then
                        TryResetClip(phdc)
                        bRectHoriMaskB = False
                    End If
                    objFunTemp.RenderText(phdc)
                    If bRectHoriMaskB AndAlso fidEPS Then TryResetClip(phdc) : bRectHoriMaskB = False

                End If
            Next

            ' Tests the top of the last cell box set, which comes from this row only if one of its
            ' cells was drawn.
            If objFunTemp.MinY() > CanvasHeight Then Exit For

        Next

        ' Releases a clip left active by the last cell.
        If bRectHoriMaskB Then TryResetClip(phdc)

        ' Lines are drawn after text, grid first, then partitions, then borders, so later lines
        ' sit on top.
        If bGridY Then
            goMfMake.LineColor = GridYColor
            goMfMake.LineWidth = GridYWidth
            goMfMake.LineStyle = GridYLineType
            goMfMake.LinePitch = GridYPitch

            ' Interior vertical lines start at edge 1, or at edge 2 when the partition takes edge
            ' 1; outer edges are left to the borders.
            k = 1 : If bPartitionY Then k = 2
            For i = k To xxn - 1
                sPosX = MinX() + dblYPoint(i)
                If sPosX > CanvasWidth Then Exit For
                goMfMake.ClearData()
                goMfMake.AddData(sPosX, MinY())
                goMfMake.AddData(sPosX, MinY() + dblYPointX(yyn))
                goMfMake.CalcPoints(False)
                goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
            Next

        End If

        ' The partition sits on the first column edge, separating the header column.
        If bPartitionY Then
            sPosX = MinX() + dblYPoint(1)
            goMfMake.LineColor = PartitionYColor
            goMfMake.LineWidth = PartitionYWidth
            goMfMake.LineStyle = PartitionYLineType
            goMfMake.LinePitch = PartitionYPitch
            goMfMake.ClearData()
            goMfMake.AddData(sPosX, MinY())
            goMfMake.AddData(sPosX, MinY() + dblYPointX(yyn))
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
        End If

        If bGridX Then
            goMfMake.LineColor = GridXColor
            goMfMake.LineWidth = GridXWidth
            goMfMake.LineStyle = GridXLineType
            goMfMake.LinePitch = GridXPitch
            k = 1 : If bPartitionX Then k = 2
            cn = yyn

            ' Horizontal grid lines stop at the row cap, matching the limit used when collecting
            ' rows.
            If cn > nMaxRows + 1 Then cn = nMaxRows + 1

            For i = k To cn - 1
                sPosY = MinY() + dblYPointX(i)
                If sPosY > CanvasHeight Then Exit For
                goMfMake.ClearData()
                goMfMake.AddData(MinX(), sPosY)
                goMfMake.AddData(MinX() + dblYPoint(xxn), sPosY)
                goMfMake.CalcPoints(False)
                goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
            Next

        End If

        ' The partition sits on the first row edge, separating the header row.
        If bPartitionX Then
            sPosY = MinY() + dblYPointX(1)
            goMfMake.LineColor = PartitionXColor
            goMfMake.LineWidth = PartitionXWidth
            goMfMake.LineStyle = PartitionXLineType
            goMfMake.LinePitch = PartitionXPitch
            goMfMake.ClearData()
            goMfMake.AddData(MinX(), sPosY)
            goMfMake.AddData(MinX() + dblYPoint(xxn), sPosY)
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
        End If

        ' The Y axis flag draws the left and right table borders; the right one only when it lies
        ' within one unit past the canvas width.
        If bYAxis Then
            goMfMake.LineColor = YAxisColor
            goMfMake.LineWidth = YAxisWidth
            goMfMake.LineStyle = YAxisLineType
            goMfMake.LinePitch = YAxisPitch
            goMfMake.ClearData()
            goMfMake.AddData(MinX(), MinY())
            goMfMake.AddData(MinX(), MinY() + dblYPointX(yyn))
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)

            sPosX = MinX() + dblYPoint(xxn)
            If sPosX <= CanvasWidth + 1 Then
                goMfMake.ClearData()
                goMfMake.AddData(sPosX, MinY())
                goMfMake.AddData(sPosX, MinY() + dblYPointX(yyn))
                goMfMake.CalcPoints(False)
                goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
            End If

        End If

        ' The X axis flag draws the top and bottom borders; the bottom one only when it lies
        ' within one unit below the canvas height.
        If bXAxis Then

            goMfMake.LineColor = XAxisColor
            goMfMake.LineWidth = XAxisWidth
            goMfMake.LineStyle = XAxisLineType
            goMfMake.LinePitch = XAxisPitch

            goMfMake.ClearData()
            goMfMake.AddData(MinX(), MinY())
            goMfMake.AddData(MinX() + dblYPoint(xxn), MinY())
            goMfMake.CalcPoints(False)
            goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)

            sPosY = MinY() + dblYPointX(yyn)
            If sPosY <= CanvasHeight + 1 Then
                goMfMake.ClearData()
                goMfMake.AddData(MinX(), sPosY)
                goMfMake.AddData(MinX() + dblYPoint(xxn), sPosY)
                goMfMake.CalcPoints(False)
                goMfMake.Render(phdc, tmXY, tmTypes, nXYn, False)
            End If

        End If

    End Sub
End Class
