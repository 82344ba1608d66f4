' Commits the in-cell editor's text into the sheet's state arrays, moves the current cell and
' scrolls so it stays visible, then redraws and raises CellChanged when data was stored. GetRange
' turns the selection anchors (nSelStartX/Y, nSelEndX/Y) into an ordered rectangle, where a
' negative anchor stands for a whole row or column span. With the copy flag set, it can also trim
' empty trailing columns and rows. The FillDown and FillRight overloads write a stepped series or
' a repeated value from the anchor cell (nSelStartX, nSelStartY). In text mode they write through
' CellData, otherwise through CellValue.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.EventArgs
Imports System.Math
Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl


    '****************************************************
    'Mivascal用拡張機能付き表計算シートコントロール
    '****************************************************

    Private Sub UpdateCell(ByVal nNewX As Integer, ByVal nNewY As Integer, ByVal bByKeyOperation As Boolean)
        Dim bDataChanged As Boolean
        Dim nTmp(3) As Integer
        Dim s As String

        ' Commit the editor only while it is showing. While bEnterEqu is set, the editor is left
        ' open and untouched.
        If Text1.Visible AndAlso Not bEnterEqu Then
            ' Paint the selected cell's highlight only when it has not been scrolled off to the
            ' left or top. The top edge adds one row height because the first drawn row sits above
            ' the data rows.
            If nSelX >= nColLeft AndAlso nSelY >= nRowTop Then
                nTmp(0) = nIndexWidth + (nSelX - nColLeft) * nCellWidth
                nTmp(1) = (nSelY - nRowTop + 1) * nCellHeight
                nTmp(2) = nTmp(0) + nCellWidth + 1
                nTmp(3) = nTmp(1) + nCellHeight + 1
                graSheet.FillRectangle(SystemBrushes.MenuHighlight, Drawing.Rectangle.FromLTRB(nTmp(0), nTmp(1), nTmp(2), nTmp(3)))
            End If

            ' The text is stored only when HasData returns a non-negative value. The editor is
            ' hidden either way.
            If HasData(nSelX, nSelY) >= 0 Then
                s = Text1.Text
                If bTextMode Then
                    ' A non-empty string marks the cell NORMAL; an empty one clears it to EMPTY_U
                    ' with an empty string.
                    If VB.Len(s) Then
                        de(nSelX, nSelY) = CellState.NORMAL
                        dt(nSelX, nSelY) = s
                    Else
                        de(nSelX, nSelY) = CellState.EMPTY_U
                        dt(nSelX, nSelY) = ""
                    End If
                Else
                    ' In numeric mode, text beginning with "=" asks a frmSheet parent to change
                    ' mode through a late-bound call. Under any other parent the method exits
                    ' here, leaving the editor visible and skipping the redraw.
                    If s Like "=*" Then
                        If TypeOf Parent Is frmSheet Then
                            Call CallByName(Parent, "DoModeChange", VB.CallType.Method, 1)
                        Else
                            Exit Sub
                        End If

                        '文字列に変わった場合
                        If bTextMode Then
                            de(nSelX, nSelY) = CellState.NORMAL
                            dt(nSelX, nSelY) = s
                        Else
                            de(nSelX, nSelY) = CellState.EMPTY_U
                            dv(nSelX, nSelY) = 0
                        End If
                    Else
                        ' Val parses only the leading number: "12abc" stores 12, and "abc" stores
                        ' 0 yet still marks the cell NORMAL.
                        If VB.Len(s) Then
                            de(nSelX, nSelY) = CellState.NORMAL
                            dv(nSelX, nSelY) = Val(s)
                        Else
                            de(nSelX, nSelY) = CellState.EMPTY_U
                            dv(nSelX, nSelY) = 0
                        End If
                    End If
                End If
                ' Records which cell changed, for handlers of the CellChanged event raised below.
                ChangedRowIndex = nSelY
                ChangedColIndex = nSelX
                bDataChanged = True
            End If
            Text1.Hide()
            Me.Focus()
            bBeginEdit = False
        End If

        ' A negative target commits and redraws without moving the selection or scrolling.
        If nNewX < 0 OrElse nNewY < 0 Then
            Call UpdateSheet()
            If bDataChanged Then RaiseEvent CellChanged()
            Exit Sub
        End If
        nSelX = nNewX
        nSelY = nNewY

        Dim nClientWidth As Integer
        Dim nClientHeight As Integer
        Dim nShowColCount As Integer
        Dim nShowRowCount As Integer
        nClientWidth = Me.ClientRectangle.Width
        nClientHeight = Me.ClientRectangle.Height
        ' Counts only fully visible cells. For example, width 500, index width 40 and cell width
        ' 80 give Int(460/80) = 5 columns.
        nShowColCount = Int((nClientWidth - nIndexWidth) / nCellWidth)
        nShowRowCount = Int(nClientHeight / nCellHeight)

        ' Scrolling follows only keyboard moves. A click can only land on a cell that is already
        ' on screen.
        If bByKeyOperation Then
            ' Keeps the selected column inside the fully visible ones. With 5 visible, nSelX = 7
            ' and nColLeft = 2, 5 >= 4 sets nColLeft = 3, so column 7 becomes the last full
            ' column.
            If nSelX - nColLeft >= nShowColCount - 1 Then
                nColLeft = nSelX - nShowColCount + 1
                Call SetHScrollPos()
            End If
            If nSelX - nColLeft < 0 Then
                nColLeft = nSelX
                Call SetHScrollPos()
            End If
            ' The margin is 2 because the top drawn row is not a data row. With height 300 and
            ' cell height 20 (15 rows), nSelY = 20 and nRowTop = 5 give nRowTop = 7, so the cell
            ' is drawn at 280 to 300.
            If nSelY - nRowTop >= nShowRowCount - 2 Then
                nRowTop = nSelY - nShowRowCount + 2
                Call SetVScrollPos()
            End If
            If nSelY - nRowTop < 0 Then
                nRowTop = nSelY
                Call SetVScrollPos()
            End If
        End If

        Call UpdateSheet()
        If bDataChanged Then RaiseEvent CellChanged()
    End Sub

    ''' <summary>
    ''' Pushes nRowTop to the native vertical scroll bar as its thumb position. It must follow every
    ''' change to nRowTop so the bar matches what is drawn.
    ''' </summary>
    Private Sub SetVScrollPos()
        Dim sbVert As modMain.SCROLLINFO
        sbVert.cbSize = VB.Len(sbVert)
        sbVert.fMask = 12
        sbVert.nPos = nRowTop
        Call modMain.SetScrollInfo(Me.Handle.ToInt32, 1, sbVert, 1)
    End Sub

    ''' <summary>
    ''' Horizontal counterpart of SetVScrollPos for nColLeft. It passes bar selector 0 where the
    ''' vertical one passes 1.
    ''' </summary>
    Private Sub SetHScrollPos()
        Dim sbHorz As modMain.SCROLLINFO
        sbHorz.cbSize = VB.Len(sbHorz)
        sbHorz.fMask = 12
        sbHorz.nPos = nColLeft
        Call modMain.SetScrollInfo(Me.Handle.ToInt32, 0, sbHorz, 1)
    End Sub

    ''' <summary>
    ''' Outputs are always ordered, min &lt;= max, whichever way the selection was dragged. Holding
    ''' Shift cancels the copy trimming.
    ''' </summary>
    Public Sub GetRange(ByRef iColMinX As Integer, ByRef jRowMinY As Integer, ByRef iColMaxX As Integer, ByRef jRowMaxY As Integer, Optional ByVal bForCopy As Boolean = False)
        Dim i As Integer
        Dim j As Integer

        If ShiftKeyDown() Then bForCopy = False

        ' Both anchors negative means the whole sheet.
        If nSelStartX < 0 AndAlso nSelStartY < 0 Then
            iColMinX = 0
            iColMaxX = nColCount - 1
            jRowMinY = 0
            jRowMaxY = nRowCount - 1
        ElseIf nSelStartX < 0 Then
            If nSelStartY <= nSelEndY Then
                jRowMinY = GEZero(nSelStartY)
                jRowMaxY = GEZero(nSelEndY)
            Else
                jRowMinY = GEZero(nSelEndY)
                jRowMaxY = GEZero(nSelStartY)
            End If
            iColMinX = 0
            iColMaxX = nColCount - 1
        ElseIf nSelStartY < 0 Then
            If nSelStartX <= nSelEndX Then
                iColMinX = GEZero(nSelStartX)
                iColMaxX = GEZero(nSelEndX)
            Else
                iColMinX = GEZero(nSelEndX)
                iColMaxX = GEZero(nSelStartX)
            End If
            jRowMinY = 0
            jRowMaxY = nRowCount - 1
        Else
            If nSelStartX <= nSelEndX Then
                iColMinX = GEZero(nSelStartX)
                iColMaxX = GEZero(nSelEndX)
            Else
                iColMinX = GEZero(nSelEndX)
                iColMaxX = GEZero(nSelStartX)
            End If
            If nSelStartY <= nSelEndY Then
                jRowMinY = GEZero(nSelStartY)
                jRowMaxY = GEZero(nSelEndY)
            Else
                jRowMinY = GEZero(nSelEndY)
                jRowMaxY = GEZero(nSelStartY)
            End If
        End If

        ' Trimming applies only when the range reaches the last column or row. Otherwise the
        ' selection is kept exactly.
        If bForCopy Then
            If bTextMode Then
                ' Drops trailing columns whose cells in rows 0..jRowMaxY are all empty, stopping
                ' at the first column with data or at iColMinX. For example, 26 columns with data
                ' only up to column 3 trims iColMaxX from 25 to 3.
                If iColMaxX = nColCount - 1 Then
                    Do
                        For j = 0 To jRowMaxY
                            If Not String.IsNullOrEmpty(dt(iColMaxX, j)) Then Exit For
                        Next
                        If j > jRowMaxY Then
                            iColMaxX = iColMaxX - 1
                        Else
                            Exit Do
                        End If
                    Loop While iColMaxX > iColMinX
                End If
                ' Runs after the column trim, so it scans only columns 0..iColMaxX as already
                ' trimmed.
                If jRowMaxY = nRowCount - 1 Then
                    Do
                        For i = 0 To iColMaxX
                            If Not String.IsNullOrEmpty(dt(i, jRowMaxY)) Then Exit For
                        Next
                        If i > iColMaxX Then
                            jRowMaxY = jRowMaxY - 1
                        Else
                            Exit Do
                        End If
                    Loop While jRowMaxY > jRowMinY
                End If
            Else
                If iColMaxX = nColCount - 1 Then
                    Do
                        For j = 0 To jRowMaxY
                            ' Any nonzero cell state counts as occupied here.
                            If de(iColMaxX, j) Then Exit For
                        Next
                        If j > jRowMaxY Then
                            iColMaxX = iColMaxX - 1
                        Else
                            Exit Do
                        End If
                    Loop While iColMaxX > iColMinX
                End If
                If jRowMaxY = nRowCount - 1 Then
                    Do
                        For i = 0 To iColMaxX
                            If de(i, jRowMaxY) Then Exit For
                        Next
                        If i > iColMaxX Then
                            jRowMaxY = jRowMaxY - 1
                        Else
                            Exit Do
                        End If
                    Loop While jRowMaxY > jRowMinY
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False and writes nothing when the step is zero or the two endpoints are equal. Only
    ''' the step's size is used; its sign is set to point from StartValue toward EndValue.
    ''' </summary>
    Private Function FillDown(ByVal StartValue As Single, ByVal StepValue As Single, ByVal EndValue As Single) As Boolean
        Dim db As Single
        Dim i As Integer
        Dim n As Integer

        StepValue = Math.Abs(StepValue)
        If StepValue = 0 Then
            Return False
        ElseIf EndValue = StartValue Then
            Return False
        ElseIf EndValue > StartValue Then
            StepValue = Math.Abs(StepValue)
        Else
            StepValue = -Math.Abs(StepValue)
        End If

        ' Each value is computed as StartValue + n*StepValue, not by adding the step repeatedly,
        ' so Single rounding does not build up along the column.
        i = nSelStartY
        n = 0
        If bTextMode Then
            Do
                db = StartValue + n * StepValue
                If EndValue > StartValue Then
                    ' The first value at or past EndValue is replaced by EndValue itself, so the
                    ' series ends exactly on it. Start 1, step 4, end 10 writes 1, 5, 9, 10.
                    If db >= EndValue Then
                        CellData(i, nSelStartX) = EndValue
                        Exit Do
                    End If
                Else
                    If db <= EndValue Then
                        CellData(i, nSelStartX) = EndValue
                        Exit Do
                    End If
                End If
                CellData(i, nSelStartX) = db
                i = i + 1
                ' Filling stops at the last row even if EndValue has not been reached.
                If i >= nRowCount Then Exit Do
                n = n + 1
            Loop
        Else
            Do
                db = StartValue + n * StepValue
                If EndValue > StartValue Then
                    If db >= EndValue Then
                        Me.CellValue(i, nSelStartX) = EndValue
                        Exit Do
                    End If
                Else
                    If db <= EndValue Then
                        Me.CellValue(i, nSelStartX) = EndValue
                        Exit Do
                    End If
                End If
                CellValue(i, nSelStartX) = db
                i = i + 1
                If i >= nRowCount Then Exit Do
                n = n + 1
            Loop
        End If
        Return True
    End Function

    ''' <summary>
    ''' nFill = -1 means nRowCount cells, and the last-row check clips the fill anyway. Zero or any
    ''' other negative count returns False without writing.
    ''' </summary>
    Private Function FillDown(ByVal FillValue As String, ByVal nFill As Integer) As Boolean
        Dim c As Complex
        Dim db As Single
        Dim i As Integer

        If nFill = -1 Then
            nFill = nRowCount
        End If
        If nFill <= 0 Then
            Return False
        End If

        If bTextMode Then
            For i = nSelStartY To nSelStartY + nFill - 1
                If i >= nRowCount Then Exit For
                CellData(i, nSelStartX) = FillValue
            Next i
        Else
            ' In numeric mode the string is evaluated once, and only the real part of the result
            ' is written to every cell.
            c = Eval(FillValue)
            db = c.Real
            For i = nSelStartY To nSelStartY + nFill - 1
                If i >= nRowCount Then Exit For
                CellValue(i, nSelStartX) = db
            Next i
        End If
        Return True
    End Function

    ''' <summary>
    ''' Unlike FillDown, this stops before writing any value beyond EndValue, and EndValue is not
    ''' forced in. Start 1, step 3, end 10 writes 1, 4, 7, 10; step 4 writes only 1, 5, 9.
    ''' </summary>
    Private Function FillRight(ByVal StartValue As Single, ByVal StepValue As Single, ByVal EndValue As Single) As Boolean
        Dim db As Single
        Dim j As Integer
        Dim n As Integer

        StepValue = Math.Abs(StepValue)
        If StepValue = 0 Then
            Return False
        ElseIf EndValue = StartValue Then
            Return False
        ElseIf EndValue > StartValue Then
            StepValue = Math.Abs(StepValue)
        Else
            StepValue = -Math.Abs(StepValue)
        End If

        j = nSelStartX
        n = 0
        If bTextMode Then
            Do
                db = StartValue + n * StepValue
                If EndValue > StartValue Then
                    If db > EndValue Then Exit Do
                Else
                    If db < EndValue Then Exit Do
                End If
                CellData(nSelStartY, j) = db
                j = j + 1
                ' Filling stops at the last column.
                If j >= nColCount Then Exit Do
                n = n + 1
            Loop
        Else
            Do
                db = StartValue + n * StepValue
                If EndValue > StartValue Then
                    If db > EndValue Then Exit Do
                Else
                    If db < EndValue Then Exit Do
                End If
                Me.CellValue(nSelStartY, j) = db
                j = j + 1
                If j >= nColCount Then Exit Do
                n = n + 1
            Loop
        End If
        Return True
    End Function

    ''' <summary>
    ''' nFill = -1 means nColCount cells. A count of zero or below returns False.
    ''' </summary>
    Private Function FillRight(ByVal FillValue As String, ByVal nFill As Integer) As Boolean
        Dim c As Complex
        Dim db As Single
        Dim j As Integer

        If nFill = -1 Then
            nFill = nColCount
        End If
        If nFill <= 0 Then
            Return False
        End If

        If bTextMode Then
            CellData(nSelStartY, nSelStartX) = FillValue
            For j = nSelStartX To nSelStartX + nFill - 1
                If j >= nColCount Then Exit For
                CellData(nSelStartY, j) = FillValue
            Next j
        Else
            c = Eval(FillValue)
            db = c.Real
            For j = nSelStartX To nSelStartX + nFill - 1
                If j >= nColCount Then Exit For
                Me.CellValue(nSelStartY, j) = db
            Next j
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clamps a selection index to zero. A negative input falls through and returns the Integer
    ''' default 0.
    ''' </summary>
    Private Function GEZero(ByVal nIndex As Integer) As Integer
        If nIndex >= 0 Then
            Return nIndex
        End If
    End Function

End Class
