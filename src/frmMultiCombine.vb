''' <summary>
''' Event handlers for the multi-combine dialog: help opens from the button or F1, the line-group
''' option enables the vertex-marker box, and the pages box drives a live page count.
''' </summary>
Public Class frmMultiCombine

    Public Centered As Boolean

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call ShowHelp(0, "multicombine", "")
    End Sub

    Private Sub optLineGroup_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLineGroup_1.CheckedChanged
        chkVertexMarker.Enabled = optLineGroup_1.Checked
    End Sub

    Private Sub frmMultiCombine_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' F1 reuses the help button's click so both open the same topic.
            cmdHelp.PerformClick()
            e.Handled = True
        End If
    End Sub

    Private Sub txtPages_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPages.TextChanged
        Dim stNum As String = "合計ページ数:"
        Dim stPages As String
        stPages = Trim(txtPages.Text)
        If Len(stPages) > 0 Then
            stPages = AnalyzePage(stPages)
            ' Blank input or an AnalyzePage result of two characters or fewer leaves only the
            ' prefix; otherwise Mid drops the first and last characters, so ",1,2,3," becomes
            ' "1,2,3", splits into three items and shows 3.
            If Len(stPages) > 2 Then
                stPages = Mid(stPages, 2, Len(stPages) - 2)
                Dim stPage() As String
                stPage = Split(stPages, ",")
                stNum = stNum & " " & UBound(stPage) + 1
            End If
        End If
        lblNumPages.Text = stNum
    End Sub
End Class
