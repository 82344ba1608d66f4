<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrint))
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbOrientation = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbPaperSize = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbDivision = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbHAlign = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbVAlign = New System.Windows.Forms.ComboBox()
        Me.chkBackground = New System.Windows.Forms.CheckBox()
        Me.chkAllPresentation = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPages = New MetafileComposer.XText()
        Me.optPages_4 = New System.Windows.Forms.RadioButton()
        Me.optPages_3 = New System.Windows.Forms.RadioButton()
        Me.optPages_2 = New System.Windows.Forms.RadioButton()
        Me.optPages_1 = New System.Windows.Forms.RadioButton()
        Me.optPages_0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtVertMargin = New MetafileComposer.XText()
        Me.txtHorzMargin = New MetafileComposer.XText()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtBottomMargin = New MetafileComposer.XText()
        Me.txtRightMargin = New MetafileComposer.XText()
        Me.txtTopMargin = New MetafileComposer.XText()
        Me.txtLeftMargin = New MetafileComposer.XText()
        Me.chkEqMargin = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtWidth = New MetafileComposer.XText()
        Me.optWidth_1 = New System.Windows.Forms.RadioButton()
        Me.optWidth_0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtHeight = New MetafileComposer.XText()
        Me.optHeight_1 = New System.Windows.Forms.RadioButton()
        Me.optHeight_0 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkPrintFine = New System.Windows.Forms.CheckBox()
        Me.txtCopies = New MetafileComposer.SpinButton()
        Me.chkFrame = New System.Windows.Forms.CheckBox()
        Me.cmdFrame = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "プリンタ(&P):"
        '
        'Combo1
        '
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.FormattingEnabled = True
        Me.Combo1.Location = New System.Drawing.Point(92, 8)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(324, 21)
        Me.Combo1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "印刷方向(&O):"
        '
        'cmbOrientation
        '
        Me.cmbOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrientation.FormattingEnabled = True
        Me.cmbOrientation.Location = New System.Drawing.Point(92, 32)
        Me.cmbOrientation.Name = "cmbOrientation"
        Me.cmbOrientation.Size = New System.Drawing.Size(112, 21)
        Me.cmbOrientation.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "印刷部数(&C):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "用紙サイズ(&Z):"
        '
        'cmbPaperSize
        '
        Me.cmbPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperSize.FormattingEnabled = True
        Me.cmbPaperSize.Location = New System.Drawing.Point(92, 56)
        Me.cmbPaperSize.Name = "cmbPaperSize"
        Me.cmbPaperSize.Size = New System.Drawing.Size(324, 21)
        Me.cmbPaperSize.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "分割数(&D):"
        '
        'cmbDivision
        '
        Me.cmbDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDivision.FormattingEnabled = True
        Me.cmbDivision.Location = New System.Drawing.Point(92, 80)
        Me.cmbDivision.Name = "cmbDivision"
        Me.cmbDivision.Size = New System.Drawing.Size(324, 21)
        Me.cmbDivision.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "水平配置(&I):"
        '
        'cmbHAlign
        '
        Me.cmbHAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHAlign.FormattingEnabled = True
        Me.cmbHAlign.Location = New System.Drawing.Point(92, 104)
        Me.cmbHAlign.Name = "cmbHAlign"
        Me.cmbHAlign.Size = New System.Drawing.Size(112, 21)
        Me.cmbHAlign.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(220, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "垂直配置(&V):"
        '
        'cmbVAlign
        '
        Me.cmbVAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVAlign.FormattingEnabled = True
        Me.cmbVAlign.Location = New System.Drawing.Point(304, 104)
        Me.cmbVAlign.Name = "cmbVAlign"
        Me.cmbVAlign.Size = New System.Drawing.Size(112, 21)
        Me.cmbVAlign.TabIndex = 13
        '
        'chkBackground
        '
        Me.chkBackground.AutoSize = True
        Me.chkBackground.Location = New System.Drawing.Point(8, 132)
        Me.chkBackground.Name = "chkBackground"
        Me.chkBackground.Size = New System.Drawing.Size(138, 17)
        Me.chkBackground.TabIndex = 14
        Me.chkBackground.Text = "背景色を出力する(&B)"
        Me.chkBackground.UseVisualStyleBackColor = True
        '
        'chkAllPresentation
        '
        Me.chkAllPresentation.AutoSize = True
        Me.chkAllPresentation.Location = New System.Drawing.Point(8, 152)
        Me.chkAllPresentation.Name = "chkAllPresentation"
        Me.chkAllPresentation.Size = New System.Drawing.Size(342, 17)
        Me.chkAllPresentation.TabIndex = 16
        Me.chkAllPresentation.Text = "プレゼンテーションのすべての状態を別ページとして印刷する(&A)"
        Me.chkAllPresentation.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPages)
        Me.GroupBox1.Controls.Add(Me.optPages_4)
        Me.GroupBox1.Controls.Add(Me.optPages_3)
        Me.GroupBox1.Controls.Add(Me.optPages_2)
        Me.GroupBox1.Controls.Add(Me.optPages_1)
        Me.GroupBox1.Controls.Add(Me.optPages_0)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 196)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 71)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "印刷範囲(&G):"
        '
        'txtPages
        '
        Me.txtPages.DisableAutoSelect = False
        Me.txtPages.DisableF2Edit = False
        Me.txtPages.Enabled = False
        Me.txtPages.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPages.HandleReturn = False
        Me.txtPages.Location = New System.Drawing.Point(284, 20)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(112, 20)
        Me.txtPages.TabIndex = 3
        '
        'optPages_4
        '
        Me.optPages_4.AutoSize = True
        Me.optPages_4.Location = New System.Drawing.Point(212, 44)
        Me.optPages_4.Name = "optPages_4"
        Me.optPages_4.Size = New System.Drawing.Size(158, 17)
        Me.optPages_4.TabIndex = 5
        Me.optPages_4.Text = "現在のページの指定領域"
        Me.optPages_4.UseVisualStyleBackColor = True
        '
        'optPages_3
        '
        Me.optPages_3.AutoSize = True
        Me.optPages_3.Location = New System.Drawing.Point(12, 44)
        Me.optPages_3.Name = "optPages_3"
        Me.optPages_3.Size = New System.Drawing.Size(189, 17)
        Me.optPages_3.TabIndex = 4
        Me.optPages_3.Text = "現在のページの選択オブジェクト"
        Me.optPages_3.UseVisualStyleBackColor = True
        '
        'optPages_2
        '
        Me.optPages_2.AutoSize = True
        Me.optPages_2.Location = New System.Drawing.Point(196, 20)
        Me.optPages_2.Name = "optPages_2"
        Me.optPages_2.Size = New System.Drawing.Size(87, 17)
        Me.optPages_2.TabIndex = 2
        Me.optPages_2.Text = "ページ指定:"
        Me.optPages_2.UseVisualStyleBackColor = True
        '
        'optPages_1
        '
        Me.optPages_1.AutoSize = True
        Me.optPages_1.Location = New System.Drawing.Point(92, 20)
        Me.optPages_1.Name = "optPages_1"
        Me.optPages_1.Size = New System.Drawing.Size(95, 17)
        Me.optPages_1.TabIndex = 1
        Me.optPages_1.Text = "現在のページ"
        Me.optPages_1.UseVisualStyleBackColor = True
        '
        'optPages_0
        '
        Me.optPages_0.AutoSize = True
        Me.optPages_0.Checked = True
        Me.optPages_0.Location = New System.Drawing.Point(12, 20)
        Me.optPages_0.Name = "optPages_0"
        Me.optPages_0.Size = New System.Drawing.Size(71, 17)
        Me.optPages_0.TabIndex = 0
        Me.optPages_0.TabStop = True
        Me.optPages_0.Text = "全ページ"
        Me.optPages_0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtVertMargin)
        Me.GroupBox2.Controls.Add(Me.txtHorzMargin)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtBottomMargin)
        Me.GroupBox2.Controls.Add(Me.txtRightMargin)
        Me.GroupBox2.Controls.Add(Me.txtTopMargin)
        Me.GroupBox2.Controls.Add(Me.txtLeftMargin)
        Me.GroupBox2.Controls.Add(Me.chkEqMargin)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 273)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(408, 96)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "余白(&M): [cm]"
        '
        'txtVertMargin
        '
        Me.txtVertMargin.DisableAutoSelect = False
        Me.txtVertMargin.DisableF2Edit = False
        Me.txtVertMargin.Enabled = False
        Me.txtVertMargin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVertMargin.HandleReturn = False
        Me.txtVertMargin.Location = New System.Drawing.Point(332, 68)
        Me.txtVertMargin.Name = "txtVertMargin"
        Me.txtVertMargin.Size = New System.Drawing.Size(64, 20)
        Me.txtVertMargin.TabIndex = 8
        Me.txtVertMargin.Text = "1.0"
        '
        'txtHorzMargin
        '
        Me.txtHorzMargin.DisableAutoSelect = False
        Me.txtHorzMargin.DisableF2Edit = False
        Me.txtHorzMargin.Enabled = False
        Me.txtHorzMargin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHorzMargin.HandleReturn = False
        Me.txtHorzMargin.Location = New System.Drawing.Point(132, 68)
        Me.txtHorzMargin.Name = "txtHorzMargin"
        Me.txtHorzMargin.Size = New System.Drawing.Size(64, 20)
        Me.txtHorzMargin.TabIndex = 8
        Me.txtHorzMargin.Text = "1.0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(208, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(112, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "分割印刷の縦間隔:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 13)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "分割印刷の横間隔:"
        '
        'txtBottomMargin
        '
        Me.txtBottomMargin.DisableAutoSelect = False
        Me.txtBottomMargin.DisableF2Edit = False
        Me.txtBottomMargin.Enabled = False
        Me.txtBottomMargin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBottomMargin.HandleReturn = False
        Me.txtBottomMargin.Location = New System.Drawing.Point(332, 20)
        Me.txtBottomMargin.Name = "txtBottomMargin"
        Me.txtBottomMargin.Size = New System.Drawing.Size(64, 20)
        Me.txtBottomMargin.TabIndex = 7
        Me.txtBottomMargin.Text = "1.0"
        '
        'txtRightMargin
        '
        Me.txtRightMargin.DisableAutoSelect = False
        Me.txtRightMargin.DisableF2Edit = False
        Me.txtRightMargin.Enabled = False
        Me.txtRightMargin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRightMargin.HandleReturn = False
        Me.txtRightMargin.Location = New System.Drawing.Point(232, 20)
        Me.txtRightMargin.Name = "txtRightMargin"
        Me.txtRightMargin.Size = New System.Drawing.Size(64, 20)
        Me.txtRightMargin.TabIndex = 5
        Me.txtRightMargin.Text = "1.0"
        '
        'txtTopMargin
        '
        Me.txtTopMargin.DisableAutoSelect = False
        Me.txtTopMargin.DisableF2Edit = False
        Me.txtTopMargin.Enabled = False
        Me.txtTopMargin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTopMargin.HandleReturn = False
        Me.txtTopMargin.Location = New System.Drawing.Point(132, 20)
        Me.txtTopMargin.Name = "txtTopMargin"
        Me.txtTopMargin.Size = New System.Drawing.Size(64, 20)
        Me.txtTopMargin.TabIndex = 3
        Me.txtTopMargin.Text = "1.0"
        '
        'txtLeftMargin
        '
        Me.txtLeftMargin.DisableAutoSelect = False
        Me.txtLeftMargin.DisableF2Edit = False
        Me.txtLeftMargin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLeftMargin.HandleReturn = False
        Me.txtLeftMargin.Location = New System.Drawing.Point(32, 20)
        Me.txtLeftMargin.Name = "txtLeftMargin"
        Me.txtLeftMargin.Size = New System.Drawing.Size(64, 20)
        Me.txtLeftMargin.TabIndex = 1
        Me.txtLeftMargin.Text = "1.0"
        '
        'chkEqMargin
        '
        Me.chkEqMargin.AutoSize = True
        Me.chkEqMargin.Checked = True
        Me.chkEqMargin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEqMargin.Location = New System.Drawing.Point(12, 44)
        Me.chkEqMargin.Name = "chkEqMargin"
        Me.chkEqMargin.Size = New System.Drawing.Size(187, 17)
        Me.chkEqMargin.TabIndex = 8
        Me.chkEqMargin.Text = "上下左右に同じ余白を適用(&E)"
        Me.chkEqMargin.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(308, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(23, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "下:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(208, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(23, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "右:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(108, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "上:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "左:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtWidth)
        Me.GroupBox3.Controls.Add(Me.optWidth_1)
        Me.GroupBox3.Controls.Add(Me.optWidth_0)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 375)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 52)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "印刷横幅(&W): [cm]"
        '
        'txtWidth
        '
        Me.txtWidth.DisableAutoSelect = False
        Me.txtWidth.DisableF2Edit = False
        Me.txtWidth.Enabled = False
        Me.txtWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWidth.HandleReturn = False
        Me.txtWidth.Location = New System.Drawing.Point(124, 22)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(64, 20)
        Me.txtWidth.TabIndex = 2
        '
        'optWidth_1
        '
        Me.optWidth_1.AutoSize = True
        Me.optWidth_1.Location = New System.Drawing.Point(68, 24)
        Me.optWidth_1.Name = "optWidth_1"
        Me.optWidth_1.Size = New System.Drawing.Size(54, 17)
        Me.optWidth_1.TabIndex = 1
        Me.optWidth_1.Text = "指定:"
        Me.optWidth_1.UseVisualStyleBackColor = True
        '
        'optWidth_0
        '
        Me.optWidth_0.AutoSize = True
        Me.optWidth_0.Checked = True
        Me.optWidth_0.Location = New System.Drawing.Point(12, 24)
        Me.optWidth_0.Name = "optWidth_0"
        Me.optWidth_0.Size = New System.Drawing.Size(51, 17)
        Me.optWidth_0.TabIndex = 0
        Me.optWidth_0.TabStop = True
        Me.optWidth_0.Text = "自動"
        Me.optWidth_0.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtHeight)
        Me.GroupBox4.Controls.Add(Me.optHeight_1)
        Me.GroupBox4.Controls.Add(Me.optHeight_0)
        Me.GroupBox4.Location = New System.Drawing.Point(216, 375)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 52)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "印刷高さ(&H): [cm]"
        '
        'txtHeight
        '
        Me.txtHeight.DisableAutoSelect = False
        Me.txtHeight.DisableF2Edit = False
        Me.txtHeight.Enabled = False
        Me.txtHeight.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHeight.HandleReturn = False
        Me.txtHeight.Location = New System.Drawing.Point(124, 22)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(64, 20)
        Me.txtHeight.TabIndex = 2
        '
        'optHeight_1
        '
        Me.optHeight_1.AutoSize = True
        Me.optHeight_1.Location = New System.Drawing.Point(68, 24)
        Me.optHeight_1.Name = "optHeight_1"
        Me.optHeight_1.Size = New System.Drawing.Size(54, 17)
        Me.optHeight_1.TabIndex = 1
        Me.optHeight_1.Text = "指定:"
        Me.optHeight_1.UseVisualStyleBackColor = True
        '
        'optHeight_0
        '
        Me.optHeight_0.AutoSize = True
        Me.optHeight_0.Checked = True
        Me.optHeight_0.Location = New System.Drawing.Point(12, 24)
        Me.optHeight_0.Name = "optHeight_0"
        Me.optHeight_0.Size = New System.Drawing.Size(51, 17)
        Me.optHeight_0.TabIndex = 0
        Me.optHeight_0.TabStop = True
        Me.optHeight_0.Text = "自動"
        Me.optHeight_0.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(424, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(424, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(424, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 25
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkPrintFine
        '
        Me.chkPrintFine.AutoSize = True
        Me.chkPrintFine.Location = New System.Drawing.Point(219, 132)
        Me.chkPrintFine.Name = "chkPrintFine"
        Me.chkPrintFine.Size = New System.Drawing.Size(197, 17)
        Me.chkPrintFine.TabIndex = 15
        Me.chkPrintFine.Text = "ピクチャーを高精度で印刷する(&F)"
        Me.ToolTip1.SetToolTip(Me.chkPrintFine, "基本図形に読み込んだピクチャーを元の解像度のままで印刷します。")
        Me.chkPrintFine.UseVisualStyleBackColor = True
        '
        'txtCopies
        '
        Me.txtCopies.DisableF2Edit = False
        Me.txtCopies.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCopies.Location = New System.Drawing.Point(304, 32)
        Me.txtCopies.Maximum = 32767.0!
        Me.txtCopies.Minimum = 1.0!
        Me.txtCopies.Name = "txtCopies"
        Me.txtCopies.Size = New System.Drawing.Size(112, 20)
        Me.txtCopies.SmallChange = 1.0!
        Me.txtCopies.SpinDisabled = False
        Me.txtCopies.TabIndex = 5
        Me.txtCopies.Text = "1"
        Me.txtCopies.ToolTipString = ""
        '
        'chkFrame
        '
        Me.chkFrame.AutoSize = True
        Me.chkFrame.Location = New System.Drawing.Point(8, 173)
        Me.chkFrame.Name = "chkFrame"
        Me.chkFrame.Size = New System.Drawing.Size(159, 17)
        Me.chkFrame.TabIndex = 17
        Me.chkFrame.Text = "キャンバスに外枠を描く(&R)"
        Me.chkFrame.UseVisualStyleBackColor = True
        '
        'cmdFrame
        '
        Me.cmdFrame.Location = New System.Drawing.Point(216, 172)
        Me.cmdFrame.Name = "cmdFrame"
        Me.cmdFrame.Size = New System.Drawing.Size(100, 24)
        Me.cmdFrame.TabIndex = 18
        Me.cmdFrame.Text = "外枠の設定..."
        Me.cmdFrame.UseVisualStyleBackColor = True
        '
        'frmPrint
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(529, 437)
        Me.Controls.Add(Me.cmdFrame)
        Me.Controls.Add(Me.chkFrame)
        Me.Controls.Add(Me.chkPrintFine)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkAllPresentation)
        Me.Controls.Add(Me.chkBackground)
        Me.Controls.Add(Me.cmbVAlign)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmbHAlign)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbDivision)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbPaperSize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtCopies)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbOrientation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "印刷"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCopies As SpinButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbPaperSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbDivision As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbHAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbVAlign As System.Windows.Forms.ComboBox
    Friend WithEvents chkBackground As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllPresentation As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optPages_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optPages_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optPages_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optPages_4 As System.Windows.Forms.RadioButton
    Friend WithEvents optPages_3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkEqMargin As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optWidth_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optWidth_0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optHeight_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optHeight_0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtPages As XText
    Friend WithEvents txtBottomMargin As XText
    Friend WithEvents txtRightMargin As XText
    Friend WithEvents txtTopMargin As XText
    Friend WithEvents txtLeftMargin As XText
    Friend WithEvents txtWidth As XText
    Friend WithEvents txtHeight As XText
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkPrintFine As System.Windows.Forms.CheckBox
    Friend WithEvents txtVertMargin As XText
    Friend WithEvents txtHorzMargin As XText
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkFrame As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFrame As System.Windows.Forms.Button
End Class
