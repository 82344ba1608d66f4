<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkCompare As System.Windows.Forms.CheckBox
    Friend WithEvents chkFindAll As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtFind As System.Windows.Forms.ComboBox
    Friend WithEvents txtReplace As System.Windows.Forms.ComboBox
    Friend WithEvents chkComplete As System.Windows.Forms.CheckBox
    Friend WithEvents chkEval As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind))
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.chkCompare = New System.Windows.Forms.CheckBox
		Me.chkFindAll = New System.Windows.Forms.CheckBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.txtFind = New System.Windows.Forms.ComboBox
		Me.txtReplace = New System.Windows.Forms.ComboBox
		Me.chkComplete = New System.Windows.Forms.CheckBox
		Me.chkEval = New System.Windows.Forms.CheckBox
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(257, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "指定した文字列を含むオブジェクトを検索します。"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(8, 32)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(92, 13)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "検索文字列(&C):"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(8, 56)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(91, 13)
		Me.Label3.TabIndex = 3
		Me.Label3.Text = "置換文字列(&R):"
		'
		'chkCompare
		'
		Me.chkCompare.AutoSize = True
		Me.chkCompare.Location = New System.Drawing.Point(12, 80)
		Me.chkCompare.Name = "chkCompare"
		Me.chkCompare.Size = New System.Drawing.Size(254, 17)
		Me.chkCompare.TabIndex = 5
		Me.chkCompare.Text = "大文字と小文字、全角と半角を区別する(&U)"
		Me.chkCompare.UseVisualStyleBackColor = True
		'
		'chkFindAll
		'
		Me.chkFindAll.AutoSize = True
		Me.chkFindAll.Location = New System.Drawing.Point(11, 126)
		Me.chkFindAll.Name = "chkFindAll"
		Me.chkFindAll.Size = New System.Drawing.Size(178, 17)
		Me.chkFindAll.TabIndex = 7
		Me.chkFindAll.Text = "このページ以降も検索する(&P)"
		Me.chkFindAll.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(340, 8)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.TabIndex = 8
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(340, 34)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.TabIndex = 9
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'txtFind
		'
		Me.txtFind.FormattingEnabled = True
		Me.txtFind.Location = New System.Drawing.Point(104, 28)
		Me.txtFind.Name = "txtFind"
		Me.txtFind.Size = New System.Drawing.Size(228, 21)
		Me.txtFind.TabIndex = 2
		'
		'txtReplace
		'
		Me.txtReplace.FormattingEnabled = True
		Me.txtReplace.Location = New System.Drawing.Point(104, 52)
		Me.txtReplace.Name = "txtReplace"
		Me.txtReplace.Size = New System.Drawing.Size(228, 21)
		Me.txtReplace.TabIndex = 4
		'
		'chkComplete
		'
		Me.chkComplete.AutoSize = True
		Me.chkComplete.Location = New System.Drawing.Point(11, 103)
		Me.chkComplete.Name = "chkComplete"
		Me.chkComplete.Size = New System.Drawing.Size(264, 17)
		Me.chkComplete.TabIndex = 6
		Me.chkComplete.Text = "文字列全体が一致するものだけを検索する(&A)"
		Me.chkComplete.UseVisualStyleBackColor = True
		'
		'chkEval
		'
		Me.chkEval.AutoSize = True
		Me.chkEval.Location = New System.Drawing.Point(11, 149)
		Me.chkEval.Name = "chkEval"
		Me.chkEval.Size = New System.Drawing.Size(270, 17)
		Me.chkEval.TabIndex = 10
		Me.chkEval.Text = "検索対象文字列を S とした数式で評価する(&N)"
		Me.chkEval.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.DialogResult = System.Windows.Forms.DialogResult.None
		Me.cmdHelp.Location = New System.Drawing.Point(340, 60)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
		Me.cmdHelp.TabIndex = 11
		Me.cmdHelp.Text = "ヘルプ(&H)"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'frmFind
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(449, 177)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.chkEval)
		Me.Controls.Add(Me.chkComplete)
		Me.Controls.Add(Me.txtReplace)
		Me.Controls.Add(Me.txtFind)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.chkFindAll)
		Me.Controls.Add(Me.chkCompare)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFind"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "文字列の検索"
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
#End Region
End Class
