<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLineConnect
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSwap = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.txtLimit = New MetafileComposer.XText()
        Me.chkOneLine = New System.Windows.Forms.CheckBox()
        Me.chkSameWidth = New System.Windows.Forms.CheckBox()
        Me.optBackToFront = New System.Windows.Forms.RadioButton()
        Me.optByDistance = New System.Windows.Forms.RadioButton()
        Me.cmbConnect = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "接続限界距離(&D):"
        '
        'chkSwap
        '
        Me.chkSwap.AutoSize = True
        Me.chkSwap.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSwap.Location = New System.Drawing.Point(28, 112)
        Me.chkSwap.Name = "chkSwap"
        Me.chkSwap.Size = New System.Drawing.Size(173, 17)
        Me.chkSwap.TabIndex = 3
        Me.chkSwap.Text = "始点と終点の交換を許す(&X)"
        Me.chkSwap.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(272, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(272, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(272, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtLimit
        '
        Me.txtLimit.DisableAutoSelect = False
        Me.txtLimit.DisableF2Edit = False
        Me.txtLimit.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimit.HandleReturn = False
        Me.txtLimit.Location = New System.Drawing.Point(144, 56)
        Me.txtLimit.Name = "txtLimit"
        Me.txtLimit.Size = New System.Drawing.Size(100, 20)
        Me.txtLimit.TabIndex = 1
        Me.txtLimit.Text = "5"
        Me.ToolTip1.SetToolTip(Me.txtLimit, "この値で指定したピクセル数の範囲内で直線を接続します。")
        '
        'chkOneLine
        '
        Me.chkOneLine.AutoSize = True
        Me.chkOneLine.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOneLine.Location = New System.Drawing.Point(28, 132)
        Me.chkOneLine.Name = "chkOneLine"
        Me.chkOneLine.Size = New System.Drawing.Size(283, 17)
        Me.chkOneLine.TabIndex = 7
        Me.chkOneLine.Text = "接続後のオブジェクトが一直線になるように接続(&L)"
        Me.chkOneLine.UseVisualStyleBackColor = True
        '
        'chkSameWidth
        '
        Me.chkSameWidth.AutoSize = True
        Me.chkSameWidth.Checked = True
        Me.chkSameWidth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSameWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSameWidth.Location = New System.Drawing.Point(28, 152)
        Me.chkSameWidth.Name = "chkSameWidth"
        Me.chkSameWidth.Size = New System.Drawing.Size(263, 17)
        Me.chkSameWidth.TabIndex = 8
        Me.chkSameWidth.Text = "同じ線幅、同じ色のオブジェクトのみを接続(&W)"
        Me.chkSameWidth.UseVisualStyleBackColor = True
        '
        'optBackToFront
        '
        Me.optBackToFront.AutoSize = True
        Me.optBackToFront.Checked = True
        Me.optBackToFront.Location = New System.Drawing.Point(8, 8)
        Me.optBackToFront.Name = "optBackToFront"
        Me.optBackToFront.Size = New System.Drawing.Size(227, 17)
        Me.optBackToFront.TabIndex = 9
        Me.optBackToFront.TabStop = True
        Me.optBackToFront.Text = "背面から前面に向かって直線を接続(&A)"
        Me.optBackToFront.UseVisualStyleBackColor = True
        '
        'optByDistance
        '
        Me.optByDistance.AutoSize = True
        Me.optByDistance.Location = New System.Drawing.Point(8, 32)
        Me.optByDistance.Name = "optByDistance"
        Me.optByDistance.Size = New System.Drawing.Size(174, 17)
        Me.optByDistance.TabIndex = 10
        Me.optByDistance.Text = "限界距離を指定して接続(&B)"
        Me.optByDistance.UseVisualStyleBackColor = True
        '
        'cmbConnect
        '
        Me.cmbConnect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnect.FormattingEnabled = True
        Me.cmbConnect.Location = New System.Drawing.Point(28, 80)
        Me.cmbConnect.Name = "cmbConnect"
        Me.cmbConnect.Size = New System.Drawing.Size(216, 21)
        Me.cmbConnect.TabIndex = 11
        '
        'frmLineConnect
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(381, 181)
        Me.Controls.Add(Me.cmbConnect)
        Me.Controls.Add(Me.optByDistance)
        Me.Controls.Add(Me.optBackToFront)
        Me.Controls.Add(Me.chkSameWidth)
        Me.Controls.Add(Me.chkOneLine)
        Me.Controls.Add(Me.txtLimit)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkSwap)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLineConnect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "直線の接続"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSwap As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtLimit As XText
    Friend WithEvents chkOneLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkSameWidth As System.Windows.Forms.CheckBox
    Friend WithEvents optBackToFront As System.Windows.Forms.RadioButton
    Friend WithEvents optByDistance As System.Windows.Forms.RadioButton
    Friend WithEvents cmbConnect As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
