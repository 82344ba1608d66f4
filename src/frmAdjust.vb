Public Class frmAdjust
    Public Centered As Boolean

    ''' <summary>
    ''' Clicking cmdHelp hands ShowHelp the "coordadjust" key, with 0 and an empty string.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "coordadjust", "")
    End Sub
End Class
