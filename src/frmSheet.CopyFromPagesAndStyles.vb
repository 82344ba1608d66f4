' Handles a sheet's edit, page and conditional-style menu commands. The largest routine gathers
' the same selected block from a same-sized table on each listed page into tab- and CR-delimited
' text for the clipboard, and the bLast fields carry its dialog choices from one run to the next.
' Three handlers keep the sheet's list of conditional styles (XSheet1.cStyle, counted by
' XSheet1.nStyle) in order, storing each range with an exclusive end, and every change ends with
' UpdateSheet. In every range from GetRange, i indexes columns and j indexes rows, so cells are
' read as (j, i), row first.
Partial Public Class frmSheet
    Inherits DialogForm

    ''' <summary>
    ''' These fields are updated only after the copy dialog closes with OK and a non-empty page
    ''' list. The four check-box fields are written only when their box was enabled, so a box
    ''' disabled for the current selection shape keeps the earlier choice for later runs.
    ''' </summary>
    Private bLastPageNum As Boolean
    Private bLastNoInsertSpace As Boolean
    Private bLastColMatch As Boolean
    Private bLastRowMatch As Boolean
    ''' <summary>
    ''' Unlike the check-box fields, this is written on every accepted run from whichever delimiter
    ''' option was left checked.
    ''' </summary>
    Private bLastDelimTab As Boolean

    '積分
    Private Sub DoIntegral()
        Dim i As Integer, j As Integer
        Dim i1 As Integer, i2 As Integer, j1 As Integer, j2 As Integer
        With XSheet1
            ' i1..i2 is the selected column span and j1..j2 the row span. They are used as
            ' inclusive bounds in the loops below.
            .GetRange(i1, j1, i2, j2, True)

            Dim dSum As Double = 0

            For i = i1 To i2
                dSum = 0
                For j = j1 To j2
                    ' dSum is reset at the top of each column, so each column gets its own running
                    ' total. For example, a column of 1 and 2 followed by a column of 3 gives 1, 3
                    ' and 3.
                    dSum = dSum + .CellValue(j, i)
                    .CellValue(j, i) = dSum
                Next j
            Next i
            ' Called once, after every cell in the range has been rewritten.
            .UpdateSheet()
        End With
    End Sub

    '重複チェック
    Private Sub MenuCheckDup_Click(sender As Object, e As EventArgs) Handles MenuCheckDup.Click
        XSheet1.CheckDup()
    End Sub

    '逆順(上下)
    Private Sub MenuReverseUD_Click(sender As Object, e As EventArgs) Handles MenuReverseUD.Click
        XSheet1.ReverseUD()
    End Sub

    '逆順(左右)
    Private Sub MenuReverseLR_Click(sender As Object, e As EventArgs) Handles MenuReverseLR.Click
        XSheet1.ReverseLR()
    End Sub

    '上にシフト
    Private Sub MenuShiftUp_Click(sender As Object, e As EventArgs) Handles MenuShiftUp.Click
        ' Up and down pass +1 and -1 to the same ShiftUD call. Left and right below follow the
        ' same sign pattern with ShiftLR.
        XSheet1.ShiftUD(1)
    End Sub

    '下にシフト
    Private Sub MenuShiftDown_Click(sender As Object, e As EventArgs) Handles MenuShiftDown.Click
        XSheet1.ShiftUD(-1)
    End Sub

    '左にシフト
    Private Sub MenuShiftLeft_Click(sender As Object, e As EventArgs) Handles MenuShiftLeft.Click
        XSheet1.ShiftLR(1)
    End Sub

    '右にシフト
    Private Sub MenuShiftRight_Click(sender As Object, e As EventArgs) Handles MenuShiftRight.Click
        XSheet1.ShiftLR(-1)
    End Sub

    '列情報の複写
    Private Sub MenuCopyColInfo_0_Click(sender As Object, e As EventArgs) Handles MenuCopyColInfo_0.Click
        XSheet1.CopyColInfo(0)
    End Sub
    Private Sub MenuCopyColInfo_1_Click(sender As Object, e As EventArgs) Handles MenuCopyColInfo_1.Click
        XSheet1.CopyColInfo(1)
    End Sub

    '選択範囲の最大値を値をコピー
    Private Sub pnlMax_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlMax.Click
        CopyValue(XSheet1.StatMax)
    End Sub

    '昇順整列
    Private Sub MenuEdit_Sort_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEdit_Sort_0.Click
        DoSort(0)
    End Sub

    '降順整列
    Private Sub MenuEdit_Sort_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEdit_Sort_1.Click
        DoSort(1)
    End Sub

    '[ページ]メニュー[複数ページからコピー]コマンド
    Private Sub MenuCopyFromPages_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuCopyFromPages.Click
        Dim formCopyCells As frmCopyCells
        Dim i1 As Integer, i2 As Integer, j1 As Integer, j2 As Integer
        Dim i As Integer, j As Integer, iPage As Integer
        Dim m1 As MfMake, m2 As MfMake
        Dim nColMin As Integer
        Dim sBuf As String
        Dim nPage As Integer
        Dim nCol As Integer, nCol1 As Integer, nCol2 As Integer, nColStep As Integer, nColPos As Integer
        Dim nRow As Integer, nRow1 As Integer, nRow2 As Integer, nRowStep As Integer, nRowPos As Integer, nRowPosStart As Integer
        Dim nRowOffset As Integer, nRowFound As Integer, nColOffset As Integer, nColFound As Integer
        Dim nTemp As Integer, bDelimCR As Boolean, bPageNum As Boolean, sPageNum As String
        Dim bInsertSpace As Boolean, bCopyAsValue As Boolean, bReverseLR As Boolean, bReverseUD As Boolean, bSwap As Boolean, bColMatch As Boolean, bRowMatch As Boolean
        ' sCells holds the gathered cell texts in output order. Its shape depends on whether pages
        ' are stacked vertically (CR) or side by side (tab). sPageStr holds the 1-based page
        ' number for each filled slot.
        Dim sCells(,) As String, sPageStr() As String
        Dim sColStr() As String
        Dim bSpace As Boolean

        ' Any runtime error jumps straight to the end. The copy is then abandoned without a
        ' message, and the clipboard is written only if the run reaches its last step.
        On Error GoTo EXT

        If MfActive Is Nothing Then Exit Sub

        ' Restores the sheet into a scratch copy of the active table. A caption different from the
        ' live object's is taken to mean that the sheet holds edits the table does not have yet.
        Dim m1b As New MfMake
        MfActive.CopyObject(m1b, False, False)
        RestoreTableSub(m1b, XFuncStr, YFuncStr, XSheet1, 0, True)

        If m1b.Caption <> MfActive.Caption Then
            ' The message says the command can only run after the edits are applied to the table,
            ' and that it will apply them now. Cancel leaves everything untouched.
            If GMsgBox("[複数ページからコピー]は編集結果をテーブルに反映させてからでないと実行できません。<BR>編集結果をテーブルに反映させます。", vbOKCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then
                Exit Sub
            End If
            ' Applies the edits to the active object itself, redraws and marks the document as
            ' edited, so that each page is compared against current data.
            RestoreTableSub(MfActive, XFuncStr, YFuncStr, XSheet1, 0, False)
            frmMain.Redraw(False)
            frmMain.bEditFlag = True
        End If

        CenterAlign(frmCopyCells, DLG_VERTPOS.DVP_Center)
        ' The selection is read without the flag used in DoIntegral. Its bounds decide which
        ' dialog options can be offered.
        XSheet1.GetRange(i1, j1, i2, j2, False)
        formCopyCells = frmCopyCells
        formCopyCells.txtPages.Text = frmMain.sGetPageList
        formCopyCells.Tag = Nothing
        ' Page numbers and blank-page spacing are offered only when the selection is a single row,
        ' a single column or a single cell. A true 2-D block has no single line on which to put a
        ' page label.
        If i1 < i2 And j1 < j2 Then
            formCopyCells.chkPageNum.Checked = False
            formCopyCells.chkPageNum.Enabled = False
            formCopyCells.chkInsertSpace.Checked = False
            formCopyCells.chkInsertSpace.Enabled = False
        Else
            formCopyCells.chkPageNum.Checked = bLastPageNum
            formCopyCells.chkPageNum.Enabled = True
            ' bLastNoInsertSpace holds the inverse of the check box, so its default of False shows the box
            ' checked.
            formCopyCells.chkInsertSpace.Checked = Not bLastNoInsertSpace
            formCopyCells.chkInsertSpace.Enabled = True
        End If
        ' Column matching keys on the text in the first selected row, so it needs more than one
        ' row. Row matching below keys on the first selected column, so it needs more than one
        ' column.
        If j1 <> j2 Then
            formCopyCells.chkColMatch.Checked = bLastColMatch
            formCopyCells.chkColMatch.Enabled = True
        Else
            formCopyCells.chkColMatch.Checked = False
            formCopyCells.chkColMatch.Enabled = False

        End If
        If i1 <> i2 Then
            formCopyCells.chkRowMatch.Checked = bLastRowMatch
            formCopyCells.chkRowMatch.Enabled = True
        Else
            formCopyCells.chkRowMatch.Checked = False
            formCopyCells.chkRowMatch.Enabled = False
        End If
        ' A single cell has no natural direction, so the last delimiter choice is restored.
        If i1 = i2 And j1 = j2 Then
            formCopyCells.optDelimTab.Checked = bLastDelimTab
            formCopyCells.optDelimCR.Checked = Not bLastDelimTab
        Else
            ' A single row defaults to tab and a single column to CR. For a block neither is set
            ' unless bLastDelimTab selects tab. If the CR option is left unset, bDelimCR reads False, which
            ' gives the side-by-side layout.
            formCopyCells.optDelimTab.Checked = (i1 = i2)
            formCopyCells.optDelimCR.Checked = (j1 = j2)
            If formCopyCells.optDelimTab.Checked = False AndAlso formCopyCells.optDelimCR.Checked = False AndAlso bLastDelimTab Then
                formCopyCells.optDelimTab.Checked = True
                formCopyCells.optDelimCR.Checked = False
            End If
        End If
        formCopyCells.TopMost = MenuTopMost.Checked
        If formCopyCells.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' A blank page list ends the command quietly, and none of the remembered options are
        ' saved.
        If Len(Trim(formCopyCells.txtPages.Text)) <> 0 Then
            If formCopyCells.chkPageNum.Enabled Then
                bLastPageNum = formCopyCells.chkPageNum.Checked
            End If
            If formCopyCells.chkInsertSpace.Enabled Then
                bLastNoInsertSpace = Not formCopyCells.chkInsertSpace.Checked
            End If
            If formCopyCells.chkColMatch.Enabled Then
                bLastColMatch = formCopyCells.chkColMatch.Checked
            End If
            If formCopyCells.chkRowMatch.Enabled Then
                bLastRowMatch = formCopyCells.chkRowMatch.Checked
            End If
            ' The normalized list is stored back, and it pre-fills the dialog's page box on the
            ' next run.
            frmMain.sGetPageList = Narrow(formCopyCells.txtPages.Text)
            bCopyAsValue = formCopyCells.chkCopyAsValue.Checked
            bDelimCR = formCopyCells.optDelimCR.Checked
            bLastDelimTab = formCopyCells.optDelimTab.Checked
            bPageNum = formCopyCells.chkPageNum.Checked
            sPageNum = formCopyCells.txtPageNum.Text
            bInsertSpace = formCopyCells.chkInsertSpace.Checked
            bReverseLR = formCopyCells.chkLeftRight.Checked
            bReverseUD = formCopyCells.chkTopBottom.Checked
            bSwap = formCopyCells.chkSwap.Checked
            bColMatch = formCopyCells.chkColMatch.Checked
            bRowMatch = formCopyCells.chkRowMatch.Checked
            formCopyCells = Nothing

            Application.DoEvents() '念のため

            ' xs is the scratch sheet into which GetTableData loads each page's table before its
            ' cells are read.
            xs.TableMode = True
            Dim sb As New System.Text.StringBuilder()
            '貼り付けるページの枚数をnPageに求める
            sBuf = Mid(AnalyzePage(frmMain.sGetPageList), 2)
            Do
                nTemp = InStr(sBuf, ",")
                If nTemp = 0 Then Exit Do
                sBuf = Mid(sBuf, nTemp + 1)
                nPage = nPage + 1
            Loop

            sBuf = Mid(AnalyzePage(frmMain.sGetPageList), 2)
            If bDelimCR Then
                ' CR stacks the pages vertically. For a 3-row by 2-column selection over 4 pages
                ' it makes sCells(11, 1), which is 12 rows by 2 columns. Tab places the pages side
                ' by side, so the same case gives sCells(2, 7).
                ReDim sCells((nPage * (j2 + 1 - j1) - 1), (i2 - i1))
            Else
                ReDim sCells((j2 - j1), (nPage * (i2 + 1 - i1) - 1))
            End If
            ReDim sPageStr(nPage)
            If bColMatch Then
                ' sColStr is indexed by the absolute column (column match) or row (row match) of
                ' the active sheet. It is therefore sized to the upper bound i2 or j2, not to the
                ' selection width.
                ReDim sColStr(i2)
            ElseIf bRowMatch Then
                ReDim sColStr(j2)
            End If
            ' nPage is reused as the index of the next slot to fill. A page with no matching
            ' table, when spacing is off, takes no slot, so the final count can be lower than the
            ' one used for sizing. The output loops use this final count.
            nPage = 0
            Do
                nTemp = InStr(sBuf, ",")
                If nTemp = 0 Then Exit Do
                ' Turns the 1-based page entry into a 0-based collection index. Entries outside
                ' 0..MfPageMax, including non-numeric ones that Val reads as 0, are skipped.
                nColMin = CInt2(Val(Strings.Left(sBuf, nTemp - 1)) - 1)
                sBuf = Mid(sBuf, nTemp + 1)
                If 0 <= nColMin And nColMin <= MfPageMax Then
                    m2 = Nothing
                    ' Only tables with the same row and column counts as the active sheet qualify.
                    ' One whose MinX and MinY are both within 5 units of the active table's wins
                    ' at once. Otherwise m2 ends up as the last same-sized table on the page.
                    For Each m1 In MfCollection(nColMin)
                        If m1.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If m1.FundType = "table" Then
                                ' Passing Nothing reads only the table's size into nRow and nCol,
                                ' without loading any cells.
                                GetTableData(m1, nRow, nCol, Nothing)
                                If nRow = XSheet1.RowCount And nCol = XSheet1.ColCount Then
                                    m2 = m1
                                    If Math.Abs(m1.MinX - MfActive.MinX) < 5 Then
                                        If Math.Abs(m1.MinY - MfActive.MinY) < 5 Then Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                    If m2 IsNot Nothing Then
                        GetTableData(m2, nRow, nCol, xs)
                        ' The selection's last column and row must exist in the page's table. If
                        ' they do not, the page still gets a slot and page number below, but no
                        ' cells are written for it.
                        If i2 < nCol And j2 < nRow Then
                            If bDelimCR Then
                                If bRowMatch Then
                                    ' The match keys are the active sheet's texts in the first
                                    ' selected column. They are captured once, on the first filled
                                    ' page, and are then compared on every page.
                                    If nPage = 0 Then
                                        For j = j1 To j2
                                            sColStr(j) = XSheet1.CellTextEx(j, i1, False)
                                        Next
                                    End If
                                    ' Each selected row j searches the page for the row whose
                                    ' key-column text equals the key, starting at j and widening
                                    ' outward. At each distance it tries below before above. For
                                    ' example, if the key for row 5 sits at rows 3 and 7, distance
                                    ' 2 checks row 7 first and picks it.
                                    For j = j1 To j2
                                        nRowFound = -1
                                        nRowOffset = 0
                                        Do
                                            ' The search ends only when both directions are out of
                                            ' range, that is, below row 0 and at or beyond nRow.
                                            If j - nRowOffset < 0 And nRow <= j + nRowOffset Then Exit Do
                                            If (j + nRowOffset < nRow AndAlso xs.CellTextEx(j + nRowOffset, i1, False) = sColStr(j)) Then
                                                nRowFound = j + nRowOffset
                                                Exit Do
                                            End If
                                            If (j - nRowOffset >= 0 AndAlso xs.CellTextEx(j - nRowOffset, i1, False) = sColStr(j)) Then
                                                nRowFound = j - nRowOffset
                                                Exit Do
                                            End If
                                            nRowOffset = nRowOffset + 1
                                        Loop
                                        ' When no row matches, this row's cells stay Nothing,
                                        ' which appends as empty text. nRowPos still advances so
                                        ' the later rows keep their places.
                                        If nRowFound >= 0 Then
                                            For i = i1 To i2
                                                sCells(nRowPos, i - i1) = xs.CellTextEx(nRowFound, i, bCopyAsValue)
                                            Next
                                        End If

                                        nRowPos = nRowPos + 1
                                    Next
                                ElseIf bColMatch Then
                                    ' Column matching uses the active sheet's texts in the first
                                    ' selected row as keys and searches the page's columns outward
                                    ' from each column's own index, in the same way as the row
                                    ' search.
                                    If nPage = 0 Then
                                        For i = i1 To i2
                                            sColStr(i) = XSheet1.CellTextEx(j1, i, False)
                                        Next
                                    End If
                                    ' All found columns of one page fill the same block of rows.
                                    ' nRowPos is therefore reset to the block's start before each
                                    ' column writes down its values.
                                    nRowPosStart = nRowPos
                                    For i = i1 To i2
                                        nColFound = -1
                                        nColOffset = 0
                                        Do
                                            If i - nColOffset < 0 And nCol <= i + nColOffset Then Exit Do
                                            If (i + nColOffset < nCol AndAlso xs.CellTextEx(j1, i + nColOffset, False) = sColStr(i)) Then
                                                nColFound = i + nColOffset
                                                Exit Do
                                            End If
                                            If (i - nColOffset >= 0 AndAlso xs.CellTextEx(j1, i - nColOffset, False) = sColStr(i)) Then
                                                nColFound = i - nColOffset
                                                Exit Do
                                            End If
                                            nColOffset = nColOffset + 1
                                        Loop
                                        If nColFound >= 0 Then
                                            nRowPos = nRowPosStart
                                            For j = j1 To j2
                                                sCells(nRowPos, i - i1) = xs.CellTextEx(j, nColFound, bCopyAsValue)
                                                nRowPos = nRowPos + 1
                                            Next
                                        End If
                                    Next
                                Else
                                    For j = j1 To j2
                                        For i = i1 To i2
                                            sCells(nRowPos, i - i1) = xs.CellTextEx(j, i, bCopyAsValue)
                                        Next
                                        nRowPos = nRowPos + 1
                                    Next
                                End If
                            Else
                                ' Side-by-side layout: page n's block starts at column n ×
                                ' selection width. The position is recomputed from nPage rather
                                ' than carried over from earlier pages.
                                If bRowMatch Then
                                    If nPage = 0 Then
                                        For j = j1 To j2
                                            sColStr(j) = XSheet1.CellTextEx(j, i1, False)
                                        Next
                                    End If
                                    For j = j1 To j2
                                        nRowFound = -1
                                        nRowOffset = 0
                                        Do
                                            If j - nRowOffset < 0 And nRow <= j + nRowOffset Then Exit Do
                                            If (j + nRowOffset < nRow AndAlso xs.CellTextEx(j + nRowOffset, i1, False) = sColStr(j)) Then
                                                nRowFound = j + nRowOffset
                                                Exit Do
                                            End If
                                            If (j - nRowOffset >= 0 AndAlso xs.CellTextEx(j - nRowOffset, i1, False) = sColStr(j)) Then
                                                nRowFound = j - nRowOffset
                                                Exit Do
                                            End If
                                            nRowOffset = nRowOffset + 1
                                        Loop
                                        If nRowFound >= 0 Then
                                            ' Recomputed for each found row, so an unmatched row
                                            ' leaves its cells empty without shifting the columns
                                            ' of later rows.
                                            nColPos = nPage * (i2 - i1 + 1)
                                            For i = i1 To i2
                                                sCells(j - j1, nColPos) = xs.CellTextEx(nRowFound, i, bCopyAsValue)
                                                nColPos = nColPos + 1
                                            Next
                                        End If
                                    Next
                                ElseIf bColMatch Then
                                    If nPage = 0 Then
                                        For i = i1 To i2
                                            sColStr(i) = XSheet1.CellTextEx(j1, i, False)
                                        Next
                                    End If
                                    nColPos = nPage * (i2 - i1 + 1)
                                    For i = i1 To i2
                                        nColFound = -1
                                        nColOffset = 0
                                        Do
                                            If i - nColOffset < 0 And nCol <= i + nColOffset Then Exit Do
                                            If (i + nColOffset < nCol AndAlso xs.CellTextEx(j1, i + nColOffset, False) = sColStr(i)) Then
                                                nColFound = i + nColOffset
                                                Exit Do
                                            End If
                                            If (i - nColOffset >= 0 AndAlso xs.CellTextEx(j1, i - nColOffset, False) = sColStr(i)) Then
                                                nColFound = i - nColOffset
                                                Exit Do
                                            End If
                                            nColOffset = nColOffset + 1
                                        Loop
                                        If nColFound >= 0 Then
                                            For j = j1 To j2
                                                sCells(j - j1, nColPos) = xs.CellTextEx(j, nColFound, bCopyAsValue)
                                            Next
                                        End If
                                        ' Advances even when no column matched, so each key column
                                        ' keeps its own output column within the page block.
                                        nColPos = nColPos + 1
                                    Next
                                Else
                                    For j = j1 To j2
                                        nColPos = nPage * (i2 - i1 + 1)
                                        For i = i1 To i2
                                            sCells(j - j1, nColPos) = xs.CellTextEx(j, i, bCopyAsValue)
                                            nColPos = nColPos + 1
                                        Next
                                    Next
                                End If
                            End If
                        End If
                        ' The slot's label is the 1-based page number. The assignment converts it
                        ' to a string.
                        sPageStr(nPage) = nColMin + 1
                        nPage = nPage + 1
                    ElseIf bInsertSpace Then
                        sPageStr(nPage) = nColMin + 1
                        nPage = nPage + 1
                        If bDelimCR Then
                            nRowPos = nRowPos + 1
                        Else
                            nColPos = nColPos + 1
                        End If
                    End If
                End If
            Loop
            ' Output phase. nRowPos and nColPos now mark the start of the current page's block in
            ' sCells.
            nColPos = 0
            nRowPos = 0
            nCol1 = i1
            nCol2 = i2
            nColStep = 1
            nRow1 = j1
            nRow2 = j2
            nRowStep = 1
            ' With a reversal set, the step becomes the full span, so the For loop visits only the
            ' two ends of the range. For columns 2..5 it visits 2 and 5. Adding swap starts at the
            ' far end (5 To 2 Step -3), which visits 5 and then 2. A span of one column would give
            ' step 0, so it is forced to 1.
            If bReverseLR Then
                If bSwap Then
                    nCol1 = i2
                    nCol2 = i1
                End If
                nColStep = nCol2 - nCol1
                If nColStep = 0 Then nColStep = 1
            End If
            If bReverseUD Then
                If bSwap Then
                    nRow1 = j2
                    nRow2 = j1
                End If
                nRowStep = nRow2 - nRow1
                If nRowStep = 0 Then nRowStep = 1
            End If
            ' Each selected row of each page becomes one line. A single-row selection starts each
            ' line with the prefix text and the page number. That puts a tab before even the first
            ' cell, because bSpace is then False.
            If bDelimCR Then
                For iPage = 0 To nPage - 1
                    For j = nRow1 To nRow2 Step nRowStep
                        bSpace = True
                        If bPageNum Then
                            If j1 = j2 Then
                                sb.Append(sPageNum & sPageStr(iPage))
                                bSpace = False
                            End If
                        End If
                        For i = nCol1 To nCol2 Step nColStep
                            If i = nCol1 And bSpace Then
                                sb.Append(sCells(nRowPos + (j - j1), i - i1))
                            Else
                                sb.Append(vbTab & sCells(nRowPos + (j - j1), i - i1))
                            End If
                        Next
                        sb.Append(vbCrLf)
                    Next
                    ' Moves to the next page's block, which is the selection height further down
                    ' sCells.
                    nRowPos = nRowPos + (j2 + 1 - j1)
                Next
            Else
                ' Side-by-side with page numbers applies to a single-column selection. A header
                ' line of tab-separated labels comes first, one for each page slot.
                If bPageNum Then
                    If i1 = i2 Then
                        For iPage = 0 To nPage - 1
                            If iPage = 0 Then
                                sb.Append(sPageNum & sPageStr(iPage))
                            Else
                                sb.Append(vbTab & sPageNum & sPageStr(iPage))
                            End If
                        Next
                        sb.Append(vbCrLf)
                    End If
                End If
                ' Each output line is one selected row laid across all page blocks. nColPos steps
                ' by the selection width per page, and a tab separates every cell except the very
                ' first.
                For j = nRow1 To nRow2 Step nRowStep
                    nColPos = 0
                    For iPage = 0 To nPage - 1
                        For i = nCol1 To nCol2 Step nColStep
                            If iPage = 0 And i = nCol1 Then
                                sb.Append(sCells(j - j1, nColPos + (i - i1)))
                            Else
                                sb.Append(vbTab & sCells(j - j1, nColPos + (i - i1)))
                            End If
                        Next
                        nColPos = nColPos + (i2 + 1 - i1)
                    Next
                    ' No line break after the last row, so this layout never ends with vbCrLf.
                    If j <> nRow2 Then sb.Append(vbCrLf)
                Next
            End If

            sBuf = sb.ToString()
            ' The CR layout ends every line with vbCrLf, so the final one is removed before
            ' copying.
            If Strings.Right(sBuf, 2) = vbCrLf Then
                sBuf = Strings.Left(sBuf, Len(sBuf) - 2)
            End If
            ' The text is placed only when ClearClipboard returns True. Otherwise the clipboard is
            ' left as it was.
            If ClearClipboard(ClipboardConstants.Text) Then
                Clipboard.SetText(sBuf)
            End If
        End If
EXT:
    End Sub

    '条件付き書式の設定
    Private Sub MenuStyleSet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStyleSet.Click
        Dim nStyle As Integer
        Dim i1 As Integer, i2 As Integer, j1 As Integer, j2 As Integer
        Dim i As Integer, j As Integer
        Dim bError As Boolean
        Dim sStyle As String

        ' Adding 1 turns the inclusive selection into the exclusive end used by stored styles.
        ' Selecting columns 2..4 stores imin 2 and imax 5.
        XSheet1.GetRange(i1, j1, i2, j2, False)
        i2 = i2 + 1
        j2 = j2 + 1
        nStyle = XSheet1.nStyle
        ' The message says a table allows at most 100 conditional styles. The check is for exactly
        ' 100, because this handler never adds past that.
        If nStyle = 100 Then
            frmMsgBox.SetHtmlHelp("condstyle")
            GMsgBox("1つのテーブルに設定できる条件付き書式の個数は100個までです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
Retry:
        frmInput.SetHtmlHelp("condstyle")
        ' The prompt asks for conditions and formats on the cell value X, separated by vertical
        ' bars, and warns that applying them to many cells slows processing. An empty answer
        ' cancels.
        sStyle = GInputBox(Nothing, "セルの値をXとして条件とそれに対する書式を縦線区切りで入力してください。<BR>多くのセルに適用すると処理速度が低下するので注意してください。", "", pubCondStyle, "X<0.05|BLUE|X<0.01|RED|X<0.001|BOLD", "", False)
        If Len(sStyle) = 0 Then Exit Sub
        sStyle = RemoveSpaceUcase(sStyle)
        ' The check runs on the text as RemoveSpaceUcase returns it, and looks only at the start
        ' of the text. "X=1|RED" is refused because its third character is not "=", while
        ' "X==1|RED" and "X>=1|RED" pass. The message asks for ==, >= or <=.
        If sStyle Like "X=*" Then '単純な等号のチェック
            If Mid(sStyle, 3, 1) <> "=" Then
                GMsgBox("等号を含む比較は等しい(X==1)、以上(X>=1)、以下(X<=1)のいずれかの形で指定してください。 ", MsgBoxStyle.OkOnly, "", Nothing, 0)
                GoTo Retry
            End If
        End If
        ' pubCondStyle is passed back into the next prompt, as the prompt call above shows.
        pubCondStyle = sStyle
        If nStyle > 0 Then
            For i = 0 To nStyle - 1
                With XSheet1.cStyle(i)
                    ' A rule with exactly the same bounds is replaced. Later rules shift down one
                    ' place and the new text is written into the last slot, so the replaced rule
                    ' moves to the end and the count stays the same. bError here only records that
                    ' a replacement happened.
                    If .imin = i1 AndAlso .jmin = j1 AndAlso .imax = i2 AndAlso .jmax = j2 Then
                        bError = True
                        If i < nStyle - 1 Then
                            For j = i To nStyle - 2
                                XSheet1.cStyle(j) = XSheet1.cStyle(j + 1)
                            Next
                        End If
                        XSheet1.cStyle(nStyle - 1).Init(i1, j1, i2, j2, pubCondStyle)
                    End If
                End With
            Next
        End If
        ' With no rule of the same range, the new rule is appended at index nStyle and the count
        ' grows by one.
        If Not bError Then
            XSheet1.cStyle(nStyle).Init(i1, j1, i2, j2, pubCondStyle)
            XSheet1.nStyle = nStyle + 1
        End If
        XSheet1.UpdateSheet()
    End Sub
    '条件付き書式のクリア
    Private Sub MenuStyleClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStyleClear.Click
        Dim nStyle As Integer, nStyle0 As Integer
        Dim i1 As Integer, i2 As Integer, j1 As Integer, j2 As Integer
        Dim i As Integer

        With XSheet1
            nStyle = .nStyle
            If nStyle = 0 Then
                Exit Sub
            End If
            ' The same +1 as in MenuStyleSet, so that Match compares against the stored exclusive
            ' bounds.
            .GetRange(i1, j1, i2, j2, False)
            i2 = i2 + 1
            j2 = j2 + 1
            nStyle0 = -1
            If nStyle <> 0 Then
                For i = 0 To nStyle - 1
                    ' Only the first rule that matches the selection is considered.
                    If .cStyle(i).Match(i1, j1, i2, j2) Then
                        nStyle0 = i
                        Exit For
                    End If
                Next
                ' When the only rule matches the selection, it is cleared without asking.
                If nStyle0 = 0 AndAlso nStyle = 1 Then '1つしかなかった場合は確認なし
                    .nStyle = 0
                ElseIf nStyle0 >= 0 Then
                    frmChoose.SetHtmlHelp("condstyle#clear")
                    ' The choices are to clear the selection's style, clear all styles, or cancel.
                    ' Index 0 is the first button and 1 is the second. Any other result leaves the
                    ' styles unchanged and skips the redraw.
                    Select Case ChooseBox("条件付き書式", "選択範囲の条件付き書式をクリア(&S)*", "すべての条件付き書式をクリア(&A)", "キャンセル#")
                        Case 0
                            ' Shifts the later rules down one slot so the remaining rules keep
                            ' their order.
                            If nStyle0 < .nStyle - 1 Then
                                For i = nStyle0 To .nStyle - 2
                                    .cStyle(i) = .cStyle(i + 1)
                                Next
                            End If
                            .nStyle -= 1
                            GoTo A_END
                        Case 1
                            .nStyle = 0
                            GoTo A_END
                        Case Else
                            Exit Sub
                    End Select
                Else
                    frmMsgBox.SetHtmlHelp("condstyle#clear")
                    ' The message says no style matches the selection and that all styles will be
                    ' cleared. OK clears every rule, and Cancel returns without changes.
                    If GMsgBox("選択範囲に一致する条件付き書式の設定がありません。<BR>すべての条件付き書式をクリアします。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                    .nStyle = 0
                End If
' Every path that changed the count arrives here for a single UpdateSheet.
A_END:
                .UpdateSheet()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Maps a data x linearly from the span vxMin..vxMax onto pxMin..pxMax. With vxMin 0, vxMax 10,
    ''' pxMin 100 and pxMax 300, x = 5 maps to 200. In log mode, log10(x) is mapped instead, so with
    ''' vxMin 0 and vxMax 4, x = 100 gives 100 + 2 × 200 / 4 = 200. A non-positive x in log mode
    ''' returns 0 and sets bSkipUpdate.
    ''' </summary>
    Private Function ToDataX(ByVal x As Double) As Single
        If bLogX = True Then
            If (x > 0) Then
                ToDataX = CSng(pxMin + (Math.Log10(x) - vxMin) * (pxMax - pxMin) / (vxMax - vxMin))
            Else
                bSkipUpdate = True
                ToDataX = 0
            End If
        Else
            ToDataX = CSng(pxMin + (x - vxMin) * (pxMax - pxMin) / (vxMax - vxMin))
        End If
    End Function

    '表示->条件付き書式
    Private Sub MenuStyleView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStyleView.Click, MenuColors_List.Click
        Dim s As String
        Dim nStyle As Integer, i As Integer, i1 As Integer, i2 As Integer
        Dim j1 As Integer, j2 As Integer
        Dim nLine As Integer, ls As String, s2() As String, s1 As String
        ' Shows each rule as a bracketed range line followed by its condition line. After the
        ' dialog closes, the rules are rebuilt entirely from the dialog's text, so edits to that
        ' text become the new rule list.
        With frmInfoText
            .Text = "条件付き書式"
            .Clear()
        End With
        nStyle = XSheet1.nStyle
        With XSheet1
            For i = 0 To nStyle - 1
                frmInfoText.Add("[" & .cStyle(i).Range & "]")
                frmInfoText.Add(.cStyle(i).s)
            Next
        End With
        CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
        frmInfoText.ShowDialog()

        ' Every rule is cleared before parsing, whatever the result of the dialog. Only the pairs
        ' that parse back survive.
        XSheet1.ClearCondStyles()
        s2 = Split(frmInfoText.InfoText, vbCrLf)
        nLine = 0
        nStyle = 0
        ' Each rule is two lines, the range and then the condition. The final pair is read whether
        ' or not a trailing vbCrLf follows it.
        Do While nLine + 1 <= UBound(s2)
            ls = s2(nLine)
            ' Parsing stops at the first range line that is not wrapped in brackets or has no
            ' comma. Every pair after it is dropped.
            If Strings.Left(ls, 1) <> "[" OrElse Strings.Right(ls, 1) <> "]" Then Exit Do
            ls = Mid(ls, 2, Len(ls) - 2)
            ' Each side of the comma is either "n" or "a:b", 1-based and inclusive. It becomes a
            ' 0-based start and an exclusive end, so "2:4" gives 1 and 4, and "3" gives 2 and 3.
            ' Text that Val cannot read counts as 0.
            i = InStr(ls, ",")
            If i = 0 Then Exit Do
            s1 = Strings.Left(ls, i - 1)
            s = Mid(ls, i + 1)
            i = InStr(s1, ":")
            If i = 0 Then
                i2 = CInt2(Val(s1))
                i1 = i2 - 1
            Else
                i1 = CInt2(Val(Strings.Left(s1, i - 1))) - 1
                i2 = CInt2(Val(Mid(s1, i + 1)))
            End If
            i = InStr(s, ":")
            If i = 0 Then
                j2 = CInt2(Val(s))
                j1 = j2 - 1
            Else
                j1 = CInt2(Val(Strings.Left(s, i - 1))) - 1
                j2 = CInt2(Val(Mid(s, i + 1)))
            End If
            ' The part before the comma goes to jmin/jmax and the part after it to imin/imax.
            ' "[2:4,3]" therefore stores jmin 1, jmax 4, imin 2 and imax 3.
            With XSheet1.cStyle(nStyle)
                .jmin = i1
                .jmax = i2
                .imin = j1
                .imax = j2
                ' The next line is taken as it is, unchanged, as the rule's condition text.
                .s = s2(nLine + 1)
            End With
            nStyle += 1
            nLine += 2
        Loop
        ' The count becomes the number of pairs parsed, and UpdateSheet then applies the rebuilt
        ' list.
        XSheet1.nStyle = nStyle
        XSheet1.UpdateSheet()
    End Sub
End Class
