''' <summary>
''' Dialog that offers line widths from 0.5 to 5 and two checkboxes for the polyline and the data
''' points. OK is refused unless at least one box is checked, and F1 opens the same help topic as
''' the Help button.
''' </summary>
Public Class frmPasteLine

    ''' <summary>
    ''' 中央座標に貼る場合にTrue
    ''' </summary>
    Public Centered As Boolean

    Private Sub frmPasteLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        With cmbWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            For i As Integer = 2 To 5
                .Items.Add(CStr(i))
            Next
            ' Index 1 is the "1" entry, so the default width is 1.
            .SelectedIndex = 1
        End With
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not (chkLine.Checked Or chkData.Checked) Then
            '折れ線とデータ点のチェックをともに「なし」にしたらエラー 
            GMsgBox("折れ線とデータ点のいずれかはチェックする必要があります。", MsgBoxStyle.Information, "", Nothing, 0)
            ' Resetting the result to None keeps the dialog open so the user can correct the
            ' checkboxes.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        '「ヘルプ」ボタンのクリック
        ShowHelp(Me.Handle.ToInt32, "multipleaxes", "")
    End Sub

    Private Sub frmPasteLine_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            'F1キーは「ヘルプ」ボタンと同じ動作にする
            cmdHelp.PerformClick()
            ' Marks F1 as consumed so it is not processed further.
            e.Handled = True
        End If
    End Sub
End Class
