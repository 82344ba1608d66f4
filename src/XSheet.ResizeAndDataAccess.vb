' Pastes clipboard text into the sheet in rearranged layouts, rebuilds the cell arrays when the
' sheet is cleared or resized, and moves Single values and Short cell states in bulk between the
' sheet and caller memory. Each paste reads the clipboard through GetClipboardCells, requires a
' one-cell selection from GetRange, may grow the sheet through Resize_Renamed, writes cells, then
' selects the pasted block and calls UpdateSheet. Clear, Resize_Renamed and ResizeInternal choose
' which arrays to allocate by testing bTableMode, then bTextMode, then falling to the numeric
' case, and set the arrays that mode does not use to Nothing. The cell arrays are indexed (column,
' row), while SetData and GetData exchange row-after-row memory, so they transpose through a
' temporary array; the NoExchange variants copy raw column-after-column memory.
Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Treats the whole clipboard as one flat sequence and reflows it into a block at the selected
    ''' cell. nIndex 0 fills column by column using a row count the user enters; any other value
    ''' fills row by row using a column count. The entered count is kept in pubPasteFromCol and
    ''' offered as the default next time.
    ''' </summary>
    Public Sub PasteFromCol(ByVal nIndex As Integer)
        Dim idxx As Integer
        Dim nStartX As Integer
        Dim nStartY As Integer
        Dim msg As MsgBoxResult
        Dim ai As String
        Dim sh As Integer
        Dim sw As Integer
        Dim ah As Integer
        Dim aw As Integer
        Dim strs(,) As String

        On Error GoTo ErrorHandler

        If My.Computer.Clipboard.ContainsText = False Then Exit Sub
        Text1.Hide()
        Me.Focus()

        ' strs comes back indexed (column, row) with width aw and height ah, which is the order
        ' the flattening loop reads it in.
        GetClipboardCells(strs, aw, ah)
        If aw > 1 Then
            msg = GMsgBox("クリップボードには複数列のデータが格納されています。<BR>データを1列にまとめてから貼り付けます。", vbOKCancel)
            If msg = vbCancel Then
                Exit Sub
            End If
        End If

        Dim n As Integer
        ' n counts every clipboard cell; if aw or ah is 0, ars is declared with upper bound -1 and
        ' is empty.
        n = aw * ah
        Dim ars(n - 1) As String
        Dim irx As Integer
        irx = 0
        ' Flattens column by column: a 2-column, 3-row clipboard yields column 0 rows 0..2, then
        ' column 1 rows 0..2.
        For idxx = 0 To aw - 1
            For i = 0 To ah - 1
                ars(irx) = strs(idxx, i)
                irx = irx + 1
            Next i
        Next idxx

        ' GetRange returns start and end coordinates; the two subtractions turn the end into a
        ' width and height, so only a 1x1 selection lets the paste go on.
        GetRange(nStartX, nStartY, sw, sh, False)
        sw = sw - nStartX + 1
        sh = sh - nStartY + 1

        If sw <> 1 Or sh <> 1 Then
            GMsgBox("貼り付け先の左上のセルを1つだけ選択してください。", vbInformation)
            Exit Sub
        End If

        If nIndex = 0 Then ' sheet from vertical column
            ai = GInputBox(Nothing, "データを縦方向に貼り付けます。<BR>行数を入力してください。", "", pubPasteFromCol, "5", "", False)
            ' Val returns 0 for text that isn't a number, so a blank, non-numeric or non-positive
            ' entry ends the paste before anything is written.
            ah = Val(Narrow(ai))
            If ah <= 0 Then
                Exit Sub
            End If
            pubPasteFromCol = CStr(ah)
            ' Width is the ceiling of n / ah: n = 12, ah = 5 gives Int(2.4) = 2, and since 12 > 10
            ' aw becomes 3, leaving the last column with 2 values.
            aw = Int(n / ah)
            If n > aw * ah Then
                aw = aw + 1
            End If
        Else ' sheet from horizontal column
            ai = GInputBox(Nothing, "データを横方向に貼り付けます。<BR>列数を入力してください。", "", pubPasteFromCol, "5", "", False)
            aw = Val(Narrow(ai))
            If aw <= 0 Then
                Exit Sub
            End If
            pubPasteFromCol = CStr(aw)
            ' Height is the ceiling of n / aw, computed the same way as the width in the vertical
            ' branch.
            ah = Int(n / aw)
            If n > aw * ah Then
                ah = ah + 1
            End If
        End If

        ' We need to extend the table
        If nStartX + aw > nColCount Or nStartY + ah > nRowCount Then
            ' Only vbYes grows the sheet; any other answer except vbCancel continues the paste at
            ' the current size.
            msg = GMsgBox(ASK_EXPAND, vbOKCancel Or vbAbortRetryIgnore Or vbQuestion)
            If msg = vbCancel Then
                Exit Sub
            End If
            If msg = vbYes Then
                'User selected Yes, go ahead and resize the table
                If nStartX + aw > nColCount And nStartY + ah > nRowCount Then
                    Resize_Renamed(nStartY + ah, nStartX + aw)
                ElseIf nStartX + aw > nColCount Then
                    Resize_Renamed(nRowCount, nStartX + aw)
                Else
                    Resize_Renamed(nStartY + ah, nColCount)
                End If
            End If
        End If

        StoreData(ars, nStartX, nStartY, aw, ah, n, nIndex)

        nSelStartX = nStartX
        ' The selection is clamped to the last column and row so it stays inside the sheet when it
        ' wasn't enlarged: start column 8 with aw 3 on a 10-column sheet gives 10, clamped to 9.
        nSelEndX = Math.Min(nStartX + aw - 1, nColCount - 1)
        nSelStartY = nStartY
        nSelEndY = Math.Min(nStartY + ah - 1, nRowCount - 1)
        nSelX = nSelEndX
        nSelY = nSelEndY
        UpdateSheet()

        Exit Sub
