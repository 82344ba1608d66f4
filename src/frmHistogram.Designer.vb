<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmHistogram
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナが生成したコード "
	Public Sub New()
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
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents chkInclusive As System.Windows.Forms.CheckBox
	Friend WithEvents optHistOnly As System.Windows.Forms.RadioButton
	Friend WithEvents optHistY As System.Windows.Forms.RadioButton
	Friend WithEvents optHistX As System.Windows.Forms.RadioButton
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdHelp As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Friend WithEvents txtMin As XText
	Friend WithEvents txtMax As XText
	Friend WithEvents txtNumBins As XText
	Friend WithEvents chkInclude As System.Windows.Forms.CheckBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkInclusive = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optHistOnly = New System.Windows.Forms.RadioButton()
        Me.optHistY = New System.Windows.Forms.RadioButton()
        Me.optHistX = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.chkInclude = New System.Windows.Forms.CheckBox()
        Me.txtNumBins = New MetafileComposer.XText()
        Me.txtMax = New MetafileComposer.XText()
        Me.txtMin = New MetafileComposer.XText()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "最小値(&I):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "最大値(&A):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "区間の数(&N):"
        '
        'chkInclusive
        '
        Me.chkInclusive.AutoSize = True
        Me.chkInclusive.Location = New System.Drawing.Point(12, 120)
        Me.chkInclusive.Name = "chkInclusive"
        Me.chkInclusive.Size = New System.Drawing.Size(200, 17)
        Me.chkInclusive.TabIndex = 7
        Me.chkInclusive.Text = "全区間の外の度数も計算する(&O)"
        Me.ToolTip1.SetToolTip(Me.chkInclusive, "最小値未満と最大値以上の区間を作って計算します。")
        Me.chkInclusive.UseVisualStyleBackColor = True
        '
        'optHistOnly
        '
        Me.optHistOnly.AutoSize = True
        Me.optHistOnly.Checked = True
        Me.optHistOnly.Location = New System.Drawing.Point(12, 143)
        Me.optHistOnly.Name = "optHistOnly"
        Me.optHistOnly.Size = New System.Drawing.Size(161, 17)
        Me.optHistOnly.TabIndex = 8
        Me.optHistOnly.TabStop = True
        Me.optHistOnly.Text = "ヒストグラムのみをコピー(&H)"
        Me.optHistOnly.UseVisualStyleBackColor = True
        '
        'optHistY
        '
        Me.optHistY.AutoSize = True
        Me.optHistY.Location = New System.Drawing.Point(12, 167)
        Me.optHistY.Name = "optHistY"
        Me.optHistY.Size = New System.Drawing.Size(252, 17)
        Me.optHistY.TabIndex = 9
        Me.optHistY.Text = "区間情報をX、ヒストグラムをYとしてコピー(&Y)"
        Me.optHistY.UseVisualStyleBackColor = True
        '
        'optHistX
        '
        Me.optHistX.AutoSize = True
        Me.optHistX.Location = New System.Drawing.Point(12, 191)
        Me.optHistX.Name = "optHistX"
        Me.optHistX.Size = New System.Drawing.Size(252, 17)
        Me.optHistX.TabIndex = 10
        Me.optHistX.Text = "ヒストグラムをX、区間情報をYとしてコピー(&X)"
        Me.optHistX.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(254, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(254, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(254, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 13
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkInclude
        '
        Me.chkInclude.AutoSize = True
        Me.chkInclude.Checked = True
        Me.chkInclude.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInclude.Location = New System.Drawing.Point(12, 97)
        Me.chkInclude.Name = "chkInclude"
        Me.chkInclude.Size = New System.Drawing.Size(268, 17)
        Me.chkInclude.TabIndex = 6
        Me.chkInclude.Text = "最大値と一致する値を最後の区間に含める(&M)"
        Me.chkInclude.UseVisualStyleBackColor = True
        '
        'txtNumBins
        '
        Me.txtNumBins.DisableAutoSelect = False
        Me.txtNumBins.DisableF2Edit = False
        Me.txtNumBins.HandleReturn = False
        Me.txtNumBins.Location = New System.Drawing.Point(128, 62)
        Me.txtNumBins.Name = "txtNumBins"
        Me.txtNumBins.Size = New System.Drawing.Size(108, 20)
        Me.txtNumBins.TabIndex = 5
        Me.txtNumBins.Text = "10"
        '
        'txtMax
        '
        Me.txtMax.DisableAutoSelect = False
        Me.txtMax.DisableF2Edit = False
        Me.txtMax.HandleReturn = False
        Me.txtMax.Location = New System.Drawing.Point(128, 36)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(108, 20)
        Me.txtMax.TabIndex = 3
        Me.txtMax.Text = "100"
        '
        'txtMin
        '
        Me.txtMin.DisableAutoSelect = False
        Me.txtMin.DisableF2Edit = False
        Me.txtMin.HandleReturn = False
        Me.txtMin.Location = New System.Drawing.Point(128, 10)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(108, 20)
        Me.txtMin.TabIndex = 1
        Me.txtMin.Text = "0"
        '
        'frmHistogram
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(365, 221)
        Me.Controls.Add(Me.chkInclude)
        Me.Controls.Add(Me.txtNumBins)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.optHistX)
        Me.Controls.Add(Me.optHistY)
        Me.Controls.Add(Me.optHistOnly)
        Me.Controls.Add(Me.chkInclusive)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHistogram"
        Me.Text = "ヒストグラム"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
