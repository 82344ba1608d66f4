''' <summary>
''' Displays a text log that callers append lines to with Add and empty with Clear, with the text
''' box resized to fill the form. A context menu offers editing and can send the whole text to a new
''' Notepad window through the clipboard. When the form closes, its text is kept in InfoText, and F5
''' is forwarded to frmMain.AlphaHide.
''' </summary>
Public Class frmInfoText

    Public Centered As Boolean
    Public InfoText As String

    Private Declare Sub Sleep Lib "kernel32" (ByVal n As Integer)
    Private Declare Function GetForeGroundWindow Lib "user32" () As Integer
    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Int32, ByVal dwInfoPt As Int32)
    Private Const KEYEVENTF_KEYUP As Int32 = &H2

    Public Sub Clear()
        TextBox1.Clear()
    End Sub
    Public Sub Add(ByVal t As String)
        TextBox1.Text &= t & vbCrLf
        ' Puts the caret after the newly appended line.
        TextBox1.SelectionStart = TextBox1.TextLength
    End Sub

    Private Sub frmInfoText_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        ' Keeps the text box covering the whole client area; any error raised here is ignored.
        TextBox1.Bounds = ClientRectangle
    End Sub

    Private Sub PMenuCut_Click(sender As Object, e As EventArgs) Handles PMenuCut.Click
        TextBox1.Cut()
    End Sub

    Private Sub PMenuCopy_Click(sender As Object, e As EventArgs) Handles PMenuCopy.Click
        TextBox1.Copy()
    End Sub

    Private Sub PMenuPaste_Click(sender As Object, e As EventArgs) Handles PMenuPaste.Click
        TextBox1.Paste()
    End Sub

    Private Sub PMenuDelete_Click(sender As Object, e As EventArgs) Handles PMenuDelete.Click
        ' Replacing the selection with an empty string deletes it without touching the clipboard,
        ' unlike Cut.
        TextBox1.SelectedText = ""
    End Sub

    Private Sub PMenuNotepad_Click(sender As Object, e As EventArgs) Handles PMenuNotepad.Click
        DoMenuNotepad()
    End Sub
    Private Sub DoMenuNotepad()
        Try
            Dim pid As Integer = Shell("notepad.exe", AppWinStyle.NormalFocus)
            ' Clearing first means an empty text box leaves the clipboard empty, so Notepad
            ' receives nothing.
            Clipboard.Clear()
            If TextBox1.TextLength > 0 Then Clipboard.SetText(TextBox1.Text)
            Application.DoEvents()
            ' Wait until Notepad is ready for input and bring it to the front, because the Ctrl+V below
            ' goes to whatever window is active at that moment.
            System.Diagnostics.Process.GetProcessById(pid).WaitForInputIdle()
            AppActivate(pid)
            SendKeys.Send("^V")
            ' Reached only if every step above succeeded; otherwise the exception is swallowed and
            ' the form stays visible.
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmInfoText_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the text when the form closes so callers can still read it afterwards.
        InfoText = TextBox1.Text
    End Sub

    Private Sub frmInfoText_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            frmMain.AlphaHide()
        End If
    End Sub
End Class