' Any runtime error after On Error, from the clipboard, the resize or the writes, lands here;
' cells already written stay written.
ErrorHandler:
        GMsgBox(ERR_PASTE, vbExclamation)
    End Sub
    ''' <summary>
    ''' Pastes the clipboard block with its columns spread onto every other sheet column, leaving
    ''' the columns between untouched; rows stay contiguous.
    ''' </summary>
    Public Sub PasteEvery2Col()
        Dim idxx As Integer
        Dim idxy As Integer
        Dim nStartX As Integer
        Dim nStartY As Integer
        Dim nEndY As Integer
        Dim nEndX As Integer
        Dim msg As MsgBoxResult
        Dim ah As Integer
        Dim aw As Integer
        Dim strs(,) As String

        On Error GoTo ErrorHandler

        If My.Computer.Clipboard.ContainsText = False Then Exit Sub
        Text1.Hide()
        Me.Focus()

        GetClipboardCells(strs, aw, ah)

        GetRange(nStartX, nStartY, nEndX, nEndY, False)
        nEndX = nEndX - nStartX + 1
        nEndY = nEndY - nStartY + 1

        If nEndX <> 1 Or nEndY <> 1 Then
            GMsgBox("「1列おきに貼り付け」コマンドは貼り付け先の先頭セルを1つだけ選択してから実行してください。", vbInformation)
            Exit Sub
        End If

        ' We need to extend the table
        If nStartX + 2 * aw - 1 > nColCount Or nStartY + ah > nRowCount Then
            msg = GMsgBox(ASK_EXPAND, vbOKCancel Or vbAbortRetryIgnore Or vbQuestion)
            If msg = vbCancel Then
                Exit Sub
            End If
            If msg = vbYes Then
                'User selected Yes, go ahead and resize the table
                If nStartX + 2 * aw - 1 > nColCount And nStartY + ah > nRowCount Then
                    Resize_Renamed(nStartY + ah, nStartX + 2 * aw - 1)
                ElseIf nStartX + 2 * aw - 1 > nColCount Then
                    Resize_Renamed(nRowCount, nStartX + 2 * aw - 1)
                Else
                    Resize_Renamed(nStartY + ah, nColCount)
                End If
            End If
        End If

        ' Text mode stores the clipboard string as is; the numeric branch parses it with Val.
        If bTextMode Then
            For idxx = 0 To aw - 1
                For idxy = 0 To ah - 1
                    ' Skips cells beyond the sheet edge, which occur when the resize was declined.
                    If nStartY + idxy < nRowCount And nStartX + 2 * idxx < nColCount Then
                        dt(nStartX + 2 * idxx, nStartY + idxy) = strs(idxx, idxy)
                        de(nStartX + 2 * idxx, nStartY + idxy) = CellState.NORMAL
                    End If
                Next idxy
            Next idxx
        Else
            For idxx = 0 To aw - 1
                For idxy = 0 To ah - 1
                    If nStartY + idxy < nRowCount And nStartX + 2 * idxx < nColCount Then
                        ' A nonzero Len counts as True. An empty clipboard cell stores 0 marked
                        ' EMPTY_U, while non-numeric text also parses to 0 but is marked NORMAL.
                        If Len(strs(idxx, idxy)) Then
                            dv(nStartX + 2 * idxx, nStartY + idxy) = Val(strs(idxx, idxy))
                            de(nStartX + 2 * idxx, nStartY + idxy) = CellState.NORMAL
                        Else
                            dv(nStartX + 2 * idxx, nStartY + idxy) = 0.0!
                            de(nStartX + 2 * idxx, nStartY + idxy) = CellState.EMPTY_U
                        End If
                    End If
                Next idxy
            Next idxx
        End If

        nSelStartX = nStartX
        ' Selection ends on the last column actually written, 2 * (aw - 1) to the right of the
        ' start, clamped to the sheet.
        nSelEndX = Math.Min(nStartX + 2 * (aw - 1), nColCount - 1)
        nSelStartY = nStartY
        nSelEndY = Math.Min(nStartY + ah - 1, nRowCount - 1)
        nSelX = nSelEndX
        nSelY = nSelEndY

        UpdateSheet()

        Exit Sub
