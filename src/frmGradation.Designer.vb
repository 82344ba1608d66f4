<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGradation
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkUseGradation = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optGrad_0 = New System.Windows.Forms.RadioButton()
        Me.optGrad_1 = New System.Windows.Forms.RadioButton()
        Me.optGrad_2 = New System.Windows.Forms.RadioButton()
        Me.optGrad_3 = New System.Windows.Forms.RadioButton()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPageList = New XText()
        Me.optPageList = New System.Windows.Forms.RadioButton()
        Me.optPageAll = New System.Windows.Forms.RadioButton()
        Me.optPageThis = New System.Windows.Forms.RadioButton()
        Me.colGrad2 = New ColorButton()
        Me.colGrad1 = New ColorButton()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "第1色(&P):"
        '
        'chkUseGradation
        '
        Me.chkUseGradation.AutoSize = True
        Me.chkUseGradation.Location = New System.Drawing.Point(7, 34)
        Me.chkUseGradation.Name = "chkUseGradation"
        Me.chkUseGradation.Size = New System.Drawing.Size(179, 17)
        Me.chkUseGradation.TabIndex = 3
        Me.chkUseGradation.Text = "背景にグラデーションを使う(&G)"
        Me.chkUseGradation.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "第2色(&S):"
        '
        'optGrad_0
        '
        Me.optGrad_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGrad_0.Checked = True
        Me.optGrad_0.Location = New System.Drawing.Point(7, 78)
        Me.optGrad_0.Name = "optGrad_0"
        Me.optGrad_0.Size = New System.Drawing.Size(31, 31)
        Me.optGrad_0.TabIndex = 6
        Me.optGrad_0.TabStop = True
        Me.optGrad_0.UseVisualStyleBackColor = True
        '
        'optGrad_1
        '
        Me.optGrad_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGrad_1.Location = New System.Drawing.Point(43, 78)
        Me.optGrad_1.Name = "optGrad_1"
        Me.optGrad_1.Size = New System.Drawing.Size(31, 31)
        Me.optGrad_1.TabIndex = 7
        Me.optGrad_1.UseVisualStyleBackColor = True
        '
        'optGrad_2
        '
        Me.optGrad_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGrad_2.Location = New System.Drawing.Point(79, 78)
        Me.optGrad_2.Name = "optGrad_2"
        Me.optGrad_2.Size = New System.Drawing.Size(31, 31)
        Me.optGrad_2.TabIndex = 8
        Me.optGrad_2.UseVisualStyleBackColor = True
        '
        'optGrad_3
        '
        Me.optGrad_3.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGrad_3.Location = New System.Drawing.Point(115, 78)
        Me.optGrad_3.Name = "optGrad_3"
        Me.optGrad_3.Size = New System.Drawing.Size(31, 31)
        Me.optGrad_3.TabIndex = 9
        Me.optGrad_3.UseVisualStyleBackColor = True
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(7, 118)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(144, 21)
        Me.cmbType.TabIndex = 10
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(196, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(196, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(196, 72)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 92)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPageList)
        Me.GroupBox1.Controls.Add(Me.optPageList)
        Me.GroupBox1.Controls.Add(Me.optPageAll)
        Me.GroupBox1.Controls.Add(Me.optPageThis)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 145)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(179, 115)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "対象:"
        '
        'txtPageList
        '
        Me.txtPageList.DisableAutoSelect = False
        Me.txtPageList.DisableF2Edit = False
        Me.txtPageList.Enabled = False
        Me.txtPageList.HandleReturn = False
        Me.txtPageList.Location = New System.Drawing.Point(24, 84)
        Me.txtPageList.Name = "txtPageList"
        Me.txtPageList.Size = New System.Drawing.Size(144, 20)
        Me.txtPageList.TabIndex = 3
        '
        'optPageList
        '
        Me.optPageList.AutoSize = True
        Me.optPageList.Location = New System.Drawing.Point(8, 60)
        Me.optPageList.Name = "optPageList"
        Me.optPageList.Size = New System.Drawing.Size(100, 17)
        Me.optPageList.TabIndex = 2
        Me.optPageList.Text = "ページリスト(&L)"
        Me.optPageList.UseVisualStyleBackColor = True
        '
        'optPageAll
        '
        Me.optPageAll.AutoSize = True
        Me.optPageAll.Location = New System.Drawing.Point(8, 40)
        Me.optPageAll.Name = "optPageAll"
        Me.optPageAll.Size = New System.Drawing.Size(117, 17)
        Me.optPageAll.TabIndex = 1
        Me.optPageAll.Text = "すべてのページ(&A)"
        Me.optPageAll.UseVisualStyleBackColor = True
        '
        'optPageThis
        '
        Me.optPageThis.AutoSize = True
        Me.optPageThis.Checked = True
        Me.optPageThis.Location = New System.Drawing.Point(8, 20)
        Me.optPageThis.Name = "optPageThis"
        Me.optPageThis.Size = New System.Drawing.Size(111, 17)
        Me.optPageThis.TabIndex = 0
        Me.optPageThis.TabStop = True
        Me.optPageThis.Text = "現在のページ(&T)"
        Me.optPageThis.UseVisualStyleBackColor = True
        '
        'colGrad2
        '
        Me.colGrad2.Color = CType(0, Long)
        Me.colGrad2.Color2 = CType(0, Long)
        Me.colGrad2.DefaultColor = System.Drawing.Color.Black
        Me.colGrad2.DisableTransparent = True
        Me.colGrad2.Location = New System.Drawing.Point(68, 54)
        Me.colGrad2.Name = "colGrad2"
        Me.colGrad2.Size = New System.Drawing.Size(84, 22)
        Me.colGrad2.TabIndex = 5
        Me.colGrad2.ToolTipString = Nothing
        Me.colGrad2.Transparent = False
        '
        'colGrad1
        '
        Me.colGrad1.Color = CType(0, Long)
        Me.colGrad1.Color2 = CType(0, Long)
        Me.colGrad1.DefaultColor = System.Drawing.Color.Black
        Me.colGrad1.DisableTransparent = True
        Me.colGrad1.Location = New System.Drawing.Point(68, 8)
        Me.colGrad1.Name = "colGrad1"
        Me.colGrad1.Size = New System.Drawing.Size(84, 21)
        Me.colGrad1.TabIndex = 1
        Me.colGrad1.ToolTipString = Nothing
        Me.colGrad1.Transparent = False
        '
        'frmGradation
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(303, 270)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.optGrad_3)
        Me.Controls.Add(Me.optGrad_2)
        Me.Controls.Add(Me.optGrad_1)
        Me.Controls.Add(Me.optGrad_0)
        Me.Controls.Add(Me.colGrad2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkUseGradation)
        Me.Controls.Add(Me.colGrad1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGradation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "背景色の設定"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colGrad1 As ColorButton
    Friend WithEvents chkUseGradation As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents colGrad2 As ColorButton
    Friend WithEvents optGrad_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optGrad_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optGrad_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optGrad_3 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPageList As XText
    Friend WithEvents optPageList As System.Windows.Forms.RadioButton
    Friend WithEvents optPageAll As System.Windows.Forms.RadioButton
    Friend WithEvents optPageThis As System.Windows.Forms.RadioButton
End Class
