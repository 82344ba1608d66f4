''' <summary>
''' A dialog for bar graph settings in which three radio buttons choose the bar type and each paints
''' its own preview image. The image depends on the circle and negative check boxes, so changing
''' either one repaints the form. The circle and 3D boxes cannot both be checked, and only the
''' circle box enables the marker combo. The marker selection is converted to and from a type string
''' through frmMarker. OK validates the axis and width fields before closing with DialogResult.OK.
''' </summary>
Public Class frmBarGraphs

    ''' <summary>
    ''' Finds the button by its name, so Index 0 returns optType_0; the buttons must keep this
    ''' naming.
    ''' </summary>
    Public ReadOnly Property optType(ByVal Index As Integer) As RadioButton
        Get
            Return Me.Controls.Item("optType_" & Index)
        End Get
    End Property

    Private Sub optType_0_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optType_0.Paint
        ' Circle takes precedence over negative, so when both boxes are checked BARC1 is drawn.
        If chkCircle.Checked = True Then
            DrawButtonImage(e, My.Resources.BARC1, Color.White, optType_0)
        ElseIf chkNegative.Checked = True Then
            DrawButtonImage(e, My.Resources.BAR_NONE_NEG, Color.White, optType_0)
        Else
            DrawButtonImage(e, My.Resources.BAR_NONE, Color.White, optType_0)
        End If
    End Sub

    Private Sub optType_1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optType_1.Paint
        ' Unlike the other two types, this one has a separate image for each of the four circle
        ' and negative combinations.
        If chkNegative.Checked = True Then
            If chkCircle.Checked = True Then
                DrawButtonImage(e, My.Resources.BARC5, Color.White, optType_1)
            Else
                DrawButtonImage(e, My.Resources.BAR_SD_NEG, Color.White, optType_1)
            End If
        Else
            If chkCircle.Checked = True Then
                DrawButtonImage(e, My.Resources.BARC2, Color.White, optType_1)
            Else
                DrawButtonImage(e, My.Resources.BAR_SD, Color.White, optType_1)
            End If
        End If
    End Sub

    Private Sub optType_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optType_2.Paint
        ' Same precedence as type 0: when circle is checked, the negative box has no effect.
        If chkCircle.Checked = True Then
            DrawButtonImage(e, My.Resources.BARC3, Color.White, optType_2)
        ElseIf chkNegative.Checked = True Then
            DrawButtonImage(e, My.Resources.BAR_SD2_NEG, Color.White, optType_2)
        Else
            DrawButtonImage(e, My.Resources.BAR_SD2, Color.White, optType_2)
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "toolbargraph", "")
    End Sub

    Private Sub frmBarGraphs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        frmMain.AlphaHide()
    End Sub

    Private Sub frmBarGraphs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'F1キー
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "toolbargraph", "")
            ' Marks F1 as handled so nothing else acts on the key.
            e.Handled = True
            'Shift+F5キー
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            ' Shift+F5 does the same as double-clicking the form.
            frmMain.AlphaHide()
        End If
    End Sub

    Public Centered As Boolean

    Public Sub New()
        Dim i As Integer

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。

        For i = 1 To 16
            ' Fills the marker combo with "1" to "16", so item i sits at index i-1.
            imcMarker.Items.Add(CStr(i))
        Next i

        ' Makes type 1 the default; this also runs optCheckButton_CheckedChanged, which enables
        ' txtSDWidth.
        optType_1.Checked = True
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Compares only the real parts of the evaluated texts, so min 5 and max 5 are rejected and
        ' focus moves to the maximum.
        If Eval(txtMin.Text).Real = Eval(txtMax.Text).Real Then
            GMsgBox("軸の最小値と最大値に同じ数値は指定できません。", MsgBoxStyle.Information, "", Nothing, 0)
            txtMax.Focus()
            Exit Sub
        ElseIf Len(Trim(txtWidth.Text)) = 0 AndAlso Len(Trim(txtDistance.Text)) > 0 Then
            GMsgBox("グラフの幅を指定せずに間隔だけを指定することはできません。", MsgBoxStyle.Information, "", Nothing, 0)
            txtWidth.Focus()
            Exit Sub
        Else
            ' The axis values are added to their lists only after both checks pass.
            txtMin.AddList()
            txtMax.AddList()
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    '初期表示
    Private Sub frmBarGraphs_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetToolTips(Me, ToolTip1)
        'フォームのLoadイベントハンドラ
        If imcMarker.SelectedIndex < 0 Then
            ' Falls back to index 1, the item "2", when the Zukei setter has not already chosen a
            ' marker.
            imcMarker.SelectedIndex = 1
        End If
    End Sub

    '--プレビュー

    Private Sub chkNegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNegative.Click
        ' Repaints the form so the bar-type buttons redraw with or without their negative images.
        Me.Refresh()
    End Sub

    Public Property Zukei() As String
        Get
            ' The combo index is 0-based and frmMarker's is 1-based, so SelectedIndex 0 is passed
            ' as 1.
            Zukei = frmMarker.IndexToFundType(imcMarker.SelectedIndex + 1)
        End Get
        Set(ByVal Value As String)
            Dim Index As Integer
            If Len(Value) > 0 Then
                ' A type that FundTypeToIndex maps to 0 or less gives Index below 0 and falls
                ' through to the default index 1, as does an empty string.
                Index = frmMarker.FundTypeToIndex(Value) - 1
                If Index >= 0 Then
                    imcMarker.SelectedIndex = Index
                    Exit Property
                End If
            End If
            imcMarker.SelectedIndex = 1
        End Set
    End Property

    Private Sub imcMarker_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles imcMarker.DrawItem
        DrawButtonImageForZukei(e, DirectCast(sender, ComboBox), 1)
    End Sub

    Private Sub chkCircle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCircle.CheckedChanged
        ' Keeps circle and 3D mutually exclusive; chk3D_CheckedChanged enforces the same rule from
        ' the other side.
        If chkCircle.Checked = True And chk3D.Checked = True Then chk3D.Checked = False
        imcMarker.Enabled = chkCircle.Checked
        Me.Refresh()
    End Sub

    Private Sub chk3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3D.CheckedChanged
        If chk3D.Checked = True And chkCircle.Checked = True Then chkCircle.Checked = False
    End Sub

    Private Sub cmd3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd3D.Click
        frmBarGraph.Set3DBarSetting(cmd3D)
    End Sub

    Private Sub optCheckButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optType_0.CheckedChanged, optType_1.CheckedChanged, optType_2.CheckedChanged
        HandleCheckButton(sender)
        ' The SD width field is enabled only for types 1 and 2.
        txtSDWidth.Enabled = Not optType(0).Checked
    End Sub

End Class
