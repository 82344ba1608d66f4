<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalcTF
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDataLen = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMaxEnsemble = New System.Windows.Forms.TextBox
        Me.txtSampling = New MetafileComposer.XText
        Me.txtOffset = New MetafileComposer.XText
        Me.txtDataUse = New MetafileComposer.XText
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkCrossRI = New System.Windows.Forms.CheckBox
        Me.chkCrossPhase = New System.Windows.Forms.CheckBox
        Me.chkCrossAbs = New System.Windows.Forms.CheckBox
        Me.chkRealImag = New System.Windows.Forms.CheckBox
        Me.chkOutPower = New System.Windows.Forms.CheckBox
        Me.chkInPower = New System.Windows.Forms.CheckBox
        Me.chkCoh = New System.Windows.Forms.CheckBox
        Me.chkPhase2 = New System.Windows.Forms.CheckBox
        Me.chkPhase = New System.Windows.Forms.CheckBox
        Me.chkGain = New System.Windows.Forms.CheckBox
        Me.chkFreq = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbWindow = New System.Windows.Forms.ComboBox
        Me.cmbDetrend = New System.Windows.Forms.ComboBox
        Me.chkCopyHalf = New System.Windows.Forms.CheckBox
        Me.cmdStep = New System.Windows.Forms.Button
        Me.chkDataLen = New System.Windows.Forms.CheckBox
        Me.cmdSegment = New System.Windows.Forms.Button
        Me.txtSegLen = New MetafileComposer.SpinButton
        Me.txtEnsemble = New MetafileComposer.SpinButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "読み込んだデータ長:"
        '
        'txtDataLen
        '
        Me.txtDataLen.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtDataLen.Location = New System.Drawing.Point(164, 8)
        Me.txtDataLen.Name = "txtDataLen"
        Me.txtDataLen.ReadOnly = True
        Me.txtDataLen.Size = New System.Drawing.Size(92, 20)
        Me.txtDataLen.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtDataLen, "選択された直線オブジェクトのデータ点数を示します。")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "最大アンサンブル数:"
        '
        'txtMaxEnsemble
        '
        Me.txtMaxEnsemble.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtMaxEnsemble.Location = New System.Drawing.Point(164, 32)
        Me.txtMaxEnsemble.Name = "txtMaxEnsemble"
        Me.txtMaxEnsemble.ReadOnly = True
        Me.txtMaxEnsemble.Size = New System.Drawing.Size(92, 20)
        Me.txtMaxEnsemble.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtMaxEnsemble, "計算可能な最大アンサンブル数を示します。")
        '
        'txtSampling
        '
        Me.txtSampling.DisableAutoSelect = False
        Me.txtSampling.DisableF2Edit = False
        Me.txtSampling.HandleReturn = False
        Me.txtSampling.Location = New System.Drawing.Point(164, 176)
        Me.txtSampling.Name = "txtSampling"
        Me.txtSampling.Size = New System.Drawing.Size(92, 20)
        Me.txtSampling.TabIndex = 14
        Me.txtSampling.Text = "10"
        Me.ToolTip1.SetToolTip(Me.txtSampling, "データのサンプリング周波数を指定します。")
        '
        'txtOffset
        '
        Me.txtOffset.DisableAutoSelect = False
        Me.txtOffset.DisableF2Edit = False
        Me.txtOffset.HandleReturn = False
        Me.txtOffset.Location = New System.Drawing.Point(164, 128)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(92, 20)
        Me.txtOffset.TabIndex = 10
        Me.txtOffset.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtOffset, "処理するデータ長の中の計算開始のインデックスを指定します。")
        '
        'txtDataUse
        '
        Me.txtDataUse.DisableAutoSelect = False
        Me.txtDataUse.DisableF2Edit = False
        Me.txtDataUse.HandleReturn = False
        Me.txtDataUse.Location = New System.Drawing.Point(164, 80)
        Me.txtDataUse.Name = "txtDataUse"
        Me.txtDataUse.Size = New System.Drawing.Size(92, 20)
        Me.txtDataUse.TabIndex = 7
        Me.txtDataUse.Text = "6000"
        Me.ToolTip1.SetToolTip(Me.txtDataUse, "計算に使用するデータ長を指定します。")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "セグメント長(&S) 2^x"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(143, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "処理する最大データ長(&D):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(130, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "計算開始インデックス(&I):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "アンサンブル数(&E):"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(141, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "サンプリング周波数(&F) Hz:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkCrossRI)
        Me.GroupBox1.Controls.Add(Me.chkCrossPhase)
        Me.GroupBox1.Controls.Add(Me.chkCrossAbs)
        Me.GroupBox1.Controls.Add(Me.chkRealImag)
        Me.GroupBox1.Controls.Add(Me.chkOutPower)
        Me.GroupBox1.Controls.Add(Me.chkInPower)
        Me.GroupBox1.Controls.Add(Me.chkCoh)
        Me.GroupBox1.Controls.Add(Me.chkPhase2)
        Me.GroupBox1.Controls.Add(Me.chkPhase)
        Me.GroupBox1.Controls.Add(Me.chkGain)
        Me.GroupBox1.Controls.Add(Me.chkFreq)
        Me.GroupBox1.Location = New System.Drawing.Point(268, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(195, 247)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "コピーする値(&C):"
        '
        'chkCrossRI
        '
        Me.chkCrossRI.AutoSize = True
        Me.chkCrossRI.Location = New System.Drawing.Point(12, 220)
        Me.chkCrossRI.Name = "chkCrossRI"
        Me.chkCrossRI.Size = New System.Drawing.Size(175, 17)
        Me.chkCrossRI.TabIndex = 10
        Me.chkCrossRI.Text = "クロススペクトルの実部と虚部"
        Me.chkCrossRI.UseVisualStyleBackColor = True
        '
        'chkCrossPhase
        '
        Me.chkCrossPhase.AutoSize = True
        Me.chkCrossPhase.Location = New System.Drawing.Point(12, 200)
        Me.chkCrossPhase.Name = "chkCrossPhase"
        Me.chkCrossPhase.Size = New System.Drawing.Size(141, 17)
        Me.chkCrossPhase.TabIndex = 9
        Me.chkCrossPhase.Text = "クロススペクトルの位相"
        Me.chkCrossPhase.UseVisualStyleBackColor = True
        '
        'chkCrossAbs
        '
        Me.chkCrossAbs.AutoSize = True
        Me.chkCrossAbs.Location = New System.Drawing.Point(12, 180)
        Me.chkCrossAbs.Name = "chkCrossAbs"
        Me.chkCrossAbs.Size = New System.Drawing.Size(154, 17)
        Me.chkCrossAbs.TabIndex = 8
        Me.chkCrossAbs.Text = "クロススペクトルの絶対値"
        Me.chkCrossAbs.UseVisualStyleBackColor = True
        '
        'chkRealImag
        '
        Me.chkRealImag.AutoSize = True
        Me.chkRealImag.Location = New System.Drawing.Point(12, 160)
        Me.chkRealImag.Name = "chkRealImag"
        Me.chkRealImag.Size = New System.Drawing.Size(86, 17)
        Me.chkRealImag.TabIndex = 7
        Me.chkRealImag.Text = "実部と虚部"
        Me.chkRealImag.UseVisualStyleBackColor = True
        '
        'chkOutPower
        '
        Me.chkOutPower.AutoSize = True
        Me.chkOutPower.Location = New System.Drawing.Point(12, 140)
        Me.chkOutPower.Name = "chkOutPower"
        Me.chkOutPower.Size = New System.Drawing.Size(134, 17)
        Me.chkOutPower.TabIndex = 6
        Me.chkOutPower.Text = "出力パワースペクトル"
        Me.chkOutPower.UseVisualStyleBackColor = True
        '
        'chkInPower
        '
        Me.chkInPower.AutoSize = True
        Me.chkInPower.Location = New System.Drawing.Point(12, 120)
        Me.chkInPower.Name = "chkInPower"
        Me.chkInPower.Size = New System.Drawing.Size(134, 17)
        Me.chkInPower.TabIndex = 5
        Me.chkInPower.Text = "入力パワースペクトル"
        Me.chkInPower.UseVisualStyleBackColor = True
        '
        'chkCoh
        '
        Me.chkCoh.AutoSize = True
        Me.chkCoh.Location = New System.Drawing.Point(12, 100)
        Me.chkCoh.Name = "chkCoh"
        Me.chkCoh.Size = New System.Drawing.Size(84, 17)
        Me.chkCoh.TabIndex = 4
        Me.chkCoh.Text = "コヒーレンス"
        Me.chkCoh.UseVisualStyleBackColor = True
        '
        'chkPhase2
        '
        Me.chkPhase2.AutoSize = True
        Me.chkPhase2.Location = New System.Drawing.Point(12, 80)
        Me.chkPhase2.Name = "chkPhase2"
        Me.chkPhase2.Size = New System.Drawing.Size(138, 17)
        Me.chkPhase2.TabIndex = 3
        Me.chkPhase2.Text = "位相(出力反転位相)"
        Me.chkPhase2.UseVisualStyleBackColor = True
        '
        'chkPhase
        '
        Me.chkPhase.AutoSize = True
        Me.chkPhase.Location = New System.Drawing.Point(12, 60)
        Me.chkPhase.Name = "chkPhase"
        Me.chkPhase.Size = New System.Drawing.Size(52, 17)
        Me.chkPhase.TabIndex = 2
        Me.chkPhase.Text = "位相"
        Me.chkPhase.UseVisualStyleBackColor = True
        '
        'chkGain
        '
        Me.chkGain.AutoSize = True
        Me.chkGain.Checked = True
        Me.chkGain.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGain.Location = New System.Drawing.Point(12, 40)
        Me.chkGain.Name = "chkGain"
        Me.chkGain.Size = New System.Drawing.Size(56, 17)
        Me.chkGain.TabIndex = 1
        Me.chkGain.Text = "ゲイン"
        Me.chkGain.UseVisualStyleBackColor = True
        '
        'chkFreq
        '
        Me.chkFreq.AutoSize = True
        Me.chkFreq.Checked = True
        Me.chkFreq.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFreq.Location = New System.Drawing.Point(12, 20)
        Me.chkFreq.Name = "chkFreq"
        Me.chkFreq.Size = New System.Drawing.Size(65, 17)
        Me.chkFreq.TabIndex = 0
        Me.chkFreq.Text = "周波数"
        Me.chkFreq.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(471, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(92, 24)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(471, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(92, 24)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbWindow)
        Me.GroupBox2.Controls.Add(Me.cmbDetrend)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 202)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(244, 76)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "セグメント内のFFT前処理(&G):"
        '
        'cmbWindow
        '
        Me.cmbWindow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWindow.FormattingEnabled = True
        Me.cmbWindow.Items.AddRange(New Object() {"Hanning窓関数", "Blackman-Harris窓関数", "窓関数を使用しない"})
        Me.cmbWindow.Location = New System.Drawing.Point(8, 48)
        Me.cmbWindow.Name = "cmbWindow"
        Me.cmbWindow.Size = New System.Drawing.Size(228, 21)
        Me.cmbWindow.TabIndex = 1
        '
        'cmbDetrend
        '
        Me.cmbDetrend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDetrend.FormattingEnabled = True
        Me.cmbDetrend.Items.AddRange(New Object() {"直線トレンド除去", "平均値除去"})
        Me.cmbDetrend.Location = New System.Drawing.Point(8, 20)
        Me.cmbDetrend.Name = "cmbDetrend"
        Me.cmbDetrend.Size = New System.Drawing.Size(228, 21)
        Me.cmbDetrend.TabIndex = 0
        '
        'chkCopyHalf
        '
        Me.chkCopyHalf.AutoSize = True
        Me.chkCopyHalf.Checked = True
        Me.chkCopyHalf.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyHalf.Location = New System.Drawing.Point(274, 261)
        Me.chkCopyHalf.Name = "chkCopyHalf"
        Me.chkCopyHalf.Size = New System.Drawing.Size(181, 17)
        Me.chkCopyHalf.TabIndex = 18
        Me.chkCopyHalf.Text = "セグメント長の半分をコピー(&H)"
        Me.chkCopyHalf.UseVisualStyleBackColor = True
        '
        'cmdStep
        '
        Me.cmdStep.Location = New System.Drawing.Point(268, 284)
        Me.cmdStep.Name = "cmdStep"
        Me.cmdStep.Size = New System.Drawing.Size(195, 24)
        Me.cmdStep.TabIndex = 19
        Me.cmdStep.Text = "ステップ応答のコピー(&R)..."
        Me.ToolTip1.SetToolTip(Me.cmdStep, "IFFTの実部を積分してステップ応答を計算し、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "クリップボードにコピーします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.cmdStep.UseVisualStyleBackColor = True
        '
        'chkDataLen
        '
        Me.chkDataLen.AutoSize = True
        Me.chkDataLen.Location = New System.Drawing.Point(60, 105)
        Me.chkDataLen.Name = "chkDataLen"
        Me.chkDataLen.Size = New System.Drawing.Size(194, 17)
        Me.chkDataLen.TabIndex = 8
        Me.chkDataLen.Text = "読み込んだデータ長で初期化(&L)"
        Me.chkDataLen.UseVisualStyleBackColor = True
        '
        'cmdSegment
        '
        Me.cmdSegment.Location = New System.Drawing.Point(15, 284)
        Me.cmdSegment.Name = "cmdSegment"
        Me.cmdSegment.Size = New System.Drawing.Size(195, 24)
        Me.cmdSegment.TabIndex = 16
        Me.cmdSegment.Text = "計算範囲の時系列情報(&T)"
        Me.ToolTip1.SetToolTip(Me.cmdSegment, "伝達関数を計算する範囲の時系列データの情報を表示します。")
        Me.cmdSegment.UseVisualStyleBackColor = True
        '
        'txtSegLen
        '
        Me.txtSegLen.DisableF2Edit = False
        Me.txtSegLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSegLen.Location = New System.Drawing.Point(164, 56)
        Me.txtSegLen.Maximum = 32767
        Me.txtSegLen.Minimum = 1
        Me.txtSegLen.Name = "txtSegLen"
        Me.txtSegLen.Size = New System.Drawing.Size(92, 20)
        Me.txtSegLen.SmallChange = 1
        Me.txtSegLen.SpinDisabled = False
        Me.txtSegLen.TabIndex = 5
        Me.txtSegLen.Text = "10"
        Me.txtSegLen.ToolTipString = "FFTの長さを2のn乗で指定します。"
        '
        'txtEnsemble
        '
        Me.txtEnsemble.DisableF2Edit = False
        Me.txtEnsemble.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEnsemble.Location = New System.Drawing.Point(164, 152)
        Me.txtEnsemble.Maximum = 32767
        Me.txtEnsemble.Minimum = 1
        Me.txtEnsemble.Name = "txtEnsemble"
        Me.txtEnsemble.Size = New System.Drawing.Size(92, 20)
        Me.txtEnsemble.SmallChange = 1
        Me.txtEnsemble.SpinDisabled = False
        Me.txtEnsemble.TabIndex = 12
        Me.txtEnsemble.Text = "10"
        Me.txtEnsemble.ToolTipString = "計算するアンサンブルの数を指定します。"
        '
        'frmCalcTF
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(570, 316)
        Me.Controls.Add(Me.cmdSegment)
        Me.Controls.Add(Me.txtSegLen)
        Me.Controls.Add(Me.txtEnsemble)
        Me.Controls.Add(Me.chkDataLen)
        Me.Controls.Add(Me.cmdStep)
        Me.Controls.Add(Me.chkCopyHalf)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtSampling)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtOffset)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtDataUse)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtMaxEnsemble)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDataLen)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalcTF"
        Me.Text = "伝達関数の計算"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDataLen As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMaxEnsemble As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDataUse As XText
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOffset As XText
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSampling As XText
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOutPower As System.Windows.Forms.CheckBox
    Friend WithEvents chkInPower As System.Windows.Forms.CheckBox
    Friend WithEvents chkCoh As System.Windows.Forms.CheckBox
    Friend WithEvents chkPhase2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPhase As System.Windows.Forms.CheckBox
    Friend WithEvents chkGain As System.Windows.Forms.CheckBox
    Friend WithEvents chkFreq As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbWindow As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDetrend As System.Windows.Forms.ComboBox
    Friend WithEvents chkRealImag As System.Windows.Forms.CheckBox
    Friend WithEvents chkCopyHalf As System.Windows.Forms.CheckBox
    Friend WithEvents cmdStep As System.Windows.Forms.Button
    Friend WithEvents chkDataLen As System.Windows.Forms.CheckBox
    Friend WithEvents chkCrossRI As System.Windows.Forms.CheckBox
    Friend WithEvents chkCrossPhase As System.Windows.Forms.CheckBox
    Friend WithEvents chkCrossAbs As System.Windows.Forms.CheckBox
    Friend WithEvents txtEnsemble As SpinButton
    Friend WithEvents txtSegLen As SpinButton
    Friend WithEvents cmdSegment As System.Windows.Forms.Button
End Class
