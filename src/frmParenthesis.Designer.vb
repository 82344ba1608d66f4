<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmParenthesis
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParenthesis))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optType_4 = New System.Windows.Forms.RadioButton
        Me.optType_3 = New System.Windows.Forms.RadioButton
        Me.optType_2 = New System.Windows.Forms.RadioButton
        Me.optType_1 = New System.Windows.Forms.RadioButton
        Me.optType_0 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optDir_2 = New System.Windows.Forms.RadioButton
        Me.optDir_1 = New System.Windows.Forms.RadioButton
        Me.optDir_0 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdSetDefault = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.chkRotate = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtVLen2 = New SpinButton
        Me.txtAngle2 = New SpinButton
        Me.txtVLen1 = New SpinButton
        Me.txtAngle1 = New SpinButton
        Me.txtWidth = New SpinButton
        Me.txtDepth = New SpinButton
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optType_4)
        Me.GroupBox1.Controls.Add(Me.optType_3)
        Me.GroupBox1.Controls.Add(Me.optType_2)
        Me.GroupBox1.Controls.Add(Me.optType_1)
        Me.GroupBox1.Controls.Add(Me.optType_0)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 44)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "括弧の種類(&T):"
        '
        'optType_4
        '
        Me.optType_4.AutoSize = True
        Me.optType_4.Location = New System.Drawing.Point(162, 20)
        Me.optType_4.Name = "optType_4"
        Me.optType_4.Size = New System.Drawing.Size(28, 17)
        Me.optType_4.TabIndex = 4
        Me.optType_4.Text = "|"
        Me.optType_4.UseVisualStyleBackColor = True
        '
        'optType_3
        '
        Me.optType_3.AutoSize = True
        Me.optType_3.Location = New System.Drawing.Point(121, 20)
        Me.optType_3.Name = "optType_3"
        Me.optType_3.Size = New System.Drawing.Size(32, 17)
        Me.optType_3.TabIndex = 3
        Me.optType_3.Text = "<"
        Me.optType_3.UseVisualStyleBackColor = True
        '
        'optType_2
        '
        Me.optType_2.AutoSize = True
        Me.optType_2.Location = New System.Drawing.Point(83, 20)
        Me.optType_2.Name = "optType_2"
        Me.optType_2.Size = New System.Drawing.Size(29, 17)
        Me.optType_2.TabIndex = 2
        Me.optType_2.Text = "["
        Me.optType_2.UseVisualStyleBackColor = True
        '
        'optType_1
        '
        Me.optType_1.AutoSize = True
        Me.optType_1.Location = New System.Drawing.Point(46, 20)
        Me.optType_1.Name = "optType_1"
        Me.optType_1.Size = New System.Drawing.Size(28, 17)
        Me.optType_1.TabIndex = 1
        Me.optType_1.Text = "{"
        Me.optType_1.UseVisualStyleBackColor = True
        '
        'optType_0
        '
        Me.optType_0.AutoSize = True
        Me.optType_0.Checked = True
        Me.optType_0.Location = New System.Drawing.Point(8, 20)
        Me.optType_0.Name = "optType_0"
        Me.optType_0.Size = New System.Drawing.Size(29, 17)
        Me.optType_0.TabIndex = 0
        Me.optType_0.TabStop = True
        Me.optType_0.Text = "("
        Me.optType_0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optDir_2)
        Me.GroupBox2.Controls.Add(Me.optDir_1)
        Me.GroupBox2.Controls.Add(Me.optDir_0)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 44)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "括弧の表示(&C):"
        '
        'optDir_2
        '
        Me.optDir_2.AutoSize = True
        Me.optDir_2.Location = New System.Drawing.Point(147, 20)
        Me.optDir_2.Name = "optDir_2"
        Me.optDir_2.Size = New System.Drawing.Size(38, 17)
        Me.optDir_2.TabIndex = 2
        Me.optDir_2.Text = "右"
        Me.optDir_2.UseVisualStyleBackColor = True
        '
        'optDir_1
        '
        Me.optDir_1.AutoSize = True
        Me.optDir_1.Location = New System.Drawing.Point(84, 20)
        Me.optDir_1.Name = "optDir_1"
        Me.optDir_1.Size = New System.Drawing.Size(38, 17)
        Me.optDir_1.TabIndex = 1
        Me.optDir_1.Text = "左"
        Me.optDir_1.UseVisualStyleBackColor = True
        '
        'optDir_0
        '
        Me.optDir_0.AutoSize = True
        Me.optDir_0.Checked = True
        Me.optDir_0.Location = New System.Drawing.Point(8, 20)
        Me.optDir_0.Name = "optDir_0"
        Me.optDir_0.Size = New System.Drawing.Size(51, 17)
        Me.optDir_0.TabIndex = 0
        Me.optDir_0.TabStop = True
        Me.optDir_0.Text = "両方"
        Me.optDir_0.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "括弧の深さ%(&D):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "括弧の線幅%(&W):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(129, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "外側ベクトルの角度(&A):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 184)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "外側ベクトルの長さ(&L):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 208)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "内側ベクトルの角度(&B):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 232)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(127, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "内側ベクトルの長さ(&M):"
        '
        'cmdSetDefault
        '
        Me.cmdSetDefault.Location = New System.Drawing.Point(72, 256)
        Me.cmdSetDefault.Name = "cmdSetDefault"
        Me.cmdSetDefault.Size = New System.Drawing.Size(136, 24)
        Me.cmdSetDefault.TabIndex = 14
        Me.cmdSetDefault.Text = "基準値に戻す(&S)"
        Me.cmdSetDefault.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.picPreview)
        Me.GroupBox3.Location = New System.Drawing.Point(220, 124)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(172, 180)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "プレビュー:"
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(8, 20)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(156, 156)
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'chkRotate
        '
        Me.chkRotate.AutoSize = True
        Me.chkRotate.Location = New System.Drawing.Point(8, 284)
        Me.chkRotate.Name = "chkRotate"
        Me.chkRotate.Size = New System.Drawing.Size(165, 17)
        Me.chkRotate.TabIndex = 16
        Me.chkRotate.Text = "括弧を90°回転させて描く"
        Me.chkRotate.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(292, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(292, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtVLen2
        '
        Me.txtVLen2.DisableF2Edit = False
        Me.txtVLen2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVLen2.Location = New System.Drawing.Point(144, 228)
        Me.txtVLen2.Maximum = 32767
        Me.txtVLen2.Minimum = 0
        Me.txtVLen2.Name = "txtVLen2"
        Me.txtVLen2.Size = New System.Drawing.Size(64, 20)
        Me.txtVLen2.SmallChange = 1
        Me.txtVLen2.SpinDisabled = False
        Me.txtVLen2.TabIndex = 13
        Me.txtVLen2.Text = "0"
        Me.txtVLen2.ToolTipString = ""
        '
        'txtAngle2
        '
        Me.txtAngle2.DisableF2Edit = False
        Me.txtAngle2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAngle2.Location = New System.Drawing.Point(144, 204)
        Me.txtAngle2.Maximum = 32767
        Me.txtAngle2.Minimum = 0
        Me.txtAngle2.Name = "txtAngle2"
        Me.txtAngle2.Size = New System.Drawing.Size(64, 20)
        Me.txtAngle2.SmallChange = 1
        Me.txtAngle2.SpinDisabled = False
        Me.txtAngle2.TabIndex = 11
        Me.txtAngle2.Text = "0"
        Me.txtAngle2.ToolTipString = ""
        '
        'txtVLen1
        '
        Me.txtVLen1.DisableF2Edit = False
        Me.txtVLen1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVLen1.Location = New System.Drawing.Point(144, 180)
        Me.txtVLen1.Maximum = 32767
        Me.txtVLen1.Minimum = 0
        Me.txtVLen1.Name = "txtVLen1"
        Me.txtVLen1.Size = New System.Drawing.Size(64, 20)
        Me.txtVLen1.SmallChange = 1
        Me.txtVLen1.SpinDisabled = False
        Me.txtVLen1.TabIndex = 9
        Me.txtVLen1.Text = "0"
        Me.txtVLen1.ToolTipString = ""
        '
        'txtAngle1
        '
        Me.txtAngle1.DisableF2Edit = False
        Me.txtAngle1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAngle1.Location = New System.Drawing.Point(144, 156)
        Me.txtAngle1.Maximum = 32767
        Me.txtAngle1.Minimum = 0
        Me.txtAngle1.Name = "txtAngle1"
        Me.txtAngle1.Size = New System.Drawing.Size(64, 20)
        Me.txtAngle1.SmallChange = 1
        Me.txtAngle1.SpinDisabled = False
        Me.txtAngle1.TabIndex = 7
        Me.txtAngle1.Text = "0"
        Me.txtAngle1.ToolTipString = ""
        '
        'txtWidth
        '
        Me.txtWidth.DisableF2Edit = False
        Me.txtWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWidth.Location = New System.Drawing.Point(144, 132)
        Me.txtWidth.Maximum = 32767
        Me.txtWidth.Minimum = 0
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(64, 20)
        Me.txtWidth.SmallChange = 1
        Me.txtWidth.SpinDisabled = False
        Me.txtWidth.TabIndex = 5
        Me.txtWidth.Text = "0"
        Me.txtWidth.ToolTipString = ""
        '
        'txtDepth
        '
        Me.txtDepth.DisableF2Edit = False
        Me.txtDepth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDepth.Location = New System.Drawing.Point(144, 108)
        Me.txtDepth.Maximum = 32767
        Me.txtDepth.Minimum = 0
        Me.txtDepth.Name = "txtDepth"
        Me.txtDepth.Size = New System.Drawing.Size(64, 20)
        Me.txtDepth.SmallChange = 1
        Me.txtDepth.SpinDisabled = False
        Me.txtDepth.TabIndex = 3
        Me.txtDepth.Text = "0"
        Me.txtDepth.ToolTipString = ""
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(292, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 19
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmParenthesis
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(402, 314)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkRotate)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdSetDefault)
        Me.Controls.Add(Me.txtVLen2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtAngle2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtVLen1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtAngle1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDepth)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParenthesis"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "括弧の設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optType_4 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optDir_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optDir_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optDir_1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDepth As SpinButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As SpinButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAngle1 As SpinButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtVLen1 As SpinButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAngle2 As SpinButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtVLen2 As SpinButton
    Friend WithEvents cmdSetDefault As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents chkRotate As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
