' Paste commands that read tab- and line-separated text from the clipboard and write it into the
' sheet, either as text into dt when bTextMode is set or as numbers into dv, with each touched
' cell's state in de. Each command follows the same order: bail out if the clipboard has no text,
' split it into cells, read the selection through GetRange, confirm a size mismatch or offer to
' grow the sheet with Resize_Renamed, write the cells within nColCount and nRowCount, move the
' nSel* selection over the pasted block, then redraw with UpdateSheet. The row, column and
' reshaping variants delegate their parsing to GetClipboardCells, and the reshaping variant writes
' through StoreData. Any runtime error inside a command jumps to its handler, which shows
' ERR_PASTE.
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Array

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Pastes the clipboard after passing every non-empty cell through Equation. It parses the
    ''' clipboard text itself instead of calling GetClipboardCells, using tabs between columns and
    ''' CR LF between rows.
    ''' </summary>
    Public Sub PasteConv(ByVal Equation As String)
        Dim i As Integer
        Dim j As Integer
        Dim ic As Integer
        Dim jc As Integer
        Dim imin As Integer
        Dim jmin As Integer
        Dim imax As Integer
        Dim jmax As Integer

        Dim nText As String
        Dim dText As String
        Dim cText As String
        Dim nPos As Integer
        Dim nEndPos As Integer
        Dim nTabPos As Integer
        Dim nCount As Integer
        Dim xsize As Integer
        Dim ysize As Integer
        Dim sValue As Single

        On Error GoTo ERR_EXEC

        If My.Computer.Clipboard.ContainsText() = False Then
            Exit Sub
        End If

        ' Dropping one trailing CR LF keeps a final line break from being counted as an extra
        ' empty row.
        nText = My.Computer.Clipboard.GetText()
        If VB.Right(nText, 2) = vbCrLf Then
            nText = VB.Left(nText, Len(nText) - 2)
        End If

        nPos = InStr(nText, vbCr)
        If nPos <> 0 Then
            dText = VB.Left(nText, nPos - 1)
        Else
            dText = nText
        End If

        ' The column count is taken from the first line only: its number of tabs plus one, so
        ' "1<tab>2" gives xsize 2.
        nPos = 0
        Do
            nPos = InStr(nPos + 1, dText, vbTab)
            If nPos = 0 Then
                Exit Do
            End If
            xsize = xsize + 1
        Loop

        xsize = xsize + 1

        ' Each CR adds one row; the text after the last CR adds another below only if it is not
        ' blank.
        nPos = 0
        Do
            nPos = InStr(nPos + 1, nText, vbCr)
            If nPos = 0 Then
                Exit Do
            End If
            ysize = ysize + 1
        Loop

        ' Mid from nPos + 2 skips the CR LF pair. For "1<tab>2<CR><LF>3<tab>4", one CR gives ysize
        ' 1 and the non-blank "3<tab>4" raises it to 2.
        nPos = InStrRev(nText, vbCr)
        If nPos = 0 Then
            dText = nText
        Else
            dText = Mid(nText, nPos + 2)
        End If
        If Len(Trim(dText)) <> 0 Then
            ysize = ysize + 1
        End If

        GetRange(imin, jmin, imax, jmax, False)

        Dim xblock As Integer
        Dim yblock As Integer

        xblock = imax - imin + 1
        yblock = jmax - jmin + 1

        ' Confirmation is asked only when more than one cell is selected and the selection's size
        ' differs from the clipboard's; a single selected cell is always treated as the top-left
        ' anchor.
        If (xblock <> 1 Or yblock <> 1) And (xblock <> xsize Or yblock <> ysize) Then
            If GMsgBox("貼り付け領域のサイズがクリップボードのデータと異なります。<BR>貼り付けますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        If bTextMode Then

            ' A single clipboard value is converted once and copied into every selected cell. In
            ' this text branch the value is not trimmed, and an empty value writes an empty string
            ' marked NORMAL.
            If xsize = 1 And ysize = 1 Then
                nPos = InStr(nText, vbTab)
                If nPos > 0 Then
                    dText = VB.Left(nText, nPos - 1)
                Else
                    nPos = InStr(nText, vbCr)
                    If nPos > 0 Then
                        dText = VB.Left(nText, nPos - 1)
                    Else
                        dText = nText
                    End If
                End If
                If Len(dText) <> 0 Then
                    ' The cell text is evaluated as an assignment to X, and the Real part of the
                    ' following Equation evaluation becomes the stored result, so Equation is
                    ' evaluated once per non-empty cell with X set from that cell.
                    Eval("X=" & dText)
                    dText = CStr(Eval(Equation).Real)
                End If
                For j = jmin To jmax
                    For i = imin To imax
                        dt(i, j) = dText
                        de(i, j) = CellState.NORMAL
                    Next
                Next

                UpdateSheet()

                Exit Sub

            End If

            ' Rows are cut at each CR; setting nPos to nEndPos + 1 lets the next Mid start at
            ' nEndPos + 2, past the LF.
            j = 0
            nPos = 0
            Do
                nEndPos = InStr(nPos + 1, nText, vbCr)
                If nEndPos = 0 Then
                    dText = Mid(nText, nPos + 1)
                Else
                    dText = Mid(nText, nPos + 1, (nEndPos - nPos) - 1)
                    nPos = nEndPos + 1
                End If

                ' Rows are not limited to xsize here: every tab-separated value in a row is
                ' written until the column reaches nColCount, and rows stop at nRowCount.
                i = 0
                nCount = 0
                Do
                    ' Each value between tabs loses its leading spaces only, and blank values are
                    ' stored as empty text without evaluation.
                    nTabPos = InStr(nCount + 1, dText, vbTab)
                    If nTabPos = 0 Then
                        cText = LTrim(Mid(dText, nCount + 1))
                        If Len(cText) <> 0 Then
                            Eval("X=" & cText)
                            cText = CStr(Eval(Equation).Real)
                        End If
                        dt(imin + i, jmin + j) = cText
                        de(imin + i, jmin + j) = CellState.NORMAL
                    Else
                        cText = LTrim(Mid(dText, nCount + 1, (nTabPos - nCount) - 1))
                        If Len(cText) <> 0 Then
                            Eval("X=" & cText)
                            cText = CStr(Eval(Equation).Real)
                        End If
                        dt(imin + i, jmin + j) = cText
                        de(imin + i, jmin + j) = CellState.NORMAL
                        nCount = nTabPos
                    End If
                    i = i + 1
                Loop While nTabPos <> 0 AndAlso (imin + i) < nColCount

                j = j + 1
            Loop While nEndPos <> 0 AndAlso (jmin + j) < nRowCount


            UpdateSheet()
        Else
            ' In numeric mode a single value is trimmed and, if empty, leaves the selected cells
            ' untouched apart from the redraw.
            If xsize = 1 And ysize = 1 Then
                nPos = InStr(nText, vbTab)
                If nPos > 0 Then
                    dText = Trim(VB.Left(nText, nPos - 1))
                Else
                    nPos = InStr(nText, vbCr)
                    If nPos > 0 Then
                        dText = Trim(VB.Left(nText, nPos - 1))
                    Else
                        dText = Trim(nText)
                    End If
                End If
                If Len(dText) <> 0 Then
                    Eval("X=" & dText)
                    sValue = Eval(Equation).Real
                    For j = jmin To jmax
                        For i = imin To imax
                            dv(i, j) = sValue
                            de(i, j) = CellState.NORMAL
                        Next
                    Next
                End If

                UpdateSheet()

                Exit Sub
            End If

            ' The values are parsed first into buffers sized from the clipboard, so clipping or
            ' growing the sheet can be decided before any cell of dv or de changes.
            Dim tx(xsize - 1, ysize - 1) As Single
            Dim te(xsize - 1, ysize - 1) As Short

            j = 0
            nPos = 0
            Do
                nEndPos = InStr(nPos + 1, nText, vbCr)
                If nEndPos = 0 Then
                    dText = Mid(nText, nPos + 1)
                Else
                    dText = Mid(nText, nPos + 1, (nEndPos - nPos) - 1)
                    nPos = nEndPos + 1
                End If

                i = 0
                nCount = 0
                Do
                    ' te receives 1 for each non-empty value; empty positions keep 0 in te and 0
                    ' in tx, and those zeros are later copied into de and dv unchanged.
                    nTabPos = InStr(nCount + 1, dText, vbTab)
                    If nTabPos = 0 Then
                        cText = LTrim(Mid(dText, nCount + 1))
                        If Len(cText) <> 0 Then
                            te(i, j) = 1
                            Eval("X=" & cText)
                            tx(i, j) = Eval(Equation).Real
                        End If
                    Else
                        cText = LTrim(Mid(dText, (nCount + 1), (nTabPos - nCount) - 1))
                        If Len(cText) <> 0 Then
                            te(i, j) = 1
                            Eval("X=" & cText)
                            tx(i, j) = Eval(Equation).Real
                        End If
                        nCount = nTabPos
                    End If

                    ' Values beyond the first line's column count are dropped in this branch, and
                    ' parsing stops after ysize rows.
                    i = i + 1
                Loop While nTabPos <> 0 AndAlso i < xsize

                j = j + 1
            Loop While nEndPos <> 0 AndAlso j < ysize

            ' Without auto-expand the block is clipped to the sheet edge; with it, nColCount and
            ' nRowCount are raised so the whole block fits.
            If Not bAutoExpand Then
                If imin + xsize > nColCount Then
                    xsize = nColCount - imin
                End If
                If jmin + ysize > nRowCount Then
                    ysize = nRowCount - jmin
                End If
            Else
                If imin + xsize > nColCount Then
                    nColCount = imin + xsize
                End If
                If jmin + ysize > nRowCount Then
                    nRowCount = jmin + ysize
                End If
            End If

            ' Each cell in the block, including empty ones, is overwritten with its buffered state
            ' and value.
            For j = 0 To ysize - 1
                For i = 0 To xsize - 1
                    de(imin + i, jmin + j) = te(i, j)
                    dv(imin + i, jmin + j) = tx(i, j)
                Next
            Next

            ' The selection is moved over the pasted block, clamped to the last valid row and
            ' column, with the cursor on its bottom-right cell.
            nSelStartX = imin
            nSelEndX = Min(imin + xsize - 1, nColCount - 1)
            nSelStartY = jmin
            nSelEndY = Min(jmin + ysize - 1, nRowCount - 1)
            nSelX = nSelEndX
            nSelY = nSelEndY

            UpdateSheet()
        End If

        Exit Sub

' Any runtime error during parsing, evaluation or writing ends here with the ERR_PASTE message.
ERR_EXEC:
        GMsgBox(ERR_PASTE, MsgBoxStyle.Exclamation, "", Nothing, 0)

    End Sub

    ''' <summary>
    ''' Pastes the cells returned by GetClipboardCells, with the count from its second argument
    ''' taken as rows and its third as columns. tcells(i, j) therefore lands at column imin + j, row
    ''' jmin + i.
    ''' </summary>
    Sub PasteExcg()
        Dim i As Integer
        Dim j As Integer
        Dim imin As Integer
        Dim jmin As Integer
        Dim imax As Integer
        Dim jmax As Integer

        Dim tcells(,) As String
        Dim iresult As MsgBoxResult
        Dim xblock As Integer
        Dim yblock As Integer
        Dim xsize As Integer
        Dim ysize As Integer

        On Error GoTo ERR_EXEC

        If My.Computer.Clipboard.ContainsText() = False Then
            Exit Sub
        End If

        GetClipboardCells(tcells, ysize, xsize)
        GetRange(imin, jmin, imax, jmax, False)

        Dim pText As String
        xblock = imax - imin + 1
        yblock = jmax - jmin + 1
        ' With a single selected cell the clipboard block is anchored there and may run past the
        ' sheet edge.
        If xblock = 1 And yblock = 1 Then
            If imin + xsize > nColCount Or jmin + ysize > nRowCount Then

                ' Yes grows the sheet, No pastes only the part that fits, and Cancel aborts.
                iresult = GMsgBox(ASK_EXPAND, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                If iresult = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
                If iresult = MsgBoxResult.Yes Then
                    ' Only the dimension that overflows is enlarged; Resize_Renamed receives rows
                    ' first and columns second, as the calls with nRowCount and nColCount show.
                    If imin + xsize > nColCount And jmin + ysize > nRowCount Then
                        Resize_Renamed(jmin + ysize, imin + xsize, False)
                    Else
                        If imin + xsize > nColCount Then
                            Resize_Renamed(nRowCount, imin + xsize, False)
                        Else
                            Resize_Renamed(jmin + ysize, nColCount, False)
                        End If
                    End If
                End If

            End If
        Else
            ' A multi-cell selection that differs in size from the clipboard is pasted only after
            ' the user confirms.
            If xblock <> xsize Or yblock <> ysize Then
                If GMsgBox("貼り付け領域のサイズがクリップボードのデータと異なります。<BR>貼り付けますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If

        If bTextMode Then

            ' A single clipboard value fills every selected cell.
            If ysize = 1 And xsize = 1 Then
                pText = tcells(0, 0)
                For j = jmin To jmax
                    For i = imin To imax
                        dt(i, j) = pText
                        de(i, j) = CellState.NORMAL
                    Next
                Next
                UpdateSheet()
                Exit Sub
            End If

            ' From an anchor cell, values falling outside the sheet are skipped, so answering No
            ' to expansion still pastes what fits.
            If xblock = 1 And yblock = 1 Then
                For j = 0 To xsize - 1
                    For i = 0 To ysize - 1
                        If jmin + i < nRowCount And imin + j < nColCount Then
                            dt(imin + j, jmin + i) = tcells(i, j)
                            de(imin + j, jmin + i) = CellState.NORMAL
                        End If
                    Next
                Next

                nSelStartX = imin
                nSelEndX = Min(imin + xsize - 1, nColCount - 1)
                nSelStartY = jmin
                nSelEndY = Min(jmin + ysize - 1, nRowCount - 1)
                nSelX = nSelEndX
                nSelY = nSelEndY
            Else
                ' With a multi-cell selection, values are written only inside the selection, and
                ' cells of the selection with no clipboard value keep their contents.
                For j = 0 To xsize - 1
                    For i = 0 To ysize - 1
                        If jmin + i <= jmax And imin + j <= imax Then
                            dt(imin + j, jmin + i) = tcells(i, j)
                            de(imin + j, jmin + i) = CellState.NORMAL
                        End If
                    Next
                Next
            End If

            UpdateSheet()
        Else

            Dim dblText As Single

            If ysize = 1 And xsize = 1 Then
                ' Val reads the leading number of the text, giving 0 when none can be read.
                dblText = Val(tcells(0, 0))
                For j = jmin To jmax
                    For i = imin To imax
                        dv(i, j) = dblText
                        de(i, j) = CellState.NORMAL
                    Next
                Next
                UpdateSheet()
                Exit Sub
            End If

            If xblock = 1 And yblock = 1 Then
                For j = 0 To xsize - 1
                    For i = 0 To ysize - 1
                        If jmin + i < nRowCount And imin + j < nColCount Then
                            ' An empty clipboard value clears the cell to 0 and marks it EMPTY_U
                            ' instead of storing a zero marked NORMAL.
                            If Len(tcells(i, j)) <> 0 Then
                                dv(imin + j, jmin + i) = Val(tcells(i, j))
                                de(imin + j, jmin + i) = CellState.NORMAL
                            Else
                                dv(imin + j, jmin + i) = 0.0#
                                de(imin + j, jmin + i) = CellState.EMPTY_U
                            End If
                        End If
                    Next
                Next

                nSelStartX = imin
                nSelEndX = Min(imin + xsize - 1, nColCount - 1)
                nSelStartY = jmin
                nSelEndY = Min(jmin + ysize - 1, nRowCount - 1)
                nSelX = nSelEndX
                nSelY = nSelEndY
            Else
                For j = 0 To xsize - 1
                    For i = 0 To ysize - 1
                        If jmin + i <= jmax And imin + j <= imax Then
                            If Len(tcells(i, j)) <> 0 Then
                                dv(imin + j, jmin + i) = Val(tcells(i, j))
                                de(imin + j, jmin + i) = CellState.NORMAL
                            Else
                                dv(imin + j, jmin + i) = 0.0#
                                de(imin + j, jmin + i) = CellState.EMPTY_U
                            End If
                        End If
                    Next
                Next
            End If

            UpdateSheet()
        End If

        Exit Sub

ERR_EXEC:
        GMsgBox(ERR_PASTE, MsgBoxStyle.Exclamation, "", Nothing, 0)

    End Sub

    ''' <summary>
    ''' Pastes every clipboard value into one column, starting at the selected cell and going
    ''' downward.
    ''' </summary>
    Public Sub PasteAsCol()
        Dim i As Integer
        Dim j As Integer
        Dim cc As Integer
        Dim k As Integer

        Dim imin As Integer
        Dim jmin As Integer
        Dim imax As Integer
        Dim jmax As Integer

        Dim tcells(,) As String
        Dim xsize As Integer
        Dim ysize As Integer
        Dim xblock As Integer
        Dim yblock As Integer
        Dim iresult As MsgBoxResult

        On Error GoTo ERR_COPYCOL

        If My.Computer.Clipboard.ContainsText() = False Then
            Exit Sub
        End If

        ' Text1 is hidden and focus returned to the control before the sheet is changed.
        Text1.Hide()
        Me.Focus()

        GetClipboardCells(tcells, xsize, ysize)
        ' A single value is refused because a column paste needs several values.
        If xsize = 1 And ysize = 1 Then
            GMsgBox("クリップボードに1つしか値がありません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        GetRange(imin, jmin, imax, jmax, False)
        xblock = imax - imin + 1
        yblock = jmax - jmin + 1
        ' The selection must be one column wide and either one row high or exactly as many rows as
        ' there are values.
        If xblock <> 1 Or (yblock <> 1 And yblock <> (xsize * ysize)) Then
            GMsgBox("「1列に貼り付け」コマンドは貼り付け先の先頭セルを1つだけ選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' When the values would pass the last row, the user can grow only the row count, paste
        ' only what fits, or cancel.
        If jmin + xsize * ysize > nRowCount Then

            iresult = GMsgBox(ASK_EXPAND, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
            If iresult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            If iresult = MsgBoxResult.Yes Then
                Resize_Renamed(jmin + xsize * ysize, nColCount, False)
            End If

        End If

        If bTextMode Then
            k = 0
            ' The first index of tcells varies slowest: with 2 by 3 cells the order is (0,0),
            ' (0,1), (0,2), (1,0), (1,1), (1,2).
            For j = 0 To xsize - 1
                For cc = 0 To ysize - 1
                    dt(imin, jmin + k) = tcells(j, cc)
                    de(imin, jmin + k) = CellState.NORMAL
                    k = k + 1
                    ' Both loops stop once the next row would fall outside the sheet, so k ends as
                    ' the number of rows actually written.
                    If jmin + k >= nRowCount Then
                        Exit For
                    End If
                Next
                If jmin + k >= nRowCount Then
                    Exit For
                End If
            Next
        Else
            k = 0
            For j = 0 To xsize - 1
                For cc = 0 To ysize - 1
                    ' Empty values become 0 marked EMPTY_U; others are converted with Val.
                    If Len(tcells(j, cc)) > 0 Then
                        dv(imin, jmin + k) = Val(tcells(j, cc))
                        de(imin, jmin + k) = CellState.NORMAL
                    Else
                        dv(imin, jmin + k) = 0.0#
                        de(imin, jmin + k) = CellState.EMPTY_U
                    End If
                    k = k + 1
                    If jmin + k >= nRowCount Then
                        Exit For
                    End If
                Next
                If jmin + k >= nRowCount Then
                    Exit For
                End If
            Next

        End If

        ' The selection covers just the written part of the column, from jmin down k rows.
        nSelStartX = imin
        nSelEndX = imin
        nSelStartY = jmin
        nSelEndY = Min(jmin + k - 1, nRowCount - 1)
        nSelX = nSelEndX
        nSelY = nSelEndY

        UpdateSheet()

        Exit Sub

ERR_COPYCOL:
        GMsgBox(ERR_PASTE, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Pastes every clipboard value into one row, starting at the selected cell and going
    ''' rightward.
    ''' </summary>
    Public Sub PasteAsRow()
        Dim i As Integer
        Dim j As Integer
        Dim cc As Integer
        Dim k As Integer

        Dim imin As Integer
        Dim jmin As Integer
        Dim imax As Integer
        Dim jmax As Integer

        Dim tcells(,) As String
        Dim xsize As Integer
        Dim ysize As Integer
        Dim xblock As Integer
        Dim yblock As Integer
        Dim iresult As MsgBoxResult

        On Error GoTo ERR_COPYROW

        If My.Computer.Clipboard.ContainsText() = False Then
            Exit Sub
        End If

        Text1.Hide()
        Me.Focus()

        GetClipboardCells(tcells, xsize, ysize)
        If xsize = 1 And ysize = 1 Then
            GMsgBox("クリップボードに1つしか値がありません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        GetRange(imin, jmin, imax, jmax, False)

        xblock = imax - imin + 1
        yblock = jmax - jmin + 1

        ' The selection must be one row high and either one column wide or exactly as many columns
        ' as there are values.
        If yblock <> 1 Or (xblock <> 1 And xblock <> (xsize * ysize)) Then
            GMsgBox("「1行に貼り付け」コマンドは貼り付け先の先頭セルを1つだけ選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' On overflow only the column count can be grown.
        If imin + xsize * ysize > nColCount Then

            iresult = GMsgBox(ASK_EXPAND, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
            If iresult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            If iresult = MsgBoxResult.Yes Then
                Resize_Renamed(nRowCount, imin + xsize * ysize, False)
            End If

        End If

        If bTextMode Then

            k = 0
            ' Unlike the column paste, the first index of tcells varies fastest: with 2 by 3 cells
            ' the order is (0,0), (1,0), (0,1), (1,1), (0,2), (1,2).
            For cc = 0 To ysize - 1
                For j = 0 To xsize - 1
                    dt(imin + k, jmin) = tcells(j, cc)
                    de(imin + k, jmin) = CellState.NORMAL
                    k = k + 1
                    ' Writing stops at the last column, leaving k as the number of cells written.
                    If imin + k >= nColCount Then
                        Exit For
                    End If
                Next
                If imin + k >= nColCount Then
                    Exit For
                End If
            Next
        Else
            k = 0
            For cc = 0 To ysize - 1
                For j = 0 To xsize - 1
                    If Len(tcells(j, cc)) > 0 Then
                        dv(imin + k, jmin) = Val(tcells(j, cc))
                        de(imin + k, jmin) = CellState.NORMAL
                    Else
                        dv(imin + k, jmin) = 0.0#
                        de(imin + k, jmin) = CellState.EMPTY_U
                    End If
                    k = k + 1
                    If imin + k >= nColCount Then
                        Exit For
                    End If
                Next
                If imin + k >= nColCount Then
                    Exit For
                End If
            Next
        End If

        nSelStartX = imin
        nSelEndX = Min(imin + k - 1, nColCount - 1)
        nSelStartY = jmin
        nSelEndY = jmin
        nSelX = nSelEndX
        nSelY = nSelEndY

        UpdateSheet()

        Exit Sub

ERR_COPYROW:
        GMsgBox(ERR_PASTE, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Reshapes the clipboard values into a block of a user-chosen width (nIndex 0) or height (any
    ''' other value). The values are first flattened into a list and then laid out by StoreData from
    ''' the selected cell.
    ''' </summary>
    Public Sub PasteFromRow(ByVal nIndex As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim cc As Integer
        Dim ic As Integer
        Dim jc As Integer
        Dim imin As Integer
        Dim jmin As Integer
        Dim imax As Integer
        Dim jmax As Integer
        Dim tcells(,) As String
        Dim iresult As MsgBoxResult
        Dim xsize As Integer
        Dim ysize As Integer
        Dim xblock As Integer
        Dim yblock As Integer
        Dim ncells As Integer
        Dim cells() As String

        On Error GoTo ERR_PASTEROW

        If My.Computer.Clipboard.ContainsText() = False Then
            Exit Sub
        End If

        Text1.Hide()
        Me.Focus()

        GetClipboardCells(tcells, xsize, ysize)
        ' A clipboard with more than one line is merged into a single sequence after the user
        ' agrees; Cancel aborts.
        If ysize > 1 Then
            iresult = GMsgBox("クリップボードには複数行のデータが格納されています。" & "<BR>" & "データを1行にまとめてから貼り付けます。", MsgBoxStyle.OkCancel, "", Nothing, 0)
            If iresult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        ' Values are flattened with the first index of tcells varying fastest, the same order as
        ' the row paste.
        ncells = xsize * ysize
        ReDim cells(ncells - 1)

        k = 0
        For cc = 0 To ysize - 1
            For j = 0 To xsize - 1
                cells(k) = tcells(j, cc)
                k = k + 1
            Next
        Next

        GetRange(imin, jmin, imax, jmax, False)
        xblock = imax - imin + 1
        yblock = jmax - jmin + 1
        ' Only a single anchor cell is accepted.
        If xblock <> 1 Or yblock <> 1 Then
            GMsgBox("貼り付け先の左上のセルを1つだけ選択してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        If nIndex = 0 Then
            Dim xval As Integer

            ' The user types the number of columns; Val turns text that is not a number into 0,
            ' which aborts the paste below.
            xval = Val(Narrow(GInputBox( _
                Nothing, _
                "データを横方向に貼り付けます。" + "<BR>" + "列数を入力してください。", _
                "", _
                pubPasteFromRow, "5", "", False)))

            If xval <= 0 Then
                Exit Sub
            End If

            ' The accepted count is kept in pubPasteFromRow, which is passed to GInputBox again on
            ' the next call.
            pubPasteFromRow = CStr(xval)
            xsize = xval
            ' The row count is the value count divided by the column count, rounded up: 7 values
            ' in 5 columns gives Int(1.4) = 1, and since 7 > 5 one more row is added, making 2.
            ysize = Int(ncells / xval)
            If ncells > xsize * ysize Then
                ysize = ysize + 1
            End If
        Else

            Dim yval As Integer
            yval = Val(Narrow(GInputBox( _
                Nothing, _
                "データを縦方向に貼り付けます。" + "<BR>" + "行数を入力してください。", _
                "", _
                pubPasteFromRow, "5", "", False)))
            If yval <= 0 Then
                Exit Sub
            End If

            pubPasteFromRow = CStr(yval)
            ysize = yval
            ' Same rounding for a fixed row count: 7 values in 3 rows gives Int(2.33) = 2 columns,
            ' then 3 because 7 > 6.
            xsize = Int(ncells / yval)
            If ncells > xsize * ysize Then
                xsize = xsize + 1
            End If
        End If

        ' Yes grows only the overflowing dimensions, No pastes what fits, and Cancel aborts.
        If imin + xsize > nColCount Or jmin + ysize > nRowCount Then

            iresult = GMsgBox(ASK_EXPAND, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)

            If iresult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            If iresult = MsgBoxResult.Yes Then
                If imin + xsize > nColCount And jmin + ysize > nRowCount Then
                    Resize_Renamed(jmin + ysize, imin + xsize, False)
                Else
                    If imin + xsize > nColCount Then
                        Resize_Renamed(nRowCount, imin + xsize, False)
                    Else
                        Resize_Renamed(jmin + ysize, nColCount, False)
                    End If
                End If
            End If

        End If

        ' 1 - nIndex makes a fixed column count fill across the rows first, and a fixed row count
        ' fill down the columns first.
        StoreData(cells, imin, jmin, xsize, ysize, ncells, 1 - nIndex)

        nSelStartX = imin
        nSelEndX = Min(imin + xsize - 1, nColCount - 1)
        nSelStartY = jmin
        nSelEndY = Min(jmin + ysize - 1, nRowCount - 1)
        nSelX = nSelEndX
        nSelY = nSelEndY
        UpdateSheet()
        Exit Sub
ERR_PASTEROW:
        GMsgBox(ERR_PASTE, MsgBoxStyle.Exclamation, "", Nothing, 0)

    End Sub

    ''' <summary>
    ''' Lays the flat list tcells into an xsize by ysize block at (imin, jmin). nIndex 1 fills row
    ''' by row; any other value fills column by column. Positions past nsize, the number of values,
    ''' are cleared and marked EMPTY_U, which blanks the unused tail of the last row or column.
    ''' </summary>
    Private Sub StoreData(ByVal tcells() As String, ByVal imin As Integer, ByVal jmin As Integer, _
                          ByVal xsize As Integer, ByVal ysize As Integer, ByVal nsize As Integer, _
                          ByVal nIndex As Integer)
        Dim cc As Integer
        Dim i As Integer
        Dim j As Integer

        If bTextMode Then
            cc = 0

            ' With 7 values in 5 columns and 2 rows, row jmin gets values 0 to 4, and row jmin + 1
            ' gets values 5 and 6 and then three cleared cells.
            If nIndex = 1 Then
                For j = 0 To ysize - 1
                    For i = 0 To xsize - 1
                        If jmin + j < nRowCount AndAlso imin + i < nColCount Then
                            If cc < nsize Then
                                dt(imin + i, jmin + j) = tcells(cc)
                                de(imin + i, jmin + j) = CellState.NORMAL
                            Else
                                dt(imin + i, jmin + j) = ""
                                de(imin + i, jmin + j) = CellState.EMPTY_U
                            End If
                        End If
                        ' cc advances even for positions outside the sheet, so clipping never
                        ' shifts later values into other cells.
                        cc = cc + 1
                    Next
                Next
            Else
                ' Column-first order: the index runs down each column before moving one column
                ' right.
                For i = 0 To xsize - 1
                    For j = 0 To ysize - 1
                        If jmin + j < nRowCount AndAlso imin + i < nColCount Then
                            If cc < nsize Then
                                dt(imin + i, jmin + j) = tcells(cc)
                                de(imin + i, jmin + j) = CellState.NORMAL
                            Else
                                dt(imin + i, jmin + j) = ""
                                de(imin + i, jmin + j) = CellState.EMPTY_U
                            End If
                        End If
                        cc = cc + 1
                    Next
                Next
            End If

            Exit Sub
        End If

        ' The numeric branches follow the same two orders, and empty or missing values become 0
        ' marked EMPTY_U.
        cc = 0
        If nIndex = 1 Then
            For j = 0 To ysize - 1
                For i = 0 To xsize - 1
                    If jmin + j < nRowCount AndAlso imin + i < nColCount Then
                        If cc < nsize Then
                            ' A present but empty value is treated like a missing one rather than
                            ' as a zero.
                            If Len(tcells(cc)) <> 0 Then
                                dv(imin + i, jmin + j) = Val(tcells(cc))
                                de(imin + i, jmin + j) = CellState.NORMAL
                            Else
                                dv(imin + i, jmin + j) = 0.0#
                                de(imin + i, jmin + j) = CellState.EMPTY_U
                            End If
                        Else
                            dv(imin + i, jmin + j) = 0.0#
                            de(imin + i, jmin + j) = CellState.EMPTY_U
                        End If
                    End If
                    cc = cc + 1
                Next
            Next
        Else
            For i = 0 To xsize - 1
                For j = 0 To ysize - 1
                    If jmin + j < nRowCount AndAlso imin + i < nColCount Then
                        If cc < nsize Then
                            If Len(tcells(cc)) <> 0 Then
                                dv(imin + i, jmin + j) = Val(tcells(cc))
                                de(imin + i, jmin + j) = CellState.NORMAL
                            Else
                                dv(imin + i, jmin + j) = 0.0#
                                de(imin + i, jmin + j) = CellState.EMPTY_U
                            End If
                        Else
                            dv(imin + i, jmin + j) = 0.0#
                            de(imin + i, jmin + j) = CellState.EMPTY_U
                        End If
                    End If
                    cc = cc + 1
                Next
            Next
        End If
    End Sub
End Class
