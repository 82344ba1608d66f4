''' <summary>
''' The dialogs shown with ShowDialog that end themselves with Hide(), or that turn a user close
''' into Hide(), inherit this form. Mono enables the windows that ShowDialog disabled (the main
''' window) again only in FormClosed, which it raises only for a close with a DialogResult; and it
''' reports the close that a button's DialogResult starts as UserClosing too, which those dialogs
''' cancel. A modal dialog that is hidden has ended (as on Windows), so its close is let through.
''' </summary>
Public Class DialogForm
    Inherits System.Windows.Forms.Form

    ' Setting DialogResult (Cancel when no button gave one) closes a modal dialog under Mono.
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Modal AndAlso Not Visible Then DialogResult = If(DialogResult = DialogResult.None, DialogResult.Cancel, DialogResult)
    End Sub

    ' The dialog that hid itself while closing is hidden, not disposed: its close goes through.
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If Modal AndAlso Not Visible Then e.Cancel = False
    End Sub
End Class
