<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPasteLine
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
        Me.chkLine = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbWidth = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.colLine = New MetafileComposer.ColorButton()
        Me.chkData = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbSize = New MetafileComposer.SpinButton()
        Me.colData = New MetafileComposer.ColorButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkLine
        '
        Me.chkLine.AutoSize = True
        Me.chkLine.Checked = True
        Me.chkLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLine.Location = New System.Drawing.Point(12, 7)
        Me.chkLine.Name = "chkLine"
        Me.chkLine.Size = New System.Drawing.Size(79, 17)
        Me.chkLine.TabIndex = 0
        Me.chkLine.Text = "折れ線(&L)"
        Me.chkLine.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "線幅(&W):"
        '
        'cmbWidth
        '
        Me.cmbWidth.FormattingEnabled = True
        Me.cmbWidth.Location = New System.Drawing.Point(108, 30)
        Me.cmbWidth.Name = "cmbWidth"
        Me.cmbWidth.Size = New System.Drawing.Size(89, 21)
        Me.cmbWidth.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "色(&C):"
        '
        'colLine
        '
        Me.colLine.Color = 0
        Me.colLine.Color2 = 0
        Me.colLine.DefaultColor = System.Drawing.Color.Black
        Me.colLine.DisableTransparent = False
        Me.colLine.Location = New System.Drawing.Point(108, 57)
        Me.colLine.Name = "colLine"
        Me.colLine.Size = New System.Drawing.Size(89, 21)
        Me.colLine.TabIndex = 4
        Me.colLine.ToolTipString = Nothing
        Me.colLine.Transparent = False
        '
        'chkData
        '
        Me.chkData.AutoSize = True
        Me.chkData.Location = New System.Drawing.Point(12, 85)
        Me.chkData.Name = "chkData"
        Me.chkData.Size = New System.Drawing.Size(86, 17)
        Me.chkData.TabIndex = 5
        Me.chkData.Text = "データ点(&D)"
        Me.chkData.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "サイズ(&S):"
        '
        'cmbSize
        '
        Me.cmbSize.DisableF2Edit = False
        Me.cmbSize.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSize.Location = New System.Drawing.Point(108, 108)
        Me.cmbSize.Maximum = 100.0!
        Me.cmbSize.Minimum = 1.0!
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(89, 20)
        Me.cmbSize.SmallChange = 1.0!
        Me.cmbSize.SpinDisabled = False
        Me.cmbSize.TabIndex = 7
        Me.cmbSize.Text = "1"
        Me.cmbSize.ToolTipString = Nothing
        '
        'colData
        '
        Me.colData.Color = 0
        Me.colData.Color2 = 0
        Me.colData.DefaultColor = System.Drawing.Color.Black
        Me.colData.DisableTransparent = False
        Me.colData.Location = New System.Drawing.Point(108, 134)
        Me.colData.Name = "colData"
        Me.colData.Size = New System.Drawing.Size(89, 21)
        Me.colData.TabIndex = 9
        Me.colData.ToolTipString = Nothing
        Me.colData.Transparent = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(35, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "色(&O):"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(214, 59)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(214, 33)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(214, 7)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmPasteLine
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(325, 172)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.colData)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbSize)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkData)
        Me.Controls.Add(Me.colLine)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbWidth)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkLine)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPasteLine"
        Me.Text = "データの貼り付け"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkLine As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents colLine As MetafileComposer.ColorButton
    Friend WithEvents chkData As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbSize As MetafileComposer.SpinButton
    Friend WithEvents colData As MetafileComposer.ColorButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
