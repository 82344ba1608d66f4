<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGeometric
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents optEndCap_Square As System.Windows.Forms.RadioButton
	Friend WithEvents optEndCap_Round As System.Windows.Forms.RadioButton
	Friend WithEvents optEndCap_Flat As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents optJoin_Flat As System.Windows.Forms.RadioButton
	Friend WithEvents optJoin_Miter As System.Windows.Forms.RadioButton
	Friend WithEvents optJoin_Round As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタは使用しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optEndCap_Flat = New System.Windows.Forms.RadioButton
        Me.optEndCap_Square = New System.Windows.Forms.RadioButton
        Me.optEndCap_Round = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optJoin_Flat = New System.Windows.Forms.RadioButton
        Me.optJoin_Miter = New System.Windows.Forms.RadioButton
        Me.optJoin_Round = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optEndCap_Flat)
        Me.GroupBox1.Controls.Add(Me.optEndCap_Square)
        Me.GroupBox1.Controls.Add(Me.optEndCap_Round)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(116, 80)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "終端の形状(&E):"
        '
        'optEndCap_Flat
        '
        Me.optEndCap_Flat.AutoSize = True
        Me.optEndCap_Flat.Location = New System.Drawing.Point(12, 56)
        Me.optEndCap_Flat.Name = "optEndCap_Flat"
        Me.optEndCap_Flat.Size = New System.Drawing.Size(51, 17)
        Me.optEndCap_Flat.TabIndex = 2
        Me.optEndCap_Flat.Text = "平坦"
        Me.optEndCap_Flat.UseVisualStyleBackColor = True
        '
        'optEndCap_Square
        '
        Me.optEndCap_Square.AutoSize = True
        Me.optEndCap_Square.Location = New System.Drawing.Point(12, 35)
        Me.optEndCap_Square.Name = "optEndCap_Square"
        Me.optEndCap_Square.Size = New System.Drawing.Size(51, 17)
        Me.optEndCap_Square.TabIndex = 1
        Me.optEndCap_Square.Text = "四角"
        Me.optEndCap_Square.UseVisualStyleBackColor = True
        '
        'optEndCap_Round
        '
        Me.optEndCap_Round.AutoSize = True
        Me.optEndCap_Round.Checked = True
        Me.optEndCap_Round.Location = New System.Drawing.Point(12, 17)
        Me.optEndCap_Round.Name = "optEndCap_Round"
        Me.optEndCap_Round.Size = New System.Drawing.Size(38, 17)
        Me.optEndCap_Round.TabIndex = 0
        Me.optEndCap_Round.TabStop = True
        Me.optEndCap_Round.Text = "丸"
        Me.optEndCap_Round.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optJoin_Flat)
        Me.GroupBox2.Controls.Add(Me.optJoin_Miter)
        Me.GroupBox2.Controls.Add(Me.optJoin_Round)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(132, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(128, 80)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "接合部の形状(&J):"
        '
        'optJoin_Flat
        '
        Me.optJoin_Flat.AutoSize = True
        Me.optJoin_Flat.Location = New System.Drawing.Point(12, 56)
        Me.optJoin_Flat.Name = "optJoin_Flat"
        Me.optJoin_Flat.Size = New System.Drawing.Size(100, 17)
        Me.optJoin_Flat.TabIndex = 2
        Me.optJoin_Flat.Text = "斜め切り落とし"
        Me.optJoin_Flat.UseVisualStyleBackColor = True
        '
        'optJoin_Miter
        '
        Me.optJoin_Miter.AutoSize = True
        Me.optJoin_Miter.Location = New System.Drawing.Point(12, 35)
        Me.optJoin_Miter.Name = "optJoin_Miter"
        Me.optJoin_Miter.Size = New System.Drawing.Size(74, 17)
        Me.optJoin_Miter.TabIndex = 1
        Me.optJoin_Miter.Text = "直線継ぎ"
        Me.optJoin_Miter.UseVisualStyleBackColor = True
        '
        'optJoin_Round
        '
        Me.optJoin_Round.AutoSize = True
        Me.optJoin_Round.Checked = True
        Me.optJoin_Round.Location = New System.Drawing.Point(12, 17)
        Me.optJoin_Round.Name = "optJoin_Round"
        Me.optJoin_Round.Size = New System.Drawing.Size(38, 17)
        Me.optJoin_Round.TabIndex = 0
        Me.optJoin_Round.TabStop = True
        Me.optJoin_Round.Text = "丸"
        Me.optJoin_Round.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.picPreview)
        Me.GroupBox3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 94)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(252, 160)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "プレビュー:"
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(48, 20)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(152, 132)
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(272, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(272, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(272, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmGeometric
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(379, 262)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGeometric"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ジオメトリックペンの設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
