''' <summary>
''' Dialog that enables OK only while at least one of four highlight checkboxes is ticked,
''' rechecking on box changes, colour changes and form activation; Apply asks the main form to
''' redraw its border highlighting.
''' </summary>
Public Class frmHilight
    Public Centered As Boolean

    Private Sub chkFundamental_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFundamental.CheckedChanged, chkFunction.CheckedChanged, chkGroup.CheckedChanged, chkNoClipping.CheckedChanged
        CheckChanged()
    End Sub

    Private Sub CheckChanged()
        ' f starts False, so with no box ticked OK is disabled.
        Dim f As Boolean
        ' While hidden nothing is recalculated; the Activated handler brings OK up to date once
        ' shown.
        If Me.Visible Then
            If Me.chkFundamental.Checked Then f = True
            If Me.chkFunction.Checked Then f = True
            If Me.chkGroup.Checked Then f = True
            If Me.chkNoClipping.Checked Then f = True
            Me.cmdOK.Enabled = f
        End If
    End Sub

    Private Sub colFunction_ColorChanged() Handles colFunction.ColorChanged, colFundamental.ColorChanged, colGroup.ColorChanged
        CheckChanged()
    End Sub

    Private Sub frmHilight_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        CheckChanged()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        My.Forms.frmMain.ShowBorderHilight()

    End Sub
End Class
