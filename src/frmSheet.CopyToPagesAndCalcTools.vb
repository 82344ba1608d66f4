' Menu, status-bar and timer handlers for the sheet form. Most handlers forward to XSheet1's copy
' and paste methods, while the rest edit the selected cells in place. Copy-to-pages pushes the
' selected block into a matching table object on each listed page and updates lines linked to it.
' Copy-to-worksheet clones the whole grid into a new sheet form. The numeric tools (differences,
' outliers, Savitzky-Golay and Butterworth filters) read the selection with GetRange, process each
' column as an array of CellValue values, write results over the same cells and finish with
' UpdateSheet. Prompt answers are stored in fields and pub* settings that are passed to the next
' prompt.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmSheet
	Inherits DialogForm
	' nLastSortRange is the last choice of the sort-range box in DoSort, offered again next time. nLastSortKeyCol is
	' the last 0-based key column of a row sort. hLastForeground is the foreground window handle last seen
	' by Timer1. sLastSeparator is the last column separator typed for "copy with separator".
	Private nLastSortRange As Integer
	Private nLastSortKeyCol As Integer
	Private hLastForeground As Integer
	Private sLastSeparator As String
	
    ''' <summary>
    ''' Copies the selected block of this sheet into one table object on every listed page, cell by
    ''' cell at the same row and column indexes, with alignment, bold, color, format and italic. A
    ''' page is skipped when its table does not contain the block's far corner.
    ''' </summary>
    Private Sub MenuCopyToPages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCopyToPages.Click
        Dim c As Integer
        Dim r As Integer
        Dim r1 As Integer
        Dim r2 As Integer
        Dim c1 As Integer
        Dim c2 As Integer

        ' Any runtime error jumps to ErrorHandler, which only restores the cursor; the label is
        ' also reached on normal completion, so the wait cursor is always cleared.
        On Error GoTo ErrorHandler
        frmInput.SetHtmlHelp("copytopages")
        Dim s As String
        s = GInputBox(Nothing, "貼り付け先のページを入力してください。<BR>他ページのテーブルの編集結果を元に戻すことはできません。", "", frmMain.sGetPageList, "", "", False)
        If frmInput.ReturnCancel OrElse VB.Len(Trim(s)) = 0 Then Exit Sub
        Application.DoEvents()
        ' The raw page list is stored back so the next prompt offers it again.
        frmMain.sGetPageList = s
        Dim Pages As String
        ' Mid drops the first character of AnalyzePage's result; the loop below reads
        ' comma-terminated numbers, so any text after the last comma is never processed.
        Pages = Mid(AnalyzePage(s), 2)
        XSheet1.GetRange(c1, r1, c2, r2, False)
        ' xs is the sheet object that GetTableData fills and RestoreTableSub writes back from,
        ' shared by every page in the loop.
        xs.TableMode = True
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim n As Integer
        Dim kList As MfMake
        Dim kTable As MfMake
        Dim Link As String
        Dim m2 As MfMake
        Dim m1, m As MfMake
        Dim NumCols, NumRows As Integer
        Dim b As Boolean
        Dim Pi As Integer
        Do
            n = InStr(Pages, ",")
            If n = 0 Then Exit Do
            ' Page numbers in the list are 1-based; subtracting 1 gives the MfCollection index,
            ' e.g. "3," becomes Pi = 2, and values outside 0..MfPageMax are ignored.
            Pi = CInt2(Val(VB.Left(Pages, n - 1)) - 1)
            Pages = Mid(Pages, n + 1)
            If 0 <= Pi And Pi <= MfPageMax Then
                kTable = Nothing
                For Each m In MfCollection(Pi)
                    m1 = m
                    With m1
                        ' The target is the first table on the page, replaced by a later table
                        ' placed within 5 units of the active object's left edge and bottom, or by
                        ' a later one whose size matches this sheet when the current pick does
                        ' not.
                        If .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso .FundType = "table" Then
                            If kTable Is Nothing Then
                                kTable = m
                            ElseIf Math.Abs(.MinX - MfActive.MinX) < 5 And Math.Abs(.MinY - MfActive.MaxY) < 5 Then
                                kTable = m
                            Else
                                Call GetTableData(kTable, NumRows, NumCols, xs)
                                If NumRows <> XSheet1.RowCount Or NumCols <> XSheet1.ColCount Then
                                    Call GetTableData(m, NumRows, NumCols, xs)
                                    If NumRows = XSheet1.RowCount And NumCols = XSheet1.ColCount Then kTable = m
                                End If
                            End If
                        End If
                    End With
                    m1 = Nothing
                Next m
                If Not kTable Is Nothing Then
                    Link = UCase(kTable.ObjectName)
                    m2 = New MfMake
                    ' m2 keeps a copy of the table taken before its cells change and is handed to
                    ' LinkUpdate for each linked line.
                    kTable.CopyObject(m2, False, False)
                    ' Reloads xs from the chosen table, since the size checks above may have left
                    ' another candidate's data in it.
                    Call GetTableData(kTable, NumRows, NumCols, xs)
                    ' Indexes are 0-based, so c2 < NumCols and r2 < NumRows means the whole block
                    ' fits; a 3-column table accepts c2 up to 2.
                    If c2 < NumCols And r2 < NumRows Then
                        'range is fully contained
                        With xs
                            For r = r1 To r2
                                For c = c1 To c2
                                    .Cell(r, c) = XSheet1.Cell(r, c)
                                    .CellAlign(r, c) = XSheet1.CellAlign(r, c)
                                    .CellBold(r, c) = XSheet1.CellBold(r, c)
                                    .CellColor(r, c) = XSheet1.CellColor(r, c)
                                    .CellFmt(r, c) = XSheet1.CellFmt(r, c)
                                    .CellItalic(r, c) = XSheet1.CellItalic(r, c)
                                Next c
                            Next r
                        End With
                        ' Rebuilds the table object from the edited xs, keeping its X and Y
                        ' function strings.
                        Call RestoreTableSub(kTable, kTable.XFuncStr, kTable.YFuncStr, xs, -1, False)
                        ' Lines are matched by LinkSource against the table's upper-cased
                        ' ObjectName; any line whose LinkUpdate returns True sets b, and the
                        ' notice below then says such links were removed to keep the lines'
                        ' current vertices.
                        If VB.Len(Link) > 0 Then
                            For Each kList In MfCollection(Pi)
                                With kList
                                    If .FigType = FigTypeConstants.FIG_LINE Then
                                        If UCase(.LinkSource) = Link Then
                                            If .LinkUpdate(Pi, Nothing, m2) Then b = True
                                        End If
                                    End If
                                End With
                            Next kList
                        End If
                    End If
                End If
            End If
        Loop
        If b Then
            Call GMsgBox("リンクされた直線オブジェクトにテーブルの編集結果を反映できないものがありました。<BR>直線オブジェクトの現在の頂点座標を維持するためにリンクを解除しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End If
ErrorHandler:
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	Private Sub MenuCopyAsRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyAsRow.Click
		XSheet1.CopyAsRow(False)
	End Sub
	
	Private Sub MenuCopyAsCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyAsCol.Click
		XSheet1.CopyAsCol(False)
	End Sub

    Private Sub MenuPasteExcg_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteExcg.Click
        XSheet1.PasteExcg()
    End Sub
	
    Private Sub MenuPasteAsRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteAsRow.Click
        XSheet1.PasteAsRow()
    End Sub
	
    Private Sub MenuPasteAsCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteAsCol.Click
        XSheet1.PasteAsCol()
    End Sub
	
    ''' <summary>
    ''' Opens the whole grid as a separate worksheet: a new frmSheet gets the same cells, formats,
    ''' cell info, styles, size and place, then this form hides. The new form is only stored in
    ''' FormShouldShow, and any exception clears that field.
    ''' </summary>
    Private Sub MenuCopyToWorksheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyToWorksheet.Click
        Try
            FormShouldShow = New frmSheet
            With XSheet1
                With FormShouldShow
                    .MenuCopyToWorksheet.Enabled = False
                    .MenuCellFormat.Visible = True
                    .MenuCopyAsValue.Visible = True
                    .MenuModeNW.Visible = True
                    ' The copy takes its top-most state from the shared pubSheetTopMost setting.
                    .MenuTopMost.Checked = pubSheetTopMost
                    .TopMost = pubSheetTopMost
                    .pnlCellEdit.Text = "F2-セルの編集"
                    .pnlCellEdit.Visible = True
                    ' NewSheet gives the copy this sheet's row and column counts, so the full-grid
                    ' loop below stays in range.
                    Call .NewSheet(XSheet1.RowCount, XSheet1.ColCount)
                    .TableMode = True
                    .SourceKey = SourceKey
                    ' Inside this With, dotted members belong to the new form's sheet, while bare
                    ' XSheet1 still means this form's sheet.
                    With .XSheet1
                        .TableMode = True
                        Dim r, c As Integer
                        For r = 0 To .RowCount - 1
                            For c = 0 To .ColCount - 1
                                .Cell(r, c) = XSheet1.Cell(r, c)
                                .CellFmt(r, c) = XSheet1.CellFmt(r, c)
                                .CellAlign(r, c) = XSheet1.CellAlign(r, c)
                                .CellBold(r, c) = XSheet1.CellBold(r, c)
                                .CellColor(r, c) = XSheet1.CellColor(r, c)
                                .CellInfo(r, c) = XSheet1.CellInfo(r, c)
                                .CellItalic(r, c) = XSheet1.CellItalic(r, c)
                            Next c
                        Next r
                        ' Styles are copied as a count plus the cStyle entries; with nStyle 0 none
                        ' are copied.
                        .nStyle = XSheet1.nStyle
                        If .nStyle > 0 Then
                            For r = 0 To .nStyle - 1
                                .cStyle(r) = XSheet1.cStyle(r)
                            Next r
                        End If
                    End With
                    .StartPosition = FormStartPosition.Manual
                    ' These are this form's Location and Size, so the copy appears exactly where
                    ' this form stood before hiding.
                    .Location = Location
                    .Size = Size
                End With
                Me.Hide()
            End With
        Catch ex As Exception
            FormShouldShow = Nothing
        End Try
	End Sub
	
	Private Sub MenuCopyExcgValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyExcgValue.Click
		XSheet1.CopyExcgValue()
	End Sub
	
	Private Sub MenuCopyAsRowValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyAsRowValue.Click
		XSheet1.CopyAsRowValue()
	End Sub
	
	Private Sub MenuCopyAsColValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyAsColValue.Click
		XSheet1.CopyAsColValue()
	End Sub
	
	Private Sub frmSheet_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		Call DoResize()
	End Sub
	
	''' <summary>
	''' Fills the client area between the menu strip and the status strip with the grid; called on
	''' every Resize.
	''' </summary>
	Public Sub DoResize()
		XSheet1.Bounds = New Rectangle(0, MenuStrip1.Height, ClientSize.Width, StatusStrip1.Top - MenuStrip1.Height)
	End Sub
	
	Private Sub MenuCopyBothColsValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyBothColsValue.Click
		XSheet1.CopyBothColsAsValue(0)
	End Sub
	
	Private Sub MenuCopyBothRowsValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyBothRowsValue.Click
		XSheet1.CopyBothRowsAsValue(0)
	End Sub
	
    Private Sub MenuStatusSum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStatusSum.Click
        ' Each status toggle inverts the menu check, stores it in the shared flag, clears the
        ' panel so no stale value shows, recomputes the statistics, then shows or hides the panel.
        bStatusSum = Not MenuStatusSum.Checked
        MenuStatusSum.Checked = bStatusSum
        pnlSum.Text = ""
        Call UpdateStatusStat()
        pnlSum.Visible = bStatusSum
    End Sub
	
    Private Sub MenuStatusMean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStatusMean.Click
        bStatusMean = Not MenuStatusMean.Checked
        MenuStatusMean.Checked = bStatusMean
        pnlMean.Text = ""
        Call UpdateStatusStat()
        pnlMean.Visible = bStatusMean
    End Sub
	
    Private Sub MenuStatusMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStatusMax.Click
        bStatusMax = Not MenuStatusMax.Checked
        MenuStatusMax.Checked = bStatusMax
        pnlMax.Text = ""
        Call UpdateStatusStat()
        pnlMax.Visible = bStatusMax
    End Sub

    Private Sub MenuStatusMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStatusMin.Click
        bStatusMin = Not MenuStatusMin.Checked
        MenuStatusMin.Checked = bStatusMin
        pnlMin.Text = ""
        Call UpdateStatusStat()
        pnlMin.Visible = bStatusMin
    End Sub

    ''' <summary>
    ''' Puts one number on the clipboard as text. Holding Shift converts it to Single first,
    ''' rounding to about seven significant digits; otherwise the full Double text is used.
    ''' Clipboard failures are swallowed.
    ''' </summary>
    Private Sub CopyValue(ByVal v As Double)
        Try
            Call Clipboard.Clear()
            If ShiftKeyDown() Then
                Call Clipboard.SetText(CStr(CSng(v)))
            Else
                Call Clipboard.SetText(CStr(v))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pnlSum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlSum.Click
        Call CopyValue(XSheet1.StatSum)
    End Sub
	
	''' <summary>
	''' Errors from this paste are swallowed without notice.
	''' </summary>
	Private Sub MenuPasteAnotherTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteAnotherTab.Click
		Try
			XSheet1.Paste(False, True)
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub MenuSyncGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSyncGuide.Click
		MenuSyncGuide.Checked = Not MenuSyncGuide.Checked
		' DoSyncGuide runs only when the option is switched on, not when it is switched off.
		If MenuSyncGuide.Checked Then Call DoSyncGuide()
	End Sub
	
	Private Sub MenuTopMost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTopMost.Click
		MenuTopMost.Checked = Not MenuTopMost.Checked
		' Kept in pubSheetTopMost so sheets created later by copy-to-worksheet start with the same
		' setting.
		pubSheetTopMost = MenuTopMost.Checked
		TopMost = MenuTopMost.Checked
	End Sub
	
	Private Sub MenuCopyButOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyButOne.Click
		Dim NumRows, NumCols As Integer
		NumRows = XSheet1.RowCount
		NumCols = XSheet1.ColCount
		' Selects every row and columns 1 to the last, leaving out column 0, then copies that
		' selection.
		Call XSheet1.SetRange(0, NumRows - 1, 1, NumCols - 1)
		Call XSheet1.Copy(False)
	End Sub
	
	Private Sub pnlMean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlMean.Click
        Call CopyValue(XSheet1.StatMean)
    End Sub
	
	Private Sub MenuDerivs_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDerivs_0.Click
		Call DoDeriv(0)
	End Sub
	
	Private Sub MenuDerivs_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDerivs_1.Click
		Call DoDeriv(1)
	End Sub
	
	Private Sub MenuDerivs_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDerivs_2.Click
		Call DoDeriv(2)
	End Sub
	
	''' <summary>
	''' Sorts rows using the selection; Index 0 sorts smallest first and 1 largest first, which also
	''' picks the wording of the already-sorted notice shown when SortRows returns False.
	''' </summary>
	Private Sub DoSort(ByVal Index As Integer)
		Dim r1 As Integer
		Dim r2 As Integer
		Dim c1 As Integer
		Dim c2 As Integer
		Dim k As Integer
		Dim grp As Integer
		Dim st As String
		st = "すでに" & CStr(Choose(Index + 1, "小さい", "大きい")) & "順に並んでいます。"
		With XSheet1
		Call .GetRange(c1, r1, c2, r2, True)
		If c1 = c2 Then
			' With one selected column the user chooses sorting only that column (k = 0) or the
			' whole sheet (k = 1); k = 2 is cancel. nLastSortRange supplies the default choice.
			k = ChooseBox2(nLastSortRange, "行データの並べ替え", "選択した列だけを並べ替える(&C)", "並べ替えをシート全体に拡張(&S)", "キャンセル#")
			If k = 2 Then Exit Sub
			If Not .SortRows(k, Index) Then
				Call GMsgBox(st, MsgBoxStyle.OkOnly, "", Nothing, 0)
			End If
		Else
			' nLastSortKeyCol keeps the last 0-based key column as the default. It resets to the selection's
			' first column when it falls outside the selection.
			If nLastSortKeyCol < c1 Or nLastSortKeyCol > c2 Then nLastSortKeyCol = c1
			' The entry is a sheet column number, not a position in the selection; it is evaluated
			' as an expression and its real part converted with CInt, so typing 3 means column
			' index 2.
			grp = CInt(Eval(Narrow(GInputBox(Nothing, "並べ替えの基準となる列をシートの列番号（C1なら1）で指定してください。<BR>これは選択範囲の中での列番号ではありません。", "行データの並べ替え", nLastSortKeyCol + 1, "", "", False))).Real)
			If grp <= 0 Or grp > .ColCount Then Exit Sub
			nLastSortKeyCol = grp - 1
			' A negative first argument passes the key column number to SortRows: column 3 is sent
			' as -3.
			If Not .SortRows(-grp, Index) Then
				Call GMsgBox(st, MsgBoxStyle.OkOnly, "", Nothing, 0)
			End If
		End If
		End With
	End Sub
	
	''' <summary>
	''' Replaces each selected column with differences: Index 0 forward (next minus current), 1
	''' backward (current minus previous), 2 central (half of next minus previous). Positions
	''' lacking a neighbour are never written and stay 0. For 1, 4, 9, 16 the results are 3, 5, 7,
	''' 0; 0, 3, 5, 7; and 0, 4, 6, 0.
	''' </summary>
	Private Sub DoDeriv(ByVal Index As Integer)
		Dim r, c, r1, r2, c1, c2 As Integer
		With XSheet1
			Call .GetRange(c1, r1, c2, r2, True)
			Dim nW As Integer
			nW = r2 - r1 + 1
			' datX is reused across columns without clearing; each column with the same Index
			' writes the same positions, so unwritten ones stay 0.
			Dim datY(nW - 1) As Double
			Dim datX(nW - 1) As Double
			For c = c1 To c2
				For r = r1 To r2
					datY(r - r1) = .CellValue(r, c)
				Next r
				Select Case Index
					Case 0
						For r = 0 To nW - 2
							datX(r) = datY(r + 1) - datY(r)
						Next r
					Case 1
						For r = 1 To nW - 1
							datX(r) = datY(r) - datY(r - 1)
						Next r
					Case 2
						For r = 1 To nW - 2
							datX(r) = (datY(r + 1) - datY(r - 1)) / 2
						Next r
				End Select
				For r = r1 To r2
					.CellValue(r, c) = datX(r - r1)
				Next r
			Next c
			Call .UpdateSheet()
		End With
	End Sub
	
	''' <summary>
	''' Finds outliers per selected column and offers interpolation or row deletion. Index 0 uses
	''' the mean and three population standard deviations; Index 1 uses the median and three times
	''' 1.4826 times the median absolute deviation. A value is kept when its distance from the
	''' centre is at most that threshold.
	''' </summary>
	Private Sub DoOutlier(ByVal Index As Integer)
        Dim r, c, r1, r2, c1, c2, W, i0, ic As Integer
		Dim Mean, SD, D As Double
		With XSheet1
			Call .GetRange(c1, r1, c2, r2, True)
			W = r2 - r1 + 1
			Dim dat(W - 1) As Double
			Dim datC(W - 1) As Double
			Dim flag(W - 1) As Integer
			For c = c1 To c2
				For r = r1 To r2
					dat(r - r1) = .CellValue(r, c)
				Next r
				Select Case Index
					Case 0
						Mean = 0
						For r = 0 To W - 1
							Mean = Mean + dat(r)
						Next r
						Mean = Mean / W
						SD = 0
						For r = 0 To W - 1
							SD = SD + (dat(r) - Mean) * (dat(r) - Mean)
						Next r
						SD = 3 * Math.Sqrt(SD / W)
					Case 1
						' vf is a copy because Median sorts its array in place, and dat must keep
						' row order.
						Dim vf(W - 1) As Double
						For r = 0 To W - 1
							vf(r) = dat(r)
						Next r
						' Mean holds the median here, so the test below is the same for both
						' methods.
						Mean = Median(vf, W - 1)
						For r = 0 To W - 1
							vf(r) = Math.Abs(dat(r) - Mean)
						Next r
						SD = 3 * Median(vf, W - 1) * 1.4826
				End Select
                i0 = -1
                Dim nFlag As Integer = 0
                Array.Clear(flag, 0, W)
				' i0 is the last kept row. Rows between two kept rows get a straight line: kept
				' rows 2 (10) and 5 (16) give rows 3 and 4 the values 12 and 14. Leading outliers
				' copy the first kept value, trailing ones the last, and each filled row is
				' flagged and counted.
				For r = 0 To W - 1
					D = dat(r) - Mean
					If -SD <= D AndAlso D <= SD Then
						If r - i0 > 1 Then
							If i0 < 0 Then
								For ic = 0 To r - 1
									datC(ic) = dat(r)
									flag(ic) = 1
                                    nFlag += 1
								Next ic
							Else
								For ic = i0 + 1 To r - 1
									datC(ic) = (dat(i0) * (r - ic) + dat(r) * (ic - i0)) / (r - i0)
									flag(ic) = 1
                                    nFlag += 1
                                Next ic
							End If
						End If
						datC(r) = dat(r)
						i0 = r
					End If
				Next r
				If i0 < W - 1 Then
					For ic = i0 + 1 To W - 1
						datC(ic) = dat(i0)
						flag(ic) = 1
                        nFlag += 1
                    Next ic
				End If
                If nFlag > 0 Then
                    ' Asked once per column with outliers. Choice 0 writes the interpolated
                    ' column; choice 1 writes it and deletes flagged rows; any other answer leaves
                    ' the method at once, skipping later columns and UpdateSheet.
                    Select Case ChooseBoxEx("", CStr(nFlag) & "個の外れ値があります。", "外れ値の前後の点で直線補間(&I)*", "外れ値の行を削除(&D)", "キャンセル#")
                        Case 0
                            For r = r1 To r2
                                .CellValue(r, c) = datC(r - r1)
                            Next r
                        Case 1
                            For r = r1 To r2
                                .CellValue(r, c) = datC(r - r1)
                            Next r
                            ' Deleting from the bottom up keeps the indexes of rows still to be
                            ' checked unchanged.
                            For r = r2 To r1 Step -1
                                If flag(r - r1) = 1 Then
                                    .DeleteRow(r)
                                End If
                            Next r
                        Case Else
                            Exit Sub
                    End Select
                Else
                    ' A column with no outliers gets its own notice and the loop moves on.
                    Call GMsgBox("外れ値はありませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If
			Next c
			Call .UpdateSheet()
		End With
	End Sub
	
	''' <summary>
	''' Returns the median of v(0..iLast) after sorting v in place, so the caller's array ends
	''' sorted. Odd iLast means an even count: for four values (iLast 3) it averages v(1) and v(2);
	''' for three (iLast 2) it returns v(1).
	''' </summary>
	Private Function Median(ByVal v() As Double, ByVal iLast As Integer) As Double
		Call QSort(v, 0, iLast)
		If (iLast Mod 2) > 0 Then
			Median = (v(iLast \ 2) + v(iLast \ 2 + 1)) * 0.5
		Else
			Median = v(iLast \ 2)
		End If
	End Function
	
	''' <summary>
	''' Sorts a(iFirst..iLast) ascending in place: the middle element is the pivot, i and j move
	''' inward past values already on the correct side, misplaced pairs are swapped, and the parts
	''' left of i and right of j are sorted recursively while they hold more than one element.
	''' </summary>
	Private Sub QSort(ByRef a() As Double, ByVal iFirst As Integer, ByVal iLast As Integer)
		Dim i, j As Integer
		Dim ref_Renamed, b As Double
		ref_Renamed = a(CInt2(Int((iFirst + iLast) / 2)))
		i = iFirst
		j = iLast
		Do While True
			Do While a(i) < ref_Renamed
				i = i + 1
			Loop
			Do While ref_Renamed < a(j)
				j = j - 1
			Loop
			If i >= j Then Exit Do
			b = a(i)
			a(i) = a(j)
			a(j) = b
			i = i + 1
			j = j - 1
		Loop
		If iFirst < i - 1 Then Call QSort(a, iFirst, i - 1)
		If j + 1 < iLast Then Call QSort(a, j + 1, iLast)
	End Sub
	
    ''' <summary>
    ''' Applies a Savitzky-Golay filter to each selected column. The entry is window length,
    ''' polynomial order and optional derivative order (0 smooths); an entry without a comma prompts
    ''' again, and an empty one cancels.
    ''' </summary>
    Private Sub MenuSGolay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSGolay.Click
        Dim Code As String
        Dim Order As String
        Dim NL, NR, Deriv, SampL As Integer
        Do
            frmInput.SetHtmlHelp("sgolay")
            Code = Narrow(GInputBox(Nothing, "選択された列データにSavitzky-Golayフィルタを適用します。<BR>処理点数の長さ(奇数), 近似多項式の次数, 微分の次数（0のときは平滑化）をカンマで区切って入力してください。<BR 2>＜例＞<BR>15,2,1<BR>15点のデータを2次多項式に近似して、1次微分の値を返します。", "", pubSGFilter, "15,2,1", "", False))
            If VB.Len(Code) = 0 Then Exit Sub
            NL = InStr(Code, ",")
            If NL > 0 Then
                ' NR takes the window length and SampL the polynomial order, as in the example
                ' 15,2,1.
                NR = CInt2(Eval(VB.Left(Code, NL - 1)).Real)
                Order = VB.Mid(Code, NL + 1)
                NL = InStr(Order, ",")
                If NL = 0 Then
                    SampL = CInt2(Eval(Order).Real)
                    Deriv = 0
                Else
                    SampL = CInt2(Eval(VB.Left(Order, NL - 1)).Real)
                    Deriv = CInt2(Eval(VB.Mid(Order, NL + 1)).Real)
                End If
                ' Deriv may not exceed SampL, and SampL may not exceed 2*Int(NR/2), which is 14
                ' for a window of 15; failing either shows a notice and prompts again.
                If Deriv > SampL Then
                    Call GMsgBox("微分の次数は多項式の次数以下でなければなりません。", VB.MsgBoxStyle.Information, "", Nothing, 0)
                ElseIf SampL > 2 * Int(NR / 2) Then
                    Call GMsgBox("処理点数に比べて多項式の次数が高すぎます。", VB.MsgBoxStyle.Information, "", Nothing, 0)
                Else
                    Exit Do
                End If
            End If
        Loop
        pubSGFilter = Code
        ' The coefficients depend only on order and window, so they are computed once for all
        ' columns.
        Dim tL(,) As Double = SGCoefficient(SampL, NR)
        Dim r, c As Integer
        Dim r1, r2, c1, c2 As Integer
        With XSheet1
            Call .GetRange(c1, r1, c2, r2, True)
            Dim Fv As Double()
            Dim vF(r2 - r1 + 1 - 1) As Double
            For c = c1 To c2
                For r = r1 To r2
                    vF(r - r1) = .CellValue(r, c)
                Next r
                Fv = SGFiltered(vF, tL, NR, Deriv)
                For r = r1 To r2
                    .CellValue(r, c) = Fv(r - r1)
                Next r
            Next c
            Call .UpdateSheet()
        End With
    End Sub
	
	''' <summary>
	''' Applies a Butterworth filter to each selected column. Fields are the order (at least 1), the
	''' cutoff D1 as a fraction of the Nyquist frequency strictly between 0 and 1, then optional
	''' fields whose meaning depends on the third. Fewer than two fields or a bad value prompts
	''' again; an empty entry cancels.
	''' </summary>
	Private Sub MenuButter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuButter.Click
        Dim Code As String
        Dim vCode() As String
        Dim ic, Order, StopBand As Integer
        Dim D1, D2 As Double
        Dim TW As Boolean
        Dim Bandpass As Boolean
        Dim HP As Boolean
        Dim r, c As Integer
        Dim r1, r2, c1, c2 As Integer
        Dim TF() As Double
        Dim vF As Double()
        Do
            frmInput.SetHtmlHelp("butterworth")
            Code = Narrow(GInputBox(Nothing, "選択された列データにButterworthフィルタを適用します。<BR>フィルタの次数とカットオフ値をカンマで区切って入力してください。<BR>カットオフ値は、ナイキスト周波数（サンプリング周波数の1/2）に対するカットオフ周波数の比で指定します。<BR 2>3番目の引数に1を指定すると順方向にフィルタをかけた後、逆方向にフィルタをかけます。<BR>4番目の引数に1を指定するとハイパスフィルタを適用します。<BR>5番目の引数は0、1、2でフィルタをかけるときの端点処理を指定します。<BR 2>2番目と3番目の引数で帯域を指定したときは、バンドパスフィルタを適用します。<BR>このとき、4番目の引数は両方向のフラグ、5番目の引数はバンドストップのフラグ、6番目の引数は端点処理になります。", "", pubBWFilter, "4,0.5,1", "", False))
            If VB.Len(Code) = 0 Then Exit Sub
            Dim Bad As Boolean = False
            vCode = Split(Code, ",")
            ic = UBound(vCode)
            If ic >= 1 Then
                Order = CInt2(Eval(vCode(0)).Real)
                If Order < 1 Then Bad = True
                D1 = Eval(vCode(1)).Real
                If D1 <= 0 OrElse 1 <= D1 Then Bad = True
                Bandpass = False
                TW = False
                HP = False
                StopBand = 0
                c = 2
                ' The third field picks the mode: above D1 and below 1 it is an upper cutoff for a
                ' band filter, whose two-way flag is the fourth field; 0 means one-way; magnitude
                ' 1 or more means two-way; anything else, like 0.3 after a cutoff of 0.5, is
                ' rejected. "4,0.5,1" gives a two-way order-4 low-pass at 0.5.
                If ic >= c Then
                    D2 = Eval(vCode(c)).Real
                    If D1 < D2 AndAlso D2 < 1 Then
                        Bandpass = True
                        c = c + 1
                        If ic >= c Then
                            TW = (Eval(vCode(c)).Real <> 0)
                        End If
                    ElseIf D2 = 0 Then
                        TW = False
                    ElseIf Math.Abs(D2) >= 1 Then
                        TW = True
                    Else
                        Bad = True
                    End If
                End If
                ' c now points past the mode fields, so HP and StopBand come from the next two
                ' positions; the prompt calls these the band-stop flag and end-point handling in
                ' band mode, otherwise the high-pass flag and end-point handling (0, 1 or 2).
                c = c + 1
                If ic >= c Then
                    HP = (Eval(vCode(c)).Real <> 0)
                End If
                c = c + 1
                If ic >= c Then
                    StopBand = CInt2(Eval(vCode(c)).Real)
                End If
                If Not Bad Then Exit Do
            End If
        Loop
        pubBWFilter = Code
        With XSheet1
            Call .GetRange(c1, r1, c2, r2, True)
            ' TF is sized to the selected row count and refilled per column; each filter returns a
            ' new array written over the same cells.
            ReDim TF(r2 - r1)
            For c = c1 To c2
                For r = r1 To r2
                    TF(r - r1) = .CellValue(r, c)
                Next r
                If Bandpass Then
                    vF = BWBandFiltered(TF, Order, D1, D2, TW, HP, StopBand)
                Else
                    vF = BWFiltered(TF, Order, D1, TW, HP, StopBand)
                End If
                For r = r1 To r2
                    .CellValue(r, c) = vF(r - r1)
                Next r
            Next c
            Call .UpdateSheet()
        End With
    End Sub
	
	Private Sub pnlMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlMin.Click
        Call CopyValue(XSheet1.StatMin)
    End Sub
	
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		Dim k As Integer
		Dim b As Boolean
		Try
			' Acts only when the foreground window changes. hLastForeground holds the last seen handle.
			k = GetForegroundWindow
			If k = hLastForeground Then Exit Sub
			hLastForeground = k
			' While top-most mode is on, the message, choice and input dialogs are made top-most
			' when active, so they are not left behind this top-most sheet.
			If MenuTopMost.Checked Then
				If System.Windows.Forms.Form.ActiveForm Is frmMsgBox Then b = True
				If System.Windows.Forms.Form.ActiveForm Is frmChoose Then b = True
				If System.Windows.Forms.Form.ActiveForm Is frmInput Then b = True
				If b Then System.Windows.Forms.Form.ActiveForm.TopMost = True
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub MenuCopySameRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopySameRows.Click
        XSheet1.CopySameRows(True)
    End Sub
	
	Private Sub MenuCopySameCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopySameCols.Click
        XSheet1.CopySameCols(True)
    End Sub
	
	Private Sub MenuPasteEvery2Col_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteEvery2Col.Click
        XSheet1.PasteEvery2Col()
    End Sub
	
	Private Sub ManuPasteEvery2Row_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManuPasteEvery2Row.Click
        XSheet1.PasteEvery2Row()
    End Sub
	
	Private Sub MenuCopySeparator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopySeparator.Click
		Dim s As String
		' The entry is the column separator, optionally followed by a comma and text added at each
		' line end, as in "=,;"; CopyDelim interprets it. An empty entry cancels.
		s = GInputBox(Nothing, "列の区切り文字列を入力してください。カンマで区切って各行末に追加する文字列を指定できます。<BR 2>＜例＞<BR>,<LTEXT 5>カンマ区切りでコピー<BR>=,;<LTEXT 5>イコールで区切って行末にセミコロンを追加", "", sLastSeparator, ",", "", False)
		If VB.Len(s) = 0 Then Exit Sub
		sLastSeparator = s
		XSheet1.CopyDelim(s)
	End Sub
	
	Private Sub MenuIntegral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIntegral.Click
		Try
			' Any exception from DoIntegral is swallowed and nothing is reported.
			Call DoIntegral()
		Catch ex As Exception
		End Try
	End Sub
End Class
