<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCanvas
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkAutoCalc = New System.Windows.Forms.CheckBox
        Me.optType_0 = New System.Windows.Forms.RadioButton
        Me.optType_1 = New System.Windows.Forms.RadioButton
        Me.optType_2 = New System.Windows.Forms.RadioButton
        Me.optType_3 = New System.Windows.Forms.RadioButton
        Me.optType_4 = New System.Windows.Forms.RadioButton
        Me.optType_5 = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSize_0 = New System.Windows.Forms.Button
        Me.cmdSize_1 = New System.Windows.Forms.Button
        Me.cmdSize_2 = New System.Windows.Forms.Button
        Me.cmdSize_5 = New System.Windows.Forms.Button
        Me.cmdSize_6 = New System.Windows.Forms.Button
        Me.cmdSize_7 = New System.Windows.Forms.Button
        Me.optType_6 = New System.Windows.Forms.RadioButton
        Me.optType_7 = New System.Windows.Forms.RadioButton
        Me.cmdSize_3 = New System.Windows.Forms.Button
        Me.cmdSize_4 = New System.Windows.Forms.Button
        Me.txtHeight = New MetafileComposer.XText
        Me.txtWidth = New MetafileComposer.XText
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "横幅(&W):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "高さ(&H):"
        '
        'chkAutoCalc
        '
        Me.chkAutoCalc.AutoSize = True
        Me.chkAutoCalc.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkAutoCalc.Location = New System.Drawing.Point(12, 68)
        Me.chkAutoCalc.Name = "chkAutoCalc"
        Me.chkAutoCalc.Size = New System.Drawing.Size(227, 17)
        Me.chkAutoCalc.TabIndex = 4
        Me.chkAutoCalc.Text = "選択した用紙に合わせて高さを計算(&C)"
        Me.chkAutoCalc.UseVisualStyleBackColor = True
        '
        'optType_0
        '
        Me.optType_0.AutoSize = True
        Me.optType_0.Checked = True
        Me.optType_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_0.Location = New System.Drawing.Point(24, 92)
        Me.optType_0.Name = "optType_0"
        Me.optType_0.Size = New System.Drawing.Size(168, 17)
        Me.optType_0.TabIndex = 5
        Me.optType_0.TabStop = True
        Me.optType_0.Text = "A4縦、B4縦 等 (1 : 1.414)"
        Me.optType_0.UseVisualStyleBackColor = True
        '
        'optType_1
        '
        Me.optType_1.AutoSize = True
        Me.optType_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_1.Location = New System.Drawing.Point(24, 116)
        Me.optType_1.Name = "optType_1"
        Me.optType_1.Size = New System.Drawing.Size(168, 17)
        Me.optType_1.TabIndex = 6
        Me.optType_1.Text = "A4横、B4横 等 (1.414 : 1)"
        Me.optType_1.UseVisualStyleBackColor = True
        '
        'optType_2
        '
        Me.optType_2.AutoSize = True
        Me.optType_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_2.Location = New System.Drawing.Point(24, 140)
        Me.optType_2.Name = "optType_2"
        Me.optType_2.Size = New System.Drawing.Size(122, 17)
        Me.optType_2.TabIndex = 7
        Me.optType_2.Text = "レター縦 (8.5 : 11)"
        Me.optType_2.UseVisualStyleBackColor = True
        '
        'optType_3
        '
        Me.optType_3.AutoSize = True
        Me.optType_3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_3.Location = New System.Drawing.Point(24, 164)
        Me.optType_3.Name = "optType_3"
        Me.optType_3.Size = New System.Drawing.Size(122, 17)
        Me.optType_3.TabIndex = 8
        Me.optType_3.Text = "レター横 (11 : 8.5)"
        Me.optType_3.UseVisualStyleBackColor = True
        '
        'optType_4
        '
        Me.optType_4.AutoSize = True
        Me.optType_4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_4.Location = New System.Drawing.Point(24, 188)
        Me.optType_4.Name = "optType_4"
        Me.optType_4.Size = New System.Drawing.Size(135, 17)
        Me.optType_4.TabIndex = 9
        Me.optType_4.Text = "はがき縦 (100 : 148)"
        Me.optType_4.UseVisualStyleBackColor = True
        '
        'optType_5
        '
        Me.optType_5.AutoSize = True
        Me.optType_5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_5.Location = New System.Drawing.Point(24, 212)
        Me.optType_5.Name = "optType_5"
        Me.optType_5.Size = New System.Drawing.Size(135, 17)
        Me.optType_5.TabIndex = 10
        Me.optType_5.Text = "はがき横 (148 : 100)"
        Me.optType_5.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(245, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(245, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSize_0
        '
        Me.cmdSize_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_0.Location = New System.Drawing.Point(245, 66)
        Me.cmdSize_0.Name = "cmdSize_0"
        Me.cmdSize_0.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_0.TabIndex = 15
        Me.cmdSize_0.Text = "640 × 480"
        Me.cmdSize_0.UseVisualStyleBackColor = True
        '
        'cmdSize_1
        '
        Me.cmdSize_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_1.Location = New System.Drawing.Point(245, 92)
        Me.cmdSize_1.Name = "cmdSize_1"
        Me.cmdSize_1.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_1.TabIndex = 16
        Me.cmdSize_1.Text = "800 × 600"
        Me.cmdSize_1.UseVisualStyleBackColor = True
        '
        'cmdSize_2
        '
        Me.cmdSize_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_2.Location = New System.Drawing.Point(245, 118)
        Me.cmdSize_2.Name = "cmdSize_2"
        Me.cmdSize_2.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_2.TabIndex = 17
        Me.cmdSize_2.Text = "1024 × 768"
        Me.cmdSize_2.UseVisualStyleBackColor = True
        '
        'cmdSize_5
        '
        Me.cmdSize_5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_5.Location = New System.Drawing.Point(245, 196)
        Me.cmdSize_5.Name = "cmdSize_5"
        Me.cmdSize_5.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_5.TabIndex = 20
        Me.cmdSize_5.Text = "480 × 640"
        Me.cmdSize_5.UseVisualStyleBackColor = True
        '
        'cmdSize_6
        '
        Me.cmdSize_6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_6.Location = New System.Drawing.Point(245, 222)
        Me.cmdSize_6.Name = "cmdSize_6"
        Me.cmdSize_6.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_6.TabIndex = 21
        Me.cmdSize_6.Text = "600 × 800"
        Me.cmdSize_6.UseVisualStyleBackColor = True
        '
        'cmdSize_7
        '
        Me.cmdSize_7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_7.Location = New System.Drawing.Point(245, 248)
        Me.cmdSize_7.Name = "cmdSize_7"
        Me.cmdSize_7.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_7.TabIndex = 22
        Me.cmdSize_7.Text = "768 × 1024"
        Me.cmdSize_7.UseVisualStyleBackColor = True
        '
        'optType_6
        '
        Me.optType_6.AutoSize = True
        Me.optType_6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_6.Location = New System.Drawing.Point(24, 236)
        Me.optType_6.Name = "optType_6"
        Me.optType_6.Size = New System.Drawing.Size(95, 17)
        Me.optType_6.TabIndex = 11
        Me.optType_6.Text = "スライド(4 : 3)"
        Me.optType_6.UseVisualStyleBackColor = True
        '
        'optType_7
        '
        Me.optType_7.AutoSize = True
        Me.optType_7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optType_7.Location = New System.Drawing.Point(24, 260)
        Me.optType_7.Name = "optType_7"
        Me.optType_7.Size = New System.Drawing.Size(102, 17)
        Me.optType_7.TabIndex = 12
        Me.optType_7.Text = "スライド(16 : 9)"
        Me.optType_7.UseVisualStyleBackColor = True
        '
        'cmdSize_3
        '
        Me.cmdSize_3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_3.Location = New System.Drawing.Point(245, 144)
        Me.cmdSize_3.Name = "cmdSize_3"
        Me.cmdSize_3.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_3.TabIndex = 18
        Me.cmdSize_3.Text = "1280 × 720"
        Me.cmdSize_3.UseVisualStyleBackColor = True
        '
        'cmdSize_4
        '
        Me.cmdSize_4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSize_4.Location = New System.Drawing.Point(245, 170)
        Me.cmdSize_4.Name = "cmdSize_4"
        Me.cmdSize_4.Size = New System.Drawing.Size(100, 24)
        Me.cmdSize_4.TabIndex = 19
        Me.cmdSize_4.Text = "1920 × 1080"
        Me.cmdSize_4.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.DisableAutoSelect = False
        Me.txtHeight.DisableF2Edit = False
        Me.txtHeight.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHeight.HandleReturn = False
        Me.txtHeight.Location = New System.Drawing.Point(68, 32)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(100, 20)
        Me.txtHeight.TabIndex = 3
        Me.txtHeight.Text = "600"
        '
        'txtWidth
        '
        Me.txtWidth.DisableAutoSelect = False
        Me.txtWidth.DisableF2Edit = False
        Me.txtWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWidth.HandleReturn = False
        Me.txtWidth.Location = New System.Drawing.Point(68, 8)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(100, 20)
        Me.txtWidth.TabIndex = 1
        Me.txtWidth.Text = "800"
        '
        'frmCanvas
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(356, 298)
        Me.Controls.Add(Me.cmdSize_4)
        Me.Controls.Add(Me.cmdSize_3)
        Me.Controls.Add(Me.optType_7)
        Me.Controls.Add(Me.optType_6)
        Me.Controls.Add(Me.txtHeight)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.cmdSize_7)
        Me.Controls.Add(Me.cmdSize_6)
        Me.Controls.Add(Me.cmdSize_5)
        Me.Controls.Add(Me.cmdSize_2)
        Me.Controls.Add(Me.cmdSize_1)
        Me.Controls.Add(Me.cmdSize_0)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.optType_5)
        Me.Controls.Add(Me.optType_4)
        Me.Controls.Add(Me.optType_3)
        Me.Controls.Add(Me.optType_2)
        Me.Controls.Add(Me.optType_1)
        Me.Controls.Add(Me.optType_0)
        Me.Controls.Add(Me.chkAutoCalc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCanvas"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "キャンバスのサイズ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkAutoCalc As System.Windows.Forms.CheckBox
    Friend WithEvents optType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_3 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_4 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_5 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSize_0 As System.Windows.Forms.Button
    Friend WithEvents cmdSize_1 As System.Windows.Forms.Button
    Friend WithEvents cmdSize_2 As System.Windows.Forms.Button
    Friend WithEvents cmdSize_5 As System.Windows.Forms.Button
    Friend WithEvents cmdSize_6 As System.Windows.Forms.Button
    Friend WithEvents cmdSize_7 As System.Windows.Forms.Button
    Friend WithEvents txtWidth As XText
    Friend WithEvents txtHeight As XText
    Friend WithEvents optType_6 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_7 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSize_3 As System.Windows.Forms.Button
    Friend WithEvents cmdSize_4 As System.Windows.Forms.Button
End Class
