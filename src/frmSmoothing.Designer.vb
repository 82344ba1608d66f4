<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSmoothing
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkNewObject = New System.Windows.Forms.CheckBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkBidirectional = New System.Windows.Forms.CheckBox()
        Me.optFilter_Butter = New System.Windows.Forms.RadioButton()
        Me.optFilter_SGolay = New System.Windows.Forms.RadioButton()
        Me.optFilter_Triangle = New System.Windows.Forms.RadioButton()
        Me.optFilter_Rect = New System.Windows.Forms.RadioButton()
        Me.optFilter_Median = New System.Windows.Forms.RadioButton()
        Me.optAlign_Right = New System.Windows.Forms.RadioButton()
        Me.optAlign_Left = New System.Windows.Forms.RadioButton()
        Me.optAlign_Center = New System.Windows.Forms.RadioButton()
        Me.optResamp_Envelope = New System.Windows.Forms.RadioButton()
        Me.optResamp_Min = New System.Windows.Forms.RadioButton()
        Me.optResamp_Max = New System.Windows.Forms.RadioButton()
        Me.optResamp_Simple = New System.Windows.Forms.RadioButton()
        Me.optResamp_Mean = New System.Windows.Forms.RadioButton()
        Me.txtCutoff = New XText()
        Me.chkInterpolate = New System.Windows.Forms.CheckBox()
        Me.pnlSmoothing = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbEdge = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtButterOrder = New SpinButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtOrder = New SpinButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkSmoothY = New System.Windows.Forms.CheckBox()
        Me.chkSmoothX = New System.Windows.Forms.CheckBox()
        Me.pnlResampling = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlOutlier = New System.Windows.Forms.Panel()
        Me.txtOutlierFactor = New XText()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.optOutlier_Hampel = New System.Windows.Forms.RadioButton()
        Me.optOutlier_3s = New System.Windows.Forms.RadioButton()
        Me.ColorButton1 = New ColorButton()
        Me.txtNumPoints = New SpinButton()
        Me.pnlSmoothing.SuspendLayout()
        Me.pnlResampling.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlOutlier.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "処理の点数(&N):"
        '
        'chkNewObject
        '
        Me.chkNewObject.AutoSize = True
        Me.chkNewObject.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkNewObject.Location = New System.Drawing.Point(11, 39)
        Me.chkNewObject.Name = "chkNewObject"
        Me.chkNewObject.Size = New System.Drawing.Size(158, 17)
        Me.chkNewObject.TabIndex = 2
        Me.chkNewObject.Text = "元のオブジェクトを残す(&O)"
        Me.chkNewObject.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(8, 300)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(323, 54)
        Me.lblInfo.TabIndex = 25
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(231, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(231, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(231, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "新しいオブジェクトの色:"
        '
        'chkBidirectional
        '
        Me.chkBidirectional.AutoSize = True
        Me.chkBidirectional.Location = New System.Drawing.Point(167, 170)
        Me.chkBidirectional.Name = "chkBidirectional"
        Me.chkBidirectional.Size = New System.Drawing.Size(83, 17)
        Me.chkBidirectional.TabIndex = 26
        Me.chkBidirectional.Text = "両方向(&W)"
        Me.ToolTip1.SetToolTip(Me.chkBidirectional, "フィルタを順方向にかけた後、逆方向にかけて位相のずれを相殺します。")
        Me.chkBidirectional.UseVisualStyleBackColor = True
        '
        'optFilter_Butter
        '
        Me.optFilter_Butter.AutoSize = True
        Me.optFilter_Butter.Location = New System.Drawing.Point(155, 48)
        Me.optFilter_Butter.Name = "optFilter_Butter"
        Me.optFilter_Butter.Size = New System.Drawing.Size(114, 17)
        Me.optFilter_Butter.TabIndex = 19
        Me.optFilter_Butter.Text = "Butterworth (&B)"
        Me.ToolTip1.SetToolTip(Me.optFilter_Butter, "n次Butterworthフィルタで平滑化します。")
        Me.optFilter_Butter.UseVisualStyleBackColor = True
        '
        'optFilter_SGolay
        '
        Me.optFilter_SGolay.AutoSize = True
        Me.optFilter_SGolay.Location = New System.Drawing.Point(0, 108)
        Me.optFilter_SGolay.Name = "optFilter_SGolay"
        Me.optFilter_SGolay.Size = New System.Drawing.Size(129, 17)
        Me.optFilter_SGolay.TabIndex = 16
        Me.optFilter_SGolay.Text = "Savitzky-Golay (&S)"
        Me.ToolTip1.SetToolTip(Me.optFilter_SGolay, "n次多項式に近似して平滑化します。")
        Me.optFilter_SGolay.UseVisualStyleBackColor = True
        '
        'optFilter_Triangle
        '
        Me.optFilter_Triangle.AutoSize = True
        Me.optFilter_Triangle.Location = New System.Drawing.Point(0, 68)
        Me.optFilter_Triangle.Name = "optFilter_Triangle"
        Me.optFilter_Triangle.Size = New System.Drawing.Size(103, 17)
        Me.optFilter_Triangle.TabIndex = 14
        Me.optFilter_Triangle.Text = "三角フィルタ(&T)"
        Me.ToolTip1.SetToolTip(Me.optFilter_Triangle, "中央ほど重みを大きくして平滑化します。")
        Me.optFilter_Triangle.UseVisualStyleBackColor = True
        '
        'optFilter_Rect
        '
        Me.optFilter_Rect.AutoSize = True
        Me.optFilter_Rect.Checked = True
        Me.optFilter_Rect.Location = New System.Drawing.Point(0, 48)
        Me.optFilter_Rect.Name = "optFilter_Rect"
        Me.optFilter_Rect.Size = New System.Drawing.Size(102, 17)
        Me.optFilter_Rect.TabIndex = 13
        Me.optFilter_Rect.TabStop = True
        Me.optFilter_Rect.Text = "矩形フィルタ(&E)"
        Me.ToolTip1.SetToolTip(Me.optFilter_Rect, "均等に重み付けして平滑化します。")
        Me.optFilter_Rect.UseVisualStyleBackColor = True
        '
        'optFilter_Median
        '
        Me.optFilter_Median.AutoSize = True
        Me.optFilter_Median.Location = New System.Drawing.Point(0, 88)
        Me.optFilter_Median.Name = "optFilter_Median"
        Me.optFilter_Median.Size = New System.Drawing.Size(118, 17)
        Me.optFilter_Median.TabIndex = 15
        Me.optFilter_Median.Text = "中央値フィルタ(&M)"
        Me.ToolTip1.SetToolTip(Me.optFilter_Median, "区間の中央値を選択します。")
        Me.optFilter_Median.UseVisualStyleBackColor = True
        '
        'optAlign_Right
        '
        Me.optAlign_Right.AutoSize = True
        Me.optAlign_Right.Location = New System.Drawing.Point(8, 60)
        Me.optAlign_Right.Name = "optAlign_Right"
        Me.optAlign_Right.Size = New System.Drawing.Size(77, 17)
        Me.optAlign_Right.TabIndex = 11
        Me.optAlign_Right.Text = "右揃え(&R)"
        Me.ToolTip1.SetToolTip(Me.optAlign_Right, "X座標として各区間の最後の点を使います。")
        Me.optAlign_Right.UseVisualStyleBackColor = True
        '
        'optAlign_Left
        '
        Me.optAlign_Left.AutoSize = True
        Me.optAlign_Left.Location = New System.Drawing.Point(8, 40)
        Me.optAlign_Left.Name = "optAlign_Left"
        Me.optAlign_Left.Size = New System.Drawing.Size(76, 17)
        Me.optAlign_Left.TabIndex = 10
        Me.optAlign_Left.Text = "左揃え(&L)"
        Me.ToolTip1.SetToolTip(Me.optAlign_Left, "X座標として各区間の最初の点を使います。")
        Me.optAlign_Left.UseVisualStyleBackColor = True
        '
        'optAlign_Center
        '
        Me.optAlign_Center.AutoSize = True
        Me.optAlign_Center.Checked = True
        Me.optAlign_Center.Location = New System.Drawing.Point(8, 20)
        Me.optAlign_Center.Name = "optAlign_Center"
        Me.optAlign_Center.Size = New System.Drawing.Size(91, 17)
        Me.optAlign_Center.TabIndex = 9
        Me.optAlign_Center.TabStop = True
        Me.optAlign_Center.Text = "中央揃え(&C)"
        Me.ToolTip1.SetToolTip(Me.optAlign_Center, "X座標として各区間の平均値を使います。")
        Me.optAlign_Center.UseVisualStyleBackColor = True
        '
        'optResamp_Envelope
        '
        Me.optResamp_Envelope.AutoSize = True
        Me.optResamp_Envelope.Location = New System.Drawing.Point(8, 100)
        Me.optResamp_Envelope.Name = "optResamp_Envelope"
        Me.optResamp_Envelope.Size = New System.Drawing.Size(79, 17)
        Me.optResamp_Envelope.TabIndex = 4
        Me.optResamp_Envelope.Text = "包絡線(E)"
        Me.ToolTip1.SetToolTip(Me.optResamp_Envelope, "区間ごとの最小値と最大値を使って包絡線を描きます。")
        Me.optResamp_Envelope.UseVisualStyleBackColor = True
        '
        'optResamp_Min
        '
        Me.optResamp_Min.AutoSize = True
        Me.optResamp_Min.Location = New System.Drawing.Point(8, 80)
        Me.optResamp_Min.Name = "optResamp_Min"
        Me.optResamp_Min.Size = New System.Drawing.Size(114, 17)
        Me.optResamp_Min.TabIndex = 3
        Me.optResamp_Min.Text = "区間内最小値(&I)"
        Me.ToolTip1.SetToolTip(Me.optResamp_Min, "区間ごとの最小値を計算します。")
        Me.optResamp_Min.UseVisualStyleBackColor = True
        '
        'optResamp_Max
        '
        Me.optResamp_Max.AutoSize = True
        Me.optResamp_Max.Location = New System.Drawing.Point(8, 60)
        Me.optResamp_Max.Name = "optResamp_Max"
        Me.optResamp_Max.Size = New System.Drawing.Size(119, 17)
        Me.optResamp_Max.TabIndex = 2
        Me.optResamp_Max.Text = "区間内最大値(&A)"
        Me.ToolTip1.SetToolTip(Me.optResamp_Max, "区間ごとの最大値を計算します。")
        Me.optResamp_Max.UseVisualStyleBackColor = True
        '
        'optResamp_Simple
        '
        Me.optResamp_Simple.AutoSize = True
        Me.optResamp_Simple.Location = New System.Drawing.Point(8, 40)
        Me.optResamp_Simple.Name = "optResamp_Simple"
        Me.optResamp_Simple.Size = New System.Drawing.Size(77, 17)
        Me.optResamp_Simple.TabIndex = 1
        Me.optResamp_Simple.Text = "間引き(&U)"
        Me.ToolTip1.SetToolTip(Me.optResamp_Simple, "各区間の最初の点だけを残します。")
        Me.optResamp_Simple.UseVisualStyleBackColor = True
        '
        'optResamp_Mean
        '
        Me.optResamp_Mean.AutoSize = True
        Me.optResamp_Mean.Checked = True
        Me.optResamp_Mean.Location = New System.Drawing.Point(8, 20)
        Me.optResamp_Mean.Name = "optResamp_Mean"
        Me.optResamp_Mean.Size = New System.Drawing.Size(95, 17)
        Me.optResamp_Mean.TabIndex = 0
        Me.optResamp_Mean.TabStop = True
        Me.optResamp_Mean.Text = "区間平均(&M)"
        Me.ToolTip1.SetToolTip(Me.optResamp_Mean, "区間ごとの平均値を計算します。")
        Me.optResamp_Mean.UseVisualStyleBackColor = True
        '
        'txtCutoff
        '
        Me.txtCutoff.DisableAutoSelect = False
        Me.txtCutoff.DisableF2Edit = False
        Me.txtCutoff.HandleReturn = False
        Me.txtCutoff.Location = New System.Drawing.Point(240, 94)
        Me.txtCutoff.Name = "txtCutoff"
        Me.txtCutoff.Size = New System.Drawing.Size(73, 20)
        Me.txtCutoff.TabIndex = 23
        Me.txtCutoff.Text = "0.5"
        Me.ToolTip1.SetToolTip(Me.txtCutoff, "ナイキスト周波数(サンプリング周波数の1/2)に対するカットオフ周波数の比を0～1の範囲で指定します。")
        '
        'chkInterpolate
        '
        Me.chkInterpolate.AutoSize = True
        Me.chkInterpolate.Checked = True
        Me.chkInterpolate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInterpolate.Location = New System.Drawing.Point(14, 94)
        Me.chkInterpolate.Name = "chkInterpolate"
        Me.chkInterpolate.Size = New System.Drawing.Size(281, 17)
        Me.chkInterpolate.TabIndex = 31
        Me.chkInterpolate.Text = "外れ値を削除後に、前後の点で直線補間する(&L)"
        Me.ToolTip1.SetToolTip(Me.chkInterpolate, "外れ値の前後の点で直線補間します。")
        Me.chkInterpolate.UseVisualStyleBackColor = True
        '
        'pnlSmoothing
        '
        Me.pnlSmoothing.Controls.Add(Me.Label6)
        Me.pnlSmoothing.Controls.Add(Me.cmbEdge)
        Me.pnlSmoothing.Controls.Add(Me.optFilter_Median)
        Me.pnlSmoothing.Controls.Add(Me.chkBidirectional)
        Me.pnlSmoothing.Controls.Add(Me.txtCutoff)
        Me.pnlSmoothing.Controls.Add(Me.Label5)
        Me.pnlSmoothing.Controls.Add(Me.txtButterOrder)
        Me.pnlSmoothing.Controls.Add(Me.Label4)
        Me.pnlSmoothing.Controls.Add(Me.optFilter_Butter)
        Me.pnlSmoothing.Controls.Add(Me.txtOrder)
        Me.pnlSmoothing.Controls.Add(Me.Label3)
        Me.pnlSmoothing.Controls.Add(Me.optFilter_SGolay)
        Me.pnlSmoothing.Controls.Add(Me.optFilter_Triangle)
        Me.pnlSmoothing.Controls.Add(Me.optFilter_Rect)
        Me.pnlSmoothing.Controls.Add(Me.chkSmoothY)
        Me.pnlSmoothing.Controls.Add(Me.chkSmoothX)
        Me.pnlSmoothing.Location = New System.Drawing.Point(358, 92)
        Me.pnlSmoothing.Name = "pnlSmoothing"
        Me.pnlSmoothing.Size = New System.Drawing.Size(323, 194)
        Me.pnlSmoothing.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(164, 122)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(113, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "端点の延長方法(&G)"
        '
        'cmbEdge
        '
        Me.cmbEdge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEdge.FormattingEnabled = True
        Me.cmbEdge.Items.AddRange(New Object() {"0で埋める", "端点の値で埋める", "ミラーリング"})
        Me.cmbEdge.Location = New System.Drawing.Point(187, 143)
        Me.cmbEdge.Name = "cmbEdge"
        Me.cmbEdge.Size = New System.Drawing.Size(126, 21)
        Me.cmbEdge.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(164, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "カットオフ(&F):"
        '
        'txtButterOrder
        '
        Me.txtButterOrder.DisableF2Edit = False
        Me.txtButterOrder.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtButterOrder.Location = New System.Drawing.Point(240, 68)
        Me.txtButterOrder.Maximum = 32767.0!
        Me.txtButterOrder.Minimum = 0.0!
        Me.txtButterOrder.Name = "txtButterOrder"
        Me.txtButterOrder.Size = New System.Drawing.Size(73, 20)
        Me.txtButterOrder.SmallChange = 1.0!
        Me.txtButterOrder.SpinDisabled = False
        Me.txtButterOrder.TabIndex = 21
        Me.txtButterOrder.Text = "2"
        Me.txtButterOrder.ToolTipString = "Butterworthフィルタの次数を設定します。"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(164, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "次数(&K):"
        '
        'txtOrder
        '
        Me.txtOrder.DisableF2Edit = False
        Me.txtOrder.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrder.Location = New System.Drawing.Point(69, 128)
        Me.txtOrder.Maximum = 32767.0!
        Me.txtOrder.Minimum = 0.0!
        Me.txtOrder.Name = "txtOrder"
        Me.txtOrder.Size = New System.Drawing.Size(73, 20)
        Me.txtOrder.SmallChange = 1.0!
        Me.txtOrder.SpinDisabled = False
        Me.txtOrder.TabIndex = 18
        Me.txtOrder.Text = "2"
        Me.txtOrder.ToolTipString = "Savitzky-Golayフィルタの次数を設定します。"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "次数(&P):"
        '
        'chkSmoothY
        '
        Me.chkSmoothY.AutoSize = True
        Me.chkSmoothY.Checked = True
        Me.chkSmoothY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSmoothY.Location = New System.Drawing.Point(0, 23)
        Me.chkSmoothY.Name = "chkSmoothY"
        Me.chkSmoothY.Size = New System.Drawing.Size(126, 17)
        Me.chkSmoothY.TabIndex = 12
        Me.chkSmoothY.Text = "Y方向の平滑化(&Y)"
        Me.chkSmoothY.UseVisualStyleBackColor = True
        '
        'chkSmoothX
        '
        Me.chkSmoothX.AutoSize = True
        Me.chkSmoothX.Location = New System.Drawing.Point(0, 3)
        Me.chkSmoothX.Name = "chkSmoothX"
        Me.chkSmoothX.Size = New System.Drawing.Size(126, 17)
        Me.chkSmoothX.TabIndex = 11
        Me.chkSmoothX.Text = "X方向の平滑化(&X)"
        Me.chkSmoothX.UseVisualStyleBackColor = True
        '
        'pnlResampling
        '
        Me.pnlResampling.Controls.Add(Me.GroupBox2)
        Me.pnlResampling.Controls.Add(Me.GroupBox1)
        Me.pnlResampling.Location = New System.Drawing.Point(8, 92)
        Me.pnlResampling.Name = "pnlResampling"
        Me.pnlResampling.Size = New System.Drawing.Size(323, 194)
        Me.pnlResampling.TabIndex = 5
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optResamp_Envelope)
        Me.GroupBox2.Controls.Add(Me.optResamp_Min)
        Me.GroupBox2.Controls.Add(Me.optResamp_Max)
        Me.GroupBox2.Controls.Add(Me.optResamp_Simple)
        Me.GroupBox2.Controls.Add(Me.optResamp_Mean)
        Me.GroupBox2.Location = New System.Drawing.Point(168, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(138, 136)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "処理:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optAlign_Right)
        Me.GroupBox1.Controls.Add(Me.optAlign_Left)
        Me.GroupBox1.Controls.Add(Me.optAlign_Center)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(138, 136)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "配置："
        '
        'pnlOutlier
        '
        Me.pnlOutlier.Controls.Add(Me.txtOutlierFactor)
        Me.pnlOutlier.Controls.Add(Me.Label7)
        Me.pnlOutlier.Controls.Add(Me.chkInterpolate)
        Me.pnlOutlier.Controls.Add(Me.optOutlier_Hampel)
        Me.pnlOutlier.Controls.Add(Me.optOutlier_3s)
        Me.pnlOutlier.Location = New System.Drawing.Point(358, 300)
        Me.pnlOutlier.Name = "pnlOutlier"
        Me.pnlOutlier.Size = New System.Drawing.Size(323, 194)
        Me.pnlOutlier.TabIndex = 26
        '
        'txtOutlierFactor
        '
        Me.txtOutlierFactor.DisableAutoSelect = False
        Me.txtOutlierFactor.DisableF2Edit = False
        Me.txtOutlierFactor.HandleReturn = False
        Me.txtOutlierFactor.Location = New System.Drawing.Point(144, 64)
        Me.txtOutlierFactor.Name = "txtOutlierFactor"
        Me.txtOutlierFactor.Size = New System.Drawing.Size(54, 20)
        Me.txtOutlierFactor.TabIndex = 30
        Me.txtOutlierFactor.Text = "3"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(127, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "外れ値の識別係数(&K):"
        '
        'optOutlier_Hampel
        '
        Me.optOutlier_Hampel.AutoSize = True
        Me.optOutlier_Hampel.Location = New System.Drawing.Point(0, 35)
        Me.optOutlier_Hampel.Name = "optOutlier_Hampel"
        Me.optOutlier_Hampel.Size = New System.Drawing.Size(120, 17)
        Me.optOutlier_Hampel.TabIndex = 28
        Me.optOutlier_Hampel.Text = "Hampel識別法(&H)"
        Me.optOutlier_Hampel.UseVisualStyleBackColor = True
        '
        'optOutlier_3s
        '
        Me.optOutlier_3s.AutoSize = True
        Me.optOutlier_3s.Checked = True
        Me.optOutlier_3s.Location = New System.Drawing.Point(0, 12)
        Me.optOutlier_3s.Name = "optOutlier_3s"
        Me.optOutlier_3s.Size = New System.Drawing.Size(74, 17)
        Me.optOutlier_3s.TabIndex = 27
        Me.optOutlier_3s.TabStop = True
        Me.optOutlier_3s.Text = "3σ法(&S)"
        Me.optOutlier_3s.UseVisualStyleBackColor = True
        '
        'ColorButton1
        '
        Me.ColorButton1.Color = CType(0, UInteger)
        Me.ColorButton1.Color2 = CType(0, UInteger)
        Me.ColorButton1.DefaultColor = System.Drawing.Color.Black
        Me.ColorButton1.DisableTransparent = False
        Me.ColorButton1.Location = New System.Drawing.Point(154, 58)
        Me.ColorButton1.Name = "ColorButton1"
        Me.ColorButton1.Size = New System.Drawing.Size(66, 21)
        Me.ColorButton1.TabIndex = 4
        Me.ColorButton1.ToolTipString = ""
        Me.ColorButton1.Transparent = False
        '
        'txtNumPoints
        '
        Me.txtNumPoints.DisableF2Edit = False
        Me.txtNumPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumPoints.Location = New System.Drawing.Point(107, 10)
        Me.txtNumPoints.Maximum = 32767.0!
        Me.txtNumPoints.Minimum = 0.0!
        Me.txtNumPoints.Name = "txtNumPoints"
        Me.txtNumPoints.Size = New System.Drawing.Size(74, 20)
        Me.txtNumPoints.SmallChange = 1.0!
        Me.txtNumPoints.SpinDisabled = False
        Me.txtNumPoints.TabIndex = 1
        Me.txtNumPoints.Text = "5"
        Me.txtNumPoints.ToolTipString = ""
        '
        'frmSmoothing
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(339, 366)
        Me.Controls.Add(Me.pnlOutlier)
        Me.Controls.Add(Me.pnlSmoothing)
        Me.Controls.Add(Me.ColorButton1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.chkNewObject)
        Me.Controls.Add(Me.txtNumPoints)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlResampling)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSmoothing"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "折れ線のスムージング／リサンプリング"
        Me.pnlSmoothing.ResumeLayout(False)
        Me.pnlSmoothing.PerformLayout()
        Me.pnlResampling.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlOutlier.ResumeLayout(False)
        Me.pnlOutlier.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents txtNumPoints As SpinButton
    Friend WithEvents chkNewObject As CheckBox
    Friend WithEvents lblInfo As Label
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents ColorButton1 As ColorButton
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents pnlSmoothing As Panel
    Friend WithEvents chkBidirectional As CheckBox
    Friend WithEvents txtCutoff As XText
    Friend WithEvents Label5 As Label
    Friend WithEvents txtButterOrder As SpinButton
    Friend WithEvents Label4 As Label
    Friend WithEvents optFilter_Butter As RadioButton
    Friend WithEvents txtOrder As SpinButton
    Friend WithEvents Label3 As Label
    Friend WithEvents optFilter_SGolay As RadioButton
    Friend WithEvents optFilter_Triangle As RadioButton
    Friend WithEvents optFilter_Rect As RadioButton
    Friend WithEvents chkSmoothY As CheckBox
    Friend WithEvents chkSmoothX As CheckBox
    Friend WithEvents pnlResampling As Panel
    Friend WithEvents optFilter_Median As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents cmbEdge As ComboBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optAlign_Right As RadioButton
    Friend WithEvents optAlign_Left As RadioButton
    Friend WithEvents optAlign_Center As RadioButton
    Friend WithEvents optResamp_Min As RadioButton
    Friend WithEvents optResamp_Max As RadioButton
    Friend WithEvents optResamp_Simple As RadioButton
    Friend WithEvents optResamp_Mean As RadioButton
    Friend WithEvents optResamp_Envelope As RadioButton
    Friend WithEvents pnlOutlier As Panel
    Friend WithEvents optOutlier_Hampel As RadioButton
    Friend WithEvents optOutlier_3s As RadioButton
    Friend WithEvents chkInterpolate As CheckBox
    Friend WithEvents txtOutlierFactor As XText
    Friend WithEvents Label7 As Label
End Class
