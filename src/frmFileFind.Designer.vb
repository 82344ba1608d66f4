<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileFind
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileFind))
    Me.Label1 = New System.Windows.Forms.Label()
    Me.txtPath = New System.Windows.Forms.TextBox()
    Me.chkSubdir = New System.Windows.Forms.CheckBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.lblResult = New System.Windows.Forms.Label()
    Me.ListBox1 = New System.Windows.Forms.ListBox()
    Me.cmdPath = New System.Windows.Forms.Button()
    Me.cmdFindStart = New System.Windows.Forms.Button()
    Me.cmdFileOpen = New System.Windows.Forms.Button()
    Me.cmdAbort = New System.Windows.Forms.Button()
    Me.cmdCloseDialog = New System.Windows.Forms.Button()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.txtName = New MetafileComposer.XText()
    Me.txtWord = New MetafileComposer.XText()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Label1.Location = New System.Drawing.Point(8, 12)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(77, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "検索場所(&L):"
    '
    'txtPath
    '
    Me.txtPath.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.txtPath.Location = New System.Drawing.Point(8, 28)
    Me.txtPath.Multiline = True
    Me.txtPath.Name = "txtPath"
    Me.txtPath.Size = New System.Drawing.Size(292, 40)
    Me.txtPath.TabIndex = 1
    '
    'chkSubdir
    '
    Me.chkSubdir.AutoSize = True
    Me.chkSubdir.Checked = True
    Me.chkSubdir.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkSubdir.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.chkSubdir.Location = New System.Drawing.Point(8, 76)
    Me.chkSubdir.Name = "chkSubdir"
    Me.chkSubdir.Size = New System.Drawing.Size(174, 17)
    Me.chkSubdir.TabIndex = 3
    Me.chkSubdir.Text = "サブディレクトリも検索する(&S)"
    Me.chkSubdir.UseVisualStyleBackColor = True
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Label2.Location = New System.Drawing.Point(8, 151)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(159, 13)
    Me.Label2.TabIndex = 6
    Me.Label2.Text = "ファイル中に含まれる語句(&W):"
    '
    'lblResult
    '
    Me.lblResult.AutoSize = True
    Me.lblResult.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblResult.Location = New System.Drawing.Point(8, 195)
    Me.lblResult.Name = "lblResult"
    Me.lblResult.Size = New System.Drawing.Size(78, 13)
    Me.lblResult.TabIndex = 9
    Me.lblResult.Text = "検索結果(&R):"
    '
    'ListBox1
    '
    Me.ListBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.ListBox1.FormattingEnabled = True
    Me.ListBox1.Location = New System.Drawing.Point(8, 211)
    Me.ListBox1.Name = "ListBox1"
    Me.ListBox1.Size = New System.Drawing.Size(396, 160)
    Me.ListBox1.TabIndex = 10
    '
    'cmdPath
    '
    Me.cmdPath.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.cmdPath.Location = New System.Drawing.Point(308, 26)
    Me.cmdPath.Name = "cmdPath"
    Me.cmdPath.Size = New System.Drawing.Size(96, 24)
    Me.cmdPath.TabIndex = 2
    Me.cmdPath.Text = "参照(&B)..."
    Me.cmdPath.UseVisualStyleBackColor = True
    '
    'cmdFindStart
    '
    Me.cmdFindStart.Enabled = False
    Me.cmdFindStart.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.cmdFindStart.Location = New System.Drawing.Point(308, 165)
    Me.cmdFindStart.Name = "cmdFindStart"
    Me.cmdFindStart.Size = New System.Drawing.Size(96, 24)
    Me.cmdFindStart.TabIndex = 8
    Me.cmdFindStart.Text = "検索(&F)"
    Me.cmdFindStart.UseVisualStyleBackColor = True
    '
    'cmdFileOpen
    '
    Me.cmdFileOpen.Enabled = False
    Me.cmdFileOpen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.cmdFileOpen.Location = New System.Drawing.Point(8, 375)
    Me.cmdFileOpen.Name = "cmdFileOpen"
    Me.cmdFileOpen.Size = New System.Drawing.Size(116, 24)
    Me.cmdFileOpen.TabIndex = 11
    Me.cmdFileOpen.Text = "ファイルを開く(&O)"
    Me.cmdFileOpen.UseVisualStyleBackColor = True
    '
    'cmdAbort
    '
    Me.cmdAbort.Enabled = False
    Me.cmdAbort.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.cmdAbort.Location = New System.Drawing.Point(128, 375)
    Me.cmdAbort.Name = "cmdAbort"
    Me.cmdAbort.Size = New System.Drawing.Size(116, 24)
    Me.cmdAbort.TabIndex = 12
    Me.cmdAbort.Text = "検索中止(&A)"
    Me.cmdAbort.UseVisualStyleBackColor = True
    '
    'cmdCloseDialog
    '
    Me.cmdCloseDialog.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.cmdCloseDialog.Location = New System.Drawing.Point(304, 375)
    Me.cmdCloseDialog.Name = "cmdCloseDialog"
    Me.cmdCloseDialog.Size = New System.Drawing.Size(100, 24)
    Me.cmdCloseDialog.TabIndex = 13
    Me.cmdCloseDialog.Text = "閉じる(&C)"
    Me.cmdCloseDialog.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Label3.Location = New System.Drawing.Point(8, 105)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(128, 13)
    Me.Label3.TabIndex = 4
    Me.Label3.Text = "検索対象ファイル名(&N):"
    '
    'txtName
    '
    Me.txtName.DisableAutoSelect = False
    Me.txtName.DisableF2Edit = False
    Me.txtName.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.txtName.HandleReturn = True
    Me.txtName.Location = New System.Drawing.Point(8, 121)
    Me.txtName.Name = "txtName"
    Me.txtName.Size = New System.Drawing.Size(292, 20)
    Me.txtName.TabIndex = 5
    Me.txtName.Text = "*.mfx"
    '
    'txtWord
    '
    Me.txtWord.DisableAutoSelect = False
    Me.txtWord.DisableF2Edit = False
    Me.txtWord.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.txtWord.HandleReturn = True
    Me.txtWord.Location = New System.Drawing.Point(8, 167)
    Me.txtWord.Name = "txtWord"
    Me.txtWord.Size = New System.Drawing.Size(292, 20)
    Me.txtWord.TabIndex = 7
    '
    'frmFileFind
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(413, 408)
    Me.Controls.Add(Me.txtName)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.txtWord)
    Me.Controls.Add(Me.cmdCloseDialog)
    Me.Controls.Add(Me.cmdAbort)
    Me.Controls.Add(Me.cmdFileOpen)
    Me.Controls.Add(Me.cmdFindStart)
    Me.Controls.Add(Me.cmdPath)
    Me.Controls.Add(Me.ListBox1)
    Me.Controls.Add(Me.lblResult)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.chkSubdir)
    Me.Controls.Add(Me.txtPath)
    Me.Controls.Add(Me.Label1)
    Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmFileFind"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "mfxファイルの検索"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents txtPath As System.Windows.Forms.TextBox
  Friend WithEvents chkSubdir As System.Windows.Forms.CheckBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents lblResult As System.Windows.Forms.Label
  Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
  Friend WithEvents cmdPath As System.Windows.Forms.Button
  Friend WithEvents cmdFindStart As System.Windows.Forms.Button
  Friend WithEvents cmdFileOpen As System.Windows.Forms.Button
  Friend WithEvents cmdAbort As System.Windows.Forms.Button
  Friend WithEvents cmdCloseDialog As System.Windows.Forms.Button
  Friend WithEvents txtWord As MetafileComposer.XText
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents txtName As MetafileComposer.XText
#End Region
End Class
