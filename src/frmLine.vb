' Implements a modal dialog for choosing how selected vertices are joined: as a straight line, a
' spline or a Bezier curve. It also sets interpolation, start and end vectors, wrapped text and,
' for lines, a slope. The caller sets the public fields, calls SelectComboBox and SetInit, shows
' the form, and reads the choices back through GetStartVector, GetEndVector and GetUseVector.
' SetInit is the one place that enables and disables controls, and every option handler goes back
' through it. Point count and distance are kept consistent through MfActive by cmdCalc_Click,
' which also runs whenever the form is activated.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Friend Class frmLine
    Public Centered As Boolean      '回り込み表示の中央表示設定
    ''' <summary>
    ''' Shown only as text in lblVertexCount by SetInit.
    ''' </summary>
    Public VertexCount As Integer   '選択されている頂点の数
    ''' <summary>
    ''' Handed to frmCurvedString as its spacing text, then replaced with the evaluated value when
    ''' that dialog returns OK.
    ''' </summary>
    Public ExtraSpacing As Integer  '回り込み表示の文字間隔
    ''' <summary>
    ''' Enables chkNoPeriodic, but SetInit enables it only while spline or Bezier is chosen.
    ''' </summary>
    Public CanNoPeriodic As Boolean '「閉鎖曲線を...」が有効かどうか
    ''' <summary>
    ''' When False, SetInit disables the whole interpolation group, whichever curve type is chosen.
    ''' </summary>
    Public EnableInterpolate As Boolean '補間が有効かどうか

    Private svOldIndex As Integer
    Private evOldIndex As Integer
    ''' <summary>
    ''' Angles passed to SelectComboBox, given back by GetStartVector and GetEndVector when the
    ''' user-defined entry (index 5) is selected.
    ''' </summary>
    Private svOldValue As Single
    Private evOldValue As Single

    ''' <summary>
    ''' Help topic for ShowHelp, changed by the GotFocus handlers; when it is empty, both help paths
    ''' use "bezier".
    ''' </summary>
    Private hs As String        'ヘルプテキスト
    '===============================================================================
    'フォームの初期化
    '===============================================================================
    Public Sub SetInit()
        '頂点数の表示を変更する
        lblVertexCount.Text = "頂点の数: " & VertexCount
        '各オプションの選択状態を取得する
        Dim lo As Boolean = optLine.Checked
        ' The three option states are read once here, so every rule below works from one snapshot
        ' of the radio buttons.
        Dim sp As Boolean = optSpline.Checked
        Dim bz As Boolean = optBezier.Checked
        '線のタイプによってアイコンを変更する
        If lo Then
            Me.Icon = My.Resources.ICON_LINE
        Else
            Me.Icon = My.Resources.ICON_CURVE
        End If

        '補間が有効かつ直線以外の場合
        Dim ip As Boolean
        ' Interpolation applies only to curves, so a straight line always disables it, even when
        ' EnableInterpolate is True.
        If (sp Or bz) And EnableInterpolate Then
            ip = True
        Else
            ip = False    '補間配置を無効に
        End If
        GroupBox1.Enabled = ip
        ' Disabling the GroupBox alone does not change each child's own Enabled value, so the loop
        ' sets each one explicitly; this lets the two text boxes be re-enabled one at a time
        ' below.
        For Each obj As Control In GroupBox1.Controls
            obj.Enabled = ip
        Next
        '補間が使えるなら点数指定か距離指定かに応じて入力欄を使えるようにする
        If ip Then
            ' Only the box for the active mode can be edited; the other is filled by
            ' cmdCalc_Click.
            txtPoints.Enabled = optByPoints.Checked
            txtDistance.Enabled = optByPixels.Checked
        End If
        '閉鎖曲線を補間しない?
        chkNoPeriodic.Enabled = ((sp Or bz) And CanNoPeriodic) '終端と始端が同一の場合に有効
        'ベクトルの設定は曲線のときのみ有効
        GroupBox2.Enabled = (sp)
        'グループボックス2内のコントロールも同様にする
        For Each obj As Control In GroupBox2.Controls
            ' Both vector combo boxes are enabled only for splines; for Bezier curves and lines
            ' they are disabled and drawn greyed by their DrawItem handlers.
            obj.Enabled = sp
        Next
        '角度を選択するコントロールの表示を切り替える
        lblAngle.Visible = (Len(lblAngle.Text) > 0 And lo)
        ' The slope label and button appear only for straight lines and only after a slope text
        ' exists in lblAngle, so an empty label keeps them hidden.
        cmdAngle.Visible = (Len(lblAngle.Text) > 0 And lo)
    End Sub
    '===============================================================================
    'コンボボックスの選択状況を設定する
    '===============================================================================
    Public Sub SelectComboBox(ByVal uv As MfMake.VectorStyleConstants, ByVal sv As Single, ByVal ev As Single)
        ' Item order in both combo boxes is assumed to be: none, 0°, 90°, 180°, 270°,
        ' user-defined, and connect-to-line as the last item (index 6).
        With cmbStartVector
            ' Masking keeps only the start-side flags; a masked value matching none of the three
            ' cases leaves SelectedIndex unchanged.
            Select Case uv And MfMake.VectorStyleConstants.VECTOR_START_FROMLINE
                Case MfMake.VectorStyleConstants.VECTOR_NONE
                    .SelectedIndex = 0
                Case MfMake.VectorStyleConstants.VECTOR_START
                    ' Exact Single comparison: 90 selects index 2, while 90.5 or -90 falls to the
                    ' user-defined index 5 and is kept in svOldValue.
                    Select Case sv
                        Case 0
                            .SelectedIndex = 1
                        Case 90
                            .SelectedIndex = 2
                        Case 180
                            .SelectedIndex = 3
                        Case 270
                            .SelectedIndex = 4
                        Case Else
                            .SelectedIndex = 5
                    End Select
                Case MfMake.VectorStyleConstants.VECTOR_FROMLINE
                    .SelectedIndex = 6
            End Select
            ' Stored even when the angle maps to a preset, so choosing index 5 later gives back
            ' the value passed here.
            svOldValue = sv
            svOldIndex = .SelectedIndex
        End With

        With cmbEndVector
            ' Same mapping as the start box, using the end-side mask and flags.
            Select Case uv And MfMake.VectorStyleConstants.VECTOR_END_TOLINE
                Case MfMake.VectorStyleConstants.VECTOR_NONE
                    .SelectedIndex = 0
                Case MfMake.VectorStyleConstants.VECTOR_END
                    Select Case ev
                        Case 0
                            .SelectedIndex = 1
                        Case 90
                            .SelectedIndex = 2
                        Case 180
                            .SelectedIndex = 3
                        Case 270
                            .SelectedIndex = 4
                        Case Else
                            .SelectedIndex = 5
                    End Select
                Case MfMake.VectorStyleConstants.VECTOR_TOLINE
                    .SelectedIndex = 6
            End Select
            evOldValue = ev
            evOldIndex = .SelectedIndex
        End With

    End Sub
    '===============================================================================
    '終端ベクトルの傾きを返す
    '===============================================================================
    Public Function GetEndVector() As Single
        With cmbEndVector
            ' Index 1 (0°), index 0 (none) and index 6 (to line) all return 0; index 5 returns the
            ' angle last passed to SelectComboBox, not one the user typed.
            Select Case .SelectedIndex
                Case 2
                    GetEndVector = 90
                Case 3
                    GetEndVector = 180
                Case 4
                    GetEndVector = 270
                Case 5
                    GetEndVector = evOldValue
                Case Else
                    GetEndVector = 0
            End Select
        End With
    End Function
    '===============================================================================
    '始端ベクトルの傾きを返す
    '===============================================================================
    Public Function GetStartVector() As Single
        With cmbStartVector
            ' Mirrors GetEndVector: for example, index 3 gives 180 and index 5 gives svOldValue.
            Select Case .SelectedIndex
                Case 2
                    GetStartVector = 90
                Case 3
                    GetStartVector = 180
                Case 4
                    GetStartVector = 270
                Case 5
                    GetStartVector = svOldValue
                Case Else
                    GetStartVector = 0
            End Select
        End With
    End Function
    '===============================================================================
    '現在回り込み表示することになっているベクトルを返す
    '===============================================================================
    Public Function GetUseVector() As MfMake.VectorStyleConstants
        ' Starts from the default (zero) value of the return type and ORs in one flag per box; for
        ' example, start index 6 and end index 2 give VECTOR_FROMLINE Or VECTOR_END.
        With cmbStartVector
            ' The last item is tested first, so index 6 yields FROMLINE rather than START; any
            ' other index above 0 means a fixed or user angle.
            If .SelectedIndex = .Items.Count - 1 Then
                GetUseVector = MfMake.VectorStyleConstants.VECTOR_FROMLINE
            ElseIf .SelectedIndex > 0 Then
                GetUseVector = MfMake.VectorStyleConstants.VECTOR_START
            End If
        End With
        ' Index 0 in the end box adds no flag, so the result can carry start-side flags only.
        With cmbEndVector
            If .SelectedIndex = .Items.Count - 1 Then
                GetUseVector = GetUseVector Or MfMake.VectorStyleConstants.VECTOR_TOLINE
            ElseIf .SelectedIndex > 0 Then
                GetUseVector = GetUseVector Or MfMake.VectorStyleConstants.VECTOR_END
            End If
        End With
    End Function
    '===========================================================================================================
    '直線を選択したとき
    '===========================================================================================================
    Private Sub optLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLine.CheckedChanged
        'フォームの表示を初期化する
        SetInit()
        '角度を選択するコントロールの表示を切り替える
        lblAngle.Visible = (Len(lblAngle.Text) > 0)
        ' CheckedChanged fires both when optLine is checked and when it is cleared, and this line
        ' ignores which; the spline and Bezier handlers hide the controls again when they run.
        cmdAngle.Visible = lblAngle.Visible
    End Sub
    '===========================================================================================================
    '曲線を選択したとき
    '===========================================================================================================
    Private Sub optSpline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpline.CheckedChanged
        'フォームの表示を初期化する
        SetInit()
        '角度を選択するコントロールの表示を切り替える
        lblAngle.Visible = False
        ' Curves never use a slope, so the controls are hidden whatever lblAngle holds.
        cmdAngle.Visible = False

    End Sub
    '===========================================================================================================
    'ベジェ曲線を選択したとき
    '===========================================================================================================
    Private Sub optBezier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBezier.CheckedChanged
        'フォームの表示を初期化する
        SetInit()
        '角度を選択するコントロールの表示を切り替える
        lblAngle.Visible = False
        cmdAngle.Visible = False
    End Sub
    '===========================================================================================================
    'OKボタンをクリックしたとき
    '===========================================================================================================
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'ダイアログボックスを閉じる
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    '===========================================================================================================
    '始点のコンボボックスを描画する
    '===========================================================================================================
    Private Sub cmbStartVector_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbStartVector.DrawItem
        Dim cenY As Integer
        ' An index below zero comes when there is no item to draw, and indexing Items with it
        ' would throw.
        If e.Index < 0 Then Exit Sub
        With e
            ' Icon and text are both drawn at the item's top edge, with no vertical centring.
            cenY = .Bounds.Top
            With .Graphics
                ' When disabled, the item gets the control background and grey text with no icon,
                ' matching the greyed look set up by SetInit.
                If cmbStartVector.Enabled = False Then
                    .FillRectangle(System.Drawing.SystemBrushes.Control, e.Bounds)
                    .DrawString(cmbStartVector.Items(e.Index), cmbStartVector.Font, SystemBrushes.GrayText, e.Bounds.Left + 20, cenY)
                Else
                    '背景の描画
                    .FillRectangle(SystemBrushes.Window, e.Bounds)
                    'アイコンの描画
                    Select Case e.Index
                        Case 0
                            ' The icon's x is fixed at 2 and does not use Bounds.Left, while the
                            ' text starts 20 pixels right of Bounds.Left.
                            .DrawImage(My.Resources.VS_NONE, New Point(2, cenY))
                        Case 1
                            .DrawImage(My.Resources.VS_0, New Point(2, cenY))
                        Case 2
                            .DrawImage(My.Resources.VS_90, New Point(2, cenY))
                        Case 3
                            .DrawImage(My.Resources.VS_180, New Point(2, cenY))
                        Case 4
                            .DrawImage(My.Resources.VS_270, New Point(2, cenY))
                        Case 5
                            .DrawImage(My.Resources.VS_USER, New Point(2, cenY))
                        Case 6
                            .DrawImage(My.Resources.VS_FROM, New Point(2, cenY))
                    End Select
                    '文字列の描画
                    .DrawString(cmbStartVector.Items(e.Index), cmbStartVector.Font, SystemBrushes.WindowText, e.Bounds.Left + 20, cenY)
                    'フォーカスがあるときのみ
                    If (e.State And Windows.Forms.DrawItemState.Focus) > 0 Then
                        Dim rect As Rectangle = e.Bounds
                        ' Shrinks the focus frame so its dotted edges stay inside the item; bounds
                        ' (0,0,120,16) become (1,0,118,15).
                        rect.X += 1 : rect.Width -= 2 : rect.Height -= 1
                        Using pen As New Pen(Color.Black)
                            pen.DashStyle = DashStyle.Dot
                            .DrawRectangle(pen, rect)
                        End Using
                    End If
                End If
            End With
        End With
    End Sub
    '===========================================================================================================
    '終点のコンボボックスを描画する
    '===========================================================================================================
    Private Sub cmbEndVector_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbEndVector.DrawItem
        Dim cenY As Integer
        ' Same drawing rules as cmbStartVector_DrawItem, using the end-vector icons.
        If e.Index < 0 Then Exit Sub
        With e
            cenY = .Bounds.Top
            With .Graphics
                If cmbEndVector.Enabled = False Then
                    .FillRectangle(System.Drawing.SystemBrushes.Control, e.Bounds)
                    .DrawString(cmbEndVector.Items(e.Index), cmbEndVector.Font, SystemBrushes.GrayText, e.Bounds.Left + 20, cenY)
                Else
                    '背景の描画
                    .FillRectangle(SystemBrushes.Window, e.Bounds)
                    'アイコンの描画
                    Select Case e.Index
                        Case 0
                            .DrawImage(My.Resources.VE_NONE, New Point(2, cenY))
                        Case 1
                            .DrawImage(My.Resources.VE_0, New Point(2, cenY))
                        Case 2
                            .DrawImage(My.Resources.VE_90, New Point(2, cenY))
                        Case 3
                            .DrawImage(My.Resources.VE_180, New Point(2, cenY))
                        Case 4
                            .DrawImage(My.Resources.VE_270, New Point(2, cenY))
                        Case 5
                            .DrawImage(My.Resources.VE_USER, New Point(2, cenY))
                        Case 6
                            .DrawImage(My.Resources.VE_TO, New Point(2, cenY))
                    End Select
                    '文字列の描画
                    .DrawString(cmbEndVector.Items(e.Index), cmbEndVector.Font, SystemBrushes.WindowText, e.Bounds.Left + 20, cenY)
                    'フォーカスがあるときのみ
                    If (e.State And Windows.Forms.DrawItemState.Focus) > 0 Then
                        Dim rect As Rectangle = e.Bounds
                        rect.X += 1 : rect.Width -= 2 : rect.Height -= 1
                        Using pen As New Pen(Color.Black)
                            pen.DashStyle = DashStyle.Dot
                            .DrawRectangle(pen, rect)
                        End Using
                    End If
                End If
            End With
        End With
    End Sub
    '===========================================================================================================
    '回り込みテキストの設定
    '===========================================================================================================
    Private Sub cmdString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdString.Click
        ' Uses the form's default instance, so settings left in frmCurvedString carry over between
        ' calls.
        With frmCurvedString
            .HelpString = "curvedstring"
            .txtSpacing.Text = ExtraSpacing
            ' cmdString.Tag carries the wrapped text between the two dialogs; it is written back
            ' only on OK, so Cancel keeps the earlier text.
            .Init(cmdString.Tag)
            'OKをクリックしたら
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                cmdString.Tag = .txtString.Tag
                ' The spacing text goes through modMain.Eval, whose Real part is converted by
                ' CInt2 before it replaces ExtraSpacing.
                ExtraSpacing = CInt2(modMain.Eval(.txtSpacing.Text).Real)
            End If
        End With
    End Sub
    '===========================================================================================================
    'ヘルプボタンをクリックしたとき
    '===========================================================================================================
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' Falls back to the Bezier topic when no control has set a topic yet.
        If Len(hs) = 0 Then hs = "bezier"
        ShowHelp(0, hs, "")
    End Sub
    '===========================================================================================================
    'フォームがアクティブになったときに再計算する（フォームを表示するとき）
    '===========================================================================================================
    Private Sub frmLine_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Runs again on every activation, including a return from a child dialog, so the point
        ' count and distance boxes are refreshed from MfActive each time.
        cmdCalc.PerformClick()
    End Sub
    '===========================================================================================================
    '各項目にフォーカスが移ったら、表示するヘルプを変更する
    '===========================================================================================================
    Private Sub optLine_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLine.GotFocus
        ' Each GotFocus handler sets the topic that the help button and F1 will open.
        hs = "drawline"
    End Sub
    Private Sub optSpline_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpline.GotFocus
        hs = "spline"
    End Sub
    Private Sub optBezier_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBezier.GotFocus
        hs = "bezier"
    End Sub
    Private Sub txtDistance_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDistance.GotFocus
        hs = "interpolate"
    End Sub
    Private Sub txtPoints_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPoints.GotFocus
        hs = "interpolate"
    End Sub
    Private Sub txtStartVectorLength_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStartVectorLength.GotFocus
        hs = "vectors"
    End Sub
    Private Sub txtEndVectorLength_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEndVectorLength.GotFocus
        hs = "vectors"
    End Sub

    '===========================================================================================================
    'F1キーでヘルプを参照する
    '===========================================================================================================
    Private Sub frmLine_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown
        ' Same fallback as the help button; Handled stops further processing of the F1 key.
        If e.KeyCode = Keys.F1 Then
            '何もない場合は, ベジェ曲線を表示する
            If Len(hs) = 0 Then hs = "bezier"
            ShowHelp(0, hs, "")
            e.Handled = True
        End If
    End Sub
    '===========================================================================================================
    '始点または終点ベクトルの角度を指定する
    '===========================================================================================================
    Private Sub cmdAngle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAngle.Click
        Dim m As String
        Dim t As String
        Dim r As String = "入力された傾き（-360～360°）を元に、直線の終点の位置を変更します。" & _
            "<BR><BR>このコマンドは始点と終点だけからなる直線オブジェクトを選択したときに表示されます。"
        Dim d As String = ""
        Dim s As String = "0"
        m = ""
        '傾きを入力させる
        t = GInputBox(Nothing, r, d, s, "", m, False)
        '有効な入力だった場合
        If Len(t) Then
            ' The raw input is kept in Tag; only the label text below is padded.
            cmdAngle.Tag = t
            ' Non-negative values get a leading space so they line up with negative ones: "45"
            ' shows as "傾き: 45°", "-30" as "傾き:-30°".
            If Strings.Left(t, 1) <> "-" Then t = " " & t
            If Len(cmdAngle.Tag) > 0 Then
                lblAngle.Text = "傾き:" & t & "°"
            End If
        End If

    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    '===========================================================================================================
    '補間方法のオプションがクリックされたとき
    '===========================================================================================================
    Private Sub optByPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optByPoints.Click, optByPixels.Click
        'フォームの表示を初期化する
        SetInit()
    End Sub

    '===========================================================================================================
    '再計算ボタンがクリックされたとき
    '===========================================================================================================
    Private Sub cmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalc.Click
        ' Any exception from MfActive or a conversion is swallowed, leaving both text boxes as
        ' they were before the click.
        Try
            ' In point-count mode the count is the input and the distance is derived; for example,
            ' a GetDistance of 12.3456 is shown as 12.35. An empty count shows distance "0".
            If optByPoints.Checked Then
                'すでにフォーカスを持っている場合,
                '例えば, 総点数を7とし, 一度再計算したあと距離に文字列を
                '入力してTabで移って来ても距離は再表示されない
                'したがって, 追加処理が必要
                MfActive.PointStr = txtPoints.Text
                If Len(txtPoints.Text) > 0 Then
                    txtDistance.Text = Math.Round(MfActive.GetDistance, 2)
                Else
                    txtDistance.Text = "0"
                End If
            Else
                '距離から指定している場合は, 距離を固定しておかなければならない
                '上と同様に, 再計算だけしておけば, txtPoints.Text&txtDistance.Textの
                '値が変わり, 矛盾が生じる。もっともTotalPointはバックアップしてあるので、
                'O.K.さえ押さなければキャンセルしたと思ってくれる
                'したがって, 距離から指定している場合は, 再計算をする前にあらかじめ
                '距離を常に固定しておく必要がある。共通のバッファ
                MfActive.DistanceStr = txtDistance.Text
                ' In distance mode the distance is pushed into MfActive first and kept fixed, and
                ' the point count is derived from it; an empty distance shows "0" points.
                If Len(txtDistance.Text) > 0 Then
                    txtPoints.Text = MfActive.GetPoints()
                Else
                    txtPoints.Text = "0"
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
End Class
