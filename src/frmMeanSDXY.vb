Public Class frmMeanSDXY
    Public Centered As Boolean
    ''' <summary>
    ''' Declared with upper bound 4, so the array holds five buttons, indexes 0 to 4, which the
    ''' constructor fills.
    ''' </summary>
    Public optMode(4) As RadioButton
    Private Sub frmMeanSDXY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "meansdxy", "")
            ' Marking the key handled stops any further processing of F1 once help is shown.
            e.Handled = True
        End If
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "meansdxy", "")
    End Sub
    Public Sub New()

        ' このメソッド呼び出しはデザイナで必要です。
        InitializeComponent()
        With cmbErrorBar
            .Items.Add("上方向")
            .Items.Add("下方向")
            .Items.Add("上下方向")
            ' Index 2 selects the third item, the both-directions bar, as the default.
            .SelectedIndex = 2
        End With
        With cmbErrorBarX
            .Items.Add("左方向")
            .Items.Add("右方向")
            .Items.Add("左右方向")
            .SelectedIndex = 2
        End With

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        optMode(0) = optMode_Mean
        ' Code that indexes optMode relies on this order, from optMode_Mean at 0 to optMode_MeanCI
        ' at 4.
        optMode(1) = optMode_MeanSD
        optMode(2) = optMode_MeanSDn
        optMode(3) = optMode_MeanSE
        optMode(4) = optMode_MeanCI
    End Sub

End Class
