' Rearranges, edits and moves cells of the sheet grid and keeps the in-cell edit box, focus and
' scroll bars in step with it. Each cell lives in parallel two-dimensional arrays indexed (column,
' row): text mode uses dt, de and dAlign, adds dColor, dFormat, dBold and dItalic when table mode
' is on, and otherwise uses dv and de. The reverse, shift and drag routines copy the selected
' block into a buffer, write it back rearranged across every array of the current mode, then call
' UpdateSheet to repaint. The Text1 key handlers save the edit text and caret in sEnterEqu and
' iEnterEqu before passing arrow keys to the sheet, and they parse semicolon fill commands on
' Enter. Focus handlers use the bKeepTextFocus and bF2Editing flags so that dialogs opened during
' editing do not close the editor.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    '定数値 : セル枠の横・縦幅

    '現在選択されているセル

    '現在選択されているアクティブセル

    Dim nFillChoice As Integer

    ''' <summary>
    ''' The context-menu handlers below only forward to the sheet commands, always passing False for
    ''' their Boolean arguments.
    ''' </summary>
    Public Sub MenuAddRows_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuAddRows.Click
        AddRows(False)
    End Sub

    Public Sub MenuCopy_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuCopy.Click
        Copy(False)
    End Sub

    Public Sub MenuCopyValue_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuCopyValue.Click
        CopyAsValue()
    End Sub

    Public Sub MenuCut_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuCut.Click
        Cut(False)
    End Sub

    Public Sub MenuDelete_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuDelete.Click
        Delete(False)
    End Sub

    Public Sub MenuInsertCols_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuInsertCols.Click
        InsertColumns(False)
    End Sub

    Public Sub MenuInsertRows_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuInsertRows.Click
        InsertRows(False)
    End Sub

    Public Sub MenuPaste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuPaste.Click
        Paste(False, False)
    End Sub

    Public Sub MenuPasteExcg_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuPasteExcg.Click
        PasteExcg()
    End Sub

    Public Sub MenuSelectAll_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MenuSelectAll.Click
        SelectAll()
    End Sub

    ''' <summary>
    ''' Mirrors the selected rows top to bottom, one column at a time. With y0 = 2 and y1 = 5, row 2
    ''' receives old row 5, row 3 receives old row 4, and so on.
    ''' </summary>
    Public Sub ReverseUD()

        Dim x0, x1, y0, y1 As Integer

        ' A sheet with fewer than two rows has nothing to reverse.
        If nRowCount <= 1 Then Exit Sub

        'アクティブセル範囲を取得する
        GetRange(x0, y0, x1, y1, False)
        ' A single-row selection is its own mirror image.
        If y0 = y1 Then Exit Sub

        ' dh is the offset of the last selected row, so each buffer holds dh + 1 entries.
        Dim dh As Integer = y1 - y0

        ' The value, state and alignment arrays are reversed together so that each cell's entries
        ' stay paired.
        If bTextMode Then
            For x = x0 To x1
                Dim data() As String
                Dim af() As Short
                Dim algn() As Short
                ReDim data(dh)
                ReDim af(dh)
                ReDim algn(dh)
                For y = 0 To dh
                    data(y) = dt(x, y0 + y)
                    af(y) = de(x, y0 + y)
                    algn(y) = dAlign(x, y0 + y)
                Next y
                ' The buffer is needed because writing in place would overwrite rows that have not
                ' been read yet.
                For y = 0 To dh
                    dt(x, y0 + y) = data(dh - y)
                    de(x, y0 + y) = af(dh - y)
                    dAlign(x, y0 + y) = algn(dh - y)
                Next y
            Next x
            ' Colour, format, bold and italic arrays exist only in table mode, so they are
            ' mirrored in a separate pass.
            If bTableMode Then
                For x = x0 To x1
                    Dim color(), fmt() As String
                    Dim bold(), italic() As Boolean
                    ReDim color(dh)
                    ReDim fmt(dh)
                    ReDim bold(dh)
                    ReDim italic(dh)
                    For y = 0 To dh
                        color(y) = dColor(x, y0 + y)
                        fmt(y) = dFormat(x, y0 + y)
                        bold(y) = dBold(x, y0 + y)
                        italic(y) = dItalic(x, y0 + y)
                    Next y
                    For y = 0 To dh
                        dColor(x, y0 + y) = color(dh - y)
                        dFormat(x, y0 + y) = fmt(dh - y)
                        dBold(x, y0 + y) = bold(dh - y)
                        dItalic(x, y0 + y) = italic(dh - y)
                    Next y
                Next x
            End If
        Else
            ' Numeric mode keeps only the Single value and the state per cell.
            For x = x0 To x1
                Dim val() As Single
                Dim af() As Short
                ReDim val(dh)
                ReDim af(dh)
                For y = 0 To dh
                    val(y) = dv(x, y0 + y)
                    af(y) = de(x, y0 + y)
                Next y
                For y = 0 To dh
                    dv(x, y0 + y) = val(dh - y)
                    de(x, y0 + y) = af(dh - y)
                Next y
            Next x
        End If

        ' The data arrays changed directly, so the grid must be repainted.
        UpdateSheet()

    End Sub

    ''' <summary>
    ''' Rotates the selected rows by n with wraparound: row offset y receives old offset (y + n) Mod
    ''' nn. With four rows and n = 1, the top three move up one and the old top row lands at the
    ''' bottom.
    ''' </summary>
    Public Sub ShiftUD(ByVal n As Integer)

        Dim x0, x1, y0, y1 As Integer

        If nRowCount <= 1 Then Exit Sub

        'アクティブセル範囲を取得する
        GetRange(x0, y0, x1, y1, False)
        If y0 = y1 Then Exit Sub

        Dim dh As Integer = y1 - y0
        Dim nn As Integer = dh + 1
        ' Shifts of the full row count or more are rejected with a message, so n ends up in the
        ' range 0 to nn - 1.
        If Math.Abs(n) >= nn Then
            GMsgBox("選択された行数より大きいシフトはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        ElseIf n < 0 Then
            ' A negative shift becomes the equivalent forward rotation. For example, n = -1 with
            ' nn = 4 becomes 3, which moves every row down one and wraps the bottom row to the
            ' top.
            n = n + nn
        End If

        If bTextMode Then
            For x = x0 To x1
                Dim data() As String
                Dim af() As Short
                Dim algn() As Short
                ReDim data(dh)
                ReDim af(dh)
                ReDim algn(dh)
                For y = 0 To dh
                    data(y) = dt(x, y0 + y)
                    af(y) = de(x, y0 + y)
                    algn(y) = dAlign(x, y0 + y)
                Next y
                For y = 0 To dh
                    ' Reads come only from the buffer, so the rotation never reads a row it has
                    ' already overwritten.
                    dt(x, y0 + y) = data((y + n) Mod nn)
                    de(x, y0 + y) = af((y + n) Mod nn)
                    dAlign(x, y0 + y) = algn((y + n) Mod nn)
                Next y
            Next x
            If bTableMode Then
                For x = x0 To x1
                    Dim color(), fmt() As String
                    Dim bold(), italic() As Boolean
                    ReDim color(dh)
                    ReDim fmt(dh)
                    ReDim bold(dh)
                    ReDim italic(dh)
                    For y = 0 To dh
                        color(y) = dColor(x, y0 + y)
                        fmt(y) = dFormat(x, y0 + y)
                        bold(y) = dBold(x, y0 + y)
                        italic(y) = dItalic(x, y0 + y)
                    Next y
                    For y = 0 To dh
                        dColor(x, y0 + y) = color((y + n) Mod nn)
                        dFormat(x, y0 + y) = fmt((y + n) Mod nn)
                        dBold(x, y0 + y) = bold((y + n) Mod nn)
                        dItalic(x, y0 + y) = italic((y + n) Mod nn)
                    Next y
                Next x
            End If
        Else
            For x = x0 To x1
                Dim val() As Single
                Dim af() As Short
                ReDim val(dh)
                ReDim af(dh)
                For y = 0 To dh
                    val(y) = dv(x, y0 + y)
                    af(y) = de(x, y0 + y)
                Next y
                For y = 0 To dh
                    dv(x, y0 + y) = val((y + n) Mod nn)
                    de(x, y0 + y) = af((y + n) Mod nn)
                Next y
            Next x
        End If

        UpdateSheet()

    End Sub

    ''' <summary>
    ''' Mirrors the selected columns left to right within each selected row. Any run-time error in
    ''' this routine is ignored, and execution resumes at the next statement.
    ''' </summary>
    Public Sub ReverseLR()

        Dim x0, x1, y0, y1, y As Integer
        On Error Resume Next

        If nColCount <= 1 Then Exit Sub

        'アクティブセル範囲を取得する
        GetRange(x0, y0, x1, y1, False)
        ' A single-column selection is its own mirror image.
        If x0 = x1 Then Exit Sub

        Dim dw As Integer = x1 - x0

        ' Text mode reverses dt, de and dAlign together, one row at a time.
        If bTextMode Then
            For y = y0 To y1
                Dim data() As String
                Dim af() As Short
                Dim algn() As Short
                ReDim data(dw)
                ReDim af(dw)
                ReDim algn(dw)
                For x = 0 To dw
                    data(x) = dt(x0 + x, y)
                    af(x) = de(x0 + x, y)
                    algn(x) = dAlign(x0 + x, y)
                Next x
                For x = 0 To dw
                    dt(x0 + x, y) = data(dw - x)
                    de(x0 + x, y) = af(dw - x)
                    dAlign(x0 + x, y) = algn(dw - x)
                Next x
            Next y
            ' Table-mode formatting is mirrored in a second pass. dAlign was already reversed in
            ' the text pass above.
            If bTableMode Then
                For y = y0 To y1
                    Dim color(), fmt() As String
                    Dim bold() As Boolean, algn() As Short, italic() As Boolean
                    ReDim color(dw)
                    ReDim fmt(dw)
                    ReDim bold(dw)
                    ReDim algn(dw)
                    ReDim italic(dw)
                    For x = 0 To dw
                        color(x) = dColor(x0 + x, y)
                        fmt(x) = dFormat(x0 + x, y)
                        bold(x) = dBold(x0 + x, y)
                        italic(x) = dItalic(x0 + x, y)
                    Next x
                    For x = 0 To dw
                        dColor(x0 + x, y) = color(dw - x)
                        dFormat(x0 + x, y) = fmt(dw - x)
                        dBold(x0 + x, y) = bold(dw - x)
                        dItalic(x0 + x, y) = italic(dw - x)
                    Next x
                Next y
            End If
        Else
            ' Numeric mode mirrors only dv and de.
            For y = y0 To y1
                Dim val() As Single
                Dim af() As Short
                ReDim val(dw)
                ReDim af(dw)
                For x = 0 To dw
                    val(x) = dv(x0 + x, y)
                    af(x) = de(x0 + x, y)
                Next x
                For x = 0 To dw
                    dv(x0 + x, y) = val(dw - x)
                    de(x0 + x, y) = af(dw - x)
                Next x
            Next y
        End If

        UpdateSheet()

    End Sub

    ''' <summary>
    ''' Rotates the selected columns by n with wraparound, the same way ShiftUD rotates rows. Column
    ''' offset x receives old offset (x + n) Mod nn, so a positive n moves contents left.
    ''' </summary>
    Public Sub ShiftLR(ByVal n As Integer)

        Dim x0, x1, y0, y1 As Integer
        On Error Resume Next

        If nColCount <= 1 Then Exit Sub

        'アクティブセル範囲を取得する
        GetRange(x0, y0, x1, y1, False)
        If x0 = x1 Then Exit Sub

        Dim dw As Integer = x1 - x0
        Dim nn As Integer = dw + 1
        ' The shift must be smaller than the number of selected columns. Negative values are
        ' normalised, so -1 across 5 columns becomes 4.
        If Math.Abs(n) >= nn Then
            GMsgBox("選択された列数より大きいシフトはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        ElseIf n < 0 Then
            n = n + nn
        End If

        If bTextMode Then
            For y = y0 To y1
                Dim data() As String
                Dim af() As Short
                Dim algn() As Short
                ReDim data(dw)
                ReDim af(dw)
                ReDim algn(dw)
                For x = 0 To dw
                    data(x) = dt(x0 + x, y)
                    af(x) = de(x0 + x, y)
                    algn(x) = dAlign(x0 + x, y)
                Next x
                For x = 0 To dw
                    dt(x0 + x, y) = data((x + n) Mod nn)
                    de(x0 + x, y) = af((x + n) Mod nn)
                    dAlign(x0 + x, y) = algn((x + n) Mod nn)
                Next x
            Next y
            If bTableMode Then
                For y = y0 To y1
                    Dim color(), fmt() As String
                    Dim bold() As Boolean, algn() As Short, italic() As Boolean
                    ReDim color(dw)
                    ReDim fmt(dw)
                    ReDim bold(dw)
                    ReDim algn(dw)
                    ReDim italic(dw)
                    For x = 0 To dw
                        color(x) = dColor(x0 + x, y)
                        fmt(x) = dFormat(x0 + x, y)
                        bold(x) = dBold(x0 + x, y)
                        italic(x) = dItalic(x0 + x, y)
                    Next x
                    For x = 0 To dw
                        dColor(x0 + x, y) = color((x + n) Mod nn)
                        dFormat(x0 + x, y) = fmt((x + n) Mod nn)
                        dBold(x0 + x, y) = bold((x + n) Mod nn)
                        dItalic(x0 + x, y) = italic((x + n) Mod nn)
                    Next x
                Next y
            End If
        Else
            For y = y0 To y1
                Dim val() As Single
                Dim af() As Short
                ReDim val(dw)
                ReDim af(dw)
                For x = 0 To dw
                    val(x) = dv(x0 + x, y)
                    af(x) = de(x0 + x, y)
                Next x
                For x = 0 To dw
                    dv(x0 + x, y) = val((x + n) Mod nn)
                    de(x0 + x, y) = af((x + n) Mod nn)
                Next x
            Next y
        End If

        UpdateSheet()

    End Sub

    ''' <summary>
    ''' Marks formula entry when the text begins with "=" and nothing is selected. The F2 handler
    ''' and Close read and clear bEnterEqu.
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Text1.TextChanged
        '数式
        If VB.Left(Text1.Text, 1) = "=" And Text1.SelectionLength = 0 Then
            bEnterEqu = True
        End If
    End Sub

    ''' <summary>
    ''' The callers treat the result as 0 = fill down, 1 = fill right and 2 = leave the input as
    ''' typed, matching the order of the labels. nFillChoice is passed through to ChooseBox2.
    ''' </summary>
    Private Function ChooseFill() As Integer
        ChooseFill = ChooseBox2(nFillChoice, "フィル", "下方向にフィル(&D)", "右方向にフィル(&R)", "そのまま入力(ESC)#")
    End Function

    ''' <summary>
    ''' Decides which keys the edit box keeps and which go to the sheet's own OnKeyDown. Any key
    ''' whose KeyCode is set to 0 is suppressed in the box at the end.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Text1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier bits of KeyData sit above bit 16, so after this division 1 means Shift, 2
        ' means Ctrl and 4 means Alt.
        Dim shift As Short = eventArgs.KeyData \ &H10000
        Dim MotoChar As String
        Dim iChar As Integer

        Select Case KeyCode

            ' Up and Down always go to the sheet. The first such press saves the edit text and
            ' caret and resets the absolute-reference mode, and later presses keep that saved
            ' state.
            Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down
                If VB.Len(sEnterEqu) = 0 Then
                    sEnterEqu = Text1.Text
                    iEnterEqu = Text1.SelectionStart
                    nAbsoluteRef = 0
                End If
                bTextKeyDown = True
                MyBase.OnKeyDown(eventArgs)
                KeyCode = 0

            Case System.Windows.Forms.Keys.Enter
                ' When fill commands are enabled, text containing semicolons but no braces is
                ' treated as a fill request. "1;2;9" gives start, step and last for the numeric
                ' overload. "5;3" or "5;" gives a start and a single integer for the other
                ' overload.
                If pubFillCommand = True Then
                    MotoChar = Text1.Text
                    iChar = InStr(MotoChar, ";")
                    If iChar > 0 Then
                        If InStr(MotoChar, "{") = 0 And InStr(MotoChar, "}") = 0 Then
                            ' A numeric start is needed for the three-part form. A fourth part, as
                            ' in "1;2;3;4", makes the whole request ignored.
                            If IsNumeric(VB.Left(MotoChar, iChar - 1)) Then
                                Dim iEqu As Integer
                                iEqu = InStr(iChar + 1, MotoChar, ";")
                                If iEqu > 0 Then
                                    Dim dStart, dChange, dLast As Single
                                    If InStr(iEqu + 1, MotoChar, ";") = 0 Then
                                        ' Each part goes through Eval, so expressions are accepted
                                        ' and only the real part of the result is used.
                                        dStart = Eval(VB.Left(MotoChar, iChar - 1)).Real
                                        dChange = Eval(Mid(MotoChar, iChar + 1, iEqu - iChar - 1)).Real
                                        dLast = Eval(Mid(MotoChar, iEqu + 1)).Real
                                        iChar = ChooseFill()
                                        Select Case iChar
                                            Case 2
                                                '書き込まない
                                            Case 0
                                                If Not FillDown(dStart, dChange, dLast) Then Exit Select
                                                ' After a successful fill, the edit box is reset to
                                                ' the start value so that Enter commits it to the
                                                ' current cell.
                                                Text1.Text = dStart
                                            Case 1
                                                If Not FillRight(dStart, dChange, dLast) Then Exit Select
                                                Text1.Text = dStart
                                        End Select
                                    End If
                                Else
                                    Dim dStart As String
                                    Dim dChange As Single
                                    dStart = VB.Left(MotoChar, iChar - 1)
                                    ' A trailing semicolon with nothing after it is passed as -1.
                                    If VB.Right(MotoChar, 1) = ";" Then
                                        dChange = -1
                                    Else
                                        dChange = Eval(Mid(MotoChar, iChar + 1)).Real
                                    End If
                                    iChar = ChooseFill()
                                    Select Case iChar
                                        Case 2
                                            '書き込まない
                                        Case 0
                                            If Not FillDown(dStart, CInt(dChange)) Then Exit Select
                                            Text1.Text = dStart
                                        Case 1
                                            If Not FillRight(dStart, CInt(dChange)) Then Exit Select
                                            Text1.Text = dStart
                                    End Select
                                End If
                            Else
                                ' Text that is not numeric before the first semicolon is handled
                                ' only in the one-semicolon form. The selection is first collapsed
                                ' to the entry cell so the fill starts there.
                                Dim iEqu As Integer
                                iEqu = InStr(iChar + 1, MotoChar, ";")
                                If iEqu = 0 Then
                                    nSelX = nEnterX
                                    nSelStartX = nEnterX
                                    nSelEndX = nEnterX
                                    nSelY = nEnterY
                                    nSelStartY = nEnterY
                                    nSelEndY = nEnterY
                                    Dim dStart As String
                                    Dim dChange As Single
                                    dStart = VB.Left(MotoChar, iChar - 1)
                                    If VB.Right(MotoChar, 1) = ";" Then
                                        dChange = -1
                                    Else
                                        dChange = Eval(Mid(MotoChar, iChar + 1)).Real
                                    End If
                                    ' The flag makes the Enter and Leave handlers ignore the focus
                                    ' change caused by the choice dialog, so the editor is not
                                    ' closed while it is open.
                                    bKeepTextFocus = True
                                    Select Case ChooseFill()
                                        Case 2
                                            '書き込まない
                                        Case 0
                                            If Not FillDown(dStart, CInt(dChange)) Then Exit Select
                                            Text1.Text = dStart
                                        Case 1
                                            If Not FillRight(dStart, CInt(dChange)) Then Exit Select
                                            Text1.Text = dStart
                                    End Select
                                    bKeepTextFocus = False
                                End If
                            End If
                        End If
                    End If
                End If

                ' Ctrl+Enter writes the edit text into every cell of a multi-cell selection. The
                ' default indexed property takes the row first, then the column.
                If shift And 2 Then
                    If nSelStartX <> nSelEndX Or nSelStartY <> nSelEndY Then
                        For ix = nSelStartX To nSelEndX
                            For iy = nSelStartY To nSelEndY
                                Me(iy, ix) = Text1.Text
                            Next iy
                        Next ix
                    End If
                    ' bPreventMove is raised only for the duration of the forwarded OnKeyDown call
                    ' and is cleared straight after.
                    bPreventMove = True
                End If
                MyBase.OnKeyDown(eventArgs)
                bPreventMove = False

                KeyCode = 0

            ' Right goes to the sheet only when the caret is at the end with no selection. Once a
            ' reference is being picked, every Right press goes to the sheet.
            Case System.Windows.Forms.Keys.Right
                If VB.Len(sEnterEqu) = 0 Then
                    If Text1.SelectionStart = Text1.TextLength And Text1.SelectionLength = 0 Then
                        If VB.Len(sEnterEqu) = 0 Then
                            sEnterEqu = Text1.Text
                            iEnterEqu = Text1.SelectionStart
                            nAbsoluteRef = 0
                        End If
                        bTextKeyDown = True
                        MyBase.OnKeyDown(eventArgs)
                        KeyCode = 0
                    End If
                Else
                    MyBase.OnKeyDown(eventArgs)
                    KeyCode = 0
                End If

            Case System.Windows.Forms.Keys.Left
                If VB.Len(sEnterEqu) = 0 Then
                    ' Left at the very start of the text goes to the sheet and saves caret 0.
                    ' Unlike the other arrow paths, this one does not set bTextKeyDown.
                    If Text1.SelectionStart = 0 And Text1.SelectionLength = 0 Then
                        If VB.Len(sEnterEqu) = 0 Then
                            sEnterEqu = Text1.Text
                            iEnterEqu = 0
                            nAbsoluteRef = 0
                        End If
                        MyBase.OnKeyDown(eventArgs)
                        KeyCode = 0
                    ElseIf shift And 2 Then
                        If VB.Len(sEnterEqu) = 0 Then
                            sEnterEqu = Text1.Text
                            iEnterEqu = Text1.SelectionStart
                            nAbsoluteRef = 0
                        End If
                        bTextKeyDown = True
                        MyBase.OnKeyDown(eventArgs)
                        KeyCode = 0
                    End If
                Else
                    MyBase.OnKeyDown(eventArgs)
                    KeyCode = 0
                End If

            Case System.Windows.Forms.Keys.F4
                ' Cycles nAbsoluteRef through 0, 1, 2, 3 and back to 0. KeyCode is not cleared, so
                ' the box still receives F4.
                nAbsoluteRef = (nAbsoluteRef + 1) Mod 4
                UpdateSheet()

            Case System.Windows.Forms.Keys.F2
                KeyCode = 0
                ' Close exits early while this flag is set, so the focus loss caused by the input
                ' box does not commit the cell.
                bF2Editing = True
                ' The current text is evaluated at the entry cell, and the result is shown as the
                ' previous result in the prompt.
                MotoChar = CellEval(Text1.Text, nEnterX, nEnterY, 0)
                MotoChar = GInputBox(Nothing, "直前の計算結果<BR>" & MotoChar & "<BR 2>新しい数式を入力してください。", "", Text1.Text, "", "", False)
                ' An empty reply leaves the edit text and the cell untouched.
                If MotoChar <> "" Then
                    Text1.Text = MotoChar
                    Text1.SelectionStart = Len(MotoChar)
                    ' During formula entry, the selection snaps back to the entry cell before that
                    ' cell is updated. Otherwise the end of the selection is updated.
                    If bEnterEqu Then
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
                End If
                bF2Editing = False
        End Select

        ' SuppressKeyPress also stops the matching KeyPress event, so handled keys never reach the
        ' box as characters.
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True

    End Sub

    ''' <summary>
    ''' Escape and Enter are routed to the sheet's own KeyPress handler. The first character of
    ''' ConvertFrom is replaced by the ConvertTo text as it is typed.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        Dim iAscCFrom As Short
        If VB.Len(ConvertFrom) > 0 Then iAscCFrom = VB.Asc(ConvertFrom)
        Select Case KeyAscii
            ' The Keys values for Escape and Enter equal their character codes, 27 and 13, so they
            ' can be compared with KeyAscii.
            Case System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.Enter
                Call XSheet_KeyPress(Me, New System.Windows.Forms.KeyPressEventArgs(Chr(KeyAscii)))
                KeyAscii = 0
            Case Else
                If KeyAscii = iAscCFrom Then
                    Text1.SelectedText = ConvertTo
                    KeyAscii = 0
                End If
        End Select

        ' Any printable character typed ends reference picking by clearing the saved text.
        ' Swallowed keys become Chr(0), which is below a space, so they keep it.
        If VB.Chr(KeyAscii) >= " " Then sEnterEqu = ""
        eventArgs.KeyChar = VB.Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected block to the cell under the drag outline Shape1, or copies it if Ctrl is
    ''' held. The whole source is buffered and, on a move, cleared before any target cell is
    ''' written, so overlapping source and target ranges come out correctly.
    ''' </summary>
    Private Sub DragEnd()
        Dim toX As Integer
        Dim toY As Integer
        Dim X2, Y2, X3, Y3 As Integer
        Dim Ctrl As Boolean
        Dim xx, yy As Integer
        Dim x, y As Integer
        Dim cx, cy As Integer
        Dim bExist As Boolean

        ' Adding a third of a cell snaps to the nearer column. With nCellWidth 60 and nIndexWidth
        ' 40, a Left of 130 gives Int(110 / 60) = 1, and a Left of 150 gives Int(130 / 60) = 2,
        ' added to nColLeft.
        toX = CInt(nColLeft + Int((Shape1.Left + nCellWidth / 3 - nIndexWidth) / nCellWidth))
        ' One cell height is subtracted here, where the column formula subtracts nIndexWidth.
        toY = CInt(nRowTop + Int((Shape1.Top + nCellHeight / 3 - nCellHeight) / nCellHeight))
        ' GetAsyncKeyState returns a negative value while the key is down. Ctrl therefore decides
        ' copy versus move at the moment of the drop.
        Ctrl = GetAsyncKeyState(System.Windows.Forms.Keys.ControlKey) < 0
        GetRange(X2, Y2, X3, Y3, False)
        cx = X3 - X2
        cy = Y3 - Y2
        ' The whole target block, not only its top-left corner, must fit inside the sheet.
        If (toX < 0 Or toX + cx >= nColCount Or toY < 0 Or toY + cy >= nRowCount) Then
            GMsgBox("ドラッグ先がテーブルの範囲外です。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        If bTextMode Then

            For yy = 0 To cy
                y = toY + yy
                For xx = 0 To cx
                    x = toX + xx
                    ' In text mode, a target cell counts as occupied only if its state is not
                    ' EMPTY_U and its text is non-empty. The check also covers target cells that
                    ' lie inside the source.
                    If Me.de(x, y) <> CellState.EMPTY_U AndAlso VB.Len(Me.dt(x, y)) <> 0 Then
                        bExist = True
                        Exit For
                    End If
                Next
                If bExist Then Exit For
            Next
            If bExist Then
                If GMsgBox("ドラッグ先のセルを上書きします。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            End If

            ' The algn buffer carries the de state values, not alignment.
            Dim data(,) As String
            Dim algn(,) As Short
            ReDim data(cx, cy)
            ReDim algn(cx, cy)
            For yy = 0 To cy
                y = Y2 + yy
                For xx = 0 To cx
                    x = X2 + xx
                    data(xx, yy) = Me.dt(x, y)
                    algn(xx, yy) = Me.de(x, y)
                    ' A move empties the source cell. A copy leaves it as it is.
                    If Not Ctrl Then
                        Me.dt(x, y) = ""
                        Me.de(x, y) = CellState.EMPTY_U
                    End If
                Next
            Next
            For yy = 0 To cy
                y = toY + yy
                For xx = 0 To cx
                    x = toX + xx
                    Me.dt(x, y) = data(xx, yy)
                    Me.de(x, y) = algn(xx, yy)
                Next
            Next
            ' In table mode, the color buffer carries the dAlign values and col carries dColor.
            If bTableMode Then
                Dim color(,) As Short
                Dim bold(,) As Boolean
                Dim italic(,) As Boolean
                Dim col(,) As String
                Dim fmt(,) As String
                ReDim color(cx, cy)
                ReDim bold(cx, cy)
                ReDim italic(cx, cy)
                ReDim col(cx, cy)
                ReDim fmt(cx, cy)
                For yy = 0 To cy
                    y = Y2 + yy
                    For xx = 0 To cx
                        x = X2 + xx
                        color(xx, yy) = Me.dAlign(x, y)
                        bold(xx, yy) = Me.dBold(x, y)
                        italic(xx, yy) = Me.dItalic(x, y)
                        col(xx, yy) = Me.dColor(x, y)
                        fmt(xx, yy) = Me.dFormat(x, y)
                        If Not Ctrl Then
                            Me.dAlign(x, y) = 0
                            Me.dBold(x, y) = False
                            Me.dItalic(x, y) = False
                            Me.dColor(x, y) = ""
                            Me.dFormat(x, y) = ""
                        End If
                    Next
                Next
                For yy = 0 To cy
                    y = toY + yy
                    For xx = 0 To cx
                        x = toX + xx
                        Me.dAlign(x, y) = color(xx, yy)
                        Me.dBold(x, y) = bold(xx, yy)
                        Me.dItalic(x, y) = italic(xx, yy)
                        Me.dColor(x, y) = col(xx, yy)
                        Me.dFormat(x, y) = fmt(xx, yy)
                    Next
                Next
            End If

        Else

            For yy = 0 To cy
                y = toY + yy
                For xx = 0 To cx
                    x = toX + xx
                    ' In numeric mode, any state other than EMPTY_U counts as occupied.
                    If Me.de(x, y) <> CellState.EMPTY_U Then
                        bExist = True
                        Exit For
                    End If
                Next
                If bExist Then Exit For
            Next
            If bExist Then
                If GMsgBox("ドラッグ先のセルを上書きします。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            End If

            Dim data(,) As Single
            Dim algn(,) As Short
            ReDim data(cx, cy)
            ReDim algn(cx, cy)
            For yy = 0 To cy
                y = Y2 + yy
                For xx = 0 To cx
                    x = X2 + xx
                    data(xx, yy) = Me.dv(x, y)
                    algn(xx, yy) = Me.de(x, y)
                    If Not Ctrl Then
                        Me.dv(x, y) = 0
                        Me.de(x, y) = CellState.EMPTY_U
                    End If
                Next
            Next
            For yy = 0 To cy
                y = toY + yy
                For xx = 0 To cx
                    x = toX + xx
                    Me.dv(x, y) = data(xx, yy)
                    Me.de(x, y) = algn(xx, yy)
                Next
            Next

        End If

        ' The selection follows the block to its new place. nSelX and nSelY are not changed.
        nSelStartX = toX : nSelStartY = toY : nSelEndX = toX + cx : nSelEndY = toY + cy
        UpdateSheet()

    End Sub

    Private Sub Text1_MouseMove(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles Text1.MouseMove
        ' The pointer over the edit box is reset to the default arrow.
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub XSheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A click repaints only when the control did not already have focus.
        If Not bFocus Then
            bFocus = True
            UpdateSheet()
        End If

    End Sub

    Private Sub XSheet_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Enter
        ' While a fill dialog holds the focus change, the Enter event is ignored.
        If bKeepTextFocus Then Exit Sub
        bBeginEdit = False
        bFocus = True

        ' Focus gained by mouse skips the repaint here. bFocusByMouse is reset so the next
        ' keyboard entry repaints.
        If Not bFocusByMouse Then UpdateSheet()
        bFocusByMouse = False
    End Sub

    Private Sub XSheet_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Leave

        If bKeepTextFocus Then Exit Sub
        ' Leaving the control commits the edit through Close, unless a fill dialog is open.
        Call Me.Close()

    End Sub

    ''' <summary>
    ''' Commits the cell at nSelX, nSelY, drops focus and repaints. bEnterEqu is cleared before the
    ''' F2 check, so it is cleared even when the F2 input box is open.
    ''' </summary>
    Public Overloads Sub Close()
        bEnterEqu = False
        If bF2Editing Then Exit Sub
        UpdateCell(nSelX, nSelY, False)
        bFocus = False

        UpdateSheet()

    End Sub

    ''' <summary>
    ''' Sets the scroll ranges from the current column and row counts. One SCROLLINFO is reused for
    ''' both bars, with only nMax changed between the calls.
    ''' </summary>
    Private Sub SetScrolls()
        Dim si As SCROLLINFO

        ' The Win32 call needs cbSize set to the structure's size.
        si.cbSize = Len(si)
        si.fMask = 9

        si.nMin = 0
        ' The first bar's range is 0 to the column count. The call below uses the same structure
        ' with the row count.
        si.nMax = nColCount
        If (si.nPos > si.nMax) Then si.nPos = si.nMax
        SetScrollInfo(Me.Handle.ToInt32, 0, si, 1)

        si.nMin = 0
        si.nMax = nRowCount
        If (si.nPos > si.nMax) Then si.nPos = si.nMax
        SetScrollInfo(Me.Handle.ToInt32, 1, si, 1)

    End Sub

End Class
