<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColumnInfo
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkMinimum = New System.Windows.Forms.CheckBox
        Me.chkMinimumIndex = New System.Windows.Forms.CheckBox
        Me.chkMaximum = New System.Windows.Forms.CheckBox
        Me.chkMaximumIndex = New System.Windows.Forms.CheckBox
        Me.chkMean = New System.Windows.Forms.CheckBox
        Me.chkLast = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdDoCalc = New System.Windows.Forms.Button
        Me.txtRangeLength = New MetafileComposer.XText
        Me.txtRangeStart = New MetafileComposer.XText
        Me.chkMeanRange = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkNormalize = New System.Windows.Forms.CheckBox
        Me.chkRiseTimeIndex = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkInitialSlope = New System.Windows.Forms.CheckBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSetting_0 = New System.Windows.Forms.Button
        Me.cmdSetting_1 = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.chkColStore = New System.Windows.Forms.CheckBox
        Me.cmbRise = New System.Windows.Forms.ComboBox
        Me.cmbSlopeThreshold = New System.Windows.Forms.ComboBox
        Me.chkCloseOnOK = New System.Windows.Forms.CheckBox
        Me.cmdSettingDelete = New System.Windows.Forms.Button
        Me.chkPhase = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtMinPoints = New MetafileComposer.XText
        Me.txtNumLast = New MetafileComposer.XText
        Me.txtSlopeThreshold = New MetafileComposer.XText
        Me.txtRiseThreshold = New MetafileComposer.XText
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(236, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "各列の次の値をクリップボードにコピーします。"
        '
        'chkMinimum
        '
        Me.chkMinimum.AutoSize = True
        Me.chkMinimum.Location = New System.Drawing.Point(8, 28)
        Me.chkMinimum.Name = "chkMinimum"
        Me.chkMinimum.Size = New System.Drawing.Size(76, 17)
        Me.chkMinimum.TabIndex = 1
        Me.chkMinimum.Text = "最小値(&I)"
        Me.chkMinimum.UseVisualStyleBackColor = True
        '
        'chkMinimumIndex
        '
        Me.chkMinimumIndex.AutoSize = True
        Me.chkMinimumIndex.Location = New System.Drawing.Point(90, 28)
        Me.chkMinimumIndex.Name = "chkMinimumIndex"
        Me.chkMinimumIndex.Size = New System.Drawing.Size(231, 17)
        Me.chkMinimumIndex.TabIndex = 2
        Me.chkMinimumIndex.Text = "最小値のインデックス（最初の行が0）(&N)"
        Me.chkMinimumIndex.UseVisualStyleBackColor = True
        '
        'chkMaximum
        '
        Me.chkMaximum.AutoSize = True
        Me.chkMaximum.Location = New System.Drawing.Point(8, 51)
        Me.chkMaximum.Name = "chkMaximum"
        Me.chkMaximum.Size = New System.Drawing.Size(81, 17)
        Me.chkMaximum.TabIndex = 3
        Me.chkMaximum.Text = "最大値(&A)"
        Me.chkMaximum.UseVisualStyleBackColor = True
        '
        'chkMaximumIndex
        '
        Me.chkMaximumIndex.AutoSize = True
        Me.chkMaximumIndex.Location = New System.Drawing.Point(90, 51)
        Me.chkMaximumIndex.Name = "chkMaximumIndex"
        Me.chkMaximumIndex.Size = New System.Drawing.Size(233, 17)
        Me.chkMaximumIndex.TabIndex = 4
        Me.chkMaximumIndex.Text = "最大値のインデックス（最初の行が0）(&M)"
        Me.chkMaximumIndex.UseVisualStyleBackColor = True
        '
        'chkMean
        '
        Me.chkMean.AutoSize = True
        Me.chkMean.Location = New System.Drawing.Point(8, 74)
        Me.chkMean.Name = "chkMean"
        Me.chkMean.Size = New System.Drawing.Size(117, 17)
        Me.chkMean.TabIndex = 5
        Me.chkMean.Text = "全体の平均値(&E)"
        Me.chkMean.UseVisualStyleBackColor = True
        '
        'chkLast
        '
        Me.chkLast.AutoSize = True
        Me.chkLast.Location = New System.Drawing.Point(8, 97)
        Me.chkLast.Name = "chkLast"
        Me.chkLast.Size = New System.Drawing.Size(80, 17)
        Me.chkLast.TabIndex = 6
        Me.chkLast.Text = "最終値(&L)"
        Me.ToolTip1.SetToolTip(Me.chkLast, "下端のオプションボタンの設定にしたがって最終値を計算します。")
        Me.chkLast.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(352, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 24
        Me.cmdOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.cmdOK, "コピーを実行してこのダイアログを閉じます。")
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdDoCalc
        '
        Me.cmdDoCalc.Enabled = False
        Me.cmdDoCalc.Location = New System.Drawing.Point(352, 86)
        Me.cmdDoCalc.Name = "cmdDoCalc"
        Me.cmdDoCalc.Size = New System.Drawing.Size(100, 24)
        Me.cmdDoCalc.TabIndex = 27
        Me.cmdDoCalc.Text = "コピー(&C)"
        Me.ToolTip1.SetToolTip(Me.cmdDoCalc, "このダイアログを閉じずにコピーを実行します。")
        Me.cmdDoCalc.UseVisualStyleBackColor = True
        '
        'txtRangeLength
        '
        Me.txtRangeLength.DisableAutoSelect = False
        Me.txtRangeLength.DisableF2Edit = False
        Me.txtRangeLength.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRangeLength.HandleReturn = False
        Me.txtRangeLength.Location = New System.Drawing.Point(232, 186)
        Me.txtRangeLength.Name = "txtRangeLength"
        Me.txtRangeLength.Size = New System.Drawing.Size(76, 20)
        Me.txtRangeLength.TabIndex = 14
        Me.txtRangeLength.Text = "10"
        Me.ToolTip1.SetToolTip(Me.txtRangeLength, "平均する点数を指定")
        '
        'txtRangeStart
        '
        Me.txtRangeStart.DisableAutoSelect = False
        Me.txtRangeStart.DisableF2Edit = False
        Me.txtRangeStart.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRangeStart.HandleReturn = False
        Me.txtRangeStart.Location = New System.Drawing.Point(104, 186)
        Me.txtRangeStart.Name = "txtRangeStart"
        Me.txtRangeStart.Size = New System.Drawing.Size(76, 20)
        Me.txtRangeStart.TabIndex = 12
        Me.txtRangeStart.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtRangeStart, "範囲の先頭を0から始まるインデックスで指定")
        '
        'chkMeanRange
        '
        Me.chkMeanRange.AutoSize = True
        Me.chkMeanRange.Location = New System.Drawing.Point(8, 166)
        Me.chkMeanRange.Name = "chkMeanRange"
        Me.chkMeanRange.Size = New System.Drawing.Size(247, 17)
        Me.chkMeanRange.TabIndex = 10
        Me.chkMeanRange.Text = "指定した範囲の平均値（最初の行が0）(&W)"
        Me.chkMeanRange.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 190)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "範囲の先頭:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(192, 190)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "点数:"
        '
        'chkNormalize
        '
        Me.chkNormalize.AutoSize = True
        Me.chkNormalize.Location = New System.Drawing.Point(30, 230)
        Me.chkNormalize.Name = "chkNormalize"
        Me.chkNormalize.Size = New System.Drawing.Size(326, 17)
        Me.chkNormalize.TabIndex = 17
        Me.chkNormalize.Text = "平均値を求めた後、各列をその値で正規化して書き変える"
        Me.chkNormalize.UseVisualStyleBackColor = True
        '
        'chkRiseTimeIndex
        '
        Me.chkRiseTimeIndex.AutoSize = True
        Me.chkRiseTimeIndex.Location = New System.Drawing.Point(7, 253)
        Me.chkRiseTimeIndex.Name = "chkRiseTimeIndex"
        Me.chkRiseTimeIndex.Size = New System.Drawing.Size(123, 17)
        Me.chkRiseTimeIndex.TabIndex = 18
        Me.chkRiseTimeIndex.Text = "立ち上がり時間(&R)"
        Me.chkRiseTimeIndex.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(305, 276)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "%に到達するインデックス"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(305, 321)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 13)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "%を閾値として計算開始"
        '
        'chkInitialSlope
        '
        Me.chkInitialSlope.AutoSize = True
        Me.chkInitialSlope.Location = New System.Drawing.Point(7, 297)
        Me.chkInitialSlope.Name = "chkInitialSlope"
        Me.chkInitialSlope.Size = New System.Drawing.Size(358, 17)
        Me.chkInitialSlope.TabIndex = 22
        Me.chkInitialSlope.Text = "最初の点からの正または負の最大の傾き、y切片、インデックス(&S)"
        Me.chkInitialSlope.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(31, 120)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(177, 17)
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "最後の1点を最終値とする(&O)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(31, 143)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(262, 17)
        Me.RadioButton2.TabIndex = 8
        Me.RadioButton2.Text = "次に示す最終n点の平均値を最終値とする(&P)"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(352, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 25
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSetting_0
        '
        Me.cmdSetting_0.Enabled = False
        Me.cmdSetting_0.Location = New System.Drawing.Point(319, 184)
        Me.cmdSetting_0.Name = "cmdSetting_0"
        Me.cmdSetting_0.Size = New System.Drawing.Size(46, 24)
        Me.cmdSetting_0.TabIndex = 15
        Me.cmdSetting_0.Text = "≪"
        Me.cmdSetting_0.UseVisualStyleBackColor = True
        '
        'cmdSetting_1
        '
        Me.cmdSetting_1.Enabled = False
        Me.cmdSetting_1.Location = New System.Drawing.Point(370, 184)
        Me.cmdSetting_1.Name = "cmdSetting_1"
        Me.cmdSetting_1.Size = New System.Drawing.Size(46, 24)
        Me.cmdSetting_1.TabIndex = 16
        Me.cmdSetting_1.Text = "≫"
        Me.cmdSetting_1.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(352, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 26
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkColStore
        '
        Me.chkColStore.AutoSize = True
        Me.chkColStore.Location = New System.Drawing.Point(7, 365)
        Me.chkColStore.Name = "chkColStore"
        Me.chkColStore.Size = New System.Drawing.Size(174, 17)
        Me.chkColStore.TabIndex = 27
        Me.chkColStore.Text = "結果を列方向に格納する(&B)"
        Me.chkColStore.UseVisualStyleBackColor = True
        '
        'cmbRise
        '
        Me.cmbRise.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRise.FormattingEnabled = True
        Me.cmbRise.Items.AddRange(New Object() {"最終値の", "指定した範囲の平均値の"})
        Me.cmbRise.Location = New System.Drawing.Point(32, 272)
        Me.cmbRise.Name = "cmbRise"
        Me.cmbRise.Size = New System.Drawing.Size(175, 21)
        Me.cmbRise.TabIndex = 28
        '
        'cmbSlopeThreshold
        '
        Me.cmbSlopeThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSlopeThreshold.FormattingEnabled = True
        Me.cmbSlopeThreshold.Items.AddRange(New Object() {"最終値の", "指定した範囲の平均値の"})
        Me.cmbSlopeThreshold.Location = New System.Drawing.Point(32, 317)
        Me.cmbSlopeThreshold.Name = "cmbSlopeThreshold"
        Me.cmbSlopeThreshold.Size = New System.Drawing.Size(175, 21)
        Me.cmbSlopeThreshold.TabIndex = 29
        '
        'chkCloseOnOK
        '
        Me.chkCloseOnOK.AutoSize = True
        Me.chkCloseOnOK.Location = New System.Drawing.Point(7, 388)
        Me.chkCloseOnOK.Name = "chkCloseOnOK"
        Me.chkCloseOnOK.Size = New System.Drawing.Size(273, 17)
        Me.chkCloseOnOK.TabIndex = 30
        Me.chkCloseOnOK.Text = "OKボタンで呼び出し元のワークシートを閉じる(&K)"
        Me.chkCloseOnOK.UseVisualStyleBackColor = True
        '
        'cmdSettingDelete
        '
        Me.cmdSettingDelete.Enabled = False
        Me.cmdSettingDelete.Location = New System.Drawing.Point(422, 184)
        Me.cmdSettingDelete.Name = "cmdSettingDelete"
        Me.cmdSettingDelete.Size = New System.Drawing.Size(28, 24)
        Me.cmdSettingDelete.TabIndex = 31
        Me.cmdSettingDelete.Text = "×"
        Me.cmdSettingDelete.UseVisualStyleBackColor = True
        '
        'chkPhase
        '
        Me.chkPhase.AutoSize = True
        Me.chkPhase.Location = New System.Drawing.Point(30, 212)
        Me.chkPhase.Name = "chkPhase"
        Me.chkPhase.Size = New System.Drawing.Size(162, 17)
        Me.chkPhase.TabIndex = 32
        Me.chkPhase.Text = "位相として平均値を求める"
        Me.chkPhase.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(76, 345)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(131, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "フィッティングの最少点数"
        '
        'txtMinPoints
        '
        Me.txtMinPoints.DisableAutoSelect = False
        Me.txtMinPoints.DisableF2Edit = False
        Me.txtMinPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinPoints.HandleReturn = False
        Me.txtMinPoints.Location = New System.Drawing.Point(224, 342)
        Me.txtMinPoints.Name = "txtMinPoints"
        Me.txtMinPoints.Size = New System.Drawing.Size(76, 20)
        Me.txtMinPoints.TabIndex = 33
        Me.txtMinPoints.Text = "10"
        '
        'txtNumLast
        '
        Me.txtNumLast.DisableAutoSelect = False
        Me.txtNumLast.DisableF2Edit = False
        Me.txtNumLast.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumLast.HandleReturn = False
        Me.txtNumLast.Location = New System.Drawing.Point(299, 142)
        Me.txtNumLast.Name = "txtNumLast"
        Me.txtNumLast.Size = New System.Drawing.Size(76, 20)
        Me.txtNumLast.TabIndex = 9
        Me.txtNumLast.Text = "10"
        '
        'txtSlopeThreshold
        '
        Me.txtSlopeThreshold.DisableAutoSelect = False
        Me.txtSlopeThreshold.DisableF2Edit = False
        Me.txtSlopeThreshold.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSlopeThreshold.HandleReturn = False
        Me.txtSlopeThreshold.Location = New System.Drawing.Point(224, 318)
        Me.txtSlopeThreshold.Name = "txtSlopeThreshold"
        Me.txtSlopeThreshold.Size = New System.Drawing.Size(76, 20)
        Me.txtSlopeThreshold.TabIndex = 24
        Me.txtSlopeThreshold.Text = "5"
        '
        'txtRiseThreshold
        '
        Me.txtRiseThreshold.DisableAutoSelect = False
        Me.txtRiseThreshold.DisableF2Edit = False
        Me.txtRiseThreshold.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRiseThreshold.HandleReturn = False
        Me.txtRiseThreshold.Location = New System.Drawing.Point(224, 272)
        Me.txtRiseThreshold.Name = "txtRiseThreshold"
        Me.txtRiseThreshold.Size = New System.Drawing.Size(76, 20)
        Me.txtRiseThreshold.TabIndex = 20
        Me.txtRiseThreshold.Text = "50"
        '
        'frmColumnInfo
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(459, 417)
        Me.Controls.Add(Me.cmdDoCalc)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMinPoints)
        Me.Controls.Add(Me.chkPhase)
        Me.Controls.Add(Me.cmdSettingDelete)
        Me.Controls.Add(Me.chkCloseOnOK)
        Me.Controls.Add(Me.cmbSlopeThreshold)
        Me.Controls.Add(Me.cmbRise)
        Me.Controls.Add(Me.chkColStore)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdSetting_1)
        Me.Controls.Add(Me.cmdSetting_0)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtNumLast)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtSlopeThreshold)
        Me.Controls.Add(Me.chkInitialSlope)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtRiseThreshold)
        Me.Controls.Add(Me.chkRiseTimeIndex)
        Me.Controls.Add(Me.chkNormalize)
        Me.Controls.Add(Me.txtRangeLength)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRangeStart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkMeanRange)
        Me.Controls.Add(Me.chkLast)
        Me.Controls.Add(Me.chkMean)
        Me.Controls.Add(Me.chkMaximumIndex)
        Me.Controls.Add(Me.chkMaximum)
        Me.Controls.Add(Me.chkMinimumIndex)
        Me.Controls.Add(Me.chkMinimum)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColumnInfo"
        Me.Text = "折れ線情報の抽出"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkMinimum As System.Windows.Forms.CheckBox
    Friend WithEvents chkMinimumIndex As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaximum As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaximumIndex As System.Windows.Forms.CheckBox
    Friend WithEvents chkMean As System.Windows.Forms.CheckBox
    Friend WithEvents chkLast As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkMeanRange As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRangeStart As MetafileComposer.XText
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtRangeLength As MetafileComposer.XText
    Friend WithEvents chkNormalize As System.Windows.Forms.CheckBox
    Friend WithEvents chkRiseTimeIndex As System.Windows.Forms.CheckBox
    Friend WithEvents txtRiseThreshold As MetafileComposer.XText
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSlopeThreshold As MetafileComposer.XText
    Friend WithEvents chkInitialSlope As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtNumLast As MetafileComposer.XText
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSetting_0 As System.Windows.Forms.Button
    Friend WithEvents cmdSetting_1 As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents chkColStore As System.Windows.Forms.CheckBox
    Friend WithEvents cmbRise As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSlopeThreshold As System.Windows.Forms.ComboBox
    Friend WithEvents chkCloseOnOK As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSettingDelete As System.Windows.Forms.Button
    Friend WithEvents chkPhase As System.Windows.Forms.CheckBox
    Friend WithEvents txtMinPoints As MetafileComposer.XText
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdDoCalc As System.Windows.Forms.Button
End Class
