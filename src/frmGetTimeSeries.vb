' Groups the form's designer controls into indexed arrays and keeps their enabled states
' consistent. The constructor fills the arrays before any handler reads them. The advanced
' checkbox switches between the per-channel threshold controls and the single-color controls. Each
' direction option calls one shared routine with its position in optDir.
Imports System.Windows.Forms

Public Class frmGetTimeSeries
    Public Centered As Boolean
    ''' <summary>
    ''' Visual Basic bounds are inclusive, so optDir(5) holds six elements, 0 to 5.
    ''' </summary>
    Public optDir(5) As RadioButton
    Public chkColor(2) As CheckBox
    Public txtThreshold(2) As XText
    Public optColor(1) As RadioButton

    Private Sub chkAdvanced_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdvanced.CheckedChanged
        Dim b As Boolean

        ' One flag drives both groups. If the box is checked, the channel controls get True and,
        ' after Not, ColButton1 and the single-color options get False, so the two groups are
        ' never enabled together.
        b = chkAdvanced.Checked

        GroupBox2.Enabled = b
        chkColor(0).Enabled = b
        chkColor(1).Enabled = b
        chkColor(2).Enabled = b
        txtThreshold(0).Enabled = b
        txtThreshold(1).Enabled = b
        txtThreshold(2).Enabled = b
        optColor(0).Enabled = b
        optColor(1).Enabled = b

        b = Not b
        ColButton1.Enabled = b
        optThisColor.Enabled = b
        optOtherColor.Enabled = b
    End Sub

    Private Sub optDirClick(nIndex As Integer)
        ' Indices 4 and 5 are the two middle directions. For them the center choice is forced on
        ' and locked, while 0 to 3 leave it to the user.
        If nIndex < 4 Then
            chkChooseCenter.Enabled = True
        Else
            chkChooseCenter.Enabled = False
            chkChooseCenter.Checked = True
        End If
    End Sub

    Private Sub optTopDown_CheckedChanged(sender As Object, e As EventArgs) Handles optTopDown.CheckedChanged
        Call optDirClick(0)
    End Sub

    Private Sub optBottomUp_CheckedChanged(sender As Object, e As EventArgs) Handles optBottomUp.CheckedChanged
        Call optDirClick(1)
    End Sub

    Private Sub optLeftRight_CheckedChanged(sender As Object, e As EventArgs) Handles optLeftRight.CheckedChanged
        Call optDirClick(2)
    End Sub

    Private Sub optRightLeft_CheckedChanged(sender As Object, e As EventArgs) Handles optRightLeft.CheckedChanged
        Call optDirClick(3)
    End Sub

    Private Sub optMiddleUpDown_CheckedChanged(sender As Object, e As EventArgs) Handles optMiddleUpDown.CheckedChanged
        Call optDirClick(4)
    End Sub

    Private Sub optMiddleLeftRight_CheckedChanged(sender As Object, e As EventArgs) Handles optMiddleLeftRight.CheckedChanged
        Call optDirClick(5)
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        optDir(0) = optTopDown
        ' Slot order matches the index each direction handler passes to optDirClick.
        optDir(1) = optBottomUp
        optDir(2) = optLeftRight
        optDir(3) = optRightLeft
        optDir(4) = optMiddleUpDown
        optDir(5) = optMiddleLeftRight

        chkColor(0) = chkRed
        chkColor(1) = chkGreen
        chkColor(2) = chkBlue

        txtThreshold(0) = txtRed
        txtThreshold(1) = txtGreen
        txtThreshold(2) = txtBlue

        optColor(0) = optAndColor
        optColor(1) = optOrColor
    End Sub

    Private Sub frmGetTimeSeries_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Hands this form and its ToolTip1 to the shared SetToolTips routine once loading starts.
        Call SetToolTips(Me, ToolTip1)
    End Sub
End Class
