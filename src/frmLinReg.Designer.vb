Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLinReg
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Private components As IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        GroupBox1 = New GroupBox()
        optEquation_15 = New RadioButton()
        optEquation_14 = New RadioButton()
        cmdScan = New Button()
        optEquation_9 = New RadioButton()
        optEquation_8 = New RadioButton()
        optEquation_7 = New RadioButton()
        optEquation_6 = New RadioButton()
        optEquation_13 = New RadioButton()
        optEquation_12 = New RadioButton()
        optEquation_5 = New RadioButton()
        optEquation_4 = New RadioButton()
        optEquation_11 = New RadioButton()
        optEquation_10 = New RadioButton()
        optEquation_3 = New RadioButton()
        optEquation_2 = New RadioButton()
        optEquation_1 = New RadioButton()
        optEquation_0 = New RadioButton()
        Label1 = New Label()
        Label2 = New Label()
        GroupBox2 = New GroupBox()
        PictureBox1 = New PictureBox()
        picSample = New PictureBox()
        cmdMinMax = New Button()
        cmdSample = New Button()
        txtComment = New TextBox()
        PopupMenuCommentEdit = New ContextMenuStrip(components)
        PopupMenuCopy = New ToolStripMenuItem()
        PopupMenuCopyTab = New ToolStripMenuItem()
        PopupMenuCopyCR = New ToolStripMenuItem()
        PopupMenuCopyRepTab = New ToolStripMenuItem()
        ToolStripSeparator1 = New ToolStripSeparator()
        PopupMenuSelectAll = New ToolStripMenuItem()
        cmdCancel = New Button()
        cmdOK = New Button()
        cmdHelp = New Button()
        ToolTip1 = New ToolTip(components)
        chkAOStyle = New CheckBox()
        chkAOColor = New CheckBox()
        chkLogX = New CheckBox()
        chkLogY = New CheckBox()
        Label3 = New Label()
        txtMaxX = New XText()
        txtMinX = New XText()
        txtMinY = New XText()
        txtMaxY = New XText()
        txtOrder = New SpinButton()
        txtConstant = New XText()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        CType(PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(picSample, System.ComponentModel.ISupportInitialize).BeginInit()
        PopupMenuCommentEdit.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(optEquation_15)
        GroupBox1.Controls.Add(optEquation_14)
        GroupBox1.Controls.Add(cmdScan)
        GroupBox1.Controls.Add(optEquation_9)
        GroupBox1.Controls.Add(optEquation_8)
        GroupBox1.Controls.Add(optEquation_7)
        GroupBox1.Controls.Add(optEquation_6)
        GroupBox1.Controls.Add(optEquation_13)
        GroupBox1.Controls.Add(optEquation_12)
        GroupBox1.Controls.Add(optEquation_5)
        GroupBox1.Controls.Add(optEquation_4)
        GroupBox1.Controls.Add(optEquation_11)
        GroupBox1.Controls.Add(optEquation_10)
        GroupBox1.Controls.Add(optEquation_3)
        GroupBox1.Controls.Add(optEquation_2)
        GroupBox1.Controls.Add(optEquation_1)
        GroupBox1.Controls.Add(optEquation_0)
        GroupBox1.Location = New Point(8, 8)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(292, 344)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        GroupBox1.Text = "関数(&F):"
        ' 
        ' optEquation_15
        ' 
        optEquation_15.AutoSize = True
        optEquation_15.Location = New Point(8, 316)
        optEquation_15.Name = "optEquation_15"
        optEquation_15.Size = New Size(232, 17)
        optEquation_15.TabIndex = 16
        optEquation_15.Text = "全最小二乗回帰 (total least squares)"
        optEquation_15.UseVisualStyleBackColor = True
        ' 
        ' optEquation_14
        ' 
        optEquation_14.AutoSize = True
        optEquation_14.Location = New Point(8, 296)
        optEquation_14.Name = "optEquation_14"
        optEquation_14.Size = New Size(145, 17)
        optEquation_14.TabIndex = 15
        optEquation_14.Text = "主軸回帰 (major axis)"
        optEquation_14.UseVisualStyleBackColor = True
        ' 
        ' cmdScan
        ' 
        cmdScan.Location = New Point(184, 16)
        cmdScan.Name = "cmdScan"
        cmdScan.Size = New Size(100, 24)
        cmdScan.TabIndex = 14
        cmdScan.Text = "スキャン(&A)"
        ToolTip1.SetToolTip(cmdScan, "多項式を除く関数の中からr値が最も大きくなるものを検索します。")
        cmdScan.UseVisualStyleBackColor = True
        ' 
        ' optEquation_9
        ' 
        optEquation_9.AutoSize = True
        optEquation_9.Location = New Point(8, 276)
        optEquation_9.Name = "optEquation_9"
        optEquation_9.Size = New Size(240, 17)
        optEquation_9.TabIndex = 13
        optEquation_9.Text = "多項式: y = C+a1*x+a2*x^2+a3*x^3+..."
        optEquation_9.UseVisualStyleBackColor = True
        ' 
        ' optEquation_8
        ' 
        optEquation_8.AutoSize = True
        optEquation_8.Location = New Point(8, 256)
        optEquation_8.Name = "optEquation_8"
        optEquation_8.Size = New Size(244, 17)
        optEquation_8.TabIndex = 12
        optEquation_8.Text = "多項式: y = a0+a1*x+a2*x^2+a3*x^3+..."
        optEquation_8.UseVisualStyleBackColor = True
        ' 
        ' optEquation_7
        ' 
        optEquation_7.AutoSize = True
        optEquation_7.Location = New Point(8, 236)
        optEquation_7.Name = "optEquation_7"
        optEquation_7.Size = New Size(112, 17)
        optEquation_7.TabIndex = 11
        optEquation_7.Text = "累乗: y = C*x^a"
        optEquation_7.UseVisualStyleBackColor = True
        ' 
        ' optEquation_6
        ' 
        optEquation_6.AutoSize = True
        optEquation_6.Location = New Point(8, 216)
        optEquation_6.Name = "optEquation_6"
        optEquation_6.Size = New Size(109, 17)
        optEquation_6.TabIndex = 10
        optEquation_6.Text = "累乗: y = b*x^a"
        optEquation_6.UseVisualStyleBackColor = True
        ' 
        ' optEquation_13
        ' 
        optEquation_13.AutoSize = True
        optEquation_13.Location = New Point(8, 196)
        optEquation_13.Name = "optEquation_13"
        optEquation_13.Size = New Size(141, 17)
        optEquation_13.TabIndex = 9
        optEquation_13.Text = "指数: y = C*10^(a*x)"
        optEquation_13.UseVisualStyleBackColor = True
        ' 
        ' optEquation_12
        ' 
        optEquation_12.AutoSize = True
        optEquation_12.Location = New Point(8, 176)
        optEquation_12.Name = "optEquation_12"
        optEquation_12.Size = New Size(138, 17)
        optEquation_12.TabIndex = 8
        optEquation_12.Text = "指数: y = b*10^(a*x)"
        optEquation_12.UseVisualStyleBackColor = True
        ' 
        ' optEquation_5
        ' 
        optEquation_5.AutoSize = True
        optEquation_5.Location = New Point(8, 156)
        optEquation_5.Name = "optEquation_5"
        optEquation_5.Size = New Size(141, 17)
        optEquation_5.TabIndex = 7
        optEquation_5.Text = "指数: y = C*exp(a*x)"
        optEquation_5.UseVisualStyleBackColor = True
        ' 
        ' optEquation_4
        ' 
        optEquation_4.AutoSize = True
        optEquation_4.Location = New Point(8, 136)
        optEquation_4.Name = "optEquation_4"
        optEquation_4.Size = New Size(138, 17)
        optEquation_4.TabIndex = 6
        optEquation_4.Text = "指数: y = b*exp(a*x)"
        optEquation_4.UseVisualStyleBackColor = True
        ' 
        ' optEquation_11
        ' 
        optEquation_11.AutoSize = True
        optEquation_11.Location = New Point(8, 116)
        optEquation_11.Name = "optEquation_11"
        optEquation_11.Size = New Size(186, 17)
        optEquation_11.TabIndex = 5
        optEquation_11.Text = "常用対数: y = a*log10(x) + C"
        optEquation_11.UseVisualStyleBackColor = True
        ' 
        ' optEquation_10
        ' 
        optEquation_10.AutoSize = True
        optEquation_10.Location = New Point(8, 96)
        optEquation_10.Name = "optEquation_10"
        optEquation_10.Size = New Size(183, 17)
        optEquation_10.TabIndex = 4
        optEquation_10.Text = "常用対数: y = a*log10(x) + b"
        optEquation_10.UseVisualStyleBackColor = True
        ' 
        ' optEquation_3
        ' 
        optEquation_3.AutoSize = True
        optEquation_3.Location = New Point(8, 76)
        optEquation_3.Name = "optEquation_3"
        optEquation_3.Size = New Size(172, 17)
        optEquation_3.TabIndex = 3
        optEquation_3.Text = "自然対数: y = a*log(x) + C"
        optEquation_3.UseVisualStyleBackColor = True
        ' 
        ' optEquation_2
        ' 
        optEquation_2.AutoSize = True
        optEquation_2.Location = New Point(8, 56)
        optEquation_2.Name = "optEquation_2"
        optEquation_2.Size = New Size(169, 17)
        optEquation_2.TabIndex = 2
        optEquation_2.Text = "自然対数: y = a*log(x) + b"
        optEquation_2.UseVisualStyleBackColor = True
        ' 
        ' optEquation_1
        ' 
        optEquation_1.AutoSize = True
        optEquation_1.Location = New Point(8, 36)
        optEquation_1.Name = "optEquation_1"
        optEquation_1.Size = New Size(122, 17)
        optEquation_1.TabIndex = 1
        optEquation_1.Text = "直線: y = a*x + C"
        optEquation_1.UseVisualStyleBackColor = True
        ' 
        ' optEquation_0
        ' 
        optEquation_0.AutoSize = True
        optEquation_0.Checked = True
        optEquation_0.Location = New Point(8, 16)
        optEquation_0.Name = "optEquation_0"
        optEquation_0.Size = New Size(119, 17)
        optEquation_0.TabIndex = 0
        optEquation_0.TabStop = True
        optEquation_0.Text = "直線: y = a*x + b"
        optEquation_0.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(8, 362)
        Label1.Name = "Label1"
        Label1.Size = New Size(73, 13)
        Label1.TabIndex = 1
        Label1.Text = "定数(&C): C="
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(188, 362)
        Label2.Name = "Label2"
        Label2.Size = New Size(52, 13)
        Label2.TabIndex = 3
        Label2.Text = "次数(&N):"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(PictureBox1)
        GroupBox2.Location = New Point(8, 386)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(292, 88)
        GroupBox2.TabIndex = 5
        GroupBox2.TabStop = False
        GroupBox2.Text = "説明:"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Location = New Point(8, 20)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(276, 60)
        PictureBox1.TabIndex = 0
        PictureBox1.TabStop = False
        ' 
        ' picSample
        ' 
        picSample.BackColor = Color.White
        picSample.Location = New Point(376, 16)
        picSample.Name = "picSample"
        picSample.Size = New Size(172, 172)
        picSample.TabIndex = 6
        picSample.TabStop = False
        ' 
        ' cmdMinMax
        ' 
        cmdMinMax.Location = New Point(308, 220)
        cmdMinMax.Name = "cmdMinMax"
        cmdMinMax.Size = New Size(240, 24)
        cmdMinMax.TabIndex = 10
        cmdMinMax.Text = "データの最大・最小(&D)"
        ToolTip1.SetToolTip(cmdMinMax, "データ点の最大値と最小値をグラフのテキストボックスに出力します。")
        cmdMinMax.UseVisualStyleBackColor = True
        ' 
        ' cmdSample
        ' 
        cmdSample.Location = New Point(308, 248)
        cmdSample.Name = "cmdSample"
        cmdSample.Size = New Size(240, 24)
        cmdSample.TabIndex = 11
        cmdSample.Text = "近似グラフの更新(&U)"
        ToolTip1.SetToolTip(cmdSample, "データ点と近似グラフをプレビューします。")
        cmdSample.UseVisualStyleBackColor = True
        ' 
        ' txtComment
        ' 
        txtComment.ContextMenuStrip = PopupMenuCommentEdit
        txtComment.Location = New Point(308, 280)
        txtComment.Multiline = True
        txtComment.Name = "txtComment"
        txtComment.ScrollBars = ScrollBars.Vertical
        txtComment.Size = New Size(343, 161)
        txtComment.TabIndex = 12
        ' 
        ' PopupMenuCommentEdit
        ' 
        PopupMenuCommentEdit.Items.AddRange(New ToolStripItem() {PopupMenuCopy, PopupMenuCopyTab, PopupMenuCopyCR, PopupMenuCopyRepTab, ToolStripSeparator1, PopupMenuSelectAll})
        PopupMenuCommentEdit.Name = "ContextMenuStrip1"
        PopupMenuCommentEdit.Size = New Size(284, 120)
        ' 
        ' PopupMenuCopy
        ' 
        PopupMenuCopy.Name = "PopupMenuCopy"
        PopupMenuCopy.Size = New Size(283, 22)
        PopupMenuCopy.Text = "コピー(&C)"
        ' 
        ' PopupMenuCopyTab
        ' 
        PopupMenuCopyTab.Name = "PopupMenuCopyTab"
        PopupMenuCopyTab.Size = New Size(283, 22)
        PopupMenuCopyTab.Text = "イコール(=)より右側をタブ区切りでコピー(&M)"
        ' 
        ' PopupMenuCopyCR
        ' 
        PopupMenuCopyCR.Name = "PopupMenuCopyCR"
        PopupMenuCopyCR.Size = New Size(283, 22)
        PopupMenuCopyCR.Text = "イコール(=)より右側を改行区切りでコピー(&N)"
        ' 
        ' PopupMenuCopyRepTab
        ' 
        PopupMenuCopyRepTab.Name = "PopupMenuCopyRepTab"
        PopupMenuCopyRepTab.Size = New Size(283, 22)
        PopupMenuCopyRepTab.Text = "イコール(=)をタブに置換してコピー(&O)"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(280, 6)
        ' 
        ' PopupMenuSelectAll
        ' 
        PopupMenuSelectAll.Name = "PopupMenuSelectAll"
        PopupMenuSelectAll.Size = New Size(283, 22)
        PopupMenuSelectAll.Text = "すべて選択(&A)"
        ' 
        ' cmdCancel
        ' 
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.Location = New Point(556, 34)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Size = New Size(100, 24)
        cmdCancel.TabIndex = 14
        cmdCancel.Text = "キャンセル"
        cmdCancel.UseVisualStyleBackColor = True
        ' 
        ' cmdOK
        ' 
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.Location = New Point(556, 8)
        cmdOK.Name = "cmdOK"
        cmdOK.Size = New Size(100, 24)
        cmdOK.TabIndex = 13
        cmdOK.Text = "OK"
        cmdOK.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp
        ' 
        cmdHelp.Location = New Point(556, 60)
        cmdHelp.Name = "cmdHelp"
        cmdHelp.Size = New Size(100, 24)
        cmdHelp.TabIndex = 15
        cmdHelp.Text = "ヘルプ"
        cmdHelp.UseVisualStyleBackColor = True
        ' 
        ' chkAOStyle
        ' 
        chkAOStyle.AutoSize = True
        chkAOStyle.Location = New Point(548, 456)
        chkAOStyle.Name = "chkAOStyle"
        chkAOStyle.Size = New Size(81, 17)
        chkAOStyle.TabIndex = 20
        chkAOStyle.Text = "スタイル(&S)"
        ToolTip1.SetToolTip(chkAOStyle, "アクティブオブジェクトの線のスタイルで近似直線を作成します。")
        chkAOStyle.UseVisualStyleBackColor = True
        ' 
        ' chkAOColor
        ' 
        chkAOColor.AutoSize = True
        chkAOColor.Location = New Point(484, 456)
        chkAOColor.Name = "chkAOColor"
        chkAOColor.Size = New Size(55, 17)
        chkAOColor.TabIndex = 19
        chkAOColor.Text = "色(&R)"
        ToolTip1.SetToolTip(chkAOColor, "アクティブオブジェクトの線の色で近似直線を作成します。")
        chkAOColor.UseVisualStyleBackColor = True
        ' 
        ' chkLogX
        ' 
        chkLogX.AutoSize = True
        chkLogX.Location = New Point(556, 145)
        chkLogX.Name = "chkLogX"
        chkLogX.Size = New Size(73, 17)
        chkLogX.TabIndex = 16
        chkLogX.Text = "&X軸対数"
        chkLogX.UseVisualStyleBackColor = True
        ' 
        ' chkLogY
        ' 
        chkLogY.AutoSize = True
        chkLogY.Location = New Point(556, 169)
        chkLogY.Name = "chkLogY"
        chkLogY.Size = New Size(73, 17)
        chkLogY.TabIndex = 17
        chkLogY.Text = "&Y軸対数"
        chkLogY.UseVisualStyleBackColor = True
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(306, 457)
        Label3.Name = "Label3"
        Label3.Size = New Size(170, 13)
        Label3.TabIndex = 18
        Label3.Text = "アクティブオブジェクトからの継承:"
        ' 
        ' txtMaxX
        ' 
        txtMaxX.DisableAutoSelect = False
        txtMaxX.DisableF2Edit = False
        txtMaxX.Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtMaxX.HandleReturn = False
        txtMaxX.Location = New Point(484, 192)
        txtMaxX.Name = "txtMaxX"
        txtMaxX.Size = New Size(64, 20)
        txtMaxX.TabIndex = 9
        txtMaxX.Text = "100"
        ' 
        ' txtMinX
        ' 
        txtMinX.DisableAutoSelect = False
        txtMinX.DisableF2Edit = False
        txtMinX.Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtMinX.HandleReturn = False
        txtMinX.Location = New Point(376, 192)
        txtMinX.Name = "txtMinX"
        txtMinX.Size = New Size(64, 20)
        txtMinX.TabIndex = 8
        txtMinX.Text = "0"
        ' 
        ' txtMinY
        ' 
        txtMinY.DisableAutoSelect = False
        txtMinY.DisableF2Edit = False
        txtMinY.Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtMinY.HandleReturn = False
        txtMinY.Location = New Point(308, 168)
        txtMinY.Name = "txtMinY"
        txtMinY.Size = New Size(64, 20)
        txtMinY.TabIndex = 7
        txtMinY.Text = "0"
        ' 
        ' txtMaxY
        ' 
        txtMaxY.DisableAutoSelect = False
        txtMaxY.DisableF2Edit = False
        txtMaxY.Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtMaxY.HandleReturn = False
        txtMaxY.Location = New Point(308, 16)
        txtMaxY.Name = "txtMaxY"
        txtMaxY.Size = New Size(64, 20)
        txtMaxY.TabIndex = 6
        txtMaxY.Text = "100"
        ' 
        ' txtOrder
        ' 
        txtOrder.DisableF2Edit = False
        txtOrder.Enabled = False
        txtOrder.Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtOrder.Location = New Point(240, 358)
        txtOrder.Maximum = 32767F
        txtOrder.Minimum = 1F
        txtOrder.Name = "txtOrder"
        txtOrder.Size = New Size(60, 20)
        txtOrder.SmallChange = 1F
        txtOrder.SpinDisabled = False
        txtOrder.TabIndex = 4
        txtOrder.Text = "3"
        txtOrder.ToolTipString = ""
        ' 
        ' txtConstant
        ' 
        txtConstant.DisableAutoSelect = False
        txtConstant.DisableF2Edit = False
        txtConstant.Enabled = False
        txtConstant.Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtConstant.HandleReturn = False
        txtConstant.Location = New Point(84, 358)
        txtConstant.Name = "txtConstant"
        txtConstant.Size = New Size(96, 20)
        txtConstant.TabIndex = 2
        txtConstant.Text = "0"
        ' 
        ' frmLinReg
        ' 
        AcceptButton = cmdOK
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        CancelButton = cmdCancel
        ClientSize = New Size(663, 482)
        Controls.Add(Label3)
        Controls.Add(chkAOColor)
        Controls.Add(chkAOStyle)
        Controls.Add(chkLogY)
        Controls.Add(chkLogX)
        Controls.Add(cmdHelp)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOK)
        Controls.Add(txtComment)
        Controls.Add(cmdSample)
        Controls.Add(cmdMinMax)
        Controls.Add(txtMaxX)
        Controls.Add(txtMinX)
        Controls.Add(txtMinY)
        Controls.Add(txtMaxY)
        Controls.Add(picSample)
        Controls.Add(GroupBox2)
        Controls.Add(txtOrder)
        Controls.Add(Label2)
        Controls.Add(txtConstant)
        Controls.Add(Label1)
        Controls.Add(GroupBox1)
        Font = New Font("MS UI Gothic", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        FormBorderStyle = FormBorderStyle.FixedDialog
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmLinReg"
        ShowInTaskbar = False
        Text = "最小二乗"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        CType(PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(picSample, System.ComponentModel.ISupportInitialize).EndInit()
        PopupMenuCommentEdit.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optEquation_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_11 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_10 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_5 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_4 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_8 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_7 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_6 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_13 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_12 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_9 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtConstant As XText
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtOrder As SpinButton
    Friend WithEvents cmdScan As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents picSample As System.Windows.Forms.PictureBox
    Friend WithEvents txtMaxY As XText
    Friend WithEvents txtMinY As XText
    Friend WithEvents txtMinX As XText
    Friend WithEvents txtMaxX As XText
    Friend WithEvents cmdMinMax As System.Windows.Forms.Button
    Friend WithEvents cmdSample As System.Windows.Forms.Button
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
    Friend WithEvents PopupMenuCommentEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCopyTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCopyCR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCopyRepTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkAOStyle As System.Windows.Forms.CheckBox
    Friend WithEvents chkAOColor As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optEquation_15 As System.Windows.Forms.RadioButton
    Friend WithEvents optEquation_14 As System.Windows.Forms.RadioButton
End Class
