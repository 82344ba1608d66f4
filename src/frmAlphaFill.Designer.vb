<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlphaFill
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
        Me.components = New System.ComponentModel.Container
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton9 = New System.Windows.Forms.RadioButton
        Me.RadioButton10 = New System.Windows.Forms.RadioButton
        Me.RadioButton11 = New System.Windows.Forms.RadioButton
        Me.RadioButton12 = New System.Windows.Forms.RadioButton
        Me.RadioButton13 = New System.Windows.Forms.RadioButton
        Me.RadioButton14 = New System.Windows.Forms.RadioButton
        Me.RadioButton15 = New System.Windows.Forms.RadioButton
        Me.RadioButton16 = New System.Windows.Forms.RadioButton
        Me.RadioButton17 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.btnNoAlpha = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMinAlpha = New System.Windows.Forms.ComboBox
        Me.txtMaxAlpha = New System.Windows.Forms.ComboBox
        Me.txtAlpha = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Image = My.Resources.Resources.grad00
        Me.RadioButton1.Location = New System.Drawing.Point(9, 8)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton1, "一様な半透明")
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Image = My.Resources.Resources.grad01
        Me.RadioButton2.Location = New System.Drawing.Point(9, 60)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton2, "右方向に不透明化するグラデーション")
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Image = My.Resources.Resources.grad02
        Me.RadioButton3.Location = New System.Drawing.Point(9, 112)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton3, "左方向に不透明化するグラデーション")
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Image = My.Resources.Resources.grad03
        Me.RadioButton4.Location = New System.Drawing.Point(9, 164)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton4, "下方向に不透明化するグラデーション")
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Image = My.Resources.Resources.grad04
        Me.RadioButton5.Location = New System.Drawing.Point(9, 216)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton5, "上方向に不透明化するグラデーション")
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Image = My.Resources.Resources.grad05
        Me.RadioButton6.Location = New System.Drawing.Point(61, 60)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton6, "右下対角方向に不透明化するグラデーション")
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        Me.RadioButton7.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Image = My.Resources.Resources.grad06
        Me.RadioButton7.Location = New System.Drawing.Point(61, 112)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton7.TabIndex = 6
        Me.RadioButton7.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton7, "右上対角方向に不透明化するグラデーション")
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton8
        '
        Me.RadioButton8.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Image = My.Resources.Resources.grad07
        Me.RadioButton8.Location = New System.Drawing.Point(61, 164)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton8.TabIndex = 7
        Me.RadioButton8.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton8, "左下対角方向に不透明化するグラデーション")
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'RadioButton9
        '
        Me.RadioButton9.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Image = My.Resources.Resources.grad08
        Me.RadioButton9.Location = New System.Drawing.Point(61, 216)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton9.TabIndex = 8
        Me.RadioButton9.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton9, "左上対角方向に不透明化するグラデーション")
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'RadioButton10
        '
        Me.RadioButton10.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Image = My.Resources.Resources.grad09
        Me.RadioButton10.Location = New System.Drawing.Point(113, 60)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton10.TabIndex = 9
        Me.RadioButton10.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton10, "中央から左右に不透明化するグラデーション")
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'RadioButton11
        '
        Me.RadioButton11.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Image = My.Resources.Resources.grad10
        Me.RadioButton11.Location = New System.Drawing.Point(113, 112)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton11.TabIndex = 10
        Me.RadioButton11.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton11, "左右から中央に不透明化するグラデーション")
        Me.RadioButton11.UseVisualStyleBackColor = True
        '
        'RadioButton12
        '
        Me.RadioButton12.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Image = My.Resources.Resources.grad11
        Me.RadioButton12.Location = New System.Drawing.Point(114, 164)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton12.TabIndex = 11
        Me.RadioButton12.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton12, "中央から上下に不透明化するグラデーション")
        Me.RadioButton12.UseVisualStyleBackColor = True
        '
        'RadioButton13
        '
        Me.RadioButton13.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Image = My.Resources.Resources.grad12
        Me.RadioButton13.Location = New System.Drawing.Point(114, 216)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton13.TabIndex = 12
        Me.RadioButton13.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton13, "上下から中央に不透明化するグラデーション")
        Me.RadioButton13.UseVisualStyleBackColor = True
        '
        'RadioButton14
        '
        Me.RadioButton14.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Image = My.Resources.Resources.grad13
        Me.RadioButton14.Location = New System.Drawing.Point(165, 60)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton14.TabIndex = 13
        Me.RadioButton14.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton14, "中心から外に不透明化する長方形のグラデーション")
        Me.RadioButton14.UseVisualStyleBackColor = True
        '
        'RadioButton15
        '
        Me.RadioButton15.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton15.AutoSize = True
        Me.RadioButton15.Image = My.Resources.Resources.grad14
        Me.RadioButton15.Location = New System.Drawing.Point(165, 112)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton15.TabIndex = 14
        Me.RadioButton15.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton15, "外から中心に不透明化する長方形のグラデーション")
        Me.RadioButton15.UseVisualStyleBackColor = True
        '
        'RadioButton16
        '
        Me.RadioButton16.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton16.AutoSize = True
        Me.RadioButton16.Image = My.Resources.Resources.grad15
        Me.RadioButton16.Location = New System.Drawing.Point(165, 164)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton16.TabIndex = 15
        Me.RadioButton16.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton16, "中心から外に不透明化する楕円形のグラデーション")
        Me.RadioButton16.UseVisualStyleBackColor = True
        '
        'RadioButton17
        '
        Me.RadioButton17.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton17.AutoSize = True
        Me.RadioButton17.Image = My.Resources.Resources.grad16
        Me.RadioButton17.Location = New System.Drawing.Point(165, 216)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.Size = New System.Drawing.Size(46, 46)
        Me.RadioButton17.TabIndex = 16
        Me.RadioButton17.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton17, "外から中心に不透明化する楕円形のグラデーション")
        Me.RadioButton17.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(67, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "半透明の程度(&A)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 276)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "アルファ値の最小値(&N):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 305)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(129, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "アルファ値の最大値(&M):"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(219, 86)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 26
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(219, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 25
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(220, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 24
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'btnNoAlpha
        '
        Me.btnNoAlpha.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNoAlpha.Location = New System.Drawing.Point(219, 60)
        Me.btnNoAlpha.Name = "btnNoAlpha"
        Me.btnNoAlpha.Size = New System.Drawing.Size(100, 24)
        Me.btnNoAlpha.TabIndex = 27
        Me.btnNoAlpha.Text = "解除(&U)"
        Me.ToolTip1.SetToolTip(Me.btnNoAlpha, "半透明化を解除します。")
        Me.btnNoAlpha.UseVisualStyleBackColor = True
        '
        'txtMinAlpha
        '
        Me.txtMinAlpha.FormattingEnabled = True
        Me.txtMinAlpha.Items.AddRange(New Object() {"0", "64", "128", "192", "255"})
        Me.txtMinAlpha.Location = New System.Drawing.Point(143, 271)
        Me.txtMinAlpha.Name = "txtMinAlpha"
        Me.txtMinAlpha.Size = New System.Drawing.Size(92, 21)
        Me.txtMinAlpha.TabIndex = 20
        Me.txtMinAlpha.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtMinAlpha, "最も透明な部分の半透明の程度: 0(透明)～255(不透明)")
        '
        'txtMaxAlpha
        '
        Me.txtMaxAlpha.FormattingEnabled = True
        Me.txtMaxAlpha.Items.AddRange(New Object() {"0", "64", "128", "192", "255"})
        Me.txtMaxAlpha.Location = New System.Drawing.Point(143, 303)
        Me.txtMaxAlpha.Name = "txtMaxAlpha"
        Me.txtMaxAlpha.Size = New System.Drawing.Size(92, 21)
        Me.txtMaxAlpha.TabIndex = 22
        Me.txtMaxAlpha.Text = "255"
        Me.ToolTip1.SetToolTip(Me.txtMaxAlpha, "最も不透明な部分の半透明の程度: 0(透明)～255(不透明)")
        '
        'txtAlpha
        '
        Me.txtAlpha.FormattingEnabled = True
        Me.txtAlpha.Items.AddRange(New Object() {"0", "64", "128", "192", "255"})
        Me.txtAlpha.Location = New System.Drawing.Point(71, 31)
        Me.txtAlpha.Name = "txtAlpha"
        Me.txtAlpha.Size = New System.Drawing.Size(92, 21)
        Me.txtAlpha.TabIndex = 28
        Me.txtAlpha.Text = "128"
        Me.ToolTip1.SetToolTip(Me.txtAlpha, "半透明の程度: 0(透明)～255(不透明)")
        '
        'frmAlphaFill
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(328, 333)
        Me.Controls.Add(Me.txtAlpha)
        Me.Controls.Add(Me.txtMaxAlpha)
        Me.Controls.Add(Me.txtMinAlpha)
        Me.Controls.Add(Me.btnNoAlpha)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioButton17)
        Me.Controls.Add(Me.RadioButton16)
        Me.Controls.Add(Me.RadioButton15)
        Me.Controls.Add(Me.RadioButton14)
        Me.Controls.Add(Me.RadioButton13)
        Me.Controls.Add(Me.RadioButton12)
        Me.Controls.Add(Me.RadioButton11)
        Me.Controls.Add(Me.RadioButton10)
        Me.Controls.Add(Me.RadioButton9)
        Me.Controls.Add(Me.RadioButton8)
        Me.Controls.Add(Me.RadioButton7)
        Me.Controls.Add(Me.RadioButton6)
        Me.Controls.Add(Me.RadioButton5)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlphaFill"
        Me.Text = "半透明化の設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton16 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents btnNoAlpha As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtMinAlpha As System.Windows.Forms.ComboBox
    Friend WithEvents txtMaxAlpha As System.Windows.Forms.ComboBox
    Friend WithEvents txtAlpha As System.Windows.Forms.ComboBox
End Class
