''' <summary>
''' Form that makes F1 act as its help button, which calls ShowHelp with the "multipagecopy" topic.
''' </summary>
Public Class frmMultiCopy
    Public Centered As Boolean

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "multipagecopy", "")
    End Sub

    Private Sub frmMultiCopy_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Me.cmdHelp.PerformClick()
            ' Marks F1 as handled so no other handler processes it after the help click.
            e.Handled = True
        End If
    End Sub
End Class
