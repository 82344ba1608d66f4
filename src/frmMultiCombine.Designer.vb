<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiCombine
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
        Me.txtPages = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optString_2 = New System.Windows.Forms.RadioButton
        Me.optString_1 = New System.Windows.Forms.RadioButton
        Me.optString_0 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkVertexMarker = New System.Windows.Forms.CheckBox
        Me.optLineGroup_2 = New System.Windows.Forms.RadioButton
        Me.optLineGroup_1 = New System.Windows.Forms.RadioButton
        Me.optLineGroup_0 = New System.Windows.Forms.RadioButton
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblNumPages = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(262, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "複数ページを合成して新しいページを作成します。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "合成元ページ(&P):"
        '
        'txtPages
        '
        Me.txtPages.Location = New System.Drawing.Point(8, 50)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(287, 20)
        Me.txtPages.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optString_2)
        Me.GroupBox1.Controls.Add(Me.optString_1)
        Me.GroupBox1.Controls.Add(Me.optString_0)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 79)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 89)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "同じ配置で文字列が違う基本図形オブジェクト:"
        '
        'optString_2
        '
        Me.optString_2.AutoSize = True
        Me.optString_2.Location = New System.Drawing.Point(12, 65)
        Me.optString_2.Name = "optString_2"
        Me.optString_2.Size = New System.Drawing.Size(249, 17)
        Me.optString_2.TabIndex = 2
        Me.optString_2.Text = "最後のページの文字列のみを反映させる(&L)"
        Me.optString_2.UseVisualStyleBackColor = True
        '
        'optString_1
        '
        Me.optString_1.AutoSize = True
        Me.optString_1.Location = New System.Drawing.Point(12, 42)
        Me.optString_1.Name = "optString_1"
        Me.optString_1.Size = New System.Drawing.Size(249, 17)
        Me.optString_1.TabIndex = 1
        Me.optString_1.Text = "最初のページの文字列のみを反映させる(&F)"
        Me.optString_1.UseVisualStyleBackColor = True
        '
        'optString_0
        '
        Me.optString_0.AutoSize = True
        Me.optString_0.Checked = True
        Me.optString_0.Location = New System.Drawing.Point(12, 19)
        Me.optString_0.Name = "optString_0"
        Me.optString_0.Size = New System.Drawing.Size(187, 17)
        Me.optString_0.TabIndex = 0
        Me.optString_0.TabStop = True
        Me.optString_0.Text = "文字列を改行区切りで合成(&B)"
        Me.optString_0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkVertexMarker)
        Me.GroupBox2.Controls.Add(Me.optLineGroup_2)
        Me.GroupBox2.Controls.Add(Me.optLineGroup_1)
        Me.GroupBox2.Controls.Add(Me.optLineGroup_0)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 174)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(285, 116)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "同じ配置でグループ化された直線オブジェクト:"
        '
        'chkVertexMarker
        '
        Me.chkVertexMarker.AutoSize = True
        Me.chkVertexMarker.Enabled = False
        Me.chkVertexMarker.Location = New System.Drawing.Point(28, 64)
        Me.chkVertexMarker.Name = "chkVertexMarker"
        Me.chkVertexMarker.Size = New System.Drawing.Size(237, 17)
        Me.chkVertexMarker.TabIndex = 2
        Me.chkVertexMarker.Text = "線の種類と頂点のマーカーも区別する(&M)"
        Me.chkVertexMarker.UseVisualStyleBackColor = True
        '
        'optLineGroup_2
        '
        Me.optLineGroup_2.AutoSize = True
        Me.optLineGroup_2.Location = New System.Drawing.Point(12, 88)
        Me.optLineGroup_2.Name = "optLineGroup_2"
        Me.optLineGroup_2.Size = New System.Drawing.Size(207, 17)
        Me.optLineGroup_2.TabIndex = 3
        Me.optLineGroup_2.Text = "すべて別のグループのままで合成(&D)"
        Me.optLineGroup_2.UseVisualStyleBackColor = True
        '
        'optLineGroup_1
        '
        Me.optLineGroup_1.AutoSize = True
        Me.optLineGroup_1.Location = New System.Drawing.Point(12, 42)
        Me.optLineGroup_1.Name = "optLineGroup_1"
        Me.optLineGroup_1.Size = New System.Drawing.Size(198, 17)
        Me.optLineGroup_1.TabIndex = 1
        Me.optLineGroup_1.Text = "線の色別に別のグループに統合(&I)"
        Me.optLineGroup_1.UseVisualStyleBackColor = True
        '
        'optLineGroup_0
        '
        Me.optLineGroup_0.AutoSize = True
        Me.optLineGroup_0.Checked = True
        Me.optLineGroup_0.Location = New System.Drawing.Point(12, 19)
        Me.optLineGroup_0.Name = "optLineGroup_0"
        Me.optLineGroup_0.Size = New System.Drawing.Size(247, 17)
        Me.optLineGroup_0.TabIndex = 0
        Me.optLineGroup_0.TabStop = True
        Me.optLineGroup_0.Text = "線の色にかかわらず1つのグループに統合(&U)"
        Me.optLineGroup_0.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(312, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(312, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(312, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblNumPages
        '
        Me.lblNumPages.AutoSize = True
        Me.lblNumPages.Location = New System.Drawing.Point(154, 32)
        Me.lblNumPages.Name = "lblNumPages"
        Me.lblNumPages.Size = New System.Drawing.Size(93, 13)
        Me.lblNumPages.TabIndex = 9
        Me.lblNumPages.Text = "合計ページ数: 0"
        '
        'frmMultiCombine
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(423, 298)
        Me.Controls.Add(Me.lblNumPages)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtPages)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultiCombine"
        Me.Text = "複数ページを合成"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPages As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optString_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optString_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optString_0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optLineGroup_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optLineGroup_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optLineGroup_0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkVertexMarker As System.Windows.Forms.CheckBox
    Friend WithEvents lblNumPages As System.Windows.Forms.Label
End Class
