''' <summary>
''' A dialog that edits a curved-text specification held in one string: option letters, a
''' two-backslash separator, then the text itself. Init parses an existing specification into the
''' alignment and spread radio buttons, the remove checkbox and the text box. cmdOK_Click rebuilds
''' the string and returns it through txtString.Tag with DialogResult OK. Clicking a spread option
''' calls SetEnabled, which applies the same enable rule Init applies after loading.
''' </summary>
Public Class frmCurvedString
    Public Centered As Boolean
    Public HelpString As String

    Private Sub frmCurvedString_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, HelpString, "")
            e.Handled = True
        End If
    End Sub

    Private Sub optAlign_0_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optAlign_0.Paint
        DrawButtonImage(e, My.Resources.STR_TOP, Color.White, optAlign_0)
    End Sub

    Private Sub optAlign_1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optAlign_1.Paint
        DrawButtonImage(e, My.Resources.STR_BOTTOM, Color.White, optAlign_1)
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        txtString.Text = ""
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Blank or whitespace-only text leaves Tag empty, but the dialog still closes with OK.
        If Len(Trim(txtString.Text)) > 0 Then
            Dim sTag As String

            sTag = "Z"
            If optAlign_0.Checked Then sTag = sTag & "B"
            If optAlign_1.Checked Then sTag = sTag & "T"
            ' The middle option appends "BM", so its prefix also contains B; Init relies on
            ' testing M after B.
            If optAlign_2.Checked Then sTag = sTag & "BM"
            If optSpread_0.Checked Then sTag = sTag & "C"
            If optSpread_1.Checked Then sTag = sTag & "W"
            If optSpread_2.Checked Then sTag = sTag & "S"
            If optSpread_3.Checked Then sTag = sTag & "E"
            If chkRemove.Checked Then sTag = sTag & "R"

            ' VB strings do not escape backslashes, so the separator is two characters. For
            ' example, top alignment with "W" spread gives "ZTW\\Hello", and the text is stored
            ' untrimmed.
            txtString.Tag = sTag & "\\" & txtString.Text
        Else
            txtString.Tag = ""
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Public Sub Init(ByVal s As String)
        If Len(s) > 0 Then
            Dim n As Integer
            ' For "ZBC\\Hello", n is 4, the prefix is "ZBC" and Mid from position 6 yields
            ' "Hello".
            n = InStr(s, "\\")
            If n > 0 Then
                Dim t As String
                t = Microsoft.VisualBasic.Left(s, n - 1)

                If InStr(t, "B") > 0 Then optAlign_0.Checked = True
                If InStr(t, "T") > 0 Then optAlign_1.Checked = True
                ' For a "BM" prefix, B is set first and M is set last, so the middle option ends
                ' up selected.
                If InStr(t, "M") > 0 Then optAlign_2.Checked = True
                If InStr(t, "C") > 0 Then optSpread_0.Checked = True
                If InStr(t, "W") > 0 Then optSpread_1.Checked = True
                If InStr(t, "S") > 0 Then optSpread_2.Checked = True
                If InStr(t, "E") > 0 Then optSpread_3.Checked = True
                chkRemove.Checked = (InStr(t, "R") > 0)
                txtString.Text = Mid(s, n + 2)
            Else
                ' If there is no separator, the whole string becomes the text and the option
                ' controls keep their current states.
                txtString.Text = s
            End If
        Else
            optAlign_0.Checked = True
            optSpread_0.Checked = True
            txtString.Text = ""
        End If

        ' This matches SetEnabled: "W" spread (index 1) disables spacing, and "S" spread (index 2)
        ' disables the remove checkbox.
        txtSpacing.Enabled = Not optSpread_1.Checked
        lblSpacing.Enabled = Not optSpread_1.Checked
        chkRemove.Enabled = Not optSpread_2.Checked
    End Sub

    Private Sub SetEnabled(ByVal nIndex As Integer)
        txtSpacing.Enabled = (nIndex <> 1)
        lblSpacing.Enabled = (nIndex <> 1)
        chkRemove.Enabled = (nIndex <> 2)
    End Sub

    Private Sub optSpread_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpread_0.Click
        SetEnabled(0)
    End Sub

    Private Sub optSpread_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpread_1.Click
        SetEnabled(1)
    End Sub

    Private Sub optSpread_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpread_2.Click
        SetEnabled(2)
    End Sub

    Private Sub optSpread_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpread_3.Click
        SetEnabled(3)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, HelpString, "")
    End Sub

    Private Sub frmCurvedString_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetToolTips(Me, ToolTip1)
    End Sub

    Private Sub optAlign_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optAlign_2.Paint
        DrawButtonImage(e, My.Resources.STR_MIDDLE, Color.White, optAlign_2)
    End Sub
End Class
