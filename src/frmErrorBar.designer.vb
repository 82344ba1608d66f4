<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrorBar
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
        Me.chkXYPlot = New System.Windows.Forms.CheckBox()
        Me.chkErrAft = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optBarY_3 = New System.Windows.Forms.RadioButton()
        Me.optBarY_2 = New System.Windows.Forms.RadioButton()
        Me.optBarY_1 = New System.Windows.Forms.RadioButton()
        Me.optBarY_0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optBarX_3 = New System.Windows.Forms.RadioButton()
        Me.optBarX_2 = New System.Windows.Forms.RadioButton()
        Me.optBarX_1 = New System.Windows.Forms.RadioButton()
        Me.optBarX_0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.optOrder_2 = New System.Windows.Forms.RadioButton()
        Me.optOrder_1 = New System.Windows.Forms.RadioButton()
        Me.optOrder_0 = New System.Windows.Forms.RadioButton()
        Me.txtLength = New SpinButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkXYPlot
        '
        Me.chkXYPlot.AutoSize = True
        Me.chkXYPlot.Location = New System.Drawing.Point(8, 16)
        Me.chkXYPlot.Name = "chkXYPlot"
        Me.chkXYPlot.Size = New System.Drawing.Size(153, 17)
        Me.chkXYPlot.TabIndex = 0
        Me.chkXYPlot.Text = "系列1をXデータとする(&P)"
        Me.ToolTip1.SetToolTip(Me.chkXYPlot, "[データの読み込み]ダイアログのチェックボックスと連動します。")
        Me.chkXYPlot.UseVisualStyleBackColor = True
        '
        'chkErrAft
        '
        Me.chkErrAft.AutoSize = True
        Me.chkErrAft.Location = New System.Drawing.Point(8, 40)
        Me.chkErrAft.Name = "chkErrAft"
        Me.chkErrAft.Size = New System.Drawing.Size(261, 17)
        Me.chkErrAft.TabIndex = 1
        Me.chkErrAft.Text = "前半をデータ系列、後半を誤差系列とする(&S)"
        Me.ToolTip1.SetToolTip(Me.chkErrAft, "前半の系列をデータ値、後半の系列をエラー値として処理します。")
        Me.chkErrAft.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "エラーバーの終端サイズ(&L):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(232, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "ピクセル"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optBarY_3)
        Me.GroupBox1.Controls.Add(Me.optBarY_2)
        Me.GroupBox1.Controls.Add(Me.optBarY_1)
        Me.GroupBox1.Controls.Add(Me.optBarY_0)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 92)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 68)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Y誤差(&Y):"
        '
        'optBarY_3
        '
        Me.optBarY_3.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarY_3.Checked = True
        Me.optBarY_3.Location = New System.Drawing.Point(128, 20)
        Me.optBarY_3.Name = "optBarY_3"
        Me.optBarY_3.Size = New System.Drawing.Size(37, 37)
        Me.optBarY_3.TabIndex = 3
        Me.optBarY_3.TabStop = True
        Me.optBarY_3.UseVisualStyleBackColor = True
        '
        'optBarY_2
        '
        Me.optBarY_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarY_2.Location = New System.Drawing.Point(88, 20)
        Me.optBarY_2.Name = "optBarY_2"
        Me.optBarY_2.Size = New System.Drawing.Size(37, 37)
        Me.optBarY_2.TabIndex = 2
        Me.optBarY_2.UseVisualStyleBackColor = True
        '
        'optBarY_1
        '
        Me.optBarY_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarY_1.Location = New System.Drawing.Point(48, 20)
        Me.optBarY_1.Name = "optBarY_1"
        Me.optBarY_1.Size = New System.Drawing.Size(37, 37)
        Me.optBarY_1.TabIndex = 1
        Me.optBarY_1.UseVisualStyleBackColor = True
        '
        'optBarY_0
        '
        Me.optBarY_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarY_0.Location = New System.Drawing.Point(8, 20)
        Me.optBarY_0.Name = "optBarY_0"
        Me.optBarY_0.Size = New System.Drawing.Size(37, 37)
        Me.optBarY_0.TabIndex = 0
        Me.optBarY_0.Text = "なし"
        Me.optBarY_0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optBarX_3)
        Me.GroupBox2.Controls.Add(Me.optBarX_2)
        Me.GroupBox2.Controls.Add(Me.optBarX_1)
        Me.GroupBox2.Controls.Add(Me.optBarX_0)
        Me.GroupBox2.Location = New System.Drawing.Point(188, 92)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(172, 68)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "X誤差(&X):"
        '
        'optBarX_3
        '
        Me.optBarX_3.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarX_3.Location = New System.Drawing.Point(128, 20)
        Me.optBarX_3.Name = "optBarX_3"
        Me.optBarX_3.Size = New System.Drawing.Size(37, 37)
        Me.optBarX_3.TabIndex = 3
        Me.optBarX_3.UseVisualStyleBackColor = True
        '
        'optBarX_2
        '
        Me.optBarX_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarX_2.Location = New System.Drawing.Point(88, 20)
        Me.optBarX_2.Name = "optBarX_2"
        Me.optBarX_2.Size = New System.Drawing.Size(37, 37)
        Me.optBarX_2.TabIndex = 2
        Me.optBarX_2.UseVisualStyleBackColor = True
        '
        'optBarX_1
        '
        Me.optBarX_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarX_1.Location = New System.Drawing.Point(48, 20)
        Me.optBarX_1.Name = "optBarX_1"
        Me.optBarX_1.Size = New System.Drawing.Size(37, 37)
        Me.optBarX_1.TabIndex = 1
        Me.optBarX_1.UseVisualStyleBackColor = True
        '
        'optBarX_0
        '
        Me.optBarX_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBarX_0.Checked = True
        Me.optBarX_0.Location = New System.Drawing.Point(8, 20)
        Me.optBarX_0.Name = "optBarX_0"
        Me.optBarX_0.Size = New System.Drawing.Size(37, 37)
        Me.optBarX_0.TabIndex = 0
        Me.optBarX_0.TabStop = True
        Me.optBarX_0.Text = "なし"
        Me.optBarX_0.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblComment)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 264)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(352, 112)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "説明:"
        '
        'lblComment
        '
        Me.lblComment.Location = New System.Drawing.Point(12, 20)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(332, 84)
        Me.lblComment.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(300, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(300, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(300, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 11
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optOrder_2)
        Me.GroupBox4.Controls.Add(Me.optOrder_1)
        Me.GroupBox4.Controls.Add(Me.optOrder_0)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(352, 84)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "X誤差の順序(&O):"
        '
        'optOrder_2
        '
        Me.optOrder_2.AutoSize = True
        Me.optOrder_2.Location = New System.Drawing.Point(12, 60)
        Me.optOrder_2.Name = "optOrder_2"
        Me.optOrder_2.Size = New System.Drawing.Size(192, 17)
        Me.optOrder_2.TabIndex = 2
        Me.optOrder_2.Text = "Xデータ, X誤差, Yデータ, Y誤差"
        Me.optOrder_2.UseVisualStyleBackColor = True
        '
        'optOrder_1
        '
        Me.optOrder_1.AutoSize = True
        Me.optOrder_1.Location = New System.Drawing.Point(12, 40)
        Me.optOrder_1.Name = "optOrder_1"
        Me.optOrder_1.Size = New System.Drawing.Size(192, 17)
        Me.optOrder_1.TabIndex = 1
        Me.optOrder_1.Text = "Xデータ, Yデータ, X誤差, Y誤差"
        Me.optOrder_1.UseVisualStyleBackColor = True
        '
        'optOrder_0
        '
        Me.optOrder_0.AutoSize = True
        Me.optOrder_0.Checked = True
        Me.optOrder_0.Location = New System.Drawing.Point(12, 20)
        Me.optOrder_0.Name = "optOrder_0"
        Me.optOrder_0.Size = New System.Drawing.Size(192, 17)
        Me.optOrder_0.TabIndex = 0
        Me.optOrder_0.TabStop = True
        Me.optOrder_0.Text = "Xデータ, Yデータ, Y誤差, X誤差"
        Me.optOrder_0.UseVisualStyleBackColor = True
        '
        'txtLength
        '
        Me.txtLength.DisableF2Edit = False
        Me.txtLength.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLength.Location = New System.Drawing.Point(156, 64)
        Me.txtLength.Maximum = 32767.0!
        Me.txtLength.Minimum = 0.0!
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(68, 20)
        Me.txtLength.SmallChange = 1.0!
        Me.txtLength.SpinDisabled = False
        Me.txtLength.TabIndex = 3
        Me.txtLength.Text = "10"
        Me.txtLength.ToolTipString = "終端のサイズをピクセル単位で設定します。"
        '
        'frmErrorBar
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(410, 388)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLength)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkErrAft)
        Me.Controls.Add(Me.chkXYPlot)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrorBar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "エラーバーの系列の設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkXYPlot As System.Windows.Forms.CheckBox
    Friend WithEvents chkErrAft As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLength As SpinButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optBarY_0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optBarY_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optBarY_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optBarY_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optBarX_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optBarX_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optBarX_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optBarX_0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optOrder_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optOrder_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optOrder_1 As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
