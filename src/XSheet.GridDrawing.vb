' Repaints the whole visible sheet into graSheet in one pass. It first clamps the scroll origin
' (nColLeft, nRowTop) so the view never runs past the last column or row, and keeps the scroll bar
' page sizes in step. It then draws the corner box, row and column headers, and raises SelChange.
' In table mode it recalculates every formula into ce and builds background colors (cc) and
' conditional styles before the cell loop, because that loop reads all of them. Finally it paints
' each visible cell by state and mode, draws range highlights and the current-cell pointer, and
' invalidates the control.
Option Strict On
Option Explicit On
Imports System.Drawing.Imaging

Friend Partial Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Redraws everything from the current fields; it takes no arguments and returns nothing, and
    ''' callers rely on its side effects on graSheet, ce, dt and the style arrays.
    ''' </summary>
    Public Sub UpdateSheet()
        ' Until initialization has finished, the arrays and graphics used below may not exist, so
        ' painting is skipped entirely.
        If Not bInitialized Then Return
        ' Working stays True for the whole repaint and is cleared only at the very end.
        Working = True
        ' With Resume Next, any statement that raises an error is skipped and execution continues,
        ' so the method still reaches the code that restores the eval error mode and clears
        ' Working.
        On Error Resume Next

        Dim tsi As SCROLLINFO
        Dim bNotDisplay As Boolean
        Dim i, j As Integer
        Dim imin, jmin, jmax, SINFO As Integer
        Dim iCellWidth, iCellHeight As Integer
        Dim SelRect(3), LastSelRect(3) As Integer
        Dim sCellStr As String
        Dim m1 As Integer
        Dim bSelectRange As Boolean
        ' Per-cell background colors, allocated only when background styles exist; the cell loop
        ' reads it under the same nBkStyle > 0 test.
        Dim cc(,) As Integer

        ' Formula evaluation during painting must not pop up errors for each bad cell; the default
        ' mode is restored near the end.
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        ' ReDim without Preserve throws away every previous formula result, so ce only holds what
        ' this pass computes; the bounds are inclusive, giving one spare column and row.
        ReDim ce(nColCount, nRowCount)

        ' m1 counts whole columns that fit beside the index column, and the loops run 0 To m1 so a
        ' partial last column is also drawn; e.g. UserWidth 500, nIndexWidth 40, nCellWidth 64
        ' gives Int(460/64) = 7, so 8 columns are painted.
        m1 = CInt(Int((UserWidth - nIndexWidth) / nCellWidth))
        ' jmax counts whole rows that fit below the header row; e.g. UserHeight 300, nCellHeight
        ' 20 gives Int(280/20) = 14, so rows 0..14 (15 rows) are painted.
        jmax = CInt(Int((UserHeight - nCellHeight) / nCellHeight))
        ' Scroll back so the last column stays at the right edge; e.g. nColCount 10, m1 7,
        ' nColLeft 5 gives 12 > 10, so nColLeft becomes 3, and a sheet narrower than the view
        ' clamps to 0.
        If nColLeft + m1 > nColCount Then
            nColLeft = nColCount - m1
            If nColLeft < 0 Then nColLeft = 0
        End If
        ' Same clamp for rows: nRowTop is pulled back so the view ends at the last row, never
        ' below 0.
        If nRowTop + jmax > nRowCount Then
            nRowTop = nRowCount - jmax
            If nRowTop < 0 Then nRowTop = 0
        End If
        ' bSkipResize is held True only while the scroll bar info is read and written, and is
        ' lowered right after.
        bSkipResize = True
        ' The SCROLLINFO size must be set before GetScrollInfo; the same structure is reused for
        ' both bars.
        tsi.cbSize = Len(tsi)
        tsi.fMask = 10
        GetScrollInfo(Me.Handle.ToInt32, SB_HORZ, tsi)
        ' The horizontal page is the number of drawn columns (m1 + 1), while the vertical page is
        ' jmax; each bar is written only when its page actually differs.
        If tsi.nPage <> m1 + 1 Then
            tsi.nPage = m1 + 1
            SetScrollInfo(Me.Handle.ToInt32, SB_HORZ, tsi, 0)
        End If
        GetScrollInfo(Me.Handle.ToInt32, SB_VERT, tsi)
        If tsi.nPage <> jmax Then
            tsi.nPage = jmax
            SetScrollInfo(Me.Handle.ToInt32, SB_VERT, tsi, 0)
        End If
        bSkipResize = False

        ' Gray used for the grid lines, kept as an OLE integer and converted with
        ' ColorTranslator.FromOle at each use.
        Dim clr As Integer = RGB(196, 196, 196)

        ' SelRect holds left, top, right, bottom in that order, as Rectangle.FromLTRB reads it
        ' back; here it is the corner box above the row headers and left of the column headers.
        SetRect(SelRect(0), 0, 0, nIndexWidth, nCellHeight)
        graSheet.FillRectangle(SystemBrushes.Control, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))

        ' White top and left edges plus dark bottom and right edges give each header box a raised
        ' look; the same pattern repeats for every header cell.
        graSheet.DrawLine(Pens.White, SelRect(2) - 1, SelRect(1), SelRect(0), SelRect(1))
        graSheet.DrawLine(Pens.White, SelRect(0), SelRect(1), SelRect(0), SelRect(3))
        Using pn As New Pen(SystemColors.ControlDark)
            graSheet.DrawLine(pn, SelRect(0), SelRect(3), SelRect(2), SelRect(3))
            graSheet.DrawLine(pn, SelRect(2), SelRect(3) + 1, SelRect(2), SelRect(1) - 1)
        End Using

        Dim bTitle, bB, bI As Boolean
        Dim subStr, sText As String
        Dim cr As Complex

        ' LastSelRect receives the selection bounds: elements 0 and 2 are compared with column
        ' indexes and 1 and 3 with row indexes throughout this method.
        GetRange(LastSelRect(0), LastSelRect(1), LastSelRect(2), LastSelRect(3), False)

        ' While a formula is being typed in Text1, the current selection is spliced into the text
        ' as an R1C1 reference at position iEnterEqu, keeping the text after it.
        If bEnterEqu Then
            If IsStartWithEqual(sEnterEqu) AndAlso iEnterEqu > 0 Then
                subStr = Strings.Left(sEnterEqu, iEnterEqu)
                ' A reference is only inserted when the character just before the caret is a
                ' space, comma, parenthesis, operator or comparison sign, so clicking while typing
                ' an operand does not inject a reference.
                If InStr(" ,(*+-/=^<>", Strings.Right(subStr, 1)) > 0 Then
                    sText = Mid(sEnterEqu, iEnterEqu + 1)
                    If LastSelRect(0) <> LastSelRect(2) OrElse LastSelRect(1) <> LastSelRect(3) Then
                        ' nAbsoluteRef picks the style: 0 both relative, 1 both absolute
                        ' (1-based), 2 absolute row with relative column, 3 relative row with
                        ' absolute column; relative parts are offsets from the entering cell
                        ' (nEnterX, nEnterY).
                        Select Case nAbsoluteRef
                            Case 0
                                sCellStr = "R[" & CStr(LastSelRect(1) - nEnterY) & "]C[" & CStr(LastSelRect(0) - nEnterX) & "]:" & "R[" & CStr(LastSelRect(3) - nEnterY) & "]C[" & CStr(LastSelRect(2) - nEnterX) & "]"
                            Case 1
                                sCellStr = "R" & CStr(LastSelRect(1) + 1) & "C" & CStr(LastSelRect(0) + 1) & ":" & "R" & CStr(LastSelRect(3) + 1) & "C" & CStr(LastSelRect(2) + 1)
                            Case 2
                                sCellStr = "R" & CStr(LastSelRect(1) + 1) & "C[" & CStr(LastSelRect(0) - nEnterX) & "]:" & "R" & CStr(LastSelRect(3) + 1) & "C[" & CStr(LastSelRect(2) - nEnterX) & "]"
                            Case 3
                                sCellStr = "R[" & CStr(LastSelRect(1) - nEnterY) & "]C" & CStr(LastSelRect(0) + 1) & ":" & "R[" & CStr(LastSelRect(3) - nEnterY) & "]C" & CStr(LastSelRect(2) + 1)
                        End Select
                    Else
                        ' Single-cell form of the same four styles; e.g. entering cell column 2
                        ' row 3 and selected cell column 4 row 1 give R[-2]C[2], R2C5, R2C[2] and
                        ' R[-2]C5 for styles 0 to 3.
                        Select Case nAbsoluteRef
                            Case 0
                                sCellStr = "R[" & CStr(LastSelRect(1) - nEnterY) & "]C[" & CStr(LastSelRect(0) - nEnterX) & "]"
                            Case 1
                                sCellStr = "R" & CStr(LastSelRect(1) + 1) & "C" & CStr(LastSelRect(0) + 1)
                            Case 2
                                sCellStr = "R" & CStr(LastSelRect(1) + 1) & "C[" & CStr(LastSelRect(0) - nEnterX) & "]"
                            Case 3
                                sCellStr = "R[" & CStr(LastSelRect(1) - nEnterY) & "]C" & CStr(LastSelRect(0) + 1)
                        End Select
                    End If
                    ' The caret is placed right after the inserted reference, so further typing
                    ' continues from there.
                    Text1.Text = subStr & sCellStr & sText
                    Text1.SelectionStart = (subStr & sCellStr).Length
                End If
            End If
        End If

        ' display top row index
        iCellHeight = nCellHeight

        ' Row headers: j is the absolute row shown at screen row jmin; a grid line is drawn above
        ' every row except the first visible one.
        For jmin = 0 To jmax
            j = nRowTop + jmin
            If jmin > 0 Then
                Using gp As New Pen(ColorTranslator.FromOle(clr))
                    graSheet.DrawLine(gp, nIndexWidth + 1, iCellHeight, UserWidth, iCellHeight)
                End Using
            End If
            ' The header box is inset one pixel below the grid line so the line is not painted
            ' over.
            SetRect(SelRect(0), 0, iCellHeight + 1, nIndexWidth, iCellHeight + nCellHeight)
            graSheet.FillRectangle(SystemBrushes.Control, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
            ' The top is nudged down one pixel only for centering the label and restored
            ' afterwards so the border lines use the original box.
            SelRect(1) += 1
            Dim idxFont As Font
            ' A row label is bold only when its row lies inside the selection and the control has
            ' focus.
            If LastSelRect(1) <= j AndAlso j <= LastSelRect(3) AndAlso bFocus Then
                idxFont = New Font(Me.Font, FontStyle.Bold)
            Else
                idxFont = New Font(Me.Font, FontStyle.Regular)
            End If
            Using sf As New StringFormat()
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                graSheet.DrawString(RowStr & CStr(j + 1), idxFont, Brushes.Black, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
            End Using
            ' The font is created outside a Using block, so it is disposed by hand after the label
            ' is drawn.
            idxFont.Dispose()
            SelRect(1) -= 1
            graSheet.DrawLine(Pens.White, SelRect(2) - 1, SelRect(1), SelRect(0), SelRect(1))
            graSheet.DrawLine(Pens.White, SelRect(0), SelRect(1), SelRect(0), SelRect(3))
            Using pn As Pen = New Pen(SystemColors.ControlDark)
                graSheet.DrawLine(pn, SelRect(0), SelRect(3), SelRect(2), SelRect(3))
                graSheet.DrawLine(pn, SelRect(2), SelRect(3) + 1, SelRect(2), SelRect(1))
            End Using
            iCellHeight += nCellHeight
        Next

        ' draw column index

        iCellWidth = nIndexWidth

        ' auto label column
        bTitle = Len(ColStrs(0)) <> 0

        ' Column headers: when ColStrs(0) is non-empty, titles come from ColStrs and columns with
        ' an empty title stay blank; otherwise labels are ColStr plus the 1-based column number.
        ' bUseColColor colors each label with cColColor(i).
        For imin = 0 To m1
            i = nColLeft + imin
            If imin > 0 Then
                Using gp As New Pen(ColorTranslator.FromOle(clr))
                    graSheet.DrawLine(gp, iCellWidth, nCellHeight + 1, iCellWidth, UserHeight)
                End Using
            End If

            SetRect(SelRect(0), iCellWidth + 1, 0, iCellWidth + nCellWidth, nCellHeight)
            graSheet.FillRectangle(SystemBrushes.Control, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))

            SelRect(1) += 1
            Dim idxFont As Font
            ' As for rows, a column label is bold only when the column is inside the selection and
            ' the control has focus.
            If LastSelRect(0) <= i AndAlso i <= LastSelRect(2) AndAlso bFocus Then
                idxFont = New Font(Me.Font, FontStyle.Bold)
            Else
                idxFont = New Font(Me.Font, FontStyle.Regular)
            End If
            Using sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                If bUseColColor Then
                    If bTitle Then
                        If Len(ColStrs(i)) <> 0 Then
                            Using br As New SolidBrush(ColorTranslator.FromOle(cColColor(i)))
                                graSheet.DrawString(ColStrs(i), idxFont, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                            End Using
                        End If
                    Else
                        Using br As New SolidBrush(ColorTranslator.FromOle(cColColor(i)))
                            graSheet.DrawString(ColStr & CStr(i + 1), idxFont, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                        End Using
                    End If
                Else
                    If bTitle Then
                        If Len(ColStrs(i)) <> 0 Then
                            graSheet.DrawString(ColStrs(i), idxFont, Brushes.Black, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                        End If
                    Else
                        graSheet.DrawString(ColStr & CStr(i + 1), idxFont, Brushes.Black, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                    End If
                End If
            End Using
            idxFont.Dispose()

            SelRect(1) -= 1
            graSheet.DrawLine(Pens.White, SelRect(2) - 1, SelRect(1), SelRect(0), SelRect(1))
            graSheet.DrawLine(Pens.White, SelRect(0), SelRect(1), SelRect(0), SelRect(3))

            Using pn As Pen = New Pen(SystemColors.ControlDark)
                graSheet.DrawLine(pn, SelRect(0), SelRect(3), SelRect(2), SelRect(3))
                graSheet.DrawLine(pn, SelRect(2), SelRect(3), SelRect(2), SelRect(1) - 1)
            End Using

            iCellWidth += nCellWidth
        Next

        ' A range selection reports its corners in SelChange; afterwards the right and bottom
        ' bounds are raised by one, giving one-past-the-end bounds for the PtInRect tests in the
        ' cell loop.
        If LastSelRect(0) <> LastSelRect(2) OrElse LastSelRect(1) <> LastSelRect(3) Then
            bSelectRange = True
            RaiseEvent SelChange(Me, New SelChangeEventArgs(LastSelRect(0), LastSelRect(1), LastSelRect(2), LastSelRect(3)))
            LastSelRect(2) += 1
            LastSelRect(3) += 1
        Else
            ' For a single cell both corners are the active cell, and bSelectRange stays False, so
            ' no cell gets a highlight fill.
            RaiseEvent SelChange(Me, New SelChangeEventArgs(nSelEndX, nSelEndY, nSelEndX, nSelEndY))
        End If

        ' Table mode recalculates on every repaint: loop-formula cells are cleared, every formula
        ' is evaluated into ce, and background and conditional styles are rebuilt, all before any
        ' cell is drawn.
        If bTableMode Then

            ' delete all loop formulas
            ' :::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
            For j = 0 To nRowCount - 1
                For i = 0 To nColCount - 1
                    ' Any cell whose text starts with "=MAT(" is erased outright, in dt itself,
                    ' before recalculation.
                    If Not String.IsNullOrEmpty(dt(i, j)) Then
                        If dt(i, j).StartsWith("=MAT(", StringComparison.Ordinal) Then
                            dt(i, j) = ""
                        End If
                    End If
                Next
            Next

            ' calculate all formulas
            ' :::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::

            For j = 0 To nRowCount - 1
                For i = 0 To nColCount - 1
                    ' Cells in EMPTY_U state and cells without a leading equals sign get an empty
                    ' result; formulas are evaluated row by row, left to right, with the cell's
                    ' own column and row passed to CellEval.
                    If de(i, j) <> CellState.EMPTY_U Then
                        sCellStr = dt(i, j)
                        If IsStartWithEqual(sCellStr) Then ' 有等号则计算它的值，否则等于原值
                            ce(i, j) = CellEval(sCellStr, i, j, 0) ' result of formula
                        Else
                            ce(i, j) = ""
                        End If
                    Else
                        ce(i, j) = ""
                    End If
                Next
            Next

            ' COND_FORMAT *****************************************************************

            If nBkStyle > 0 Then

                ' Every cell starts at -1, meaning "use the window color"; the styles are then
                ' applied in list order, so where ranges overlap the later style wins.
                ReDim cc(nColCount - 1, nRowCount - 1)
                For j = 0 To nRowCount - 1
                    For i = 0 To nColCount - 1
                        cc(i, j) = -1 'set to no background color for every cell
                    Next
                Next

                ' set background color for range
                For SINFO = 0 To nBkStyle - 1

                    ' Style bounds are exclusive at jmax and imax; e.g. imin 1, imax 3 colors
                    ' columns 1 and 2, and ranges reaching past the grid are cut off by the Exit
                    ' For tests.
                    For j = cBkStyle(SINFO).jmin To cBkStyle(SINFO).jmax - 1

                        If j >= nRowCount Then Exit For

                        For i = cBkStyle(SINFO).imin To cBkStyle(SINFO).imax - 1

                            If i >= nColCount Then Exit For

                            cc(i, j) = cBkStyle(SINFO).c

                        Next

                    Next

                Next

            End If

            ' For each non-empty cell with a conditional style, the value tested is the formula
            ' result for formula cells and the raw text otherwise; GetConditionalStyle returns
            ' bold, italic and a color name, which overwrite dBold, dItalic and dColor.
            If nStyle > 0 Then

                For j = 0 To nRowCount - 1
                    For i = 0 To nColCount - 1
                        sCellStr = dt(i, j)

                        If Not String.IsNullOrEmpty(sCellStr) Then

                            If CellHasCondStyle(i, j) Then

                                If IsStartWithEqual(sCellStr) Then      ' has formula
                                    sCellStr = ce(i, j)     ' condition check result of formula
                                End If

                                ' subStr is reused here as the output for the color name; its
                                ' earlier use for formula entry is finished by now.
                                GetConditionalStyle(sCondStyle, sCellStr, bB, bI, subStr)

                                dBold(i, j) = bB
                                dItalic(i, j) = bI
                                dColor(i, j) = subStr

                            End If

                        End If

                    Next
                Next

            End If

        End If

        ' Cell loop: each cell box is inset one pixel from the grid lines on its top and left, and
        ' HasData decides how the cell is painted.
        iCellHeight = nCellHeight

        For jmin = 0 To jmax
            iCellWidth = nIndexWidth

            For imin = 0 To m1
                SetRect(SelRect(0), iCellWidth + 1, iCellHeight + 1, iCellWidth + nCellWidth, iCellHeight + nCellHeight)
                i = nColLeft + imin
                j = nRowTop + jmin
                Select Case HasData(i, j)

                    ' An empty cell inside a selected range is filled with the highlight color
                    ' unless it is the active cell; everything else gets the window color.
                    Case CellState.EMPTY_U

                        bNotDisplay = False
                        If bSelectRange AndAlso PtInRect(LastSelRect(0), i, j) <> 0 Then
                            If i <> nSelEndX OrElse j <> nSelEndY Then
                                graSheet.FillRectangle(SystemBrushes.Highlight, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                bNotDisplay = True
                            End If
                        End If

                        If Not bNotDisplay Then
                            graSheet.FillRectangle(SystemBrushes.Window, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                        End If

                    ' A cell with data inside a selected range is drawn highlighted, and the
                    ' active cell is included too when the control has no focus.
                    Case CellState.NORMAL

                        bNotDisplay = False
                        If bSelectRange AndAlso PtInRect(LastSelRect(0), i, j) <> 0 Then
                            If i <> nSelEndX OrElse j <> nSelEndY OrElse Not bFocus Then
                                graSheet.FillRectangle(SystemBrushes.Highlight, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                Dim cText As Color = SystemColors.HighlightText
                                Dim sf As New StringFormat()
                                sf.LineAlignment = StringAlignment.Center

                                ' In table mode the highlight background is kept, but the text
                                ' color comes from dColor below, so HighlightText only applies in
                                ' the other two modes.
                                If bTableMode Then ' selected full editing mode

                                    sCellStr = dt(i, j)
                                    If IsStartWithEqual(sCellStr) Then ' has formula
                                        sCellStr = ce(i, j)    ' result of formula
                                    End If

                                    If Not String.IsNullOrEmpty(sCellStr) Then
                                        ' Text starting with "*" is shown exactly as stored, only
                                        ' aligned; dAlign values 0, 1 and 2 mean near, far and
                                        ' center, and any other value leaves the default
                                        ' alignment.
                                        If sCellStr(0) = "*"c Then
                                            Select Case dAlign(i, j)
                                                Case 0
                                                    sf.Alignment = StringAlignment.Near
                                                Case 1
                                                    sf.Alignment = StringAlignment.Far
                                                Case 2
                                                    sf.Alignment = StringAlignment.Center
                                            End Select
                                        Else
                                            ' The Like pattern matches text ending in the literal
                                            ' "*1j", which is parsed by Eval into real and
                                            ' imaginary parts and rebuilt as real, sign, imaginary
                                            ' and "j"; an imaginary part of -2 is written as "-"
                                            ' followed by the formatted 2.
                                            If sCellStr Like "*[*]1j" Then 'complex
                                                cr = Eval(sCellStr)
                                                If Not String.IsNullOrEmpty(dFormat(i, j)) Then
                                                    sCellStr = FormatEx(cr.Real, dFormat(i, j))
                                                    If cr.Imag < 0 Then
                                                        sCellStr &= "-" & FormatEx(-cr.Imag, dFormat(i, j)) & "j"
                                                    Else
                                                        sCellStr &= "+" & FormatEx(cr.Imag, dFormat(i, j)) & "j"
                                                    End If
                                                Else
                                                    sCellStr = CSngEx(cr.Real)
                                                    If cr.Imag < 0 Then
                                                        sCellStr &= "-" & CSngEx(-cr.Imag) & "j"
                                                    Else
                                                        sCellStr &= "+" & CSngEx(cr.Imag) & "j"
                                                    End If
                                                End If
                                            Else
                                                ' Non-complex values use the cell's dFormat when
                                                ' set; otherwise only numeric text is passed through
                                                ' CSngEx and other text is shown unchanged.
                                                If Not String.IsNullOrEmpty(dFormat(i, j)) Then
                                                    sCellStr = FormatEx(sCellStr, dFormat(i, j))
                                                Else
                                                    If IsNumeric(sCellStr) Then
                                                        sCellStr = CSngEx(sCellStr)
                                                    End If
                                                End If
                                            End If
                                            Select Case dAlign(i, j)
                                                Case 0
                                                    sf.Alignment = StringAlignment.Near
                                                Case 1
                                                    sf.Alignment = StringAlignment.Far
                                                Case 2
                                                    sf.Alignment = StringAlignment.Center
                                            End Select
                                        End If
                                        ' Bold and italic are both switched on and then removed by
                                        ' Xor where the cell flag is False, so a base font that is
                                        ' itself bold or italic loses that style on cells whose
                                        ' flag is False.
                                        Dim fs As FontStyle = Me.Font.Style Or FontStyle.Italic Or FontStyle.Bold
                                        If Not dBold(i, j) Then fs = fs Xor FontStyle.Bold
                                        If Not dItalic(i, j) Then fs = fs Xor FontStyle.Italic
                                        ' dColor holds a color name, mapped by ColorByName to an
                                        ' OLE color value.
                                        cText = ColorTranslator.FromOle(ColorByName(dColor(i, j)))
                                        Using cf As New Font(Me.Font, fs), br As New SolidBrush(cText)
                                            graSheet.DrawString(sCellStr, cf, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                        End Using

                                    End If
                                ElseIf bTextMode Then
                                    ' lines editor
                                    sCellStr = dt(i, j)
                                    ' The text mode shows the raw dt text with its alignment and
                                    ' the base font, with no formula evaluation or formatting.
                                    If Not String.IsNullOrEmpty(sCellStr) Then
                                        Select Case dAlign(i, j)
                                            Case 0
                                                sf.Alignment = StringAlignment.Near
                                            Case 1
                                                sf.Alignment = StringAlignment.Far
                                            Case 2
                                                sf.Alignment = StringAlignment.Center
                                        End Select
                                        Using br As New SolidBrush(cText)
                                            graSheet.DrawString(sCellStr, Font, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                        End Using

                                    End If
                                Else
                                    ' default mode
                                    If Not String.IsNullOrEmpty(sCellFormat) Then
                                        ' The default mode shows the numeric dv value, formatted
                                        ' with the sheet-wide sCellFormat when set and always
                                        ' right-aligned.
                                        sCellStr = FormatEx(dv(i, j), sCellFormat)
                                    Else
                                        sCellStr = CStr(dv(i, j))
                                    End If
                                    sf.Alignment = StringAlignment.Far
                                    Using br As New SolidBrush(cText)
                                        graSheet.DrawString(sCellStr, Font, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                    End Using

                                End If
                                sf.Dispose()
                                bNotDisplay = True
                            End If
                        End If

                        ' Cells not drawn as selected: in table mode the background comes from cc
                        ' when background styles exist, else the window color.
                        If Not bNotDisplay Then
                            Dim sf As New StringFormat
                            sf.LineAlignment = StringAlignment.Center
                            Dim cText As Color = SystemColors.WindowText
                            If bTableMode Then ' selected full editing mode
                                If nBkStyle > 0 Then
                                    If cc(i, j) < 0 Then
                                        graSheet.FillRectangle(SystemBrushes.Window, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                    Else
                                        Using br As New SolidBrush(ColorTranslator.FromOle(cc(i, j)))
                                            graSheet.FillRectangle(br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                        End Using
                                    End If
                                Else
                                    graSheet.FillRectangle(SystemBrushes.Window, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                End If

                                ' Same display rules as the selected branch: formula result, "*"
                                ' text as stored, complex values split into parts, dFormat or
                                ' CSngEx for the rest.
                                sCellStr = dt(i, j)

                                If IsStartWithEqual(sCellStr) Then ' has formula
                                    sCellStr = ce(i, j)    ' result of formula
                                End If

                                If Not String.IsNullOrEmpty(sCellStr) Then
                                    If sCellStr(0) = "*"c Then
                                        Select Case dAlign(i, j)
                                            Case 0
                                                sf.Alignment = StringAlignment.Near
                                            Case 1
                                                sf.Alignment = StringAlignment.Far
                                            Case 2
                                                sf.Alignment = StringAlignment.Center
                                        End Select
                                    Else
                                        If sCellStr Like "*[*]1j" Then 'complex
                                            cr = Eval(sCellStr)
                                            If Not String.IsNullOrEmpty(dFormat(i, j)) Then
                                                sCellStr = FormatEx(cr.Real, dFormat(i, j))
                                                If cr.Imag < 0 Then
                                                    sCellStr &= "-" & FormatEx(-cr.Imag, dFormat(i, j)) & "j"
                                                Else
                                                    sCellStr &= "+" & FormatEx(cr.Imag, dFormat(i, j)) & "j"
                                                End If
                                            Else
                                                sCellStr = CSngEx(cr.Real)
                                                If cr.Imag < 0 Then
                                                    sCellStr &= "-" & CSngEx(-cr.Imag) & "j"
                                                Else
                                                    sCellStr &= "+" & CSngEx(cr.Imag) & "j"
                                                End If
                                            End If
                                        Else
                                            If Not String.IsNullOrEmpty(dFormat(i, j)) Then
                                                sCellStr = FormatEx(sCellStr, dFormat(i, j))
                                            Else
                                                If IsNumeric(sCellStr) Then
                                                    sCellStr = CSngEx(sCellStr)
                                                End If
                                            End If
                                        End If
                                        Select Case dAlign(i, j)
                                            Case 0
                                                sf.Alignment = StringAlignment.Near
                                            Case 1
                                                sf.Alignment = StringAlignment.Far
                                            Case 2
                                                sf.Alignment = StringAlignment.Center
                                        End Select
                                    End If
                                    ' Same Xor scheme as above for bold and italic, and the text
                                    ' color again comes from dColor through ColorByName.
                                    Dim fs As FontStyle = Me.Font.Style Or FontStyle.Italic Or FontStyle.Bold
                                    If Not dBold(i, j) Then fs = fs Xor FontStyle.Bold
                                    If Not dItalic(i, j) Then fs = fs Xor FontStyle.Italic
                                    cText = ColorTranslator.FromOle(ColorByName(dColor(i, j)))
                                    Using cf As New Font(Me.Font, fs), br As New SolidBrush(cText)
                                        graSheet.DrawString(sCellStr, cf, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                    End Using

                                End If
                            ElseIf bTextMode Then
                                ' lines editor
                                graSheet.FillRectangle(SystemBrushes.Window, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                sCellStr = dt(i, j)
                                If Not String.IsNullOrEmpty(sCellStr) Then
                                    Select Case dAlign(i, j)
                                        Case 0
                                            sf.Alignment = StringAlignment.Near
                                        Case 1
                                            sf.Alignment = StringAlignment.Far
                                        Case 2
                                            sf.Alignment = StringAlignment.Center
                                    End Select
                                    Using br As New SolidBrush(cText)
                                        graSheet.DrawString(sCellStr, Font, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                    End Using
                                End If
                            Else
                                ' default mode
                                graSheet.FillRectangle(SystemBrushes.Window, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
                                If Not String.IsNullOrEmpty(sCellFormat) Then
                                    sCellStr = FormatEx(dv(i, j), sCellFormat)
                                Else
                                    sCellStr = CStr(dv(i, j))
                                End If
                                sf.Alignment = StringAlignment.Far
                                ' In the default mode bUseColColor colors the value with its
                                ' column's color, the same color used for that column's header
                                ' label.
                                If bUseColColor Then
                                    Using br As New SolidBrush(ColorTranslator.FromOle(cColColor(i)))
                                        graSheet.DrawString(sCellStr, Font, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                    End Using
                                Else
                                    Using br As New SolidBrush(cText)
                                        graSheet.DrawString(sCellStr, Me.Font, br, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)), sf)
                                    End Using
                                End If
                            End If
                            sf.Dispose()
                        End If

                    ' EMPTY_V cells are filled with the control color and never show text or
                    ' selection.
                    Case CellState.EMPTY_V

                        graSheet.FillRectangle(SystemBrushes.Control, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))

                End Select
                ' Move right one column; at the end of each row the x position is reset to the
                ' index width.
                iCellWidth += nCellWidth
            Next
            iCellHeight += nCellHeight
        Next

        ' Range highlighting is drawn last so it lies on top of the cell fills.
        If pubRange IsNot Nothing Then RangeHilight()

        ' current cell pointer
        ' change color of edit cell according formula
        If bFocus AndAlso nSelEndX >= nColLeft AndAlso nSelEndY >= nRowTop Then '点在视图左上角之右之下
            ' The pointer is blue when the active cell in table mode holds a formula, and its
            ' referenced cells are highlighted too unless a formula is being typed or
            ' pubCellsHilight is off; otherwise it is black.
            Dim pcolor As Color
            If bTableMode Then
                sCellStr = dt(nSelEndX, nSelEndY)
                If IsStartWithEqual(sCellStr) Then
                    If Not bEnterEqu Then
                        If pubCellsHilight Then CellHilight(dt(nSelEndX, nSelEndY), nSelEndX, nSelEndY)
                    End If
                    pcolor = Color.Blue
                Else
                    pcolor = Color.Black
                End If
            Else
                pcolor = Color.Black
            End If
            ' The row offset adds one for the header row; e.g. nIndexWidth 40, nCellWidth 64,
            ' nCellHeight 20, nColLeft 2, nRowTop 5 and active cell (4, 6) give the box 168, 40,
            ' 232, 60.
            SelRect(0) = nIndexWidth + (nSelEndX - nColLeft) * nCellWidth
            SelRect(1) = (nSelEndY - nRowTop + 1) * nCellHeight
            SelRect(2) = SelRect(0) + nCellWidth
            SelRect(3) = SelRect(1) + nCellHeight
            Using pp As New Pen(pcolor)
                graSheet.DrawRectangle(pp, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
            End Using
            ' A small filled square at the bottom-right corner of the pointer box marks the active
            ' cell.
            SelRect(0) = SelRect(2) - 3
            SelRect(1) = SelRect(3) - 3
            Using pb As New SolidBrush(pcolor)
                graSheet.FillRectangle(pb, Rectangle.FromLTRB(SelRect(0), SelRect(1), SelRect(2), SelRect(3)))
            End Using
        End If

        ' Restores the error display that was suppressed while formulas were evaluated for
        ' painting.
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

        ' bSkipResize is raised again around the repaint request, as it was around the scroll bar
        ' updates.
        bSkipResize = True
        Me.Invalidate()
        bSkipResize = False

        ' Cleared only here, after all drawing and the invalidate request are done.
        Working = False

    End Sub

End Class
