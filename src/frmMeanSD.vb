''' <summary>
''' A dialog for choosing how means are plotted: five mode radio buttons are collected into optMode
''' for index-based access, a combo box chooses the error-bar direction, and the error-bar and fill
''' check boxes exclude each other. The colour button is enabled only while fill is checked, and F1
''' and the Help button open the same help topic.
''' </summary>
Public Class frmMeanSD

    Public Centered As Boolean
    Public optMode(4) As RadioButton
    Private Sub frmMeanSD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "meansd", "")
            e.Handled = True
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "meansd", "")
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        With cmbErrorBar
            .Items.Add("上方向")
            .Items.Add("下方向")
            .Items.Add("上下方向")
            ' Index 2 is the third entry, so both directions are selected by default.
            .SelectedIndex = 2
        End With
        ' The order of these assignments fixes the index each mode has in optMode.
        optMode(0) = optMode_Mean
        optMode(1) = optMode_MeanSD
        optMode(2) = optMode_MeanSDn
        optMode(3) = optMode_MeanSE
        optMode(4) = optMode_MeanCI
    End Sub

    Private Sub chkErrorBar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkErrorBar.CheckedChanged
        If chkErrorBar.Checked Then
            chkFill.Checked = False
            ColorButton1.Enabled = False
        End If
    End Sub

    Private Sub chkFill_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFill.CheckedChanged
        If chkFill.Checked Then
            chkErrorBar.Checked = False
        End If
        ColorButton1.Enabled = chkFill.Checked
    End Sub
End Class
