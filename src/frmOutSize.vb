''' <summary>
''' A dialog for choosing an output image size, either as a scale factor or as a fixed width and
''' height with a unit, plus a DPI value. The constructor loads the last-used values with
''' GetSetting, and FormClosing writes them back with SaveSetting under the same keys. The caller
''' sets bmpWidth and bmpHeight so that, while the aspect-ratio box is checked, the height is worked
''' out from the width. UpdateState enables only the controls that belong to the chosen mode, and OK
''' checks the factor before closing.
''' </summary>
Public Class frmOutSize
    Public Centered As Boolean
    Public bmpWidth As Single
    Public bmpHeight As Single

    ''' <summary>
    ''' Radio-button indexes are the values stored as OutMode and OutUnit. In optMode, index 0 means
    ''' scale by factor and index 1 means fixed size.
    ''' </summary>
    Public optMode(1) As RadioButton
    Public optUnit(2) As RadioButton

    ''' <summary>
    ''' Stays False until the constructor has filled the arrays. CheckedChanged events raised before
    ''' then reach UpdateState, which ignores them so it never touches an empty array slot.
    ''' </summary>
    Private bInitialized As Boolean

    '---------------------------------------------------------------------------
    '   縦横比維持
    '---------------------------------------------------------------------------
    Private Sub chkKeepRatio_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkKeepRatio.CheckedChanged
        UpdateState()
        ' The height follows the bitmap's ratio. For example, a width of 32 with a 200×100 bitmap
        ' gives 32 × 100 / 200 = 16. The bmpWidth > 0 test prevents a division by zero when the
        ' caller has not supplied a size.
        If bmpWidth > 0 AndAlso chkKeepRatio.Checked Then
            txtHeight.Text = Num2Str(CSng(Eval(txtWidth.Text).Real * bmpHeight / bmpWidth))
        End If
    End Sub

    Private Sub frmOutSize_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Reapplies the ratio when the form appears, because the caller may set bmpWidth and
        ' bmpHeight after construction.
        If bmpWidth > 0 AndAlso chkKeepRatio.Checked Then
            txtHeight.Text = Num2Str(CSng(Eval(txtWidth.Text).Real * bmpHeight / bmpWidth))
        End If
    End Sub

Public Sub New()
    MyBase.New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。

    With cmbDPI
        .Items.Add("72")
        .Items.Add("96")
        .Items.Add("150")
        .Items.Add("300")
        .Items.Add("600")
        .Items.Add("900")
        .Items.Add("1200")
        ' Selects "96", although the OutDPI setting loaded below replaces the text.
        .SelectedIndex = 1
    End With

    optMode(0) = optMode_0
    optMode(1) = optMode_1
    optUnit(0) = optUnit_0
    optUnit(1) = optUnit_1
    optUnit(2) = optUnit_2

    Dim Section As String = "FormSettings"
    txtFactor.Text = GetSetting("メタファイル コンポーザ", Section, "OutScale", "5")
    ' The stored indexes are used directly as array positions below.
    Dim iUnit As Integer = CInt2(GetSetting("メタファイル コンポーザ", Section, "OutUnit", CStr(0)))
    Dim iMode As Integer = CInt2(GetSetting("メタファイル コンポーザ", Section, "OutMode", CStr(0)))
    txtWidth.Text = GetSetting("メタファイル コンポーザ", Section, "OutWidth", "32")
    txtHeight.Text = GetSetting("メタファイル コンポーザ", Section, "OutHeight", "32")
    chkKeepRatio.CheckState = CheckState.Checked
    cmbDPI.Text = GetSetting("メタファイル コンポーザ", Section, "OutDPI", "300")

    ' Set before the radio buttons are checked so that their CheckedChanged events run UpdateState
    ' with the arrays already filled.
    bInitialized = True
    optUnit(iUnit).Checked = True
    optMode(iMode).Checked = True
End Sub

Private Sub frmOutSize_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Dim i As Integer
    Dim Section As String = "FormSettings"

    Call SaveSetting("メタファイル コンポーザ", "FormSettings", "OutScale", txtFactor.Text)
    ' Only one button in each group can be checked, so exactly one value is saved.
    For i = 0 To 2
        If optUnit(i).Checked Then
            Call SaveSetting("メタファイル コンポーザ", Section, "OutUnit", CStr(i))
        End If
    Next
    For i = 0 To 1
        If optMode(i).Checked Then
            Call SaveSetting("メタファイル コンポーザ", Section, "OutMode", CStr(i))
        End If
    Next
    Call SaveSetting("メタファイル コンポーザ", Section, "OutWidth", txtWidth.Text)
    Call SaveSetting("メタファイル コンポーザ", Section, "OutHeight", txtHeight.Text)
    Call SaveSetting("メタファイル コンポーザ", Section, "OutDPI", cmbDPI.Text)
End Sub

Private Sub optChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMode_0.CheckedChanged, optMode_1.CheckedChanged, optUnit_0.CheckedChanged, optUnit_1.CheckedChanged, optUnit_2.CheckedChanged
    UpdateState()
End Sub

    Public Sub UpdateState()
        If bInitialized Then
            Dim FixedRatio As Boolean = optMode(0).Checked
            Dim FixedSize As Boolean = optMode(1).Checked

            txtFactor.Enabled = FixedRatio
            txtWidth.Enabled = FixedSize
            ' The height can be edited only in fixed-size mode with the ratio lock off; otherwise
            ' it is computed from the width.
            txtHeight.Enabled = (FixedSize And Not chkKeepRatio.Checked)
            chkKeepRatio.Enabled = FixedSize

            GroupBox1.Enabled = FixedSize
            optUnit(0).Enabled = FixedSize
            optUnit(1).Enabled = FixedSize
            optUnit(2).Enabled = FixedSize
        End If
    End Sub

    Private Sub txtWidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWidth.TextChanged
        If bmpWidth > 0 AndAlso chkKeepRatio.Checked Then
            txtHeight.Text = Num2Str(CSng(Eval(txtWidth.Text).Real * bmpHeight / bmpWidth))
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "savebitmap", "")
    End Sub
    Private Sub frmOutSize_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.F1) Then
            Call ShowHelp(0, "savebitmap", "")
            eventArgs.Handled = True
        End If
    End Sub

Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
    If optMode_0.Checked Then
        ' Returning without setting DialogResult keeps the dialog open for correction.
        If txtFactor.Value <= 0 Then
            Call GMsgBox("出力倍率には0より大きい値を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Return
        End If
    End If
    ' Setting DialogResult closes the modal dialog, which raises FormClosing and saves the
    ' settings.
    DialogResult = System.Windows.Forms.DialogResult.OK
End Sub
End Class