ErrorHandler:
        GMsgBox(ERR_PASTE, vbExclamation)
    End Sub
    ''' <summary>
    ''' Mirror of PasteEvery2Col: clipboard rows go onto every other sheet row, and columns stay
    ''' contiguous.
    ''' </summary>
    Public Sub PasteEvery2Row()
        Dim idxx As Integer
        Dim idxy As Integer
        Dim nStartX As Integer
        Dim nStartY As Integer
        Dim nEndY As Integer
        Dim nEndX As Integer
        Dim msg As MsgBoxResult
        Dim ah As Integer
        Dim aw As Integer
        Dim strs(,) As String

        On Error GoTo ErrorHandler

        If My.Computer.Clipboard.ContainsText = False Then Exit Sub
        Text1.Hide()
        Me.Focus()

        GetClipboardCells(strs, aw, ah)

        GetRange(nStartX, nStartY, nEndX, nEndY, False)
        nEndX = nEndX - nStartX + 1
        nEndY = nEndY - nStartY + 1

        If nEndX <> 1 Or nEndY <> 1 Then
            GMsgBox("「1行おきに貼り付け」コマンドは貼り付け先の先頭セルを1つだけ選択してから実行してください。", vbInformation)
            Exit Sub
        End If

        ' We need to extend the table
        If nStartX + aw > nColCount Or nStartY + 2 * ah - 1 > nRowCount Then
            msg = GMsgBox(ASK_EXPAND, vbOKCancel Or vbAbortRetryIgnore Or vbQuestion)
            If msg = vbCancel Then
                Exit Sub
            End If
            If msg = vbYes Then
                'User selected Yes, go ahead and resize the table
                If nStartX + aw > nColCount And nStartY + 2 * ah - 1 > nRowCount Then
                    Resize_Renamed(nStartY + 2 * ah - 1, nStartX + aw)
                ElseIf nStartX + aw > nColCount Then
                    Resize_Renamed(nRowCount, nStartX + aw)
                Else
                    Resize_Renamed(nStartY + 2 * ah - 1, nColCount)
                End If
            End If
        End If

        If bTextMode Then
            For idxx = 0 To aw - 1
                For idxy = 0 To ah - 1
                    ' Skips targets beyond the sheet, which occur when the user declined to
                    ' enlarge it.
                    If nStartY + 2 * idxy < nRowCount And nStartX + idxx < nColCount Then
                        dt(nStartX + idxx, nStartY + 2 * idxy) = strs(idxx, idxy)
                        de(nStartX + idxx, nStartY + 2 * idxy) = CellState.NORMAL
                    End If
                Next idxy
            Next idxx
        Else
            For idxx = 0 To aw - 1
                For idxy = 0 To ah - 1
                    If nStartY + 2 * idxy < nRowCount And nStartX + idxx < nColCount Then
                        If Len(strs(idxx, idxy)) Then
                            dv(nStartX + idxx, nStartY + 2 * idxy) = Val(strs(idxx, idxy))
                            de(nStartX + idxx, nStartY + 2 * idxy) = CellState.NORMAL
                        Else
                            dv(nStartX + idxx, nStartY + 2 * idxy) = 0.0!
                            de(nStartX + idxx, nStartY + 2 * idxy) = CellState.EMPTY_U
                        End If
                    End If
                Next idxy
            Next idxx
        End If

        nSelStartX = nStartX
        nSelEndX = Math.Min(nStartX + aw - 1, nColCount - 1)
        nSelStartY = nStartY
        ' Selection ends on the last row written, clamped to the sheet.
        nSelEndY = Math.Min(nStartY + 2 * (ah - 1), nRowCount - 1)
        nSelX = nSelEndX
        nSelY = nSelEndY

        UpdateSheet()

        Exit Sub
