' Exports the selected cell range to the clipboard as text in several layouts: a tab grid, custom
' delimiters, a single row, a single column, a transposed grid, sampled rows or columns, and
' per-column statistics. It also offers an interactive search for duplicate values within the
' selection. Every routine reads the same per-cell arrays: de holds each cell's state, dt its text
' and dv its numeric value, and bTextMode decides whether dt or dv is read. The export routines
' share one sequence: save the cursor and show the wait cursor, get the selection bounds from
' GetRange, build the text in a StringBuilder, write it only if ClearClipboard succeeds, then
' restore the cursor. Copy and CopyDelim also record the copied range in modMain.pubCopySource,
' and the resize handler keeps the off-screen bitmap and its Graphics matched to the client size.
Option Strict Off
Option Explicit On

Imports System.Text
Partial Friend Class XSheet
    Inherits UserControl

    'シート情報を記録する配列変数

    'Col Names and Width Info

    Public Property ColColor(ByVal nIndex As Integer) As Integer
        Get
            ' Returns 0 when no color array exists or nIndex is at or beyond nColCount, so reading
            ' past the last column gives a default instead of an exception.
            If cColColor IsNot Nothing Then
                If nIndex < nColCount Then
                    ColColor = cColColor(nIndex)
                Else
                    ColColor = 0
                End If
            Else
                ColColor = 0
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Writes are dropped silently under the same two conditions, so setting a color for a
            ' column that does not exist changes nothing.
            If cColColor IsNot Nothing Then
                If nIndex < nColCount Then
                    cColColor(nIndex) = Value
                End If
            End If
        End Set
    End Property

    ''描画領域

    '文字列編集中

    '編集モード

    'ユーザー設定幅

    Private Function HasData(ByVal ix As Integer, ByVal iy As Integer) As Integer
        ' Reads the cell state with a bounds check: coordinates outside 0..nColCount-1 or
        ' 0..nRowCount-1 report CellState.EMPTY_V instead of indexing de, so callers can probe
        ' edges without range errors.
        If ix < 0 OrElse iy < 0 Then Return CellState.EMPTY_V
        If ix >= nColCount OrElse iy >= nRowCount Then Return CellState.EMPTY_V
        Return de(ix, iy)
    End Function

    Private Sub XSheet_Resize_Renamed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize
        Dim iWidth As Integer
        Dim iHeight As Integer

        ' A zero cell width means the sheet has not been set up yet, so there is nothing to size
        ' or draw.
        If nCellWidth = 0 Then Return

        iWidth = Me.ClientRectangle.Width
        iHeight = Me.ClientRectangle.Height

        ' A minimized or collapsed control reports a zero or negative client size, and a Bitmap
        ' cannot be created at such dimensions, so the existing surfaces are kept.
        If (iWidth <= 0) Or (iHeight <= 0) Then Exit Sub

        UserWidth = iWidth
        UserHeight = iHeight

        ' The Graphics draws onto the bitmap, so it is released before the bitmap it wraps; both
        ' are then recreated at the new size.
        If graSheet IsNot Nothing Then graSheet.Dispose()
        If bmpSheet IsNot Nothing Then bmpSheet.Dispose()

        bmpSheet = New Bitmap(UserWidth, UserHeight)
        graSheet = Graphics.FromImage(bmpSheet)

        ' bSkipResize lets a caller resize the control and rebuild the buffer without an immediate
        ' repaint.
        If Not bSkipResize Then UpdateSheet()
    End Sub

    ''' <summary>
    ''' Releases the sheet data arrays and the off-screen drawing surfaces and resets the cursor.
    ''' After this runs, any method that reads de, dt or dv or draws to graSheet has nothing to work
    ''' on.
    ''' </summary>
    Private Sub UserControl_Terminate()
        Cursor = Cursors.Default

        dv = Nothing
        de = Nothing
        dt = Nothing
        de = Nothing
        ce = Nothing
        dInfo = Nothing
        cStrs = Nothing
        dAlign = Nothing
        dBold = Nothing
        dItalic = Nothing
        dColor = Nothing
        dFormat = Nothing

        ' Disposing before setting to Nothing frees the GDI resources now rather than when the
        ' objects are collected.
        If graSheet IsNot Nothing Then graSheet.Dispose()
        If bmpSheet IsNot Nothing Then bmpSheet.Dispose()

        graSheet = Nothing
        bmpSheet = Nothing
    End Sub

    ''' <summary>
    ''' Takes each cell in turn, row by row, and compares it with every other cell of the selection.
    ''' Text mode compares dt strings and value mode compares dv numbers as Single. On a match the
    ''' user either ends the search or skips that value, which adds it to colDup so later cells
    ''' holding it are not checked again. bDupFlag records the outcome: 0 means none found, 1 means
    ''' ended by the user, 2 means at least one value was skipped.
    ''' </summary>
    Public Sub CheckDup()
        On Error GoTo PROC_ERR

        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim tx As Integer
        Dim ty As Integer
        Dim ixy As String
        Dim vxy As Single
        Dim bDupFlag As Integer

        Dim colDup As Collection

        Dim ret As Short

        Cursor.Current = Cursors.WaitCursor
        colDup = New Collection

        Call GetRange(ix, iy, ixx, iyy, False)
        ' A single-cell selection has nothing to compare against, so the user is told to select
        ' several cells first.
        If (ix = ixx) And (iy = iyy) Then
            modMain.GMsgBox("重複値のチェックは複数のセルを選択してから実行してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        If bTextMode Then
            For cy = iy To iyy
                For cx = ix To ixx
                    ' Any nonzero state counts as a filled cell here; empty cells get an empty
                    ' key, and the Len test below skips them.
                    If de(cx, cy) Then
                        ixy = dt(cx, cy)
                        If colDup.Count > 0 Then
                            Dim dvLoop As Object
                            ' A value already in colDup was skipped by the user earlier, so
                            ' blanking ixy keeps it from being reported again. Example: with
                            ' values 5, 7, 5, the first 5 finds the third, the user picks the
                            ' second button and "5" enters colDup. Then 7 finds no match, the
                            ' third 5 is blanked here, and bDupFlag ends at 2.
                            For Each dvLoop In colDup
                                If CStr(dvLoop) = ixy Then
                                    ixy = ""
                                    Exit For
                                End If
                            Next dvLoop
                        End If
                    Else
                        ixy = ""
                    End If
                    If Len(ixy) > 0 Then
                        For ty = iy To iyy
                            For tx = ix To ixx
                                ' Skips comparing a cell with itself; every other cell of the
                                ' selection is a candidate, including cells before it.
                                If (cy <> ty) Or (cx <> tx) Then
                                    If CBool(de(tx, ty)) Then
                                        If dt(tx, ty) = ixy Then
                                            Cursor.Current = Cursors.Default
                                            ret = modMain.ChooseBoxEx("", String.Format("値「{0}」が重複しています。", ixy), New Object() {"検索終了(&X)", "この値以外を検索(&C)"})
                                            ' Button 0 ends the search: moving all four loop
                                            ' counters to their end values makes each Next step
                                            ' past its limit, so every loop exits after this pass.
                                            If ret = 0 Then
                                                tx = ixx
                                                ty = iyy
                                                cx = ixx
                                                cy = iyy
                                                bDupFlag = 1
                                            Else
                                                ' Any other answer remembers the value and stops
                                                ' only the inner scan by moving tx and ty to their
                                                ' ends, so the outer loops continue with the next
                                                ' cell.
                                                colDup.Add(ixy)
                                                tx = ixx
                                                ty = iyy
                                                bDupFlag = 2
                                                Cursor.Current = Cursors.WaitCursor
                                            End If
                                        End If
                                    End If
                                End If
                            Next tx
                        Next ty
                    End If
                Next cx
            Next cy
        Else
            For cy = iy To iyy
                For cx = ix To ixx
                    If de(cx, cy) Then
                        ' The text form of the number is the key stored in colDup, while the match
                        ' test below compares the Single values themselves.
                        ixy = CStr(dv(cx, cy))
                        If colDup.Count > 0 Then
                            Dim dvLoop As Object
                            For Each dvLoop In colDup
                                If CStr(dvLoop) = ixy Then
                                    ixy = ""
                                    Exit For
                                End If
                            Next dvLoop
                        End If
                    Else
                        ixy = ""
                    End If
                    If Len(ixy) > 0 Then
                        vxy = dv(cx, cy)
                        For ty = iy To iyy
                            For tx = ix To ixx
                                If (cy <> ty) Or (cx <> tx) Then
                                    If CBool(de(tx, ty)) Then
                                        If dv(tx, ty) = vxy Then
                                            Cursor.Current = Cursors.Default
                                            ret = modMain.ChooseBoxEx("", String.Format("値「{0}」が重複しています。", ixy), New Object() {"検索終了(&X)", "この値以外を検索(&C)"})
                                            If ret = 0 Then
                                                tx = ixx
                                                ty = iyy
                                                cx = ixx
                                                cy = iyy
                                                bDupFlag = 1
                                            Else
                                                colDup.Add(ixy)
                                                tx = ixx
                                                ty = iyy
                                                bDupFlag = 2
                                                Cursor.Current = Cursors.WaitCursor
                                            End If
                                        End If
                                    End If
                                End If
                            Next tx
                        Next ty
                    End If
                Next cx
            Next cy
        End If

        Cursor.Current = Cursors.Default

        ' Case 1 shows no message because the user already closed the search from the duplicate
        ' dialog.
        Select Case bDupFlag
            Case 0
                modMain.GMsgBox("選択範囲に重複値はありません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Case 2
                modMain.GMsgBox("検索を終了しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End Select

        Exit Sub
' Any runtime error in the procedure restores the default cursor and shows the error text.
PROC_ERR:
        Cursor.Current = Cursors.Default
        modMain.GMsgBox("エラーが発生しました。<BR>" & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Copies the selection as a tab-separated grid: fields are joined by tabs and rows by line
    ''' breaks, with no trailing tab or final line break. Cells whose state is not CellState.NORMAL
    ''' become empty fields. With bAsValue in text mode, text starting with an equals sign is
    ''' evaluated through CellEval, so results are copied instead of formulas; value mode always
    ''' copies dv. Example: a 2x2 selection holding a, b over c and an empty cell gives "a" Tab "b"
    ''' newline "c" Tab.
    ''' </summary>
    Public Sub Copy(Optional ByVal bAsValue As Boolean = False)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim s As String
        Dim sbClip As StringBuilder
        Dim sbRow As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sbClip = New StringBuilder
        sbRow = New StringBuilder

        Call GetRange(ix, iy, ixx, iyy, True)

        ' Publishes the copied range as page|key|ix|iy|ixx|iyy in modMain.pubCopySource. The
        ' literal PENDING replaces the key while pubCopySourcePending is set, and when neither
        ' branch applies the previous value stays.
        If modMain.pubCopySourcePending Then
            modMain.pubCopySource = CStr(modMain.MfPage) & "|PENDING|" & CStr(ix) & "|" & CStr(iy) & "|" & CStr(ixx) & "|" & CStr(iyy)
        ElseIf TypeOf ParentForm Is frmSheet Then
            Dim sKey As String = CType(ParentForm, frmSheet).SourceKey
            If Not String.IsNullOrEmpty(sKey) Then
                modMain.pubCopySource = CStr(modMain.MfPage) & "|" & sKey & "|" & CStr(ix) & "|" & CStr(iy) & "|" & CStr(ixx) & "|" & CStr(iyy)
            End If
        End If

        sbClip.Clear()
        If bTextMode Then
            For cy = iy To iyy
                sbRow.Clear()
                For cx = ix To ixx
                    ' Every column but the last appends a tab even when empty, so field positions
                    ' stay aligned; the last column appends nothing after its value.
                    If cx < ixx Then
                        If de(cx, cy) = CellState.NORMAL Then
                            s = dt(cx, cy)
                            If bAsValue AndAlso IsStartWithEqual(s) Then s = CellEval(s, cx, cy, 0)
                            sbRow.Append(s & ControlChars.Tab)
                        Else
                            sbRow.Append(ControlChars.Tab)
                        End If
                    Else
                        If de(cx, cy) = CellState.NORMAL Then
                            s = dt(cx, cy)
                            If bAsValue AndAlso IsStartWithEqual(s) Then s = CellEval(s, cx, cy, 0)
                            sbRow.Append(s)
                        End If
                    End If
                Next cx
                ' Line breaks go only between rows, so the text does not end with an empty line.
                If cy < iyy Then
                    sbClip.AppendLine(sbRow.ToString)
                Else
                    sbClip.Append(sbRow.ToString)
                End If
            Next cy
        Else
            For cy = iy To iyy
                sbRow.Clear()
                For cx = ix To ixx
                    If cx < ixx Then
                        If de(cx, cy) = CellState.NORMAL Then
                            sbRow.Append(CStr(dv(cx, cy)) & ControlChars.Tab)
                        Else
                            sbRow.Append(ControlChars.Tab)
                        End If
                    Else
                        If de(cx, cy) = CellState.NORMAL Then
                            sbRow.Append(dv(cx, cy))
                        End If
                    End If
                Next cx
                If cy < iyy Then
                    sbClip.AppendLine(sbRow.ToString)
                Else
                    sbClip.Append(sbRow.ToString)
                End If
            Next cy
        End If

        ' A nonzero length counts as True here; an empty result, as from a single empty cell,
        ' leaves the clipboard untouched.
        If sbClip.Length Then
            ' SetText is attempted only after ClearClipboard reports success.
            If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sbClip.ToString)
        End If

        Cursor = OldCur
        Exit Sub
' Errors restore the saved cursor and show the error text.
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Copies the selection like Copy but with caller-chosen separators and no formula evaluation.
    ''' delim is either a plain field separator or "field,rowend": the text before the first comma
    ''' separates fields, and the text after it is appended to every row, including the last.
    ''' Example: "|,;" gives m1 "|" and m2 ";", so a 2x2 grid a, b, c, d becomes "a|b;" newline
    ''' "c|d;".
    ''' </summary>
    Public Sub CopyDelim(ByVal delim As String)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim s As String
        Dim p As Integer
        Dim m1 As String
        Dim m2 As String
        Dim sClip As StringBuilder
        Dim sRow As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sClip = New StringBuilder
        sRow = New StringBuilder

        p = InStr(delim, ",")
        ' The split needs at least one character before the comma and a total length of three or
        ' more. A delim such as "," or "x," is used whole as the field separator, and rows get no
        ' ending text.
        If p > 1 AndAlso Len(delim) >= 3 Then
            m1 = Strings.Left(delim, p - 1)
            m2 = Mid(delim, p + 1)
        Else
            m1 = delim
            m2 = ""
        End If

        Call GetRange(ix, iy, ixx, iyy, True)

        If modMain.pubCopySourcePending Then
            modMain.pubCopySource = CStr(modMain.MfPage) & "|PENDING|" & CStr(ix) & "|" & CStr(iy) & "|" & CStr(ixx) & "|" & CStr(iyy)
        ElseIf TypeOf ParentForm Is frmSheet Then
            Dim sKey As String = CType(ParentForm, frmSheet).SourceKey
            If Len(sKey) > 0 Then
                modMain.pubCopySource = CStr(modMain.MfPage) & "|" & sKey & "|" & CStr(ix) & "|" & CStr(iy) & "|" & CStr(ixx) & "|" & CStr(iyy)
            End If
        End If

        sClip.Clear()
        If bTextMode Then
            For cy = iy To iyy
                sRow.Clear()
                For cx = ix To ixx
                    If cx < ixx Then
                        ' Text mode reads state through HasData while the value branch reads de
                        ' directly; both treat only CellState.NORMAL as data.
                        If Me.HasData(cx, cy) = CellState.NORMAL Then
                            s = dt(cx, cy)
                            sRow.Append(s & m1)
                        Else
                            sRow.Append(m1)
                        End If
                    Else
                        If Me.HasData(cx, cy) = CellState.NORMAL Then
                            sRow.Append(dt(cx, cy))
                        End If
                    End If
                Next cx
                ' m2 is added before the line break, so it closes each row rather than starting
                ' the next.
                If cy < iyy Then
                    sClip.AppendLine(sRow.ToString & m2)
                Else
                    sClip.Append(sRow.ToString & m2)
                End If
            Next cy
        Else
            For cy = iy To iyy
                sRow.Clear()
                For cx = ix To ixx
                    If cx < ixx Then
                        If de(cx, cy) = CellState.NORMAL Then
                            sRow.Append(CStr(dv(cx, cy)) & m1)
                        Else
                            sRow.Append(m1)
                        End If
                    Else
                        If de(cx, cy) = CellState.NORMAL Then
                            sRow.Append(dv(cx, cy))
                        End If
                    End If
                Next cx
                If cy < iyy Then
                    sClip.AppendLine(sRow.ToString & m2)
                Else
                    sClip.Append(sRow.ToString & m2)
                End If
            Next cy
        End If

        If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sClip.ToString)

        Cursor = OldCur
        Exit Sub
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Computes one figure per column of the selection and copies them as a single tab-separated
    ''' line. nMode 0 gives the average, 2 the median, and any other value leaves the plain sum.
    ''' Only CellState.NORMAL cells are counted; in text mode their text is evaluated first if it
    ''' starts with an equals sign, then Val turns it into a number, so non-numeric text counts as
    ''' 0. Errors are swallowed by the empty Catch, and the cursor is still restored.
    ''' </summary>
    Public Sub CopyColInfo(ByVal nMode As Integer)
        Dim OldCur As Cursor

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        Try
            Dim ix As Integer
            Dim iy As Integer
            Dim ixx As Integer
            Dim iyy As Integer
            Dim cx As Integer
            Dim cy As Integer
            Dim ixy As String
            Dim q As Integer
            Dim q2 As Double
            ' Holds one column's numbers at a time, with one slot per sheet row; only the first q
            ' entries belong to the current column.
            Dim pvtArray(nRowCount - 1) As Double
            Dim sLine As StringBuilder

            sLine = New StringBuilder
            Call GetRange(ix, iy, ixx, iyy, True)

            ' With a single cell selected, the statistics cover the whole sheet instead.
            If (ix = ixx) And (iy = iyy) Then
                ix = 0
                ixx = nColCount - 1
                iy = 0
                iyy = nRowCount - 1
            End If

            sLine.Clear()
            If bTextMode Then
                For cx = ix To ixx
                    q = 0
                    q2 = 0
                    For cy = iy To iyy
                        If Me.HasData(cx, cy) = CellState.NORMAL Then
                            ixy = dt(cx, cy)
                            If IsStartWithEqual(ixy) Then ixy = CellEval(ixy, cx, cy, 0)
                            pvtArray(q) = Val(ixy)
                            q2 = q2 + pvtArray(q)
                            q = q + 1
                        End If
                    Next cy
                    Select Case nMode
                        Case 0 'Average
                            ' With no counted cells, q2 stays at 0 rather than dividing by zero.
                            If q > 0 Then
                                q2 = q2 / q
                            End If
                        Case 2 'Median
                            ' Reads the median from the array as left by QSort: the middle element
                            ' for odd q, the mean of the two middle ones for even q. Example: 1,
                            ' 3, 5, 9 gives q = 4 and (5 + 3) / 2 = 4; 2, 4, 8 gives q = 3, index
                            ' 1, value 4.
                            Call QSort(pvtArray, q)
                            If q Mod 2 Then
                                q2 = pvtArray((q - 1) / 2)
                            ElseIf q > 0 Then
                                q2 = (pvtArray(q / 2) + pvtArray(q / 2 - 1)) / 2
                            End If
                    End Select
                    ' A tab precedes every figure but the first, so the line has no leading or
                    ' trailing tab; CSng rounds each figure to single precision before it is
                    ' formatted.
                    If cx > ix Then
                        sLine.Append(vbTab & CStr(CSng(q2)))
                    Else
                        sLine.Append(CStr(CSng(q2)))
                    End If
                Next cx
            Else
                For cx = ix To ixx
                    q = 0
                    q2 = 0
                    For cy = iy To iyy
                        If Me.HasData(cx, cy) = CellState.NORMAL Then
                            pvtArray(q) = dv(cx, cy)
                            q2 = q2 + pvtArray(q)
                            q = q + 1
                        End If
                    Next cy
                    Select Case nMode
                        Case 0 'Average
                            If q > 0 Then
                                q2 = q2 / q
                            End If
                        Case 2 'Median
                            Call QSort(pvtArray, q)
                            If q Mod 2 Then
                                q2 = pvtArray((q - 1) / 2)
                            ElseIf q > 0 Then
                                q2 = (pvtArray(q / 2) + pvtArray(q / 2 - 1)) / 2
                            End If
                    End Select
                    If cx > ix Then
                        sLine.Append(vbTab & CStr(CSng(q2)))
                    Else
                        sLine.Append(CStr(CSng(q2)))
                    End If
                Next cx
            End If

            If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then Clipboard.SetText(sLine.ToString)
        Catch ex As Exception
        End Try

        Cursor = OldCur
    End Sub

    ''' <summary>
    ''' Flattens the selection into one tab-separated line, reading row by row and left to right.
    ''' Every cell appends a tab, so the final character is dropped before writing. Example: a 2x2
    ''' selection a, b over c, d gives "a" Tab "b" Tab "c" Tab "d".
    ''' </summary>
    Public Sub CopyAsRow(Optional ByVal bAsValue As Boolean = False)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim s As String
        Dim sLine As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sLine = New StringBuilder

        Call GetRange(ix, iy, ixx, iyy, True)

        sLine.Clear()
        If bTextMode Then
            For cy = iy To iyy
                For cx = ix To ixx
                    If HasData(cx, cy) = CellState.NORMAL Then
                        s = dt(cx, cy)
                        ' Formulas are evaluated only when bAsValue is set; otherwise the stored
                        ' text is copied.
                        If bAsValue AndAlso IsStartWithEqual(s) Then s = CellEval(s, cx, cy, 0)
                        sLine.Append(s & ControlChars.Tab)
                    Else
                        sLine.Append(ControlChars.Tab)
                    End If
                Next cx
            Next cy
        Else
            For cy = iy To iyy
                For cx = ix To ixx
                    If HasData(cx, cy) = CellState.NORMAL Then
                        sLine.Append(CStr(dv(cx, cy)) & ControlChars.Tab)
                    Else
                        sLine.Append(ControlChars.Tab)
                    End If
                Next cx
            Next cy
        End If

        If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sLine.ToString(0, sLine.Length - 1))

        Cursor = OldCur
        Exit Sub
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Copies selected rows at a fixed row interval, always as values: text-mode formulas are
    ''' evaluated and value mode copies dv. With cStep 0 the step is the height minus one, so only
    ''' the first and last rows are copied, and a one-row selection uses step 1. Example: rows 2 to
    ''' 7 with cStep 0 give step 5 and rows 2 and 7; with cStep 3 they give rows 2 and 5.
    ''' </summary>
    Public Sub CopyBothRowsAsValue(Optional ByVal cStep As Integer = 0)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim ixy As String
        Dim istep As Integer
        Dim sLine As StringBuilder
        Dim sAll As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sLine = New StringBuilder
        sAll = New StringBuilder

        Call GetRange(ix, iy, ixx, iyy, True)

        sAll.Clear()
        If cStep = 0 Then
            istep = iyy - iy
            If istep = 0 Then istep = 1
        Else
            istep = cStep
        End If
        For cy = iy To iyy Step istep
            sLine.Clear()
            For cx = ix To ixx
                ' Only CellState.NORMAL cells contribute text; others become empty fields so the
                ' columns stay aligned.
                If HasData(cx, cy) = CellState.NORMAL Then
                    If bTextMode Then
                        ixy = dt(cx, cy)
                        If IsStartWithEqual(ixy) Then ixy = CellEval(ixy, cx, cy, 0)
                    Else
                        ixy = CStr(dv(cx, cy))
                    End If
                Else
                    ixy = ""
                End If
                ' The first column is appended bare and the rest get a leading tab, so no
                ' separator trails the line.
                If cx = ix Then
                    sLine.Append(ixy)
                Else
                    sLine.Append(ControlChars.Tab & ixy)
                End If
            Next cx
            ' CR LF is placed before every row but the first, so the result has no final line
            ' break.
            If cy = iy Then
                sAll.Append(sLine.ToString)
            Else
                sAll.Append(ControlChars.NewLine & sLine.ToString)
            End If
        Next cy

        If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sAll.ToString)

        Cursor = OldCur
        Exit Sub
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Works like CopyBothRowsAsValue but along columns: every selected row is copied, using only
    ''' columns ix, ix + step and so on up to ixx. With cStep 0 the step is the width minus one,
    ''' giving just the first and last columns. Example: columns 1 to 4 give step 3, so columns 1
    ''' and 4.
    ''' </summary>
    Public Sub CopyBothColsAsValue(Optional ByVal cStep As Integer = 0)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim ixy As String
        Dim istep As Integer
        Dim sLine As StringBuilder
        Dim sAll As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sLine = New StringBuilder
        sAll = New StringBuilder

        Call GetRange(ix, iy, ixx, iyy, True)

        sAll.Clear()
        If cStep = 0 Then
            istep = ixx - ix
            If istep = 0 Then istep = 1
        Else
            istep = cStep
        End If
        For cy = iy To iyy
            sLine.Clear()
            For cx = ix To ixx Step istep
                ' HasData's result is used as a truth value here, so any nonzero cell state counts
                ' as data, not only CellState.NORMAL.
                If HasData(cx, cy) Then
                    If bTextMode Then
                        ixy = dt(cx, cy)
                        If IsStartWithEqual(ixy) Then ixy = CellEval(ixy, cx, cy, 0)
                    Else
                        ixy = CStr(dv(cx, cy))
                    End If
                Else
                    ixy = ""
                End If
                If cx = ix Then
                    sLine.Append(ixy)
                Else
                    sLine.Append(ControlChars.Tab & ixy)
                End If
            Next cx
            If cy = iy Then
                sAll.Append(sLine.ToString)
            Else
                sAll.Append(ControlChars.NewLine & sLine.ToString)
            End If
        Next cy

        If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sAll.ToString)

        Cursor = OldCur
        Exit Sub
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Copies the selection as one row, evaluating formulas only when bTableMode is set.
    ''' </summary>
    Public Sub CopyAsRowValue()
        Call CopyAsRow(bTableMode)
    End Sub

    ''' <summary>
    ''' Copies the selection as a single column, reading column by column and top to bottom, one
    ''' cell per line; non-NORMAL cells give empty lines. Each cell ends with a line break, so the
    ''' last two characters, the final CR LF, are removed. Example: a 2x2 selection a, b over c, d
    ''' gives a, c, b, d on four lines.
    ''' </summary>
    Public Sub CopyAsCol(Optional ByVal bAsValue As Boolean = False)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim s As String
        Dim sLine As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sLine = New StringBuilder

        Call GetRange(ix, iy, ixx, iyy, True)

        sLine.Clear()
        If bTextMode Then
            For cx = ix To ixx
                For cy = iy To iyy
                    If HasData(cx, cy) = CellState.NORMAL Then
                        s = dt(cx, cy)
                        If bAsValue AndAlso IsStartWithEqual(s) Then s = CellEval(s, cx, cy, 0)
                        ' AppendLine adds Environment.NewLine, which on Windows is the same two
                        ' characters as ControlChars.NewLine, so trimming two characters fits both
                        ' branches.
                        sLine.AppendLine(s)
                    Else
                        sLine.Append(ControlChars.NewLine)
                    End If
                Next cy
            Next cx
        Else
            For cx = ix To ixx
                For cy = iy To iyy
                    If HasData(cx, cy) = CellState.NORMAL Then
                        sLine.AppendLine(CStr(dv(cx, cy)))
                    Else
                        sLine.Append(ControlChars.NewLine)
                    End If
                Next cy
            Next cx
        End If

        If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sLine.ToString(0, sLine.Length - 2))

        Cursor = OldCur
        Exit Sub
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Copies the selection as one column, evaluating formulas only when bTableMode is set.
    ''' </summary>
    Public Sub CopyAsColValue()
        Call CopyAsCol(bTableMode)
    End Sub

    ''' <summary>
    ''' Copies the selection transposed: each source column becomes one output line, and that
    ''' column's cells, top to bottom, become its tab-separated fields. Example: a selection of 2
    ''' rows by 3 columns yields 3 lines of 2 fields. With bAsValue, text-mode formulas are
    ''' evaluated; as in Copy, there is no trailing tab or trailing line break.
    ''' </summary>
    Public Sub CopyExcg(Optional ByVal bAsValue As Boolean = False)
        On Error GoTo PROC_ERR

        Dim OldCur As Cursor
        Dim ix As Integer
        Dim iy As Integer
        Dim ixx As Integer
        Dim iyy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim s As String
        Dim sAll As StringBuilder
        Dim sLine As StringBuilder

        OldCur = Cursor
        Cursor = Cursors.WaitCursor

        sAll = New StringBuilder
        sLine = New StringBuilder

        Call GetRange(ix, iy, ixx, iyy, True)

        sAll.Clear()
        If bTextMode Then
            For cx = ix To ixx
                sLine.Clear()
                For cy = iy To iyy
                    ' The last row of each column gets no tab, and an empty last cell adds
                    ' nothing.
                    If cy < iyy Then
                        If HasData(cx, cy) = CellState.NORMAL Then
                            s = dt(cx, cy)
                            If bAsValue AndAlso IsStartWithEqual(s) Then s = CellEval(s, cx, cy, 0)
                            sLine.Append(s & ControlChars.Tab)
                        Else
                            sLine.Append(ControlChars.Tab)
                        End If
                    Else
                        If HasData(cx, cy) = CellState.NORMAL Then
                            s = dt(cx, cy)
                            If bAsValue AndAlso IsStartWithEqual(s) Then s = CellEval(s, cx, cy, 0)
                            sLine.Append(s)
                        End If
                    End If
                Next cy
                ' Line breaks go only between output lines, one per source column.
                If cx < ixx Then
                    sAll.AppendLine(sLine.ToString)
                Else
                    sAll.Append(sLine.ToString)
                End If
            Next cx
        Else
            For cx = ix To ixx
                sLine.Clear()
                For cy = iy To iyy
                    If cy < iyy Then
                        If de(cx, cy) = CellState.NORMAL Then
                            sLine.Append(CStr(dv(cx, cy)) & ControlChars.Tab)
                        Else
                            sLine.Append(ControlChars.Tab)
                        End If
                    Else
                        If de(cx, cy) = CellState.NORMAL Then sLine.Append(dv(cx, cy))
                    End If
                Next cy
                If cx < ixx Then
                    sAll.AppendLine(sLine.ToString)
                Else
                    sAll.Append(sLine.ToString)
                End If
            Next cx
        End If

        If modMain.ClearClipboard(modMain.ClipboardConstants.Text) Then My.Computer.Clipboard.SetText(sAll.ToString)

        Cursor = OldCur
        Exit Sub
PROC_ERR:
        Cursor = OldCur
        modMain.GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Makes a transposed copy with formulas always evaluated, whatever bTableMode holds.
    ''' </summary>
    Public Sub CopyExcgValue()
        Call CopyExcg(True)
    End Sub

    ''' <summary>
    ''' Makes a grid copy, with formula evaluation controlled by bTableMode.
    ''' </summary>
    Public Sub CopyAsValue()
        Call Copy(bTableMode)
    End Sub
End Class
