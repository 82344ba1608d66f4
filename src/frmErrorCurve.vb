''' <summary>
''' Lets the user start DoErrorCurve on the form held in CallingForm, called by name at run time
''' with 0 from Button1 or 1 from Button2.
''' </summary>
Public Class frmErrorCurve
    Public Centered As Boolean
    Public CallingForm As Form
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            CallByName(CallingForm, "DoErrorCurve", CallType.Method, 0)
        Catch ex As Exception
            ' Any failure of that call shows a message asking the user to check the range set for
            ' the parameter chosen in cmbParamName.
            GMsgBox("パラメータ" & cmbParamName.Text & "の設定範囲を確認し" & _
                "てください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            CallByName(CallingForm, "DoErrorCurve", CallType.Method, 1)
        Catch ex As Exception
            Call GMsgBox("パラメータ" & cmbParamName.Text & "の設定範囲を確認し" & _
            "てください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End Try
    End Sub


End Class
