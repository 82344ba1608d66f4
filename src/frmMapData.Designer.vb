<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapData
#Region "Windows フォーム デザイナで生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtLimX2A = New MetafileComposer.XText
		Me.txtLimX1A = New MetafileComposer.XText
		Me.txtLimX2 = New MetafileComposer.XText
		Me.txtLimX1 = New MetafileComposer.XText
		Me.chkLogX2 = New System.Windows.Forms.CheckBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.cmdCopyX = New System.Windows.Forms.Button
		Me.chkLogX1 = New System.Windows.Forms.CheckBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.txtLimY2A = New MetafileComposer.XText
		Me.txtLimY1A = New MetafileComposer.XText
		Me.txtLimY2 = New MetafileComposer.XText
		Me.txtLimY1 = New MetafileComposer.XText
		Me.chkLogY2 = New System.Windows.Forms.CheckBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.cmdCopyY = New System.Windows.Forms.Button
		Me.chkLogY1 = New System.Windows.Forms.CheckBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtLimX2A)
		Me.GroupBox1.Controls.Add(Me.txtLimX1A)
		Me.GroupBox1.Controls.Add(Me.txtLimX2)
		Me.GroupBox1.Controls.Add(Me.txtLimX1)
		Me.GroupBox1.Controls.Add(Me.chkLogX2)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.cmdCopyX)
		Me.GroupBox1.Controls.Add(Me.chkLogX1)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(184, 204)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "&X軸:"
		'
		'txtLimX2A
		'
		Me.txtLimX2A.DisableAutoSelect = False
		Me.txtLimX2A.DisableF2Edit = False
		Me.txtLimX2A.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimX2A.HandleReturn = False
		Me.txtLimX2A.Location = New System.Drawing.Point(80, 148)
		Me.txtLimX2A.Name = "txtLimX2A"
		Me.txtLimX2A.Size = New System.Drawing.Size(96, 20)
		Me.txtLimX2A.TabIndex = 9
		Me.txtLimX2A.Text = "100"
		'
		'txtLimX1A
		'
		Me.txtLimX1A.DisableAutoSelect = False
		Me.txtLimX1A.DisableF2Edit = False
		Me.txtLimX1A.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimX1A.HandleReturn = False
		Me.txtLimX1A.Location = New System.Drawing.Point(80, 124)
		Me.txtLimX1A.Name = "txtLimX1A"
		Me.txtLimX1A.Size = New System.Drawing.Size(96, 20)
		Me.txtLimX1A.TabIndex = 7
		Me.txtLimX1A.Text = "0"
		'
		'txtLimX2
		'
		Me.txtLimX2.DisableAutoSelect = False
		Me.txtLimX2.DisableF2Edit = False
		Me.txtLimX2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimX2.HandleReturn = False
		Me.txtLimX2.Location = New System.Drawing.Point(80, 40)
		Me.txtLimX2.Name = "txtLimX2"
		Me.txtLimX2.Size = New System.Drawing.Size(96, 20)
		Me.txtLimX2.TabIndex = 3
		Me.txtLimX2.Text = "100"
		'
		'txtLimX1
		'
		Me.txtLimX1.DisableAutoSelect = False
		Me.txtLimX1.DisableF2Edit = False
		Me.txtLimX1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimX1.HandleReturn = False
		Me.txtLimX1.Location = New System.Drawing.Point(80, 16)
		Me.txtLimX1.Name = "txtLimX1"
		Me.txtLimX1.Size = New System.Drawing.Size(96, 20)
		Me.txtLimX1.TabIndex = 1
		Me.txtLimX1.Text = "0"
		'
		'chkLogX2
		'
		Me.chkLogX2.AutoSize = True
		Me.chkLogX2.Location = New System.Drawing.Point(12, 180)
		Me.chkLogX2.Name = "chkLogX2"
		Me.chkLogX2.Size = New System.Drawing.Size(86, 17)
		Me.chkLogX2.TabIndex = 10
		Me.chkLogX2.Text = "対数目盛り"
		Me.chkLogX2.UseVisualStyleBackColor = True
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(8, 152)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(70, 13)
		Me.Label4.TabIndex = 8
		Me.Label4.Text = "最大値[後]:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(8, 128)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(70, 13)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "最小値[後]:"
		'
		'cmdCopyX
		'
		Me.cmdCopyX.Location = New System.Drawing.Point(8, 92)
		Me.cmdCopyX.Name = "cmdCopyX"
		Me.cmdCopyX.Size = New System.Drawing.Size(168, 24)
		Me.cmdCopyX.TabIndex = 5
		Me.cmdCopyX.Text = "値のコピー ↓"
		Me.cmdCopyX.UseVisualStyleBackColor = True
		'
		'chkLogX1
		'
		Me.chkLogX1.AutoSize = True
		Me.chkLogX1.Location = New System.Drawing.Point(12, 68)
		Me.chkLogX1.Name = "chkLogX1"
		Me.chkLogX1.Size = New System.Drawing.Size(86, 17)
		Me.chkLogX1.TabIndex = 4
		Me.chkLogX1.Text = "対数目盛り"
		Me.chkLogX1.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(8, 44)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(70, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "最大値[前]:"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(8, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(70, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "最小値[前]:"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.txtLimY2A)
		Me.GroupBox2.Controls.Add(Me.txtLimY1A)
		Me.GroupBox2.Controls.Add(Me.txtLimY2)
		Me.GroupBox2.Controls.Add(Me.txtLimY1)
		Me.GroupBox2.Controls.Add(Me.chkLogY2)
		Me.GroupBox2.Controls.Add(Me.Label8)
		Me.GroupBox2.Controls.Add(Me.Label7)
		Me.GroupBox2.Controls.Add(Me.cmdCopyY)
		Me.GroupBox2.Controls.Add(Me.chkLogY1)
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Controls.Add(Me.Label5)
		Me.GroupBox2.Location = New System.Drawing.Point(204, 8)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(184, 204)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "&Y軸:"
		'
		'txtLimY2A
		'
		Me.txtLimY2A.DisableAutoSelect = False
		Me.txtLimY2A.DisableF2Edit = False
		Me.txtLimY2A.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimY2A.HandleReturn = False
		Me.txtLimY2A.Location = New System.Drawing.Point(80, 148)
		Me.txtLimY2A.Name = "txtLimY2A"
		Me.txtLimY2A.Size = New System.Drawing.Size(96, 20)
		Me.txtLimY2A.TabIndex = 9
		Me.txtLimY2A.Text = "100"
		'
		'txtLimY1A
		'
		Me.txtLimY1A.DisableAutoSelect = False
		Me.txtLimY1A.DisableF2Edit = False
		Me.txtLimY1A.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimY1A.HandleReturn = False
		Me.txtLimY1A.Location = New System.Drawing.Point(80, 124)
		Me.txtLimY1A.Name = "txtLimY1A"
		Me.txtLimY1A.Size = New System.Drawing.Size(96, 20)
		Me.txtLimY1A.TabIndex = 7
		Me.txtLimY1A.Text = "0"
		'
		'txtLimY2
		'
		Me.txtLimY2.DisableAutoSelect = False
		Me.txtLimY2.DisableF2Edit = False
		Me.txtLimY2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimY2.HandleReturn = False
		Me.txtLimY2.Location = New System.Drawing.Point(80, 40)
		Me.txtLimY2.Name = "txtLimY2"
		Me.txtLimY2.Size = New System.Drawing.Size(96, 20)
		Me.txtLimY2.TabIndex = 3
		Me.txtLimY2.Text = "100"
		'
		'txtLimY1
		'
		Me.txtLimY1.DisableAutoSelect = False
		Me.txtLimY1.DisableF2Edit = False
		Me.txtLimY1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLimY1.HandleReturn = False
		Me.txtLimY1.Location = New System.Drawing.Point(80, 16)
		Me.txtLimY1.Name = "txtLimY1"
		Me.txtLimY1.Size = New System.Drawing.Size(96, 20)
		Me.txtLimY1.TabIndex = 1
		Me.txtLimY1.Text = "0"
		'
		'chkLogY2
		'
		Me.chkLogY2.AutoSize = True
		Me.chkLogY2.Location = New System.Drawing.Point(12, 180)
		Me.chkLogY2.Name = "chkLogY2"
		Me.chkLogY2.Size = New System.Drawing.Size(86, 17)
		Me.chkLogY2.TabIndex = 10
		Me.chkLogY2.Text = "対数目盛り"
		Me.chkLogY2.UseVisualStyleBackColor = True
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(8, 152)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(70, 13)
		Me.Label8.TabIndex = 8
		Me.Label8.Text = "最大値[後]:"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(8, 128)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(70, 13)
		Me.Label7.TabIndex = 6
		Me.Label7.Text = "最小値[後]:"
		'
		'cmdCopyY
		'
		Me.cmdCopyY.Location = New System.Drawing.Point(8, 92)
		Me.cmdCopyY.Name = "cmdCopyY"
		Me.cmdCopyY.Size = New System.Drawing.Size(168, 24)
		Me.cmdCopyY.TabIndex = 5
		Me.cmdCopyY.Text = "値のコピー ↓"
		Me.cmdCopyY.UseVisualStyleBackColor = True
		'
		'chkLogY1
		'
		Me.chkLogY1.AutoSize = True
		Me.chkLogY1.Location = New System.Drawing.Point(12, 68)
		Me.chkLogY1.Name = "chkLogY1"
		Me.chkLogY1.Size = New System.Drawing.Size(86, 17)
		Me.chkLogY1.TabIndex = 4
		Me.chkLogY1.Text = "対数目盛り"
		Me.chkLogY1.UseVisualStyleBackColor = True
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(8, 44)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(70, 13)
		Me.Label6.TabIndex = 2
		Me.Label6.Text = "最大値[前]:"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(8, 20)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(70, 13)
		Me.Label5.TabIndex = 0
		Me.Label5.Text = "最小値[前]:"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(8, 220)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(456, 32)
		Me.Label9.TabIndex = 2
		Me.Label9.Text = "座標軸のマッピング前後の最小値と最大値を設定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "マッピング前後の設定が同じときは、その軸に対するマッピン" & _
		"グは行われません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(396, 8)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(396, 34)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Location = New System.Drawing.Point(396, 60)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
		Me.cmdHelp.TabIndex = 5
		Me.cmdHelp.Text = "ヘルプ"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'frmMapData
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(502, 260)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmMapData"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "データの再マッピング"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cmdCopyX As System.Windows.Forms.Button
	Friend WithEvents chkLogX1 As System.Windows.Forms.CheckBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents chkLogX2 As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdCopyY As System.Windows.Forms.Button
	Friend WithEvents chkLogY1 As System.Windows.Forms.CheckBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents chkLogY2 As System.Windows.Forms.CheckBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdHelp As System.Windows.Forms.Button
	Friend WithEvents txtLimX2 As MetafileComposer.XText
	Friend WithEvents txtLimX1 As MetafileComposer.XText
	Friend WithEvents txtLimX2A As MetafileComposer.XText
	Friend WithEvents txtLimX1A As MetafileComposer.XText
	Friend WithEvents txtLimY2A As MetafileComposer.XText
	Friend WithEvents txtLimY1A As MetafileComposer.XText
	Friend WithEvents txtLimY2 As MetafileComposer.XText
	Friend WithEvents txtLimY1 As MetafileComposer.XText
#End Region
End Class
