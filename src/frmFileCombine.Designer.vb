<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFileCombine
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkVertexMarker = New System.Windows.Forms.CheckBox()
        Me.optLineGroup_2 = New System.Windows.Forms.RadioButton()
        Me.optLineGroup_1 = New System.Windows.Forms.RadioButton()
        Me.optLineGroup_0 = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optString_2 = New System.Windows.Forms.RadioButton()
        Me.optString_1 = New System.Windows.Forms.RadioButton()
        Me.optString_0 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optPage_2 = New System.Windows.Forms.RadioButton()
        Me.optPage_1 = New System.Windows.Forms.RadioButton()
        Me.cmdPath = New System.Windows.Forms.Button()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.txtPages = New MetafileComposer.XText()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(609, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 14
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkVertexMarker)
        Me.GroupBox2.Controls.Add(Me.optLineGroup_2)
        Me.GroupBox2.Controls.Add(Me.optLineGroup_1)
        Me.GroupBox2.Controls.Add(Me.optLineGroup_0)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 179)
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
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(609, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optString_2)
        Me.GroupBox1.Controls.Add(Me.optString_1)
        Me.GroupBox1.Controls.Add(Me.optString_0)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 89)
        Me.GroupBox1.TabIndex = 4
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
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(609, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(245, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "複数ファイルから対応するページを合成します。"
        '
        'optPage_2
        '
        Me.optPage_2.AutoSize = True
        Me.optPage_2.Location = New System.Drawing.Point(24, 57)
        Me.optPage_2.Name = "optPage_2"
        Me.optPage_2.Size = New System.Drawing.Size(119, 17)
        Me.optPage_2.TabIndex = 2
        Me.optPage_2.Text = "指定したページ(&P)"
        Me.optPage_2.UseVisualStyleBackColor = True
        '
        'optPage_1
        '
        Me.optPage_1.AutoSize = True
        Me.optPage_1.Checked = True
        Me.optPage_1.Location = New System.Drawing.Point(24, 34)
        Me.optPage_1.Name = "optPage_1"
        Me.optPage_1.Size = New System.Drawing.Size(117, 17)
        Me.optPage_1.TabIndex = 1
        Me.optPage_1.TabStop = True
        Me.optPage_1.Text = "すべてのページ(&A)"
        Me.optPage_1.UseVisualStyleBackColor = True
        '
        'cmdPath
        '
        Me.cmdPath.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPath.Location = New System.Drawing.Point(507, 8)
        Me.cmdPath.Name = "cmdPath"
        Me.cmdPath.Size = New System.Drawing.Size(96, 24)
        Me.cmdPath.TabIndex = 8
        Me.cmdPath.Text = "参照(&O)..."
        Me.cmdPath.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPath.Location = New System.Drawing.Point(311, 34)
        Me.txtPath.Multiline = True
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(292, 40)
        Me.txtPath.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(308, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "ファイルの場所(&E):"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(311, 128)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(292, 212)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(308, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "合成対象ファイル名(&N):"
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Location = New System.Drawing.Point(609, 154)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(100, 24)
        Me.cmdSelectAll.TabIndex = 16
        Me.cmdSelectAll.Text = "すべて選択(&S)"
        Me.cmdSelectAll.UseVisualStyleBackColor = True
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(609, 128)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(100, 24)
        Me.cmdUpdate.TabIndex = 15
        Me.cmdUpdate.Text = "更新(&R)"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'txtPages
        '
        Me.txtPages.DisableAutoSelect = False
        Me.txtPages.DisableF2Edit = False
        Me.txtPages.Enabled = False
        Me.txtPages.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPages.HandleReturn = False
        Me.txtPages.Location = New System.Drawing.Point(148, 54)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(149, 20)
        Me.txtPages.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtPages, "カンマ区切りまたは「2-5」のように範囲で指定")
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(311, 102)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(291, 20)
        Me.txtFile.TabIndex = 10
        Me.txtFile.Text = "*.mfx"
        '
        'frmFileCombine
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(716, 350)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.cmdPath)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPages)
        Me.Controls.Add(Me.optPage_2)
        Me.Controls.Add(Me.optPage_1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileCombine"
        Me.Text = "ファイルの合成"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdHelp As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkVertexMarker As CheckBox
    Friend WithEvents optLineGroup_2 As RadioButton
    Friend WithEvents optLineGroup_1 As RadioButton
    Friend WithEvents optLineGroup_0 As RadioButton
    Friend WithEvents cmdCancel As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optString_2 As RadioButton
    Friend WithEvents optString_1 As RadioButton
    Friend WithEvents optString_0 As RadioButton
    Friend WithEvents cmdOK As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtPages As XText
    Friend WithEvents optPage_2 As RadioButton
    Friend WithEvents optPage_1 As RadioButton
    Friend WithEvents cmdPath As Button
    Friend WithEvents txtPath As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmdSelectAll As Button
    Friend WithEvents cmdUpdate As Button
    Friend WithEvents txtFile As TextBox
    Friend WithEvents ToolTip1 As ToolTip
End Class
