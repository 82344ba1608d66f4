' Builds the markup text for a table figure from a sheet and a packed settings string, and
' supplies small helpers used by it and by other figure code. RestoreTableSub reads the settings
' and derives the column widths, optionally widening them by measuring cell text. It then appends
' fills, grid lines, header lines and frames ahead of the per-row cell markup, which is built in
' parallel. Finally it stores the result in the target figure, calls frmMain.SetUndo when
' something changed, and resizes the figure to suit its rotation. BHTag, ColorTag, Frac2 and
' LineTag format the tag fragments. The remaining routines copy graph styles, compare line
' figures, round coordinates for text output, open an edit dialog and split comma lists while
' respecting parentheses.
Imports System.Text

Partial Module modMain


    ''' <summary>
    ''' ma is the figure that receives the markup and the stored strings, and XFuncStr is the packed
    ''' settings. YFuncStr optionally holds saved column widths in the same "rows|cols|w0|w1|..."
    ''' form that this routine writes back at the end. nAlignMenu 1, 2 or 3 forces every cell's
    ''' alignment to 0, 2 or 1, and any other value leaves the alignments as they are.
    ''' </summary>
    Public Sub RestoreTableSub(ma As MfMake, XFuncStr As String, YFuncStr As String, ByRef xsht As XSheet, nAlignMenu As Integer, bNoUndo As Boolean)
        Dim hdrRatio As Single
        Dim nCols As Integer
        Dim cellText(,) As String
        Dim cellMargin As Integer
        Dim colWidth() As Single
        Dim col As Integer
        Dim totalWidth As Single
        Dim bAutoFit As Boolean
        Dim mc As New MfMake
        Dim vw1, vh1 As Integer
        Dim nDiff As Single
        Dim bSetFin As Boolean
        Dim bDrawn As Boolean
        Dim ss As String
        Dim defColWidth, rowHeight As Single
        Dim bFrameTB As Boolean
        Dim frameTBColor, frameTBStyle, frameTBPitch As Integer
        Dim frameTBWidth As Single
        Dim bFrameLR As Boolean
        Dim frameLRColor, frameLRStyle, frameLRPitch As Integer
        Dim frameLRWidth As Single
        Dim backColor, hdrCrossColor As Integer
        Dim bHGrid As Boolean
        Dim hGridColor, hGridStyle, hGridPitch As Integer
        Dim hGridWidth As Single
        Dim bVGrid As Boolean
        Dim vGridColor, vGridStyle, vGridPitch As Integer
        Dim vGridWidth As Single
        Dim IsX2NoBH1 As Boolean
        Dim hdrRowLineColor, hdrRowFillColor, hdrRowLineStyle, hdrRowLinePitch As Integer
        Dim hdrRowLineWidth As Single
        Dim IsX2NoBH2 As Boolean
        Dim hdrColLineColor, hdrColFillColor, hdrColLineStyle, hdrColLinePitch As Integer
        Dim hdrColLineWidth As Single
        Dim fontBase As Single
        Dim bFirstRowHeight As Boolean
        Dim firstRowHeight As Single
        Dim bFirstColWidth As Boolean
        Dim firstColWidth As Single
        Dim nLimY2 As Integer
        Dim nLimY2max As Integer
        Dim t1ysng As Single
        Dim hGtoL As Single
        Dim nlastY As Single
        Dim xOffset As Single
        Dim FB As Single
        Dim BL As Single
        Dim VR As Single
        Dim nRsMenu As Integer
        Dim XFuncSplit() As String
        Dim idx, ub As Integer
        Dim i, j As Integer
        Dim maxlen, xlen As Integer
        Dim maxlast, bufsplit As String
        Dim bCopy As Boolean
        Dim t1ys0 As String

        Dim xline As New System.Text.StringBuilder
        Dim yline As New System.Text.StringBuilder
        Dim zline As New System.Text.StringBuilder
        Dim wline As New System.Text.StringBuilder
        xline.Capacity = 1024
        yline.Capacity = 1024
        zline.Capacity = 1024
        wline.Capacity = 1024

        '-----------------------------------------------------
        '   横方向の拡大
        '-----------------------------------------------------
        If pubScaleDPI > 0 Then
            ' Converts between measured text width and drawing units. With pubScaleDPI 1 and
            ' pubLogPixelsY 96 the factor is 300/96 = 3.125, and with pubScaleDPI 2 it doubles to
            ' 6.25. Measured widths are divided by this value below.
            xOffset = CSng(300 * 2 ^ (pubScaleDPI - 1)) / pubLogPixelsY
        Else
            xOffset = ZoomCanvas
        End If

        '-----------------------------------------------------
        '   列数を取得
        '-----------------------------------------------------
        nCols = xsht.ColCount
        ' The sheet's row count is used throughout as the table's row count.
        nRsMenu = xsht.RowCount
        '-----------------------------------------------------
        '   パラメータ分解
        '-----------------------------------------------------
        ss = XFuncStr
        ' The fields are read in this fixed order, so the sequence itself is the format of
        ' XFuncStr. Adding, removing or reordering a read shifts every field after it.
        defColWidth = GetParamSng(ss)
        rowHeight = GetParamSng(ss)
        bFrameTB = (GetParamLng(ss) = 1)
        frameTBColor = GetParamLng(ss)
        frameTBWidth = GetParamSng(ss)
        bFrameLR = (GetParamLng(ss) = 1)
        frameLRColor = GetParamLng(ss)
        frameLRWidth = GetParamSng(ss)
        backColor = GetParamLng(ss)
        hdrCrossColor = GetParamLng(ss)
        bHGrid = (GetParamLng(ss) = 1)
        hGridColor = GetParamLng(ss)
        hGridWidth = GetParamSng(ss)
        bVGrid = (GetParamLng(ss) = 1)
        vGridColor = GetParamLng(ss)
        vGridWidth = GetParamSng(ss)
        IsX2NoBH1 = (GetParamLng(ss) = 1)
        hdrRowLineColor = GetParamLng(ss)
        hdrRowLineWidth = GetParamSng(ss)
        hdrRowFillColor = GetParamLng(ss)
        IsX2NoBH2 = (GetParamLng(ss) = 1)
        hdrColLineColor = GetParamLng(ss)
        hdrColLineWidth = GetParamSng(ss)
        hdrColFillColor = GetParamLng(ss)
        fontBase = GetParamSng(ss)
        ' These two fields are read and discarded only to keep the position of the fields that
        ' follow.
        GetParamLng(ss)
        GetParamLng(ss)
        frameTBStyle = GetParamLng(ss)
        frameLRStyle = GetParamLng(ss)
        hGridStyle = GetParamLng(ss)
        vGridStyle = GetParamLng(ss)
        hdrRowLineStyle = GetParamLng(ss)
        hdrColLineStyle = GetParamLng(ss)
        frameTBPitch = GetParamLng(ss)
        frameLRPitch = GetParamLng(ss)
        hGridPitch = GetParamLng(ss)
        vGridPitch = GetParamLng(ss)
        hdrRowLinePitch = GetParamLng(ss)
        hdrColLinePitch = GetParamLng(ss)
        bFirstRowHeight = (GetParamLng(ss) <> 0)
        firstRowHeight = GetParamSng(ss)
        bFirstColWidth = (GetParamLng(ss) <> 0)
        firstColWidth = GetParamSng(ss)
        cellMargin = GetParamLng(ss)
        ' The stored flag means "no auto-fit", so any value other than 1 enables width fitting.
        bAutoFit = Not (GetParamLng(ss) = 1)
        nLimY2 = GetParamLng(ss)
        ' A zero limit is replaced here, so later code only sees zero if GreaterL itself returns
        ' zero.
        If nLimY2 = 0 Then nLimY2 = GreaterL(C_NMAXSER, nRsMenu + 10)
        ' Heights are expressed in units of one normal row. With rowHeight 5, firstRowHeight 8 and
        ' 4 rows, hdrRatio is 1.6 and t1ysng is 3 + 1.6 = 4.6.
        If bFirstRowHeight Then
            hdrRatio = firstRowHeight / rowHeight
            t1ysng = (nRsMenu - 1) + hdrRatio
        Else
            hdrRatio = 1
            t1ysng = nRsMenu
        End If

        ' The array has nCols + 1 slots, but only indices 0 to nCols - 1 are used.
        ReDim colWidth(nCols)
        For col = 0 To nCols - 1
            colWidth(col) = defColWidth
        Next
        If bFirstColWidth Then
            colWidth(0) = firstColWidth
        End If
        '-----------------------------------------------------
        '   列幅の分解
        '-----------------------------------------------------
        If Len(YFuncStr) > 0 Then
            ' Field 1 is the number of saved widths, capped at nCols, and the widths start at
            ' field 2. For "3|2|10|12" with two columns, the widths become 10 and 12. These
            ' override both the default width and the first-column width, and auto-fit may still
            ' widen them.
            XFuncSplit = Split(YFuncStr, "|", , vbBinaryCompare)
            idx = CInt2(XFuncSplit(1))
            If idx > nCols Then idx = nCols
            ub = idx - 1
            For i = 0 To ub
                colWidth(i) = CSng(XFuncSplit(2 + i))
            Next
        End If

        ' mc is a scratch figure with ma's style and font, used only for measuring. Measuring "a"
        ' captures the font factor that later converts rowHeight into BreakHeight.
        CopyStyle(mc, ma)
        CopyFontStyle(mc, ma)
        mc.Caption = "a"
        mc.TextSize(vw1, vh1, xOffset)
        'フォント倍率を取り出す
        FB = mc.LastFontFactor
        BL = mc.LastBreakHeight

        ' Evaluation errors stay hidden while cell equations are read and rows are built, and the
        ' normal mode is set again after the With block.
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)

        ' Holds each cell's equation text, indexed by row and then column, and is shared with the
        ' row builder.
        ReDim cellText(nRsMenu - 1, nCols - 1)
        ' Because a zero limit was already replaced, only a negative limit falls back to C_NMAXSER
        ' here.
        If nLimY2 > 0 Then
            nLimY2max = nLimY2
        Else
            nLimY2max = C_NMAXSER
        End If

        With xsht
            For col = 0 To nCols - 1
                For j = 0 To nRsMenu - 1
                    cellText(j, col) = .CellTextEqu(j, col)
                Next
            Next

            ' Each column scans its rows up to nLimY2max and measures only a cell whose length is
            ' at least the longest seen so far. Length is counted in Shift_JIS bytes, so a
            ' full-width character counts as two. Ties are measured again, so a later cell of
            ' equal length can still widen the column. Widths only grow: for example, 300 measured
            ' divided by 3.125, plus 2 × a margin of 2, gives 100.
            If bAutoFit Then
                For col = 0 To nCols - 1
                    maxlen = 0
                    maxlast = ""
                    For j = 0 To nRsMenu - 1
                        If j <= nLimY2max AndAlso Not String.IsNullOrEmpty(cellText(j, col)) Then
                            xlen = Encoding.GetEncoding("Shift_JIS").GetByteCount(cellText(j, col))
                            If xlen >= maxlen Then
                                maxlen = xlen
                                bCopy = False
                                ' The scratch font follows the cell's bold and italic state and
                                ' otherwise falls back to ma's. bCopy forces a new measurement
                                ' when only the style changed and the text is the same as last
                                ' time.
                                If .CellBold(j, col) Then
                                    If Not mc.FontBold Then
                                        mc.FontBold = True
                                        bCopy = True
                                    End If
                                Else
                                    If mc.FontBold <> ma.FontBold Then
                                        mc.FontBold = ma.FontBold
                                        bCopy = True
                                    End If
                                End If
                                If .CellItalic(j, col) Then
                                    If Not mc.FontItalic Then
                                        mc.FontItalic = True
                                        bCopy = True
                                    End If
                                Else
                                    If mc.FontItalic <> ma.FontItalic Then
                                        mc.FontItalic = ma.FontItalic
                                        bCopy = True
                                    End If
                                End If
                                If bCopy OrElse maxlast <> cellText(j, col) Then
                                    maxlast = cellText(j, col)
                                    ' Only the text before an embedded "<EQU " is measured.
                                    i = maxlast.IndexOf("<EQU ", StringComparison.Ordinal)
                                    If i >= 0 Then
                                        bufsplit = maxlast.Substring(0, i)
                                    Else
                                        bufsplit = maxlast
                                    End If
                                    ' Numeric text is passed through Single so its width matches
                                    ' the shortened display form; "0.1000000" is measured as
                                    ' "0.1".
                                    If pubTableFormatSingle AndAlso IsNumeric(bufsplit) Then
                                        bufsplit = CStr(CSng(bufsplit))
                                    End If
                                    mc.Caption = bufsplit
                                    mc.TextSize(vw1, vh1, xOffset)

                                    nDiff = vw1 / xOffset + 2 * cellMargin
                                    If nDiff > colWidth(col) Then
                                        colWidth(col) = nDiff
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End With

        ' Builds the "rows|cols|widths" string that is stored as YFuncStr and read again at the
        ' top on the next call. The same loop sums the total width.
        t1ys0 = CStr(nRsMenu) & "|" & CStr(nCols)
        totalWidth = 0
        For col = 0 To nCols - 1
            totalWidth = totalWidth + colWidth(col)
            t1ys0 = t1ys0 & "|" & CStr(colWidth(col))
        Next
        '-----------------------------------------------------
        '   塗りつぶし
        '-----------------------------------------------------
        xline.Clear()
        yline.Clear()
        ' A negative color means no fill. The fills are appended in order: background, header
        ' column, header row, then the header cross cell.
        If backColor >= 0 Then
            xline.Append("<PUSH>" + BHTag(t1ysng) + "<LSTR " + Frac2(totalWidth) + ">" & ColorTag(backColor) & "<GFILL ,,0>" & BHTag(-t1ysng))
        End If
        If IsX2NoBH2 AndAlso hdrColFillColor >= 0 Then
            xline.Append("<PUSH>" + BHTag(t1ysng) + "<LSTR " + Frac2(colWidth(0)) + ">" & ColorTag(hdrColFillColor) & "<GFILL ,,0>" & BHTag(-t1ysng))
        End If
        If IsX2NoBH1 AndAlso hdrRowFillColor >= 0 Then
            xline.Append("<PUSH>" + BHTag(hdrRatio) + "<LSTR " + Frac2(totalWidth) + ">" & ColorTag(hdrRowFillColor) & "<GFILL ,,0>" & BHTag(-hdrRatio))
        End If
        If IsX2NoBH1 Then
            If IsX2NoBH2 AndAlso hdrCrossColor >= 0 Then
                xline.Append("<PUSH>" + BHTag(hdrRatio) + "<LSTR " + Frac2(colWidth(0)) + ">" & ColorTag(hdrCrossColor) & "<GFILL ,,0>" & BHTag(-hdrRatio))
            End If
        End If
        '-----------------------------------------------------
        '   グリッドx
        '-----------------------------------------------------
        If bHGrid AndAlso hGridColor >= 0 AndAlso hGridWidth > 0 Then
            ' Starts one header height down, then advances one row per boundary: hdrRatio +
            ' (nRsMenu - 1) equals t1ysng, so the closing BHTag(-t1ysng) returns to the top. The
            ' first boundary is only advanced over when the header row has its own line. The color
            ' tag is emitted only with the first drawn line. That first line is drawn whatever
            ' nLimY2 is, but later boundaries past nLimY2 are skipped.
            yline.Append(BHTag(hdrRatio))
            bSetFin = False
            For j = 1 To nRsMenu - 1
                If j > 1 Or Not IsX2NoBH1 Or hdrRowLineColor = -1 Then
                    If Not bSetFin Then
                        yline.Append(ColorTag(hGridColor) & "<PUSH><LSTR " + Frac2(totalWidth) + ">" + LineTag(hGridWidth, hGridStyle, hGridPitch) & "<BH>")
                        bSetFin = True
                    Else
                        If j <= nLimY2 Then
                            yline.Append("<PUSH><LSTR " + Frac2(totalWidth) + ">" + LineTag(hGridWidth, hGridStyle, hGridPitch) & "<BH>")
                        Else
                            yline.Append("<BH>")
                        End If
                    End If
                Else
                    yline.Append("<BH>")
                End If
            Next
            xline.Append(yline.ToString & BHTag(-t1ysng))
        End If
        '-----------------------------------------------------
        '   グリッドy
        '-----------------------------------------------------
        If bVGrid AndAlso vGridColor >= 0 AndAlso vGridWidth > 0 Then
            ' The first loop pushes each internal column boundary from left to right and leaves
            ' nlastY at the rightmost one. The second loop walks back from right to left, drawing
            ' the full-height line at each boundary. With widths 10, 12 and 8, the lines are at 22
            ' and then 10. The boundary after column 0 gets "<POP>" instead when the header column
            ' has its own line.
            yline.Clear()
            nlastY = 0
            For col = 1 To nCols - 1
                nlastY = nlastY + colWidth(col - 1)
                yline.Append("<LSTR " + Frac2(nlastY) & ">" & "<PUSH>")
            Next
            yline.Append(BHTag(t1ysng))
            bSetFin = False
            For col = nCols - 1 To 1 Step -1
                If col > 1 Or Not IsX2NoBH2 Or hdrColLineColor = -1 Then
                    If Not bSetFin Then
                        yline.Append(ColorTag(vGridColor) & "<LSTR " + Frac2(nlastY) & ">" & LineTag(vGridWidth, vGridStyle, vGridPitch))
                        bSetFin = True
                    Else
                        yline.Append("<LSTR " + Frac2(nlastY) & ">" & LineTag(vGridWidth, vGridStyle, vGridPitch))
                    End If
                Else
                    yline.Append("<POP>")
                End If
                nlastY = nlastY - colWidth(col - 1)
            Next
            xline.Append(yline.ToString & BHTag(-t1ysng))
            bDrawn = True
        End If

        '-----------------------------------------------------
        '   上下アンダーライン
        '-----------------------------------------------------
        If IsX2NoBH1 AndAlso hdrRowLineColor >= 0 AndAlso hdrRowLineWidth > 0 Then
            ' The header-row line lies at depth hdrRatio across the full width, and the
            ' header-column line lies at x = colWidth(0) down the full height.
            xline.Append(BHTag(hdrRatio) + "<PUSH><LSTR " + Frac2(totalWidth) + ">" + ColorTag(hdrRowLineColor) + LineTag(hdrRowLineWidth, hdrRowLineStyle, hdrRowLinePitch) + BHTag(-hdrRatio))
        End If
        If IsX2NoBH2 AndAlso hdrColLineColor >= 0 AndAlso hdrColLineWidth > 0 Then
            xline.Append("<LSTR " + Frac2(colWidth(0)) + ">" + "<PUSH>" + BHTag(t1ysng) + "<LSTR " + Frac2(colWidth(0)) + ">" + ColorTag(hdrColLineColor) + LineTag(hdrColLineWidth, hdrColLineStyle, hdrColLinePitch) + BHTag(-t1ysng))
            bDrawn = True
        End If
        '-----------------------------------------------------
        '   左右枠
        '-----------------------------------------------------
        If bFrameLR AndAlso bFrameTB AndAlso frameLRColor = frameTBColor AndAlso frameLRWidth = frameTBWidth AndAlso frameTBStyle = 0 AndAlso frameLRStyle = 0 Then
            ' One box replaces the four separate lines only when both frames are on with the same
            ' color and width and both styles are solid. Pitch need not match, because LineTag
            ' ignores pitch when the style is 0.
            xline.Append(ColorTag(frameLRColor) & "<PUSH>" & BHTag(t1ysng) & "<LSTR " + Frac2(totalWidth) + ">" & "<GBOX ,," & CStr(frameLRWidth) & ">" & BHTag(-t1ysng))
            bDrawn = True
        Else
            If bFrameLR Then
                xline.Append(ColorTag(frameLRColor) & "<PUSH>" & "<LSTR " + Frac2(totalWidth) + ">" & "<PUSH>" & BHTag(t1ysng) & "<LSTR " + Frac2(totalWidth) + ">" & LineTag(frameLRWidth, frameLRStyle, frameLRPitch) & "<LSTR 0>" & LineTag(frameLRWidth, frameLRStyle, frameLRPitch) & BHTag(-t1ysng))
                bDrawn = True
            End If
            If bFrameTB Then
                xline.Append(ColorTag(frameTBColor) & "<PUSH>" & "<LSTR " + Frac2(totalWidth) + ">" & LineTag(frameTBWidth, frameTBStyle, frameTBPitch) & BHTag(t1ysng) & "<PUSH>" & "<LSTR " + Frac2(totalWidth) + ">" & LineTag(frameTBWidth, frameTBStyle, frameTBPitch) & BHTag(-t1ysng))
                bDrawn = True
            End If
        End If
        ' A one-row table with no line, box or header-column line drawn gets an empty
        ' advance-and-return pair before the cells.
        If nRsMenu = 1 AndAlso Not bDrawn Then
            xline.Append(BHTag(hdrRatio) & " " & BHTag(-hdrRatio))
        End If
        '-----------------------------------------------------
        '   テーブル開始
        '-----------------------------------------------------
        xline.Append("</COL><TABLE>")

        With xsht
            ' This writes the alignment into the sheet itself, before the rows are built, so the
            ' row markup sees the new alignment.
            Select Case nAlignMenu
                Case 1
                    For j = 0 To nRsMenu - 1
                        For col = 0 To nCols - 1
                            .CellAlign(j, col) = 0
                        Next
                    Next
                Case 2
                    For j = 0 To nRsMenu - 1
                        For col = 0 To nCols - 1
                            .CellAlign(j, col) = 2
                        Next
                    Next
                Case 3
                    For j = 0 To nRsMenu - 1
                        For col = 0 To nCols - 1
                            .CellAlign(j, col) = 1
                        Next
                    Next
            End Select

            ' A ByRef parameter cannot be used inside a lambda, so xsht is copied to a local. Each
            ' parallel iteration writes only its own slot of xValue, and Join keeps the rows in
            ' order whatever the scheduling. Row 0 uses the header height ratio. TableRowMarkup
            ' and everything it reads must therefore tolerate concurrent calls.
            Dim xValue(nRsMenu - 1) As String
            Dim xsRows As XSheet = xsht
            Dim ColCellEqu As Func(Of Integer, String) = Function(row) TableRowMarkup(xsRows, row, cellText, colWidth, nCols, cellMargin, If(row = 0, hdrRatio, 1.0F))
            Parallel.For(0, nRsMenu, Sub(row) xValue(row) = ColCellEqu(row))
            xline.Append(Join(xValue, ""))

            ' Style lines are joined with "\brk\". The result goes to CommentStr after <, > and
            ' double quotes are escaped, while the background styles go to LoopStr unescaped.
            If .nStyle > 0 Then
                For i = 0 To .nStyle - 1
                    If i > 0 Then
                        zline.Append("\brk\")
                    End If
                    zline.Append(.cStyle(i).Line)
                Next
            End If

            If .nBkStyle > 0 Then
                For i = 0 To .nBkStyle - 1
                    If i > 0 Then
                        wline.Append("\brk\")
                    End If
                    wline.Append(.cBkStyle(i).Line)
                Next
            End If
        End With
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

        Dim LoopFuncStr1 As String = Replace(Replace(Replace(zline.ToString, "<", "\lft\"), ">", "\rgt\"), """", "\dbq\")
        Dim LoopFuncStr2 As String = wline.ToString
        Dim bDiff As Boolean
        With ma
            ' The length check is a cheap shortcut before the full text comparison. Only Caption,
            ' XFuncStr, CommentStr and LoopStr take part in change detection.
            bDiff = (.Caption.Length <> xline.Length)
            If Not bDiff Then
                bDiff = (.Caption <> xline.ToString)
            End If
            If bDiff OrElse .XFuncStr <> XFuncStr OrElse .CommentStr <> LoopFuncStr1 OrElse .LoopStr <> LoopFuncStr2 Then
                '設定データが変わっている。
                If Not bNoUndo Then
                    frmMain.SetUndo(Nothing)
                End If
            End If

            .XFuncStr = XFuncStr
            .YFuncStr = t1ys0
            .Caption = xline.ToString
            .CommentStr = LoopFuncStr1
            .LoopStr = LoopFuncStr2
            .PointStr = CStr(rowHeight)
            .DistanceStr = CStr(defColWidth)

            ' The row height is divided by the font factor measured earlier on the scratch figure.
            .BreakHeight = rowHeight / FB
            .FontBaseline = fontBase

            .LimY2Str = CStr(nLimY2)
            If bFirstRowHeight Then
                ' Table height in drawing units: with rowHeight 5, firstRowHeight 8 and 4 rows, it
                ' is 5 × 3 + 8 = 23.
                hGtoL = rowHeight * (nRsMenu - 1) + firstRowHeight
            Else
                hGtoL = rowHeight * nRsMenu
            End If
            ' Negative angles are brought up by adding 360, but angles of 360 or more are not
            ' reduced. Int truncates, so 90.5 selects the 90 case. For 90 and 270 the width and
            ' height offsets are swapped, and each case moves a different point relative to a
            ' different vertex.
            VR = .FontEscapement
            Do While VR < 0
                VR = VR + 360
            Loop
            Select Case Int(VR)
                Case 90
                    .MovePoint(1, .DataX(3) + hGtoL, .DataY(3) + totalWidth, False)
                Case 180
                    .MovePoint(0, .DataX(2) + totalWidth, .DataY(2) + hGtoL, False)
                Case 270
                    .MovePoint(3, .DataX(1) + hGtoL, .DataY(1) + totalWidth, False)
                Case Else
                    .MovePoint(2, .DataX(0) + totalWidth, .DataY(0) + hGtoL, False)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' 1 gives "&lt;BH&gt;", 1.6 gives "&lt;BH+1.6&gt;", 0 gives "&lt;BH+0&gt;" and -4.6 gives
    ''' "&lt;BH-4.6&gt;".
    ''' </summary>
    Private Function BHTag(ByVal vBH As Single) As String
        If vBH = 1 Then
            BHTag = "<BH>"
        Else
            If vBH >= 0 Then
                BHTag = "<BH+" & vBH & ">"
            Else
                BHTag = "<BH-" & (-vBH) & ">"
            End If
        End If
    End Function
    Private Function ColorTag(ByVal col As Integer) As String
        ' 255 becomes "<COL0XFF>", because Hex writes the value with no leading zeros.
        ColorTag = "<COL0X" & Hex(col) & ">"
    End Function
    Private Function Frac2(ByVal v As Single) As String
        ' If the formatted text ends in a bare decimal point, that point is removed, so whole
        ' numbers carry no trailing point.
        Frac2 = MyFormat(v, "0.##")
        If Right(Frac2, 1) = "." Then Frac2 = Left(Frac2, Len(Frac2) - 1)
    End Function
    ''' <summary>
    ''' Default fields are left out. Width 1 with style 0 gives "&lt;LINE&gt;"; width 0.5 with style
    ''' 0 gives "&lt;LINE ,,0.5&gt;"; width 1 with style 2 gives "&lt;LINE ,,,2&gt;"; width 2, style
    ''' 2, pitch 4 gives "&lt;LINE ,,2,2,4&gt;". Pitch appears only with a non-zero style.
    ''' </summary>
    Private Function LineTag(ByVal lw As Single, ByVal ls As Integer, ByVal lp As Integer) As String
        If ls = 0 Then
            If lw = 1 Then
                LineTag = "<LINE>"
            Else
                LineTag = "<LINE ,," & lw & ">"
            End If
        Else
            If lp = 0 Then
                If lw = 1 Then
                    LineTag = "<LINE ,,," & ls & ">"
                Else
                    LineTag = "<LINE ,," & lw & "," & ls & ">"
                End If
            Else
                If lw = 1 Then
                    LineTag = "<LINE ,,," & ls & "," & lp & ">"
                Else
                    LineTag = "<LINE ,," & lw & "," & ls & "," & lp & ">"
                End If
            End If
        End If
    End Function
    '===========================================================
    '概要    : 末尾の空白とCrLfを削除する
    '[引数]
    '     t : 原文
    '[戻り値]   : 処理後の文字列
    '===========================================================
    Public Function RTrimCrLf(ByVal t As String) As String
        ' RTrim removes only spaces, so the loop alternates between dropping a trailing CrLf pair
        ' and trimming spaces. "ab \r\n \r\n" becomes "ab", while a lone trailing CR or LF stays.
        t = RTrim(t)
        Do While Right(t, 2) = vbCrLf
            t = RTrim(Left(t, Len(t) - 2))
        Loop
        RTrimCrLf = t
    End Function

    Public Function Sng2Int(ByVal X As Single) As Integer
        Dim n As Integer
        ' Halves round upward: 2.5 gives 3 and -2.5 gives -2, because Int(-2.5) is -3 and the
        ' remainder is 0.5.
        n = Int(X)
        If X - n < 0.5 Then
            Sng2Int = n
        Else
            Sng2Int = n + 1
        End If
    End Function


    '===========================================================
    '棒グラフの書式をコピーする
    '[引数]
    '     bgDest : コピー先
    '     bgSrc  : コピー元
    '===========================================================
    Public Sub CopyBarGraphStyle(ByVal bgDest As MfMake, ByVal bgSrc As MfMake)
        Dim boxStyle As MfMake
        Dim lineStyle As MfMake
        Dim fontStyle As MfMake
        Dim mf As MfMake
        boxStyle = New MfMake
        lineStyle = New MfMake
        fontStyle = New MfMake
        ' Each source child overwrites the template of its kind, so the last closed figure, line
        ' or captioned child wins. If the source has no child of a kind, the dest children of that
        ' kind get a fresh MfMake's style.
        For Each mf In bgSrc.Children
            If mf.Closed Then
                CopyStyle(boxStyle, mf)
            ElseIf mf.FigType = FigTypeConstants.FIG_LINE Then
                CopyStyle(lineStyle, mf)
            ElseIf Len(mf.Caption) > 0 Then
                CopyFontStyle(fontStyle, mf)
            End If
        Next
        For Each mf In bgDest.Children
            If mf.Closed Then
                CopyStyle(mf, boxStyle)
            ElseIf mf.FigType = FigTypeConstants.FIG_LINE Then
                CopyStyle(mf, lineStyle)
            ElseIf Len(mf.Caption) > 0 Then
                CopyFontStyle(mf, fontStyle)
            End If
        Next

        bgDest.BGStyle = bgSrc.BGStyle

        ' When both LoopStr values start with "1,", the dest takes the source's first four
        ' characters and keeps the rest of its own.
        If Left(bgSrc.LoopStr, 2) = "1," AndAlso Left(bgDest.LoopStr, 2) = "1," Then
            bgDest.LoopStr = Left(bgSrc.LoopStr, 4) & Mid(bgDest.LoopStr, 5)
        End If

        ' The bar graph is rebuilt after the copied styles and settings are in place.
        UpdateBarGraph(bgDest)
    End Sub
    '===========================================================
    '概要    :連分図の書式をコピーする
    '[引数]
    '     bgDest : コピー先
    '     bgSrc  : コピー元
    '===========================================================
    Public Sub CopyBunpuStyle(ByVal bgDest As MfMake, ByVal bgSrc As MfMake)
        CopyStyle(bgDest, bgSrc)
        CopyFontStyle(bgDest, bgSrc)
        With bgDest
            .BGMark = bgSrc.BGMark
            .BGMarkPos = bgSrc.BGMarkPos
            .BGStdWidth = bgSrc.BGStdWidth
            .BGStyle = bgSrc.BGStyle
        End With
        'pubBunpuSizingをTrue=>Falseに
        pubBunpuSizing = True
        UpdateBunpuGraph(bgDest, False, 0, 0)
        pubBunpuSizing = False
    End Sub

    ''' <summary>
    ''' Two line figures match when their line settings and child counts agree. Only when each has
    ''' exactly one child are that child's properties also compared. SizeX may differ by at most 5%
    ''' of the larger value: 100 against 96 matches, and 100 against 94 does not. Two zero sizes
    ''' give NaN, which fails the &gt; test, so they match.
    ''' </summary>
    Public Function CompareVertex(ByVal mline1 As MfMake, ByVal mline2 As MfMake) As Boolean
        Dim mf1 As MfMake
        Dim mf2 As MfMake
        With mline1
            If .LineStyle <> mline2.LineStyle Then
                CompareVertex = False
                Exit Function
            End If
            If .LineWidth <> mline2.LineWidth Then
                CompareVertex = False
                Exit Function
            End If
            If .LinePitch <> mline2.LinePitch Then
                CompareVertex = False
                Exit Function
            End If
            If .LineAlphaInverse <> mline2.LineAlphaInverse Then
                CompareVertex = False
                Exit Function
            End If
            If .ChildrenCount <> mline2.ChildrenCount Then
                CompareVertex = False
                Exit Function
            End If
        End With
        If mline1.ChildrenCount <> 1 Then
            CompareVertex = True
            Exit Function
        End If

        ' Children is indexed from 1 here, so Item(1) is the single child.
        mf1 = mline1.Children.Item(1)
        mf2 = mline2.Children.Item(1)
        With mf1
            If .FigType <> mf2.FigType Then
                CompareVertex = False
                Exit Function
            End If
            If .FundType <> mf2.FundType Then
                CompareVertex = False
                Exit Function
            End If
            If .LineColor <> mf2.LineColor Then
                CompareVertex = False
                Exit Function
            End If
            If .LineStyle <> mf2.LineStyle Then
                CompareVertex = False
                Exit Function
            End If
            If .LineWidth <> mf2.LineWidth Then
                CompareVertex = False
                Exit Function
            End If
            If .FillStyle <> mf2.FillStyle Then
                CompareVertex = False
                Exit Function
            End If
            If .FillColor <> mf2.FillColor Then
                CompareVertex = False
                Exit Function
            End If
            If .FillAlpha <> mf2.FillAlpha Then
                CompareVertex = False
                Exit Function
            End If
            If .BkColor <> mf2.BkColor Then
                CompareVertex = False
                Exit Function
            End If
            If mf1.SizeX > mf2.SizeX Then
                If Math.Abs(mf1.SizeX - mf2.SizeX) / mf1.SizeX > 0.05 Then
                    CompareVertex = False
                    Exit Function
                End If
            Else
                If Math.Abs(mf1.SizeX - mf2.SizeX) / mf2.SizeX > 0.05 Then
                    CompareVertex = False
                    Exit Function
                End If
            End If
        End With
        CompareVertex = True
    End Function

    Public Sub TextOut(ByVal hdc As Integer, ByVal X As Single, ByVal Y As Single, ByVal t As String, ByVal n As Integer)
        ' Coordinates are rounded by Sng2Int before the API call, so 10.5 becomes 11.
        apiTextOutA(hdc, Sng2Int(X), Sng2Int(Y), t, n)
    End Sub
    Public Sub TextOutNum(ByVal hdc As Integer, ByVal X As Single, ByVal Y As Single, ByRef buf As Byte, ByVal n As Integer)
        apiTextOutANum(hdc, Sng2Int(X), Sng2Int(Y), buf, n)
    End Sub
    '第４引数はバイト数ではなく文字数にする
    Public Sub TextOutW(ByVal hdc As Integer, ByVal X As Single, ByVal Y As Single, ByVal wChar As String, ByVal n As Integer)
        apiTextOutW(hdc, Sng2Int(X), Sng2Int(Y), wChar, n)
    End Sub
    '************************************************************
    '   汎用エディットコントロールF2
    '   パラメータ
    '       c           :[I/ ]元のコントロール
    '       WindowTitle :[I/ ]タイトル文字列 省略可
    '       Prompt      :[I/ ]プロンプト文字列 省略可
    '************************************************************
    Public Sub ControlF2Edit(c As Control, Optional ByVal WindowTitle As String = "", Optional ByVal Prompt As String = "")
        ' When no title is given, it is taken from the parent form or the grandparent form, if one
        ' of them is a Form. Controls narrower than 200 are edited in GInputBox and updated only
        ' when frmInput.ReturnOK is set. Wider controls use frmNotePad, whose text is copied back
        ' however the dialog closes, and the notepad's own title is restored afterwards.
        Dim w As String
        If Len(WindowTitle) = 0 Then
            If TypeOf c.Parent Is Form Then
                WindowTitle = c.Parent.Text
            ElseIf TypeOf c.Parent.Parent Is Form Then
                WindowTitle = c.Parent.Parent.Text
            End If
        End If
        If Len(Prompt) = 0 Then
            Prompt = "値を入力してください。"
        End If


        If c.Size.Width < 200 Then
            w = GInputBox(Nothing, Prompt, WindowTitle, c.Text, "", "", False)
            If frmInput.ReturnOK = True Then
                c.Text = w
            End If
        Else
            CenterAlign(frmNotePad, DLG_VERTPOS.DVP_Center)
            w = frmNotePad.Text
            frmNotePad.Text = WindowTitle
            frmNotePad.TextBox1.Text = c.Text
            frmNotePad.ShowDialog()
            c.Text = frmNotePad.TextBox1.Text
            frmNotePad.Text = w
        End If
    End Sub

    ''' <summary>
    ''' Returns the text before the first comma at parenthesis depth 0, or the whole string if there
    ''' is none. "f(a,b),c" gives "f(a,b)". Quotes are not treated specially.
    ''' </summary>
    Public Function GetFirstParam(s As String) As String
        Dim i, iParen As Integer
        If String.IsNullOrEmpty(s) Then
            GetFirstParam = ""
        Else
            If s.IndexOf(",", StringComparison.Ordinal) >= 0 Then
                For i = 0 To s.Length - 1
                    If s.Chars(i) = "(" Then
                        iParen = iParen + 1
                    ElseIf s.Chars(i) = ")" Then
                        iParen = iParen - 1
                    ElseIf s.Chars(i) = "," AndAlso iParen = 0 Then
                        GetFirstParam = s.Substring(0, i)
                        Exit Function
                    End If
                Next
            End If
            GetFirstParam = s
        End If

    End Function


    ''' <summary>
    ''' Takes what follows the first top-level comma, trims leading spaces, then cuts it at the next
    ''' top-level comma. "a, f(b,c), d" gives "f(b,c)". A string with no top-level comma, such as
    ''' "f(a,b)", gives "".
    ''' </summary>
    Public Function GetSecondParam(s As String) As String
        Dim i, iParen As Integer
        If String.IsNullOrEmpty(s) Then
            GetSecondParam = ""
        ElseIf s.IndexOf(",", StringComparison.Ordinal) < 0 Then
            GetSecondParam = ""
        Else
            For i = 0 To s.Length - 1
                If s.Chars(i) = "(" Then
                    iParen = iParen + 1
                ElseIf s.Chars(i) = ")" Then
                    iParen = iParen - 1
                ElseIf s.Chars(i) = "," AndAlso iParen = 0 Then
                    GetSecondParam = GetFirstParam(s.Substring(i + 1).TrimStart())
                    Exit Function
                End If
            Next
        End If
        GetSecondParam = ""
    End Function

End Module
