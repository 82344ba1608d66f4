''' <summary>
''' Dialog for setting a two-color gradation background and the pages it applies to. A preview in
''' PictureBox1 is repainted whenever a color, direction button, curve type or the gradation
''' checkbox changes, and the paint handler folds those choices into one Gradation code on a
''' MfPageObj before handing it to BackgroundPaint. Picking a second color or a direction also
''' switches gradation on. OK is refused while a page list is selected but empty.
''' </summary>
Public Class frmGradation
    Public Centered As Boolean

    Private Sub optGrad_0_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles optGrad_0.Paint
        ' ColorTranslator.FromOle reads BGR order, so &HFF00 is pure green; the same color is
        ' passed for all four direction buttons.
        DrawButtonImage(e, My.Resources.GRAD_DOWN, ColorTranslator.FromOle(&HFF00), optGrad_0)
    End Sub

    Private Sub optGrad_1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles optGrad_1.Paint
        DrawButtonImage(e, My.Resources.GRAD_UD, ColorTranslator.FromOle(&HFF00), optGrad_1)
    End Sub

    Private Sub optGrad_2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles optGrad_2.Paint
        DrawButtonImage(e, My.Resources.GRAD_RIGHT, ColorTranslator.FromOle(&HFF00), optGrad_2)
    End Sub

    Private Sub optGrad_3_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles optGrad_3.Paint
        DrawButtonImage(e, My.Resources.GRAD_LR, ColorTranslator.FromOle(&HFF00), optGrad_3)
    End Sub

    ' ラジオボタンのコントロール配列化
    Public optGrad(0 To 3) As RadioButton

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        With cmbType
            .Items.Add("リニア")
            .Items.Add("ノンリニア1")
            .Items.Add("ノンリニア2")
            ' The combo's index order sets the tens digit of the Gradation code: 0 for the first
            ' entry, 1 for the second, 2 for the third.
            .SelectedIndex = 0
        End With

        ' Filled after InitializeComponent so the controls exist. The array index order is what
        ' the paint handler turns into a direction number.
        optGrad(0) = optGrad_0
        optGrad(1) = optGrad_1
        optGrad(2) = optGrad_2
        optGrad(3) = optGrad_3
    End Sub

    Private Sub colGrad2_ColorChanged() Handles colGrad2.ColorChanged
        chkUseGradation.Checked = True
        PictureBox1.Refresh()
    End Sub

    Private Sub optGrad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGrad_0.CheckedChanged, optGrad_1.CheckedChanged, optGrad_2.CheckedChanged, optGrad_3.CheckedChanged
        chkUseGradation.Checked = True
        PictureBox1.Refresh()
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim obj As New MfPageObj

        obj.BackColor = colGrad1.Color
        obj.BackColor2 = colGrad2.Color

        If chkUseGradation.Checked Then
            Dim mNum As Integer
            Dim i As Integer
            ' The first checked button gives 1 to 4. If none is checked, the direction part stays
            ' 0.
            For i = 0 To 3
                If optGrad(i).Checked Then
                    mNum = i + 1
                    Exit For
                End If
            Next

            ' For example, the third direction button (i=2) with combo index 1 gives 3 + 10 = 13.
            mNum = mNum + 10 * cmbType.SelectedIndex

            obj.Gradation = mNum
        End If

        ' The device context must be released before anything else draws with e.Graphics.
        BackgroundPaint(e.Graphics.GetHdc.ToInt32, obj, 0, 0, PictureBox1.ClientSize.Width, PictureBox1.ClientSize.Height)
        e.Graphics.ReleaseHdc()
    End Sub

    Private Sub colGrad1_ColorChanged() Handles colGrad1.ColorChanged
        PictureBox1.Refresh()
    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        PictureBox1.Refresh()
    End Sub

    Private Sub chkUseGradation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseGradation.CheckedChanged
        PictureBox1.Refresh()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If optPageList.Checked Then
            If Len(Trim(txtPageList.Text)) = 0 Then
                GMsgBox("対象ページを指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                ' Resetting DialogResult to None keeps the dialog open so the page list can be
                ' entered.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Return
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub optPageList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPageList.CheckedChanged
        txtPageList.Enabled = optPageList.Checked
    End Sub
End Class
