<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFourier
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
		Me.optFrequency = New System.Windows.Forms.RadioButton
		Me.optAmplitude = New System.Windows.Forms.RadioButton
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtNumHarmonics = New XText
		Me.ColButton1 = New ColorButton
		Me.chkShowSum = New System.Windows.Forms.CheckBox
		Me.ColButton2 = New ColorButton
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.chkGain = New System.Windows.Forms.CheckBox
		Me.chkPhase = New System.Windows.Forms.CheckBox
		Me.optHarmonics = New System.Windows.Forms.RadioButton
		Me.Label3 = New System.Windows.Forms.Label
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(8, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(294, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "与えられた直線オブジェクトを周波数成分に分解します。"
		'
		'optFrequency
		'
		Me.optFrequency.AutoSize = True
		Me.optFrequency.Checked = True
		Me.optFrequency.Location = New System.Drawing.Point(8, 32)
		Me.optFrequency.Name = "optFrequency"
		Me.optFrequency.Size = New System.Drawing.Size(232, 17)
		Me.optFrequency.TabIndex = 1
		Me.optFrequency.TabStop = True
		Me.optFrequency.Text = "基本周波数から個数を指定して表示(&L)"
		Me.optFrequency.UseVisualStyleBackColor = True
		'
		'optAmplitude
		'
		Me.optAmplitude.AutoSize = True
		Me.optAmplitude.Location = New System.Drawing.Point(8, 56)
		Me.optAmplitude.Name = "optAmplitude"
		Me.optAmplitude.Size = New System.Drawing.Size(242, 17)
		Me.optAmplitude.TabIndex = 2
		Me.optAmplitude.Text = "振幅の大きな順に個数を指定して表示(&A)"
		Me.optAmplitude.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(4, 108)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(157, 13)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "表示する個数またはリスト(&N):"
		'
		'txtNumHarmonics
		'
		Me.txtNumHarmonics.DisableAutoSelect = False
		Me.txtNumHarmonics.DisableF2Edit = False
		Me.txtNumHarmonics.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtNumHarmonics.HandleReturn = False
		Me.txtNumHarmonics.Location = New System.Drawing.Point(192, 104)
		Me.txtNumHarmonics.Name = "txtNumHarmonics"
		Me.txtNumHarmonics.Size = New System.Drawing.Size(84, 20)
		Me.txtNumHarmonics.TabIndex = 5
		Me.txtNumHarmonics.Text = "20"
		'
		'ColButton1
		'
		Me.ColButton1.Color = 0
		Me.ColButton1.Color2 = 0
		Me.ColButton1.DefaultColor = System.Drawing.Color.Black
		Me.ColButton1.DisableTransparent = False
		Me.ColButton1.Location = New System.Drawing.Point(192, 128)
		Me.ColButton1.Name = "ColButton1"
		Me.ColButton1.Size = New System.Drawing.Size(84, 21)
		Me.ColButton1.TabIndex = 7
		Me.ToolTip1.SetToolTip(Me.ColButton1, "表示する周波数成分の線の色を設定します。")
		Me.ColButton1.ToolTipString = ""
		Me.ColButton1.Transparent = False
		'
		'chkShowSum
		'
		Me.chkShowSum.AutoSize = True
		Me.chkShowSum.Checked = True
		Me.chkShowSum.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowSum.Location = New System.Drawing.Point(8, 160)
		Me.chkShowSum.Name = "chkShowSum"
		Me.chkShowSum.Size = New System.Drawing.Size(161, 17)
		Me.chkShowSum.TabIndex = 8
		Me.chkShowSum.Text = "合成された波形を表示(&S)"
		Me.chkShowSum.UseVisualStyleBackColor = True
		'
		'ColButton2
		'
		Me.ColButton2.Color = 255
		Me.ColButton2.Color2 = 255
		Me.ColButton2.DefaultColor = System.Drawing.Color.Red
		Me.ColButton2.DisableTransparent = False
		Me.ColButton2.Location = New System.Drawing.Point(192, 156)
		Me.ColButton2.Name = "ColButton2"
		Me.ColButton2.Size = New System.Drawing.Size(84, 21)
		Me.ColButton2.TabIndex = 9
		Me.ToolTip1.SetToolTip(Me.ColButton2, "合成した波形の線の色を設定します。")
		Me.ColButton2.ToolTipString = ""
		Me.ColButton2.Transparent = False
		'
		'cmdOK
		'
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.Location = New System.Drawing.Point(320, 8)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.TabIndex = 12
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(320, 34)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.TabIndex = 13
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Location = New System.Drawing.Point(320, 60)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
		Me.cmdHelp.TabIndex = 14
		Me.cmdHelp.Text = "ヘルプ"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'chkGain
		'
		Me.chkGain.AutoSize = True
		Me.chkGain.Location = New System.Drawing.Point(8, 184)
		Me.chkGain.Name = "chkGain"
		Me.chkGain.Size = New System.Drawing.Size(185, 17)
		Me.chkGain.TabIndex = 10
		Me.chkGain.Text = "振幅をクリップボードにコピー(&C)"
		Me.chkGain.UseVisualStyleBackColor = True
		'
		'chkPhase
		'
		Me.chkPhase.AutoSize = True
		Me.chkPhase.Location = New System.Drawing.Point(8, 208)
		Me.chkPhase.Name = "chkPhase"
		Me.chkPhase.Size = New System.Drawing.Size(184, 17)
		Me.chkPhase.TabIndex = 11
		Me.chkPhase.Text = "位相をクリップボードにコピー(&P)"
		Me.chkPhase.UseVisualStyleBackColor = True
		'
		'optHarmonics
		'
		Me.optHarmonics.AutoSize = True
		Me.optHarmonics.Location = New System.Drawing.Point(8, 80)
		Me.optHarmonics.Name = "optHarmonics"
		Me.optHarmonics.Size = New System.Drawing.Size(260, 17)
		Me.optHarmonics.TabIndex = 3
		Me.optHarmonics.Text = "カンマ区切りのリストで成分を指定して表示(&H)"
		Me.optHarmonics.UseVisualStyleBackColor = True
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(3, 134)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(115, 13)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "周波数成分の色(&B):"
		'
		'frmFourier
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(429, 230)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.optHarmonics)
		Me.Controls.Add(Me.chkPhase)
		Me.Controls.Add(Me.chkGain)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.ColButton2)
		Me.Controls.Add(Me.chkShowSum)
		Me.Controls.Add(Me.ColButton1)
		Me.Controls.Add(Me.txtNumHarmonics)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.optAmplitude)
		Me.Controls.Add(Me.optFrequency)
		Me.Controls.Add(Me.Label1)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFourier"
		Me.Text = "フーリエ級数展開"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents optFrequency As System.Windows.Forms.RadioButton
	Friend WithEvents optAmplitude As System.Windows.Forms.RadioButton
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtNumHarmonics As MetafileComposer.XText
	Friend WithEvents ColButton1 As MetafileComposer.ColorButton
	Friend WithEvents chkShowSum As System.Windows.Forms.CheckBox
	Friend WithEvents ColButton2 As MetafileComposer.ColorButton
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdHelp As System.Windows.Forms.Button
	Friend WithEvents chkGain As System.Windows.Forms.CheckBox
	Friend WithEvents chkPhase As System.Windows.Forms.CheckBox
	Friend WithEvents optHarmonics As System.Windows.Forms.RadioButton
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
