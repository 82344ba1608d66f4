''' <summary>
''' Dialog that collects settings for three operations on selected polyline objects (smoothing,
''' resampling and outlier removal) and then applies them. Each public Do entry point first checks
''' that the active object can be processed, centers the form, calls SetMode to show the matching
''' panel, and shows the form modally over frmMain. While it is open, EnableButtons keeps the
''' controls and the explanation label in step with the chosen options, and the option buttons'
''' handlers call it again on each change. After OK, the entry point reads the controls and gathers
''' the selected top-level objects whose CanSmoothing is positive. It then changes each one in
''' place, or changes a copy inserted after it, and finally marks the document edited and redraws.
''' nProcessMode is set by SetMode and read by EnableButtons, HelpMe and cmdOK_Click, so SetMode
''' must run before ShowDialog.
''' </summary>
Public Class frmSmoothing
    Public Centered As Boolean
    ''' <summary>
    ''' The radio-button arrays are filled in New. Each array index is the code passed on to the
    ''' processing calls: the optFilter index becomes nFilter, and the optResamp index becomes
    ''' nResampling.
    ''' </summary>
    Private optFilter(4) As RadioButton
    Private optAlign(2) As RadioButton
    Private optResamp(4) As RadioButton
    Private optOutlier(1) As RadioButton

    Private nProcessMode As Integer 'スムージング(0)、リサンプリング(1)、外れ値の削除（2）のいずれであるか

    ''' <summary>
    ''' Modes 0 and 2 move their panel to pnlResampling's location, so all three panels share one
    ''' spot and only the active one is visible. A mode outside 0 to 2 changes no panel but is still
    ''' stored.
    ''' </summary>
    Public Sub SetMode(nMode As Integer)
        Select Case nMode
            Case 0
                pnlSmoothing.Location = pnlResampling.Location
                Me.Text = "折れ線のスムージング"
                pnlSmoothing.Visible = True
                pnlResampling.Visible = False
                pnlOutlier.Visible = False
            Case 1
                Me.Text = "折れ線のリサンプリング"
                pnlSmoothing.Visible = False
                pnlResampling.Visible = True
                pnlOutlier.Visible = False
                txtNumPoints.Enabled = True
            Case 2
                pnlOutlier.Location = pnlResampling.Location
                Me.Text = "折れ線の外れ値の削除"
                pnlSmoothing.Visible = False
                pnlResampling.Visible = False
                pnlOutlier.Visible = True
                txtNumPoints.Enabled = False
        End Select
        ' The mode must be stored before EnableButtons runs, because EnableButtons branches on
        ' nProcessMode.
        nProcessMode = nMode
        EnableButtons()
    End Sub

    '各コントロールのボタン使用可・不可を変化させ、モードによる表示の違いを反映
    Private Sub EnableButtons()
        ' CheckedChanged handlers can fire while InitializeComponent sets designer values, before
        ' New fills the arrays. This guard skips that case and avoids reading Nothing elements.
        If optFilter(0) IsNot Nothing Then
            Select Case nProcessMode
                Case 0
                    Dim bEnable As Boolean
                    txtOrder.Enabled = optFilter(2).Checked
                    bEnable = optFilter(3).Checked
                    txtCutoff.Enabled = bEnable
                    txtButterOrder.Enabled = bEnable
                    chkBidirectional.Enabled = bEnable
                    cmbEdge.Enabled = bEnable
                    ' The right-hand `=` is a comparison, so the point-count box is disabled
                    ' exactly when Butterworth is chosen. That filter uses the cutoff and order
                    ' boxes instead of a point count.
                    txtNumPoints.Enabled = bEnable = False
                    If bEnable Then
                        lblInfo.Text = "Butterworthフィルタを適用します。"
                    ElseIf optFilter(2).Checked Then
                        lblInfo.Text = "Savizky-Golayフィルタを適用します。"
                    Else
                        lblInfo.Text = "処理の点数を n としたとき、各点を中心に前後 (n-1)/2 個のデータを使って平滑化します。" & vbCrLf &
                            "直線のデータ点数は変化しません。"
                    End If
                Case 1
                    Dim i As Integer
                    txtNumPoints.Enabled = True
                    Dim sPrefix As String = "処理の点数を n としたとき、"
                    Dim sSuffix As String = "、直線のデータ点数を減らします。"
                    If optResamp(0).Checked Then
                        lblInfo.Text = sPrefix & "n 点ずつ区間平均を行い" & sSuffix
                    ElseIf optResamp(1).Checked Then
                        lblInfo.Text = sPrefix & "最初の点を残して (n - 1) 個ずつ間引いて" & sSuffix
                    ElseIf optResamp(2).Checked Then
                        lblInfo.Text = sPrefix & "n 点の区間内の最大値をとって" & sSuffix
                    ElseIf optResamp(3).Checked Then
                        lblInfo.Text = sPrefix & "n 点の区間内の最小値をとって" & sSuffix
                    ElseIf optResamp(4).Checked Then
                        lblInfo.Text = sPrefix & "n 点の区間内の最小値と最大値を使って包絡線を描きます。" & vbCrLf &
                            "図形は閉鎖図形になります。"
                    End If
                    ' Simple thinning (index 1) ignores alignment, so the three alignment buttons
                    ' are disabled for it. DoResampling likewise passes -1 as the alignment in
                    ' that case.
                    Dim enable As Boolean = optResamp_Simple.Checked = False
                    For i = 0 To 2
                        optAlign(i).Enabled = enable
                    Next
                Case 2
                    txtNumPoints.Enabled = False
                    Dim s As String = "の範囲外を外れ値とします。識別係数3を大きくすると、外れ値が出にくくなります。"
                    If optOutlier(0).Checked Then
                        lblInfo.Text = "平均値をμ、標準偏差をσとしたとき、μ±3σ" & s
                    Else
                        lblInfo.Text = "中央値をM、中央値絶対偏差をMADとしたとき、M±(3×1.4826×MAD)" & s
                    End If
            End Select

        End If

    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpMe()
    End Sub
    ''' <summary>
    ''' The help topic depends on the mode and, in smoothing mode, on the chosen filter.
    ''' Savitzky-Golay and Butterworth have their own topics, and every other filter uses the
    ''' general smoothing topic.
    ''' </summary>
    Private Sub HelpMe()
        '説明
        Select Case nProcessMode
            Case 0 'スムージング
                If optFilter(2).Checked Then
                    ShowHelp(0, "sgolay", "")
                ElseIf optFilter(3).Checked Then
                    ShowHelp(0, "butterworth", "")
                Else
                    ShowHelp(0, "smoothing", "")
                End If
            Case 1 'リサンプリング
                ShowHelp(0, "resampling", "")
            Case 2 '外れ値の削除
                ShowHelp(0, "outliers", "")
        End Select

    End Sub

    ''' <summary>
    ''' The line color applies only to new copies (see the GroupApply calls), so the color button is
    ''' enabled only while chkNewObject is checked. It is re-synced each time the form is activated.
    ''' </summary>
    Private Sub frmSmoothing_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ColorButton1.Enabled = chkNewObject.Checked
    End Sub

    Private Sub frmSmoothing_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            HelpMe()
            e.Handled = True
        End If
    End Sub


    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        optFilter(0) = optFilter_Rect
        optFilter(1) = optFilter_Triangle
        optFilter(2) = optFilter_SGolay
        optFilter(3) = optFilter_Butter
        optFilter(4) = optFilter_Median

        optAlign(0) = optAlign_Center
        optAlign(1) = optAlign_Left
        optAlign(2) = optAlign_Right
        optResamp(0) = optResamp_Mean
        optResamp(1) = optResamp_Simple
        optResamp(2) = optResamp_Max
        optResamp(3) = optResamp_Min
        optResamp(4) = optResamp_Envelope
        optOutlier(0) = optOutlier_3s
        optOutlier(1) = optOutlier_Hampel
    End Sub
    Private Sub chkNewObject_CheckedChanged(sender As Object, e As EventArgs) Handles chkNewObject.CheckedChanged
        ColorButton1.Enabled = chkNewObject.Checked
    End Sub

    ''' <summary>
    ''' On any failed check the sub exits without setting DialogResult, so the modal dialog stays
    ''' open for correction. Setting OK closes it and lets the calling Do routine proceed.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Outlier mode (2) does not use the point count, so only smoothing and resampling require
        ' at least 2 points.
        If nProcessMode < 2 AndAlso txtNumPoints.Value <= 1 Then
            GMsgBox("処理点数は2点以上でなければなりません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        If nProcessMode = 0 Then 'スムージング
            If optFilter(2).Checked Then
                Dim nHW As Integer
                ' For Savitzky-Golay the half-width is floor(n/2), and the order must stay below 2
                ' × half-width. For example, n = 5 gives a half-width of 2, so orders up to 3 pass
                ' and order 4 is rejected; n = 4 gives the same limit.
                nHW = CInt2(Int(txtNumPoints.Value / 2))
                If txtOrder.Value >= 2 * nHW Then
                    GMsgBox("処理点数に比べて次数が高すぎます。", MsgBoxStyle.Information, "", Nothing, 0)
                    Exit Sub
                End If
            End If
            If optFilter(3).Checked Then
                ' The cutoff must lie strictly between 0 and 1. Both 0 and 1 themselves are
                ' rejected.
                If txtCutoff.Value <= 0 OrElse txtCutoff.Value >= 1 Then
                    GMsgBox("カットオフ値は0～1の範囲で、ナイキスト周波数(サンプリング周波数の1/2)に対するカットオフ周波数の比で指定してください。<BR>" &
                            "サンプリング周波数が1000 Hzでカットオフ周波数が20 Hzの場合、カットオフ値は 20/500 = 0.04 になります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            End If
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmSmoothing_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        With e.Graphics
            ' The separator is drawn 5 pixels below pnlResampling, across the form's client
            ' width.
            Dim y As Integer = pnlResampling.Top + pnlResampling.Height + 5
            .DrawLine(SystemPens.ControlDark, 0, y, Me.ClientSize.Width, y)
            .DrawLine(SystemPens.ControlLightLight, 0, y + 1, Me.ClientSize.Width, y + 1)
        End With
    End Sub


    Private Sub optFilter_Rect_CheckedChanged(sender As Object, e As EventArgs) Handles optFilter_Rect.CheckedChanged, optFilter_Triangle.CheckedChanged, optFilter_SGolay.CheckedChanged, optFilter_Butter.CheckedChanged, optFilter_Median.CheckedChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' If there is no active object, or the active object reports CanSmoothing = 0, a message
    ''' linked to the resampling help topic is shown and no dialog opens.
    ''' </summary>
    Public Sub DoResampling()
        Dim bNoLine As Boolean
        If MfActive Is Nothing Then
            'オブジェクトなし
            bNoLine = True
        Else
            '選択軸を調べる
            frmMain.AutoSelectFromAxis()
            'オブジェクトがあったが直線の点数が 2 点のオブジェクしかない
            If MfActive.CanSmoothing = 0 Then bNoLine = True
        End If
        If bNoLine Then
            frmMsgBox.SetHtmlHelp("resampling")
            GMsgBox("このコマンドは指定した点数ずつ区間平均などを行い、直線オブジェクトの頂点の数を減らします。" & msgSelectLineGroup(), MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        '中央に移動
        CenterAlign(Me, DLG_VERTPOS.DVP_Center)

        SetMode(1)

        ' pubNumResampling keeps the last accepted point count between calls. It is restored only
        ' if it has been set to a positive value.
        If pubNumResampling > 0 Then
            txtNumPoints.Text = CStr(pubNumResampling)
        End If
        If ShowDialog(frmMain) = DialogResult.OK Then
            ' Lets pending window messages, such as the repaint after the dialog closes, run
            ' before the processing loop.
            System.Windows.Forms.Application.DoEvents()
            'パラメータの設定
            Dim nNumber, nRatioAlign, nResampling As Integer
            '点数
            nNumber = CInt2(txtNumPoints.Value)
            pubNumResampling = nNumber
            ' Alignment codes: 0 = center (the default when neither other button is checked), 1 =
            ' left, 2 = right.
            If optAlign(1).Checked Then 'left
                nRatioAlign = 1
            ElseIf optAlign(2).Checked Then 'right
                nRatioAlign = 2
            End If
            ' Method codes: 0 = mean (default), 1 = simple thinning, 2 = max, 3 = min, 4 =
            ' envelope.
            If optResamp(1).Checked Then 'simple
                nResampling = 1
            ElseIf optResamp(2).Checked Then 'max
                nResampling = 2
            ElseIf optResamp(3).Checked Then 'min
                nResampling = 3
            ElseIf optResamp(4).Checked Then 'envelope
                nResampling = 4
            End If
            If nResampling = 1 Then
                nRatioAlign = -1
            End If

            '平滑化のパラメータ
            Dim bNewObject As Boolean
            Dim nLineColor As Integer
            Dim nResamp2 As Integer
            '新しいオブジェクトを作るかどうか
            bNewObject = chkNewObject.Checked
            nLineColor = ColorButton1.Color
            Dim cMfSmooth As New MfPageObj
            ' Only selected objects with NoParent set and a positive CanSmoothing are gathered
            ' into a separate collection. The loop below can then add new objects to the page
            ' without disturbing this iteration.
            For Each cMyMf As MfMake In MfCollection(MfPage)
                If cMyMf.Selected And cMyMf.NoParent AndAlso cMyMf.CanSmoothing > 0 Then
                    cMfSmooth.Add(cMyMf, Nothing, Nothing, Nothing)
                End If
            Next
            If cMfSmooth.Count <> 0 Then
                Me.Cursor = Cursors.WaitCursor
                ' SetUndo is called once, before any object is changed, so the whole batch is one
                ' step.
                frmMain.SetUndo(Nothing)
                Dim cMyNew As MfMake, cMyAxis As MfMake
                For Each cMyMf As MfMake In cMfSmooth
                    nResamp2 = nResampling
                    ' For max or min on an object that has an axis, the two codes swap when the
                    ' axis's evaluated LimY1Str is below its LimY2Str: 5 - 2 = 3 turns max into
                    ' min, and 5 - 3 = 2 turns min into max. Objects without an axis keep the
                    ' chosen code.
                    If nResampling = 2 Or nResampling = 3 Then '最大値 or 最小値
                        cMyAxis = FindAxis(cMyMf)
                        If cMyAxis IsNot Nothing Then
                            If Eval(cMyAxis.LimY1Str).Real < Eval(cMyAxis.LimY2Str).Real Then
                                nResamp2 = 5 - nResampling '2(max)->3(min), 3(min)->2(max)
                            End If
                        End If
                    End If

                    ' In new-object mode the group is copied and inserted right after the
                    ' original, and the selection moves to the copy. Only the copy is resampled
                    ' and recolored. If the original was the active object, the copy becomes
                    ' active.
                    If bNewObject Then
                        cMyNew = New MfMake
                        cMyMf.CopyGroup(cMyNew)
                        AddGroupAfter(cMyNew, cMyMf)
                        cMyMf.Selected = False
                        cMyNew.Selected = True
                        cMyNew.Resampling(nNumber, nRatioAlign, nResamp2)
                        cMyNew.GroupApply("LineColor", nLineColor)
                        If cMyMf Is MfActive Then
                            frmMain.SetMfActive(cMyNew, True)
                        End If
                    Else
                        cMyMf.Resampling(nNumber, nRatioAlign, nResamp2)
                    End If
                Next
                frmMain.bEditFlag = True

                frmMain.Redraw(False)
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same flow as DoResampling, but uses the smoothing panel, pubNumSmoothing and the
    ''' filter settings.
    ''' </summary>
    Public Sub DoSmoothing()
        Dim bNoLine As Boolean
        If MfActive Is Nothing Then
            'オブジェクトなし
            bNoLine = True
        Else
            '選択軸を調べる
            frmMain.AutoSelectFromAxis()
            'オブジェクトがあったが直線の点数が 2 点のオブジェクしかない
            If MfActive.CanSmoothing = 0 Then bNoLine = True
        End If
        If bNoLine Then
            frmMsgBox.SetHtmlHelp("smoothing")
            GMsgBox("このコマンドは直線オブジェクトをX方向またはY方向に平滑化します。" & msgSelectLineGroup(), MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        Dim i As Integer
        '中央に移動
        CenterAlign(Me, DLG_VERTPOS.DVP_Center)

        SetMode(0)

        If pubNumSmoothing > 0 Then
            txtNumPoints.Text = CStr(pubNumSmoothing)
        End If
        If ShowDialog(frmMain) = DialogResult.OK Then
            System.Windows.Forms.Application.DoEvents()
            '平滑化のパラメータ
            Dim nNumber As Integer
            Dim bSmoothX As Boolean
            Dim bSmoothY As Boolean
            Dim bNewObject As Boolean
            Dim nFilter As Integer
            Dim nLineColor As Integer
            Dim nOrderS As Integer
            Dim dCutoff As Single
            Dim nOrderB As Integer
            Dim bBidirectional As Boolean
            Dim nEdgeMode As Integer
            nNumber = CInt2(txtNumPoints.Value)
            pubNumSmoothing = nNumber
            nOrderS = CInt2(txtOrder.Value)
            'X、Y方向両方かどうか
            bSmoothX = chkSmoothX.Checked
            bSmoothY = chkSmoothY.Checked
            '新しいオブジェクトを作るかどうか
            bNewObject = chkNewObject.Checked
            nLineColor = ColorButton1.Color
            dCutoff = CSng(txtCutoff.Value)
            nOrderB = CInt2(txtButterOrder.Value)
            'フィルタの種類
            bBidirectional = chkBidirectional.Checked
            ' cmbEdge is set to index 0 on Load, so the edge mode is 0 unless the user changes it.
            nEdgeMode = cmbEdge.SelectedIndex
            ' nFilter ends as the index of the checked filter button: 0 rectangular, 1 triangular,
            ' 2 Savitzky-Golay, 3 Butterworth, 4 median.
            For i = 0 To UBound(optFilter)
                If optFilter(i).Checked Then
                    nFilter = i
                End If
            Next
            Dim cMfSmooth As New MfPageObj 'スムージングできるオブジェクトコレクション
            For Each cMyMf As MfMake In MfCollection(MfPage)
                If cMyMf.Selected And cMyMf.NoParent AndAlso cMyMf.CanSmoothing > 0 Then
                    cMfSmooth.Add(cMyMf, Nothing, Nothing, Nothing)
                End If
            Next
            If cMfSmooth.Count <> 0 Then
                ' Short-circuit order matters here. The confirmation box appears only for
                ' Butterworth when the active object has no axis, and choosing Cancel skips all
                ' processing. Only MfActive is tested, not every gathered object.
                If nFilter <> 3 OrElse FindAxis(MfActive) IsNot Nothing OrElse GMsgBox("折れ線オブジェクトが標軸上にない場合、Butterworthフィルタはガイド線からの差分に対してフィルタをかけます。<BR>" &
                        "このため座標軸上にある場合と比べて端点での振る舞いが異なることがあります。", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Cancel Then

                    Me.Cursor = Cursors.WaitCursor
                    frmMain.SetUndo(Nothing)
                    Dim cMyNew As MfMake
                    Dim cMyAxis As MfMake
                    For Each cMyMf As MfMake In cMfSmooth
                        If bNewObject Then
                            cMyNew = New MfMake
                            cMyMf.CopyGroup(cMyNew)
                            AddGroupAfter(cMyNew, cMyMf)
                            cMyMf.Selected = False
                            cMyNew.Selected = True
                            ' Filters 0 to 2 share Smoothing, which receives the filter index and
                            ' the Savitzky-Golay order. Butterworth uses the cutoff, order,
                            ' bidirectional flag and edge mode. The median filter uses only the
                            ' point count and the X/Y flags.
                            Select Case nFilter
                                Case 0 To 2 '矩形、三角、SGolay
                                    cMyNew.Smoothing(nNumber, bSmoothX, bSmoothY, nFilter, nOrderS)
                                Case 3  'Butterworth
                                    ' The axis is looked up for the copy itself and may be
                                    ' Nothing. The message above describes how the Butterworth
                                    ' filter behaves in that case.
                                    cMyAxis = FindAxis(cMyNew)
                                    cMyNew.BWFilter(cMyAxis, dCutoff, nOrderB, bBidirectional, nEdgeMode, bSmoothX, bSmoothY)
                                Case 4 '中央値
                                    cMyNew.MedianFilter(nNumber, bSmoothX, bSmoothY)
                            End Select
                            cMyNew.GroupApply("LineColor", nLineColor)
                            If cMyMf Is MfActive Then
                                frmMain.SetMfActive(cMyNew, True)
                            End If
                        Else
                            Select Case nFilter
                                Case 0 To 2
                                    cMyMf.Smoothing(nNumber, bSmoothX, bSmoothY, nFilter, nOrderS)
                                Case 3  'Butterworth
                                    cMyAxis = FindAxis(cMyMf)
                                    cMyMf.BWFilter(cMyAxis, dCutoff, nOrderB, bBidirectional, nEdgeMode, bSmoothX, bSmoothY)
                                Case 4
                                    cMyMf.MedianFilter(nNumber, bSmoothX, bSmoothY)
                            End Select
                        End If
                    Next
                    frmMain.bEditFlag = True
                    frmMain.Redraw(False)
                    Me.Cursor = Cursors.Default
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appended to each no-object message. It starts with a line break tag, because GMsgBox text
    ''' uses "&lt;BR&gt;" for line breaks.
    ''' </summary>
    Private Function msgSelectLineGroup() As String
        msgSelectLineGroup = "<BR>直線オブジェクトまたは直線のグループを選択してから実行してください。"
    End Function

    Public Sub DoRemoveOutlier()
        Dim bNoLine As Boolean
        If MfActive Is Nothing Then
            'オブジェクトなし
            bNoLine = True
        Else
            '選択軸を調べる
            frmMain.AutoSelectFromAxis()
            'オブジェクトがあったが直線の点数が 2 点のオブジェクしかない
            If MfActive.CanSmoothing = 0 Then bNoLine = True
        End If
        If bNoLine Then
            frmMsgBox.SetHtmlHelp("outliers")
            GMsgBox("このコマンドはY方向の外れ値を検出し、外れ値の前後の点で直線補間します。" & msgSelectLineGroup(), MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        Dim dFactor As Double
        '中央に移動
        CenterAlign(Me, DLG_VERTPOS.DVP_Center)

        SetMode(2)

        If ShowDialog(frmMain) = DialogResult.OK Then
            System.Windows.Forms.Application.DoEvents()

            ' The factor text goes through Eval, so expressions are accepted. Any result of 1 or
            ' less is raised to 1.
            dFactor = Eval(txtOutlierFactor.Text).Real
            If dFactor <= 1 Then dFactor = 1

            Dim nRejectionMethod As Integer
            Dim bNewObject As Boolean
            Dim nLineColor As Integer

            ' Rejection method code: 0 = mean ± factor·σ, 1 = the median/MAD rule (the second
            ' outlier button).
            If optOutlier(1).Checked Then
                nRejectionMethod = 1
            End If
            '新しいオブジェクトを作るかどうか
            bNewObject = chkNewObject.Checked
            nLineColor = ColorButton1.Color
            Dim bInterpolate As Boolean
            bInterpolate = chkInterpolate.Checked
            Dim cMfSmooth As New MfPageObj
            For Each cMyMf As MfMake In MfCollection(MfPage)
                If cMyMf.Selected AndAlso cMyMf.NoParent AndAlso cMyMf.CanSmoothing > 0 Then
                    cMfSmooth.Add(cMyMf, Nothing, Nothing, Nothing)
                End If
            Next
            If cMfSmooth.Count <> 0 Then
                Me.Cursor = Cursors.WaitCursor
                frmMain.SetUndo(Nothing)
                Dim cMyNew As MfMake
                Dim nRemoved As Integer, nTmp As Integer
                For Each cMyMf As MfMake In cMfSmooth
                    If bNewObject Then
                        cMyNew = New MfMake
                        cMyMf.CopyGroup(cMyNew)
                        ' In new-object mode the copy is processed before it is added. It is
                        ' inserted, selected and recolored only if RemoveOutlier reports at least
                        ' one outlier; otherwise the copy is dropped and the original stays
                        ' selected.
                        nTmp = cMyNew.RemoveOutlier(nRejectionMethod, dFactor, bInterpolate)
                        If nTmp > 0 Then
                            nRemoved += nTmp
                            AddGroupAfter(cMyNew, cMyMf)
                            cMyMf.Selected = False
                            cMyNew.Selected = True
                            cMyNew.GroupApply("LineColor", nLineColor)
                            If cMyMf Is MfActive Then
                                frmMain.SetMfActive(cMyNew, True)
                            End If
                        End If
                    Else
                        ' RemoveOutlier returns the number of points it handled, and the counts
                        ' are summed across all objects for the final message.
                        nRemoved += cMyMf.RemoveOutlier(nRejectionMethod, dFactor, bInterpolate)
                    End If
                Next
                frmMain.bEditFlag = True
                frmMain.Redraw(False)
                Me.Cursor = Cursors.Default
                ' The summary appears after the redraw. It reports the total count, or says that
                ' no outliers were found.
                If nRemoved > 0 Then
                    GMsgBox(nRemoved & "個の外れ値を処理しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Else
                    GMsgBox("外れ値はありませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If
            End If
        End If
    End Sub

    Private Sub frmSmoothing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbEdge.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Re-runs EnableButtons so the resampling description and the alignment buttons' enabled state
    ''' follow the chosen method.
    ''' </summary>
    Private Sub optResamp_Mean_CheckedChanged(sender As Object, e As EventArgs) Handles optResamp_Mean.CheckedChanged, optResamp_Max.CheckedChanged, optResamp_Min.CheckedChanged, optResamp_Simple.CheckedChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Switching the outlier method only changes the formula shown in lblInfo.
    ''' </summary>
    Private Sub optOutlier_3s_CheckedChanged(sender As Object, e As EventArgs) Handles optOutlier_3s.CheckedChanged, optOutlier_Hampel.CheckedChanged
        EnableButtons()
    End Sub
End Class
