<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFile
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
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblFile = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbDataType = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.optReadType_0 = New System.Windows.Forms.RadioButton
        Me.optReadType_1 = New System.Windows.Forms.RadioButton
        Me.chkXYPlot = New System.Windows.Forms.CheckBox
        Me.chkUseSettings = New System.Windows.Forms.CheckBox
        Me.chkErrBars = New System.Windows.Forms.CheckBox
        Me.cmdSeries = New System.Windows.Forms.Button
        Me.cmdError = New System.Windows.Forms.Button
        Me.chkUserAxis = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkNoReadX = New System.Windows.Forms.CheckBox
        Me.txtLimX2 = New MetafileComposer.XCombo
        Me.txtLimX1 = New MetafileComposer.XCombo
        Me.chkApplyMinMaxX = New System.Windows.Forms.CheckBox
        Me.cmbXModify = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdMinMaxX = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkNoReadY = New System.Windows.Forms.CheckBox
        Me.txtLimY2 = New MetafileComposer.XCombo
        Me.txtLimY1 = New MetafileComposer.XCombo
        Me.chkApplyMinMaxY = New System.Windows.Forms.CheckBox
        Me.cmbYModify = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdMinMaxY = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSheet = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkLast = New System.Windows.Forms.CheckBox
        Me.chkSwapXandY = New System.Windows.Forms.CheckBox
        Me.chkSkip = New System.Windows.Forms.CheckBox
        Me.chkX1Y1X2Y2 = New System.Windows.Forms.CheckBox
        Me.chkCount = New System.Windows.Forms.CheckBox
        Me.chkOneSeries = New System.Windows.Forms.CheckBox
        Me.txtOneSeries = New MetafileComposer.SpinButton
        Me.txtCount = New MetafileComposer.SpinButton
        Me.txtSeries = New MetafileComposer.SpinButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(4, 8)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(60, 13)
        Me.lblFile.TabIndex = 0
        Me.lblFile.Text = "ファイル名:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "データ型(&D):"
        '
        'cmbDataType
        '
        Me.cmbDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataType.FormattingEnabled = True
        Me.cmbDataType.Location = New System.Drawing.Point(80, 28)
        Me.cmbDataType.Name = "cmbDataType"
        Me.cmbDataType.Size = New System.Drawing.Size(340, 21)
        Me.cmbDataType.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "系列数(&S):"
        '
        'optReadType_0
        '
        Me.optReadType_0.AutoSize = True
        Me.optReadType_0.Checked = True
        Me.optReadType_0.Location = New System.Drawing.Point(164, 56)
        Me.optReadType_0.Name = "optReadType_0"
        Me.optReadType_0.Size = New System.Drawing.Size(123, 17)
        Me.optReadType_0.TabIndex = 5
        Me.optReadType_0.TabStop = True
        Me.optReadType_0.Text = "列方向に読み込む"
        Me.ToolTip1.SetToolTip(Me.optReadType_0, "データを系列単位でまとめて読み込みます。")
        Me.optReadType_0.UseVisualStyleBackColor = True
        '
        'optReadType_1
        '
        Me.optReadType_1.AutoSize = True
        Me.optReadType_1.Location = New System.Drawing.Point(296, 56)
        Me.optReadType_1.Name = "optReadType_1"
        Me.optReadType_1.Size = New System.Drawing.Size(123, 17)
        Me.optReadType_1.TabIndex = 6
        Me.optReadType_1.Text = "行方向に読み込む"
        Me.ToolTip1.SetToolTip(Me.optReadType_1, "データを系列の数だけ周期的に読み込みます。")
        Me.optReadType_1.UseVisualStyleBackColor = True
        '
        'chkXYPlot
        '
        Me.chkXYPlot.Checked = True
        Me.chkXYPlot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkXYPlot.Location = New System.Drawing.Point(80, 84)
        Me.chkXYPlot.Name = "chkXYPlot"
        Me.chkXYPlot.Size = New System.Drawing.Size(340, 20)
        Me.chkXYPlot.TabIndex = 7
        Me.chkXYPlot.Text = "最初の系列をXデータとして、XYプロットする(&P)"
        Me.ToolTip1.SetToolTip(Me.chkXYPlot, "読み込んだ系列数が2つ以上のとき、最初の系列をXデータとして、XYプロットを描きます。")
        Me.chkXYPlot.UseVisualStyleBackColor = True
        '
        'chkUseSettings
        '
        Me.chkUseSettings.Checked = True
        Me.chkUseSettings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseSettings.Location = New System.Drawing.Point(80, 172)
        Me.chkUseSettings.Name = "chkUseSettings"
        Me.chkUseSettings.Size = New System.Drawing.Size(152, 24)
        Me.chkUseSettings.TabIndex = 8
        Me.chkUseSettings.Text = "スタイルを適用する(&L)"
        Me.chkUseSettings.UseVisualStyleBackColor = True
        '
        'chkErrBars
        '
        Me.chkErrBars.Location = New System.Drawing.Point(80, 200)
        Me.chkErrBars.Name = "chkErrBars"
        Me.chkErrBars.Size = New System.Drawing.Size(152, 24)
        Me.chkErrBars.TabIndex = 10
        Me.chkErrBars.Text = "エラーバーを表示する(&E)"
        Me.chkErrBars.UseVisualStyleBackColor = True
        '
        'cmdSeries
        '
        Me.cmdSeries.Location = New System.Drawing.Point(248, 170)
        Me.cmdSeries.Name = "cmdSeries"
        Me.cmdSeries.Size = New System.Drawing.Size(184, 24)
        Me.cmdSeries.TabIndex = 9
        Me.cmdSeries.Text = "スタイルの設定(&A)..."
        Me.ToolTip1.SetToolTip(Me.cmdSeries, "系列ごとの線のスタイルを設定します。")
        Me.cmdSeries.UseVisualStyleBackColor = True
        '
        'cmdError
        '
        Me.cmdError.Location = New System.Drawing.Point(248, 198)
        Me.cmdError.Name = "cmdError"
        Me.cmdError.Size = New System.Drawing.Size(184, 24)
        Me.cmdError.TabIndex = 11
        Me.cmdError.Text = "エラーバーの設定(&O)..."
        Me.ToolTip1.SetToolTip(Me.cmdError, "エラーバーの系列を設定します。")
        Me.cmdError.UseVisualStyleBackColor = True
        '
        'chkUserAxis
        '
        Me.chkUserAxis.Location = New System.Drawing.Point(80, 292)
        Me.chkUserAxis.Name = "chkUserAxis"
        Me.chkUserAxis.Size = New System.Drawing.Size(192, 24)
        Me.chkUserAxis.TabIndex = 17
        Me.chkUserAxis.Text = "座標軸の設定を適用する(&U)"
        Me.ToolTip1.SetToolTip(Me.chkUserAxis, "指定した座標軸を用いて直線オブジェクトを作成します。")
        Me.chkUserAxis.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "座標軸:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNoReadX)
        Me.GroupBox1.Controls.Add(Me.txtLimX2)
        Me.GroupBox1.Controls.Add(Me.txtLimX1)
        Me.GroupBox1.Controls.Add(Me.chkApplyMinMaxX)
        Me.GroupBox1.Controls.Add(Me.cmbXModify)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmdMinMaxX)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 320)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(204, 175)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "&X軸"
        '
        'chkNoReadX
        '
        Me.chkNoReadX.AutoSize = True
        Me.chkNoReadX.Location = New System.Drawing.Point(11, 96)
        Me.chkNoReadX.Name = "chkNoReadX"
        Me.chkNoReadX.Size = New System.Drawing.Size(125, 17)
        Me.chkNoReadX.TabIndex = 5
        Me.chkNoReadX.Text = "現在の設定を維持"
        Me.ToolTip1.SetToolTip(Me.chkNoReadX, "ダイアログを開くときに背面の座標軸からXの範囲を取り込まないようにします。")
        Me.chkNoReadX.UseVisualStyleBackColor = True
        '
        'txtLimX2
        '
        Me.txtLimX2.DisableAutoSelect = False
        Me.txtLimX2.DisableF2Edit = False
        Me.txtLimX2.FormattingEnabled = True
        Me.txtLimX2.HandleReturn = False
        Me.txtLimX2.Location = New System.Drawing.Point(76, 68)
        Me.txtLimX2.Name = "txtLimX2"
        Me.txtLimX2.Size = New System.Drawing.Size(116, 21)
        Me.txtLimX2.TabIndex = 4
        Me.txtLimX2.Text = "100"
        Me.ToolTip1.SetToolTip(Me.txtLimX2, "X軸の最大値を変換関数適用前の値で指定します。")
        '
        'txtLimX1
        '
        Me.txtLimX1.DisableAutoSelect = False
        Me.txtLimX1.DisableF2Edit = False
        Me.txtLimX1.FormattingEnabled = True
        Me.txtLimX1.HandleReturn = False
        Me.txtLimX1.Location = New System.Drawing.Point(76, 44)
        Me.txtLimX1.Name = "txtLimX1"
        Me.txtLimX1.Size = New System.Drawing.Size(116, 21)
        Me.txtLimX1.TabIndex = 2
        Me.txtLimX1.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtLimX1, "X軸の最小値を変換関数適用前の値で指定します。")
        '
        'chkApplyMinMaxX
        '
        Me.chkApplyMinMaxX.AutoSize = True
        Me.chkApplyMinMaxX.Checked = True
        Me.chkApplyMinMaxX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkApplyMinMaxX.Location = New System.Drawing.Point(11, 152)
        Me.chkApplyMinMaxX.Name = "chkApplyMinMaxX"
        Me.chkApplyMinMaxX.Size = New System.Drawing.Size(158, 17)
        Me.chkApplyMinMaxX.TabIndex = 8
        Me.chkApplyMinMaxX.Text = "最小値と最大値にも適用"
        Me.ToolTip1.SetToolTip(Me.chkApplyMinMaxX, "変換関数をデータだけでなくX軸の最小値と最小値にも適用します。")
        Me.chkApplyMinMaxX.UseVisualStyleBackColor = True
        '
        'cmbXModify
        '
        Me.cmbXModify.FormattingEnabled = True
        Me.cmbXModify.Location = New System.Drawing.Point(76, 124)
        Me.cmbXModify.Name = "cmbXModify"
        Me.cmbXModify.Size = New System.Drawing.Size(116, 21)
        Me.cmbXModify.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cmbXModify, "読み込んだXデータにこの変換関数を適用します。")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "変換関数:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "最大値:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "最小値:"
        '
        'cmdMinMaxX
        '
        Me.cmdMinMaxX.Location = New System.Drawing.Point(76, 16)
        Me.cmdMinMaxX.Name = "cmdMinMaxX"
        Me.cmdMinMaxX.Size = New System.Drawing.Size(116, 24)
        Me.cmdMinMaxX.TabIndex = 0
        Me.cmdMinMaxX.Text = "最大最小"
        Me.ToolTip1.SetToolTip(Me.cmdMinMaxX, "読み込んだデータの最小値と最大値を変換関数適用前の値で表示します。")
        Me.cmdMinMaxX.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkNoReadY)
        Me.GroupBox2.Controls.Add(Me.txtLimY2)
        Me.GroupBox2.Controls.Add(Me.txtLimY1)
        Me.GroupBox2.Controls.Add(Me.chkApplyMinMaxY)
        Me.GroupBox2.Controls.Add(Me.cmbYModify)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.cmdMinMaxY)
        Me.GroupBox2.Location = New System.Drawing.Point(236, 320)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(204, 175)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "&Y軸"
        '
        'chkNoReadY
        '
        Me.chkNoReadY.AutoSize = True
        Me.chkNoReadY.Location = New System.Drawing.Point(11, 96)
        Me.chkNoReadY.Name = "chkNoReadY"
        Me.chkNoReadY.Size = New System.Drawing.Size(125, 17)
        Me.chkNoReadY.TabIndex = 5
        Me.chkNoReadY.Text = "現在の設定を維持"
        Me.ToolTip1.SetToolTip(Me.chkNoReadY, "ダイアログを開くときに背面の座標軸からYの範囲を取り込まないようにします。")
        Me.chkNoReadY.UseVisualStyleBackColor = True
        '
        'txtLimY2
        '
        Me.txtLimY2.DisableAutoSelect = False
        Me.txtLimY2.DisableF2Edit = False
        Me.txtLimY2.FormattingEnabled = True
        Me.txtLimY2.HandleReturn = False
        Me.txtLimY2.Location = New System.Drawing.Point(76, 68)
        Me.txtLimY2.Name = "txtLimY2"
        Me.txtLimY2.Size = New System.Drawing.Size(116, 21)
        Me.txtLimY2.TabIndex = 4
        Me.txtLimY2.Text = "100"
        Me.ToolTip1.SetToolTip(Me.txtLimY2, "Y軸の最大値を変換関数適用前の値で指定します。")
        '
        'txtLimY1
        '
        Me.txtLimY1.DisableAutoSelect = False
        Me.txtLimY1.DisableF2Edit = False
        Me.txtLimY1.FormattingEnabled = True
        Me.txtLimY1.HandleReturn = False
        Me.txtLimY1.Location = New System.Drawing.Point(76, 44)
        Me.txtLimY1.Name = "txtLimY1"
        Me.txtLimY1.Size = New System.Drawing.Size(116, 21)
        Me.txtLimY1.TabIndex = 2
        Me.txtLimY1.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtLimY1, "Y軸の最小値を変換関数適用前の値で指定します。")
        '
        'chkApplyMinMaxY
        '
        Me.chkApplyMinMaxY.AutoSize = True
        Me.chkApplyMinMaxY.Checked = True
        Me.chkApplyMinMaxY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkApplyMinMaxY.Location = New System.Drawing.Point(11, 152)
        Me.chkApplyMinMaxY.Name = "chkApplyMinMaxY"
        Me.chkApplyMinMaxY.Size = New System.Drawing.Size(158, 17)
        Me.chkApplyMinMaxY.TabIndex = 8
        Me.chkApplyMinMaxY.Text = "最小値と最大値にも適用"
        Me.ToolTip1.SetToolTip(Me.chkApplyMinMaxY, "変換関数をデータだけでなくY軸の最小値と最小値にも適用します。")
        Me.chkApplyMinMaxY.UseVisualStyleBackColor = True
        '
        'cmbYModify
        '
        Me.cmbYModify.FormattingEnabled = True
        Me.cmbYModify.Location = New System.Drawing.Point(76, 124)
        Me.cmbYModify.Name = "cmbYModify"
        Me.cmbYModify.Size = New System.Drawing.Size(116, 21)
        Me.cmbYModify.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cmbYModify, "読み込んだYデータにこの変換関数を適用します。")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "変換関数:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "最大値:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "最小値:"
        '
        'cmdMinMaxY
        '
        Me.cmdMinMaxY.Location = New System.Drawing.Point(76, 16)
        Me.cmdMinMaxY.Name = "cmdMinMaxY"
        Me.cmdMinMaxY.Size = New System.Drawing.Size(116, 24)
        Me.cmdMinMaxY.TabIndex = 0
        Me.cmdMinMaxY.Text = "最大最小"
        Me.ToolTip1.SetToolTip(Me.cmdMinMaxY, "読み込んだデータの最小値と最大値を変換関数適用前の値で表示します。")
        Me.cmdMinMaxY.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(436, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(116, 24)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(436, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(116, 24)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSheet
        '
        Me.cmdSheet.Location = New System.Drawing.Point(436, 86)
        Me.cmdSheet.Name = "cmdSheet"
        Me.cmdSheet.Size = New System.Drawing.Size(116, 24)
        Me.cmdSheet.TabIndex = 23
        Me.cmdSheet.Text = "データシート(&T)..."
        Me.ToolTip1.SetToolTip(Me.cmdSheet, "読み込んだデータをワークシートに表示します。")
        Me.cmdSheet.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(80, 60)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "自動"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(436, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(116, 24)
        Me.cmdHelp.TabIndex = 22
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkLast
        '
        Me.chkLast.Location = New System.Drawing.Point(96, 104)
        Me.chkLast.Name = "chkLast"
        Me.chkLast.Size = New System.Drawing.Size(324, 20)
        Me.chkLast.TabIndex = 22
        Me.chkLast.Text = "最後の系列だけをYデータとしてXYプロットする(&Q)"
        Me.ToolTip1.SetToolTip(Me.chkLast, "読み込んだ系列数が3つ以上のとき、最後の系列だけをYデータとして、XYプロットを描きます。")
        Me.chkLast.UseVisualStyleBackColor = True
        '
        'chkSwapXandY
        '
        Me.chkSwapXandY.Location = New System.Drawing.Point(96, 124)
        Me.chkSwapXandY.Name = "chkSwapXandY"
        Me.chkSwapXandY.Size = New System.Drawing.Size(324, 20)
        Me.chkSwapXandY.TabIndex = 23
        Me.chkSwapXandY.Text = "XデータとYデータを交換する(&W)"
        Me.ToolTip1.SetToolTip(Me.chkSwapXandY, "読み込んだXデータとYデータを交換してプロットします。")
        Me.chkSwapXandY.UseVisualStyleBackColor = True
        '
        'chkSkip
        '
        Me.chkSkip.AutoSize = True
        Me.chkSkip.Enabled = False
        Me.chkSkip.Location = New System.Drawing.Point(446, 228)
        Me.chkSkip.Name = "chkSkip"
        Me.chkSkip.Size = New System.Drawing.Size(68, 17)
        Me.chkSkip.TabIndex = 24
        Me.chkSkip.Text = "循環(&S)"
        Me.ToolTip1.SetToolTip(Me.chkSkip, "指定した数を系列数として循環するように区切ります。")
        Me.chkSkip.UseVisualStyleBackColor = True
        '
        'chkX1Y1X2Y2
        '
        Me.chkX1Y1X2Y2.Location = New System.Drawing.Point(96, 144)
        Me.chkX1Y1X2Y2.Name = "chkX1Y1X2Y2"
        Me.chkX1Y1X2Y2.Size = New System.Drawing.Size(324, 20)
        Me.chkX1Y1X2Y2.TabIndex = 24
        Me.chkX1Y1X2Y2.Text = "X1Y1X2Y2X3Y3 としてプロットする(&V)"
        Me.ToolTip1.SetToolTip(Me.chkX1Y1X2Y2, "系列数が偶数のとき、奇数列をXデータ、偶数列をYデータとして読み込みます。")
        Me.chkX1Y1X2Y2.UseVisualStyleBackColor = True
        '
        'chkCount
        '
        Me.chkCount.Location = New System.Drawing.Point(80, 228)
        Me.chkCount.Name = "chkCount"
        Me.chkCount.Size = New System.Drawing.Size(248, 24)
        Me.chkCount.TabIndex = 12
        Me.chkCount.Text = "指定したデータ数で区切る(&C)"
        Me.chkCount.UseVisualStyleBackColor = True
        '
        'chkOneSeries
        '
        Me.chkOneSeries.Location = New System.Drawing.Point(80, 256)
        Me.chkOneSeries.Name = "chkOneSeries"
        Me.chkOneSeries.Size = New System.Drawing.Size(252, 24)
        Me.chkOneSeries.TabIndex = 14
        Me.chkOneSeries.Text = "指定した1つの系列だけをプロットする(&R)"
        Me.chkOneSeries.UseVisualStyleBackColor = True
        '
        'txtOneSeries
        '
        Me.txtOneSeries.DisableF2Edit = False
        Me.txtOneSeries.Enabled = False
        Me.txtOneSeries.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOneSeries.Location = New System.Drawing.Point(340, 256)
        Me.txtOneSeries.Maximum = 32767
        Me.txtOneSeries.Minimum = 1
        Me.txtOneSeries.Name = "txtOneSeries"
        Me.txtOneSeries.Size = New System.Drawing.Size(88, 20)
        Me.txtOneSeries.SmallChange = 1
        Me.txtOneSeries.SpinDisabled = False
        Me.txtOneSeries.TabIndex = 15
        Me.txtOneSeries.Text = "1"
        Me.txtOneSeries.ToolTipString = "最初の系列を1としてプロットする系列を指定します。"
        '
        'txtCount
        '
        Me.txtCount.DisableF2Edit = False
        Me.txtCount.Enabled = False
        Me.txtCount.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCount.Location = New System.Drawing.Point(340, 228)
        Me.txtCount.Maximum = 32767
        Me.txtCount.Minimum = 2
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(88, 20)
        Me.txtCount.SmallChange = 1
        Me.txtCount.SpinDisabled = False
        Me.txtCount.TabIndex = 13
        Me.txtCount.Text = "5"
        Me.txtCount.ToolTipString = Nothing
        '
        'txtSeries
        '
        Me.txtSeries.DisableF2Edit = False
        Me.txtSeries.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeries.Location = New System.Drawing.Point(80, 56)
        Me.txtSeries.Maximum = 32767
        Me.txtSeries.Minimum = 1
        Me.txtSeries.Name = "txtSeries"
        Me.txtSeries.Size = New System.Drawing.Size(72, 20)
        Me.txtSeries.SmallChange = 1
        Me.txtSeries.SpinDisabled = False
        Me.txtSeries.TabIndex = 6
        Me.txtSeries.Text = "1"
        Me.txtSeries.ToolTipString = ""
        '
        'frmFile
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(560, 507)
        Me.Controls.Add(Me.chkX1Y1X2Y2)
        Me.Controls.Add(Me.chkSkip)
        Me.Controls.Add(Me.txtOneSeries)
        Me.Controls.Add(Me.chkOneSeries)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.chkCount)
        Me.Controls.Add(Me.chkSwapXandY)
        Me.Controls.Add(Me.chkLast)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdSheet)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkUserAxis)
        Me.Controls.Add(Me.cmdError)
        Me.Controls.Add(Me.cmdSeries)
        Me.Controls.Add(Me.chkErrBars)
        Me.Controls.Add(Me.chkUseSettings)
        Me.Controls.Add(Me.chkXYPlot)
        Me.Controls.Add(Me.optReadType_1)
        Me.Controls.Add(Me.optReadType_0)
        Me.Controls.Add(Me.txtSeries)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbDataType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.Label10)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "データの読み込み"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbDataType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSeries As MetafileComposer.SpinButton
    Friend WithEvents optReadType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optReadType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkXYPlot As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkErrBars As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSeries As System.Windows.Forms.Button
    Friend WithEvents cmdError As System.Windows.Forms.Button
    Friend WithEvents chkUserAxis As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdMinMaxX As System.Windows.Forms.Button
    Friend WithEvents cmbXModify As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbYModify As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdMinMaxY As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSheet As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkLast As System.Windows.Forms.CheckBox
    Friend WithEvents chkApplyMinMaxX As System.Windows.Forms.CheckBox
    Friend WithEvents chkApplyMinMaxY As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwapXandY As System.Windows.Forms.CheckBox
    Friend WithEvents chkCount As System.Windows.Forms.CheckBox
    Friend WithEvents txtCount As MetafileComposer.SpinButton
    Friend WithEvents chkOneSeries As System.Windows.Forms.CheckBox
    Friend WithEvents txtOneSeries As MetafileComposer.SpinButton
    Friend WithEvents chkSkip As System.Windows.Forms.CheckBox
    Friend WithEvents txtLimX2 As MetafileComposer.XCombo
    Friend WithEvents txtLimX1 As MetafileComposer.XCombo
    Friend WithEvents txtLimY2 As MetafileComposer.XCombo
    Friend WithEvents txtLimY1 As MetafileComposer.XCombo
    Friend WithEvents chkX1Y1X2Y2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoReadX As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoReadY As System.Windows.Forms.CheckBox
End Class
