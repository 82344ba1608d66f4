<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOutSize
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblOrgSize = New System.Windows.Forms.Label()
        Me.optMode_0 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optMode_1 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkKeepRatio = New System.Windows.Forms.CheckBox()
        Me.cmbDPI = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optUnit_2 = New System.Windows.Forms.RadioButton()
        Me.optUnit_1 = New System.Windows.Forms.RadioButton()
        Me.optUnit_0 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.chkAntiAlias = New System.Windows.Forms.CheckBox()
        Me.txtHeight = New MetafileComposer.XText()
        Me.txtWidth = New MetafileComposer.XText()
        Me.txtFactor = New MetafileComposer.XText()
        Me.chkOrgColor = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "元のサイズ:"
        '
        'lblOrgSize
        '
        Me.lblOrgSize.AutoSize = True
        Me.lblOrgSize.Location = New System.Drawing.Point(88, 8)
        Me.lblOrgSize.Name = "lblOrgSize"
        Me.lblOrgSize.Size = New System.Drawing.Size(62, 13)
        Me.lblOrgSize.TabIndex = 1
        Me.lblOrgSize.Text = "100×100"
        '
        'optMode_0
        '
        Me.optMode_0.AutoSize = True
        Me.optMode_0.Checked = True
        Me.optMode_0.Location = New System.Drawing.Point(8, 32)
        Me.optMode_0.Name = "optMode_0"
        Me.optMode_0.Size = New System.Drawing.Size(128, 17)
        Me.optMode_0.TabIndex = 2
        Me.optMode_0.TabStop = True
        Me.optMode_0.Text = "出力倍率を指定(&F)"
        Me.optMode_0.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(128, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "倍"
        '
        'optMode_1
        '
        Me.optMode_1.AutoSize = True
        Me.optMode_1.Location = New System.Drawing.Point(8, 96)
        Me.optMode_1.Name = "optMode_1"
        Me.optMode_1.Size = New System.Drawing.Size(134, 17)
        Me.optMode_1.TabIndex = 5
        Me.optMode_1.Text = "出力サイズを指定(&S)"
        Me.optMode_1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "横サイズ(&W):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "縦サイズ(&H):"
        '
        'chkKeepRatio
        '
        Me.chkKeepRatio.AutoSize = True
        Me.chkKeepRatio.Checked = True
        Me.chkKeepRatio.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKeepRatio.Location = New System.Drawing.Point(24, 172)
        Me.chkKeepRatio.Name = "chkKeepRatio"
        Me.chkKeepRatio.Size = New System.Drawing.Size(114, 17)
        Me.chkKeepRatio.TabIndex = 10
        Me.chkKeepRatio.Text = "縦横比を保つ(&R)"
        Me.chkKeepRatio.UseVisualStyleBackColor = True
        '
        'cmbDPI
        '
        Me.cmbDPI.FormattingEnabled = True
        Me.cmbDPI.Location = New System.Drawing.Point(8, 197)
        Me.cmbDPI.Name = "cmbDPI"
        Me.cmbDPI.Size = New System.Drawing.Size(100, 21)
        Me.cmbDPI.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(116, 200)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "DPI"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optUnit_2)
        Me.GroupBox1.Controls.Add(Me.optUnit_1)
        Me.GroupBox1.Controls.Add(Me.optUnit_0)
        Me.GroupBox1.Location = New System.Drawing.Point(212, 100)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(100, 101)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "単位(&U):"
        '
        'optUnit_2
        '
        Me.optUnit_2.AutoSize = True
        Me.optUnit_2.Location = New System.Drawing.Point(8, 68)
        Me.optUnit_2.Name = "optUnit_2"
        Me.optUnit_2.Size = New System.Drawing.Size(42, 17)
        Me.optUnit_2.TabIndex = 2
        Me.optUnit_2.Text = "cm"
        Me.optUnit_2.UseVisualStyleBackColor = True
        '
        'optUnit_1
        '
        Me.optUnit_1.AutoSize = True
        Me.optUnit_1.Location = New System.Drawing.Point(8, 44)
        Me.optUnit_1.Name = "optUnit_1"
        Me.optUnit_1.Size = New System.Drawing.Size(54, 17)
        Me.optUnit_1.TabIndex = 1
        Me.optUnit_1.Text = "インチ"
        Me.optUnit_1.UseVisualStyleBackColor = True
        '
        'optUnit_0
        '
        Me.optUnit_0.AutoSize = True
        Me.optUnit_0.Checked = True
        Me.optUnit_0.Location = New System.Drawing.Point(8, 20)
        Me.optUnit_0.Name = "optUnit_0"
        Me.optUnit_0.Size = New System.Drawing.Size(66, 17)
        Me.optUnit_0.TabIndex = 0
        Me.optUnit_0.TabStop = True
        Me.optUnit_0.Text = "ピクセル"
        Me.optUnit_0.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(212, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(212, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(212, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkAntiAlias
        '
        Me.chkAntiAlias.AutoSize = True
        Me.chkAntiAlias.Location = New System.Drawing.Point(8, 230)
        Me.chkAntiAlias.Name = "chkAntiAlias"
        Me.chkAntiAlias.Size = New System.Drawing.Size(259, 17)
        Me.chkAntiAlias.TabIndex = 17
        Me.chkAntiAlias.Text = "アンチエイリアシング（スムージング）をかける(&A)"
        Me.chkAntiAlias.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.DisableAutoSelect = False
        Me.txtHeight.DisableF2Edit = False
        Me.txtHeight.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHeight.HandleReturn = False
        Me.txtHeight.Location = New System.Drawing.Point(100, 144)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(100, 20)
        Me.txtHeight.TabIndex = 9
        Me.txtHeight.Text = "0"
        '
        'txtWidth
        '
        Me.txtWidth.DisableAutoSelect = False
        Me.txtWidth.DisableF2Edit = False
        Me.txtWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWidth.HandleReturn = False
        Me.txtWidth.Location = New System.Drawing.Point(100, 120)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(100, 20)
        Me.txtWidth.TabIndex = 7
        Me.txtWidth.Text = "0"
        '
        'txtFactor
        '
        Me.txtFactor.DisableAutoSelect = False
        Me.txtFactor.DisableF2Edit = False
        Me.txtFactor.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFactor.HandleReturn = False
        Me.txtFactor.Location = New System.Drawing.Point(24, 56)
        Me.txtFactor.Name = "txtFactor"
        Me.txtFactor.Size = New System.Drawing.Size(100, 20)
        Me.txtFactor.TabIndex = 3
        Me.txtFactor.Text = "5"
        '
        'chkOrgColor
        '
        Me.chkOrgColor.AutoSize = True
        Me.chkOrgColor.Location = New System.Drawing.Point(8, 254)
        Me.chkOrgColor.Name = "chkOrgColor"
        Me.chkOrgColor.Size = New System.Drawing.Size(212, 17)
        Me.chkOrgColor.TabIndex = 18
        Me.chkOrgColor.Text = "サイズ変更時に元の色だけを使う(&O)"
        Me.chkOrgColor.UseVisualStyleBackColor = True
        '
        'frmOutSize
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(324, 283)
        Me.Controls.Add(Me.chkOrgColor)
        Me.Controls.Add(Me.chkAntiAlias)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.txtHeight)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.txtFactor)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbDPI)
        Me.Controls.Add(Me.chkKeepRatio)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.optMode_1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.optMode_0)
        Me.Controls.Add(Me.lblOrgSize)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOutSize"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "出力サイズの設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblOrgSize As System.Windows.Forms.Label
    Friend WithEvents optMode_0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optMode_1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkKeepRatio As System.Windows.Forms.CheckBox
    Friend WithEvents cmbDPI As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optUnit_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optUnit_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optUnit_0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtFactor As XText
    Friend WithEvents txtWidth As XText
    Friend WithEvents txtHeight As XText
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents chkAntiAlias As System.Windows.Forms.CheckBox
    Friend WithEvents chkOrgColor As System.Windows.Forms.CheckBox

End Class
