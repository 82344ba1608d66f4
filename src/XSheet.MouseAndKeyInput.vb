' Turns keyboard and mouse input on the sheet control into cell selection, in-place editing,
' fill-handle copying, selection dragging and the context menu. MouseDown decides whether a left
' press starts a fill copy (bCopyingCell), a move drag (bDragging) or a plain selection
' (bMouseDown). MouseMove extends the selection or moves Shape1, scrolling the view when the
' pointer leaves the grid. MouseUp finishes the action that MouseDown chose: DragCopy, DragEnd, or
' BeginEdit when the already-selected cell is clicked again. All handlers share the selection
' fields (nSelStartX/Y, nSelEndX/Y, nSelX/Y), the scroll origin (nColLeft, nRowTop) and the cell
' geometry (nIndexWidth, nCellWidth, nCellHeight).
Imports VB = Microsoft.VisualBasic
Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl
	
    
    ''' <summary>
    ''' Returns the row index one below nIndex, clamped to the last row. When bPreventMove is set,
    ''' nIndex comes back unchanged. With nRowCount of 0 the clamp gives -1.
    ''' </summary>
    Private Function KeyIncRow(ByVal nIndex As Integer) As Integer
        If bPreventMove Then
            KeyIncRow = nIndex
        ElseIf nIndex < nRowCount - 1 Then 
            KeyIncRow = nIndex + 1
        Else
            KeyIncRow = nRowCount - 1
        End If
    End Function
	
	
	
    ''' <summary>
    ''' Returns the row index one above nIndex, clamped at 0. Unlike KeyIncRow, it ignores
    ''' bPreventMove.
    ''' </summary>
    Private Function KeyDecRow(ByVal nIndex As Integer) As Integer
        If nIndex > 0 Then
            KeyDecRow = nIndex - 1
        Else
            KeyDecRow = 0
        End If
    End Function
	
	
	
    ''' <summary>
    ''' Returns the next column index, clamped to nColCount - 1. There is no bPreventMove check
    ''' here.
    ''' </summary>
    Private Function KeyIncCol(ByVal nIndex As Integer) As Integer
        If nIndex < nColCount - 1 Then
            KeyIncCol = nIndex + 1
        Else
            KeyIncCol = nColCount - 1
        End If
    End Function
	
	
	
    ''' <summary>
    ''' Returns the previous column index, clamped at 0.
    ''' </summary>
    Private Function KeyDecCol(ByVal nIndex As Integer) As Integer
        If nIndex > 0 Then
            KeyDecCol = nIndex - 1
        Else
            KeyDecCol = 0
        End If
    End Function
	
    
    ''' <summary>
    ''' Characters typed on the control itself, not in Text1, start an edit. Backspace opens an
    ''' empty editor, and other characters coded above DT_SINGLELINE open the editor seeded with
    ''' that character.
    ''' </summary>
    Private Sub XSheet_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
 
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Back
                BeginEdit("")
                Return
            ' Escape only has an effect while the editor is showing. It throws away the typed
            ' text, clears the formula-entry flag and gives focus back to the sheet. When the
            ' editor is hidden, the key falls out of the Select and nothing happens.
            Case System.Windows.Forms.Keys.Escape
                If Text1.Visible Then
                    bEnterEqu = False
                    Text1.Text = ""
                    Text1.Hide()
                    Me.Focus()
                    Return
                End If
            Case Is > DT_SINGLELINE
                BeginEdit(CStr(eventArgs.KeyChar))
        End Select
 
    End Sub
	
    
    ''' <summary>
    ''' Places the Text1 editor over the selected cell and shows it with s as its starting text.
    ''' Callers pass "" for an empty edit, a typed character, or the cell's current content (from
    ''' MouseUp).
    ''' </summary>
    Private Sub BeginEdit(ByVal s As String)
        Dim rec(3) As Integer
        Dim f As System.Drawing.FontStyle
 
        ' A negative HasData result, or a cell scrolled off above or to the left of the view,
        ' means no editor is opened.
        If HasData(nSelX, nSelY) < 0 Then Exit Sub
 
        If nSelX < nColLeft Then Exit Sub
        If nSelY < nRowTop Then Exit Sub
 
        ' Records which cell is being edited, so the edit stays tied to this cell even if the
        ' selection later changes.
        nEnterX = nSelX
        nEnterY = nSelY
        ' Screen position comes from the visible offset of the cell. The +1 on the row skips the
        ' column-header strip. Example: nIndexWidth 40, nCellWidth 80, nCellHeight 20, nSelX 7,
        ' nColLeft 5, nSelY 3, nRowTop 0 give left 40+2*80 = 200 and top (3-0+1)*20 = 80.
        rec(0) = nIndexWidth + (nSelX - nColLeft) * nCellWidth
        rec(1) = (nSelY - nRowTop + 1) * nCellHeight
        rec(2) = rec(0) + 1000 + nCellWidth + 1
        rec(3) = rec(1) + nCellHeight + 1
        InflateRect(rec(0), -1, -1)
 
        Me.Cursor = System.Windows.Forms.Cursors.Default
 
        With Text1
            ' In table mode the editor copies the cell's colour, bold and italic flags. Both style
            ' bits are set first, and each one the cell does not use is then cleared with Xor.
            If bTableMode Then
                .ForeColor = System.Drawing.ColorTranslator.FromOle(ColorByName(dColor(nSelX, nSelY)))
                f = .Font.Style Or System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
                If dBold(nSelX, nSelY) = False Then f = f Xor System.Drawing.FontStyle.Bold
                If dItalic(nSelX, nSelY) = False Then f = f Xor System.Drawing.FontStyle.Italic
                .Font = New System.Drawing.Font(MyBase.Font, f)
            Else
                f = System.Drawing.FontStyle.Regular
                .Font = New System.Drawing.Font(MyBase.Font, f)
            End If
            .SetBounds(rec(0), rec(1), rec(2) - rec(0), rec(3) - rec(1))
            ' A non-empty ConvertFrom that exactly matches the seed text is swapped for ConvertTo
            ' before the editor shows it.
            If Len(ConvertFrom) > 0 AndAlso s = ConvertFrom Then
                s = ConvertTo
            End If
            .Text = s
            ' The caret goes to the end, so a seeded typed character is followed by the next
            ' keystroke rather than replaced.
            .SelectionStart = Len(s)
            sEnterEqu = ""
            .Visible = True
            .Focus()
        End With
        bBeginEdit = True
    End Sub
	
    
    ''' <summary>
    ''' Positions and shows the editor over the selected cell like BeginEdit does, but works on the
    ''' text already in Text1. It selects all of that text and deletes it unless bNoDelete is True.
    ''' It also draws a black frame around the cell on graSheet. It leaves the editor's font and
    ''' colour as they are and does not set bBeginEdit.
    ''' </summary>
    Private Sub BeginEditDelete(Optional ByVal bNoDelete As Boolean = False)
        Dim rec(3) As Integer
 
        If HasData(nSelX, nSelY) < 0 Then Exit Sub
 
        If nSelX < nColLeft Then Exit Sub
        If nSelY < nRowTop Then Exit Sub
 
        nEnterX = nSelX
        nEnterY = nSelY
        rec(0) = nIndexWidth + (nSelX - nColLeft) * nCellWidth
        rec(1) = (nSelY - nRowTop + 1) * nCellHeight
        rec(2) = rec(0) + 1000 + nCellWidth + 1
        rec(3) = rec(1) + nCellHeight + 1
 
        graSheet.DrawRectangle(System.Drawing.Pens.Black, System.Drawing.Rectangle.FromLTRB(rec(0), rec(1), rec(2), rec(3)))

        InflateRect(rec(0), -1, -1)
        With Text1
            .SetBounds(rec(0), rec(1), rec(2) - rec(0), rec(3) - rec(1))
            ApiTextSelectAll(.Handle.ToInt32)
            If bNoDelete = False Then
                ApiTextDelete(.Handle.ToInt32)
            End If
            .Visible = True
            .Focus()
        End With
 
    End Sub
	
    
    ''' <summary>
    ''' Left-button press. Integer-dividing the MouseButtons value by &amp;H100000 maps Left to 1
    ''' and Right to 2. Dividing ModifierKeys by &amp;H10000 gives 0 with no modifier, and bit 1
    ''' means Shift.
    ''' </summary>
    Private Sub XSheet_MouseDown(ByVal eventSender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim mbMouseButton As Short = e.Button \ &H100000
        Dim mbShiftCtrl As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x_Renamed As Single = e.X
        Dim y_Renamed As Single = e.Y
        Dim selLeft As Integer
        Dim selTop As Integer
        Dim selRight As Integer
        Dim selBottom As Integer
        Dim newRowTop As Integer
        Dim newColLeft As Integer
        Dim rec1 As Integer
        Dim reg2 As Integer
        Dim reg3 As Integer
        Dim reg4 As Integer
 
        ' Remembers that focus came from the mouse.
        bFocusByMouse = True
 
        If mbMouseButton = 1 Then
            ' Despite their names, newRowTop holds the visible column offset and newColLeft the
            ' visible row offset here, without scroll. reg2/reg3 are the left/top edges and
            ' rec1/reg4 the right/bottom edges of the cell under the pointer.
            newRowTop = (x_Renamed - nIndexWidth) \ nCellWidth
            newColLeft = (y_Renamed - nCellHeight) \ nCellHeight
            reg2 = nIndexWidth + nCellWidth * newRowTop
            reg3 = nCellHeight + nCellHeight * newColLeft
            rec1 = nIndexWidth + nCellWidth * (newRowTop + 1)
            reg4 = nCellHeight + nCellHeight * (newColLeft + 1)
            ' Pressing within 6 pixels of a cell's bottom-right corner starts a fill copy from the
            ' current selection end. Example: nIndexWidth 40, nCellWidth 80, x 117 gives offset 0
            ' and right edge 120, so 3 < 6. bMouseDown is set so that MouseUp calls DragCopy.
            If rec1 - x_Renamed < 6 AndAlso reg4 - y_Renamed < 6 Then
                Me.Cursor = System.Windows.Forms.Cursors.Cross
                bCopyingCell = True
                nSelCopyX = nSelEndX
                nSelCopyY = nSelEndY
                bMouseDown = True
                Exit Sub
            End If
 
            ' The same variables are now reused as absolute column and row, including scroll. -1
            ' marks the row-index column or the header row.
            If x_Renamed < nIndexWidth Then newRowTop = -1 Else newRowTop = nColLeft + (x_Renamed - nIndexWidth) \ nCellWidth
            If y_Renamed < nCellHeight Then newColLeft = -1 Else newColLeft = nRowTop + (y_Renamed - nCellHeight) \ nCellHeight
            GetRange(selLeft, selTop, selRight, selBottom, False)
            bSingleCell = selLeft = selRight AndAlso selTop = selBottom
            ' Pressing inside the current selection within 3 pixels of the pointer cell's border
            ' starts a move drag. Shape1 is sized to the visible selection rectangle. MouseDragX/Y
            ' keep the grab offset so that MouseMove moves the frame without jumping.
            If selLeft <= newRowTop AndAlso newRowTop <= selRight Then
                If selTop <= newColLeft AndAlso newColLeft <= selBottom Then
                    If rec1 - x_Renamed < 3 OrElse x_Renamed - reg2 < 3 OrElse reg4 - y_Renamed < 3 OrElse y_Renamed - reg3 < 3 Then
                        Shape1.SetBounds(nIndexWidth + (selLeft - nColLeft) * nCellWidth, nCellHeight + (selTop - nRowTop) * nCellHeight, nCellWidth * (selRight - selLeft + 1), nCellHeight * (selBottom - selTop + 1))
                        Shape1.Visible = True
                        MouseDragX = x_Renamed - Shape1.Left
                        MouseDragY = y_Renamed - Shape1.Top
                        bDragging = True
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If
                End If
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            bCopyingCell = False

            ' Recomputed the same way as above before the selection logic.
            If x_Renamed < nIndexWidth Then newRowTop = -1 Else newRowTop = nColLeft + (x_Renamed - nIndexWidth) \ nCellWidth
            If y_Renamed < nCellHeight Then newColLeft = -1 Else newColLeft = nRowTop + (y_Renamed - nCellHeight) \ nCellHeight

            ' A press with no modifier starts a new selection anchor. If a formula ("=" prefix) is
            ' being typed, its text and caret position are saved into sEnterEqu/iEnterEqu first.
            If mbShiftCtrl = 0 Then
                If Text1.Visible Then
                    If VB.Left(Text1.Text, 1) = "=" Then
                        sEnterEqu = Text1.Text
                        iEnterEqu = Text1.SelectionStart
                    End If
                    nAbsoluteRef = 0
                End If
                ' Header clicks (-1) pass this test as well. Only positions past the last row or
                ' column fall through, and those just redraw the current end cell.
                If newRowTop < nColCount AndAlso newColLeft < nRowCount Then
                    nSelStartX = newRowTop
                    nSelStartY = newColLeft
                    bMouseDown = True
                Else
                    UpdateCell(nSelEndX, nSelEndY, False)
                End If
            End If

            ' Shift-press moves only the selection end and keeps the existing anchor, then redraws
            ' the whole sheet.
            If (mbShiftCtrl And 1) <> 0 Then
                If newRowTop < nColCount AndAlso newColLeft < nRowCount Then
                    nSelEndX = newRowTop
                    nSelEndY = newColLeft
                    UpdateSheet()
                End If
            End If
        End If
    End Sub
	
	
	
    ''' <summary>
    ''' Tracks the pointer. With no button held it switches to the cross cursor near a cell's
    ''' bottom-right corner. With the left button held during a selection or move drag, it updates
    ''' the selection end or the drag frame and auto-scrolls when the pointer leaves the grid.
    ''' </summary>
    Private Sub XSheet_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim mbMouseButton As Short = eventArgs.Button \ &H100000
        Dim mbShiftCtrl As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x_Renamed As Single = eventArgs.X
        Dim y_Renamed As Single = eventArgs.Y
        Dim Si As SCROLLINFO
        Dim newleft As Integer
        Dim newtop As Integer
        Dim hwnd As Integer
 
        hwnd = Me.Handle.ToInt32
 
        If mbMouseButton = 0 Then
            newleft = (x_Renamed - nIndexWidth) \ nCellWidth
            newtop = (y_Renamed - nCellHeight) \ nCellHeight
            Dim rec1 As Integer
            rec1 = nIndexWidth + nCellWidth * (newleft + 1)
            Dim rec2 As Integer
            rec2 = nCellHeight + nCellHeight * (newtop + 1)
            ' Uses a 5-pixel hover zone, which is narrower than the 6 pixels MouseDown accepts, so
            ' a press on the cross cursor always starts a fill copy. Elsewhere the cursor goes
            ' back to vbCustom.
            If rec1 - x_Renamed < 5 AndAlso rec2 - y_Renamed < 5 Then
                Me.Cursor = System.Windows.Forms.Cursors.Cross
            Else
                Me.Cursor = vbCustom
            End If
        End If

        If mbMouseButton = 1 Then
            If bMouseDown OrElse bDragging Then

                ' Pointer left of the control while columns are scrolled off: the horizontal
                ' scroll position moves back one column per move event. The position is read back
                ' after SetScrollInfo because the scroll bar clamps it to its range, and nColLeft
                ' must match what the bar shows.
                If x_Renamed < 0 AndAlso nColLeft > 0 Then
                    Si.cbSize = Len(Si)
                    Si.fMask = &H1E
                    GetScrollInfo(hwnd, 0, Si)
                    Si.nPos = Si.nPos - 1
                    SetScrollInfo(hwnd, 0, Si, 1)

                    Call GetScrollInfo(hwnd, 0, Si)
                    nColLeft = Si.nPos
                    Call UpdateSheet()

                    If nColLeft < 0 Then nColLeft = 0
                    If bDragging = False Then
                        ' The selection end is taken from how far past the left edge the pointer
                        ' is. Example: x -100, nCellWidth 80, nColLeft 5 give 5 - 1 = 4.
                        newleft = nColLeft - (-x_Renamed) \ nCellWidth
                        If newleft < 0 Then nSelEndX = -1 Else nSelEndX = newleft
                    End If
                ElseIf x_Renamed < nIndexWidth Then
                    ' Over the row-index column the selection end becomes -1.
                    If bDragging = False Then nSelEndX = -1
                Else
                    If bDragging = False Then
                        newleft = nColLeft + (x_Renamed - nIndexWidth) \ nCellWidth
                        ' Clamped so that dragging past the last column cannot select a column
                        ' that does not exist.
                        If newleft >= nColCount Then newleft = nColCount - 1
                        nSelEndX = newleft
                    End If

                    ' Past UserWidth the view scrolls right one column per move event. The
                    ' selection end was already set from the position before the scroll.
                    If x_Renamed > UserWidth Then
                        Si.cbSize = Len(Si)
                        Si.fMask = &H1E
                        GetScrollInfo(hwnd, 0, Si)
                        Si.nPos = Si.nPos + 1
                        SetScrollInfo(hwnd, 0, Si, 1)

                        GetScrollInfo(hwnd, 0, Si)
                        nColLeft = Si.nPos
                        UpdateSheet()
                    End If
                End If

                ' The vertical handling mirrors the horizontal one, using the row scroll bar,
                ' nRowTop, nCellHeight and UserHeight.
                If y_Renamed < 0 AndAlso nRowTop > 0 Then
                    Si.cbSize = Len(Si)
                    Si.fMask = &H1E
                    GetScrollInfo(hwnd, 1, Si)
                    Si.nPos = Si.nPos - 1
                    SetScrollInfo(hwnd, 1, Si, 1)

                    Call GetScrollInfo(hwnd, 1, Si)
                    nRowTop = Si.nPos
                    Call UpdateSheet()

                    If nRowTop < 0 Then nRowTop = 0
                    If bDragging = False Then
                        newtop = nRowTop - (-y_Renamed) \ nCellHeight
                        If newtop < 0 Then nSelEndY = -1 Else nSelEndY = newtop
                    End If
                ElseIf y_Renamed < nCellHeight Then
                    If bDragging = False Then nSelEndY = -1
                Else
                    If bDragging = False Then
                        newtop = nRowTop + (y_Renamed - nCellHeight) \ nCellHeight
                        If newtop >= nRowCount Then newtop = nRowCount - 1
                        nSelEndY = newtop
                    End If

                    If y_Renamed > UserHeight Then
                        Si.cbSize = Len(Si)
                        Si.fMask = &H1E
                        GetScrollInfo(hwnd, 1, Si)
                        Si.nPos = Si.nPos + 1
                        SetScrollInfo(hwnd, 1, Si, 1)

                        GetScrollInfo(hwnd, 1, Si)
                        nRowTop = Si.nPos
                        UpdateSheet()
                    End If
                End If

                ' In a move drag only the frame follows the pointer, keeping the grab offset, and
                ' the handler returns before MouseClient is raised. In a selection the new end
                ' cell is redrawn.
                If bDragging Then
                    Shape1.SetBounds(CInt(x_Renamed - MouseDragX), CInt(y_Renamed - MouseDragY), Shape1.Width, Shape1.Height)
                    Me.Refresh()
                    Exit Sub
                Else
                    UpdateCell(nSelEndX, nSelEndY, False)
                End If

            End If
        End If

        ' Reached for every move except a move drag, including moves with no button held.
        RaiseEvent MouseClient(Me, New MouseClientEventArgs(1))
    End Sub
	
    
    ''' <summary>
    ''' Completes a fill-handle drag. nSelStartX/Y to nSelCopyX/Y is the source block and nSelEndX/Y
    ''' the release cell. A single source cell dragged diagonally fills the whole rectangle with its
    ''' value. A vertical or horizontal drag copies the source, or extends a numeric series when the
    ''' source holds one. Values live in dt (text mode) or dv, and cell states live in de.
    ''' </summary>
    Private Sub DragCopy()
        Dim yy, xx As Integer
        Dim dy, dx As Integer
        Dim delta As Double
 
        ' A release over a header (-1) is pulled back to the first row or column.
        If nSelEndX < 0 Then nSelEndX = 0
        If nSelEndY < 0 Then nSelEndY = 0
 
        If nSelCopyX = nSelStartX And nSelCopyY = nSelStartY Then
 
            dx = System.Math.Sign(nSelEndX - nSelStartX)
            dy = System.Math.Sign(nSelEndY - nSelStartY)
            ' Only a truly diagonal drag is handled here. With a zero sign a Step 0 loop would not
            ' advance, so a straight drag falls through to the branches below.
            If dx <> 0 And dy <> 0 Then
                For xx = nSelStartX To nSelEndX Step dx
                    For yy = nSelStartY To nSelEndY Step dy
                        If bTextMode Then
                            dt(xx, yy) = dt(nSelStartX, nSelStartY)
                        Else
                            dv(xx, yy) = dv(nSelStartX, nSelStartY)
                        End If
                    Next
                Next
                Call UpdateSheet()
                Exit Sub
            End If
        End If
 
        ' Release in the source's column: the source is extended vertically.
        If nSelEndX = nSelCopyX Then
            If nSelEndY <> nSelCopyY Then
                Dim bContinue As Boolean
                bContinue = False
 
                ' A multi-row source whose rows are all identical to its first row, in every
                ' selected column, is reduced to that single row. bContinue records that at least
                ' one row differs.
                If nSelCopyY <> nSelStartY Then
                    dx = System.Math.Sign(nSelEndX - nSelStartX)
                    ' Step 0 would never finish the loop, so a selection one column wide steps by
                    ' 1.
                    If dx = 0 Then dx = 1
                    dy = System.Math.Sign(nSelCopyY - nSelStartY)
                    For xx = nSelStartX To nSelEndX Step dx
                        For yy = nSelStartY To nSelCopyY Step dy
                            If bTextMode Then
                                If dt(xx, nSelStartY) <> dt(xx, yy) Then
                                    bContinue = True
                                    Exit For
                                End If
                            Else
                                If dv(xx, nSelStartY) <> dv(xx, yy) Then
                                    bContinue = True
                                    Exit For
                                End If
                            End If
                        Next
                        If bContinue Then Exit For
                    Next
                    If bContinue = False Then
                        nSelCopyY = nSelStartY
                    End If
                End If
 
                dx = System.Math.Sign(nSelEndX - nSelStartX)
                dy = System.Math.Sign(nSelEndY - nSelCopyY)
                If dx = 0 Then dx = 1 'nSelStartY <> nSelCopyY)で始点が終点と同じの時のため
 
                ' A single source row is copied into every row out to the release row, together
                ' with its cell state.
                If nSelCopyY = nSelStartY Then
                    For xx = nSelStartX To nSelEndX Step dx
                        For yy = nSelCopyY + dy To nSelEndY Step dy
                            If bTextMode Then
                                dt(xx, yy) = dt(xx, nSelCopyY)
                            Else
                                dv(xx, yy) = dv(xx, nSelCopyY)
                            End If
                            de(xx, yy) = de(xx, nSelCopyY)
                        Next
                    Next
                    Call UpdateSheet()
                    Exit Sub
                End If
 
                ' Series fill only happens when the drag goes the same way the source runs; a drag
                ' back over the source changes nothing. Evaluation errors are kept silent during
                ' the fill and checked afterwards.
                If dy = System.Math.Sign(nSelCopyY - nSelStartY) Then
                    Call SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
 
                    For xx = nSelStartX To nSelEndX Step dx
                        If bTextMode Then
                            ' Tries an arithmetic series first. The step comes from the first two
                            ' source rows and must match every pair of consecutive source rows.
                            ' Example: 1, 3, 5 gives 2, and the fill writes 7, 9, ….
                            delta = Eval(dt(xx, nSelStartY + dy)).Real - Eval(dt(xx, nSelStartY)).Real
                        Else
                            delta = dv(xx, nSelStartY + dy) - dv(xx, nSelStartY)
                        End If
 
                        If delta <> 0 Then
                            For yy = nSelStartY To nSelCopyY - dy Step dy
                                If bTextMode Then
                                    If Eval(dt(xx, yy + dy)).Real - Eval(dt(xx, yy)).Real <> delta Then
                                        delta = 0
                                        Exit For
                                    End If
                                Else
                                    If dv(xx, yy + dy) - dv(xx, yy) <> delta Then
                                        delta = 0
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
 
                        If delta <> 0 Then
 
                            ' Each new cell is built from the cell just before it, so the step
                            ' keeps going past the source block. In text mode the evaluated number
                            ' is stored back into dt.
                            For yy = nSelCopyY + dy To nSelEndY Step dy
                                If bTextMode Then
                                    dt(xx, yy) = Eval(dt(xx, yy - dy)).Real + delta
                                Else
                                    dv(xx, yy) = dv(xx, yy - dy) + delta
                                End If
                                de(xx, yy) = CellState.NORMAL
                            Next
                        Else
                            ' Otherwise it tries a geometric ratio. Example: 2, 4, 8 fails the
                            ' difference test (2 ≠ 4), gives ratio 2, and fills 16, 32. A constant
                            ' column such as 5, 5 has difference 0 and ratio 1, so it is filled
                            ' with 5. A first value of 0 leaves the ratio at 0, and that column is
                            ' not filled.
                            If bTextMode Then
                                If Eval(dt(xx, nSelStartY)).Real <> 0 Then
                                    delta = Eval(dt(xx, nSelStartY + dy)).Real / Eval(dt(xx, nSelStartY)).Real
                                End If
                            Else
                                If dv(xx, nSelStartY) <> 0 Then
                                    delta = dv(xx, nSelStartY + dy) / dv(xx, nSelStartY)
                                End If
                            End If
                            If delta <> 0 Then
                                For yy = nSelStartY To nSelCopyY - dy Step dy
                                    If bTextMode Then
                                        If Eval(dt(xx, yy)).Real = 0 Then
                                            delta = 0
                                            Exit For
                                        ElseIf Eval(dt(xx, yy + dy)).Real / Eval(dt(xx, yy)).Real <> delta Then
                                            delta = 0
                                            Exit For
                                        End If
                                    Else
                                        If dv(xx, yy) = 0 Then
                                            dy = 0
                                            Exit For
                                        ElseIf dv(xx, yy + dy) / dv(xx, yy) <> delta Then
                                            delta = 0
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If delta <> 0 Then
 
                                For yy = nSelCopyY + dy To nSelEndY Step dy
                                    If bTextMode Then
                                        dt(xx, yy) = (Eval(dt(xx, yy - dy)).Real * delta)
                                    Else
                                        dv(xx, yy) = dv(xx, yy - dy) * delta
                                    End If
                                    de(xx, yy) = CellState.NORMAL
                                Next
                            End If
                        End If
 
                    Next
 
                    ' The exclamation message is shown only when an evaluation error occurred and
                    ' the source rows were not all identical. Error display is then switched back
                    ' on and the sheet repainted.
                    If EvalError() Then
                        If bContinue Then
                            GMsgBox("選択元の行の内容が異なっているのでコピーできませんでした。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                        End If
                    End If
                    Call SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Call UpdateSheet()
                End If
            End If
        ElseIf nSelEndY = nSelCopyY Then
            If nSelEndX <> nSelCopyX Then
                Dim bContinue As Boolean
                bContinue = False
 
                ' A multi-column source whose columns all equal its first column, in every
                ' selected row, is reduced to that single column.
                If nSelCopyX <> nSelStartX Then
                    dy = System.Math.Sign(nSelEndY - nSelStartY)
                    ' Guards against a Step 0 loop when the selection is one row high.
                    If dy = 0 Then dy = 1
                    dx = System.Math.Sign(nSelCopyX - nSelStartX)
                    For yy = nSelStartY To nSelEndY Step dy
                        For xx = nSelStartX To nSelCopyX Step dx
                            If bTextMode Then
                                If dt(nSelStartX, yy) <> dt(xx, yy) Then
                                    bContinue = True
                                    Exit For
                                End If
                            Else
                                If dv(nSelStartX, yy) <> dv(xx, yy) Then
                                    bContinue = True
                                    Exit For
                                End If
                            End If
                        Next
                        If bContinue Then Exit For
                    Next
                    If bContinue = False Then
                        nSelCopyX = nSelStartX
                    End If
                End If
 
                dy = System.Math.Sign(nSelEndY - nSelStartY)
                dx = System.Math.Sign(nSelEndX - nSelCopyX)
                If dy = 0 Then dy = 1 'nSelStartX <> nSelCopyX)で始点が終点と同じの時のため
 
                ' A single source column is copied, with cell state, into each column out to the
                ' release column.
                If nSelCopyX = nSelStartX Then
                    For yy = nSelStartY To nSelEndY Step dy
                        For xx = nSelCopyX + dx To nSelEndX Step dx
                            If bTextMode Then
                                dt(xx, yy) = dt(nSelCopyX, yy)
                            Else
                                dv(xx, yy) = dv(nSelCopyX, yy)
                            End If
                            de(xx, yy) = de(nSelCopyX, yy)
                        Next
                    Next
                    Call UpdateSheet()
                    Exit Sub
                End If
 
                ' Horizontal series fill, applied only when the drag continues in the source's
                ' direction.
                If dx = System.Math.Sign(nSelCopyX - nSelStartX) Then
                    Call SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
 
                    For yy = nSelStartY To nSelEndY Step dy
                        If bTextMode Then
                            ' Arithmetic step from the first two source columns, checked against
                            ' every consecutive pair before use.
                            delta = Eval(dt(nSelStartX + dx, yy)).Real - Eval(dt(nSelStartX, yy)).Real
                        Else
                            delta = dv(nSelStartX + dx, yy) - dv(nSelStartX, yy)
                        End If
 
                        If delta <> 0 Then
                            For xx = nSelStartX To nSelCopyX - dx Step dx
                                If bTextMode Then
                                    If Eval(dt(xx + dx, yy)).Real - Eval(dt(xx, yy)).Real <> delta Then
                                        delta = 0
                                        Exit For
                                    End If
                                Else
                                    If dv(xx + dx, yy) - dv(xx, yy) <> delta Then
                                        delta = 0
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
 
                        If delta <> 0 Then
 
                            For xx = nSelCopyX + dx To nSelEndX Step dx
                                If bTextMode Then
                                    dt(xx, yy) = Eval(dt(xx - dx, yy)).Real + delta
                                Else
                                    dv(xx, yy) = dv(xx - dx, yy) + delta
                                End If
                                de(xx, yy) = CellState.NORMAL
                            Next
                        Else
                            ' Geometric ratio fallback. A zero first value in the source leaves
                            ' the ratio 0, so that row is left unfilled.
                            If bTextMode Then
                                If Eval(dt(nSelStartX, yy)).Real <> 0 Then
                                    delta = Eval(dt(nSelStartX + dx, yy)).Real / Eval(dt(nSelStartX, yy)).Real
                                End If
                            Else
                                If dv(nSelStartX, yy) <> 0 Then
                                    delta = dv(nSelStartX + dx, yy) / dv(nSelStartX, yy)
                                End If
                            End If
                            If delta <> 0 Then
                                For xx = nSelStartX To nSelCopyX - dx Step dx
                                    If bTextMode Then
                                        If Eval(dt(xx, yy)).Real = 0 Then
                                            delta = 0
                                            Exit For
                                        ElseIf Eval(dt(xx + dx, yy)).Real / Eval(dt(xx, yy)).Real <> delta Then
                                            delta = 0
                                            Exit For
                                        End If
                                    Else
                                        If dv(xx, yy) = 0 Then
                                            dx = 0
                                            Exit For
                                        ElseIf dv(xx + dx, yy) / dv(xx, yy) <> delta Then
                                            delta = 0
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If delta <> 0 Then
 
                                For xx = nSelCopyX + dx To nSelEndX Step dx
                                    If bTextMode Then
                                        dt(xx, yy) = (Eval(dt(xx - dx, yy)).Real * delta)
                                    Else
                                        dv(xx, yy) = dv(xx - dx, yy) * delta
                                    End If
                                    de(xx, yy) = CellState.NORMAL
                                Next
                            End If
                        End If
 
                    Next
 
                    ' The same error handling as the vertical case, using the column-specific
                    ' message.
                    If EvalError() Then
                        If bContinue Then
                            GMsgBox("選択元の列の内容が異なっているのでコピーできませんでした。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                        End If
                    End If
                    Call SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Call UpdateSheet()
                End If
            End If
        End If
    End Sub
	
	
	
    ''' <summary>
    ''' Finishes what MouseDown started: a move drag ends through DragEnd, and a left release fixes
    ''' the selection end. A right release opens the context menu set up for the clicked area.
    ''' </summary>
    Private Sub XSheet_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
 
        Dim mbMouseButton As Short = eventArgs.Button \ &H100000
        Dim mbShiftCtrl As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x_Renamed As Single = eventArgs.X
        Dim y_Renamed As Single = eventArgs.Y
        Dim newleft As Integer
        Dim newtop As Integer

        If bDragging Then
            Call DragEnd()
            Shape1.Visible = False
            bDragging = False
            Exit Sub
        End If

        ' The release position becomes an absolute cell, -1 over the index column or header row,
        ' clamped to the last column or row.
        If x_Renamed < nIndexWidth Then newleft = -1 Else newleft = nColLeft + (x_Renamed - nIndexWidth) \ nCellWidth
        If newleft >= nColCount Then newleft = nColCount - 1

        If y_Renamed < nCellHeight Then newtop = -1 Else newtop = nRowTop + (y_Renamed - nCellHeight) \ nCellHeight
        If newtop >= nRowCount Then newtop = nRowCount - 1

        Select Case mbMouseButton
            Case 1
                ' Only acts when MouseDown started a selection or fill. The release cell becomes
                ' the selection end.
                If bMouseDown Then
                    bMouseDown = False
                    nSelEndX = newleft
                    nSelEndY = newtop
                    If bCopyingCell Then
                        bCopyingCell = False
                        Call DragCopy()
                    ElseIf bPreventEdit Then
                        bPreventEdit = False
                    Else
                        ' A click that starts and ends on the already-selected cell opens the
                        ' editor: empty when HasData is 0, or seeded with the cell's text or value
                        ' when it is 1. During formula entry (bEnterEqu) the text cell is only
                        ' redrawn. Any other click just redraws the selection end.
                        If nSelStartX = nSelEndX Then
                            If nSelStartX = nSelX Then
                                If nSelStartY = nSelEndY Then
                                    If nSelStartY = nSelY Then
                                        Select Case HasData(nSelX, nSelY)
                                            Case -1
                                            Case 0
                                                BeginEdit("")
                                            Case 1
                                                If bTextMode Then
                                                    If bEnterEqu = False Then
                                                        BeginEdit(dt(nSelX, nSelY))
                                                    Else
                                                        UpdateCell(nSelEndX, nSelEndY, False)
                                                    End If
                                                Else
                                                    BeginEdit(CStr(dv(nSelX, nSelY)))
                                                End If
                                        End Select
                                    Else
                                        UpdateCell(nSelEndX, nSelEndY, False)
                                    End If
                                Else
                                    UpdateCell(nSelEndX, nSelEndY, False)
                                End If
                            Else
                                UpdateCell(nSelEndX, nSelEndY, False)
                            End If
                        Else
                            UpdateCell(nSelEndX, nSelEndY, False)
                        End If
                    End If
                End If
            Case 2
                ' Row items appear only over the row-index column, and "add rows" only on the last
                ' row. Column items appear only over the header strip, and "add columns" only on
                ' the last column.
                MenuInsertRows.Visible = (x_Renamed < nIndexWidth)
                MenuAddRows.Visible = ((newtop = nRowCount - 1) And (x_Renamed < nIndexWidth))
                MenuInsertCols.Visible = (y_Renamed < nCellHeight)
                MenuSetColWidth.Visible = (y_Renamed < nCellHeight)
                MenuAddCols.Visible = ((newleft = nColCount - 1) And (y_Renamed < nCellHeight))
                MenuCopyValue.Visible = bTableMode

                ' Paste items are enabled only when the clipboard holds Unicode text. The
                ' every-2-columns paste is updated only while it is visible.
                Dim inClipboard As Boolean = Clipboard.ContainsText(System.Windows.Forms.TextDataFormat.UnicodeText)
                MenuPaste.Enabled = inClipboard
                MenuPasteExcg.Enabled = inClipboard
                If MenuPasteEvery2Col.Visible Then MenuPasteEvery2Col.Enabled = inClipboard

                PopupMenu.Show(Me, Me.PointToClient(System.Windows.Forms.Control.MousePosition))
        End Select
    End Sub
End Class
