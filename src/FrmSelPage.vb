''' <summary>
''' Page-selection dialog: the third option enables a page-list box, and OK only closes the dialog
''' once that box holds text.
''' </summary>
Public Class frmSelPage
    Public Centered As Boolean

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        If optPage_2.Checked Then
            ' Whitespace-only input counts as empty; exiting before setting DialogResult keeps the
            ' dialog open.
            If Len(Trim(txtPages.Text)) = 0 Then
                GMsgBox("処理するページをカンマで区切って羅列するか、ページ範囲を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub optPage_0_Click(sender As System.Object, e As System.EventArgs) Handles _
        optPage_0.Click, optPage_1.Click, optPage_2.Click

        ' One handler serves all three options, so the box is disabled whenever either other
        ' option is clicked.
        txtPages.Enabled = sender Is optPage_2
    End Sub
End Class
