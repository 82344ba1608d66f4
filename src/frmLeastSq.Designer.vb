<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLeastSq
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
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.chkFix_9 = New System.Windows.Forms.CheckBox()
		Me.chkFix_8 = New System.Windows.Forms.CheckBox()
		Me.chkFix_7 = New System.Windows.Forms.CheckBox()
		Me.chkFix_6 = New System.Windows.Forms.CheckBox()
		Me.chkFix_5 = New System.Windows.Forms.CheckBox()
		Me.chkFix_4 = New System.Windows.Forms.CheckBox()
		Me.chkFix_3 = New System.Windows.Forms.CheckBox()
		Me.chkFix_2 = New System.Windows.Forms.CheckBox()
		Me.chkFix_1 = New System.Windows.Forms.CheckBox()
		Me.chkFix_0 = New System.Windows.Forms.CheckBox()
		Me.txtParamInit_9 = New MetafileComposer.XText()
		Me.txtParamInit_8 = New MetafileComposer.XText()
		Me.txtParamInit_7 = New MetafileComposer.XText()
		Me.txtParamInit_6 = New MetafileComposer.XText()
		Me.txtParamInit_5 = New MetafileComposer.XText()
		Me.txtParamInit_4 = New MetafileComposer.XText()
		Me.txtParamInit_3 = New MetafileComposer.XText()
		Me.txtParamInit_2 = New MetafileComposer.XText()
		Me.txtParamInit_1 = New MetafileComposer.XText()
		Me.txtParamInit_0 = New MetafileComposer.XText()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.lblHelp = New System.Windows.Forms.Label()
		Me.picSample = New System.Windows.Forms.PictureBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdClear = New System.Windows.Forms.Button()
		Me.cmdData = New System.Windows.Forms.Button()
		Me.cmdMinMax = New System.Windows.Forms.Button()
		Me.cmdInitial = New System.Windows.Forms.Button()
		Me.cmdMinMaxInitial = New System.Windows.Forms.Button()
		Me.cmdFit = New System.Windows.Forms.Button()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.cmdHelp = New System.Windows.Forms.Button()
		Me.cmdSample = New System.Windows.Forms.Button()
		Me.MenuLeastSq = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.MenuSetSigmoid = New System.Windows.Forms.ToolStripMenuItem()
		Me.MenuSetTwoLines = New System.Windows.Forms.ToolStripMenuItem()
		Me.MenuMAR = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
		Me.MenuOpenNote = New System.Windows.Forms.ToolStripMenuItem()
		Me.chkLogX = New System.Windows.Forms.CheckBox()
		Me.chkLogY = New System.Windows.Forms.CheckBox()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.txtParamResult_9 = New MetafileComposer.XText()
		Me.txtParamResult_8 = New MetafileComposer.XText()
		Me.txtParamResult_7 = New MetafileComposer.XText()
		Me.txtParamResult_6 = New MetafileComposer.XText()
		Me.txtParamResult_5 = New MetafileComposer.XText()
		Me.txtParamResult_4 = New MetafileComposer.XText()
		Me.txtParamResult_3 = New MetafileComposer.XText()
		Me.txtParamResult_2 = New MetafileComposer.XText()
		Me.txtParamResult_1 = New MetafileComposer.XText()
		Me.txtParamResult_0 = New MetafileComposer.XText()
		Me.chkCopy = New System.Windows.Forms.CheckBox()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkAOStyle = New System.Windows.Forms.CheckBox()
		Me.cmdCopyData = New System.Windows.Forms.Button()
		Me.chkAOColor = New System.Windows.Forms.CheckBox()
		Me.txtMaxX = New MetafileComposer.XText()
		Me.txtMinX = New MetafileComposer.XText()
		Me.txtMinY = New MetafileComposer.XText()
		Me.txtMaxY = New MetafileComposer.XText()
		Me.txtResult = New MetafileComposer.XText()
		Me.txtFunction = New MetafileComposer.XText()
		Me.txtNumParam = New MetafileComposer.SpinButton()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		CType(Me.picSample, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MenuLeastSq.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(11, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(75, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "関数 Y=&F(X)"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(11, 60)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(102, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "未知係数の数(&P):"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.chkFix_9)
		Me.GroupBox1.Controls.Add(Me.chkFix_8)
		Me.GroupBox1.Controls.Add(Me.chkFix_7)
		Me.GroupBox1.Controls.Add(Me.chkFix_6)
		Me.GroupBox1.Controls.Add(Me.chkFix_5)
		Me.GroupBox1.Controls.Add(Me.chkFix_4)
		Me.GroupBox1.Controls.Add(Me.chkFix_3)
		Me.GroupBox1.Controls.Add(Me.chkFix_2)
		Me.GroupBox1.Controls.Add(Me.chkFix_1)
		Me.GroupBox1.Controls.Add(Me.chkFix_0)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_9)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_8)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_7)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_6)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_5)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_4)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_3)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_2)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_1)
		Me.GroupBox1.Controls.Add(Me.txtParamInit_0)
		Me.GroupBox1.Controls.Add(Me.Label12)
		Me.GroupBox1.Controls.Add(Me.Label11)
		Me.GroupBox1.Controls.Add(Me.Label10)
		Me.GroupBox1.Controls.Add(Me.Label9)
		Me.GroupBox1.Controls.Add(Me.Label8)
		Me.GroupBox1.Controls.Add(Me.Label7)
		Me.GroupBox1.Controls.Add(Me.Label6)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Location = New System.Drawing.Point(11, 82)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(181, 260)
		Me.GroupBox1.TabIndex = 4
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "初期値:"
		'
		'chkFix_9
		'
		Me.chkFix_9.AutoSize = True
		Me.chkFix_9.Location = New System.Drawing.Point(160, 236)
		Me.chkFix_9.Name = "chkFix_9"
		Me.chkFix_9.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_9.TabIndex = 19
		Me.ToolTip1.SetToolTip(Me.chkFix_9, "固定")
		Me.chkFix_9.UseVisualStyleBackColor = True
		'
		'chkFix_8
		'
		Me.chkFix_8.AutoSize = True
		Me.chkFix_8.Location = New System.Drawing.Point(160, 212)
		Me.chkFix_8.Name = "chkFix_8"
		Me.chkFix_8.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_8.TabIndex = 18
		Me.ToolTip1.SetToolTip(Me.chkFix_8, "固定")
		Me.chkFix_8.UseVisualStyleBackColor = True
		'
		'chkFix_7
		'
		Me.chkFix_7.AutoSize = True
		Me.chkFix_7.Location = New System.Drawing.Point(160, 188)
		Me.chkFix_7.Name = "chkFix_7"
		Me.chkFix_7.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_7.TabIndex = 17
		Me.ToolTip1.SetToolTip(Me.chkFix_7, "固定")
		Me.chkFix_7.UseVisualStyleBackColor = True
		'
		'chkFix_6
		'
		Me.chkFix_6.AutoSize = True
		Me.chkFix_6.Location = New System.Drawing.Point(160, 164)
		Me.chkFix_6.Name = "chkFix_6"
		Me.chkFix_6.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_6.TabIndex = 16
		Me.ToolTip1.SetToolTip(Me.chkFix_6, "固定")
		Me.chkFix_6.UseVisualStyleBackColor = True
		'
		'chkFix_5
		'
		Me.chkFix_5.AutoSize = True
		Me.chkFix_5.Location = New System.Drawing.Point(160, 140)
		Me.chkFix_5.Name = "chkFix_5"
		Me.chkFix_5.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_5.TabIndex = 15
		Me.ToolTip1.SetToolTip(Me.chkFix_5, "固定")
		Me.chkFix_5.UseVisualStyleBackColor = True
		'
		'chkFix_4
		'
		Me.chkFix_4.AutoSize = True
		Me.chkFix_4.Location = New System.Drawing.Point(160, 116)
		Me.chkFix_4.Name = "chkFix_4"
		Me.chkFix_4.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_4.TabIndex = 14
		Me.ToolTip1.SetToolTip(Me.chkFix_4, "固定")
		Me.chkFix_4.UseVisualStyleBackColor = True
		'
		'chkFix_3
		'
		Me.chkFix_3.AutoSize = True
		Me.chkFix_3.Location = New System.Drawing.Point(160, 92)
		Me.chkFix_3.Name = "chkFix_3"
		Me.chkFix_3.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_3.TabIndex = 13
		Me.ToolTip1.SetToolTip(Me.chkFix_3, "固定")
		Me.chkFix_3.UseVisualStyleBackColor = True
		'
		'chkFix_2
		'
		Me.chkFix_2.AutoSize = True
		Me.chkFix_2.Location = New System.Drawing.Point(160, 68)
		Me.chkFix_2.Name = "chkFix_2"
		Me.chkFix_2.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_2.TabIndex = 12
		Me.ToolTip1.SetToolTip(Me.chkFix_2, "固定")
		Me.chkFix_2.UseVisualStyleBackColor = True
		'
		'chkFix_1
		'
		Me.chkFix_1.AutoSize = True
		Me.chkFix_1.Location = New System.Drawing.Point(160, 44)
		Me.chkFix_1.Name = "chkFix_1"
		Me.chkFix_1.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_1.TabIndex = 11
		Me.ToolTip1.SetToolTip(Me.chkFix_1, "固定")
		Me.chkFix_1.UseVisualStyleBackColor = True
		'
		'chkFix_0
		'
		Me.chkFix_0.AutoSize = True
		Me.chkFix_0.Location = New System.Drawing.Point(160, 20)
		Me.chkFix_0.Name = "chkFix_0"
		Me.chkFix_0.Size = New System.Drawing.Size(15, 14)
		Me.chkFix_0.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.chkFix_0, "固定")
		Me.chkFix_0.UseVisualStyleBackColor = True
		'
		'txtParamInit_9
		'
		Me.txtParamInit_9.DisableAutoSelect = False
		Me.txtParamInit_9.DisableF2Edit = False
		Me.txtParamInit_9.Enabled = False
		Me.txtParamInit_9.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_9.HandleReturn = False
		Me.txtParamInit_9.Location = New System.Drawing.Point(36, 232)
		Me.txtParamInit_9.Name = "txtParamInit_9"
		Me.txtParamInit_9.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_9.TabIndex = 9
		'
		'txtParamInit_8
		'
		Me.txtParamInit_8.DisableAutoSelect = False
		Me.txtParamInit_8.DisableF2Edit = False
		Me.txtParamInit_8.Enabled = False
		Me.txtParamInit_8.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_8.HandleReturn = False
		Me.txtParamInit_8.Location = New System.Drawing.Point(36, 208)
		Me.txtParamInit_8.Name = "txtParamInit_8"
		Me.txtParamInit_8.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_8.TabIndex = 8
		'
		'txtParamInit_7
		'
		Me.txtParamInit_7.DisableAutoSelect = False
		Me.txtParamInit_7.DisableF2Edit = False
		Me.txtParamInit_7.Enabled = False
		Me.txtParamInit_7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_7.HandleReturn = False
		Me.txtParamInit_7.Location = New System.Drawing.Point(36, 184)
		Me.txtParamInit_7.Name = "txtParamInit_7"
		Me.txtParamInit_7.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_7.TabIndex = 7
		'
		'txtParamInit_6
		'
		Me.txtParamInit_6.DisableAutoSelect = False
		Me.txtParamInit_6.DisableF2Edit = False
		Me.txtParamInit_6.Enabled = False
		Me.txtParamInit_6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_6.HandleReturn = False
		Me.txtParamInit_6.Location = New System.Drawing.Point(36, 160)
		Me.txtParamInit_6.Name = "txtParamInit_6"
		Me.txtParamInit_6.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_6.TabIndex = 6
		'
		'txtParamInit_5
		'
		Me.txtParamInit_5.DisableAutoSelect = False
		Me.txtParamInit_5.DisableF2Edit = False
		Me.txtParamInit_5.Enabled = False
		Me.txtParamInit_5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_5.HandleReturn = False
		Me.txtParamInit_5.Location = New System.Drawing.Point(36, 136)
		Me.txtParamInit_5.Name = "txtParamInit_5"
		Me.txtParamInit_5.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_5.TabIndex = 5
		'
		'txtParamInit_4
		'
		Me.txtParamInit_4.DisableAutoSelect = False
		Me.txtParamInit_4.DisableF2Edit = False
		Me.txtParamInit_4.Enabled = False
		Me.txtParamInit_4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_4.HandleReturn = False
		Me.txtParamInit_4.Location = New System.Drawing.Point(36, 112)
		Me.txtParamInit_4.Name = "txtParamInit_4"
		Me.txtParamInit_4.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_4.TabIndex = 4
		'
		'txtParamInit_3
		'
		Me.txtParamInit_3.DisableAutoSelect = False
		Me.txtParamInit_3.DisableF2Edit = False
		Me.txtParamInit_3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_3.HandleReturn = False
		Me.txtParamInit_3.Location = New System.Drawing.Point(36, 88)
		Me.txtParamInit_3.Name = "txtParamInit_3"
		Me.txtParamInit_3.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_3.TabIndex = 3
		'
		'txtParamInit_2
		'
		Me.txtParamInit_2.DisableAutoSelect = False
		Me.txtParamInit_2.DisableF2Edit = False
		Me.txtParamInit_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_2.HandleReturn = False
		Me.txtParamInit_2.Location = New System.Drawing.Point(36, 64)
		Me.txtParamInit_2.Name = "txtParamInit_2"
		Me.txtParamInit_2.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_2.TabIndex = 2
		'
		'txtParamInit_1
		'
		Me.txtParamInit_1.DisableAutoSelect = False
		Me.txtParamInit_1.DisableF2Edit = False
		Me.txtParamInit_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_1.HandleReturn = False
		Me.txtParamInit_1.Location = New System.Drawing.Point(36, 40)
		Me.txtParamInit_1.Name = "txtParamInit_1"
		Me.txtParamInit_1.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_1.TabIndex = 1
		'
		'txtParamInit_0
		'
		Me.txtParamInit_0.DisableAutoSelect = False
		Me.txtParamInit_0.DisableF2Edit = False
		Me.txtParamInit_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamInit_0.HandleReturn = False
		Me.txtParamInit_0.Location = New System.Drawing.Point(36, 16)
		Me.txtParamInit_0.Name = "txtParamInit_0"
		Me.txtParamInit_0.Size = New System.Drawing.Size(118, 20)
		Me.txtParamInit_0.TabIndex = 0
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(4, 236)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(32, 13)
		Me.Label12.TabIndex = 9
		Me.Label12.Text = "P1&0:"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Location = New System.Drawing.Point(4, 212)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(25, 13)
		Me.Label11.TabIndex = 8
		Me.Label11.Text = "P&9:"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Location = New System.Drawing.Point(4, 188)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(25, 13)
		Me.Label10.TabIndex = 7
		Me.Label10.Text = "P&8:"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(4, 164)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(25, 13)
		Me.Label9.TabIndex = 6
		Me.Label9.Text = "P&7:"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(4, 140)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(25, 13)
		Me.Label8.TabIndex = 5
		Me.Label8.Text = "P&6:"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(4, 116)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(25, 13)
		Me.Label7.TabIndex = 4
		Me.Label7.Text = "P&5:"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(4, 92)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(25, 13)
		Me.Label6.TabIndex = 3
		Me.Label6.Text = "P&4:"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(4, 68)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(25, 13)
		Me.Label5.TabIndex = 2
		Me.Label5.Text = "P&3:"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(4, 44)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(25, 13)
		Me.Label4.TabIndex = 1
		Me.Label4.Text = "P&2:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(4, 20)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(25, 13)
		Me.Label3.TabIndex = 0
		Me.Label3.Text = "P&1:"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Location = New System.Drawing.Point(11, 348)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(77, 13)
		Me.Label13.TabIndex = 5
		Me.Label13.Text = "評価関数(&E):"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.lblHelp)
		Me.GroupBox2.Location = New System.Drawing.Point(11, 422)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(567, 88)
		Me.GroupBox2.TabIndex = 19
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "説明"
		'
		'lblHelp
		'
		Me.lblHelp.Location = New System.Drawing.Point(8, 16)
		Me.lblHelp.Name = "lblHelp"
		Me.lblHelp.Size = New System.Drawing.Size(552, 68)
		Me.lblHelp.TabIndex = 0
		Me.lblHelp.Text = "Label14"
		'
		'picSample
		'
		Me.picSample.BackColor = System.Drawing.Color.White
		Me.picSample.Location = New System.Drawing.Point(412, 92)
		Me.picSample.Name = "picSample"
		Me.picSample.Size = New System.Drawing.Size(156, 156)
		Me.picSample.TabIndex = 8
		Me.picSample.TabStop = False
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(478, 8)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.TabIndex = 20
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(478, 34)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.TabIndex = 21
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdClear
		'
		Me.cmdClear.Location = New System.Drawing.Point(340, 288)
		Me.cmdClear.Name = "cmdClear"
		Me.cmdClear.Size = New System.Drawing.Size(136, 24)
		Me.cmdClear.TabIndex = 11
		Me.cmdClear.Text = "グラフのクリア(&L)"
		Me.ToolTip1.SetToolTip(Me.cmdClear, "グラフをクリアします。")
		Me.cmdClear.UseVisualStyleBackColor = True
		'
		'cmdData
		'
		Me.cmdData.Location = New System.Drawing.Point(340, 314)
		Me.cmdData.Name = "cmdData"
		Me.cmdData.Size = New System.Drawing.Size(136, 24)
		Me.cmdData.TabIndex = 12
		Me.cmdData.Text = "データ点の表示(&D)"
		Me.ToolTip1.SetToolTip(Me.cmdData, "データ点を表示します。")
		Me.cmdData.UseVisualStyleBackColor = True
		'
		'cmdMinMax
		'
		Me.cmdMinMax.Location = New System.Drawing.Point(478, 314)
		Me.cmdMinMax.Name = "cmdMinMax"
		Me.cmdMinMax.Size = New System.Drawing.Size(100, 24)
		Me.cmdMinMax.TabIndex = 13
		Me.cmdMinMax.Text = "最小最大(&A)"
		Me.ToolTip1.SetToolTip(Me.cmdMinMax, "データ点の最小値と最大値をグラフの軸に適用します。")
		Me.cmdMinMax.UseVisualStyleBackColor = True
		'
		'cmdInitial
		'
		Me.cmdInitial.Location = New System.Drawing.Point(339, 366)
		Me.cmdInitial.Name = "cmdInitial"
		Me.cmdInitial.Size = New System.Drawing.Size(136, 24)
		Me.cmdInitial.TabIndex = 15
		Me.cmdInitial.Text = "関数初期値の表示(&I)"
		Me.ToolTip1.SetToolTip(Me.cmdInitial, "関数初期値を青色で表示します。")
		Me.cmdInitial.UseVisualStyleBackColor = True
		'
		'cmdMinMaxInitial
		'
		Me.cmdMinMaxInitial.Location = New System.Drawing.Point(478, 366)
		Me.cmdMinMaxInitial.Name = "cmdMinMaxInitial"
		Me.cmdMinMaxInitial.Size = New System.Drawing.Size(100, 24)
		Me.cmdMinMaxInitial.TabIndex = 16
		Me.cmdMinMaxInitial.Text = "最小最大(&M)"
		Me.ToolTip1.SetToolTip(Me.cmdMinMaxInitial, "関数初期値の最小値と最大値をグラフの軸に適用します。")
		Me.cmdMinMaxInitial.UseVisualStyleBackColor = True
		'
		'cmdFit
		'
		Me.cmdFit.Location = New System.Drawing.Point(339, 392)
		Me.cmdFit.Name = "cmdFit"
		Me.cmdFit.Size = New System.Drawing.Size(136, 24)
		Me.cmdFit.TabIndex = 17
		Me.cmdFit.Text = "フィッティングの実行(&G)"
		Me.ToolTip1.SetToolTip(Me.cmdFit, "フィッティングを行い、結果を赤色で表示します。")
		Me.cmdFit.UseVisualStyleBackColor = True
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(478, 396)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(100, 16)
		Me.ProgressBar1.TabIndex = 18
		'
		'cmdHelp
		'
		Me.cmdHelp.Location = New System.Drawing.Point(478, 60)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
		Me.cmdHelp.TabIndex = 22
		Me.cmdHelp.Text = "ヘルプ"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'cmdSample
		'
		Me.cmdSample.Location = New System.Drawing.Point(444, 28)
		Me.cmdSample.Name = "cmdSample"
		Me.cmdSample.Size = New System.Drawing.Size(24, 21)
		Me.cmdSample.TabIndex = 22
		Me.cmdSample.Text = "..."
		Me.cmdSample.UseVisualStyleBackColor = True
		'
		'MenuLeastSq
		'
		Me.MenuLeastSq.ImageScalingSize = New System.Drawing.Size(24, 24)
		Me.MenuLeastSq.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSetSigmoid, Me.MenuSetTwoLines, Me.MenuMAR, Me.ToolStripSeparator1, Me.MenuOpenNote})
		Me.MenuLeastSq.Name = "MenuLeastSq"
		Me.MenuLeastSq.Size = New System.Drawing.Size(181, 120)
		'
		'MenuSetSigmoid
		'
		Me.MenuSetSigmoid.Name = "MenuSetSigmoid"
		Me.MenuSetSigmoid.Size = New System.Drawing.Size(180, 22)
		Me.MenuSetSigmoid.Text = "シグモイド曲線近似"
		'
		'MenuSetTwoLines
		'
		Me.MenuSetTwoLines.Name = "MenuSetTwoLines"
		Me.MenuSetTwoLines.Size = New System.Drawing.Size(180, 22)
		Me.MenuSetTwoLines.Text = "二直線近似"
		'
		'MenuMAR
		'
		Me.MenuMAR.Name = "MenuMAR"
		Me.MenuMAR.Size = New System.Drawing.Size(180, 22)
		Me.MenuMAR.Text = "全最小二乗回帰"
		'
		'ToolStripSeparator1
		'
		Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
		Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
		'
		'MenuOpenNote
		'
		Me.MenuOpenNote.Name = "MenuOpenNote"
		Me.MenuOpenNote.ShortcutKeyDisplayString = "F2"
		Me.MenuOpenNote.Size = New System.Drawing.Size(180, 22)
		Me.MenuOpenNote.Text = "別窓編集..."
		'
		'chkLogX
		'
		Me.chkLogX.AutoSize = True
		Me.chkLogX.Location = New System.Drawing.Point(508, 276)
		Me.chkLogX.Name = "chkLogX"
		Me.chkLogX.Size = New System.Drawing.Size(60, 17)
		Me.chkLogX.TabIndex = 23
		Me.chkLogX.Text = "&X対数"
		Me.ToolTip1.SetToolTip(Me.chkLogX, "X軸を対数軸で表示します。")
		Me.chkLogX.UseVisualStyleBackColor = True
		'
		'chkLogY
		'
		Me.chkLogY.AutoSize = True
		Me.chkLogY.Location = New System.Drawing.Point(344, 164)
		Me.chkLogY.Name = "chkLogY"
		Me.chkLogY.Size = New System.Drawing.Size(60, 17)
		Me.chkLogY.TabIndex = 24
		Me.chkLogY.Text = "&Y対数"
		Me.ToolTip1.SetToolTip(Me.chkLogY, "Y軸を対数軸で表示します。")
		Me.chkLogY.UseVisualStyleBackColor = True
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.txtParamResult_9)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_8)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_7)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_6)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_5)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_4)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_3)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_2)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_1)
		Me.GroupBox3.Controls.Add(Me.txtParamResult_0)
		Me.GroupBox3.Location = New System.Drawing.Point(200, 80)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(134, 260)
		Me.GroupBox3.TabIndex = 4
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "結果:"
		'
		'txtParamResult_9
		'
		Me.txtParamResult_9.DisableAutoSelect = False
		Me.txtParamResult_9.DisableF2Edit = True
		Me.txtParamResult_9.Enabled = False
		Me.txtParamResult_9.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_9.HandleReturn = False
		Me.txtParamResult_9.Location = New System.Drawing.Point(8, 232)
		Me.txtParamResult_9.Name = "txtParamResult_9"
		Me.txtParamResult_9.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_9.TabIndex = 9
		'
		'txtParamResult_8
		'
		Me.txtParamResult_8.DisableAutoSelect = False
		Me.txtParamResult_8.DisableF2Edit = True
		Me.txtParamResult_8.Enabled = False
		Me.txtParamResult_8.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_8.HandleReturn = False
		Me.txtParamResult_8.Location = New System.Drawing.Point(8, 208)
		Me.txtParamResult_8.Name = "txtParamResult_8"
		Me.txtParamResult_8.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_8.TabIndex = 8
		'
		'txtParamResult_7
		'
		Me.txtParamResult_7.DisableAutoSelect = False
		Me.txtParamResult_7.DisableF2Edit = True
		Me.txtParamResult_7.Enabled = False
		Me.txtParamResult_7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_7.HandleReturn = False
		Me.txtParamResult_7.Location = New System.Drawing.Point(8, 184)
		Me.txtParamResult_7.Name = "txtParamResult_7"
		Me.txtParamResult_7.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_7.TabIndex = 7
		'
		'txtParamResult_6
		'
		Me.txtParamResult_6.DisableAutoSelect = False
		Me.txtParamResult_6.DisableF2Edit = True
		Me.txtParamResult_6.Enabled = False
		Me.txtParamResult_6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_6.HandleReturn = False
		Me.txtParamResult_6.Location = New System.Drawing.Point(8, 160)
		Me.txtParamResult_6.Name = "txtParamResult_6"
		Me.txtParamResult_6.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_6.TabIndex = 6
		'
		'txtParamResult_5
		'
		Me.txtParamResult_5.DisableAutoSelect = False
		Me.txtParamResult_5.DisableF2Edit = True
		Me.txtParamResult_5.Enabled = False
		Me.txtParamResult_5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_5.HandleReturn = False
		Me.txtParamResult_5.Location = New System.Drawing.Point(8, 136)
		Me.txtParamResult_5.Name = "txtParamResult_5"
		Me.txtParamResult_5.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_5.TabIndex = 5
		'
		'txtParamResult_4
		'
		Me.txtParamResult_4.DisableAutoSelect = False
		Me.txtParamResult_4.DisableF2Edit = True
		Me.txtParamResult_4.Enabled = False
		Me.txtParamResult_4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_4.HandleReturn = False
		Me.txtParamResult_4.Location = New System.Drawing.Point(8, 112)
		Me.txtParamResult_4.Name = "txtParamResult_4"
		Me.txtParamResult_4.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_4.TabIndex = 4
		'
		'txtParamResult_3
		'
		Me.txtParamResult_3.DisableAutoSelect = False
		Me.txtParamResult_3.DisableF2Edit = True
		Me.txtParamResult_3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_3.HandleReturn = False
		Me.txtParamResult_3.Location = New System.Drawing.Point(8, 88)
		Me.txtParamResult_3.Name = "txtParamResult_3"
		Me.txtParamResult_3.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_3.TabIndex = 3
		'
		'txtParamResult_2
		'
		Me.txtParamResult_2.DisableAutoSelect = False
		Me.txtParamResult_2.DisableF2Edit = True
		Me.txtParamResult_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_2.HandleReturn = False
		Me.txtParamResult_2.Location = New System.Drawing.Point(8, 64)
		Me.txtParamResult_2.Name = "txtParamResult_2"
		Me.txtParamResult_2.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_2.TabIndex = 2
		'
		'txtParamResult_1
		'
		Me.txtParamResult_1.DisableAutoSelect = False
		Me.txtParamResult_1.DisableF2Edit = True
		Me.txtParamResult_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_1.HandleReturn = False
		Me.txtParamResult_1.Location = New System.Drawing.Point(8, 40)
		Me.txtParamResult_1.Name = "txtParamResult_1"
		Me.txtParamResult_1.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_1.TabIndex = 1
		'
		'txtParamResult_0
		'
		Me.txtParamResult_0.DisableAutoSelect = False
		Me.txtParamResult_0.DisableF2Edit = True
		Me.txtParamResult_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtParamResult_0.HandleReturn = False
		Me.txtParamResult_0.Location = New System.Drawing.Point(8, 16)
		Me.txtParamResult_0.Name = "txtParamResult_0"
		Me.txtParamResult_0.Size = New System.Drawing.Size(118, 20)
		Me.txtParamResult_0.TabIndex = 0
		'
		'chkCopy
		'
		Me.chkCopy.AutoSize = True
		Me.chkCopy.Location = New System.Drawing.Point(14, 371)
		Me.chkCopy.Name = "chkCopy"
		Me.chkCopy.Size = New System.Drawing.Size(269, 17)
		Me.chkCopy.TabIndex = 6
		Me.chkCopy.Text = "フィッティング後に係数をクリップボードにコピー(&C)"
		Me.chkCopy.UseVisualStyleBackColor = True
		'
		'ToolTip1
		'
		'
		'chkAOStyle
		'
		Me.chkAOStyle.AutoSize = True
		Me.chkAOStyle.Location = New System.Drawing.Point(253, 392)
		Me.chkAOStyle.Name = "chkAOStyle"
		Me.chkAOStyle.Size = New System.Drawing.Size(81, 17)
		Me.chkAOStyle.TabIndex = 9
		Me.chkAOStyle.Text = "スタイル(&S)"
		Me.ToolTip1.SetToolTip(Me.chkAOStyle, "アクティブオブジェクトの線のスタイルで関数を作成します。")
		Me.chkAOStyle.UseVisualStyleBackColor = True
		'
		'cmdCopyData
		'
		Me.cmdCopyData.Location = New System.Drawing.Point(339, 340)
		Me.cmdCopyData.Name = "cmdCopyData"
		Me.cmdCopyData.Size = New System.Drawing.Size(136, 24)
		Me.cmdCopyData.TabIndex = 14
		Me.cmdCopyData.Text = "データ点のコピー(&O)"
		Me.ToolTip1.SetToolTip(Me.cmdCopyData, "データ点をクリップボードにコピーします。")
		Me.cmdCopyData.UseVisualStyleBackColor = True
		'
		'chkAOColor
		'
		Me.chkAOColor.AutoSize = True
		Me.chkAOColor.Location = New System.Drawing.Point(191, 392)
		Me.chkAOColor.Name = "chkAOColor"
		Me.chkAOColor.Size = New System.Drawing.Size(55, 17)
		Me.chkAOColor.TabIndex = 8
		Me.chkAOColor.Text = "色(&R)"
		Me.ToolTip1.SetToolTip(Me.chkAOColor, "アクティブオブジェクトの線の色で関数を作成します。")
		Me.chkAOColor.UseVisualStyleBackColor = True
		'
		'txtMaxX
		'
		Me.txtMaxX.DisableAutoSelect = False
		Me.txtMaxX.DisableF2Edit = False
		Me.txtMaxX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtMaxX.HandleReturn = False
		Me.txtMaxX.Location = New System.Drawing.Point(504, 252)
		Me.txtMaxX.Name = "txtMaxX"
		Me.txtMaxX.Size = New System.Drawing.Size(64, 20)
		Me.txtMaxX.TabIndex = 10
		Me.txtMaxX.Text = "100"
		'
		'txtMinX
		'
		Me.txtMinX.DisableAutoSelect = False
		Me.txtMinX.DisableF2Edit = False
		Me.txtMinX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtMinX.HandleReturn = False
		Me.txtMinX.Location = New System.Drawing.Point(412, 252)
		Me.txtMinX.Name = "txtMinX"
		Me.txtMinX.Size = New System.Drawing.Size(64, 20)
		Me.txtMinX.TabIndex = 9
		Me.txtMinX.Text = "0"
		'
		'txtMinY
		'
		Me.txtMinY.DisableAutoSelect = False
		Me.txtMinY.DisableF2Edit = False
		Me.txtMinY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtMinY.HandleReturn = False
		Me.txtMinY.Location = New System.Drawing.Point(340, 228)
		Me.txtMinY.Name = "txtMinY"
		Me.txtMinY.Size = New System.Drawing.Size(64, 20)
		Me.txtMinY.TabIndex = 8
		Me.txtMinY.Text = "0"
		'
		'txtMaxY
		'
		Me.txtMaxY.DisableAutoSelect = False
		Me.txtMaxY.DisableF2Edit = False
		Me.txtMaxY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtMaxY.HandleReturn = False
		Me.txtMaxY.Location = New System.Drawing.Point(340, 92)
		Me.txtMaxY.Name = "txtMaxY"
		Me.txtMaxY.Size = New System.Drawing.Size(64, 20)
		Me.txtMaxY.TabIndex = 7
		Me.txtMaxY.Text = "100"
		'
		'txtResult
		'
		Me.txtResult.DisableAutoSelect = False
		Me.txtResult.DisableF2Edit = False
		Me.txtResult.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtResult.HandleReturn = False
		Me.txtResult.Location = New System.Drawing.Point(91, 344)
		Me.txtResult.Name = "txtResult"
		Me.txtResult.Size = New System.Drawing.Size(212, 20)
		Me.txtResult.TabIndex = 6
		'
		'txtFunction
		'
		Me.txtFunction.DisableAutoSelect = False
		Me.txtFunction.DisableF2Edit = False
		Me.txtFunction.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtFunction.HandleReturn = False
		Me.txtFunction.Location = New System.Drawing.Point(11, 28)
		Me.txtFunction.Name = "txtFunction"
		Me.txtFunction.Size = New System.Drawing.Size(430, 20)
		Me.txtFunction.TabIndex = 1
		'
		'txtNumParam
		'
		Me.txtNumParam.DisableF2Edit = False
		Me.txtNumParam.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtNumParam.Location = New System.Drawing.Point(119, 56)
		Me.txtNumParam.Maximum = 32767.0!
		Me.txtNumParam.Minimum = 1.0!
		Me.txtNumParam.Name = "txtNumParam"
		Me.txtNumParam.Size = New System.Drawing.Size(84, 20)
		Me.txtNumParam.SmallChange = 1.0!
		Me.txtNumParam.SpinDisabled = False
		Me.txtNumParam.TabIndex = 3
		Me.txtNumParam.Text = "4"
		Me.txtNumParam.ToolTipString = ""
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.Location = New System.Drawing.Point(15, 394)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(170, 13)
		Me.Label14.TabIndex = 7
		Me.Label14.Text = "アクティブオブジェクトからの継承:"
		'
		'frmLeastSq
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(587, 522)
		Me.Controls.Add(Me.Label14)
		Me.Controls.Add(Me.chkAOColor)
		Me.Controls.Add(Me.cmdCopyData)
		Me.Controls.Add(Me.chkAOStyle)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.chkLogY)
		Me.Controls.Add(Me.chkLogX)
		Me.Controls.Add(Me.chkCopy)
		Me.Controls.Add(Me.cmdSample)
		Me.Controls.Add(Me.txtMaxX)
		Me.Controls.Add(Me.txtMinX)
		Me.Controls.Add(Me.txtMinY)
		Me.Controls.Add(Me.txtMaxY)
		Me.Controls.Add(Me.txtResult)
		Me.Controls.Add(Me.txtFunction)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.cmdFit)
		Me.Controls.Add(Me.cmdMinMaxInitial)
		Me.Controls.Add(Me.cmdInitial)
		Me.Controls.Add(Me.cmdMinMax)
		Me.Controls.Add(Me.cmdData)
		Me.Controls.Add(Me.cmdClear)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.picSample)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.txtNumParam)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmLeastSq"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "非線形最小二乗法(Downhill Simplex法)"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		CType(Me.picSample, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MenuLeastSq.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtNumParam As MetafileComposer.SpinButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents lblHelp As System.Windows.Forms.Label
	Friend WithEvents picSample As System.Windows.Forms.PictureBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdClear As System.Windows.Forms.Button
	Friend WithEvents cmdData As System.Windows.Forms.Button
	Friend WithEvents cmdMinMax As System.Windows.Forms.Button
	Friend WithEvents cmdInitial As System.Windows.Forms.Button
	Friend WithEvents cmdMinMaxInitial As System.Windows.Forms.Button
	Friend WithEvents cmdFit As System.Windows.Forms.Button
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Friend WithEvents cmdHelp As System.Windows.Forms.Button
	Friend WithEvents txtParamInit_2 As MetafileComposer.XText
	Friend WithEvents txtParamInit_1 As MetafileComposer.XText
	Friend WithEvents txtParamInit_0 As MetafileComposer.XText
	Friend WithEvents txtFunction As MetafileComposer.XText
	Friend WithEvents txtParamInit_9 As MetafileComposer.XText
	Friend WithEvents txtParamInit_8 As MetafileComposer.XText
	Friend WithEvents txtParamInit_7 As MetafileComposer.XText
	Friend WithEvents txtParamInit_6 As MetafileComposer.XText
	Friend WithEvents txtParamInit_5 As MetafileComposer.XText
	Friend WithEvents txtParamInit_4 As MetafileComposer.XText
	Friend WithEvents txtParamInit_3 As MetafileComposer.XText
	Friend WithEvents txtResult As MetafileComposer.XText
	Friend WithEvents txtMaxY As MetafileComposer.XText
	Friend WithEvents txtMinY As MetafileComposer.XText
	Friend WithEvents txtMinX As MetafileComposer.XText
	Friend WithEvents txtMaxX As MetafileComposer.XText
	Friend WithEvents cmdSample As System.Windows.Forms.Button
	Friend WithEvents MenuLeastSq As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents MenuSetSigmoid As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuSetTwoLines As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuMAR As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
	Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
	Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MenuOpenNote As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents txtParamResult_9 As MetafileComposer.XText
	Friend WithEvents txtParamResult_8 As MetafileComposer.XText
	Friend WithEvents txtParamResult_7 As MetafileComposer.XText
	Friend WithEvents txtParamResult_6 As MetafileComposer.XText
	Friend WithEvents txtParamResult_5 As MetafileComposer.XText
	Friend WithEvents txtParamResult_4 As MetafileComposer.XText
	Friend WithEvents txtParamResult_3 As MetafileComposer.XText
	Friend WithEvents txtParamResult_2 As MetafileComposer.XText
	Friend WithEvents txtParamResult_1 As MetafileComposer.XText
	Friend WithEvents txtParamResult_0 As MetafileComposer.XText
	Friend WithEvents chkCopy As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_9 As System.Windows.Forms.CheckBox
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents chkFix_8 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_7 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_6 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_5 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_4 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_3 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_2 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_1 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_0 As System.Windows.Forms.CheckBox
	Friend WithEvents chkAOStyle As System.Windows.Forms.CheckBox
	Friend WithEvents cmdCopyData As System.Windows.Forms.Button
	Friend WithEvents chkAOColor As System.Windows.Forms.CheckBox
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
