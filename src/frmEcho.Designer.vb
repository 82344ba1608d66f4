<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEcho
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEcho))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumEcho = New MetafileComposer.SpinButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkSizeMode = New System.Windows.Forms.CheckBox()
        Me.txtShiftSize = New MetafileComposer.SpinButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtShiftY = New MetafileComposer.SpinButton()
        Me.lblShiftY = New System.Windows.Forms.Label()
        Me.cmbAlignY = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtShiftX = New MetafileComposer.SpinButton()
        Me.lblShiftX = New System.Windows.Forms.Label()
        Me.cmbAlignX = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtShiftBlue = New MetafileComposer.SpinButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtShiftGreen = New MetafileComposer.SpinButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtShiftRed = New MetafileComposer.SpinButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optLineMode_3 = New System.Windows.Forms.RadioButton()
        Me.optLineMode_2 = New System.Windows.Forms.RadioButton()
        Me.optLineMode_1 = New System.Windows.Forms.RadioButton()
        Me.optLineMode_0 = New System.Windows.Forms.RadioButton()
        Me.chkBkEcho = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "エコーの個数(&N):"
        '
        'txtNumEcho
        '
        Me.txtNumEcho.DisableF2Edit = False
        Me.txtNumEcho.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumEcho.Location = New System.Drawing.Point(128, 8)
        Me.txtNumEcho.Maximum = 32767.0!
        Me.txtNumEcho.Minimum = 0.0!
        Me.txtNumEcho.Name = "txtNumEcho"
        Me.txtNumEcho.Size = New System.Drawing.Size(100, 20)
        Me.txtNumEcho.SmallChange = 1.0!
        Me.txtNumEcho.SpinDisabled = False
        Me.txtNumEcho.TabIndex = 1
        Me.txtNumEcho.Text = "10"
        Me.txtNumEcho.ToolTipString = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkSizeMode)
        Me.GroupBox1.Controls.Add(Me.txtShiftSize)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtShiftY)
        Me.GroupBox1.Controls.Add(Me.lblShiftY)
        Me.GroupBox1.Controls.Add(Me.cmbAlignY)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtShiftX)
        Me.GroupBox1.Controls.Add(Me.lblShiftX)
        Me.GroupBox1.Controls.Add(Me.cmbAlignX)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(228, 168)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "位置とサイズの設定(&S):"
        '
        'chkSizeMode
        '
        Me.chkSizeMode.AutoSize = True
        Me.chkSizeMode.Location = New System.Drawing.Point(12, 144)
        Me.chkSizeMode.Name = "chkSizeMode"
        Me.chkSizeMode.Size = New System.Drawing.Size(208, 17)
        Me.chkSizeMode.TabIndex = 10
        Me.chkSizeMode.Text = "サイズの変化をピクセル単位で指定"
        Me.chkSizeMode.UseVisualStyleBackColor = True
        '
        'txtShiftSize
        '
        Me.txtShiftSize.DisableF2Edit = False
        Me.txtShiftSize.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiftSize.Location = New System.Drawing.Point(120, 116)
        Me.txtShiftSize.Maximum = 1000.0!
        Me.txtShiftSize.Minimum = -100.0!
        Me.txtShiftSize.Name = "txtShiftSize"
        Me.txtShiftSize.Size = New System.Drawing.Size(100, 20)
        Me.txtShiftSize.SmallChange = 5.0!
        Me.txtShiftSize.SpinDisabled = False
        Me.txtShiftSize.TabIndex = 9
        Me.txtShiftSize.Text = "0"
        Me.txtShiftSize.ToolTipString = "サイズの変化幅をパーセントまたはピクセル単位で設定します。"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "サイズの変化:"
        '
        'txtShiftY
        '
        Me.txtShiftY.DisableF2Edit = False
        Me.txtShiftY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiftY.Location = New System.Drawing.Point(120, 92)
        Me.txtShiftY.Maximum = 10000.0!
        Me.txtShiftY.Minimum = -10000.0!
        Me.txtShiftY.Name = "txtShiftY"
        Me.txtShiftY.Size = New System.Drawing.Size(100, 20)
        Me.txtShiftY.SmallChange = 5.0!
        Me.txtShiftY.SpinDisabled = False
        Me.txtShiftY.TabIndex = 7
        Me.txtShiftY.Text = "10"
        Me.txtShiftY.ToolTipString = "Y方向の刻み幅をピクセル単位で設定します。"
        '
        'lblShiftY
        '
        Me.lblShiftY.AutoSize = True
        Me.lblShiftY.Location = New System.Drawing.Point(8, 96)
        Me.lblShiftY.Name = "lblShiftY"
        Me.lblShiftY.Size = New System.Drawing.Size(93, 13)
        Me.lblShiftY.TabIndex = 6
        Me.lblShiftY.Text = "Y軸方向の刻み:"
        '
        'cmbAlignY
        '
        Me.cmbAlignY.FormattingEnabled = True
        Me.cmbAlignY.Location = New System.Drawing.Point(120, 68)
        Me.cmbAlignY.Name = "cmbAlignY"
        Me.cmbAlignY.Size = New System.Drawing.Size(100, 21)
        Me.cmbAlignY.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cmbAlignY, "エコーの縦方向の配置を設定します。")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Y軸方向の配置:"
        '
        'txtShiftX
        '
        Me.txtShiftX.DisableF2Edit = False
        Me.txtShiftX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiftX.Location = New System.Drawing.Point(120, 44)
        Me.txtShiftX.Maximum = 10000.0!
        Me.txtShiftX.Minimum = -10000.0!
        Me.txtShiftX.Name = "txtShiftX"
        Me.txtShiftX.Size = New System.Drawing.Size(100, 20)
        Me.txtShiftX.SmallChange = 5.0!
        Me.txtShiftX.SpinDisabled = False
        Me.txtShiftX.TabIndex = 3
        Me.txtShiftX.Text = "10"
        Me.txtShiftX.ToolTipString = "X方向の刻み幅をピクセル単位で設定します。"
        '
        'lblShiftX
        '
        Me.lblShiftX.AutoSize = True
        Me.lblShiftX.Location = New System.Drawing.Point(8, 48)
        Me.lblShiftX.Name = "lblShiftX"
        Me.lblShiftX.Size = New System.Drawing.Size(93, 13)
        Me.lblShiftX.TabIndex = 2
        Me.lblShiftX.Text = "X軸方向の刻み:"
        '
        'cmbAlignX
        '
        Me.cmbAlignX.FormattingEnabled = True
        Me.cmbAlignX.Location = New System.Drawing.Point(120, 20)
        Me.cmbAlignX.Name = "cmbAlignX"
        Me.cmbAlignX.Size = New System.Drawing.Size(100, 21)
        Me.cmbAlignX.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cmbAlignX, "エコーの横方向の配置を設定します。")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "X軸方向の配置:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtShiftBlue)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtShiftGreen)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtShiftRed)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(251, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(228, 96)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "色変化の設定(&C):"
        '
        'txtShiftBlue
        '
        Me.txtShiftBlue.DisableF2Edit = False
        Me.txtShiftBlue.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiftBlue.Location = New System.Drawing.Point(120, 68)
        Me.txtShiftBlue.Maximum = 100.0!
        Me.txtShiftBlue.Minimum = -100.0!
        Me.txtShiftBlue.Name = "txtShiftBlue"
        Me.txtShiftBlue.Size = New System.Drawing.Size(100, 20)
        Me.txtShiftBlue.SmallChange = 5.0!
        Me.txtShiftBlue.SpinDisabled = False
        Me.txtShiftBlue.TabIndex = 5
        Me.txtShiftBlue.Text = "5"
        Me.txtShiftBlue.ToolTipString = "最大輝度を100%として青の輝度変化を設定します。"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(101, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "青の輝度変化(%):"
        '
        'txtShiftGreen
        '
        Me.txtShiftGreen.DisableF2Edit = False
        Me.txtShiftGreen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiftGreen.Location = New System.Drawing.Point(120, 44)
        Me.txtShiftGreen.Maximum = 100.0!
        Me.txtShiftGreen.Minimum = -100.0!
        Me.txtShiftGreen.Name = "txtShiftGreen"
        Me.txtShiftGreen.Size = New System.Drawing.Size(100, 20)
        Me.txtShiftGreen.SmallChange = 5.0!
        Me.txtShiftGreen.SpinDisabled = False
        Me.txtShiftGreen.TabIndex = 3
        Me.txtShiftGreen.Text = "5"
        Me.txtShiftGreen.ToolTipString = "最大輝度を100%として緑の輝度変化を設定します。"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "緑の輝度変化(%):"
        '
        'txtShiftRed
        '
        Me.txtShiftRed.DisableF2Edit = False
        Me.txtShiftRed.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiftRed.Location = New System.Drawing.Point(120, 20)
        Me.txtShiftRed.Maximum = 100.0!
        Me.txtShiftRed.Minimum = -100.0!
        Me.txtShiftRed.Name = "txtShiftRed"
        Me.txtShiftRed.Size = New System.Drawing.Size(100, 20)
        Me.txtShiftRed.SmallChange = 5.0!
        Me.txtShiftRed.SpinDisabled = False
        Me.txtShiftRed.TabIndex = 1
        Me.txtShiftRed.Text = "5"
        Me.txtShiftRed.ToolTipString = "最大輝度を100%として赤の輝度変化を設定します。"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "赤の輝度変化(%):"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optLineMode_3)
        Me.GroupBox3.Controls.Add(Me.optLineMode_2)
        Me.GroupBox3.Controls.Add(Me.optLineMode_1)
        Me.GroupBox3.Controls.Add(Me.optLineMode_0)
        Me.GroupBox3.Location = New System.Drawing.Point(251, 108)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(228, 108)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "エコーの線の色(&L):"
        '
        'optLineMode_3
        '
        Me.optLineMode_3.AutoSize = True
        Me.optLineMode_3.Location = New System.Drawing.Point(12, 80)
        Me.optLineMode_3.Name = "optLineMode_3"
        Me.optLineMode_3.Size = New System.Drawing.Size(176, 17)
        Me.optLineMode_3.TabIndex = 3
        Me.optLineMode_3.Text = "塗りつぶしと同じ色を適用する"
        Me.ToolTip1.SetToolTip(Me.optLineMode_3, "エコーの輪郭線の色をエコーの塗りつぶしの色に合わせます。")
        Me.optLineMode_3.UseVisualStyleBackColor = True
        '
        'optLineMode_2
        '
        Me.optLineMode_2.AutoSize = True
        Me.optLineMode_2.Location = New System.Drawing.Point(12, 60)
        Me.optLineMode_2.Name = "optLineMode_2"
        Me.optLineMode_2.Size = New System.Drawing.Size(200, 17)
        Me.optLineMode_2.TabIndex = 2
        Me.optLineMode_2.Text = "塗りつぶしの色と独立に変化させる"
        Me.ToolTip1.SetToolTip(Me.optLineMode_2, "エコーの輪郭線の色を色変化の設定にしたがって変化させます。")
        Me.optLineMode_2.UseVisualStyleBackColor = True
        '
        'optLineMode_1
        '
        Me.optLineMode_1.AutoSize = True
        Me.optLineMode_1.Location = New System.Drawing.Point(12, 40)
        Me.optLineMode_1.Name = "optLineMode_1"
        Me.optLineMode_1.Size = New System.Drawing.Size(116, 17)
        Me.optLineMode_1.TabIndex = 1
        Me.optLineMode_1.Text = "色を変化させない"
        Me.ToolTip1.SetToolTip(Me.optLineMode_1, "エコーの輪郭線の色を変化しないようにします。")
        Me.optLineMode_1.UseVisualStyleBackColor = True
        '
        'optLineMode_0
        '
        Me.optLineMode_0.AutoSize = True
        Me.optLineMode_0.Checked = True
        Me.optLineMode_0.Location = New System.Drawing.Point(12, 20)
        Me.optLineMode_0.Name = "optLineMode_0"
        Me.optLineMode_0.Size = New System.Drawing.Size(51, 17)
        Me.optLineMode_0.TabIndex = 0
        Me.optLineMode_0.TabStop = True
        Me.optLineMode_0.Text = "透明"
        Me.ToolTip1.SetToolTip(Me.optLineMode_0, "エコーの輪郭線を透明にします。")
        Me.optLineMode_0.UseVisualStyleBackColor = True
        '
        'chkBkEcho
        '
        Me.chkBkEcho.AutoSize = True
        Me.chkBkEcho.Location = New System.Drawing.Point(262, 222)
        Me.chkBkEcho.Name = "chkBkEcho"
        Me.chkBkEcho.Size = New System.Drawing.Size(180, 17)
        Me.chkBkEcho.TabIndex = 5
        Me.chkBkEcho.Text = "エコーを背面に向かって描く(&B)"
        Me.chkBkEcho.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(485, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(485, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(485, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmEcho
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(592, 253)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkBkEcho)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtNumEcho)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEcho"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "エコーの設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumEcho As SpinButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbAlignX As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblShiftX As System.Windows.Forms.Label
    Friend WithEvents txtShiftX As SpinButton
    Friend WithEvents lblShiftY As System.Windows.Forms.Label
    Friend WithEvents cmbAlignY As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtShiftY As SpinButton
    Friend WithEvents txtShiftSize As SpinButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkSizeMode As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtShiftRed As SpinButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtShiftGreen As SpinButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtShiftBlue As SpinButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optLineMode_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optLineMode_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optLineMode_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optLineMode_0 As System.Windows.Forms.RadioButton
    Friend WithEvents chkBkEcho As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
