<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnimation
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
        Me.cmbAnim = New System.Windows.Forms.ComboBox()
        Me.cmbHide = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTime = New SpinButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDelay = New SpinButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMoveWidth = New SpinButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(131, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "アニメーションの種類(&A):"
        '
        'cmbAnim
        '
        Me.cmbAnim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnim.FormattingEnabled = True
        Me.cmbAnim.Location = New System.Drawing.Point(152, 8)
        Me.cmbAnim.Name = "cmbAnim"
        Me.cmbAnim.Size = New System.Drawing.Size(196, 21)
        Me.cmbAnim.TabIndex = 1
        '
        'cmbHide
        '
        Me.cmbHide.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHide.FormattingEnabled = True
        Me.cmbHide.Location = New System.Drawing.Point(152, 8)
        Me.cmbHide.Name = "cmbHide"
        Me.cmbHide.Size = New System.Drawing.Size(196, 21)
        Me.cmbHide.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "アニメーションの所要時間(&T):"
        '
        'txtTime
        '
        Me.txtTime.DisableF2Edit = False
        Me.txtTime.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTime.Location = New System.Drawing.Point(208, 36)
        Me.txtTime.Maximum = 32767.0!
        Me.txtTime.Minimum = 100.0!
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(92, 20)
        Me.txtTime.SmallChange = 100.0!
        Me.txtTime.SpinDisabled = False
        Me.txtTime.TabIndex = 4
        Me.txtTime.Text = "500"
        Me.txtTime.ToolTipString = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(312, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "ミリ秒"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(188, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "直前のアニメーションからの遅延(&D):"
        '
        'txtDelay
        '
        Me.txtDelay.DisableF2Edit = False
        Me.txtDelay.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDelay.Location = New System.Drawing.Point(208, 60)
        Me.txtDelay.Maximum = 32767.0!
        Me.txtDelay.Minimum = 0.0!
        Me.txtDelay.Name = "txtDelay"
        Me.txtDelay.Size = New System.Drawing.Size(92, 20)
        Me.txtDelay.SmallChange = 100.0!
        Me.txtDelay.SpinDisabled = False
        Me.txtDelay.TabIndex = 7
        Me.txtDelay.Text = "0"
        Me.txtDelay.ToolTipString = "最初のアニメーションではページの切り替えが直前のアニメーションになります。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(312, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "ミリ秒"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(295, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "0を指定したときは、クリックでアニメーションを開始します。"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(53, 143)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 24)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(188, 143)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 113)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(182, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "移動アニメーションにおける移動幅"
        '
        'txtMoveWidth
        '
        Me.txtMoveWidth.DisableF2Edit = False
        Me.txtMoveWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMoveWidth.Location = New System.Drawing.Point(208, 110)
        Me.txtMoveWidth.Maximum = 32767.0!
        Me.txtMoveWidth.Minimum = 0.0!
        Me.txtMoveWidth.Name = "txtMoveWidth"
        Me.txtMoveWidth.Size = New System.Drawing.Size(92, 20)
        Me.txtMoveWidth.SmallChange = 100.0!
        Me.txtMoveWidth.SpinDisabled = False
        Me.txtMoveWidth.TabIndex = 13
        Me.txtMoveWidth.Text = "0"
        Me.txtMoveWidth.ToolTipString = "最初のアニメーションではページの切り替えが直前のアニメーションになります。"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(312, 113)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "ﾋﾟｸｾﾙ"
        '
        'frmAnimation
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(366, 179)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtMoveWidth)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbHide)
        Me.Controls.Add(Me.cmbAnim)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnimation"
        Me.Text = "アニメーション"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbAnim As System.Windows.Forms.ComboBox
    Friend WithEvents cmbHide As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTime As SpinButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDelay As SpinButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMoveWidth As SpinButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
