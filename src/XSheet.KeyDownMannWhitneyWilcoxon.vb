' Handles keyboard navigation and editing in the sheet control, sets the selection and scroll
' position from code, reads tab-separated clipboard text into a cell grid, and computes
' Mann-Whitney U and Wilcoxon signed-rank statistics. The statistics come with exact or
' normal-approximation p-values, and there are inverse routines that return critical values. The
' key handler writes the shared selection fields nSelStartX/Y and nSelEndX/Y and the scroll origin
' nColLeft/nRowTop, then calls UpdateCell for one-cell moves or UpdateSheet for block changes.
' Cell arrays are indexed column first, row second. The exact routines build the whole null
' distribution by enumeration, using bit masks for Wilcoxon and the recursive Nest for
' Mann-Whitney, and then walk its cumulative counts.
Imports System.Runtime.InteropServices

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    '関数のパラメータ

    'セルの状態
    '0 = セル表示すべきデータなし
    '1 = セル表示すべき数値
    '2 = セル表示すべき文字列

    Private Sub XSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' kyEx is KeyData with the key code shifted away, leaving the modifier bits: Shift gives
        ' 1, Control 2 and Alt 4, so (kyEx And 1) below means Shift held and (kyEx And 2) means
        ' Ctrl held.
        Dim ky As Int16, kyEx As Int16
        Dim i As Integer, b As Boolean
        ky = CShort(e.KeyCode)
        kyEx = CShort(e.KeyData \ &H10000)

        Select Case ky
            Case 46  'Del
                ' Shift+Del acts as cut.
                If (kyEx And 1) = 1 Then
                    b = False
                    Cut(b)
                    Exit Sub
                End If

                ' When one cell with content is selected, its text (dt in text mode, dv otherwise)
                ' is loaded into the editor box and editing starts in delete mode. An EMPTY_U cell
                ' opens an empty editor. Any other state, or a multi-cell selection, falls through
                ' to Delete.
                If nSelStartX = nSelEndX And nSelStartY = nSelEndY Then
                    If HasData(nSelEndX, nSelEndY) = CellState.NORMAL Then
                        If bTextMode Then
                            Text1.Text = dt(nSelEndX, nSelEndY)
                        Else
                            Text1.Text = dv(nSelEndX, nSelEndY)
                        End If
                        BeginEditDelete(False)
                        Exit Sub
                    ElseIf HasData(nSelEndX, nSelEndY) = CellState.EMPTY_U Then
                        BeginEdit("")
                        Exit Sub
                    End If
                End If
                Delete(False)

            Case 13  'Enter
                ' Without Shift the selection collapses onto the cell below. With Shift only the
                ' end moves, so the range grows downward from its existing start.
                If (kyEx And 1) = 0 Then
                    nSelStartX = nSelX
                    nSelStartY = KeyIncRow(nSelY)
                End If
                nSelEndX = nSelX
                nSelEndY = KeyIncRow(nSelY)

                ' bEnterEqu marks a pending multi-cell paste; Enter then clears it and puts the
                ' cursor and a one-cell selection back on the saved nEnterX, nEnterY instead of
                ' moving down.
                If bEnterEqu Then
                    '複数セル範囲にコピーを貼り付け

                    bEnterEqu = False
                    nSelX = nEnterX
                    nSelY = nEnterY
                    nSelStartX = nEnterX
                    nSelStartY = nEnterY
                    nSelEndX = nEnterX
                    nSelEndY = nEnterY
                    UpdateCell(nEnterX, nEnterY, True)
                Else
                    UpdateCell(nSelEndX, nSelEndY, True)
                End If

            ' All four arrows share one pattern: without Ctrl the cursor moves one cell, and Shift
            ' keeps the start so the range grows; Ctrl alone slides the whole selection by one;
            ' Ctrl+Shift pushes one edge out to the data.
            Case 39  'Right
                If (kyEx And 2) = 0 Then
                    '非シフトキー押下
                    If (kyEx And 1) = 0 Then
                        nSelStartX = KeyIncCol(nSelX)
                        nSelStartY = nSelY
                    End If
                    nSelEndX = KeyIncCol(nSelX)
                    nSelEndY = nSelY
                    UpdateCell(nSelEndX, nSelEndY, True)

                ElseIf nSelEndX < nColCount - 1 Then
                    '範囲外でないとき
                    'Ctrl+シフトキー押下
                    If (kyEx And 1) = 0 Then
                        '範囲選択されていないとき
                        nSelStartX += 1
                        ' Ctrl without Shift slides the selection one column right and keeps its
                        ' width; the ElseIf guard stops it at the last column.
                        nSelEndX += 1
                        UpdateSheet()
                    Else
                        'すでに範囲選択されているとき
                        If nSelEndX < nColCount - 1 Then
                            'すでに右端でないとき

                            'データが連続して入力されている資料でのブロック範囲選択
                            i = nColCount - 1
                            ' Ctrl+Shift scans the start row leftward from the last column and
                            ' makes the first non-empty cell the new right edge. Example with 10
                            ' columns, the end at column 2 and data in columns 0 to 5: i steps 9,
                            ' 8, 7, 6, 5 and stops, so nSelEndX becomes 5. If nothing lies beyond
                            ' column 2, i reaches 2 and is reset to 9, the sheet edge.
                            If bTextMode Then
                                '文字列の場合
                                Do Until Len(dt(i, nSelStartY)) <> 0
                                    i -= 1
                                    If i = nSelEndX Then
                                        i = nColCount - 1 : Exit Do
                                    End If
                                Loop
                            Else
                                '数値の場合
                                Do Until de(i, nSelStartY) <> CellState.EMPTY_U
                                    ' In numeric mode emptiness is read from the state array de
                                    ' instead of from string length.
                                    i -= 1
                                    If i = nSelEndX Then
                                        i = nColCount - 1 : Exit Do
                                    End If
                                Loop
                            End If

                            nSelEndX = i
                            UpdateSheet()
                        End If
                    End If
                End If

            Case 37  'Left
                If (kyEx And 2) = 0 Then
                    '非シフトキー押下
                    If (kyEx And 1) = 0 Then
                        nSelStartX = KeyDecCol(nSelX)
                        nSelStartY = nSelY
                    End If
                    nSelEndX = KeyDecCol(nSelX)
                    nSelEndY = nSelY
                    UpdateCell(nSelEndX, nSelEndY, True)

                ElseIf nSelStartX > 0 Then
                    '範囲外でないとき
                    'Ctrl+シフトキー押下
                    If (kyEx And 1) = 0 Then
                        '範囲選択されていないとき
                        nSelStartX -= 1
                        nSelEndX -= 1
                        UpdateSheet()
                    Else
                        'すでに範囲選択されているとき
                        If nSelStartX > 0 Then
                            'すでに左端でないとき

                            'データが連続して入力されている資料でのブロック範囲選択
                            i = 0
                            ' Mirrors the right-arrow scan: it goes from column 0 rightward to the
                            ' first non-empty cell in the start row, which becomes the new left
                            ' edge. If the scan reaches the current start without finding data,
                            ' the edge goes to column 0.
                            If bTextMode Then
                                '文字列の場合
                                Do Until Len(dt(i, nSelStartY)) <> 0
                                    i += 1
                                    If i = nSelStartX Then
                                        i = 0 : Exit Do
                                    End If
                                Loop
                            Else
                                '数値の場合
                                Do Until de(i, nSelStartY) <> CellState.EMPTY_U
                                    i += 1
                                    If i = nSelStartX Then
                                        i = 0 : Exit Do
                                    End If
                                Loop
                            End If

                            nSelStartX = i
                            UpdateSheet()
                        End If
                    End If
                End If

            Case 38  'Up
                If (kyEx And 2) = 0 Then
                    '非シフトキー押下
                    If (kyEx And 1) = 0 Then
                        nSelStartX = nSelX
                        nSelStartY = KeyDecRow(nSelY)
                    End If
                    nSelEndX = nSelX
                    nSelEndY = KeyDecRow(nSelY)
                    UpdateCell(nSelEndX, nSelEndY, True)

                ElseIf nSelStartY > 0 Then
                    '範囲外でないとき
                    'Ctrl+シフトキー押下
                    If (kyEx And 1) = 0 Then
                        '範囲選択されていないとき
                        nSelStartY -= 1
                        nSelEndY -= 1
                        UpdateSheet()
                    Else
                        'すでに範囲選択されているとき
                        If nSelStartY > 0 Then
                            'すでに上端部でないとき

                            'データが連続して入力されている資料でのブロック範囲選択
                            Dim j As Integer
                            j = 0
                            ' Same scan down column nSelStartX from row 0: the first filled row
                            ' above the start becomes the top, otherwise row 0.
                            If bTextMode Then
                                '文字列の場合
                                Do Until Len(dt(nSelStartX, j)) <> 0
                                    j += 1
                                    If j = nSelStartY Then
                                        j = 0 : Exit Do
                                    End If
                                Loop
                            Else
                                '数値の場合
                                Do Until de(nSelStartX, j) <> CellState.EMPTY_U
                                    j += 1
                                    If j = nSelStartY Then
                                        j = 0 : Exit Do
                                    End If
                                Loop
                            End If

                            nSelStartY = j
                            UpdateSheet()
                        End If
                    End If
                End If

            Case 40  'Down
                If (kyEx And 2) = 0 Then
                    '非シフトキー押下
                    If (kyEx And 1) = 0 Then
                        nSelStartX = nSelX
                        nSelStartY = KeyIncRow(nSelY)
                    End If
                    nSelEndX = nSelX
                    nSelEndY = KeyIncRow(nSelY)

                    UpdateCell(nSelEndX, nSelEndY, True)

                ElseIf nSelEndY < nRowCount - 1 Then
                    '範囲外でないとき
                    'Ctrl+シフトキー押下
                    If (kyEx And 1) = 0 Then
                        '範囲選択されていないとき
                        nSelStartY += 1
                        nSelEndY += 1
                        UpdateSheet()
                    Else
                        'すでに範囲選択されているとき
                        If nSelEndY < nRowCount - 1 Then
                            'すでに下端部でないとき

                            'データが連続して入力されている資料でのブロック範囲選択
                            Dim j As Integer
                            j = nRowCount - 1
                            ' Scans column nSelStartX upward from the last row: the first filled
                            ' row below the current end becomes the bottom, otherwise the last
                            ' row.
                            If bTextMode Then
                                '文字列の場合
                                Do Until Len(dt(nSelStartX, j)) <> 0
                                    j -= 1
                                    If j = nSelEndY Then
                                        j = nRowCount - 1 : Exit Do
                                    End If
                                Loop
                            Else
                                '数値の場合
                                Do Until de(nSelStartX, j) <> CellState.EMPTY_U
                                    j -= 1
                                    If j = nSelEndY Then
                                        j = nRowCount - 1 : Exit Do
                                    End If
                                Loop
                            End If

                            nSelEndY = j
                            UpdateSheet()
                        End If
                    End If
                End If

            Case 65  'Ctrl+A
                ' Only Ctrl+A selects everything; a bare A keypress does nothing here.
                If (kyEx And 2) = 2 Then
                    SelectAll()
                End If

            Case 67  'Ctrl+C
                If (kyEx And 2) = 2 Then
                    Copy(False)
                End If

            Case 86  'Ctrl+V
                If (kyEx And 2) = 2 Then
                    Paste(False, False)
                End If

            Case 88  'Ctrl+X
                If (kyEx And 2) = 2 Then
                    b = False
                    Cut(b)
                End If

            Case 45  'Ctrl+Ins, Shift+Ins
                ' Ctrl is tested first, so Ctrl+Shift+Ins copies rather than pastes.
                If (kyEx And 2) = 2 Then
                    Copy(False)
                ElseIf (kyEx And 1) = 1 Then  'Shift+Ins
                    Paste(False, False)
                End If

            Case 113  'F2
                ' The state test uses the selection end, but the edited text is taken from the
                ' cursor cell nSelX, nSelY. In text mode with a pending Enter paste, F2 only
                ' refreshes the cell and opens no editor.
                If HasData(nSelEndX, nSelEndY) = CellState.NORMAL Then
                    If bTextMode Then
                        If bEnterEqu = False Then
                            BeginEdit(dt(nSelX, nSelY))
                        Else
                            UpdateCell(nSelEndX, nSelEndY, False)
                        End If
                    Else
                        BeginEdit(dv(nSelX, nSelY))
                    End If
                ElseIf HasData(nSelEndX, nSelEndY) = CellState.EMPTY_U Then
                    BeginEdit("")
                End If

            Case 36  'Home
                ' Ctrl+Home goes to the first row and scrolls to the top; plain Home goes to the
                ' first column. With Shift the end stays put, so the selection stretches back to
                ' row or column 0.
                If (kyEx And 2) = 2 Then
                    nSelStartY = 0
                    If (kyEx And 1) = 0 Then
                        nSelEndY = 0
                    End If
                    nRowTop = 0
                    UpdateSheet()
                Else
                    nSelStartX = 0
                    If (kyEx And 1) = 0 Then
                        nSelEndX = 0
                    End If
                    nColLeft = 0
                    UpdateSheet()
                End If

            Case 35  'End
                If (kyEx And 2) = 2 Then
                    nSelEndY = nRowCount - 1
                    If (kyEx And 1) = 0 Then
                        nSelStartY = nRowCount - 1
                    End If
                    ' Scrolls so the last rows fill the view, where the visible row count is the
                    ' client height less one header row, divided by the row height. Example: 100
                    ' rows, UserHeight 420 and nCellHeight 20 give 20 visible rows and nRowTop 80.
                    ' When all rows fit, the negative result is clamped to 0.
                    nRowTop = CInt(nRowCount - Int((UserHeight - nCellHeight) / nCellHeight))
                    If nRowTop < 0 Then nRowTop = 0
                    UpdateSheet()
                Else
                    nSelEndX = nColCount - 1
                    If (kyEx And 1) = 0 Then
                        nSelStartX = nColCount - 1
                    End If
                    ' Same for columns, subtracting the index column width nIndexWidth before
                    ' dividing by nCellWidth.
                    nColLeft = CInt(nColCount - Int((UserWidth - nIndexWidth) / nCellWidth))
                    If nColLeft < 0 Then nColLeft = 0
                    UpdateSheet()
                End If

        End Select

        ' Every path reaches this except the Del branches that exit early, and those leave
        ' bTextKeyDown as it was.
        bTextKeyDown = False

    End Sub

    ''' <summary>
    ''' Selects a rectangle given by row and column bounds and scrolls it into view. Any index
    ''' outside the sheet makes the call do nothing, and the bounds are stored as given without
    ''' reordering.
    ''' </summary>
    Public Sub SetRange(ByVal nSelRowIndexMin As Integer, ByVal nSelRowIndexMax As Integer, ByVal nSelColIndexMin As Integer, ByVal nSelColIndexMax As Integer)
        Dim i As Integer, j As Integer, c As SCROLLINFO
        If nSelRowIndexMin < 0 OrElse nSelRowIndexMax < 0 OrElse nSelRowIndexMin >= nRowCount OrElse nSelRowIndexMax >= nRowCount Then Exit Sub
        If nSelColIndexMin < 0 OrElse nSelColIndexMax < 0 OrElse nSelColIndexMin >= nColCount OrElse nSelColIndexMax >= nColCount Then Exit Sub

        'ビューの中の最大の表示列数、行数を求める
        i = CInt(Int((UserWidth - nIndexWidth) / nCellWidth))
        ' i and j are the numbers of whole columns and rows that fit in the client area after the
        ' index column and the header row.
        j = CInt(Int((UserHeight - nCellHeight) / nCellHeight))

        'アクティブセル範囲設定
        nSelStartX = nSelColIndexMin  '左上のセル
        nSelEndX = nSelColIndexMax  '右下のセル
        nSelStartY = nSelRowIndexMin  '左上のセル
        nSelEndY = nSelRowIndexMax  '右下のセル

        '新しい位置を求める
        nColLeft = nSelColIndexMax - i + 1
        ' Puts the max column at the right edge of the view: max column 30 with 10 visible columns
        ' gives nColLeft 21, so columns 21 to 30 show. When the range fits from the start, the
        ' origin clamps to 0. Rows follow the same rule.
        If nColLeft < 0 Then nColLeft = 0
        nRowTop = nSelRowIndexMax - j + 1
        If nRowTop < 0 Then nRowTop = 0

        'スクロールバーの位置設定
        c.cbSize = Marshal.SizeOf(c)
        ' cbSize is set to the structure size as the Win32 SCROLLINFO call requires, only the
        ' position is applied (SIF_POS), and the final 1 asks for the bar to be redrawn.
        c.fMask = SIF_POS
        c.nPos = nColLeft
        SetScrollInfo(MyBase.Handle.ToInt32, SB_HORZ, c, 1)
        c.nPos = nRowTop
        SetScrollInfo(MyBase.Handle.ToInt32, SB_VERT, c, 1)

        'シート更新
        UpdateSheet()
    End Sub

    ''' <summary>
    ''' Arguments come row first, but the arrays are indexed column first. The method writes only in
    ''' table mode and, unlike SetCellTextFmt, also tags the cell colour as GRAY; neither method
    ''' redraws.
    ''' </summary>
    Public Sub SetCellGrayTextFmt(ByVal nRowIndex As Integer, ByVal nColIndex As Integer, ByVal t As String, ByVal sFormat As String)
        If bTableMode Then
            dt(nColIndex, nRowIndex) = t
            dFormat(nColIndex, nRowIndex) = sFormat
            dColor(nColIndex, nRowIndex) = "GRAY"
        End If
    End Sub

    Public Sub SetCellTextFmt(ByVal nRowIndex As Integer, ByVal nColIndex As Integer, ByVal t As String, ByVal sFormat As String)
        If bTableMode Then
            dt(nColIndex, nRowIndex) = t
            dFormat(nColIndex, nRowIndex) = sFormat
        End If
    End Sub

    ''' <summary>
    ''' Fills tcells with the clipboard text as a column-by-row grid, passing each field through
    ''' PasteCell.
    ''' </summary>
    Private Sub GetClipboardCells(ByRef tcells(,) As String, ByRef xsize As Integer, ByRef ysize As Integer)
        'クリップボードのセル値を読み込む
        Dim d As String, ta() As String, tb() As String, cx As Integer, cy As Integer
        ' Any exception is swallowed, so after a failure the ByRef outputs hold whatever was
        ' assigned before the error and the caller gets no signal.
        Try
            d = Clipboard.GetText
            ' A single trailing CRLF is dropped so that it makes no extra empty row. Empty
            ' clipboard text still splits into one empty field, which gives a 1 by 1 grid.
            If Strings.Right(d, 2) = vbCrLf Then d = Strings.Left(d, Len(d) - 2)
            ta = Split(d, vbCrLf)
            ysize = UBound(ta) + 1
            tb = Split(ta(0), vbTab)
            ' The column count comes from the first line, and a later line with fewer
            ' tab-separated fields is filled out with empty cells. "a\tb\r\nc\td\r\n" gives 2 by 2.
            xsize = UBound(tb) + 1
            ' ReDim discards any previous contents of tcells.
            ReDim tcells(xsize - 1, ysize - 1)
            For cy = 0 To ysize - 1
                tb = Split(ta(cy), vbTab)
                For cx = 0 To xsize - 1
                    ' Fields beyond xsize on longer lines are ignored, and LTrim removes leading
                    ' spaces before conversion.
                    If cx <= UBound(tb) Then
                        tcells(cx, cy) = PasteCell(LTrim(tb(cx)))
                    Else
                        tcells(cx, cy) = PasteCell("")
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gets U by comparing every pair across the two samples, counting a win for d1 as 1 and a tie
    ''' as 0.5, then folds it to the smaller of U and n1·n2−U. nOption 1 returns that U. Otherwise a
    ''' p-value is returned: exact when n1+n2 is at most 20 or nOption is 2, else from a normal
    ''' approximation. Example: d1 = {1, 3} and d2 = {2} give U = 1, which equals n1·n2/2 and is
    ''' kept.
    ''' </summary>
    Private Function MannWhitney(ByVal d1() As Double, ByVal n1 As Integer, ByVal d2() As Double, ByVal n2 As Integer, ByVal nOption As Integer) As Double
        '関数内で必要な定数と変数
        Dim p As Double
        Dim i, j As Integer
        Dim u As Double

        'M-W検定
        u = 0
        For i = 0 To n1 - 1
            For j = 0 To n2 - 1
                If d1(i) > d2(j) Then
                    u += 1
                ElseIf d1(i) = d2(j) Then
                    u += 0.5
                End If
            Next j
        Next
        If u > n1 * n2 / 2 Then
            u = n1 * n2 - u
        End If

        If nOption = 1 Then
            p = u
        Else
            If n1 + n2 <= 20 Or nOption = 2 Then
                '正確な検定
                p = GetPValueOfU(n1, n2, CSng(u))
            Else
                '近似した検定
                Dim ave As Double
                Dim sd As Double
                Dim q As Double
                ave = n1 * n2 / 2
                ' The approximation uses mean n1·n2/2 and standard deviation
                ' sqrt(n1·n2·(n1+n2+1)/12).
                sd = System.Math.Sqrt(n1 * n2 * (n1 + n2 + 1) / 12)
                ' The z score goes through the sheet's own evaluator: it is stored as variable
                ' zmann and p_norm is evaluated on it, and the result is returned as 2·(1 − q).
                NumSet("zmann", (u - ave) / sd)
                q = Eval("p_norm(zmann)").Real
                p = 2 * (1 - q)
            End If
        End If
        Return p
    End Function

    ''' <summary>
    ''' Signed-rank statistic for paired samples of length n. Zero differences are dropped and ct
    ''' counts the rest. Each nonzero absolute difference is ranked, tied values sharing the mean
    ''' rank, and its rank is added to wplus or wminus by sign; W is the smaller sum. Example: d1 =
    ''' {1, 2, 3} and d2 = {2, 2, 5} give differences +1, 0 and +2, so ct = 2, wplus = 3, wminus = 0
    ''' and W = 0.
    ''' </summary>
    Private Function Wilcoxon(ByVal d1() As Double, ByVal d2() As Double, ByVal n As Integer, ByVal nOption As Integer) As Double
        '関数内で必要な定数と変数
        Dim p As Double
        Dim w As Double
        Dim i, j As Integer
        Dim ct As Integer
        Dim uu As Double
        Dim wplus As Double
        Dim wminus As Double

        'Wilcoxon検定
        Dim d3(n - 1) As Single
        ' d3 and sgn are filled only in slots 0 to ct−1. Differences are stored as Single, so
        ' values that differ only beyond Single precision rank as ties.
        Dim sgn(n - 1) As Integer
        ct = 0
        For i = 0 To n - 1
            If d2(i) > d1(i) Then
                d3(ct) = CSng(d2(i) - d1(i))  'd1,d2の差
                sgn(ct) = 1  '差が＋の場合
                ct += 1
            ElseIf d2(i) < d1(i) Then
                d3(ct) = CSng(d1(i) - d2(i))  'd1,d2の差
                sgn(ct) = -1  '差が－の場合
                ct += 1
            End If
        Next
        For i = 0 To ct - 1
            ' Rank = 0.5, plus 1 per smaller value, plus 0.5 per equal value with the cell itself
            ' included. With no ties this is 1 plus the count of smaller values, and two tied
            ' smallest values each get 1.5.
            uu = 0.5
            For j = 0 To ct - 1
                If d3(i) > d3(j) Then
                    uu = uu + 1
                ElseIf d3(i) = d3(j) Then
                    uu = uu + 0.5
                End If
            Next j
            If sgn(i) > 0 Then
                wplus = wplus + uu
            Else
                wminus = wminus + uu
            End If
        Next
        If wplus < wminus Then
            w = wplus
        Else
            w = wminus
        End If

        If nOption = 1 Then
            p = w
        Else
            ' The exact test is used when at most 20 nonzero differences remain or nOption is 2;
            ' it enumerates 2^ct sign patterns.
            If ct <= 20 Or nOption = 2 Then
                '正確な検定
                p = GetPValueOfW(ct, CSng(w))
            Else
                '近似した検定
                Dim ave As Double
                Dim sd As Double
                Dim q As Double
                ave = ct * (ct + 1) / 4
                ' Mean ct(ct+1)/4 and standard deviation sqrt(ct(ct+1)(2ct+1)/24) of the
                ' signed-rank sum; the z score is evaluated through variable zwcox in the same way
                ' as in MannWhitney.
                sd = System.Math.Sqrt(ct * (ct + 1) * (2 * ct + 1) / 24)
                NumSet("zwcox", (w - ave) / sd)
                q = Eval("p_norm(zwcox)").Real
                p = 2 * (1 - q)
            End If
        End If
        Return p
    End Function

    ''' <summary>
    ''' Acts only when the control sits on a frmDrawPlot form, calling GetGuideXY with 0 here and
    ''' with 1 for the Y menu; under any other parent form the menu does nothing.
    ''' </summary>
    Private Sub MenuAxisX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAxisX.Click
        Dim c As System.Windows.Forms.Form
        c = Me.ParentForm
        If TypeOf c Is frmDrawPlot Then
            CType(c, frmDrawPlot).GetGuideXY(0)
        End If
    End Sub

    Private Sub MenuAxisY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAxisY.Click
        Dim c As System.Windows.Forms.Form
        c = Me.ParentForm
        If TypeOf c Is frmDrawPlot Then
            CType(c, frmDrawPlot).GetGuideXY(1)
        End If
    End Sub

    ''' <summary>
    ''' Sheet function handler. When the first argument is a cell range R…C…:R…C…, a matrix M…(…) or
    ''' a braced list, the whole argument text goes to equUnpairedFuncs to run the test on data.
    ''' Otherwise three scalar arguments n1, n2 and p are expected, and the critical U from
    ''' GetUValueOfP is returned. A missing comma gives PARAM_LACK, and a range in the second or
    ''' third position gives PARAM_INVALID.
    ''' </summary>
    Private Function equMannWhitney(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim t As String, ta As String, tb As String
        Dim n As Integer
        Dim n1 As Integer, n2 As Integer, p As Double
        n = FindComma(tt)
        If n = 0 Then
            equMannWhitney = PARAM_LACK  '引数不足
            Exit Function
        End If
        ' n from FindComma is used as a 1-based comma position: the first argument is the text
        ' before it and the rest is the text after it.
        ta = tt.Substring(0, n - 1).Trim
        tb = tt.Substring(n).Trim

        If ta Like "R*C*:R*C*" Then
            'セル範囲指定ならば
            '配列関数へ移行
            equMannWhitney = equUnpairedFuncs(tt, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnMannWhitney, True)

        ElseIf ta Like "M*(*)" OrElse IsBraced(ta) Then
            '行列指定ならば
            '配列関数へ移行
            equMannWhitney = equUnpairedFuncs(tt, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnMannWhitney, True)

        Else
            n = FindComma(tb)
            If n = 0 Then
                equMannWhitney = PARAM_LACK  '引数不足
                Exit Function
            End If
            t = tb.Substring(n).Trim
            tb = tb.Substring(0, n - 1).Trim  '引数３を引数２から切り分け
            If tb Like "R*C*:R*C*" Then
                equMannWhitney = PARAM_INVALID
                Exit Function
            End If

            '引数３
            If t Like "R*C*:R*C*" Then
                '引数３はセル範囲
                equMannWhitney = PARAM_INVALID  '引数不正
                Exit Function
            End If

            '引数１
            ta = CellEval("=" & ta, nIndexC, nIndexR, nDepth)  '数式計算
            ' Each argument is evaluated as a formula in the context of the calling cell and
            ' recursion depth, and all three must come out numeric.
            tb = CellEval("=" & tb, nIndexC, nIndexR, nDepth)  '数式計算
            t = CellEval("=" & t, nIndexC, nIndexR, nDepth)  '数式計算

            If Not IsNumeric(ta) OrElse Not IsNumeric(tb) OrElse Not IsNumeric(t) Then
                '数値に評価されない場合
                equMannWhitney = PARAM_INVALID  '引数不正
                Exit Function
            End If

            ' CInt rounds the sample sizes to whole numbers; the Integer result becomes the
            ' returned string.
            n1 = CInt(ta)
            n2 = CInt(tb)
            p = CDbl(t)
            equMannWhitney = GetUValueOfP(n1, n2, p)

        End If
    End Function

    ''' <summary>
    ''' Same dispatch as equMannWhitney, except that data arguments go to equTwoRangeFuncs as paired
    ''' ranges. The scalar form takes exactly two arguments, n and p, and a further comma gives
    ''' PARAM_TOOMANY.
    ''' </summary>
    Private Function equWilcoxon(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim ta As String, tb As String
        Dim n As Integer
        Dim n1 As Integer, p As Double
        n = FindComma(tt)
        If n = 0 Then
            equWilcoxon = PARAM_LACK  '引数不足
            Exit Function
        End If

        ta = tt.Substring(0, n - 1).Trim
        tb = tt.Substring(n).Trim

        If ta Like "R*C*:R*C*" Then
            'セル範囲指定ならば
            '配列関数へ移行
            equWilcoxon = equTwoRangeFuncs(tt, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnWilcoxon, True)

        ElseIf ta Like "M*(*)" OrElse IsBraced(ta) Then
            '行列指定ならば
            '配列関数へ移行
            equWilcoxon = equTwoRangeFuncs(tt, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnWilcoxon, True)

        Else
            n = FindComma(tb)
            If n <> 0 Then
                equWilcoxon = PARAM_TOOMANY  '引数過多
                Exit Function
            End If
            If tb Like "R*C*:R*C*" Then
                equWilcoxon = PARAM_INVALID  '引数不正
                Exit Function
            End If
            '引数１
            ta = CellEval("=" & ta, nIndexC, nIndexR, nDepth)  '数式計算
            tb = CellEval("=" & tb, nIndexC, nIndexR, nDepth)  '数式計算

            If Not IsNumeric(ta) OrElse Not IsNumeric(tb) Then
                '数値に評価されない場合
                equWilcoxon = PARAM_INVALID  '引数不正
                Exit Function
            End If

            ' Returns the critical W from GetWValueOfP for n nonzero pairs and probability p.
            n1 = CInt(ta)
            p = CDbl(tb)
            equWilcoxon = GetWValueOfP(n1, p)
        End If
    End Function

    ''' <summary>
    ''' Exact two-sided probability for the folded signed-rank value w among n ranks. Each i from 0
    ''' to 2^n−1 is a sign pattern: bit j−1 set adds rank j to sm. sm is then folded to min(sm,
    ''' nz−sm), so dk(k) counts the patterns whose folded sum is k.
    ''' </summary>
    Private Function GetPValueOfW(ByVal n As Integer, ByVal w As Single) As Double
        '関数内で必要な定数と変数
        Dim p As Double
        Dim i, j As Integer
        Dim nz As Integer  'zi数え上げ計算に必要な定数と変数
        Dim j4 As Integer
        Dim sm As Integer
        Dim pm As Integer
        Dim j1 As Integer

        nz = CInt(n * (n + 1) / 2)  'wが取りうる最大値
        Dim dk(nz) As Integer  'zkごとの確率を総計した配列
        ' The Integer 2^n sets the loop length, so run time doubles with each extra rank.
        j4 = 2 ^ n 'nzk を配列に入れるときの数え上げ変数j最大値に1を加えた整数
        For i = 0 To j4 - 1  'n個の設定による配列組み合わせ表の作成
            sm = 0  'nz計算に必要な定数と変数
            pm = 1
            For j = 1 To n
                If (i And pm) <> 0 Then
                    sm = sm + j
                End If
                pm = pm + pm
            Next j
            If sm + sm > nz Then
                sm = nz - sm
            End If
            dk(sm) += 1   'k出現の都度、dk(k)に出現回数を加算する
        Next

        '片側確率計算
        p = 1
        ' Walks the cumulative counts j1, which starts at zero; pm and sm hold the last occupied
        ' value and the cumulative count there. For integer w this gives j1/2^n, and between
        ' values it interpolates linearly. Example n = 3: dk(0..3) = 2 each and j4 = 8, so w = 0
        ' gives 0.25 and w = 0.5 gives (4·0.5 + 2·0.5)/8 = 0.375. If w exceeds nz, the loop ends
        ' and p stays 1.
        sm = dk(0)
        pm = -1
        For i = 0 To nz
            j1 = j1 + dk(i)
            If (i - 1) < w And w <= i Then
                p = (j1 * (w - pm) + sm * (i - w)) / ((i - pm) * j4)
                Exit For
            End If
            If dk(i) > 0 Then
                pm = i
                sm = j1
            End If
        Next

        Return p
    End Function

    ''' <summary>
    ''' Inverse of GetPValueOfW. It builds the same folded count table, scales p by 2^n into a
    ''' target count, and returns the largest w whose cumulative count stays below that target.
    ''' Example n = 3, p = 0.5: the target is 4, and the counts run 2 at k = 0 and 4 at k = 1, so w
    ''' = 0.
    ''' </summary>
    Private Function GetWValueOfP(ByVal n As Integer, ByVal p As Double) As Integer
        Dim i, w As Integer
        'dz数え上げ計算に必要な定数と変数
        Dim nz As Integer
        Dim j4 As Integer
        Dim j, ct, sm, pm As Integer
        nz = CInt(n * (n + 1) / 2)  'wが取りうる最大値
        Dim dk(nz) As Long  'zkごとの確率を総計する配列
        j4 = 2 ^ n 'nzk を配列に入れるときの数え上げ変数j最大値に1を足した整数
        For i = 0 To j4 - 1 'n個の設定による配列組み合わせ表の作成
            sm = 0  'nz計算に必要な定数と変数
            pm = 1
            For j = 1 To n
                If (i And pm) <> 0 Then sm = sm + j
                pm = pm + pm
            Next j
            If sm + sm > nz Then sm = nz - sm
            dk(sm) = dk(sm) + 1   'k出現の都度、dk(k)に出現回数を加算する 
        Next

        p = p * j4   'p値をW値に変換
        w = -1
        For i = 0 To nz
            ct = ct + dk(i)
            ' When k = 0 already reaches the target (p = 0.1 with n = 3 gives target 0.8), or the
            ' target is never reached (p above 1), w stays −1.
            If ct >= p Then w = i - 1 : Exit For  'すでに確率pを超えているときは、検索を中止
        Next

        GetWValueOfP = w

    End Function

    ''' <summary>
    ''' Exact two-sided probability of the folded U for sample sizes n1 and n2. Nest enumerates
    ''' every choice of n1 rank positions out of n1+n2, fills dk with folded U counts and returns
    ''' the number of choices in z. The walk then matches GetPValueOfW, with sm as the last occupied
    ''' value and pm as its cumulative count. Example n1 = 1, n2 = 2: dk(0) = 2, dk(1) = 1 and z =
    ''' 3, so u = 0 gives 2/3.
    ''' </summary>
    Private Function GetPValueOfU(ByVal n1 As Integer, ByVal n2 As Integer, ByVal u As Single) As Double
        Dim i As Integer, j As Integer
        'dz数え上げ計算に必要な定数と変数
        Dim nz As Integer, z, j4 As Integer
        Dim sm As Integer, pm As Integer
        Dim p As Double

        nz = n1 + n2
        j4 = n1 * n2
        ' dk covers folded U from 0 up to about n1·n2/2. kmax = n1·n2 + n1(n1+1)/2 is the constant
        ' from which the rank sum is subtracted to give U.
        Dim mmax As Integer = j4 / 2 + 1
        Dim kmax As Integer = j4 + n1 * (n1 + 1) / 2

        Dim dk(mmax) As Integer 'zkごとの確率を総計する配列
        ' Nest uses mt at indexes 1 to n1 and leaves index 0 unused; dk and z start at zero before
        ' the call.
        Dim mt(nz) As Byte
        Call Nest(0, 1, n1, n2, j4, mt, dk, z, kmax)


        'GetPValueOfU関数内で必要な定数と変数

        p = 1
        sm = -1
        pm = dk(0)

        For i = 0 To mmax
            j = j + dk(i)
            If (i - 1) < u And u <= i Then p = (j * (u - sm) + pm * (i - u)) / ((i - sm) * z) : Exit For
            If dk(i) > 0 Then sm = i : pm = j
        Next

        Return p
    End Function

    ''' <summary>
    ''' Inverse of GetPValueOfU. It scales p by the number of rank choices z and returns the largest
    ''' U whose cumulative count stays below that target, or −1 if k = 0 already reaches the target
    ''' or the target is never reached.
    ''' </summary>
    Private Function GetUValueOfP(ByVal n1 As Integer, ByVal n2 As Integer, ByVal p As Double) As Integer
        Dim u As Integer
        'dz数え上げ計算に必要な定数と変数
        Dim nz As Integer, z, j4 As Integer
        Dim i, ct As Integer

        nz = n1 + n2
        j4 = n1 * n2
        Dim mmax As Integer = j4 / 2 + 1
        Dim kmax As Integer = j4 + n1 * (n1 + 1) / 2

        Dim dk(mmax) As Integer 'zkごとの確率を総計する配列
        Dim mt(nz) As Byte
        Call Nest(0, 1, n1, n2, j4, mt, dk, z, kmax)


        p = p * z  'p値をU値に変換
        u = -1
        For i = 0 To mmax '値の総計表
            ct = ct + dk(i)
            If ct >= p Then u = i - 1 : Exit For  'すでに確率pを超えているときは、検索を中止 
        Next

        Return u

    End Function

    ''' <summary>
    ''' Recursively picks strictly increasing positions m(1) &lt; … &lt; m(n1) in 1..n1+n2: level
    ''' iColumn tries each position above the previous one up to n2 + iColumn, which leaves room for
    ''' the remaining levels. At the last level, U = mmax minus the rank sum is folded to min(U,
    ''' n1n2 − U) and counted in s. nc counts every choice and ends at C(n1+n2, n1). Here mmax
    ''' receives the caller's kmax.
    ''' </summary>
    Private Sub Nest(ByVal iNest As Integer, ByVal iColumn As Integer, ByVal n1 As Integer, ByVal n2 As Integer, ByVal n1n2 As Integer, ByRef m() As Byte, ByRef s() As Integer, ByRef nc As Integer, ByVal mmax As Integer)
        'n1n2 はデータN1とN2の組み合わせの総数
        Dim i, j, m1 As Integer
        Dim nn As Integer

        nn = iNest + 1  'NEsTを1ずつ増やし、
        For i = nn To n2 + iColumn
            m(iColumn) = i
            If n1 <> iColumn Then
                Nest(i, iColumn + 1, n1, n2, n1n2, m, s, nc, mmax)
            Else  'icolumn = n1の水準のW値を計算し
                m1 = mmax
                For j = 1 To n1
                    m1 = m1 - m(j)
                Next j
                If m1 + m1 > n1n2 Then m1 = n1n2 - m1
                s(m1) = s(m1) + 1
                nc = nc + 1
            End If
        Next
    End Sub

    Private Sub MenuPasteEvery2Col_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteEvery2Col.Click
        PasteEvery2Col()
    End Sub

    Private Sub MenuReverseUD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuReverseUD.Click
        ReverseUD()
    End Sub

    Private Sub MenuReverseLR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuReverseLR.Click
        ReverseLR()
    End Sub

    ''' <summary>
    ''' An argument of 1 shifts up and −1 shifts down; ShiftLR uses the same signs for left and
    ''' right.
    ''' </summary>
    Private Sub MenuShiftUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuShiftUp.Click
        ShiftUD(1)  '上に移動
    End Sub

    Private Sub MenuShiftDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuShiftDown.Click
        ShiftUD(-1)  '下に移動
    End Sub

    Private Sub MenuShiftLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuShiftLeft.Click
        ShiftLR(1)  '左に移動
    End Sub

    Private Sub MenuShiftRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuShiftRight.Click
        ShiftLR(-1)  '右に移動
    End Sub

    ''' <summary>
    ''' Shows or hides the paste-every-two-columns item and the three axis items together.
    ''' </summary>
    Public Sub MenuAxisVisible(ByVal b As Boolean)
        MenuPasteEvery2Col.Visible = b
        MenuAxisBar.Visible = b
        MenuAxisX.Visible = b
        MenuAxisY.Visible = b
    End Sub

    ''' <summary>
    ''' Asks for a font size in points, with the current size as the default. The entry is run
    ''' through Eval, so an arithmetic expression is accepted.
    ''' </summary>
    Private Sub MenuSetFontSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetFontSize.Click
        Dim t As String
        Dim r As Single

BackKey:
        'ダイアログを表示する
        t = Narrow(GInputBox(Nothing, "文字サイズをポイント単位で入力してください。", "文字サイズの設定", Font.Size, "", "", False))
        ' An empty entry cancels without change. A value outside 6 to 30 shows a message and jumps
        ' back to BackKey to ask again.
        If Len(t) = 0 Then Exit Sub
        r = Eval(t).Real
        If 6 <= r AndAlso r <= 30 Then

        Else
            GMsgBox("文字サイズは6～30の範囲で入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            GoTo BackKey
        End If

        FontSize(r)
        ' The accepted size is stored in the per-user settings through SaveSetting, and then the
        ' sheet is redrawn with it.
        SaveSetting("メタファイル コンポーザ", "FormSettings", "SheetFontSize", CStr(r))
        UpdateSheet()
    End Sub

End Class
