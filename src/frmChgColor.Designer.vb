<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChgColor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChgColor))
        Me.chkLine = New System.Windows.Forms.CheckBox()
        Me.chkExgLine = New System.Windows.Forms.CheckBox()
        Me.chkFill = New System.Windows.Forms.CheckBox()
        Me.chkExgFill = New System.Windows.Forms.CheckBox()
        Me.chkBack = New System.Windows.Forms.CheckBox()
        Me.chkExgBack = New System.Windows.Forms.CheckBox()
        Me.chkText = New System.Windows.Forms.CheckBox()
        Me.chkExgText = New System.Windows.Forms.CheckBox()
        Me.chkLineWidth = New System.Windows.Forms.CheckBox()
        Me.cmbLW_0 = New System.Windows.Forms.ComboBox()
        Me.cmbLW_1 = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.colText_1 = New MetafileComposer.ColorButton()
        Me.colText_0 = New MetafileComposer.ColorButton()
        Me.colBack_1 = New MetafileComposer.ColorButton()
        Me.colBack_0 = New MetafileComposer.ColorButton()
        Me.colFill_1 = New MetafileComposer.ColorButton()
        Me.colFill_0 = New MetafileComposer.ColorButton()
        Me.colLine_1 = New MetafileComposer.ColorButton()
        Me.colLine_0 = New MetafileComposer.ColorButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkLine
        '
        Me.chkLine.Location = New System.Drawing.Point(8, 8)
        Me.chkLine.Name = "chkLine"
        Me.chkLine.Size = New System.Drawing.Size(152, 21)
        Me.chkLine.TabIndex = 1
        Me.chkLine.Text = "線の色(&L)"
        Me.chkLine.UseVisualStyleBackColor = True
        '
        'chkExgLine
        '
        Me.chkExgLine.Location = New System.Drawing.Point(300, 8)
        Me.chkExgLine.Name = "chkExgLine"
        Me.chkExgLine.Size = New System.Drawing.Size(78, 21)
        Me.chkExgLine.TabIndex = 4
        Me.chkExgLine.Text = "色の交換"
        Me.chkExgLine.UseVisualStyleBackColor = True
        '
        'chkFill
        '
        Me.chkFill.Location = New System.Drawing.Point(8, 32)
        Me.chkFill.Name = "chkFill"
        Me.chkFill.Size = New System.Drawing.Size(152, 21)
        Me.chkFill.TabIndex = 5
        Me.chkFill.Text = "塗りつぶしの色(&F)"
        Me.chkFill.UseVisualStyleBackColor = True
        '
        'chkExgFill
        '
        Me.chkExgFill.Location = New System.Drawing.Point(300, 32)
        Me.chkExgFill.Name = "chkExgFill"
        Me.chkExgFill.Size = New System.Drawing.Size(76, 21)
        Me.chkExgFill.TabIndex = 8
        Me.chkExgFill.Text = "色の交換"
        Me.chkExgFill.UseVisualStyleBackColor = True
        '
        'chkBack
        '
        Me.chkBack.Location = New System.Drawing.Point(8, 56)
        Me.chkBack.Name = "chkBack"
        Me.chkBack.Size = New System.Drawing.Size(151, 21)
        Me.chkBack.TabIndex = 9
        Me.chkBack.Text = "間隙/文字背景の色(B)"
        Me.chkBack.UseVisualStyleBackColor = True
        '
        'chkExgBack
        '
        Me.chkExgBack.Location = New System.Drawing.Point(300, 56)
        Me.chkExgBack.Name = "chkExgBack"
        Me.chkExgBack.Size = New System.Drawing.Size(76, 21)
        Me.chkExgBack.TabIndex = 12
        Me.chkExgBack.Text = "色の交換"
        Me.chkExgBack.UseVisualStyleBackColor = True
        '
        'chkText
        '
        Me.chkText.Location = New System.Drawing.Point(8, 80)
        Me.chkText.Name = "chkText"
        Me.chkText.Size = New System.Drawing.Size(152, 21)
        Me.chkText.TabIndex = 13
        Me.chkText.Text = "文字の色(&T)"
        Me.chkText.UseVisualStyleBackColor = True
        '
        'chkExgText
        '
        Me.chkExgText.Location = New System.Drawing.Point(300, 80)
        Me.chkExgText.Name = "chkExgText"
        Me.chkExgText.Size = New System.Drawing.Size(76, 21)
        Me.chkExgText.TabIndex = 16
        Me.chkExgText.Text = "色の交換"
        Me.chkExgText.UseVisualStyleBackColor = True
        '
        'chkLineWidth
        '
        Me.chkLineWidth.Location = New System.Drawing.Point(8, 104)
        Me.chkLineWidth.Name = "chkLineWidth"
        Me.chkLineWidth.Size = New System.Drawing.Size(152, 21)
        Me.chkLineWidth.TabIndex = 17
        Me.chkLineWidth.Text = "線の太さ(&W)"
        Me.chkLineWidth.UseVisualStyleBackColor = True
        '
        'cmbLW_0
        '
        Me.cmbLW_0.FormattingEnabled = True
        Me.cmbLW_0.Location = New System.Drawing.Point(164, 104)
        Me.cmbLW_0.Name = "cmbLW_0"
        Me.cmbLW_0.Size = New System.Drawing.Size(60, 21)
        Me.cmbLW_0.TabIndex = 18
        '
        'cmbLW_1
        '
        Me.cmbLW_1.FormattingEnabled = True
        Me.cmbLW_1.Location = New System.Drawing.Point(232, 104)
        Me.cmbLW_1.Name = "cmbLW_1"
        Me.cmbLW_1.Size = New System.Drawing.Size(60, 21)
        Me.cmbLW_1.TabIndex = 19
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(388, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(388, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'colText_1
        '
        Me.colText_1.Color = 16777215
        Me.colText_1.Color2 = 16777215
        Me.colText_1.DefaultColor = System.Drawing.Color.White
        Me.colText_1.DisableTransparent = False
        Me.colText_1.Location = New System.Drawing.Point(232, 80)
        Me.colText_1.Name = "colText_1"
        Me.colText_1.Size = New System.Drawing.Size(60, 21)
        Me.colText_1.TabIndex = 15
        Me.colText_1.ToolTipString = ""
        Me.colText_1.Transparent = False
        '
        'colText_0
        '
        Me.colText_0.Color = 0
        Me.colText_0.Color2 = 0
        Me.colText_0.DefaultColor = System.Drawing.Color.Black
        Me.colText_0.DisableTransparent = False
        Me.colText_0.Location = New System.Drawing.Point(164, 80)
        Me.colText_0.Name = "colText_0"
        Me.colText_0.Size = New System.Drawing.Size(60, 21)
        Me.colText_0.TabIndex = 14
        Me.colText_0.ToolTipString = ""
        Me.colText_0.Transparent = False
        '
        'colBack_1
        '
        Me.colBack_1.Color = 16777215
        Me.colBack_1.Color2 = 16777215
        Me.colBack_1.DefaultColor = System.Drawing.Color.White
        Me.colBack_1.DisableTransparent = False
        Me.colBack_1.Location = New System.Drawing.Point(232, 56)
        Me.colBack_1.Name = "colBack_1"
        Me.colBack_1.Size = New System.Drawing.Size(60, 21)
        Me.colBack_1.TabIndex = 11
        Me.colBack_1.ToolTipString = ""
        Me.colBack_1.Transparent = False
        '
        'colBack_0
        '
        Me.colBack_0.Color = 0
        Me.colBack_0.Color2 = 0
        Me.colBack_0.DefaultColor = System.Drawing.Color.Black
        Me.colBack_0.DisableTransparent = False
        Me.colBack_0.Location = New System.Drawing.Point(164, 56)
        Me.colBack_0.Name = "colBack_0"
        Me.colBack_0.Size = New System.Drawing.Size(60, 21)
        Me.colBack_0.TabIndex = 10
        Me.colBack_0.ToolTipString = ""
        Me.colBack_0.Transparent = False
        '
        'colFill_1
        '
        Me.colFill_1.Color = 16777215
        Me.colFill_1.Color2 = 16777215
        Me.colFill_1.DefaultColor = System.Drawing.Color.White
        Me.colFill_1.DisableTransparent = False
        Me.colFill_1.Location = New System.Drawing.Point(232, 32)
        Me.colFill_1.Name = "colFill_1"
        Me.colFill_1.Size = New System.Drawing.Size(60, 21)
        Me.colFill_1.TabIndex = 7
        Me.colFill_1.ToolTipString = ""
        Me.colFill_1.Transparent = False
        '
        'colFill_0
        '
        Me.colFill_0.Color = 0
        Me.colFill_0.Color2 = 0
        Me.colFill_0.DefaultColor = System.Drawing.Color.Black
        Me.colFill_0.DisableTransparent = False
        Me.colFill_0.Location = New System.Drawing.Point(164, 32)
        Me.colFill_0.Name = "colFill_0"
        Me.colFill_0.Size = New System.Drawing.Size(60, 21)
        Me.colFill_0.TabIndex = 6
        Me.colFill_0.ToolTipString = ""
        Me.colFill_0.Transparent = False
        '
        'colLine_1
        '
        Me.colLine_1.Color = 16777215
        Me.colLine_1.Color2 = 16777215
        Me.colLine_1.DefaultColor = System.Drawing.Color.White
        Me.colLine_1.DisableTransparent = False
        Me.colLine_1.Location = New System.Drawing.Point(232, 8)
        Me.colLine_1.Name = "colLine_1"
        Me.colLine_1.Size = New System.Drawing.Size(60, 21)
        Me.colLine_1.TabIndex = 3
        Me.colLine_1.ToolTipString = ""
        Me.colLine_1.Transparent = False
        '
        'colLine_0
        '
        Me.colLine_0.Color = 0
        Me.colLine_0.Color2 = 0
        Me.colLine_0.DefaultColor = System.Drawing.Color.Black
        Me.colLine_0.DisableTransparent = False
        Me.colLine_0.Location = New System.Drawing.Point(164, 8)
        Me.colLine_0.Name = "colLine_0"
        Me.colLine_0.Size = New System.Drawing.Size(60, 21)
        Me.colLine_0.TabIndex = 2
        Me.colLine_0.ToolTipString = ""
        Me.colLine_0.Transparent = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 132)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(480, 56)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "説明:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(429, 26)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "一括変更する項目をチェックして、変更前後のスタイルを指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "このコマンドは" & _
            "オブジェクトを選択せずに実行すると、キャンバス全体に適用されます。"
        '
        'frmChgColor
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(496, 198)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbLW_1)
        Me.Controls.Add(Me.cmbLW_0)
        Me.Controls.Add(Me.chkLineWidth)
        Me.Controls.Add(Me.chkExgText)
        Me.Controls.Add(Me.colText_1)
        Me.Controls.Add(Me.colText_0)
        Me.Controls.Add(Me.chkText)
        Me.Controls.Add(Me.chkExgBack)
        Me.Controls.Add(Me.colBack_1)
        Me.Controls.Add(Me.colBack_0)
        Me.Controls.Add(Me.chkBack)
        Me.Controls.Add(Me.chkExgFill)
        Me.Controls.Add(Me.colFill_1)
        Me.Controls.Add(Me.colFill_0)
        Me.Controls.Add(Me.chkFill)
        Me.Controls.Add(Me.chkExgLine)
        Me.Controls.Add(Me.colLine_1)
        Me.Controls.Add(Me.colLine_0)
        Me.Controls.Add(Me.chkLine)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChgColor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "スタイルの一括変更"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkLine As System.Windows.Forms.CheckBox
    Friend WithEvents colLine_0 As ColorButton
    Friend WithEvents colLine_1 As ColorButton
    Friend WithEvents chkExgLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkFill As System.Windows.Forms.CheckBox
    Friend WithEvents colFill_0 As ColorButton
    Friend WithEvents colFill_1 As ColorButton
    Friend WithEvents chkExgFill As System.Windows.Forms.CheckBox
    Friend WithEvents chkBack As System.Windows.Forms.CheckBox
    Friend WithEvents colBack_0 As ColorButton
    Friend WithEvents colBack_1 As ColorButton
    Friend WithEvents chkExgBack As System.Windows.Forms.CheckBox
    Friend WithEvents chkText As System.Windows.Forms.CheckBox
    Friend WithEvents colText_0 As ColorButton
    Friend WithEvents colText_1 As ColorButton
    Friend WithEvents chkExgText As System.Windows.Forms.CheckBox
    Friend WithEvents chkLineWidth As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLW_0 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLW_1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
