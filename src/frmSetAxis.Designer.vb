<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetAxis
#Region "Windows フォーム デザイナで生成されたコード "

	Public Sub New()
		MyBase.New()

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: この手順は、Windows フォームデザイナで必要です。
	'修正するには、Windows フォームデザイナを使用してください。
	'コード エディタを使って修正しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetAxis))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtLimX2 = New MetafileComposer.XText
		Me.txtLimX1 = New MetafileComposer.XText
		Me.chkLogX = New System.Windows.Forms.CheckBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.txtLimY2 = New MetafileComposer.XText
		Me.txtLimY1 = New MetafileComposer.XText
		Me.chkLogY = New System.Windows.Forms.CheckBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtLimX2)
		Me.GroupBox1.Controls.Add(Me.txtLimX1)
		Me.GroupBox1.Controls.Add(Me.chkLogX)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(148, 92)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "&X軸:"
		'
		'txtLimX2
		'
		Me.txtLimX2.DisableAutoSelect = False
		Me.txtLimX2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimX2.HandleReturn = False
		Me.txtLimX2.Location = New System.Drawing.Point(60, 40)
		Me.txtLimX2.Name = "txtLimX2"
		Me.txtLimX2.Size = New System.Drawing.Size(80, 21)
		Me.txtLimX2.TabIndex = 3
		Me.txtLimX2.Text = "100"
		'
		'txtLimX1
		'
		Me.txtLimX1.DisableAutoSelect = False
		Me.txtLimX1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimX1.HandleReturn = False
		Me.txtLimX1.Location = New System.Drawing.Point(60, 16)
		Me.txtLimX1.Name = "txtLimX1"
		Me.txtLimX1.Size = New System.Drawing.Size(80, 21)
		Me.txtLimX1.TabIndex = 1
		Me.txtLimX1.Text = "0"
		'
		'chkLogX
		'
		Me.chkLogX.AutoSize = True
		Me.chkLogX.Location = New System.Drawing.Point(12, 68)
		Me.chkLogX.Name = "chkLogX"
		Me.chkLogX.Size = New System.Drawing.Size(86, 17)
		Me.chkLogX.TabIndex = 4
		Me.chkLogX.Text = "対数目盛り"
		Me.chkLogX.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(8, 44)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(49, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "最大値:"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(8, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(49, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "最小値:"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.txtLimY2)
		Me.GroupBox2.Controls.Add(Me.txtLimY1)
		Me.GroupBox2.Controls.Add(Me.chkLogY)
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Controls.Add(Me.Label3)
		Me.GroupBox2.Location = New System.Drawing.Point(164, 8)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(148, 92)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "&Y軸:"
		'
		'txtLimY2
		'
		Me.txtLimY2.DisableAutoSelect = False
		Me.txtLimY2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimY2.HandleReturn = False
		Me.txtLimY2.Location = New System.Drawing.Point(60, 40)
		Me.txtLimY2.Name = "txtLimY2"
		Me.txtLimY2.Size = New System.Drawing.Size(80, 21)
		Me.txtLimY2.TabIndex = 3
		Me.txtLimY2.Text = "100"
		'
		'txtLimY1
		'
		Me.txtLimY1.DisableAutoSelect = False
		Me.txtLimY1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimY1.HandleReturn = False
		Me.txtLimY1.Location = New System.Drawing.Point(60, 16)
		Me.txtLimY1.Name = "txtLimY1"
		Me.txtLimY1.Size = New System.Drawing.Size(80, 21)
		Me.txtLimY1.TabIndex = 1
		Me.txtLimY1.Text = "0"
		'
		'chkLogY
		'
		Me.chkLogY.AutoSize = True
		Me.chkLogY.Location = New System.Drawing.Point(12, 68)
		Me.chkLogY.Name = "chkLogY"
		Me.chkLogY.Size = New System.Drawing.Size(86, 17)
		Me.chkLogY.TabIndex = 4
		Me.chkLogY.Text = "対数目盛り"
		Me.chkLogY.UseVisualStyleBackColor = True
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(8, 44)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(49, 13)
		Me.Label4.TabIndex = 2
		Me.Label4.Text = "最大値:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(8, 20)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(49, 13)
		Me.Label3.TabIndex = 0
		Me.Label3.Text = "最小値:"
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(59, 108)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.TabIndex = 2
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(163, 108)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'frmSetAxis
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(323, 140)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSetAxis"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "出力座標軸の設定"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents txtLimX2 As MetafileComposer.XText
	Friend WithEvents txtLimX1 As MetafileComposer.XText
	Friend WithEvents txtLimY2 As MetafileComposer.XText
	Friend WithEvents txtLimY1 As MetafileComposer.XText
#End Region
End Class
