''' <summary>
''' A calculator window: the Calc button reads the expression typed in txtCalc, passes it to Eval,
''' and writes the result back as a plain real number or as a complex "a + bj" value. Copy, Paste
''' and Clear act on the same text box, mostly through the Api text helpers. A close by the user
''' only hides the form, and F1 opens the calculator help topic.
''' </summary>
Public Class frmCalc
    Public Centered As Boolean

    Private Sub cmdPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPaste.Click
        ApiTextPaste(txtCalc.hWnd)
        txtCalc.Focus()
    End Sub
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' The clipboard text is cleared first, so copying an empty box leaves no earlier text
        ' behind.
        ClearClipboard(ClipboardConstants.Text)
        If Len(txtCalc.Text) > 0 Then Clipboard.SetText(txtCalc.Text)
    End Sub
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        With txtCalc
            ApiTextSelectAll(.hWnd)
            ApiTextDelete(.hWnd)
            .Focus()
        End With
    End Sub
    Private Sub cmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalc.Click
        Dim spos As Integer
        On Error GoTo L0
        Dim buf As Complex
        Dim txt As String
        Dim unit As String
        With txtCalc
            txt = .Text : unit = "j"
            Do
                spos = InStr(spos + 1, txt, "i")
                If spos = 0 Then Exit Do
                ' An "i" counts only right after a digit or dot: "3+2i" switches the unit to "i",
                ' while the "i" in "sin(1)" is skipped.
                If spos <= 1 OrElse InStr("0123456789.", Mid(txt, spos - 1, 1)) <= 0 Then Continue Do
                unit = "i"
                Exit Do
            Loop
            buf = Eval(txt)
            If (buf.Imag = 0.0#) Then
                txt = buf.Real
            ElseIf (buf.Imag > 0.0#) Then
                txt = buf.Real & " + " & buf.Imag & unit
            Else
                ' A negative imaginary part is printed negated after " - ", so 1 and -2 give "1 -
                ' 2j".
                txt = buf.Real & " - " & -buf.Imag & unit
            End If
            ' The box is left as typed unless EvalError() returns 0 and the text is not empty.
            If EvalError() = 0 And Len(txt) > 0 Then
                ApiTextSelectAll(.hWnd)
                ApiTextReplace(.hWnd, txt)
                .Focus()
            End If
        End With
        Exit Sub
' Any runtime error puts its message in the box.
L0:     txtCalc.Text = Err.Description
    End Sub
    Private Sub frmCalc_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ApiTextSelectAll(txtCalc.hWnd)
    End Sub
    Private Sub frmCalc_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close by the user becomes a hide; other close reasons close the form.
        If (e.CloseReason = CloseReason.UserClosing) Then
            e.Cancel = True
            Hide()
        End If
    End Sub
    Private Sub frmCalc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "calculator", "")
            e.Handled = True
        End If
    End Sub
End Class