ErrorHandler:
        GMsgBox(ERR_PASTE, vbExclamation)
    End Sub
    ''' <summary>
    ''' Throws away all cell contents and allocates fresh arrays of nRows by nCols for the current
    ''' mode, reloading cell width and font size from saved settings first.
    ''' </summary>
    Public Sub Clear(ByVal nRows As Integer, ByVal nCols As Integer, Optional ByVal bPadWithZero As Boolean = False)
        Dim idxy As Integer
        Dim idxx As Integer

        If nRows = 0 Or nCols = 0 Then
            GMsgBox("ワークシートのサイズに0を設定することはできません。", vbExclamation)
            Exit Sub
        End If

        ' Get the cell width from the registry
        Dim cw As Integer
        ' GetSetting returns an empty string when the key is missing, which Val turns into 0, so
        ' the current nCellWidth is kept, and 100 is used only when no width exists at all.
        cw = Val(GetSetting("メタファイル コンポーザ", "FormSettings", "CellWidth"))
        If cw > 0 Then
            nCellWidth = cw
        End If
        If nCellWidth = 0 Then
            nCellWidth = 100
        End If
        Dim fsize As Single
        fsize = Val(GetSetting("メタファイル コンポーザ", "FormSettings", "SheetFontSize"))

        If fsize > 0 Then
            FontSize(fsize)
        End If

        ' A height of 0 is replaced with 10 so the sheet always has a usable row height.
        If nCellHeight = 0 Then
            nCellHeight = 10
        End If

        nRowCount = nRows
        nColCount = nCols

        ' de and cStrs are allocated in every mode; table mode adds text and formatting arrays,
        ' text mode keeps only dt and dAlign, and the numeric case keeps only dv. ReDim without
        ' Preserve fills every element with its type's default value.
        ReDim de(nColCount - 1, nRowCount - 1)
        ReDim cStrs(nColCount - 1)
        If bTableMode Then
            ReDim dt(nColCount - 1, nRowCount - 1)
            ReDim dAlign(nColCount - 1, nRowCount - 1)
            ReDim dBold(nColCount - 1, nRowCount - 1)
            ReDim dItalic(nColCount - 1, nRowCount - 1)
            ReDim dColor(nColCount - 1, nRowCount - 1)
            ReDim dFormat(nColCount - 1, nRowCount - 1)
            dv = Nothing
        ElseIf bTextMode Then
            ReDim dt(nColCount - 1, nRowCount - 1)
            ReDim dAlign(nColCount - 1, nRowCount - 1)
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
            dv = Nothing
        Else
            ReDim dv(nColCount - 1, nRowCount - 1)
            dt = Nothing
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
        End If
        ' dInfo exists only while InfoString is set, matching how both resize methods treat it.
        If InfoString Then
            ReDim dInfo(nColCount - 1, nRowCount - 1)
        Else
            dInfo = Nothing
        End If
        ' With padding or in text mode every cell, row 0 first and then rows 1 onward, is marked
        ' NORMAL; otherwise de keeps the default value from the ReDim.
        If bPadWithZero Or bTextMode Then
            For idxx = 0 To nColCount - 1
                de(idxx, 0) = CellState.NORMAL
            Next idxx
            If nRowCount > 1 Then
                For idxy = 1 To nRowCount - 1
                    For idxx = 0 To nColCount - 1
                        de(idxx, idxy) = CellState.NORMAL
                    Next idxx
                Next idxy
            End If
        End If

        ' Selection and styles return to their zero starting values, because old coordinates may
        ' lie outside the new size.
        nSelStartX = 0
        nSelEndX = 0
        nSelStartY = 0
        nSelEndY = 0
        nSelX = 0
        nSelY = 0
        nStyle = 0
        nBkStyle = 0

        ' The counts are assigned before SetScrolls and UpdateSheet run, and the event is raised
        ' last so handlers read the new counts.
        Call SetScrolls()
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Changes the sheet size while keeping the top-left block that fits in both the old and new
    ''' sizes; cells added by growth start at default values, and the selection returns to the
    ''' origin.
    ''' </summary>
    Public Sub Resize_Renamed(ByVal nRows As Integer, ByVal nCols As Integer, Optional ByVal bPadWithZero As Boolean = False)
        Dim idxx As Integer
        Dim idxy As Integer
        Dim sx As Integer
        Dim sy As Integer

        ' sx and sy are the smaller of old and new sizes: going from 5 rows by 4 columns to 8 rows
        ' by 3 columns copies 5 rows and 3 columns.
        If nRows < nRowCount Then sy = nRows Else sy = nRowCount
        If nCols < nColCount Then sx = nCols Else sx = nColCount

        ' ReDim Preserve on a one-dimensional array keeps the existing entries; cColColor is only
        ' resized while bUseColColor is set.
        ReDim Preserve cStrs(nCols - 1)
        If bUseColColor Then
            ReDim Preserve cColColor(nCols - 1)
        End If
        ' Local names don't match their contents: sAlign receives de, sBold receives dt, and
        ' sTextAlign receives dAlign.
        Dim sAlign(,) As Short
        Dim sBold(,) As String
        Dim sTextAlign(,) As Short
        Dim bBold(,) As Boolean
        Dim bItalic(,) As Boolean
        Dim sColor(,) As String
        Dim sFormat(,) As String
        Dim sValue(,) As Single
        ' Table mode copies all seven per-cell arrays from the overlapping block into the new
        ' ones, then swaps them in.
        If bTableMode Then
            ReDim sAlign(nCols - 1, nRows - 1)
            ReDim sBold(nCols - 1, nRows - 1)
            ReDim sTextAlign(nCols - 1, nRows - 1)
            ReDim bBold(nCols - 1, nRows - 1)
            ReDim bItalic(nCols - 1, nRows - 1)
            ReDim sColor(nCols - 1, nRows - 1)
            ReDim sFormat(nCols - 1, nRows - 1)
            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sAlign(idxx, idxy) = de(idxx, idxy)
                    sBold(idxx, idxy) = dt(idxx, idxy)
                    sTextAlign(idxx, idxy) = dAlign(idxx, idxy)
                    bBold(idxx, idxy) = dBold(idxx, idxy)
                    bItalic(idxx, idxy) = dItalic(idxx, idxy)
                    sColor(idxx, idxy) = dColor(idxx, idxy)
                    sFormat(idxx, idxy) = dFormat(idxx, idxy)
                Next idxx
            Next idxy
            dv = Nothing
            de = Nothing
            dt = Nothing
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
            de = sAlign
            dt = sBold
            dAlign = sTextAlign
            dBold = bBold
            dItalic = bItalic
            dColor = sColor
            dFormat = sFormat
        ElseIf bTextMode Then
            ReDim sAlign(nCols - 1, nRows - 1)
            ReDim sBold(nCols - 1, nRows - 1)
            ReDim sTextAlign(nCols - 1, nRows - 1)
            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sAlign(idxx, idxy) = de(idxx, idxy)
                    sBold(idxx, idxy) = dt(idxx, idxy)
                    sTextAlign(idxx, idxy) = dAlign(idxx, idxy)
                Next idxx
            Next idxy
            de = sAlign
            dt = sBold
            dAlign = sTextAlign
            dv = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
        Else
            ' The numeric case copies de and dv and sets every text and formatting array to
            ' Nothing.
            ReDim sAlign(nCols - 1, nRows - 1)
            ReDim sValue(nCols - 1, nRows - 1)
            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sAlign(idxx, idxy) = de(idxx, idxy)
                    sValue(idxx, idxy) = dv(idxx, idxy)
                Next idxx
            Next idxy
            de = sAlign
            dv = sValue
            dt = Nothing
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
        End If
        ' dInfo is copied over the same overlap only while InfoString is set; otherwise it is
        ' dropped.
        If InfoString Then
            Dim sInfo(nCols - 1, nRows - 1) As String
            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sInfo(idxx, idxy) = dInfo(idxx, idxy)
                Next idxx
            Next idxy
            dInfo = sInfo
        Else
            dInfo = Nothing
        End If
        ' Padding overwrites every cell, including preserved ones, with NORMAL.
        If bPadWithZero Or bTextMode Then
            For idxy = 0 To nRows - 1
                For idxx = 0 To nCols - 1
                    de(idxx, idxy) = CellState.NORMAL
                Next idxx
            Next idxy
        End If

        nSelStartX = 0
        nSelEndX = 0
        nSelStartY = 0
        nSelEndY = 0
        nSelX = 0
        nSelY = 0
        ' The counts change only after every copy, since the loops index the old arrays within
        ' bounds taken from the old counts.
        nRowCount = nRows
        nColCount = nCols
        Call SetScrolls()
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Same size change as Resize_Renamed, but it copies cStrs by hand, has no padding option,
    ''' leaves cColColor alone, and clamps the selection instead of resetting it.
    ''' </summary>
    Private Sub ResizeInternal(ByVal nRows As Integer, ByVal nCols As Integer)
        Dim idxx As Integer
        Dim idxy As Integer
        Dim sx As Integer
        Dim sy As Integer

        If nRows < nRowCount Then sy = nRows Else sy = nRowCount
        If nCols < nColCount Then sx = nCols Else sx = nColCount

        ' The new cStrs receives the first sx entries; entries added by growth stay Nothing.
        Dim tmpStrs(nCols - 1) As String
        For i = 0 To sx - 1
            tmpStrs(i) = cStrs(i)
        Next i
        cStrs = tmpStrs

        If bTableMode Then
            Dim sAlign(nCols - 1, nRows - 1) As Short
            Dim sBold(nCols - 1, nRows - 1) As String
            Dim sTextAlign(nCols - 1, nRows - 1) As Short
            Dim bBold(nCols - 1, nRows - 1) As Boolean
            Dim bItalic(nCols - 1, nRows - 1) As Boolean
            Dim sColor(nCols - 1, nRows - 1) As String
            Dim sFormat(nCols - 1, nRows - 1) As String

            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sAlign(idxx, idxy) = de(idxx, idxy)
                    sBold(idxx, idxy) = dt(idxx, idxy)
                    sTextAlign(idxx, idxy) = dAlign(idxx, idxy)
                    bBold(idxx, idxy) = dBold(idxx, idxy)
                    bItalic(idxx, idxy) = dItalic(idxx, idxy)
                    sColor(idxx, idxy) = dColor(idxx, idxy)
                    sFormat(idxx, idxy) = dFormat(idxx, idxy)
                Next idxx
            Next idxy

            de = sAlign
            dt = sBold
            dAlign = sTextAlign
            dBold = bBold
            dItalic = bItalic
            dColor = sColor
            dFormat = sFormat
        ElseIf bTextMode Then
            Dim sAlign(nCols - 1, nRows - 1) As Short
            Dim sBold(nCols - 1, nRows - 1) As String
            Dim sTextAlign(nCols - 1, nRows - 1) As Short

            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sAlign(idxx, idxy) = de(idxx, idxy)
                    sBold(idxx, idxy) = dt(idxx, idxy)
                    sTextAlign(idxx, idxy) = dAlign(idxx, idxy)
                Next idxx
            Next idxy

            de = sAlign
            dt = sBold
            dAlign = sTextAlign
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
        Else
            ' In this branch sBold is a Single array and receives dv, not text.
            Dim sAlign(nCols - 1, nRows - 1) As Short
            Dim sBold(nCols - 1, nRows - 1) As Single
            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sAlign(idxx, idxy) = de(idxx, idxy)
                    sBold(idxx, idxy) = dv(idxx, idxy)
                Next idxx
            Next idxy
            de = sAlign
            dv = sBold
            dt = Nothing
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
        End If

        If InfoString Then
            Dim sInfo(nCols - 1, nRows - 1) As String
            For idxy = 0 To sy - 1
                For idxx = 0 To sx - 1
                    sInfo(idxx, idxy) = dInfo(idxx, idxy)
                Next idxx
            Next idxy
            dInfo = sInfo
        Else
            dInfo = Nothing
        End If

        ' Text mode marks every cell NORMAL, as the other resize and Clear do.
        If bTextMode Then
            For idxy = 0 To nRows - 1
                For idxx = 0 To nCols - 1
                    de(idxx, idxy) = CellState.NORMAL
                Next idxx
            Next idxy
        End If

        ' Clamping keeps the selection inside the new bounds: shrinking to 4 columns turns a
        ' selection of 2..6 into 2..3, and a start of 5 would become 3.
        If nSelEndX >= nCols - 1 Then
            nSelEndX = nCols - 1
        End If
        If nSelStartX > nSelEndX Then
            nSelStartX = nSelEndX
        End If
        If nSelEndY >= nRows - 1 Then
            nSelEndY = nRows - 1
        End If
        If nSelStartY > nSelEndY Then
            nSelStartY = nSelEndY
        End If

        nRowCount = nRows
        nColCount = nCols
        Call SetScrolls()
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Sets both start coordinates to -1 and leaves the end coordinates as they are before
    ''' redrawing.
    ''' </summary>
    Public Sub SelectAll()
        nSelStartX = -1
        nSelStartY = -1
        UpdateSheet()
    End Sub
    ''' <summary>
    ''' Loads the numeric sheet from a caller buffer of (nDim1 + 1) * (nDim2 + 1) Singles, where
    ''' nDim1 and nDim2 are the last column and row indices. Row r, column c is read at offset r *
    ''' nColCount + c. Does nothing in text mode. Every cell becomes NORMAL, and selection and
    ''' scrolling return to the top-left.
    ''' </summary>
    Public Sub SetData(ByRef lpSingle As Single, ByVal nDim1 As Integer, ByVal nDim2 As Integer)
        If bTextMode Then Exit Sub
        nRowCount = nDim2 + 1
        nColCount = nDim1 + 1
        ReDim cStrs(nColCount - 1)
        ReDim dv(nColCount - 1, nRowCount - 1)
        ReDim de(nColCount - 1, nRowCount - 1)

        Dim lpS(nRowCount - 1, nColCount - 1) As Single
        ' The length is in bytes, four per Single: 3 rows by 2 columns copies 24 bytes, and the
        ' caller's buffer must hold at least that many.
        RtlMoveMemorySS(lpS(0, 0), lpSingle, nRowCount * nColCount * 4)

        ' Each parallel iteration handles one column ii and writes only dv and de entries in that
        ' column, so no two iterations write the same element.
        Threading.Tasks.Parallel.For(0, nColCount, Sub(ii)
                                                       For jj = 0 To nRowCount - 1
                                                           dv(ii, jj) = lpS(jj, ii)
                                                           de(ii, jj) = CellState.NORMAL
                                                       Next
                                                   End Sub)
        nSelStartX = 0
        nSelEndX = 0
        nSelStartY = 0
        nSelEndY = 0
        nSelX = 0
        nSelY = 0
        nColLeft = 0
        nRowTop = 0
        Call SetScrolls()
        ' Sets both scroll bars back to 0 to match nColLeft and nRowTop reset above.
        Call SetScrollPos(0, 0)
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Same as SetData but without transposing: the buffer must already be column after column,
    ''' with row r of column c at offset c * nRowCount + r.
    ''' </summary>
    Public Sub SetDataNoExchange(ByRef lpSingle As Single, ByVal nDim1 As Integer, ByVal nDim2 As Integer)
        If bTextMode Then Exit Sub
        nRowCount = nDim2 + 1
        nColCount = nDim1 + 1
        ReDim cStrs(nColCount - 1)
        ReDim dv(nColCount - 1, nRowCount - 1)
        ReDim de(nColCount - 1, nRowCount - 1)

        RtlMoveMemorySS(dv(0, 0), lpSingle, nRowCount * nColCount * 4)

        For idxx = 0 To nColCount - 1
            For idxy = 0 To nRowCount - 1
                de(idxx, idxy) = CellState.NORMAL
            Next idxy
        Next idxx
        nSelStartX = 0
        nSelEndX = 0
        nSelStartY = 0
        nSelEndY = 0
        nSelX = 0
        nSelY = 0
        nColLeft = 0
        nRowTop = 0
        Call SetScrolls()
        Call SetScrollPos(0, 0)
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Copies Short flags straight into de, two bytes each, in the same column-after-column layout.
    ''' de is not reallocated here, so it must already hold at least rows times columns entries, for
    ''' example from a SetDataNoExchange call with the same dimensions.
    ''' </summary>
    Public Sub SetDataEmptyFlagNoExchange(ByRef lpShort As Short, ByVal nDim1 As Integer, ByVal nDim2 As Integer)
        If bTextMode Then Exit Sub
        nRowCount = nDim2 + 1
        nColCount = nDim1 + 1
        RtlMoveMemoryHH(de(0, 0), lpShort, nRowCount * nColCount * 2)
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Like SetData, but the source is an Integer address and the transpose uses plain loops; cStrs
    ''' keeps its current size.
    ''' </summary>
    Public Sub SetDataByPtr(ByVal lpSinglePtr As Integer, ByVal nDim1 As Integer, ByVal nDim2 As Integer)
        If bTextMode Then Exit Sub
        Dim idxy As Integer
        Dim idxx As Integer

        nRowCount = nDim2 + 1
        nColCount = nDim1 + 1
        ReDim dv(nColCount - 1, nRowCount - 1)
        ReDim de(nColCount - 1, nRowCount - 1)

        Dim lpS(nRowCount - 1, nColCount - 1) As Single
        RtlMoveMemorySSPtr(lpS(0, 0), lpSinglePtr, nRowCount * nColCount * 4)

        For idxx = 0 To nColCount - 1
            For idxy = 0 To nRowCount - 1
                dv(idxx, idxy) = lpS(idxy, idxx)
                de(idxx, idxy) = CellState.NORMAL
            Next idxy
        Next idxx
        nSelStartX = 0
        nSelEndX = 0
        nSelStartY = 0
        nSelEndY = 0
        nSelX = 0
        nSelY = 0
        nColLeft = 0
        nRowTop = 0
        Call SetScrolls()
        Call SetScrollPos(0, 0)
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Sets only the position (SIF_POS) of both scroll bars through the Win32 SetScrollInfo call,
    ''' with the redraw argument set; cbSize must carry the structure size. The same structure is
    ''' reused for the vertical bar after changing nPos.
    ''' </summary>
    Private Sub SetScrollPos(ByVal hpos As Integer, ByVal vpos As Integer)
        Dim si As SCROLLINFO
        si.cbSize = Len(si)
        si.fMask = SIF_POS Or SIF_DISABLENOSCROLL
        si.nPos = hpos
        SetScrollInfo(Me.Handle.ToInt32, SB_HORZ, si, 1)
        si.nPos = vpos
        SetScrollInfo(Me.Handle.ToInt32, SB_VERT, si, 1)
    End Sub
    ''' <summary>
    ''' Reverse of SetData: transposes dv into row-after-row order by column in parallel, then
    ''' copies rows times columns Singles into the caller's buffer, which must be large enough.
    ''' </summary>
    Public Sub GetData(ByRef lpSingle As Single)
        If bTextMode Then Exit Sub

        Dim lpS(nRowCount - 1, nColCount - 1) As Single
        Threading.Tasks.Parallel.For(0, nColCount, Sub(ii)
                                                       For jj = 0 To nRowCount - 1
                                                           lpS(jj, ii) = dv(ii, jj)
                                                       Next
                                                   End Sub)

        RtlMoveMemorySS(lpSingle, lpS(0, 0), nRowCount * nColCount * 4)
    End Sub
    ''' <summary>
    ''' Copies dv in its own column-after-column order with no transpose, the layout
    ''' SetDataNoExchange reads.
    ''' </summary>
    Public Sub GetDataNoExChange(ByRef lpSingle As Single)
        If bTextMode Then Exit Sub
        RtlMoveMemorySS(lpSingle, dv(0, 0), nRowCount * nColCount * 4)
    End Sub
    ''' <summary>
    ''' Copies the de flags out, two bytes per cell, in column-after-column order.
    ''' </summary>
    Public Sub GetDataEmptyFlagNoExChange(ByRef lpShort As Short)
        If bTextMode Then Exit Sub
        RtlMoveMemoryHH(lpShort, de(0, 0), nRowCount * nColCount * 2)
    End Sub
    ''' <summary>
    ''' Swaps two Integers through their ByRef arguments; AggressiveInlining asks the JIT to inline
    ''' the call.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Private Sub lswap(ByRef n1 As Integer, ByRef n2 As Integer)
        Dim ii As Integer
        ii = n1
        n1 = n2
        n2 = ii
    End Sub
End Class
