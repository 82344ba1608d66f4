<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiCopy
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtPages = New XText
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkMarkerMatch = New System.Windows.Forms.CheckBox
        Me.chkMColorMatch = New System.Windows.Forms.CheckBox
        Me.chkLStyleMatch = New System.Windows.Forms.CheckBox
        Me.chkLColorMatch = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 36)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "アクティブオブジェクトと同じ種類、同じ配置のオブジェクトを複数のページからコピーします。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "コピー元ページ(&P):"
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(296, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(296, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(296, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtPages
        '
        Me.txtPages.DisableAutoSelect = False
        Me.txtPages.DisableF2Edit = False
        Me.txtPages.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPages.HandleReturn = False
        Me.txtPages.Location = New System.Drawing.Point(8, 64)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(280, 20)
        Me.txtPages.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMarkerMatch)
        Me.GroupBox1.Controls.Add(Me.chkMColorMatch)
        Me.GroupBox1.Controls.Add(Me.chkLStyleMatch)
        Me.GroupBox1.Controls.Add(Me.chkLColorMatch)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 92)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(276, 104)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "コピーするオブジェクトの絞込み:"
        '
        'chkMarkerMatch
        '
        Me.chkMarkerMatch.AutoSize = True
        Me.chkMarkerMatch.Location = New System.Drawing.Point(12, 60)
        Me.chkMarkerMatch.Name = "chkMarkerMatch"
        Me.chkMarkerMatch.Size = New System.Drawing.Size(241, 17)
        Me.chkMarkerMatch.TabIndex = 9
        Me.chkMarkerMatch.Text = "マーカーの図形が一致するものをコピー(&M)"
        Me.chkMarkerMatch.UseVisualStyleBackColor = True
        '
        'chkMColorMatch
        '
        Me.chkMColorMatch.AutoSize = True
        Me.chkMColorMatch.Location = New System.Drawing.Point(12, 80)
        Me.chkMColorMatch.Name = "chkMColorMatch"
        Me.chkMColorMatch.Size = New System.Drawing.Size(227, 17)
        Me.chkMColorMatch.TabIndex = 10
        Me.chkMColorMatch.Text = "マーカーの色が一致するものをコピー(&C)"
        Me.chkMColorMatch.UseVisualStyleBackColor = True
        '
        'chkLStyleMatch
        '
        Me.chkLStyleMatch.AutoSize = True
        Me.chkLStyleMatch.Location = New System.Drawing.Point(12, 40)
        Me.chkLStyleMatch.Name = "chkLStyleMatch"
        Me.chkLStyleMatch.Size = New System.Drawing.Size(224, 17)
        Me.chkLStyleMatch.TabIndex = 8
        Me.chkLStyleMatch.Text = "線のスタイルが一致するものをコピー(&S)"
        Me.chkLStyleMatch.UseVisualStyleBackColor = True
        '
        'chkLColorMatch
        '
        Me.chkLColorMatch.AutoSize = True
        Me.chkLColorMatch.Location = New System.Drawing.Point(12, 20)
        Me.chkLColorMatch.Name = "chkLColorMatch"
        Me.chkLColorMatch.Size = New System.Drawing.Size(197, 17)
        Me.chkLColorMatch.TabIndex = 7
        Me.chkLColorMatch.Text = "線の色が一致するものをコピー(&L)"
        Me.chkLColorMatch.UseVisualStyleBackColor = True
        '
        'frmMultiCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 205)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtPages)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultiCopy"
        Me.Text = "複数ページからオブジェクトをコピー"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPages As MetafileComposer.XText
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMarkerMatch As System.Windows.Forms.CheckBox
    Friend WithEvents chkMColorMatch As System.Windows.Forms.CheckBox
    Friend WithEvents chkLStyleMatch As System.Windows.Forms.CheckBox
    Friend WithEvents chkLColorMatch As System.Windows.Forms.CheckBox
End Class
