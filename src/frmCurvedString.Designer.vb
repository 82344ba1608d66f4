<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCurvedString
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optAlign_0 = New System.Windows.Forms.RadioButton
        Me.optAlign_2 = New System.Windows.Forms.RadioButton
        Me.optAlign_1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optSpread_1 = New System.Windows.Forms.RadioButton
        Me.optSpread_3 = New System.Windows.Forms.RadioButton
        Me.optSpread_2 = New System.Windows.Forms.RadioButton
        Me.optSpread_0 = New System.Windows.Forms.RadioButton
        Me.lblSpacing = New System.Windows.Forms.Label
        Me.chkRemove = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtString = New MetafileComposer.XText
        Me.txtSpacing = New MetafileComposer.SpinButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "文字列(&S):"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optAlign_0)
        Me.GroupBox1.Controls.Add(Me.optAlign_2)
        Me.GroupBox1.Controls.Add(Me.optAlign_1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 128)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "文字列の配置(&A):"
        '
        'optAlign_0
        '
        Me.optAlign_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAlign_0.Checked = True
        Me.optAlign_0.Location = New System.Drawing.Point(8, 20)
        Me.optAlign_0.Name = "optAlign_0"
        Me.optAlign_0.Size = New System.Drawing.Size(100, 30)
        Me.optAlign_0.TabIndex = 0
        Me.optAlign_0.TabStop = True
        Me.ToolTip1.SetToolTip(Me.optAlign_0, "文字の下端を曲線に沿わせます。")
        Me.optAlign_0.UseVisualStyleBackColor = True
        '
        'optAlign_2
        '
        Me.optAlign_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAlign_2.Location = New System.Drawing.Point(8, 55)
        Me.optAlign_2.Name = "optAlign_2"
        Me.optAlign_2.Size = New System.Drawing.Size(100, 30)
        Me.optAlign_2.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.optAlign_2, "文字の中央を曲線に沿わせます。")
        Me.optAlign_2.UseVisualStyleBackColor = True
        '
        'optAlign_1
        '
        Me.optAlign_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optAlign_1.Location = New System.Drawing.Point(8, 90)
        Me.optAlign_1.Name = "optAlign_1"
        Me.optAlign_1.Size = New System.Drawing.Size(100, 30)
        Me.optAlign_1.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.optAlign_1, "文字の上端を曲線に沿わせます。")
        Me.optAlign_1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optSpread_1)
        Me.GroupBox2.Controls.Add(Me.optSpread_3)
        Me.GroupBox2.Controls.Add(Me.optSpread_2)
        Me.GroupBox2.Controls.Add(Me.optSpread_0)
        Me.GroupBox2.Location = New System.Drawing.Point(140, 60)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(132, 128)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "文字列の割付(&D)"
        '
        'optSpread_1
        '
        Me.optSpread_1.AutoSize = True
        Me.optSpread_1.Location = New System.Drawing.Point(12, 92)
        Me.optSpread_1.Name = "optSpread_1"
        Me.optSpread_1.Size = New System.Drawing.Size(113, 17)
        Me.optSpread_1.TabIndex = 3
        Me.optSpread_1.Text = "全長に均等割付"
        Me.optSpread_1.UseVisualStyleBackColor = True
        '
        'optSpread_3
        '
        Me.optSpread_3.AutoSize = True
        Me.optSpread_3.Location = New System.Drawing.Point(12, 68)
        Me.optSpread_3.Name = "optSpread_3"
        Me.optSpread_3.Size = New System.Drawing.Size(100, 17)
        Me.optSpread_3.TabIndex = 2
        Me.optSpread_3.Text = "終点側に配置"
        Me.optSpread_3.UseVisualStyleBackColor = True
        '
        'optSpread_2
        '
        Me.optSpread_2.AutoSize = True
        Me.optSpread_2.Location = New System.Drawing.Point(12, 44)
        Me.optSpread_2.Name = "optSpread_2"
        Me.optSpread_2.Size = New System.Drawing.Size(100, 17)
        Me.optSpread_2.TabIndex = 1
        Me.optSpread_2.Text = "始点側に配置"
        Me.optSpread_2.UseVisualStyleBackColor = True
        '
        'optSpread_0
        '
        Me.optSpread_0.AutoSize = True
        Me.optSpread_0.Checked = True
        Me.optSpread_0.Location = New System.Drawing.Point(12, 20)
        Me.optSpread_0.Name = "optSpread_0"
        Me.optSpread_0.Size = New System.Drawing.Size(87, 17)
        Me.optSpread_0.TabIndex = 0
        Me.optSpread_0.TabStop = True
        Me.optSpread_0.Text = "中央に配置"
        Me.optSpread_0.UseVisualStyleBackColor = True
        '
        'lblSpacing
        '
        Me.lblSpacing.AutoSize = True
        Me.lblSpacing.Location = New System.Drawing.Point(8, 200)
        Me.lblSpacing.Name = "lblSpacing"
        Me.lblSpacing.Size = New System.Drawing.Size(139, 13)
        Me.lblSpacing.TabIndex = 4
        Me.lblSpacing.Text = "文字間のスペーシング(&P):"
        '
        'chkRemove
        '
        Me.chkRemove.AutoSize = True
        Me.chkRemove.Location = New System.Drawing.Point(8, 224)
        Me.chkRemove.Name = "chkRemove"
        Me.chkRemove.Size = New System.Drawing.Size(238, 17)
        Me.chkRemove.TabIndex = 6
        Me.chkRemove.Text = "最後の文字の後にスペースを入れない(&R)"
        Me.chkRemove.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(284, 60)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(284, 86)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(284, 138)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(100, 24)
        Me.cmdClear.TabIndex = 10
        Me.cmdClear.Text = "クリア(&C)"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(284, 112)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtString
        '
        Me.txtString.DisableAutoSelect = False
        Me.txtString.DisableF2Edit = False
        Me.txtString.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtString.HandleReturn = False
        Me.txtString.Location = New System.Drawing.Point(8, 24)
        Me.txtString.Name = "txtString"
        Me.txtString.Size = New System.Drawing.Size(376, 20)
        Me.txtString.TabIndex = 1
        '
        'txtSpacing
        '
        Me.txtSpacing.DisableF2Edit = False
        Me.txtSpacing.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSpacing.Location = New System.Drawing.Point(152, 196)
        Me.txtSpacing.Maximum = 32767.0!
        Me.txtSpacing.Minimum = 0.0!
        Me.txtSpacing.Name = "txtSpacing"
        Me.txtSpacing.Size = New System.Drawing.Size(100, 20)
        Me.txtSpacing.SmallChange = 1.0!
        Me.txtSpacing.SpinDisabled = False
        Me.txtSpacing.TabIndex = 5
        Me.txtSpacing.ToolTipString = "文字間のスペーシングをピクセル単位で設定します。均等割付では無視されます。"
        '
        'frmCurvedString
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(393, 250)
        Me.Controls.Add(Me.txtString)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkRemove)
        Me.Controls.Add(Me.txtSpacing)
        Me.Controls.Add(Me.lblSpacing)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCurvedString"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "回り込み文字列の設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optAlign_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optSpread_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optSpread_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optSpread_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optSpread_0 As System.Windows.Forms.RadioButton
    Friend WithEvents lblSpacing As System.Windows.Forms.Label
    Friend WithEvents txtSpacing As MetafileComposer.SpinButton
    Friend WithEvents chkRemove As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtString As MetafileComposer.XText
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents optAlign_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optAlign_0 As System.Windows.Forms.RadioButton
End Class
