<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserColor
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
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.picColor = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnColorUser_15 = New System.Windows.Forms.Button()
        Me.btnColorUser_7 = New System.Windows.Forms.Button()
        Me.btnColorUser_14 = New System.Windows.Forms.Button()
        Me.btnColorUser_6 = New System.Windows.Forms.Button()
        Me.btnColorUser_13 = New System.Windows.Forms.Button()
        Me.btnColorUser_5 = New System.Windows.Forms.Button()
        Me.btnColorUser_12 = New System.Windows.Forms.Button()
        Me.btnColorUser_4 = New System.Windows.Forms.Button()
        Me.btnColorUser_11 = New System.Windows.Forms.Button()
        Me.btnColorUser_3 = New System.Windows.Forms.Button()
        Me.btnColorUser_10 = New System.Windows.Forms.Button()
        Me.btnColorUser_2 = New System.Windows.Forms.Button()
        Me.btnColorUser_9 = New System.Windows.Forms.Button()
        Me.btnColorUser_1 = New System.Windows.Forms.Button()
        Me.btnColorUser_8 = New System.Windows.Forms.Button()
        Me.btnColorUser_0 = New System.Windows.Forms.Button()
        Me.txtRed = New System.Windows.Forms.HScrollBar()
        Me.txtGreen = New System.Windows.Forms.HScrollBar()
        Me.txtBlue = New System.Windows.Forms.HScrollBar()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.ToolTipColor = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtBlueIn = New MetafileComposer.XText()
        Me.txtGreenIn = New MetafileComposer.XText()
        Me.txtRedIn = New MetafileComposer.XText()
        CType(Me.picColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "赤(&R):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "緑(&G):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "青(&B):"
        '
        'picColor
        '
        Me.picColor.BackColor = System.Drawing.Color.White
        Me.picColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picColor.Location = New System.Drawing.Point(12, 88)
        Me.picColor.Name = "picColor"
        Me.picColor.Size = New System.Drawing.Size(80, 80)
        Me.picColor.TabIndex = 6
        Me.picColor.TabStop = False
        Me.ToolTipColor.SetToolTip(Me.picColor, "ダブルクリックでWindowsの色の作成ダイアログを表示します。")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnColorUser_15)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_7)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_14)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_6)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_13)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_5)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_12)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_4)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_11)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_3)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_10)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_2)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_9)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_1)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_8)
        Me.GroupBox1.Controls.Add(Me.btnColorUser_0)
        Me.GroupBox1.Location = New System.Drawing.Point(100, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(236, 80)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "この色を登録するボタンをクリックして終了"
        '
        'btnColorUser_15
        '
        Me.btnColorUser_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_15.Location = New System.Drawing.Point(204, 44)
        Me.btnColorUser_15.Name = "btnColorUser_15"
        Me.btnColorUser_15.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_15.TabIndex = 15
        Me.btnColorUser_15.UseVisualStyleBackColor = False
        '
        'btnColorUser_7
        '
        Me.btnColorUser_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_7.Location = New System.Drawing.Point(204, 16)
        Me.btnColorUser_7.Name = "btnColorUser_7"
        Me.btnColorUser_7.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_7.TabIndex = 7
        Me.btnColorUser_7.UseVisualStyleBackColor = False
        '
        'btnColorUser_14
        '
        Me.btnColorUser_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_14.Location = New System.Drawing.Point(176, 44)
        Me.btnColorUser_14.Name = "btnColorUser_14"
        Me.btnColorUser_14.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_14.TabIndex = 14
        Me.btnColorUser_14.UseVisualStyleBackColor = False
        '
        'btnColorUser_6
        '
        Me.btnColorUser_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_6.Location = New System.Drawing.Point(176, 16)
        Me.btnColorUser_6.Name = "btnColorUser_6"
        Me.btnColorUser_6.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_6.TabIndex = 6
        Me.btnColorUser_6.UseVisualStyleBackColor = False
        '
        'btnColorUser_13
        '
        Me.btnColorUser_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_13.Location = New System.Drawing.Point(148, 44)
        Me.btnColorUser_13.Name = "btnColorUser_13"
        Me.btnColorUser_13.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_13.TabIndex = 13
        Me.btnColorUser_13.UseVisualStyleBackColor = False
        '
        'btnColorUser_5
        '
        Me.btnColorUser_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_5.Location = New System.Drawing.Point(148, 16)
        Me.btnColorUser_5.Name = "btnColorUser_5"
        Me.btnColorUser_5.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_5.TabIndex = 5
        Me.btnColorUser_5.UseVisualStyleBackColor = False
        '
        'btnColorUser_12
        '
        Me.btnColorUser_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_12.Location = New System.Drawing.Point(120, 44)
        Me.btnColorUser_12.Name = "btnColorUser_12"
        Me.btnColorUser_12.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_12.TabIndex = 12
        Me.btnColorUser_12.UseVisualStyleBackColor = False
        '
        'btnColorUser_4
        '
        Me.btnColorUser_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_4.Location = New System.Drawing.Point(120, 16)
        Me.btnColorUser_4.Name = "btnColorUser_4"
        Me.btnColorUser_4.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_4.TabIndex = 4
        Me.btnColorUser_4.UseVisualStyleBackColor = False
        '
        'btnColorUser_11
        '
        Me.btnColorUser_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_11.Location = New System.Drawing.Point(92, 44)
        Me.btnColorUser_11.Name = "btnColorUser_11"
        Me.btnColorUser_11.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_11.TabIndex = 11
        Me.btnColorUser_11.UseVisualStyleBackColor = False
        '
        'btnColorUser_3
        '
        Me.btnColorUser_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_3.Location = New System.Drawing.Point(92, 16)
        Me.btnColorUser_3.Name = "btnColorUser_3"
        Me.btnColorUser_3.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_3.TabIndex = 3
        Me.btnColorUser_3.UseVisualStyleBackColor = False
        '
        'btnColorUser_10
        '
        Me.btnColorUser_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_10.Location = New System.Drawing.Point(64, 44)
        Me.btnColorUser_10.Name = "btnColorUser_10"
        Me.btnColorUser_10.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_10.TabIndex = 10
        Me.btnColorUser_10.UseVisualStyleBackColor = False
        '
        'btnColorUser_2
        '
        Me.btnColorUser_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_2.Location = New System.Drawing.Point(64, 16)
        Me.btnColorUser_2.Name = "btnColorUser_2"
        Me.btnColorUser_2.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_2.TabIndex = 2
        Me.btnColorUser_2.UseVisualStyleBackColor = False
        '
        'btnColorUser_9
        '
        Me.btnColorUser_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_9.Location = New System.Drawing.Point(36, 44)
        Me.btnColorUser_9.Name = "btnColorUser_9"
        Me.btnColorUser_9.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_9.TabIndex = 9
        Me.btnColorUser_9.UseVisualStyleBackColor = False
        '
        'btnColorUser_1
        '
        Me.btnColorUser_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_1.Location = New System.Drawing.Point(36, 16)
        Me.btnColorUser_1.Name = "btnColorUser_1"
        Me.btnColorUser_1.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_1.TabIndex = 1
        Me.btnColorUser_1.UseVisualStyleBackColor = False
        '
        'btnColorUser_8
        '
        Me.btnColorUser_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColorUser_8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_8.Location = New System.Drawing.Point(8, 44)
        Me.btnColorUser_8.Name = "btnColorUser_8"
        Me.btnColorUser_8.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_8.TabIndex = 8
        Me.btnColorUser_8.UseVisualStyleBackColor = False
        '
        'btnColorUser_0
        '
        Me.btnColorUser_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_0.Location = New System.Drawing.Point(8, 16)
        Me.btnColorUser_0.Name = "btnColorUser_0"
        Me.btnColorUser_0.Size = New System.Drawing.Size(24, 24)
        Me.btnColorUser_0.TabIndex = 0
        Me.btnColorUser_0.UseVisualStyleBackColor = True
        '
        'txtRed
        '
        Me.txtRed.Location = New System.Drawing.Point(56, 8)
        Me.txtRed.Maximum = 264
        Me.txtRed.Name = "txtRed"
        Me.txtRed.Size = New System.Drawing.Size(196, 20)
        Me.txtRed.TabIndex = 1
        '
        'txtGreen
        '
        Me.txtGreen.Location = New System.Drawing.Point(56, 32)
        Me.txtGreen.Maximum = 264
        Me.txtGreen.Name = "txtGreen"
        Me.txtGreen.Size = New System.Drawing.Size(196, 20)
        Me.txtGreen.TabIndex = 3
        '
        'txtBlue
        '
        Me.txtBlue.Location = New System.Drawing.Point(56, 56)
        Me.txtBlue.Maximum = 264
        Me.txtBlue.Name = "txtBlue"
        Me.txtBlue.Size = New System.Drawing.Size(196, 20)
        Me.txtBlue.TabIndex = 5
        '
        'ColorDialog1
        '
        Me.ColorDialog1.FullOpen = True
        '
        'txtBlueIn
        '
        Me.txtBlueIn.DisableAutoSelect = False
        Me.txtBlueIn.DisableF2Edit = False
        Me.txtBlueIn.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBlueIn.HandleReturn = False
        Me.txtBlueIn.Location = New System.Drawing.Point(264, 56)
        Me.txtBlueIn.Name = "txtBlueIn"
        Me.txtBlueIn.Size = New System.Drawing.Size(72, 20)
        Me.txtBlueIn.TabIndex = 12
        Me.txtBlueIn.Text = "0"
        '
        'txtGreenIn
        '
        Me.txtGreenIn.DisableAutoSelect = False
        Me.txtGreenIn.DisableF2Edit = False
        Me.txtGreenIn.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGreenIn.HandleReturn = False
        Me.txtGreenIn.Location = New System.Drawing.Point(264, 32)
        Me.txtGreenIn.Name = "txtGreenIn"
        Me.txtGreenIn.Size = New System.Drawing.Size(72, 20)
        Me.txtGreenIn.TabIndex = 11
        Me.txtGreenIn.Text = "0"
        '
        'txtRedIn
        '
        Me.txtRedIn.DisableAutoSelect = False
        Me.txtRedIn.DisableF2Edit = False
        Me.txtRedIn.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRedIn.HandleReturn = False
        Me.txtRedIn.Location = New System.Drawing.Point(264, 8)
        Me.txtRedIn.Name = "txtRedIn"
        Me.txtRedIn.Size = New System.Drawing.Size(72, 20)
        Me.txtRedIn.TabIndex = 10
        Me.txtRedIn.Text = "0"
        '
        'frmUserColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(345, 175)
        Me.Controls.Add(Me.txtBlueIn)
        Me.Controls.Add(Me.txtGreenIn)
        Me.Controls.Add(Me.txtRedIn)
        Me.Controls.Add(Me.txtBlue)
        Me.Controls.Add(Me.txtGreen)
        Me.Controls.Add(Me.txtRed)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picColor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmUserColor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "色の作成"
        CType(Me.picColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents picColor As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnColorUser_15 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_7 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_14 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_6 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_13 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_5 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_12 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_4 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_11 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_3 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_10 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_2 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_9 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_1 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_8 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_0 As System.Windows.Forms.Button
    Friend WithEvents txtRed As System.Windows.Forms.HScrollBar
    Friend WithEvents txtGreen As System.Windows.Forms.HScrollBar
    Friend WithEvents txtBlue As System.Windows.Forms.HScrollBar
    Friend WithEvents txtRedIn As XText
    Friend WithEvents txtGreenIn As XText
    Friend WithEvents txtBlueIn As XText
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ToolTipColor As System.Windows.Forms.ToolTip
End Class
