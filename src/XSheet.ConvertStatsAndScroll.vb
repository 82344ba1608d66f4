' Applies user equations to a selected range of cells, computes range statistics, switches the
' sheet between numeric storage (dv values with de occupancy) and text storage (dt text plus
' formatting arrays), and drives the native scroll bars. bTextMode chooses which arrays every
' routine reads and writes, so the same range walk appears once per mode. Scroll, wheel and paint
' handlers keep nColLeft and nRowTop in step with the Win32 scroll position and redraw through
' UpdateCell. Load allocates the cell arrays and the backing bitmap that Paint draws. The helpers
' at the end parse R/C references and evaluate counting and conditional formula arguments through
' CellEval.
Partial Friend Class XSheet
    Inherits UserControl

    '統計量

    Public Sub Convert(Equation As String)
        Dim i As Integer, j As Integer, ix As Integer, jx As Integer
        Dim r As Double, c As Double
        Dim b As Boolean

        ' Evaluator variables are cleared and error dialogs suppressed, so the validation pass
        ' below can report each failure itself together with the cell position.
        VarClear()
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        ' r and c are registered under ROW and COL; the loops below assign each cell's zero-based
        ' row and column to them before every evaluation.
        NumShared("ROW", r)
        NumShared("COL", c)
        ' A trial evaluation with X=1 runs the equation once before any cell is visited.
        Eval("X=1:" & Equation)

        ' GetRange fills the first and last column (i, ix) and row (j, jx) of the selection; ii
        ' walks rows and jj walks columns, matching the column-first indexing of de, dt and dv.
        GetRange(i, j, ix, jx, False)

        ' The first pass only validates. Each occupied cell is evaluated with X set to its value,
        ' and the first error shows the 1-based R/C position and returns before any cell is
        ' written. Unoccupied cells, and in text mode empty text, set b.
        If bTextMode Then
            For ii = j To jx
                r = ii
                For jj = i To ix
                    c = jj
                    If de(jj, ii) Then
                        Dim tt As String = dt(jj, ii)
                        If Len(tt) <> 0 Then
                            If IsNumeric(tt) Then
                                ' Example: cell text 3 with equation X*2 is evaluated as X=3:X*2.
                                Eval("X=" & tt & ":" & Equation)
                                If EvalError() Then
                                    GMsgBox("R" & ii + 1 & "C" & jj + 1 & "<BR 2>" & EvalErrorText(), vbExclamation, "", Nothing, 0)
                                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                                    Exit Sub
                                End If
                            ElseIf Strings.Left(tt, 1) = "=" Then
                                ' Formula cells are validated against their computed result, not
                                ' their text.
                                Eval("X=" & CellEval(tt, jj, ii, 0) & ":" & Equation)
                                If EvalError() Then
                                    GMsgBox("R" & ii + 1 & "C" & jj + 1 & "<BR 2>" & EvalErrorText(), vbExclamation, "", Nothing, 0)
                                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                                    Exit Sub
                                End If
                            End If
                        Else
                            b = True
                        End If
                    Else
                        b = True
                    End If
                Next jj
            Next ii
        Else
            For ii = j To jx
                r = ii
                For jj = i To ix
                    c = jj
                    If de(jj, ii) Then
                        Eval("X=" & dv(jj, ii) & ":" & Equation)
                        If EvalError() Then
                            GMsgBox("R" & ii + 1 & "C" & jj + 1 & "<BR 2>" & EvalErrorText(), vbExclamation, "", Nothing, 0)
                            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                            Exit Sub
                        End If
                    Else
                        b = True
                    End If
                Next jj
            Next ii
        End If
        ' Default error display is restored before the prompt, so the writing pass below runs with
        ' it.
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

        ' Yes keeps b True so blanks are filled with the equation at X=0, No clears b so blanks
        ' stay empty, and Cancel stops with nothing written.
        If b Then
            Select Case GMsgBox("空白のセルに値を書き込みますか。", vbYesNoCancel, "", Nothing, 0)
                Case vbCancel
                    Exit Sub
                Case vbNo
                    b = False
            End Select

        End If

        ' The second pass writes the results. A formula cell is replaced by the equation applied
        ' to its computed value, so the formula itself is lost. Text that is neither numeric nor a
        ' formula is marked NORMAL but keeps its text. With X*2, a cell holding 3 becomes 6 and a
        ' filled blank becomes 0.
        If bTextMode Then
            For ii = j To jx
                r = ii
                For jj = i To ix
                    c = jj
                    If de(jj, ii) Then
                        Dim tt As String = dt(jj, ii)
                        If Len(tt) <> 0 Then
                            de(jj, ii) = CellState.NORMAL
                            If IsNumeric(tt) Then
                                Eval("X=" & tt)
                                ' The Double result is stored in the text array as its string
                                ' form.
                                dt(jj, ii) = Eval(Equation).Real
                            ElseIf Strings.Left(tt, 1) = "=" Then
                                Eval("X=" & CellEval(tt, jj, ii, 0))
                                dt(jj, ii) = Eval(Equation).Real
                            End If
                        ElseIf b Then
                            de(jj, ii) = CellState.NORMAL
                            Eval("X=0")
                            dt(jj, ii) = Eval(Equation).Real
                        End If
                    ElseIf b Then
                        de(jj, ii) = CellState.NORMAL
                        Eval("X=0")
                        dt(jj, ii) = Eval(Equation).Real
                    End If
                Next jj
            Next ii
        Else
            For ii = j To jx
                r = ii
                For jj = i To ix
                    c = jj
                    If de(jj, ii) Then
                        de(jj, ii) = CellState.NORMAL
                        Eval("X=" & dv(jj, ii))
                        dv(jj, ii) = Eval(Equation).Real
                    ElseIf b Then
                        de(jj, ii) = CellState.NORMAL
                        Eval("X=0")
                        dv(jj, ii) = Eval(Equation).Real
                    End If
                Next jj
            Next ii
        End If

        ' Evaluator variables are cleared and the whole sheet is redrawn once, after all writes.
        Eval("clear")
        UpdateSheet()

    End Sub

    ''' <summary>
    ''' Returns 1 when at least one value was counted and 0 otherwise, including on an evaluation
    ''' error, where it exits early and leaves the Stat fields partly filled. With bSetRange the
    ''' given bounds are used (i is the column, j the row); otherwise the current selection is used.
    ''' </summary>
    Public Function CalcStat(Optional bSetRange As Boolean = False, Optional imin_in As Integer = 0, Optional jmin_in As Integer = 0, Optional imax_in As Integer = 0, Optional jmax_in As Integer = 0) As Integer
        Dim z As Double
        Dim imin As Integer, jmin As Integer, imax As Integer, jmax As Integer

        If bSetRange Then
            imin = imin_in
            imax = imax_in
            jmin = jmin_in
            jmax = jmax_in
        Else
            GetRange(imin, jmin, imax, jmax, False)
        End If

        ' All results are reset first, so a range with no values reports zeros.
        StatNum = 0
        StatSum = 0
        StatMean = 0
        StatMax = 0
        StatMin = 0
        StatStdP = 0
        StatStd = 0
        StatVarP = 0
        StatVar = 0


        ' The first pass counts values and accumulates the sum, minimum and maximum. The first
        ' counted value seeds both extremes, so data that is all negative or all positive is
        ' handled. In text mode only numeric text and formulas count; other text is skipped.
        If bTextMode Then
            For ii = jmin To jmax
                For i = imin To imax

                    If de(i, ii) Then
                        Dim tt As String = dt(i, ii)
                        If Len(tt) <> 0 Then
                            If IsNumeric(tt) Then
                                Z = Eval(tt).Real
                                If EvalError() Then
                                    Exit Function
                                End If
                                StatNum += 1
                                StatSum += Z
                                If StatNum = 1 Then
                                    StatMin = Z
                                    StatMax = Z
                                Else
                                    If Z < StatMin Then
                                        StatMin = Z
                                    End If
                                    If Z > StatMax Then
                                        StatMax = Z
                                    End If
                                End If
                            ElseIf Strings.Left(tt, 1) = "=" Then
                                ' Formula cells contribute their computed result.
                                Z = Eval(CellEval(tt, i, ii, 0)).Real
                                If EvalError() Then
                                    Exit Function
                                End If
                                StatNum += 1
                                StatSum += Z
                                If StatNum = 1 Then
                                    StatMin = Z
                                    StatMax = Z
                                Else
                                    If Z < StatMin Then
                                        StatMin = Z
                                    End If
                                    If Z > StatMax Then
                                        StatMax = Z
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Else
            For ii = jmin To jmax
                For i = imin To imax

                    ' In numeric mode every occupied cell counts, including one holding 0.
                    If de(i, ii) Then
                        StatNum += 1
                        StatSum += dv(i, ii)
                        If StatNum = 1 Then
                            StatMin = dv(i, ii)
                            StatMax = dv(i, ii)
                        Else
                            If dv(i, ii) < StatMin Then
                                StatMin = dv(i, ii)
                            End If
                            If dv(i, ii) > StatMax Then
                                StatMax = dv(i, ii)
                            End If
                        End If
                    End If
                Next
            Next
        End If

        ' Squared deviations need the mean, so the range is walked again and each value is
        ' evaluated a second time.
        If StatNum Then

            StatMean = StatSum / StatNum
            z = 0
            If bTextMode Then
                For ii = jmin To jmax
                    For i = imin To imax

                        If de(i, ii) Then
                            Dim tt As String = dt(i, ii)
                            If Len(tt) <> 0 Then
                                If IsNumeric(tt) Then
                                    z += ((Eval(tt).Real - StatMean)) ^ 2
                                    If EvalError() Then
                                        Exit Function
                                    End If
                                ElseIf Strings.Left(tt, 1) = "=" Then
                                    z += ((Eval(CellEval(tt, i, ii, 0)).Real - StatMean)) ^ 2
                                    If EvalError() Then
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            Else
                For ii = jmin To jmax
                    For i = imin To imax

                        If de(i, ii) Then
                            z += (dv(i, ii) - StatMean) ^ 2
                        End If
                    Next
                Next
            End If

            ' StatVar and StatStd divide by the count; StatVarP and StatStdP divide by the count
            ' minus one and stay 0 for a single value. Example: values 2 and 4 give mean 3,
            ' squared sum 2, StatVar 1, StatStd 1, StatVarP 2 and StatStdP about 1.414.
            StatVar = z / StatNum
            StatStd = Math.Sqrt(StatVar)
            If StatNum = 1 Then
                CalcStat = 1
            ElseIf StatNum > 1 Then
                StatVarP = z / (StatNum - 1)
                StatStdP = Math.Sqrt(StatVarP)
                CalcStat = 1
            End If
            Eval("clear")
        End If

    End Function

    ''' <summary>
    ''' Parses one reference of the form Rn or R[n] followed by Cn or C[n] into zero-based column c1
    ''' and row r1. Bracketed offsets are added to nIndexC or nIndexR; plain numbers are 1-based and
    ''' reduced by one. Returns True when the text does not match R*C*, and the default False on
    ''' success. Example: R[-1]C2 with nIndexR 5 gives r1 4 and c1 1.
    ''' </summary>
    Private Function GetRowColIndex(t As String, ByRef nIndexC As Integer, ByRef nIndexR As Integer, ByRef c1 As Integer, ByRef r1 As Integer) As Boolean

        Dim i As Integer

        Dim a As String

        If t Like "R*C*" = False Then
            GetRowColIndex = True
            Exit Function
        End If
        ' The first C separates the row part from the column part.
        i = InStr(t, "C")

        a = Strings.Left(t, i - 1)
        t = Mid$(t, i)

        If a Like "R[[]*" Then
            ' Val reads the leading number after R[ and stops at the closing bracket.
            r1 = Val(Mid$(a, 3)) + nIndexR
        Else
            r1 = CInt2(Mid$(a, 2)) - 1
        End If


        If t Like "C[[]*" Then
            c1 = Val(Mid$(t, 3)) + nIndexC
        Else
            c1 = CInt2(Mid$(t, 2)) - 1
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the sheet as numeric storage from the text cells. Each occupied, non-empty cell is
    ''' evaluated, so formulas keep only their current result. Results that start with * are
    ''' dropped, which leaves those cells unoccupied. Pressing Esc during the scan cancels and
    ''' leaves the text data intact.
    ''' </summary>
    Public Sub SetNumericMode()
        On Error Resume Next

        Dim i, j As Integer
        Dim t As String
        Dim b As Boolean

        Dim Cur As Cursor = Cursor
        Cursor = Cursors.WaitCursor
        ' New arrays are filled first and swapped in only after the whole scan, so a cancel needs
        ' no rollback.
        Dim dvt(nColCount - 1, nRowCount - 1) As Single
        Dim dvt_s(nColCount - 1, nRowCount - 1) As Short


        For j = 0 To nRowCount - 1
            Application.DoEvents()
            If EscKeyDown() Then
                b = True
                Exit For
            End If
            For i = 0 To nColCount - 1
                If de(i, j) Then
                    If Len(dt(i, j)) Then
                        t = CellEval(dt(i, j), i, j, 0)
                        If Strings.Left(t, 1) <> "*" Then
                            ' Val takes the leading number of the evaluated text.
                            dvt(i, j) = Val(t)
                            dvt_s(i, j) = 1
                        End If
                    End If
                End If
            Next
        Next

        If b Then
            Cursor = Cur
            GMsgBox("数値データ編集モードへの切り替えはキャンセルされました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        Else
            ' The text and all formatting arrays are released; only values and occupancy remain.
            dt = Nothing
            dAlign = Nothing
            dBold = Nothing
            dItalic = Nothing
            dColor = Nothing
            dFormat = Nothing
            dv = dvt
            de = dvt_s

            bTextMode = False : bTableMode = False
            UpdateSheet()
            Cursor = Cur

        End If
    End Sub

    ''' <summary>
    ''' Converts numeric storage into text storage by writing each occupied value as its string
    ''' form. The occupancy flags in de are kept as they are. The formatting arrays start at zero
    ''' alignment, not bold or italic, and no color or format string. Pressing Esc during the scan
    ''' cancels without changing anything.
    ''' </summary>
    Public Sub SetTableMode()
        On Error Resume Next

        Dim i, j As Integer
        Dim b As Boolean

        Dim Cur As Cursor = Cursor
        Cursor = Cursors.WaitCursor

        Dim dts(nColCount - 1, nRowCount - 1) As String

        For j = 0 To nRowCount - 1
            Application.DoEvents()
            If EscKeyDown() Then
                b = True
                Exit For
            End If

            For i = 0 To nColCount - 1
                If de(i, j) Then
                    dts(i, j) = CStr(dv(i, j))
                End If
            Next
        Next

        If b Then
            dts = Nothing
            Cursor = Cur
            GMsgBox("ワークシート編集モードへの切り替えはキャンセルされました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        Else
            ' Formatting arrays are allocated only once the scan has succeeded.
            Dim dal(nColCount - 1, nRowCount - 1) As Short
            Dim dbo(nColCount - 1, nRowCount - 1) As Boolean
            Dim dit(nColCount - 1, nRowCount - 1) As Boolean
            Dim dcol(nColCount - 1, nRowCount - 1) As String
            Dim dfor(nColCount - 1, nRowCount - 1) As String
            dt = dts : dAlign = dal : dBold = dbo : dItalic = dit
            dColor = dcol : dFormat = dfor

            bTextMode = True : bTableMode = True
            UpdateSheet()
            Cursor = Cur

        End If


    End Sub

    ''' <summary>
    ''' Draws the prebuilt sheet bitmap, outlines Shape1 when it is visible, and refreshes the
    ''' scroll bars on every paint.
    ''' </summary>
    Private Sub XSheet_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If bmpSheet IsNot Nothing Then
            e.Graphics.DrawImage(bmpSheet, 0, 0)
        End If
        If Shape1.Visible = True Then
            Using pen As New Pen(SystemColors.ControlDark, 2)
                e.Graphics.DrawRectangle(pen, Shape1.Left, Shape1.Top, Shape1.Width, Shape1.Height)
            End Using
        End If

        SetScrolls()
    End Sub

    ''' <summary>
    ''' Handles both scroll bars through the Win32 scroll info. Small steps move one row or column,
    ''' page steps move one less than a page so one line stays in view, and thumb drags jump to the
    ''' track position. Example: nPos 5 with nPage 10 and LargeIncrement gives 14.
    ''' </summary>
    Private Sub XSheet_Scroll(sender As Object, e As ScrollEventArgs) Handles Me.Scroll
        Dim t As SCROLLINFO
        Dim hWnd As Integer

        hWnd = Handle.ToInt32
        ' cbSize must hold the structure size for the Win32 calls to accept it, and fMask selects
        ' which fields they read and write.
        t.cbSize = Len(t)
        t.fMask = 30

        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            GetScrollInfo(hWnd, SB_HORZ, t)

            Select Case e.Type

                Case ScrollEventType.SmallDecrement
                    t.nPos -= 1
                Case ScrollEventType.SmallIncrement
                    t.nPos += 1
                Case ScrollEventType.LargeDecrement
                    If t.nPage > 1 Then
                        t.nPos -= t.nPage - 1
                    Else
                        t.nPos -= t.nPage
                    End If

                Case ScrollEventType.LargeIncrement
                    If t.nPage > 1 Then
                        t.nPos += t.nPage - 1
                    Else
                        t.nPos += t.nPage
                    End If
                Case ScrollEventType.ThumbTrack, ScrollEventType.ThumbPosition
                    t.nPos = t.nTrackPos
            End Select

            ' The position is read back after writing because Windows clamps it to the range; the
            ' clamped value becomes the first visible column.
            SetScrollInfo(hWnd, SB_HORZ, t, 1)
            GetScrollInfo(hWnd, SB_HORZ, t)

            nColLeft = t.nPos

        ElseIf e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
            GetScrollInfo(hWnd, SB_VERT, t)

            Select Case e.Type

                Case ScrollEventType.SmallDecrement
                    t.nPos -= 1
                Case ScrollEventType.SmallIncrement
                    t.nPos += 1
                Case ScrollEventType.LargeDecrement
                    If t.nPage > 1 Then
                        t.nPos -= t.nPage - 1
                    Else
                        t.nPos -= t.nPage
                    End If

                Case ScrollEventType.LargeIncrement
                    If t.nPage > 1 Then
                        t.nPos += t.nPage - 1
                    Else
                        t.nPos += t.nPage
                    End If
                Case ScrollEventType.ThumbTrack, ScrollEventType.ThumbPosition
                    t.nPos = t.nTrackPos
            End Select

            SetScrollInfo(hWnd, SB_VERT, t, 1)
            GetScrollInfo(hWnd, SB_VERT, t)

            nRowTop = t.nPos

        End If

        ' Redraws around the current selection for the new top-left cell.
        UpdateCell(nSelX, nSelY, False)

    End Sub

    Private Sub XSheet_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Dim hWnd As Integer
        Dim t As SCROLLINFO

        hWnd = Handle.ToInt32()

        ' Shift with the wheel scrolls columns, the plain wheel scrolls rows, and Ctrl with the
        ' wheel is ignored. Each notch moves one less than a page regardless of the size of Delta.
        ' The position is read back after it is set, since the bar keeps it within the range.
        If ShiftKeyDown() Then

            t.cbSize = Len(t)
            t.fMask = 7
            GetScrollInfo(hWnd, SB_HORZ, t)

            If e.Delta < 0 Then

                If t.nPage > 1 Then
                    t.nPos += t.nPage - 1
                Else
                    t.nPos += 1
                End If

                ' The value is limited to nMax before it is written.
                If t.nPos > t.nMax Then t.nPos = t.nMax

            Else

                If t.nPage > 1 Then
                    t.nPos -= t.nPage - 1
                Else
                    t.nPos -= 1
                End If

                If t.nPos < t.nMin Then t.nPos = t.nMin

            End If

            SetScrollInfo(hWnd, SB_HORZ, t, 1)
            GetScrollInfo(hWnd, SB_HORZ, t)
            ' The read-back position becomes the first visible column, and the view is redrawn.
            nColLeft = t.nPos
            UpdateCell(nSelX, nSelY, False)

        ElseIf CtrlKeyDown() = False Then

            t.cbSize = Len(t)
            t.fMask = 7
            GetScrollInfo(hWnd, SB_VERT, t)

            If e.Delta < 0 Then

                If t.nPage > 1 Then
                    t.nPos += t.nPage - 1
                Else
                    t.nPos += 1
                End If

                If t.nPos > t.nMax Then t.nPos = t.nMax

            Else

                If t.nPage > 1 Then
                    t.nPos -= t.nPage - 1
                Else
                    t.nPos -= 1
                End If

                If t.nPos < t.nMin Then t.nPos = t.nMin

            End If

            SetScrollInfo(hWnd, SB_VERT, t, 1)
            GetScrollInfo(hWnd, SB_VERT, t)
            nRowTop = t.nPos
            UpdateCell(nSelX, nSelY, False)

        End If

    End Sub

    ''' <summary>
    ''' Marking arrow keys as input keys makes the control receive them in KeyDown instead of
    ''' letting the form use them to move focus.
    ''' </summary>
    Private Sub XSheet_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown


        Select Case e.KeyCode


            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                e.IsInputKey = True

        End Select
    End Sub

    ''' <summary>
    ''' Adds the horizontal and vertical scroll bar bits to the window style and keeps every other
    ''' bit, giving the control the native bars that the scroll handlers drive.
    ''' </summary>
    Private Sub SetScrollBars()

        Dim hWnd As Integer, WS_HSCROLL As Integer
        Dim WS_VSCROLL As Integer, res As Integer
        Dim GWL_STYLE As Integer

        hWnd = Handle.ToInt32
        GWL_STYLE = (-16)

        WS_HSCROLL = &H100000
        WS_VSCROLL = &H200000

        res = GetWindowLongA(hWnd, GWL_STYLE)
        res = res Or WS_HSCROLL Or WS_VSCROLL

        res = SetWindowLongA(hWnd, GWL_STYLE, res)

    End Sub

    ''' <summary>
    ''' Sets up the scroll bars and a client-size backing bitmap, derives cell metrics from the
    ''' font, and creates a sheet of 20 rows by 10 columns. Cell height is the height of one digit
    ''' plus 4. Column width fits 13 digits and the index column 5 digits, each plus 3.
    ''' </summary>
    Private Sub XSheet_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim i, j As Integer

        SetScrollBars()

        ' The bitmap is sized to the client area at load time, and Paint draws it at the origin.
        bmpSheet = New Bitmap(ClientSize.Width, ClientSize.Height)


        graSheet = Graphics.FromImage(bmpSheet)

        With graSheet

            nCellHeight = .MeasureString("1", Font).Height + 4
            nCellWidth = .MeasureString(StrDup(13, "2"), Font).Width + 3
            nIndexWidth = .MeasureString(StrDup(5, "2"), Font).Width + 3

        End With

        BackColor = Color.White
        nRowCount = 20
        nColCount = 10
        ReDim dv(nColCount - 1, nRowCount - 1)
        ReDim de(nColCount - 1, nRowCount - 1)

        ' The first three columns (first array index) are marked occupied. In numeric mode they
        ' also get random values between -1 and 1 with a random sign.
        For j = 0 To 2
            For i = 0 To nRowCount - 1
                If bTextMode = 0 Then
                    dv(j, i) = Rnd * Sgn(Rnd - 0.5)
                End If
                de(j, i) = CellState.NORMAL
            Next
        Next


    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the ')' that closes a group. It scans from the 1-based
    ''' istart, counts nested pairs in j, and returns 0 when none is found. Passing the position
    ''' just after an opening parenthesis yields its match. Example: in (a(b)c) from 2, the inner
    ''' pair raises j to 1 and back to 0, and the result is 7.
    ''' </summary>
    Private Function FindClosePar(istart As Integer, ByRef tt As String) As Integer
        Dim i, j As Integer
        Dim c As Char

        For i = istart To tt.Length
            c = tt(i - 1)
            If c = ")"c Then
                If j = 0 Then
                    FindClosePar = i
                    Exit For
                Else
                    j -= 1
                End If
            ElseIf c = "("c Then
                j += 1
            End If
        Next

    End Function


    ''' <summary>
    ''' Counts the comma-separated arguments that give a non-empty value and returns the count as
    ''' text. A range argument counts each cell in it whose text and evaluated value are both
    ''' non-empty; any other argument is evaluated once. An evaluation result starting with * is
    ''' returned at once as the error.
    ''' </summary>
    Private Function equCount(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String

        Dim ii As Integer, jj As Integer
        Dim X0 As Integer, X1 As Integer, Y0 As Integer, y1 As Integer
        Dim comma As Integer, t As String, yy As Integer

        Do
            comma = FindComma(tt)

            ' FindComma gives a 1-based position, with 0 meaning no further comma. The text before
            ' it is the current argument, and the rest is kept for the next loop.
            If comma Then
                t = tt.Substring(0, comma - 1).Trim()
                tt = tt.Substring(comma).Trim()
            Else
                t = tt
            End If

            If t Like "R*C*:R*C*" Then
                Dim colon = t.IndexOf(":", StringComparison.Ordinal) + 1
                ' Or evaluates both sides, so both ends are parsed before the result is checked; a
                ' failure on either end gives PARAM_INVALID.
                If GetRowColIndex(t.Substring(0, colon - 1).Trim(), nIndexC, nIndexR, X0, Y0) Or GetRowColIndex(t.Substring(colon).Trim(), nIndexC, nIndexR, X1, y1) Then
                    Return PARAM_INVALID
                End If

                ' A product of zero or less in both directions means the formula's own cell lies
                ' inside the range. Example: columns 2 to 5 with the cell at column 3 give -1
                ' times 2.
                If (X0 - nIndexC) * (X1 - nIndexC) <= 0 AndAlso (Y0 - nIndexR) * (y1 - nIndexR) <= 0 Then
                    Return PARAM_SELFREF
                End If

                ' The ends are ordered so the loops run upward for ranges written in either
                ' direction.
                If y1 < Y0 Then lswap(Y0, y1)
                If X1 < X0 Then lswap(X0, X1)

                For ii = X0 To X1
                    For jj = Y0 To y1
                        If Not String.IsNullOrEmpty(dt(ii, jj)) Then

                            ' Each cell is evaluated through an absolute 1-based reference, with
                            ' no current cell and the same depth.
                            Dim val = CellEval("=R" & jj + 1 & "C" & ii + 1, -1, -1, nDepth)

                            If IsStartWithAsterisk(val) Then
                                Return val
                            End If

                            If Not String.IsNullOrEmpty(val) Then
                                yy += 1
                            End If
                        End If
                    Next
                Next

            Else

                Dim val = CellEval("=" & t, nIndexC, nIndexR, nDepth)

                If IsStartWithAsterisk(val) Then
                    Return val
                End If

                If Not String.IsNullOrEmpty(val) Then
                    yy += 1
                End If

            End If
        Loop While comma

        Return yy
    End Function

    ''' <summary>
    ''' Evaluates the condition, then only the chosen branch: a nonzero condition selects the second
    ''' argument and zero selects the third. A missing comma after the condition, or an empty
    ''' condition, gives PARAM_LACK. A range in either position gives PARAM_INVALID, and an error
    ''' value from the condition is returned unchanged. A zero condition with no third argument
    ''' gives empty text. Example: for 1, 5, 7 the result is the evaluation of 5.
    ''' </summary>
    Private Function equIf(ByVal tt As String, ByVal nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim comma As Integer, t As String, v As String

        comma = FindComma(tt)

        If comma = 0 Then
            Return PARAM_LACK
        End If

        t = tt.Substring(0, comma - 1).Trim()
        tt = tt.Substring(comma).Trim()

        If t Like "R*C*:R*C*" Then
            Return PARAM_INVALID
        End If

        v = CellEval("=" & t, nIndexC, nIndexR, nDepth)

        If String.IsNullOrEmpty(v) Then
            Return PARAM_LACK
        End If

        If v(0) = "*"c Then
            Return v
        End If

        If CDbl(v) = 0 Then
            comma = FindComma(tt)

            If comma = 0 Then
                Return ""
            End If

            tt = tt.Substring(comma).Trim()
        Else
            ' For the nonzero branch, everything from the next comma on is dropped; with no comma,
            ' the rest of the text is the branch.
            comma = FindComma(tt)

            If comma Then
                tt = tt.Substring(0, comma - 1).Trim()
            End If
        End If

        If tt Like "R*C*:R*C*" Then
            Return PARAM_INVALID
        End If

        Return CellEval("=" & tt, nIndexC, nIndexR, nDepth)
    End Function

End Class
