Option Explicit On

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' What HasData reports for a cell: de holds EMPTY_U (0) for a blank cell and NORMAL (1) for
    ''' a filled one, and HasData gives EMPTY_V (-1) for a position outside the grid.
    ''' </summary>
    Private Enum CellState As Integer
        EMPTY_V = -1
        EMPTY_U = 0
        NORMAL = 1
    End Enum

    ''' <summary>
    ''' VB6 Sgn: -1, 0 or 1 by the sign of x.
    ''' </summary>
    Private Shared Function Sgn(ByVal x As Double) As Integer
        Return Math.Sign(x)
    End Function

#Region "Cell access"
    ''' <summary>
    ''' The stored content of a cell, by row and column. In text and table mode it is the text as
    ''' typed (a formula keeps its "="). In numeric mode it is the value as text, or "" for a
    ''' blank cell. Setting it in numeric mode stores Val of the text, and "" blanks the cell.
    ''' Out-of-range indexes read "" and are ignored on writing.
    ''' </summary>
    Public Property CellData(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            If nColIndex < 0 OrElse nRowIndex < 0 OrElse nColIndex >= nColCount OrElse nRowIndex >= nRowCount Then Return ""
            If bTextMode Then
                If dt Is Nothing Then Return ""
                Dim s As String = dt(nColIndex, nRowIndex)
                If s Is Nothing Then Return ""
                Return s
            End If
            If de(nColIndex, nRowIndex) = CellState.NORMAL Then Return CStr(dv(nColIndex, nRowIndex))
            Return ""
        End Get
        Set(ByVal Value As String)
            If nColIndex < 0 OrElse nRowIndex < 0 OrElse nColIndex >= nColCount OrElse nRowIndex >= nRowCount Then Exit Property
            If bTextMode Then
                dt(nColIndex, nRowIndex) = Value
                de(nColIndex, nRowIndex) = CellState.NORMAL
            ElseIf String.IsNullOrEmpty(Value) Then
                dv(nColIndex, nRowIndex) = 0
                de(nColIndex, nRowIndex) = CellState.EMPTY_U
            Else
                dv(nColIndex, nRowIndex) = CSng(Val(Value))
                de(nColIndex, nRowIndex) = CellState.NORMAL
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as CellData; used to copy whole cells between sheets.
    ''' </summary>
    Public Property Cell(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            Return CellData(nRowIndex, nColIndex)
        End Get
        Set(ByVal Value As String)
            CellData(nRowIndex, nColIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' The formula of a cell: its text when it starts with "=", otherwise "".
    ''' </summary>
    Public ReadOnly Property CellFormula(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            Dim s As String = If(bTextMode, CellData(nRowIndex, nColIndex), "")
            If IsStartWithEqual(s) Then Return s
            Return ""
        End Get
    End Property
#End Region

#Region "Delete and insert"
    ''' <summary>
    ''' Deletes the selection. With nDeleteMode 1 (set by DeleteRows, DeleteRow and DeleteCols)
    ''' whole selected rows, or whole selected columns, are removed and the cells below or to the
    ''' right move up or left; references in formulas are rewritten to follow them, and a formula
    ''' that referred into the removed part becomes PARAM_CANNOTREF. Otherwise the selected cells
    ''' are blanked, or set to 0 with bPadWithZero.
    ''' </summary>
    Public Sub Delete(Optional ByVal bPadWithZero As Boolean = False)
        Dim c1, r1, c2, r2 As Integer
        Dim i, j As Integer

        Text1.Hide()
        GetRange(c1, r1, c2, r2, False)
        If c1 < 0 OrElse r1 < 0 OrElse c2 >= nColCount OrElse r2 >= nRowCount Then Exit Sub

        If nDeleteMode = 1 Then
            Dim bAllRows As Boolean = (r1 = 0 AndAlso r2 = nRowCount - 1)
            Dim bAllCols As Boolean = (c1 = 0 AndAlso c2 = nColCount - 1)
            If bAllCols AndAlso Not bAllRows Then
                RemoveRowsAt(r1, r2)
                Exit Sub
            ElseIf bAllRows AndAlso Not bAllCols Then
                RemoveColsAt(c1, c2)
                Exit Sub
            End If
            ' Everything selected: nothing can be removed, so the cells are blanked below.
        End If

        For j = r1 To r2
            For i = c1 To c2
                If bTextMode Then
                    dt(i, j) = If(bPadWithZero, "0", "")
                Else
                    dv(i, j) = 0
                    de(i, j) = If(bPadWithZero, CShort(CellState.NORMAL), CShort(CellState.EMPTY_U))
                End If
            Next
        Next
        ChangedRowIndex = r1
        ChangedColIndex = c1
        UpdateSheet()
        RaiseEvent CellChanged()
    End Sub

    ''' <summary>
    ''' Asks for a count and inserts that many blank rows above the selection; formulas keep
    ''' pointing at the same cells. With bPadWithZero the new numeric cells hold 0.
    ''' </summary>
    Public Sub InsertRows(Optional ByVal bPadWithZero As Boolean = False)
        Static sLastRowIns As String
        Dim c1, r1, c2, r2 As Integer
        Dim nAdd As Integer = AskInsertCount("挿入する行の数を入力してください。", "行の挿入", sLastRowIns)
        If nAdd < 1 Then Exit Sub
        Text1.Hide()
        Me.Focus()
        GetRange(c1, r1, c2, r2, False)
        If r1 < 0 Then r1 = 0
        If r1 > nRowCount Then r1 = nRowCount

        Dim i, j As Integer
        If bTextMode AndAlso dt IsNot Nothing Then
            For j = 0 To nRowCount - 1
                For i = 0 To nColCount - 1
                    If IsStartWithEqual(dt(i, j)) Then
                        If j < r1 Then
                            InsertAdjust1(dt(i, j), j, r1, nAdd, "R")
                        Else
                            InsertAdjust2(dt(i, j), j, r1, nAdd, "R")
                        End If
                    End If
                Next
            Next
        End If

        Dim nc As Integer = nColCount, nr As Integer = nRowCount
        dv = ArrInsertRows(dv, r1, nAdd, nc, nr)
        de = ArrInsertRows(de, r1, nAdd, nc, nr)
        dt = ArrInsertRows(dt, r1, nAdd, nc, nr)
        dAlign = ArrInsertRows(dAlign, r1, nAdd, nc, nr)
        dInfo = ArrInsertRows(dInfo, r1, nAdd, nc, nr)
        dBold = ArrInsertRows(dBold, r1, nAdd, nc, nr)
        dItalic = ArrInsertRows(dItalic, r1, nAdd, nc, nr)
        dColor = ArrInsertRows(dColor, r1, nAdd, nc, nr)
        dFormat = ArrInsertRows(dFormat, r1, nAdd, nc, nr)
        nRowCount = nr + nAdd

        ' New cells count as filled in text mode (as AddRows does); in numeric mode only with
        ' bPadWithZero.
        If bTextMode OrElse bPadWithZero Then
            For j = r1 To r1 + nAdd - 1
                For i = 0 To nColCount - 1
                    de(i, j) = CellState.NORMAL
                Next
            Next
        End If

        nSelStartX = 0 : nSelEndX = nColCount - 1
        nSelStartY = r1 : nSelEndY = r1 + nAdd - 1
        nSelX = 0 : nSelY = r1
        AfterRowColCountChange()
    End Sub

    ''' <summary>
    ''' Asks for a count and inserts that many blank columns left of the selection; formulas keep
    ''' pointing at the same cells. With bPadWithZero the new numeric cells hold 0.
    ''' </summary>
    Public Sub InsertColumns(Optional ByVal bPadWithZero As Boolean = False)
        Static sLastColIns As String
        Dim c1, r1, c2, r2 As Integer
        Dim nAdd As Integer = AskInsertCount("挿入する列の数を入力してください。", "列の挿入", sLastColIns)
        If nAdd < 1 Then Exit Sub
        Text1.Hide()
        Me.Focus()
        GetRange(c1, r1, c2, r2, False)
        If c1 < 0 Then c1 = 0
        If c1 > nColCount Then c1 = nColCount

        Dim i, j As Integer
        If bTextMode AndAlso dt IsNot Nothing Then
            For j = 0 To nRowCount - 1
                For i = 0 To nColCount - 1
                    If IsStartWithEqual(dt(i, j)) Then
                        If i < c1 Then
                            InsertAdjust1(dt(i, j), i, c1, nAdd, "C")
                        Else
                            InsertAdjust2(dt(i, j), i, c1, nAdd, "C")
                        End If
                    End If
                Next
            Next
        End If

        Dim nc As Integer = nColCount, nr As Integer = nRowCount
        dv = ArrInsertCols(dv, c1, nAdd, nc, nr)
        de = ArrInsertCols(de, c1, nAdd, nc, nr)
        dt = ArrInsertCols(dt, c1, nAdd, nc, nr)
        dAlign = ArrInsertCols(dAlign, c1, nAdd, nc, nr)
        dInfo = ArrInsertCols(dInfo, c1, nAdd, nc, nr)
        dBold = ArrInsertCols(dBold, c1, nAdd, nc, nr)
        dItalic = ArrInsertCols(dItalic, c1, nAdd, nc, nr)
        dColor = ArrInsertCols(dColor, c1, nAdd, nc, nr)
        dFormat = ArrInsertCols(dFormat, c1, nAdd, nc, nr)
        cStrs = VecInsert(cStrs, c1, nAdd, nc)
        cColColor = VecInsert(cColColor, c1, nAdd, nc)
        nColCount = nc + nAdd

        If bTextMode OrElse bPadWithZero Then
            For i = c1 To c1 + nAdd - 1
                For j = 0 To nRowCount - 1
                    de(i, j) = CellState.NORMAL
                Next
            Next
        End If

        nSelStartY = 0 : nSelEndY = nRowCount - 1
        nSelStartX = c1 : nSelEndX = c1 + nAdd - 1
        nSelY = 0 : nSelX = c1
        AfterRowColCountChange()
    End Sub

    ''' <summary>
    ''' Removes rows r1..r2 (0-based, inclusive) and moves the rows below up.
    ''' </summary>
    Private Sub RemoveRowsAt(ByVal r1 As Integer, ByVal r2 As Integer)
        Dim i, j As Integer
        Dim n As Integer = r2 - r1 + 1
        If bTextMode AndAlso dt IsNot Nothing Then
            For j = 0 To nRowCount - 1
                If j >= r1 AndAlso j <= r2 Then Continue For
                For i = 0 To nColCount - 1
                    If IsStartWithEqual(dt(i, j)) Then
                        If j < r1 Then
                            RemoveAdjust1(dt(i, j), j, r1, r2, "R")
                        Else
                            RemoveAdjust2(dt(i, j), j, r1, r2, "R")
                        End If
                    End If
                Next
            Next
        End If

        Dim nc As Integer = nColCount, nr As Integer = nRowCount
        dv = ArrRemoveRows(dv, r1, n, nc, nr)
        de = ArrRemoveRows(de, r1, n, nc, nr)
        dt = ArrRemoveRows(dt, r1, n, nc, nr)
        dAlign = ArrRemoveRows(dAlign, r1, n, nc, nr)
        dInfo = ArrRemoveRows(dInfo, r1, n, nc, nr)
        dBold = ArrRemoveRows(dBold, r1, n, nc, nr)
        dItalic = ArrRemoveRows(dItalic, r1, n, nc, nr)
        dColor = ArrRemoveRows(dColor, r1, n, nc, nr)
        dFormat = ArrRemoveRows(dFormat, r1, n, nc, nr)
        nRowCount = nr - n

        Dim r As Integer = Math.Min(r1, nRowCount - 1)
        nSelStartY = r : nSelEndY = r : nSelY = r
        If nSelStartX < 0 Then nSelStartX = 0
        If nSelEndX >= nColCount Then nSelEndX = nColCount - 1
        nSelX = nSelEndX
        AfterRowColCountChange()
    End Sub

    ''' <summary>
    ''' Removes columns c1..c2 (0-based, inclusive) and moves the columns to the right left.
    ''' </summary>
    Private Sub RemoveColsAt(ByVal c1 As Integer, ByVal c2 As Integer)
        Dim i, j As Integer
        Dim n As Integer = c2 - c1 + 1
        If bTextMode AndAlso dt IsNot Nothing Then
            For i = 0 To nColCount - 1
                If i >= c1 AndAlso i <= c2 Then Continue For
                For j = 0 To nRowCount - 1
                    If IsStartWithEqual(dt(i, j)) Then
                        If i < c1 Then
                            RemoveAdjust1(dt(i, j), i, c1, c2, "C")
                        Else
                            RemoveAdjust2(dt(i, j), i, c1, c2, "C")
                        End If
                    End If
                Next
            Next
        End If

        Dim nc As Integer = nColCount, nr As Integer = nRowCount
        dv = ArrRemoveCols(dv, c1, n, nc, nr)
        de = ArrRemoveCols(de, c1, n, nc, nr)
        dt = ArrRemoveCols(dt, c1, n, nc, nr)
        dAlign = ArrRemoveCols(dAlign, c1, n, nc, nr)
        dInfo = ArrRemoveCols(dInfo, c1, n, nc, nr)
        dBold = ArrRemoveCols(dBold, c1, n, nc, nr)
        dItalic = ArrRemoveCols(dItalic, c1, n, nc, nr)
        dColor = ArrRemoveCols(dColor, c1, n, nc, nr)
        dFormat = ArrRemoveCols(dFormat, c1, n, nc, nr)
        cStrs = VecRemove(cStrs, c1, n, nc)
        cColColor = VecRemove(cColColor, c1, n, nc)
        nColCount = nc - n

        Dim c As Integer = Math.Min(c1, nColCount - 1)
        nSelStartX = c : nSelEndX = c : nSelX = c
        If nSelStartY < 0 Then nSelStartY = 0
        If nSelEndY >= nRowCount Then nSelEndY = nRowCount - 1
        nSelY = nSelEndY
        AfterRowColCountChange()
    End Sub

    ''' <summary>
    ''' Keeps the view inside the new size, then redraws and tells the owner.
    ''' </summary>
    Private Sub AfterRowColCountChange()
        If nRowTop > nRowCount - 1 Then nRowTop = Math.Max(0, nRowCount - 1)
        If nColLeft > nColCount - 1 Then nColLeft = Math.Max(0, nColCount - 1)
        SetScrolls()
        UpdateSheet()
        RaiseEvent RowColCountChange(Me, Nothing)
        RaiseEvent CellChanged()
    End Sub

    ''' <summary>
    ''' Count prompt of InsertRows/InsertColumns; sLast keeps the last accepted count. Returns 0
    ''' on cancel or a count below 1.
    ''' </summary>
    Private Function AskInsertCount(ByVal sMessage As String, ByVal sTitle As String, ByRef sLast As String) As Integer
        Dim errcheck As String = ""
        Dim n As Integer = CInt2(Val(Narrow(GInputBox(Nothing, sMessage, sTitle, sLast, "1", errcheck, False))))
        If n < 1 Then Return 0
        sLast = CStr(n)
        Return n
    End Function

    ' Array helpers: a grid array is (column, row). An array that is Nothing, or not of the
    ' current size (nc columns, nr rows), belongs to another mode and is returned unchanged.
    Private Shared Function GridOk(Of T)(ByVal a(,) As T, ByVal nc As Integer, ByVal nr As Integer) As Boolean
        Return a IsNot Nothing AndAlso a.GetUpperBound(0) = nc - 1 AndAlso a.GetUpperBound(1) = nr - 1
    End Function

    Private Shared Function ArrInsertRows(Of T)(ByVal a(,) As T, ByVal r1 As Integer, ByVal n As Integer, ByVal nc As Integer, ByVal nr As Integer) As T(,)
        If Not GridOk(a, nc, nr) Then Return a
        Dim b(nc - 1, nr + n - 1) As T
        For i As Integer = 0 To nc - 1
            For j As Integer = 0 To nr - 1
                b(i, If(j < r1, j, j + n)) = a(i, j)
            Next
        Next
        Return b
    End Function

    Private Shared Function ArrInsertCols(Of T)(ByVal a(,) As T, ByVal c1 As Integer, ByVal n As Integer, ByVal nc As Integer, ByVal nr As Integer) As T(,)
        If Not GridOk(a, nc, nr) Then Return a
        Dim b(nc + n - 1, nr - 1) As T
        For i As Integer = 0 To nc - 1
            For j As Integer = 0 To nr - 1
                b(If(i < c1, i, i + n), j) = a(i, j)
            Next
        Next
        Return b
    End Function

    Private Shared Function ArrRemoveRows(Of T)(ByVal a(,) As T, ByVal r1 As Integer, ByVal n As Integer, ByVal nc As Integer, ByVal nr As Integer) As T(,)
        If Not GridOk(a, nc, nr) Then Return a
        Dim b(nc - 1, nr - n - 1) As T
        For i As Integer = 0 To nc - 1
            For j As Integer = 0 To nr - n - 1
                b(i, j) = a(i, If(j < r1, j, j + n))
            Next
        Next
        Return b
    End Function

    Private Shared Function ArrRemoveCols(Of T)(ByVal a(,) As T, ByVal c1 As Integer, ByVal n As Integer, ByVal nc As Integer, ByVal nr As Integer) As T(,)
        If Not GridOk(a, nc, nr) Then Return a
        Dim b(nc - n - 1, nr - 1) As T
        For i As Integer = 0 To nc - n - 1
            For j As Integer = 0 To nr - 1
                b(i, j) = a(If(i < c1, i, i + n), j)
            Next
        Next
        Return b
    End Function

    ' Per-column vectors (column names, column colours), length nc when in use.
    Private Shared Function VecInsert(Of T)(ByVal a() As T, ByVal c1 As Integer, ByVal n As Integer, ByVal nc As Integer) As T()
        If a Is Nothing OrElse a.Length < nc Then Return a
        Dim b(nc + n - 1) As T
        For i As Integer = 0 To nc - 1
            b(If(i < c1, i, i + n)) = a(i)
        Next
        Return b
    End Function

    Private Shared Function VecRemove(Of T)(ByVal a() As T, ByVal c1 As Integer, ByVal n As Integer, ByVal nc As Integer) As T()
        If a Is Nothing OrElse a.Length < nc Then Return a
        Dim b(nc - n - 1) As T
        For i As Integer = 0 To nc - n - 1
            b(i) = a(If(i < c1, i, i + n))
        Next
        Return b
    End Function
#End Region

#Region "Element-wise matrix helpers for Parallel.For"
    ' The formula functions fill the fields, then run one action per row index i through
    ' Parallel.For. ac1/aaf1 hold the running result and its flags (1 = value, 0 = blank,
    ' DT_TABSTOP = no result), ac2/aaf2 the next argument, n1 the last column index and r1 the
    ' scalar operand when one side is 1x1.

    ''' <summary>Element-wise product (equMElMul).</summary>
    Private Class mtxMulClass
        Public ac1(,) As Double, ac2(,) As Double
        Public aaf1(,) As Byte, aaf2(,) As Byte
        Public n1 As Integer
        Public r1 As Double

        ''' <summary>Scalar r1 times the matrix ac2; ac1 has ac2's shape.</summary>
        Public Sub act1(ByVal i As Integer)
            For j As Integer = 0 To n1
                If aaf2(i, j) <> 0 Then
                    ac1(i, j) = r1 * ac2(i, j)
                    aaf1(i, j) = aaf2(i, j)
                End If
            Next
        End Sub

        ''' <summary>The running matrix times the scalar r1.</summary>
        Public Sub act2(ByVal i As Integer)
            For j As Integer = 0 To n1
                ac1(i, j) *= r1
            Next
        End Sub

        ''' <summary>Two matrices of one shape; a value against a blank gives no result.</summary>
        Public Sub act3(ByVal i As Integer)
            For j As Integer = 0 To n1
                If CInt(aaf1(i, j)) + aaf2(i, j) = 2 Then
                    ac1(i, j) *= ac2(i, j)
                ElseIf CInt(aaf1(i, j)) + aaf2(i, j) > 0 Then
                    aaf1(i, j) = DT_TABSTOP
                End If
            Next
        End Sub
    End Class

    ''' <summary>Element-wise difference (equMSub), left to right.</summary>
    Private Class mtxSubClass
        Public ac1(,) As Double, ac2(,) As Double
        Public aaf1(,) As Byte, aaf2(,) As Byte
        Public n1 As Integer
        Public r1 As Double

        ''' <summary>Scalar r1 minus the matrix ac2; ac1 has ac2's shape.</summary>
        Public Sub act1(ByVal i As Integer)
            For j As Integer = 0 To n1
                If aaf2(i, j) <> 0 Then
                    ac1(i, j) = r1 - ac2(i, j)
                    aaf1(i, j) = aaf2(i, j)
                End If
            Next
        End Sub

        ''' <summary>The running matrix minus the scalar r1.</summary>
        Public Sub act2(ByVal i As Integer)
            For j As Integer = 0 To n1
                ac1(i, j) -= r1
            Next
        End Sub

        ''' <summary>Two matrices of one shape; a value against a blank gives no result.</summary>
        Public Sub act3(ByVal i As Integer)
            For j As Integer = 0 To n1
                If CInt(aaf1(i, j)) + aaf2(i, j) = 2 Then
                    ac1(i, j) -= ac2(i, j)
                ElseIf CInt(aaf1(i, j)) + aaf2(i, j) > 0 Then
                    aaf1(i, j) = DT_TABSTOP
                End If
            Next
        End Sub
    End Class

    ''' <summary>Transpose (equMTrp): row i of ac1 becomes column i of ac2.</summary>
    Private Class mtxTrpClass
        Public ac1(,) As Double, ac2(,) As Double
        Public aaf1(,) As Byte, aaf2(,) As Byte
        Public n1 As Integer

        Public Sub actp(ByVal i As Integer)
            For j As Integer = 0 To n1
                ac2(j, i) = ac1(i, j)
                aaf2(j, i) = aaf1(i, j)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Element-wise power (equMElPow). m1/mp1 is the running base and its flags, m2/mp2 the next
    ''' exponent, j1 the last column index and v1 the scalar side. A power without a real result
    ''' (a negative base to a fractional exponent) is flagged DT_TABSTOP.
    ''' </summary>
    Private Class MElPowState
        Public m1(,) As Double, m2(,) As Double
        Public mp1(,) As Byte, mp2(,) As Byte
        Public j1 As Integer
        Public v1 As Double

        ''' <summary>base: the starting base matrix, or Nothing to fill it in later.</summary>
        Public Sub New(ByVal base(,) As Double)
            m1 = base
        End Sub

        Private Sub SetPow(ByVal i As Integer, ByVal j As Integer, ByVal b As Double, ByVal e As Double)
            Dim r As Double = b ^ e
            If Double.IsNaN(r) Then
                mp1(i, j) = DT_TABSTOP
            Else
                m1(i, j) = r
                mp1(i, j) = 1
            End If
        End Sub

        ''' <summary>Scalar base v1 to each exponent in m2; m1 has m2's shape.</summary>
        Public Sub equMElPow_Single_MultiRandC(ByVal i As Integer)
            For j As Integer = 0 To j1
                If mp2(i, j) = 1 Then
                    SetPow(i, j, v1, m2(i, j))
                ElseIf mp2(i, j) <> 0 Then
                    mp1(i, j) = DT_TABSTOP
                End If
            Next
        End Sub

        ''' <summary>Each base in m1 to the scalar exponent v1.</summary>
        Public Sub equMElPow_Multi_SingleRandC(ByVal i As Integer)
            For j As Integer = 0 To j1
                If mp1(i, j) = 1 Then SetPow(i, j, m1(i, j), v1)
            Next
        End Sub

        ''' <summary>Two matrices of one shape; a value against a blank gives no result.</summary>
        Public Sub equMElPow_Multi_MultiSameRandC(ByVal i As Integer)
            For j As Integer = 0 To j1
                If mp1(i, j) = 1 AndAlso mp2(i, j) = 1 Then
                    SetPow(i, j, m1(i, j), m2(i, j))
                ElseIf CInt(mp1(i, j)) + mp2(i, j) > 0 Then
                    mp1(i, j) = DT_TABSTOP
                End If
            Next
        End Sub
    End Class
#End Region

End Class
