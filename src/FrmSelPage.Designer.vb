<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelPage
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
        Me.optPage_0 = New System.Windows.Forms.RadioButton()
        Me.optPage_1 = New System.Windows.Forms.RadioButton()
        Me.optPage_2 = New System.Windows.Forms.RadioButton()
        Me.txtPages = New MetafileComposer.XText()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.chkAllPresentation = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'optPage_0
        '
        Me.optPage_0.AutoSize = True
        Me.optPage_0.Checked = True
        Me.optPage_0.Location = New System.Drawing.Point(12, 12)
        Me.optPage_0.Name = "optPage_0"
        Me.optPage_0.Size = New System.Drawing.Size(112, 17)
        Me.optPage_0.TabIndex = 0
        Me.optPage_0.TabStop = True
        Me.optPage_0.Text = "現在のページ(&C)"
        Me.optPage_0.UseVisualStyleBackColor = True
        '
        'optPage_1
        '
        Me.optPage_1.AutoSize = True
        Me.optPage_1.Location = New System.Drawing.Point(12, 35)
        Me.optPage_1.Name = "optPage_1"
        Me.optPage_1.Size = New System.Drawing.Size(117, 17)
        Me.optPage_1.TabIndex = 1
        Me.optPage_1.TabStop = True
        Me.optPage_1.Text = "すべてのページ(&A)"
        Me.optPage_1.UseVisualStyleBackColor = True
        '
        'optPage_2
        '
        Me.optPage_2.AutoSize = True
        Me.optPage_2.Location = New System.Drawing.Point(12, 58)
        Me.optPage_2.Name = "optPage_2"
        Me.optPage_2.Size = New System.Drawing.Size(119, 17)
        Me.optPage_2.TabIndex = 2
        Me.optPage_2.TabStop = True
        Me.optPage_2.Text = "指定したページ(&P)"
        Me.optPage_2.UseVisualStyleBackColor = True
        '
        'txtPages
        '
        Me.txtPages.DisableAutoSelect = False
        Me.txtPages.DisableF2Edit = False
        Me.txtPages.Enabled = False
        Me.txtPages.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPages.HandleReturn = False
        Me.txtPages.Location = New System.Drawing.Point(28, 81)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(261, 20)
        Me.txtPages.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 150)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(254, 39)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "保存ファイル名には3桁のページ番号が自動的に追加されます。"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(192, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 27
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(192, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 26
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkAllPresentation
        '
        Me.chkAllPresentation.AutoSize = True
        Me.chkAllPresentation.Location = New System.Drawing.Point(12, 118)
        Me.chkAllPresentation.Name = "chkAllPresentation"
        Me.chkAllPresentation.Size = New System.Drawing.Size(269, 17)
        Me.chkAllPresentation.TabIndex = 28
        Me.chkAllPresentation.Text = "プレゼンテーションのすべての状態を出力する(&S)"
        Me.chkAllPresentation.UseVisualStyleBackColor = True
        '
        'frmSelPage
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(301, 195)
        Me.Controls.Add(Me.chkAllPresentation)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPages)
        Me.Controls.Add(Me.optPage_2)
        Me.Controls.Add(Me.optPage_1)
        Me.Controls.Add(Me.optPage_0)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelPage"
        Me.Text = "ページの選択"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents optPage_0 As RadioButton
    Friend WithEvents optPage_1 As RadioButton
    Friend WithEvents optPage_2 As RadioButton
    Friend WithEvents txtPages As XText
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents chkAllPresentation As CheckBox
End Class
