''' <summary>
''' Dialog for entering a step length, start index, point count and repeat count as integers,
''' accepted only when they pass the ordered checks in cmdOK_Click. Each rejected value shows a
''' message tied to the yvaluecopy help topic, which F1 or the Help button also opens against the
''' main window.
''' </summary>
Public Class frmCopyVertexData
    ''' <summary>
    ''' .NET Frameworkのデフォルトのコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        '初期化等の処理
        InitializeComponent()
    End Sub
    Public Centered As Boolean
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The checks below run in order and stop at the first failure, so only one message appears
        ' per click.
        Dim mStep As Integer = CInt2(txtStepLength.Value())
        Dim lIndex As Integer = CInt2(txtStartIndex.Value())
        Dim lPoints As Integer = CInt2(txtNumAverage.Value())
        If lIndex < 0 Then
            My.Forms.frmMsgBox.SetHtmlHelp("yvaluecopy")
            GMsgBox("開始インデックスは0以上の値でなければなりません。", MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            txtStartIndex.Focus()
        ElseIf lPoints < 1 Then
            My.Forms.frmMsgBox.SetHtmlHelp("yvaluecopy")
            GMsgBox("処理点数は1以上の値でなければなりません。", MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            txtNumAverage.Focus()
        ElseIf CInt2(txtMaxRepeat.Value()) > 0 AndAlso mStep <= 0 Then
            My.Forms.frmMsgBox.SetHtmlHelp("yvaluecopy")
            GMsgBox("繰り返し値を計算するときは、ステップ長を指定する必要があります。", MsgBoxStyle.Information, "", Nothing, 0)
            txtStepLength.Focus()
        ElseIf mStep > 0 AndAlso mStep < lIndex + lPoints Then
            My.Forms.frmMsgBox.SetHtmlHelp("yvaluecopy")
            GMsgBox("ステップ長は（計算開始点＋処理点数）以上でなければなりません。", MsgBoxStyle.Information, "", Nothing, 0)
            txtStepLength.Focus()
        Else
            ' Only this branch closes the dialog. Every failed check leaves it open with focus on
            ' the bad field.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        modMain.ShowHelp(My.Forms.frmMain.Handle.ToInt32, "yvaluecopy", "")
    End Sub
    Private Sub frmCopyVertexData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview lets F1 reach the form from any field.
        If e.KeyCode = Keys.F1 Then
            cmdHelp.PerformClick()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            My.Forms.frmMain.AlphaHide()
        End If
    End Sub
End Class
