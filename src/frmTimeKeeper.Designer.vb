<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTimeKeeper
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

	Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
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
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimeKeeper))
Me.Label1 = New System.Windows.Forms.Label
Me.txtTime = New MetafileComposer.SpinButton
Me.Label2 = New System.Windows.Forms.Label
Me.GroupBox1 = New System.Windows.Forms.GroupBox
Me.optPos_3 = New System.Windows.Forms.RadioButton
Me.optPos_2 = New System.Windows.Forms.RadioButton
Me.optPos_1 = New System.Windows.Forms.RadioButton
Me.optPos_0 = New System.Windows.Forms.RadioButton
Me.GroupBox2 = New System.Windows.Forms.GroupBox
Me.optStr_4 = New System.Windows.Forms.RadioButton
Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
Me.optStr_3 = New System.Windows.Forms.RadioButton
Me.optStr_2 = New System.Windows.Forms.RadioButton
Me.optStr_1 = New System.Windows.Forms.RadioButton
Me.optStr_0 = New System.Windows.Forms.RadioButton
Me.Label3 = New System.Windows.Forms.Label
Me.colBack = New MetafileComposer.ColorButton
Me.Label4 = New System.Windows.Forms.Label
Me.colStr1 = New MetafileComposer.ColorButton
Me.Label5 = New System.Windows.Forms.Label
Me.colStr2 = New MetafileComposer.ColorButton
Me.Label6 = New System.Windows.Forms.Label
Me.colStr3 = New MetafileComposer.ColorButton
Me.cmdCancel = New System.Windows.Forms.Button
Me.cmdOK = New System.Windows.Forms.Button
Me.chkDir = New System.Windows.Forms.CheckBox
Me.GroupBox1.SuspendLayout()
Me.GroupBox2.SuspendLayout()
Me.SuspendLayout()
'
'Label1
'
Me.Label1.AutoSize = True
Me.Label1.Location = New System.Drawing.Point(8, 12)
Me.Label1.Name = "Label1"
Me.Label1.Size = New System.Drawing.Size(78, 13)
Me.Label1.TabIndex = 0
Me.Label1.Text = "計時時間(&T):"
'
'txtTime
'
Me.txtTime.DisableF2Edit = False
Me.txtTime.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
Me.txtTime.Location = New System.Drawing.Point(88, 8)
Me.txtTime.Maximum = 32767.0!
Me.txtTime.Minimum = 0.0!
Me.txtTime.Name = "txtTime"
Me.txtTime.Size = New System.Drawing.Size(72, 20)
Me.txtTime.SmallChange = 1.0!
Me.txtTime.SpinDisabled = False
Me.txtTime.TabIndex = 1
Me.txtTime.Text = "0"
Me.txtTime.ToolTipString = Nothing
'
'Label2
'
Me.Label2.AutoSize = True
Me.Label2.Location = New System.Drawing.Point(164, 12)
Me.Label2.Name = "Label2"
Me.Label2.Size = New System.Drawing.Size(35, 13)
Me.Label2.TabIndex = 2
Me.Label2.Text = "(min)"
'
'GroupBox1
'
Me.GroupBox1.Controls.Add(Me.optPos_3)
Me.GroupBox1.Controls.Add(Me.optPos_2)
Me.GroupBox1.Controls.Add(Me.optPos_1)
Me.GroupBox1.Controls.Add(Me.optPos_0)
Me.GroupBox1.Location = New System.Drawing.Point(12, 36)
Me.GroupBox1.Name = "GroupBox1"
Me.GroupBox1.Size = New System.Drawing.Size(192, 64)
Me.GroupBox1.TabIndex = 3
Me.GroupBox1.TabStop = False
Me.GroupBox1.Text = "計時バーの位置(&P):"
'
'optPos_3
'
Me.optPos_3.AutoSize = True
Me.optPos_3.Location = New System.Drawing.Point(104, 36)
Me.optPos_3.Name = "optPos_3"
Me.optPos_3.Size = New System.Drawing.Size(51, 17)
Me.optPos_3.TabIndex = 3
Me.optPos_3.TabStop = True
Me.optPos_3.Text = "右下"
Me.optPos_3.UseVisualStyleBackColor = True
'
'optPos_2
'
Me.optPos_2.AutoSize = True
Me.optPos_2.Location = New System.Drawing.Point(32, 36)
Me.optPos_2.Name = "optPos_2"
Me.optPos_2.Size = New System.Drawing.Size(51, 17)
Me.optPos_2.TabIndex = 2
Me.optPos_2.TabStop = True
Me.optPos_2.Text = "左下"
Me.optPos_2.UseVisualStyleBackColor = True
'
'optPos_1
'
Me.optPos_1.AutoSize = True
Me.optPos_1.Location = New System.Drawing.Point(104, 16)
Me.optPos_1.Name = "optPos_1"
Me.optPos_1.Size = New System.Drawing.Size(51, 17)
Me.optPos_1.TabIndex = 1
Me.optPos_1.TabStop = True
Me.optPos_1.Text = "右上"
Me.optPos_1.UseVisualStyleBackColor = True
'
'optPos_0
'
Me.optPos_0.AutoSize = True
Me.optPos_0.Location = New System.Drawing.Point(32, 16)
Me.optPos_0.Name = "optPos_0"
Me.optPos_0.Size = New System.Drawing.Size(51, 17)
Me.optPos_0.TabIndex = 0
Me.optPos_0.TabStop = True
Me.optPos_0.Text = "左上"
Me.optPos_0.UseVisualStyleBackColor = True
'
'GroupBox2
'
Me.GroupBox2.Controls.Add(Me.optStr_4)
Me.GroupBox2.Controls.Add(Me.optStr_3)
Me.GroupBox2.Controls.Add(Me.optStr_2)
Me.GroupBox2.Controls.Add(Me.optStr_1)
Me.GroupBox2.Controls.Add(Me.optStr_0)
Me.GroupBox2.Location = New System.Drawing.Point(12, 108)
Me.GroupBox2.Name = "GroupBox2"
Me.GroupBox2.Size = New System.Drawing.Size(192, 60)
Me.GroupBox2.TabIndex = 4
Me.GroupBox2.TabStop = False
Me.GroupBox2.Text = "計時用文字(&C):"
'
'optStr_4
'
Me.optStr_4.Appearance = System.Windows.Forms.Appearance.Button
Me.optStr_4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
Me.optStr_4.ImageKey = "BUTTON_RTRIG.BMP"
Me.optStr_4.ImageList = Me.ImageList1
Me.optStr_4.Location = New System.Drawing.Point(152, 20)
Me.optStr_4.Name = "optStr_4"
Me.optStr_4.Size = New System.Drawing.Size(32, 32)
Me.optStr_4.TabIndex = 4
Me.optStr_4.TabStop = True
Me.optStr_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.optStr_4.UseVisualStyleBackColor = True
'
'ImageList1
'
Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
Me.ImageList1.TransparentColor = System.Drawing.Color.Lime
Me.ImageList1.Images.SetKeyName(0, "BUTTON_RTRIG.BMP")
'
'optStr_3
'
Me.optStr_3.Appearance = System.Windows.Forms.Appearance.Button
Me.optStr_3.Location = New System.Drawing.Point(116, 20)
Me.optStr_3.Name = "optStr_3"
Me.optStr_3.Size = New System.Drawing.Size(32, 32)
Me.optStr_3.TabIndex = 3
Me.optStr_3.TabStop = True
Me.optStr_3.Text = "★"
Me.optStr_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.optStr_3.UseVisualStyleBackColor = True
'
'optStr_2
'
Me.optStr_2.Appearance = System.Windows.Forms.Appearance.Button
Me.optStr_2.Location = New System.Drawing.Point(80, 20)
Me.optStr_2.Name = "optStr_2"
Me.optStr_2.Size = New System.Drawing.Size(32, 32)
Me.optStr_2.TabIndex = 2
Me.optStr_2.TabStop = True
Me.optStr_2.Text = "◆"
Me.optStr_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.optStr_2.UseVisualStyleBackColor = True
'
'optStr_1
'
Me.optStr_1.Appearance = System.Windows.Forms.Appearance.Button
Me.optStr_1.Location = New System.Drawing.Point(44, 20)
Me.optStr_1.Name = "optStr_1"
Me.optStr_1.Size = New System.Drawing.Size(32, 32)
Me.optStr_1.TabIndex = 1
Me.optStr_1.TabStop = True
Me.optStr_1.Text = "●"
Me.optStr_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.optStr_1.UseVisualStyleBackColor = True
'
'optStr_0
'
Me.optStr_0.Appearance = System.Windows.Forms.Appearance.Button
Me.optStr_0.Location = New System.Drawing.Point(8, 20)
Me.optStr_0.Name = "optStr_0"
Me.optStr_0.Size = New System.Drawing.Size(32, 32)
Me.optStr_0.TabIndex = 0
Me.optStr_0.TabStop = True
Me.optStr_0.Text = "■"
Me.optStr_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.optStr_0.UseVisualStyleBackColor = True
'
'Label3
'
Me.Label3.AutoSize = True
Me.Label3.Location = New System.Drawing.Point(12, 180)
Me.Label3.Name = "Label3"
Me.Label3.Size = New System.Drawing.Size(124, 13)
Me.Label3.TabIndex = 5
Me.Label3.Text = "計時バーの背景色(&B):"
'
'colBack
'
Me.colBack.Color = 0
Me.colBack.Color2 = 0
Me.colBack.DefaultColor = System.Drawing.Color.Black
Me.colBack.DisableTransparent = False
Me.colBack.Location = New System.Drawing.Point(160, 176)
Me.colBack.Name = "colBack"
Me.colBack.Size = New System.Drawing.Size(68, 21)
Me.colBack.TabIndex = 6
Me.colBack.ToolTipString = Nothing
Me.colBack.Transparent = False
'
'Label4
'
Me.Label4.AutoSize = True
Me.Label4.Location = New System.Drawing.Point(12, 204)
Me.Label4.Name = "Label4"
Me.Label4.Size = New System.Drawing.Size(141, 13)
Me.Label4.TabIndex = 7
Me.Label4.Text = "未経過時間の文字色(&R):"
'
'colStr1
'
Me.colStr1.Color = 0
Me.colStr1.Color2 = 0
Me.colStr1.DefaultColor = System.Drawing.Color.Black
Me.colStr1.DisableTransparent = False
Me.colStr1.Location = New System.Drawing.Point(160, 200)
Me.colStr1.Name = "colStr1"
Me.colStr1.Size = New System.Drawing.Size(68, 21)
Me.colStr1.TabIndex = 8
Me.colStr1.ToolTipString = Nothing
Me.colStr1.Transparent = False
'
'Label5
'
Me.Label5.AutoSize = True
Me.Label5.Location = New System.Drawing.Point(12, 228)
Me.Label5.Name = "Label5"
Me.Label5.Size = New System.Drawing.Size(127, 13)
Me.Label5.TabIndex = 9
Me.Label5.Text = "経過時間の文字色(&E):"
'
'colStr2
'
Me.colStr2.Color = 0
Me.colStr2.Color2 = 0
Me.colStr2.DefaultColor = System.Drawing.Color.Black
Me.colStr2.DisableTransparent = False
Me.colStr2.Location = New System.Drawing.Point(160, 224)
Me.colStr2.Name = "colStr2"
Me.colStr2.Size = New System.Drawing.Size(68, 21)
Me.colStr2.TabIndex = 10
Me.colStr2.ToolTipString = Nothing
Me.colStr2.Transparent = False
'
'Label6
'
Me.Label6.AutoSize = True
Me.Label6.Location = New System.Drawing.Point(12, 252)
Me.Label6.Name = "Label6"
Me.Label6.Size = New System.Drawing.Size(128, 13)
Me.Label6.TabIndex = 11
Me.Label6.Text = "計時終了の文字色(&S):"
'
'colStr3
'
Me.colStr3.Color = 0
Me.colStr3.Color2 = 0
Me.colStr3.DefaultColor = System.Drawing.Color.Black
Me.colStr3.DisableTransparent = False
Me.colStr3.Location = New System.Drawing.Point(160, 248)
Me.colStr3.Name = "colStr3"
Me.colStr3.Size = New System.Drawing.Size(68, 21)
Me.colStr3.TabIndex = 12
Me.colStr3.ToolTipString = Nothing
Me.colStr3.Transparent = False
'
'cmdCancel
'
Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdCancel.Location = New System.Drawing.Point(220, 34)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
Me.cmdCancel.TabIndex = 14
Me.cmdCancel.Text = "キャンセル"
Me.cmdCancel.UseVisualStyleBackColor = True
'
'cmdOK
'
Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
Me.cmdOK.Location = New System.Drawing.Point(220, 8)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.Size = New System.Drawing.Size(100, 24)
Me.cmdOK.TabIndex = 13
Me.cmdOK.Text = "OK"
Me.cmdOK.UseVisualStyleBackColor = True
'
'chkDir
'
Me.chkDir.AutoSize = True
Me.chkDir.Location = New System.Drawing.Point(12, 276)
Me.chkDir.Name = "chkDir"
Me.chkDir.Size = New System.Drawing.Size(237, 17)
Me.chkDir.TabIndex = 15
Me.chkDir.Text = "経過時間を右から左に向かって伸ばす(&D)"
Me.chkDir.UseVisualStyleBackColor = True
'
'frmTimeKeeper
'
Me.AcceptButton = Me.cmdOK
Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
Me.CancelButton = Me.cmdCancel
Me.ClientSize = New System.Drawing.Size(328, 302)
Me.Controls.Add(Me.chkDir)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.cmdOK)
Me.Controls.Add(Me.colStr3)
Me.Controls.Add(Me.Label6)
Me.Controls.Add(Me.colStr2)
Me.Controls.Add(Me.Label5)
Me.Controls.Add(Me.colStr1)
Me.Controls.Add(Me.Label4)
Me.Controls.Add(Me.colBack)
Me.Controls.Add(Me.Label3)
Me.Controls.Add(Me.GroupBox2)
Me.Controls.Add(Me.GroupBox1)
Me.Controls.Add(Me.Label2)
Me.Controls.Add(Me.txtTime)
Me.Controls.Add(Me.Label1)
Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "frmTimeKeeper"
Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
Me.Text = "計時の設定"
Me.GroupBox1.ResumeLayout(False)
Me.GroupBox1.PerformLayout()
Me.GroupBox2.ResumeLayout(False)
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtTime As MetafileComposer.SpinButton
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents optPos_2 As System.Windows.Forms.RadioButton
	Friend WithEvents optPos_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optPos_0 As System.Windows.Forms.RadioButton
	Friend WithEvents optPos_3 As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents optStr_3 As System.Windows.Forms.RadioButton
	Friend WithEvents optStr_2 As System.Windows.Forms.RadioButton
	Friend WithEvents optStr_1 As System.Windows.Forms.RadioButton
	Friend WithEvents optStr_0 As System.Windows.Forms.RadioButton
	Friend WithEvents optStr_4 As System.Windows.Forms.RadioButton
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents colBack As MetafileComposer.ColorButton
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents colStr1 As MetafileComposer.ColorButton
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents colStr2 As MetafileComposer.ColorButton
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents colStr3 As MetafileComposer.ColorButton
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents chkDir As System.Windows.Forms.CheckBox
#End Region 
End Class
