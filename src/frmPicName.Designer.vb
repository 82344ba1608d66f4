<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPicName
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
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.optType_0 = New System.Windows.Forms.RadioButton()
        Me.optType_1 = New System.Windows.Forms.RadioButton()
        Me.optType_2 = New System.Windows.Forms.RadioButton()
        Me.optType_3 = New System.Windows.Forms.RadioButton()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtName = New MetafileComposer.XText()
        Me.optType_4 = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(8, 8)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(359, 72)
        Me.lblMessage.TabIndex = 0
        '
        'optType_0
        '
        Me.optType_0.AutoSize = True
        Me.optType_0.Location = New System.Drawing.Point(8, 112)
        Me.optType_0.Name = "optType_0"
        Me.optType_0.Size = New System.Drawing.Size(47, 17)
        Me.optType_0.TabIndex = 2
        Me.optType_0.Text = "bmp"
        Me.optType_0.UseVisualStyleBackColor = True
        '
        'optType_1
        '
        Me.optType_1.AutoSize = True
        Me.optType_1.Checked = True
        Me.optType_1.Location = New System.Drawing.Point(68, 112)
        Me.optType_1.Name = "optType_1"
        Me.optType_1.Size = New System.Drawing.Size(44, 17)
        Me.optType_1.TabIndex = 3
        Me.optType_1.TabStop = True
        Me.optType_1.Text = "png"
        Me.optType_1.UseVisualStyleBackColor = True
        '
        'optType_2
        '
        Me.optType_2.AutoSize = True
        Me.optType_2.Location = New System.Drawing.Point(124, 112)
        Me.optType_2.Name = "optType_2"
        Me.optType_2.Size = New System.Drawing.Size(40, 17)
        Me.optType_2.TabIndex = 4
        Me.optType_2.Text = "jpg"
        Me.optType_2.UseVisualStyleBackColor = True
        '
        'optType_3
        '
        Me.optType_3.AutoSize = True
        Me.optType_3.Location = New System.Drawing.Point(176, 112)
        Me.optType_3.Name = "optType_3"
        Me.optType_3.Size = New System.Drawing.Size(38, 17)
        Me.optType_3.TabIndex = 5
        Me.optType_3.Text = "gif"
        Me.optType_3.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(8, 134)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(476, 30)
        Me.lblInfo.TabIndex = 6
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(384, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(384, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.DisableAutoSelect = False
        Me.txtName.DisableF2Edit = False
        Me.txtName.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtName.HandleReturn = False
        Me.txtName.Location = New System.Drawing.Point(8, 84)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(476, 20)
        Me.txtName.TabIndex = 1
        '
        'optType_4
        '
        Me.optType_4.AutoSize = True
        Me.optType_4.Location = New System.Drawing.Point(228, 112)
        Me.optType_4.Name = "optType_4"
        Me.optType_4.Size = New System.Drawing.Size(41, 17)
        Me.optType_4.TabIndex = 9
        Me.optType_4.Text = "tiff"
        Me.optType_4.UseVisualStyleBackColor = True
        '
        'frmPicName
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(491, 165)
        Me.Controls.Add(Me.optType_4)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.optType_3)
        Me.Controls.Add(Me.optType_2)
        Me.Controls.Add(Me.optType_1)
        Me.Controls.Add(Me.optType_0)
        Me.Controls.Add(Me.lblMessage)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPicName"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ピクチャーの貼り付け"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents optType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_3 As System.Windows.Forms.RadioButton
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtName As XText
    Friend WithEvents optType_4 As System.Windows.Forms.RadioButton
End Class
