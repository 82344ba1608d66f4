<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChgFont
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントー覧を消去します。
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
        Me.cmbFont1 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbFont2 = New System.Windows.Forms.ComboBox
        Me.chkJpnToEng = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.optMode0 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "置換前フォント(&F):"
        '
        'cmbFont1
        '
        Me.cmbFont1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFont1.FormattingEnabled = True
        Me.cmbFont1.Location = New System.Drawing.Point(112, 8)
        Me.cmbFont1.Name = "cmbFont1"
        Me.cmbFont1.Size = New System.Drawing.Size(252, 21)
        Me.cmbFont1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "置換後フォント(&T):"
        '
        'cmbFont2
        '
        Me.cmbFont2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFont2.FormattingEnabled = True
        Me.cmbFont2.Location = New System.Drawing.Point(112, 36)
        Me.cmbFont2.Name = "cmbFont2"
        Me.cmbFont2.Size = New System.Drawing.Size(252, 21)
        Me.cmbFont2.TabIndex = 3
        '
        'chkJpnToEng
        '
        Me.chkJpnToEng.AutoSize = True
        Me.chkJpnToEng.Location = New System.Drawing.Point(12, 72)
        Me.chkJpnToEng.Name = "chkJpnToEng"
        Me.chkJpnToEng.Size = New System.Drawing.Size(233, 17)
        Me.chkJpnToEng.TabIndex = 4
        Me.chkJpnToEng.Text = "日本語フォントを英文フォントに変える(&J)"
        Me.chkJpnToEng.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(268, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "[ＭＳ 明朝][ＭＳ Ｐ明朝] → [Times New Roman]"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(36, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(214, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "[ＭＳ ゴシック][ＭＳ Ｐゴシック] → [Arial]"
        '
        'optMode0
        '
        Me.optMode0.AutoSize = True
        Me.optMode0.Checked = True
        Me.optMode0.Location = New System.Drawing.Point(12, 132)
        Me.optMode0.Name = "optMode0"
        Me.optMode0.Size = New System.Drawing.Size(178, 17)
        Me.optMode0.TabIndex = 7
        Me.optMode0.TabStop = True
        Me.optMode0.Text = "このページのフォントを置換(&P)"
        Me.optMode0.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 156)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(201, 17)
        Me.RadioButton1.TabIndex = 8
        Me.RadioButton1.Text = "すべてのページのフォントを置換(&A)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(372, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(372, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmChgFont
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(481, 185)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.optMode0)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkJpnToEng)
        Me.Controls.Add(Me.cmbFont2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbFont1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChgFont"
        Me.Text = "フォントの置換"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbFont1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbFont2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkJpnToEng As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents optMode0 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
End Class
