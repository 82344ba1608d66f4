<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTFFit
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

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
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFunction = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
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
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtParamInit_8 = New MetafileComposer.XText()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtParamInit_7 = New MetafileComposer.XText()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtParamInit_6 = New MetafileComposer.XText()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtParamInit_5 = New MetafileComposer.XText()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtParamInit_4 = New MetafileComposer.XText()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtParamInit_3 = New MetafileComposer.XText()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtParamInit_2 = New MetafileComposer.XText()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtParamInit_1 = New MetafileComposer.XText()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtParamInit_0 = New MetafileComposer.XText()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.picGain = New System.Windows.Forms.PictureBox()
        Me.chkPhaseFlip = New System.Windows.Forms.CheckBox()
        Me.picPhase = New System.Windows.Forms.PictureBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdInitial = New System.Windows.Forms.Button()
        Me.cmdFit = New System.Windows.Forms.Button()
        Me.cmdData = New System.Windows.Forms.Button()
        Me.chkFuncInit = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.cmdStep = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.chkConj = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkCData = New System.Windows.Forms.CheckBox()
        Me.chkAOStyle = New System.Windows.Forms.CheckBox()
        Me.chkAOColor = New System.Windows.Forms.CheckBox()
        Me.cmdCopyData = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.MenuMouse = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuSaveFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDeleteFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuEditFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuErrorCurve = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyParams = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtMaxX = New MetafileComposer.SpinButton()
        Me.txtMinX = New MetafileComposer.SpinButton()
        Me.txtMinY = New MetafileComposer.SpinButton()
        Me.txtMaxY = New MetafileComposer.SpinButton()
        Me.txtResult = New MetafileComposer.XText()
        Me.txtNumFit = New MetafileComposer.XText()
        Me.txtNumParam = New MetafileComposer.SpinButton()
        Me.cmdRecall1 = New System.Windows.Forms.Button()
        Me.cmdRecall2 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPhase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.MenuMouse.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "関数 Y = &H(X)"
        '
        'txtFunction
        '
        Me.txtFunction.FormattingEnabled = True
        Me.txtFunction.Location = New System.Drawing.Point(15, 31)
        Me.txtFunction.Name = "txtFunction"
        Me.txtFunction.Size = New System.Drawing.Size(473, 21)
        Me.txtFunction.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "未知係数の数(&P):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "フィッティングする点数(&N):"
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
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_8)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_7)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_6)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_5)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_4)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_3)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_2)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_1)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtParamInit_0)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(177, 256)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "初期値:"
        '
        'chkFix_9
        '
        Me.chkFix_9.AutoSize = True
        Me.chkFix_9.Location = New System.Drawing.Point(156, 229)
        Me.chkFix_9.Name = "chkFix_9"
        Me.chkFix_9.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_9.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.chkFix_9, "固定")
        Me.chkFix_9.UseVisualStyleBackColor = True
        '
        'chkFix_8
        '
        Me.chkFix_8.AutoSize = True
        Me.chkFix_8.Location = New System.Drawing.Point(156, 206)
        Me.chkFix_8.Name = "chkFix_8"
        Me.chkFix_8.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_8.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.chkFix_8, "固定")
        Me.chkFix_8.UseVisualStyleBackColor = True
        '
        'chkFix_7
        '
        Me.chkFix_7.AutoSize = True
        Me.chkFix_7.Location = New System.Drawing.Point(156, 183)
        Me.chkFix_7.Name = "chkFix_7"
        Me.chkFix_7.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_7.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.chkFix_7, "固定")
        Me.chkFix_7.UseVisualStyleBackColor = True
        '
        'chkFix_6
        '
        Me.chkFix_6.AutoSize = True
        Me.chkFix_6.Location = New System.Drawing.Point(156, 160)
        Me.chkFix_6.Name = "chkFix_6"
        Me.chkFix_6.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_6.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.chkFix_6, "固定")
        Me.chkFix_6.UseVisualStyleBackColor = True
        '
        'chkFix_5
        '
        Me.chkFix_5.AutoSize = True
        Me.chkFix_5.Location = New System.Drawing.Point(156, 137)
        Me.chkFix_5.Name = "chkFix_5"
        Me.chkFix_5.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_5.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.chkFix_5, "固定")
        Me.chkFix_5.UseVisualStyleBackColor = True
        '
        'chkFix_4
        '
        Me.chkFix_4.AutoSize = True
        Me.chkFix_4.Location = New System.Drawing.Point(156, 114)
        Me.chkFix_4.Name = "chkFix_4"
        Me.chkFix_4.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_4.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.chkFix_4, "固定")
        Me.chkFix_4.UseVisualStyleBackColor = True
        '
        'chkFix_3
        '
        Me.chkFix_3.AutoSize = True
        Me.chkFix_3.Location = New System.Drawing.Point(156, 91)
        Me.chkFix_3.Name = "chkFix_3"
        Me.chkFix_3.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_3.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.chkFix_3, "固定")
        Me.chkFix_3.UseVisualStyleBackColor = True
        '
        'chkFix_2
        '
        Me.chkFix_2.AutoSize = True
        Me.chkFix_2.Location = New System.Drawing.Point(156, 68)
        Me.chkFix_2.Name = "chkFix_2"
        Me.chkFix_2.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_2.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.chkFix_2, "固定")
        Me.chkFix_2.UseVisualStyleBackColor = True
        '
        'chkFix_1
        '
        Me.chkFix_1.AutoSize = True
        Me.chkFix_1.Location = New System.Drawing.Point(156, 45)
        Me.chkFix_1.Name = "chkFix_1"
        Me.chkFix_1.Size = New System.Drawing.Size(15, 14)
        Me.chkFix_1.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.chkFix_1, "固定")
        Me.chkFix_1.UseVisualStyleBackColor = True
        '
        'chkFix_0
        '
        Me.chkFix_0.AutoSize = True
        Me.chkFix_0.Location = New System.Drawing.Point(156, 22)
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
        Me.txtParamInit_9.Location = New System.Drawing.Point(38, 226)
        Me.txtParamInit_9.Name = "txtParamInit_9"
        Me.txtParamInit_9.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_9.TabIndex = 9
        Me.txtParamInit_9.Text = "1"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 229)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 13)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "P1&0:"
        '
        'txtParamInit_8
        '
        Me.txtParamInit_8.DisableAutoSelect = False
        Me.txtParamInit_8.DisableF2Edit = False
        Me.txtParamInit_8.Enabled = False
        Me.txtParamInit_8.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_8.HandleReturn = False
        Me.txtParamInit_8.Location = New System.Drawing.Point(38, 203)
        Me.txtParamInit_8.Name = "txtParamInit_8"
        Me.txtParamInit_8.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_8.TabIndex = 8
        Me.txtParamInit_8.Text = "1"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 206)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(25, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "P&9:"
        '
        'txtParamInit_7
        '
        Me.txtParamInit_7.DisableAutoSelect = False
        Me.txtParamInit_7.DisableF2Edit = False
        Me.txtParamInit_7.Enabled = False
        Me.txtParamInit_7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_7.HandleReturn = False
        Me.txtParamInit_7.Location = New System.Drawing.Point(38, 180)
        Me.txtParamInit_7.Name = "txtParamInit_7"
        Me.txtParamInit_7.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_7.TabIndex = 7
        Me.txtParamInit_7.Text = "1"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 183)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(25, 13)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "P&8:"
        '
        'txtParamInit_6
        '
        Me.txtParamInit_6.DisableAutoSelect = False
        Me.txtParamInit_6.DisableF2Edit = False
        Me.txtParamInit_6.Enabled = False
        Me.txtParamInit_6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_6.HandleReturn = False
        Me.txtParamInit_6.Location = New System.Drawing.Point(38, 157)
        Me.txtParamInit_6.Name = "txtParamInit_6"
        Me.txtParamInit_6.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_6.TabIndex = 6
        Me.txtParamInit_6.Text = "1"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 160)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(25, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "P&7:"
        '
        'txtParamInit_5
        '
        Me.txtParamInit_5.DisableAutoSelect = False
        Me.txtParamInit_5.DisableF2Edit = False
        Me.txtParamInit_5.Enabled = False
        Me.txtParamInit_5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_5.HandleReturn = False
        Me.txtParamInit_5.Location = New System.Drawing.Point(38, 134)
        Me.txtParamInit_5.Name = "txtParamInit_5"
        Me.txtParamInit_5.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_5.TabIndex = 5
        Me.txtParamInit_5.Text = "1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 137)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "P&6:"
        '
        'txtParamInit_4
        '
        Me.txtParamInit_4.DisableAutoSelect = False
        Me.txtParamInit_4.DisableF2Edit = False
        Me.txtParamInit_4.Enabled = False
        Me.txtParamInit_4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_4.HandleReturn = False
        Me.txtParamInit_4.Location = New System.Drawing.Point(38, 111)
        Me.txtParamInit_4.Name = "txtParamInit_4"
        Me.txtParamInit_4.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_4.TabIndex = 4
        Me.txtParamInit_4.Text = "1"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 114)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "P&5:"
        '
        'txtParamInit_3
        '
        Me.txtParamInit_3.DisableAutoSelect = False
        Me.txtParamInit_3.DisableF2Edit = False
        Me.txtParamInit_3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_3.HandleReturn = False
        Me.txtParamInit_3.Location = New System.Drawing.Point(38, 88)
        Me.txtParamInit_3.Name = "txtParamInit_3"
        Me.txtParamInit_3.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_3.TabIndex = 3
        Me.txtParamInit_3.Text = "1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 91)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "P&4:"
        '
        'txtParamInit_2
        '
        Me.txtParamInit_2.DisableAutoSelect = False
        Me.txtParamInit_2.DisableF2Edit = False
        Me.txtParamInit_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_2.HandleReturn = False
        Me.txtParamInit_2.Location = New System.Drawing.Point(38, 65)
        Me.txtParamInit_2.Name = "txtParamInit_2"
        Me.txtParamInit_2.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_2.TabIndex = 2
        Me.txtParamInit_2.Text = "1"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(25, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "P&3:"
        '
        'txtParamInit_1
        '
        Me.txtParamInit_1.DisableAutoSelect = False
        Me.txtParamInit_1.DisableF2Edit = False
        Me.txtParamInit_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_1.HandleReturn = False
        Me.txtParamInit_1.Location = New System.Drawing.Point(38, 42)
        Me.txtParamInit_1.Name = "txtParamInit_1"
        Me.txtParamInit_1.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_1.TabIndex = 1
        Me.txtParamInit_1.Text = "1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "P&2:"
        '
        'txtParamInit_0
        '
        Me.txtParamInit_0.DisableAutoSelect = False
        Me.txtParamInit_0.DisableF2Edit = False
        Me.txtParamInit_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamInit_0.HandleReturn = False
        Me.txtParamInit_0.Location = New System.Drawing.Point(38, 19)
        Me.txtParamInit_0.Name = "txtParamInit_0"
        Me.txtParamInit_0.Size = New System.Drawing.Size(112, 20)
        Me.txtParamInit_0.TabIndex = 0
        Me.txtParamInit_0.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "P&1:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(19, 353)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(77, 13)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "評価関数(&E):"
        '
        'picGain
        '
        Me.picGain.BackColor = System.Drawing.Color.White
        Me.picGain.Location = New System.Drawing.Point(427, 88)
        Me.picGain.Name = "picGain"
        Me.picGain.Size = New System.Drawing.Size(184, 182)
        Me.picGain.TabIndex = 11
        Me.picGain.TabStop = False
        '
        'chkPhaseFlip
        '
        Me.chkPhaseFlip.AutoSize = True
        Me.chkPhaseFlip.Location = New System.Drawing.Point(355, 303)
        Me.chkPhaseFlip.Name = "chkPhaseFlip"
        Me.chkPhaseFlip.Size = New System.Drawing.Size(67, 17)
        Me.chkPhaseFlip.TabIndex = 12
        Me.chkPhaseFlip.Text = "0/-2π"
        Me.ToolTip1.SetToolTip(Me.chkPhaseFlip, "位相の軸を0～-2πで表示します。")
        Me.chkPhaseFlip.UseVisualStyleBackColor = True
        '
        'picPhase
        '
        Me.picPhase.BackColor = System.Drawing.Color.White
        Me.picPhase.Location = New System.Drawing.Point(428, 276)
        Me.picPhase.Name = "picPhase"
        Me.picPhase.Size = New System.Drawing.Size(182, 72)
        Me.picPhase.TabIndex = 13
        Me.picPhase.TabStop = False
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(20, 384)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(192, 24)
        Me.cmdClear.TabIndex = 16
        Me.cmdClear.Text = "グラフのクリア(&L)"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdInitial
        '
        Me.cmdInitial.Location = New System.Drawing.Point(220, 384)
        Me.cmdInitial.Name = "cmdInitial"
        Me.cmdInitial.Size = New System.Drawing.Size(192, 24)
        Me.cmdInitial.TabIndex = 17
        Me.cmdInitial.Text = "関数初期値の表示(&I)"
        Me.ToolTip1.SetToolTip(Me.cmdInitial, "関数初期値を青色で表示します。")
        Me.cmdInitial.UseVisualStyleBackColor = True
        '
        'cmdFit
        '
        Me.cmdFit.Location = New System.Drawing.Point(420, 384)
        Me.cmdFit.Name = "cmdFit"
        Me.cmdFit.Size = New System.Drawing.Size(192, 24)
        Me.cmdFit.TabIndex = 18
        Me.cmdFit.Text = "フィッティングの実行(&G)"
        Me.ToolTip1.SetToolTip(Me.cmdFit, "フィッティングを実行し、結果を赤色で表示します。")
        Me.cmdFit.UseVisualStyleBackColor = True
        '
        'cmdData
        '
        Me.cmdData.Location = New System.Drawing.Point(20, 412)
        Me.cmdData.Name = "cmdData"
        Me.cmdData.Size = New System.Drawing.Size(192, 24)
        Me.cmdData.TabIndex = 19
        Me.cmdData.Text = "データ点の表示(&D)"
        Me.ToolTip1.SetToolTip(Me.cmdData, "データ点を黒で描画します。")
        Me.cmdData.UseVisualStyleBackColor = True
        '
        'chkFuncInit
        '
        Me.chkFuncInit.AutoSize = True
        Me.chkFuncInit.Location = New System.Drawing.Point(244, 416)
        Me.chkFuncInit.Name = "chkFuncInit"
        Me.chkFuncInit.Size = New System.Drawing.Size(152, 17)
        Me.chkFuncInit.TabIndex = 20
        Me.chkFuncInit.Text = "結果に初期値を表示(&J)"
        Me.ToolTip1.SetToolTip(Me.chkFuncInit, "フィッティング結果に関数初期値を青で描画します。")
        Me.chkFuncInit.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(420, 416)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(192, 17)
        Me.ProgressBar1.TabIndex = 21
        '
        'cmdStep
        '
        Me.cmdStep.Location = New System.Drawing.Point(220, 439)
        Me.cmdStep.Name = "cmdStep"
        Me.cmdStep.Size = New System.Drawing.Size(192, 24)
        Me.cmdStep.TabIndex = 23
        Me.cmdStep.Text = "ステップ応答(&S)..."
        Me.ToolTip1.SetToolTip(Me.cmdStep, "IFFTの実部を積分してステップ応答を計算し、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "クリップボードにコピーします。")
        Me.cmdStep.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(420, 440)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(192, 24)
        Me.cmdCopy.TabIndex = 24
        Me.cmdCopy.Text = "実部と虚部としてコピー(&C)"
        Me.ToolTip1.SetToolTip(Me.cmdCopy, "ゲインと位相の元データを実部と虚部に変換してタブと改行区切りでクリップボードにコピーします。")
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'chkConj
        '
        Me.chkConj.AutoSize = True
        Me.chkConj.Location = New System.Drawing.Point(420, 470)
        Me.chkConj.Name = "chkConj"
        Me.chkConj.Size = New System.Drawing.Size(165, 17)
        Me.chkConj.TabIndex = 24
        Me.chkConj.Text = "データを折り返してコピー(&F)"
        Me.ToolTip1.SetToolTip(Me.chkConj, "コピーするときナイキスト周波数以上のデータ点を折り返しで作成します。")
        Me.chkConj.UseVisualStyleBackColor = True
        '
        'chkCData
        '
        Me.chkCData.AutoSize = True
        Me.chkCData.Location = New System.Drawing.Point(332, 352)
        Me.chkCData.Name = "chkCData"
        Me.chkCData.Size = New System.Drawing.Size(63, 17)
        Me.chkCData.TabIndex = 30
        Me.chkCData.Text = "*cdata"
        Me.ToolTip1.SetToolTip(Me.chkCData, "評価式をコヒーレンスで重みづけします。")
        Me.chkCData.UseVisualStyleBackColor = True
        '
        'chkAOStyle
        '
        Me.chkAOStyle.AutoSize = True
        Me.chkAOStyle.Location = New System.Drawing.Point(264, 470)
        Me.chkAOStyle.Name = "chkAOStyle"
        Me.chkAOStyle.Size = New System.Drawing.Size(81, 17)
        Me.chkAOStyle.TabIndex = 33
        Me.chkAOStyle.Text = "スタイル(&A)"
        Me.ToolTip1.SetToolTip(Me.chkAOStyle, "アクティブオブジェクトの線のスタイルで関数を作成します。")
        Me.chkAOStyle.UseVisualStyleBackColor = True
        '
        'chkAOColor
        '
        Me.chkAOColor.AutoSize = True
        Me.chkAOColor.Location = New System.Drawing.Point(202, 470)
        Me.chkAOColor.Name = "chkAOColor"
        Me.chkAOColor.Size = New System.Drawing.Size(55, 17)
        Me.chkAOColor.TabIndex = 32
        Me.chkAOColor.Text = "色(&R)"
        Me.ToolTip1.SetToolTip(Me.chkAOColor, "アクティブオブジェクトの線の色で関数を作成します。")
        Me.chkAOColor.UseVisualStyleBackColor = True
        '
        'cmdCopyData
        '
        Me.cmdCopyData.Location = New System.Drawing.Point(20, 439)
        Me.cmdCopyData.Name = "cmdCopyData"
        Me.cmdCopyData.Size = New System.Drawing.Size(192, 24)
        Me.cmdCopyData.TabIndex = 22
        Me.cmdCopyData.Text = "データ点のコピー(&O)"
        Me.ToolTip1.SetToolTip(Me.cmdCopyData, "データ点をクリップボードにコピーします。")
        Me.cmdCopyData.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(508, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(508, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtParamResult_9)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_8)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_7)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_6)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_5)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_4)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_3)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_2)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_1)
        Me.GroupBox2.Controls.Add(Me.txtParamResult_0)
        Me.GroupBox2.Location = New System.Drawing.Point(204, 84)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(128, 256)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "結果:"
        '
        'txtParamResult_9
        '
        Me.txtParamResult_9.DisableAutoSelect = False
        Me.txtParamResult_9.DisableF2Edit = True
        Me.txtParamResult_9.Enabled = False
        Me.txtParamResult_9.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_9.HandleReturn = False
        Me.txtParamResult_9.Location = New System.Drawing.Point(8, 227)
        Me.txtParamResult_9.Name = "txtParamResult_9"
        Me.txtParamResult_9.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_9.TabIndex = 9
        '
        'txtParamResult_8
        '
        Me.txtParamResult_8.DisableAutoSelect = False
        Me.txtParamResult_8.DisableF2Edit = True
        Me.txtParamResult_8.Enabled = False
        Me.txtParamResult_8.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_8.HandleReturn = False
        Me.txtParamResult_8.Location = New System.Drawing.Point(8, 204)
        Me.txtParamResult_8.Name = "txtParamResult_8"
        Me.txtParamResult_8.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_8.TabIndex = 8
        '
        'txtParamResult_7
        '
        Me.txtParamResult_7.DisableAutoSelect = False
        Me.txtParamResult_7.DisableF2Edit = True
        Me.txtParamResult_7.Enabled = False
        Me.txtParamResult_7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_7.HandleReturn = False
        Me.txtParamResult_7.Location = New System.Drawing.Point(8, 181)
        Me.txtParamResult_7.Name = "txtParamResult_7"
        Me.txtParamResult_7.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_7.TabIndex = 7
        '
        'txtParamResult_6
        '
        Me.txtParamResult_6.DisableAutoSelect = False
        Me.txtParamResult_6.DisableF2Edit = True
        Me.txtParamResult_6.Enabled = False
        Me.txtParamResult_6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_6.HandleReturn = False
        Me.txtParamResult_6.Location = New System.Drawing.Point(8, 158)
        Me.txtParamResult_6.Name = "txtParamResult_6"
        Me.txtParamResult_6.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_6.TabIndex = 6
        '
        'txtParamResult_5
        '
        Me.txtParamResult_5.DisableAutoSelect = False
        Me.txtParamResult_5.DisableF2Edit = True
        Me.txtParamResult_5.Enabled = False
        Me.txtParamResult_5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_5.HandleReturn = False
        Me.txtParamResult_5.Location = New System.Drawing.Point(8, 135)
        Me.txtParamResult_5.Name = "txtParamResult_5"
        Me.txtParamResult_5.Size = New System.Drawing.Size(112, 20)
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
        Me.txtParamResult_4.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_4.TabIndex = 4
        '
        'txtParamResult_3
        '
        Me.txtParamResult_3.DisableAutoSelect = False
        Me.txtParamResult_3.DisableF2Edit = True
        Me.txtParamResult_3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_3.HandleReturn = False
        Me.txtParamResult_3.Location = New System.Drawing.Point(8, 89)
        Me.txtParamResult_3.Name = "txtParamResult_3"
        Me.txtParamResult_3.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_3.TabIndex = 3
        '
        'txtParamResult_2
        '
        Me.txtParamResult_2.DisableAutoSelect = False
        Me.txtParamResult_2.DisableF2Edit = True
        Me.txtParamResult_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_2.HandleReturn = False
        Me.txtParamResult_2.Location = New System.Drawing.Point(8, 66)
        Me.txtParamResult_2.Name = "txtParamResult_2"
        Me.txtParamResult_2.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_2.TabIndex = 2
        '
        'txtParamResult_1
        '
        Me.txtParamResult_1.DisableAutoSelect = False
        Me.txtParamResult_1.DisableF2Edit = True
        Me.txtParamResult_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_1.HandleReturn = False
        Me.txtParamResult_1.Location = New System.Drawing.Point(8, 43)
        Me.txtParamResult_1.Name = "txtParamResult_1"
        Me.txtParamResult_1.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_1.TabIndex = 1
        '
        'txtParamResult_0
        '
        Me.txtParamResult_0.DisableAutoSelect = False
        Me.txtParamResult_0.DisableF2Edit = True
        Me.txtParamResult_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtParamResult_0.HandleReturn = False
        Me.txtParamResult_0.Location = New System.Drawing.Point(8, 20)
        Me.txtParamResult_0.Name = "txtParamResult_0"
        Me.txtParamResult_0.Size = New System.Drawing.Size(112, 20)
        Me.txtParamResult_0.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(464, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 20)
        Me.Button1.TabIndex = 29
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'MenuMouse
        '
        Me.MenuMouse.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSaveFunc, Me.MenuDeleteFunc, Me.ToolStripSeparator1, Me.MenuEditFunc, Me.ToolStripSeparator2, Me.MenuErrorCurve, Me.MenuCopyParams})
        Me.MenuMouse.Name = "MenuMouse"
        Me.MenuMouse.Size = New System.Drawing.Size(191, 126)
        '
        'MenuSaveFunc
        '
        Me.MenuSaveFunc.Name = "MenuSaveFunc"
        Me.MenuSaveFunc.Size = New System.Drawing.Size(190, 22)
        Me.MenuSaveFunc.Text = "関数をリストに追加"
        '
        'MenuDeleteFunc
        '
        Me.MenuDeleteFunc.Name = "MenuDeleteFunc"
        Me.MenuDeleteFunc.Size = New System.Drawing.Size(190, 22)
        Me.MenuDeleteFunc.Text = "関数をリストから削除"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(187, 6)
        '
        'MenuEditFunc
        '
        Me.MenuEditFunc.Name = "MenuEditFunc"
        Me.MenuEditFunc.ShortcutKeyDisplayString = "F2"
        Me.MenuEditFunc.Size = New System.Drawing.Size(190, 22)
        Me.MenuEditFunc.Text = "別窓編集..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(187, 6)
        '
        'MenuErrorCurve
        '
        Me.MenuErrorCurve.Enabled = False
        Me.MenuErrorCurve.Name = "MenuErrorCurve"
        Me.MenuErrorCurve.Size = New System.Drawing.Size(190, 22)
        Me.MenuErrorCurve.Text = "誤差曲線の表示"
        '
        'MenuCopyParams
        '
        Me.MenuCopyParams.Enabled = False
        Me.MenuCopyParams.Name = "MenuCopyParams"
        Me.MenuCopyParams.Size = New System.Drawing.Size(190, 22)
        Me.MenuCopyParams.Text = "近似結果の係数をコピー"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(22, 471)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(170, 13)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "アクティブオブジェクトからの継承:"
        '
        'txtMaxX
        '
        Me.txtMaxX.DisableF2Edit = False
        Me.txtMaxX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxX.Location = New System.Drawing.Point(533, 354)
        Me.txtMaxX.Maximum = 32767.0!
        Me.txtMaxX.Minimum = 0.0!
        Me.txtMaxX.Name = "txtMaxX"
        Me.txtMaxX.Size = New System.Drawing.Size(78, 20)
        Me.txtMaxX.SmallChange = 1.0!
        Me.txtMaxX.SpinDisabled = False
        Me.txtMaxX.TabIndex = 15
        Me.txtMaxX.Text = "0.01"
        Me.txtMaxX.ToolTipString = Nothing
        '
        'txtMinX
        '
        Me.txtMinX.DisableF2Edit = False
        Me.txtMinX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinX.Location = New System.Drawing.Point(428, 354)
        Me.txtMinX.Maximum = 32767.0!
        Me.txtMinX.Minimum = 0.0!
        Me.txtMinX.Name = "txtMinX"
        Me.txtMinX.Size = New System.Drawing.Size(78, 20)
        Me.txtMinX.SmallChange = 1.0!
        Me.txtMinX.SpinDisabled = False
        Me.txtMinX.TabIndex = 14
        Me.txtMinX.Text = "0.01"
        Me.txtMinX.ToolTipString = Nothing
        '
        'txtMinY
        '
        Me.txtMinY.DisableF2Edit = False
        Me.txtMinY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinY.Location = New System.Drawing.Point(344, 250)
        Me.txtMinY.Maximum = 32767.0!
        Me.txtMinY.Minimum = 0.0!
        Me.txtMinY.Name = "txtMinY"
        Me.txtMinY.Size = New System.Drawing.Size(78, 20)
        Me.txtMinY.SmallChange = 1.0!
        Me.txtMinY.SpinDisabled = False
        Me.txtMinY.TabIndex = 10
        Me.txtMinY.Text = "0.01"
        Me.txtMinY.ToolTipString = Nothing
        '
        'txtMaxY
        '
        Me.txtMaxY.DisableF2Edit = False
        Me.txtMaxY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxY.Location = New System.Drawing.Point(344, 88)
        Me.txtMaxY.Maximum = 32767.0!
        Me.txtMaxY.Minimum = 0.0!
        Me.txtMaxY.Name = "txtMaxY"
        Me.txtMaxY.Size = New System.Drawing.Size(78, 20)
        Me.txtMaxY.SmallChange = 1.0!
        Me.txtMaxY.SpinDisabled = False
        Me.txtMaxY.TabIndex = 9
        Me.txtMaxY.Text = "100"
        Me.txtMaxY.ToolTipString = Nothing
        '
        'txtResult
        '
        Me.txtResult.DisableAutoSelect = False
        Me.txtResult.DisableF2Edit = False
        Me.txtResult.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResult.HandleReturn = False
        Me.txtResult.Location = New System.Drawing.Point(100, 350)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(224, 20)
        Me.txtResult.TabIndex = 8
        Me.txtResult.Text = "abs(log(ydata/y))^2/x"
        '
        'txtNumFit
        '
        Me.txtNumFit.DisableAutoSelect = False
        Me.txtNumFit.DisableF2Edit = False
        Me.txtNumFit.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumFit.HandleReturn = False
        Me.txtNumFit.Location = New System.Drawing.Point(366, 58)
        Me.txtNumFit.Name = "txtNumFit"
        Me.txtNumFit.Size = New System.Drawing.Size(76, 20)
        Me.txtNumFit.TabIndex = 5
        Me.txtNumFit.Text = "100"
        '
        'txtNumParam
        '
        Me.txtNumParam.DisableF2Edit = False
        Me.txtNumParam.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumParam.Location = New System.Drawing.Point(120, 58)
        Me.txtNumParam.Maximum = 10.0!
        Me.txtNumParam.Minimum = 1.0!
        Me.txtNumParam.Name = "txtNumParam"
        Me.txtNumParam.Size = New System.Drawing.Size(66, 20)
        Me.txtNumParam.SmallChange = 1.0!
        Me.txtNumParam.SpinDisabled = False
        Me.txtNumParam.TabIndex = 3
        Me.txtNumParam.Text = "4"
        Me.txtNumParam.ToolTipString = ""
        '
        'cmdRecall1
        '
        Me.cmdRecall1.Enabled = False
        Me.cmdRecall1.Location = New System.Drawing.Point(508, 60)
        Me.cmdRecall1.Name = "cmdRecall1"
        Me.cmdRecall1.Size = New System.Drawing.Size(48, 24)
        Me.cmdRecall1.TabIndex = 34
        Me.cmdRecall1.Text = "<<"
        Me.ToolTip1.SetToolTip(Me.cmdRecall1, "前の設定")
        Me.cmdRecall1.UseVisualStyleBackColor = True
        '
        'cmdRecall2
        '
        Me.cmdRecall2.Enabled = False
        Me.cmdRecall2.Location = New System.Drawing.Point(560, 60)
        Me.cmdRecall2.Name = "cmdRecall2"
        Me.cmdRecall2.Size = New System.Drawing.Size(48, 24)
        Me.cmdRecall2.TabIndex = 35
        Me.cmdRecall2.Text = ">>"
        Me.ToolTip1.SetToolTip(Me.cmdRecall2, "次の設定")
        Me.cmdRecall2.UseVisualStyleBackColor = True
        '
        'frmTFFit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(628, 496)
        Me.Controls.Add(Me.cmdRecall2)
        Me.Controls.Add(Me.cmdRecall1)
        Me.Controls.Add(Me.cmdCopyData)
        Me.Controls.Add(Me.txtMaxX)
        Me.Controls.Add(Me.txtMinX)
        Me.Controls.Add(Me.txtMinY)
        Me.Controls.Add(Me.txtMaxY)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.chkAOColor)
        Me.Controls.Add(Me.chkAOStyle)
        Me.Controls.Add(Me.chkCData)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkConj)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdStep)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.chkFuncInit)
        Me.Controls.Add(Me.cmdData)
        Me.Controls.Add(Me.cmdFit)
        Me.Controls.Add(Me.cmdInitial)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.picPhase)
        Me.Controls.Add(Me.chkPhaseFlip)
        Me.Controls.Add(Me.picGain)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtNumFit)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNumParam)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFunction)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTFFit"
        Me.Text = "伝達関数の近似(Downhill Simplex法)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPhase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.MenuMouse.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFunction As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNumParam As MetafileComposer.SpinButton
	Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtNumFit As MetafileComposer.XText
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtParamInit_9 As MetafileComposer.XText
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_8 As MetafileComposer.XText
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_7 As MetafileComposer.XText
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_6 As MetafileComposer.XText
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_5 As MetafileComposer.XText
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_4 As MetafileComposer.XText
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_3 As MetafileComposer.XText
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_2 As MetafileComposer.XText
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_1 As MetafileComposer.XText
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtParamInit_0 As MetafileComposer.XText
    Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtResult As MetafileComposer.XText
    Friend WithEvents picGain As System.Windows.Forms.PictureBox
	Friend WithEvents chkPhaseFlip As System.Windows.Forms.CheckBox
	Friend WithEvents picPhase As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents cmdClear As System.Windows.Forms.Button
	Friend WithEvents cmdInitial As System.Windows.Forms.Button
	Friend WithEvents cmdFit As System.Windows.Forms.Button
	Friend WithEvents cmdData As System.Windows.Forms.Button
    Friend WithEvents chkFuncInit As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Friend WithEvents cmdStep As System.Windows.Forms.Button
	Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents chkConj As System.Windows.Forms.CheckBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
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
	Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MenuMouse As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuSaveFunc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDeleteFunc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuErrorCurve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditFunc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCopyParams As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkFix_9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFix_1 As System.Windows.Forms.CheckBox
	Friend WithEvents chkFix_0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCData As System.Windows.Forms.CheckBox
    Friend WithEvents chkAOStyle As System.Windows.Forms.CheckBox
    Friend WithEvents chkAOColor As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtMaxY As MetafileComposer.SpinButton
    Friend WithEvents txtMinY As MetafileComposer.SpinButton
    Friend WithEvents txtMinX As MetafileComposer.SpinButton
    Friend WithEvents txtMaxX As MetafileComposer.SpinButton
    Friend WithEvents cmdCopyData As System.Windows.Forms.Button
    Friend WithEvents cmdRecall1 As System.Windows.Forms.Button
    Friend WithEvents cmdRecall2 As System.Windows.Forms.Button
#End Region
End Class
