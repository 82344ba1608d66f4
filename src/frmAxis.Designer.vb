<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAxis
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
    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkXTickStr As System.Windows.Forms.CheckBox
    Friend WithEvents chkXLog As System.Windows.Forms.CheckBox
    Friend WithEvents cmbXStrFormat As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkYTickStr As System.Windows.Forms.CheckBox
    Friend WithEvents chkYLog As System.Windows.Forms.CheckBox
    Friend WithEvents cmbYStrFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents optType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_8 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_9 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_4 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_5 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_6 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_7 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_10 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_11 As System.Windows.Forms.RadioButton
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtAxisWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtTickWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOption As System.Windows.Forms.Button
    Friend WithEvents PopupMenuOption As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuOption_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuOption_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuOption_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuOption_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colGridColor As MetafileComposer.ColorButton
    Friend WithEvents chkGridColor As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtXTickLen As MetafileComposer.SpinButton
    Friend WithEvents txtXTickSpace As MetafileComposer.SpinButton
    Friend WithEvents txtXSubTickLen As MetafileComposer.SpinButton
    Friend WithEvents txtYSubTickLen As MetafileComposer.SpinButton
    Friend WithEvents txtYSubTick As MetafileComposer.XText
    Friend WithEvents txtYTickLen As MetafileComposer.SpinButton
    Friend WithEvents txtYTick As MetafileComposer.XText
    Friend WithEvents txtYTickOrg As MetafileComposer.XText
    Friend WithEvents txtYTickSpace As MetafileComposer.SpinButton
    Friend WithEvents cmdXTickLen As System.Windows.Forms.Button
    Friend WithEvents cmdXSubTickLen As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdYSubTickLen As System.Windows.Forms.Button
    Friend WithEvents cmdYTickLen As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtXMax As MetafileComposer.SpinButton
    Friend WithEvents txtXMin As MetafileComposer.SpinButton
    Friend WithEvents txtYMin As MetafileComposer.SpinButton
    Friend WithEvents txtYMax As MetafileComposer.SpinButton
    Friend WithEvents chk2ndYAxis As System.Windows.Forms.CheckBox
    Friend WithEvents txtXTick As MetafileComposer.XText
    Friend WithEvents txtXSubTick As MetafileComposer.XText
    Friend WithEvents txtXTickOrg As MetafileComposer.XText
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuOption_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbTimer As System.Windows.Forms.Timer
    Friend WithEvents chk3DAxis As System.Windows.Forms.CheckBox
    Friend WithEvents cmd3DAxis As System.Windows.Forms.Button
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents PopupMenuOption_3 As System.Windows.Forms.ToolStripMenuItem
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAxis))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtXTickOrg = New MetafileComposer.XText()
        Me.txtXTick = New MetafileComposer.XText()
        Me.txtXMax = New MetafileComposer.SpinButton()
        Me.txtXMin = New MetafileComposer.SpinButton()
        Me.cmdXSubTickLen = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdXTickLen = New System.Windows.Forms.Button()
        Me.txtXTickSpace = New MetafileComposer.SpinButton()
        Me.txtXSubTickLen = New MetafileComposer.SpinButton()
        Me.txtXSubTick = New MetafileComposer.XText()
        Me.chkXTickStr = New System.Windows.Forms.CheckBox()
        Me.chkXLog = New System.Windows.Forms.CheckBox()
        Me.cmbXStrFormat = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtYMin = New MetafileComposer.SpinButton()
        Me.txtYMax = New MetafileComposer.SpinButton()
        Me.cmdYSubTickLen = New System.Windows.Forms.Button()
        Me.cmdYTickLen = New System.Windows.Forms.Button()
        Me.txtYTickSpace = New MetafileComposer.SpinButton()
        Me.txtYSubTickLen = New MetafileComposer.SpinButton()
        Me.txtYSubTick = New MetafileComposer.XText()
        Me.txtYTickLen = New MetafileComposer.SpinButton()
        Me.txtYTick = New MetafileComposer.XText()
        Me.txtYTickOrg = New MetafileComposer.XText()
        Me.chkYTickStr = New System.Windows.Forms.CheckBox()
        Me.chkYLog = New System.Windows.Forms.CheckBox()
        Me.cmbYStrFormat = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.optType_0 = New System.Windows.Forms.RadioButton()
        Me.optType_1 = New System.Windows.Forms.RadioButton()
        Me.optType_8 = New System.Windows.Forms.RadioButton()
        Me.optType_9 = New System.Windows.Forms.RadioButton()
        Me.optType_2 = New System.Windows.Forms.RadioButton()
        Me.optType_3 = New System.Windows.Forms.RadioButton()
        Me.optType_4 = New System.Windows.Forms.RadioButton()
        Me.optType_5 = New System.Windows.Forms.RadioButton()
        Me.optType_6 = New System.Windows.Forms.RadioButton()
        Me.optType_7 = New System.Windows.Forms.RadioButton()
        Me.optType_10 = New System.Windows.Forms.RadioButton()
        Me.optType_11 = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtAxisWidth = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtTickWidth = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOption = New System.Windows.Forms.Button()
        Me.PopupMenuOption = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuOption_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuOption_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuOption_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuOption_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuOption_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuOption_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkGridColor = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chk2ndYAxis = New System.Windows.Forms.CheckBox()
        Me.chk3DAxis = New System.Windows.Forms.CheckBox()
        Me.cmd3DAxis = New System.Windows.Forms.Button()
        Me.cmbTimer = New System.Windows.Forms.Timer(Me.components)
        Me.colGridColor = New MetafileComposer.ColorButton()
        Me.txtXTickLen = New MetafileComposer.SpinButton()
        Me.cmdFont = New System.Windows.Forms.Button()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PopupMenuOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtXTickOrg)
        Me.GroupBox1.Controls.Add(Me.txtXTick)
        Me.GroupBox1.Controls.Add(Me.txtXMax)
        Me.GroupBox1.Controls.Add(Me.txtXMin)
        Me.GroupBox1.Controls.Add(Me.cmdXSubTickLen)
        Me.GroupBox1.Controls.Add(Me.cmdXTickLen)
        Me.GroupBox1.Controls.Add(Me.txtXTickSpace)
        Me.GroupBox1.Controls.Add(Me.txtXSubTickLen)
        Me.GroupBox1.Controls.Add(Me.txtXSubTick)
        Me.GroupBox1.Controls.Add(Me.chkXTickStr)
        Me.GroupBox1.Controls.Add(Me.chkXLog)
        Me.GroupBox1.Controls.Add(Me.cmbXStrFormat)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(244, 263)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "&X軸の設定:"
        '
        'txtXTickOrg
        '
        Me.txtXTickOrg.DisableAutoSelect = False
        Me.txtXTickOrg.DisableF2Edit = False
        Me.txtXTickOrg.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXTickOrg.HandleReturn = False
        Me.txtXTickOrg.Location = New System.Drawing.Point(132, 68)
        Me.txtXTickOrg.Name = "txtXTickOrg"
        Me.txtXTickOrg.Size = New System.Drawing.Size(100, 20)
        Me.txtXTickOrg.TabIndex = 5
        Me.txtXTickOrg.Text = "0"
        '
        'txtXTick
        '
        Me.txtXTick.DisableAutoSelect = False
        Me.txtXTick.DisableF2Edit = False
        Me.txtXTick.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXTick.HandleReturn = False
        Me.txtXTick.Location = New System.Drawing.Point(132, 92)
        Me.txtXTick.Name = "txtXTick"
        Me.txtXTick.Size = New System.Drawing.Size(100, 20)
        Me.txtXTick.TabIndex = 7
        Me.txtXTick.Text = "50"
        '
        'txtXMax
        '
        Me.txtXMax.DisableF2Edit = False
        Me.txtXMax.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXMax.Location = New System.Drawing.Point(132, 44)
        Me.txtXMax.Maximum = 32767.0!
        Me.txtXMax.Minimum = -32767.0!
        Me.txtXMax.Name = "txtXMax"
        Me.txtXMax.Size = New System.Drawing.Size(100, 20)
        Me.txtXMax.SmallChange = 1.0!
        Me.txtXMax.SpinDisabled = True
        Me.txtXMax.TabIndex = 3
        Me.txtXMax.Text = "100"
        Me.txtXMax.ToolTipString = ""
        '
        'txtXMin
        '
        Me.txtXMin.DisableF2Edit = False
        Me.txtXMin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXMin.Location = New System.Drawing.Point(132, 20)
        Me.txtXMin.Maximum = 32767.0!
        Me.txtXMin.Minimum = -32767.0!
        Me.txtXMin.Name = "txtXMin"
        Me.txtXMin.Size = New System.Drawing.Size(100, 20)
        Me.txtXMin.SmallChange = 1.0!
        Me.txtXMin.SpinDisabled = True
        Me.txtXMin.TabIndex = 1
        Me.txtXMin.Text = "0"
        Me.txtXMin.ToolTipString = ""
        '
        'cmdXSubTickLen
        '
        Me.cmdXSubTickLen.FlatAppearance.BorderColor = System.Drawing.SystemColors.ScrollBar
        Me.cmdXSubTickLen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdXSubTickLen.ImageIndex = 0
        Me.cmdXSubTickLen.ImageList = Me.ImageList1
        Me.cmdXSubTickLen.Location = New System.Drawing.Point(212, 164)
        Me.cmdXSubTickLen.Name = "cmdXSubTickLen"
        Me.cmdXSubTickLen.Size = New System.Drawing.Size(20, 20)
        Me.cmdXSubTickLen.TabIndex = 15
        Me.cmdXSubTickLen.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdXSubTickLen, "符号反転")
        Me.cmdXSubTickLen.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "minus.BMP")
        Me.ImageList1.Images.SetKeyName(1, "minus_disabled.BMP")
        '
        'cmdXTickLen
        '
        Me.cmdXTickLen.FlatAppearance.BorderColor = System.Drawing.SystemColors.ScrollBar
        Me.cmdXTickLen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdXTickLen.ImageIndex = 0
        Me.cmdXTickLen.ImageList = Me.ImageList1
        Me.cmdXTickLen.Location = New System.Drawing.Point(212, 116)
        Me.cmdXTickLen.Name = "cmdXTickLen"
        Me.cmdXTickLen.Size = New System.Drawing.Size(20, 20)
        Me.cmdXTickLen.TabIndex = 10
        Me.cmdXTickLen.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdXTickLen, "符号反転")
        Me.cmdXTickLen.UseVisualStyleBackColor = True
        '
        'txtXTickSpace
        '
        Me.txtXTickSpace.DisableF2Edit = False
        Me.txtXTickSpace.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXTickSpace.Location = New System.Drawing.Point(132, 188)
        Me.txtXTickSpace.Maximum = 32767.0!
        Me.txtXTickSpace.Minimum = -32767.0!
        Me.txtXTickSpace.Name = "txtXTickSpace"
        Me.txtXTickSpace.Size = New System.Drawing.Size(100, 20)
        Me.txtXTickSpace.SmallChange = 1.0!
        Me.txtXTickSpace.SpinDisabled = False
        Me.txtXTickSpace.TabIndex = 17
        Me.txtXTickSpace.Text = "10"
        Me.txtXTickSpace.ToolTipString = ""
        '
        'txtXSubTickLen
        '
        Me.txtXSubTickLen.DisableF2Edit = False
        Me.txtXSubTickLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXSubTickLen.Location = New System.Drawing.Point(132, 164)
        Me.txtXSubTickLen.Maximum = 32767.0!
        Me.txtXSubTickLen.Minimum = -32767.0!
        Me.txtXSubTickLen.Name = "txtXSubTickLen"
        Me.txtXSubTickLen.Size = New System.Drawing.Size(80, 20)
        Me.txtXSubTickLen.SmallChange = 1.0!
        Me.txtXSubTickLen.SpinDisabled = False
        Me.txtXSubTickLen.TabIndex = 18
        Me.txtXSubTickLen.Text = "5"
        Me.txtXSubTickLen.ToolTipString = ""
        '
        'txtXSubTick
        '
        Me.txtXSubTick.DisableAutoSelect = False
        Me.txtXSubTick.DisableF2Edit = False
        Me.txtXSubTick.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXSubTick.HandleReturn = False
        Me.txtXSubTick.Location = New System.Drawing.Point(132, 140)
        Me.txtXSubTick.Name = "txtXSubTick"
        Me.txtXSubTick.Size = New System.Drawing.Size(100, 20)
        Me.txtXSubTick.TabIndex = 12
        Me.txtXSubTick.Text = "10"
        '
        'chkXTickStr
        '
        Me.chkXTickStr.AutoSize = True
        Me.chkXTickStr.Location = New System.Drawing.Point(132, 240)
        Me.chkXTickStr.Name = "chkXTickStr"
        Me.chkXTickStr.Size = New System.Drawing.Size(99, 17)
        Me.chkXTickStr.TabIndex = 21
        Me.chkXTickStr.Text = "目盛り文字列"
        Me.chkXTickStr.UseVisualStyleBackColor = True
        '
        'chkXLog
        '
        Me.chkXLog.AutoSize = True
        Me.chkXLog.Location = New System.Drawing.Point(12, 240)
        Me.chkXLog.Name = "chkXLog"
        Me.chkXLog.Size = New System.Drawing.Size(86, 17)
        Me.chkXLog.TabIndex = 20
        Me.chkXLog.Text = "対数目盛り"
        Me.chkXLog.UseVisualStyleBackColor = True
        '
        'cmbXStrFormat
        '
        Me.cmbXStrFormat.FormattingEnabled = True
        Me.cmbXStrFormat.Location = New System.Drawing.Point(132, 212)
        Me.cmbXStrFormat.Name = "cmbXStrFormat"
        Me.cmbXStrFormat.Size = New System.Drawing.Size(100, 21)
        Me.cmbXStrFormat.TabIndex = 19
        Me.cmbXStrFormat.Text = "なし"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "文字列の書式:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 192)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(115, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "軸と文字列との距離:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "補助目盛り線の長さ:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "補助目盛り間隔:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "目盛り線の長さ:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "目盛り間隔:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "目盛り原点:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "最大値:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "最小値:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtYMin)
        Me.GroupBox2.Controls.Add(Me.txtYMax)
        Me.GroupBox2.Controls.Add(Me.cmdYSubTickLen)
        Me.GroupBox2.Controls.Add(Me.cmdYTickLen)
        Me.GroupBox2.Controls.Add(Me.txtYTickSpace)
        Me.GroupBox2.Controls.Add(Me.txtYSubTickLen)
        Me.GroupBox2.Controls.Add(Me.txtYSubTick)
        Me.GroupBox2.Controls.Add(Me.txtYTickLen)
        Me.GroupBox2.Controls.Add(Me.txtYTick)
        Me.GroupBox2.Controls.Add(Me.txtYTickOrg)
        Me.GroupBox2.Controls.Add(Me.chkYTickStr)
        Me.GroupBox2.Controls.Add(Me.chkYLog)
        Me.GroupBox2.Controls.Add(Me.cmbYStrFormat)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Location = New System.Drawing.Point(260, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(244, 263)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "&Y軸の設定:"
        '
        'txtYMin
        '
        Me.txtYMin.DisableF2Edit = False
        Me.txtYMin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYMin.Location = New System.Drawing.Point(132, 20)
        Me.txtYMin.Maximum = 32767.0!
        Me.txtYMin.Minimum = -32767.0!
        Me.txtYMin.Name = "txtYMin"
        Me.txtYMin.Size = New System.Drawing.Size(100, 20)
        Me.txtYMin.SmallChange = 1.0!
        Me.txtYMin.SpinDisabled = True
        Me.txtYMin.TabIndex = 1
        Me.txtYMin.Text = "0"
        Me.txtYMin.ToolTipString = ""
        '
        'txtYMax
        '
        Me.txtYMax.DisableF2Edit = False
        Me.txtYMax.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYMax.Location = New System.Drawing.Point(132, 44)
        Me.txtYMax.Maximum = 32767.0!
        Me.txtYMax.Minimum = -32767.0!
        Me.txtYMax.Name = "txtYMax"
        Me.txtYMax.Size = New System.Drawing.Size(100, 20)
        Me.txtYMax.SmallChange = 1.0!
        Me.txtYMax.SpinDisabled = True
        Me.txtYMax.TabIndex = 3
        Me.txtYMax.Text = "100"
        Me.txtYMax.ToolTipString = ""
        '
        'cmdYSubTickLen
        '
        Me.cmdYSubTickLen.FlatAppearance.BorderColor = System.Drawing.SystemColors.ScrollBar
        Me.cmdYSubTickLen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdYSubTickLen.ImageIndex = 0
        Me.cmdYSubTickLen.ImageList = Me.ImageList1
        Me.cmdYSubTickLen.Location = New System.Drawing.Point(212, 164)
        Me.cmdYSubTickLen.Name = "cmdYSubTickLen"
        Me.cmdYSubTickLen.Size = New System.Drawing.Size(20, 20)
        Me.cmdYSubTickLen.TabIndex = 15
        Me.cmdYSubTickLen.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdYSubTickLen, "符号反転")
        Me.cmdYSubTickLen.UseVisualStyleBackColor = True
        '
        'cmdYTickLen
        '
        Me.cmdYTickLen.FlatAppearance.BorderColor = System.Drawing.SystemColors.ScrollBar
        Me.cmdYTickLen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdYTickLen.ImageIndex = 0
        Me.cmdYTickLen.ImageList = Me.ImageList1
        Me.cmdYTickLen.Location = New System.Drawing.Point(212, 116)
        Me.cmdYTickLen.Name = "cmdYTickLen"
        Me.cmdYTickLen.Size = New System.Drawing.Size(20, 20)
        Me.cmdYTickLen.TabIndex = 10
        Me.cmdYTickLen.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdYTickLen, "符号反転")
        Me.cmdYTickLen.UseVisualStyleBackColor = True
        '
        'txtYTickSpace
        '
        Me.txtYTickSpace.DisableF2Edit = False
        Me.txtYTickSpace.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYTickSpace.Location = New System.Drawing.Point(132, 188)
        Me.txtYTickSpace.Maximum = 32767.0!
        Me.txtYTickSpace.Minimum = -32767.0!
        Me.txtYTickSpace.Name = "txtYTickSpace"
        Me.txtYTickSpace.Size = New System.Drawing.Size(100, 20)
        Me.txtYTickSpace.SmallChange = 1.0!
        Me.txtYTickSpace.SpinDisabled = False
        Me.txtYTickSpace.TabIndex = 17
        Me.txtYTickSpace.Text = "10"
        Me.txtYTickSpace.ToolTipString = ""
        '
        'txtYSubTickLen
        '
        Me.txtYSubTickLen.DisableF2Edit = False
        Me.txtYSubTickLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYSubTickLen.Location = New System.Drawing.Point(132, 164)
        Me.txtYSubTickLen.Maximum = 32767.0!
        Me.txtYSubTickLen.Minimum = -32767.0!
        Me.txtYSubTickLen.Name = "txtYSubTickLen"
        Me.txtYSubTickLen.Size = New System.Drawing.Size(80, 20)
        Me.txtYSubTickLen.SmallChange = 1.0!
        Me.txtYSubTickLen.SpinDisabled = False
        Me.txtYSubTickLen.TabIndex = 14
        Me.txtYSubTickLen.Text = "5"
        Me.txtYSubTickLen.ToolTipString = ""
        '
        'txtYSubTick
        '
        Me.txtYSubTick.DisableAutoSelect = False
        Me.txtYSubTick.DisableF2Edit = False
        Me.txtYSubTick.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYSubTick.HandleReturn = False
        Me.txtYSubTick.Location = New System.Drawing.Point(132, 140)
        Me.txtYSubTick.Name = "txtYSubTick"
        Me.txtYSubTick.Size = New System.Drawing.Size(100, 20)
        Me.txtYSubTick.TabIndex = 12
        Me.txtYSubTick.Text = "10"
        '
        'txtYTickLen
        '
        Me.txtYTickLen.DisableF2Edit = False
        Me.txtYTickLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYTickLen.Location = New System.Drawing.Point(132, 116)
        Me.txtYTickLen.Maximum = 32767.0!
        Me.txtYTickLen.Minimum = -32767.0!
        Me.txtYTickLen.Name = "txtYTickLen"
        Me.txtYTickLen.Size = New System.Drawing.Size(80, 20)
        Me.txtYTickLen.SmallChange = 1.0!
        Me.txtYTickLen.SpinDisabled = False
        Me.txtYTickLen.TabIndex = 9
        Me.txtYTickLen.Text = "10"
        Me.txtYTickLen.ToolTipString = ""
        '
        'txtYTick
        '
        Me.txtYTick.DisableAutoSelect = False
        Me.txtYTick.DisableF2Edit = False
        Me.txtYTick.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYTick.HandleReturn = False
        Me.txtYTick.Location = New System.Drawing.Point(132, 92)
        Me.txtYTick.Name = "txtYTick"
        Me.txtYTick.Size = New System.Drawing.Size(100, 20)
        Me.txtYTick.TabIndex = 7
        Me.txtYTick.Text = "50"
        '
        'txtYTickOrg
        '
        Me.txtYTickOrg.DisableAutoSelect = False
        Me.txtYTickOrg.DisableF2Edit = False
        Me.txtYTickOrg.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYTickOrg.HandleReturn = False
        Me.txtYTickOrg.Location = New System.Drawing.Point(132, 68)
        Me.txtYTickOrg.Name = "txtYTickOrg"
        Me.txtYTickOrg.Size = New System.Drawing.Size(100, 20)
        Me.txtYTickOrg.TabIndex = 5
        Me.txtYTickOrg.Text = "0"
        '
        'chkYTickStr
        '
        Me.chkYTickStr.AutoSize = True
        Me.chkYTickStr.Location = New System.Drawing.Point(132, 240)
        Me.chkYTickStr.Name = "chkYTickStr"
        Me.chkYTickStr.Size = New System.Drawing.Size(99, 17)
        Me.chkYTickStr.TabIndex = 21
        Me.chkYTickStr.Text = "目盛り文字列"
        Me.chkYTickStr.UseVisualStyleBackColor = True
        '
        'chkYLog
        '
        Me.chkYLog.AutoSize = True
        Me.chkYLog.Location = New System.Drawing.Point(12, 240)
        Me.chkYLog.Name = "chkYLog"
        Me.chkYLog.Size = New System.Drawing.Size(86, 17)
        Me.chkYLog.TabIndex = 20
        Me.chkYLog.Text = "対数目盛り"
        Me.chkYLog.UseVisualStyleBackColor = True
        '
        'cmbYStrFormat
        '
        Me.cmbYStrFormat.FormattingEnabled = True
        Me.cmbYStrFormat.Location = New System.Drawing.Point(132, 212)
        Me.cmbYStrFormat.Name = "cmbYStrFormat"
        Me.cmbYStrFormat.Size = New System.Drawing.Size(100, 21)
        Me.cmbYStrFormat.TabIndex = 19
        Me.cmbYStrFormat.Text = "なし"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 216)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(86, 13)
        Me.Label19.TabIndex = 18
        Me.Label19.Text = "文字列の書式:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 192)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(115, 13)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "軸と文字列との距離:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 168)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(116, 13)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "補助目盛り線の長さ:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 144)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 13)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "補助目盛り間隔:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 120)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(90, 13)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "目盛り線の長さ:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 96)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 13)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "目盛り間隔:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "目盛り原点:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(49, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "最大値:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "最小値:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 280)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(52, 13)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "種類(&K):"
        '
        'optType_0
        '
        Me.optType_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_0.Location = New System.Drawing.Point(8, 296)
        Me.optType_0.Name = "optType_0"
        Me.optType_0.Size = New System.Drawing.Size(53, 53)
        Me.optType_0.TabIndex = 3
        Me.optType_0.UseVisualStyleBackColor = True
        '
        'optType_1
        '
        Me.optType_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.optType_1.Location = New System.Drawing.Point(68, 296)
        Me.optType_1.Name = "optType_1"
        Me.optType_1.Size = New System.Drawing.Size(53, 53)
        Me.optType_1.TabIndex = 4
        Me.optType_1.UseVisualStyleBackColor = True
        '
        'optType_8
        '
        Me.optType_8.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_8.Location = New System.Drawing.Point(128, 296)
        Me.optType_8.Name = "optType_8"
        Me.optType_8.Size = New System.Drawing.Size(53, 53)
        Me.optType_8.TabIndex = 5
        Me.optType_8.UseVisualStyleBackColor = True
        '
        'optType_9
        '
        Me.optType_9.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_9.Location = New System.Drawing.Point(188, 296)
        Me.optType_9.Name = "optType_9"
        Me.optType_9.Size = New System.Drawing.Size(53, 53)
        Me.optType_9.TabIndex = 6
        Me.optType_9.UseVisualStyleBackColor = True
        '
        'optType_2
        '
        Me.optType_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_2.Location = New System.Drawing.Point(248, 296)
        Me.optType_2.Name = "optType_2"
        Me.optType_2.Size = New System.Drawing.Size(53, 53)
        Me.optType_2.TabIndex = 7
        Me.optType_2.UseVisualStyleBackColor = True
        '
        'optType_3
        '
        Me.optType_3.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_3.Location = New System.Drawing.Point(308, 296)
        Me.optType_3.Name = "optType_3"
        Me.optType_3.Size = New System.Drawing.Size(53, 53)
        Me.optType_3.TabIndex = 8
        Me.optType_3.UseVisualStyleBackColor = True
        '
        'optType_4
        '
        Me.optType_4.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_4.Location = New System.Drawing.Point(8, 356)
        Me.optType_4.Name = "optType_4"
        Me.optType_4.Size = New System.Drawing.Size(53, 53)
        Me.optType_4.TabIndex = 9
        Me.optType_4.UseVisualStyleBackColor = True
        '
        'optType_5
        '
        Me.optType_5.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_5.Location = New System.Drawing.Point(68, 356)
        Me.optType_5.Name = "optType_5"
        Me.optType_5.Size = New System.Drawing.Size(53, 53)
        Me.optType_5.TabIndex = 10
        Me.optType_5.UseVisualStyleBackColor = True
        '
        'optType_6
        '
        Me.optType_6.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_6.Location = New System.Drawing.Point(129, 356)
        Me.optType_6.Name = "optType_6"
        Me.optType_6.Size = New System.Drawing.Size(53, 53)
        Me.optType_6.TabIndex = 11
        Me.optType_6.UseVisualStyleBackColor = True
        '
        'optType_7
        '
        Me.optType_7.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_7.Location = New System.Drawing.Point(189, 356)
        Me.optType_7.Name = "optType_7"
        Me.optType_7.Size = New System.Drawing.Size(53, 53)
        Me.optType_7.TabIndex = 12
        Me.optType_7.UseVisualStyleBackColor = True
        '
        'optType_10
        '
        Me.optType_10.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_10.Location = New System.Drawing.Point(248, 356)
        Me.optType_10.Name = "optType_10"
        Me.optType_10.Size = New System.Drawing.Size(53, 53)
        Me.optType_10.TabIndex = 13
        Me.optType_10.UseVisualStyleBackColor = True
        '
        'optType_11
        '
        Me.optType_11.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_11.Location = New System.Drawing.Point(308, 356)
        Me.optType_11.Name = "optType_11"
        Me.optType_11.Size = New System.Drawing.Size(53, 53)
        Me.optType_11.TabIndex = 14
        Me.optType_11.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(384, 284)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(98, 13)
        Me.Label22.TabIndex = 15
        Me.Label22.Text = "主軸線の太さ(&A):"
        '
        'txtAxisWidth
        '
        Me.txtAxisWidth.FormattingEnabled = True
        Me.txtAxisWidth.Location = New System.Drawing.Point(533, 280)
        Me.txtAxisWidth.Name = "txtAxisWidth"
        Me.txtAxisWidth.Size = New System.Drawing.Size(79, 21)
        Me.txtAxisWidth.TabIndex = 16
        Me.txtAxisWidth.Text = "2"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(384, 310)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(108, 13)
        Me.Label23.TabIndex = 17
        Me.Label23.Text = "グリッド線の太さ(&G):"
        '
        'txtTickWidth
        '
        Me.txtTickWidth.FormattingEnabled = True
        Me.txtTickWidth.Location = New System.Drawing.Point(533, 306)
        Me.txtTickWidth.Name = "txtTickWidth"
        Me.txtTickWidth.Size = New System.Drawing.Size(79, 21)
        Me.txtTickWidth.TabIndex = 18
        Me.txtTickWidth.Text = "0.5"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(512, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(512, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOption
        '
        Me.cmdOption.Location = New System.Drawing.Point(512, 86)
        Me.cmdOption.Name = "cmdOption"
        Me.cmdOption.Size = New System.Drawing.Size(100, 24)
        Me.cmdOption.TabIndex = 24
        Me.cmdOption.Text = "オプション(&O)"
        Me.cmdOption.UseVisualStyleBackColor = True
        '
        'PopupMenuOption
        '
        Me.PopupMenuOption.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuOption_1, Me.PopupMenuOption_2, Me.PopupMenuOption_3, Me.PopupMenuOption_4, Me.PopupMenuOption_5, Me.ToolStripSeparator1, Me.PopupMenuOption_7})
        Me.PopupMenuOption.Name = "PopupMenuOption"
        Me.PopupMenuOption.Size = New System.Drawing.Size(327, 142)
        '
        'PopupMenuOption_1
        '
        Me.PopupMenuOption_1.Image = CType(resources.GetObject("PopupMenuOption_1.Image"), System.Drawing.Image)
        Me.PopupMenuOption_1.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuOption_1.Name = "PopupMenuOption_1"
        Me.PopupMenuOption_1.Size = New System.Drawing.Size(326, 22)
        Me.PopupMenuOption_1.Text = "座標軸上にファイルから直線データを読み込み(&L)"
        '
        'PopupMenuOption_2
        '
        Me.PopupMenuOption_2.Image = CType(resources.GetObject("PopupMenuOption_2.Image"), System.Drawing.Image)
        Me.PopupMenuOption_2.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuOption_2.Name = "PopupMenuOption_2"
        Me.PopupMenuOption_2.Size = New System.Drawing.Size(326, 22)
        Me.PopupMenuOption_2.Text = "座標軸上にクリップボードから直線データを貼り付け(&P)"
        '
        'PopupMenuOption_3
        '
        Me.PopupMenuOption_3.Image = My.Resources.menu_link
        Me.PopupMenuOption_3.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuOption_3.Name = "PopupMenuOption_3"
        Me.PopupMenuOption_3.Size = New System.Drawing.Size(326, 22)
        Me.PopupMenuOption_3.Text = "座標軸上にテーブルから直線データをリンク貼り付け(&K)"
        '
        'PopupMenuOption_4
        '
        Me.PopupMenuOption_4.Image = CType(resources.GetObject("PopupMenuOption_4.Image"), System.Drawing.Image)
        Me.PopupMenuOption_4.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuOption_4.Name = "PopupMenuOption_4"
        Me.PopupMenuOption_4.Size = New System.Drawing.Size(326, 22)
        Me.PopupMenuOption_4.Text = "座標軸上に関数 y=f(x) を描画(&X)"
        '
        'PopupMenuOption_5
        '
        Me.PopupMenuOption_5.Image = CType(resources.GetObject("PopupMenuOption_5.Image"), System.Drawing.Image)
        Me.PopupMenuOption_5.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuOption_5.Name = "PopupMenuOption_5"
        Me.PopupMenuOption_5.Size = New System.Drawing.Size(326, 22)
        Me.PopupMenuOption_5.Text = "座標軸上に関数 x=f(t),y=g(t) を描画(&T)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(323, 6)
        '
        'PopupMenuOption_7
        '
        Me.PopupMenuOption_7.Name = "PopupMenuOption_7"
        Me.PopupMenuOption_7.Size = New System.Drawing.Size(326, 22)
        Me.PopupMenuOption_7.Text = "X軸とY軸の交換(&E)"
        '
        'chkGridColor
        '
        Me.chkGridColor.AutoSize = True
        Me.chkGridColor.Location = New System.Drawing.Point(387, 336)
        Me.chkGridColor.Name = "chkGridColor"
        Me.chkGridColor.Size = New System.Drawing.Size(115, 17)
        Me.chkGridColor.TabIndex = 20
        Me.chkGridColor.Text = "グリッド線の色(&C)"
        Me.ToolTip1.SetToolTip(Me.chkGridColor, "グリッド線に主軸線と別の色を適用します。")
        Me.chkGridColor.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(512, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 23
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chk2ndYAxis
        '
        Me.chk2ndYAxis.AutoSize = True
        Me.chk2ndYAxis.Location = New System.Drawing.Point(387, 362)
        Me.chk2ndYAxis.Name = "chk2ndYAxis"
        Me.chk2ndYAxis.Size = New System.Drawing.Size(135, 17)
        Me.chk2ndYAxis.TabIndex = 25
        Me.chk2ndYAxis.Text = "Y軸を右側に表示(&R)"
        Me.ToolTip1.SetToolTip(Me.chk2ndYAxis, "Y軸をグラフ領域の右側に表示します。")
        Me.chk2ndYAxis.UseVisualStyleBackColor = True
        '
        'chk3DAxis
        '
        Me.chk3DAxis.AutoSize = True
        Me.chk3DAxis.Location = New System.Drawing.Point(387, 388)
        Me.chk3DAxis.Name = "chk3DAxis"
        Me.chk3DAxis.Size = New System.Drawing.Size(94, 17)
        Me.chk3DAxis.TabIndex = 26
        Me.chk3DAxis.Text = "立体表示(&T)"
        Me.ToolTip1.SetToolTip(Me.chk3DAxis, "立体棒グラフのための背景座標軸を表示します。")
        Me.chk3DAxis.UseVisualStyleBackColor = True
        '
        'cmd3DAxis
        '
        Me.cmd3DAxis.Location = New System.Drawing.Point(533, 384)
        Me.cmd3DAxis.Name = "cmd3DAxis"
        Me.cmd3DAxis.Size = New System.Drawing.Size(79, 24)
        Me.cmd3DAxis.TabIndex = 27
        Me.cmd3DAxis.Text = "設定..."
        Me.ToolTip1.SetToolTip(Me.cmd3DAxis, "立体表示のパラメーターを設定します。")
        Me.cmd3DAxis.UseVisualStyleBackColor = True
        '
        'colGridColor
        '
        Me.colGridColor.Color = 0
        Me.colGridColor.Color2 = 0
        Me.colGridColor.DefaultColor = System.Drawing.Color.Black
        Me.colGridColor.DisableTransparent = True
        Me.colGridColor.Location = New System.Drawing.Point(533, 332)
        Me.colGridColor.Name = "colGridColor"
        Me.colGridColor.Size = New System.Drawing.Size(79, 21)
        Me.colGridColor.TabIndex = 19
        Me.colGridColor.ToolTipString = ""
        Me.colGridColor.Transparent = False
        '
        'txtXTickLen
        '
        Me.txtXTickLen.DisableF2Edit = False
        Me.txtXTickLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXTickLen.Location = New System.Drawing.Point(140, 124)
        Me.txtXTickLen.Maximum = 32767.0!
        Me.txtXTickLen.Minimum = -32767.0!
        Me.txtXTickLen.Name = "txtXTickLen"
        Me.txtXTickLen.Size = New System.Drawing.Size(80, 20)
        Me.txtXTickLen.SmallChange = 1.0!
        Me.txtXTickLen.SpinDisabled = False
        Me.txtXTickLen.TabIndex = 9
        Me.txtXTickLen.Text = "10"
        Me.txtXTickLen.ToolTipString = ""
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(512, 112)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(100, 24)
        Me.cmdFont.TabIndex = 25
        Me.cmdFont.Text = "フォント(&F)..."
        Me.ToolTip1.SetToolTip(Me.cmdFont, "目盛り文字列のフォントを設定します。")
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'frmAxis
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(622, 417)
        Me.Controls.Add(Me.cmdFont)
        Me.Controls.Add(Me.cmd3DAxis)
        Me.Controls.Add(Me.chk3DAxis)
        Me.Controls.Add(Me.chk2ndYAxis)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOption)
        Me.Controls.Add(Me.chkGridColor)
        Me.Controls.Add(Me.colGridColor)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtXTickLen)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txtTickWidth)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.txtAxisWidth)
        Me.Controls.Add(Me.optType_11)
        Me.Controls.Add(Me.optType_10)
        Me.Controls.Add(Me.optType_5)
        Me.Controls.Add(Me.optType_4)
        Me.Controls.Add(Me.optType_3)
        Me.Controls.Add(Me.optType_7)
        Me.Controls.Add(Me.optType_6)
        Me.Controls.Add(Me.optType_2)
        Me.Controls.Add(Me.optType_9)
        Me.Controls.Add(Me.optType_8)
        Me.Controls.Add(Me.optType_1)
        Me.Controls.Add(Me.optType_0)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAxis"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "座標軸の設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.PopupMenuOption.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
