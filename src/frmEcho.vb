' A dialog that gathers horizontal and vertical alignment, per-axis shift values and a size
' change. In each combo, index 0 is step mode, the only mode where that axis's shift box is
' enabled or counted. The OK button sets an OK result only when some change would occur. Radio
' buttons are looked up by name inside GroupBox3.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class frmEcho

    Public Centered As Boolean

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        With Me
            ' VB's And/Or do not short-circuit, so all three text boxes are evaluated every time.
            ' A shift counts only in step mode, so X set to left-align with shift 5 and size 0
            ' still shows the message.
            If (.cmbAlignX.SelectedIndex = 0 And Eval(.txtShiftX.Text).Real <> 0) Or (.cmbAlignY.SelectedIndex = 0 And Eval(.txtShiftY.Text).Real <> 0) Or Eval(.txtShiftSize.Text).Real <> 0 Then
                .DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                GMsgBox("位置、サイズのいずれかが変化するように設定してください。", MsgBoxStyle.Information, "", Nothing, 0)
            End If
        End With
    End Sub

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        With cmbAlignX
            .Items.Add("刻み指定")
            .Items.Add("左揃え")
            .Items.Add("右揃え")
            .Items.Add("中央揃え")

            ' Index 0 (step mode) is what SetEnabled and cmdOK_Click test for.
            .SelectedIndex = 0
        End With

        With cmbAlignY
            .Items.Add("刻み指定")
            .Items.Add("上揃え")
            .Items.Add("下揃え")
            .Items.Add("中央揃え")

            .SelectedIndex = 0
        End With

    End Sub


    ''' <summary>
    ''' Shift inputs are greyed out for the align modes because cmdOK_Click ignores their values
    ''' there.
    ''' </summary>
    Public Sub SetEnabled()
        Dim boolEnable As Boolean

        boolEnable = (cmbAlignX.SelectedIndex = 0)
        lblShiftX.Enabled = boolEnable
        txtShiftX.Enabled = boolEnable

        boolEnable = (cmbAlignY.SelectedIndex = 0)
        lblShiftY.Enabled = boolEnable
        txtShiftY.Enabled = boolEnable
    End Sub

    Private Sub cmbAlignX_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAlignX.SelectedIndexChanged
        SetEnabled()
    End Sub

    Private Sub cmbAlignY_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAlignY.SelectedIndexChanged
        SetEnabled()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Call ShowHelp(0, "echo", "")
    End Sub

    Private Sub frmEcho_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Call ShowHelp(0, "echo", "")
            e.Handled = True
        End If
    End Sub

    Default Public ReadOnly Property optLineMode(ByVal Index As Integer) As System.Windows.Forms.RadioButton
        Get
            ' Index 2 looks up "optLineMode_2". Option Strict Off lets the Control result be
            ' returned as a RadioButton without a cast.
            Return Me.GroupBox3.Controls("optLineMode_" & Index)
        End Get
    End Property
End Class
