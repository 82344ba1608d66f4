<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDropShadow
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.colButton1 = New ColorButton()
        Me.txtAngle = New SpinButton()
        Me.txtDistance = New SpinButton()
        Me.txtWidth = New SpinButton()
        Me.txtMode = New SpinButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(206, 132)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プレビュー:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(186, 107)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(229, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "影の濃さ(&M):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(229, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "影の広さ(&W):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(229, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "影の距離(&D):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(229, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "影の方向(&A):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(229, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "影の色(&C):"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(416, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(415, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.dropshadow_1
        Me.Button1.Location = New System.Drawing.Point(9, 159)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(94, 68)
        Me.Button1.TabIndex = 25
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.White
        Me.Button2.Image = My.Resources.Resources.dropshadow_2
        Me.Button2.Location = New System.Drawing.Point(109, 159)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(94, 68)
        Me.Button2.TabIndex = 26
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.White
        Me.Button3.Image = My.Resources.Resources.dropshadow_3
        Me.Button3.Location = New System.Drawing.Point(209, 159)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(94, 68)
        Me.Button3.TabIndex = 27
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.White
        Me.Button4.Image = My.Resources.Resources.dropshadow_4
        Me.Button4.Location = New System.Drawing.Point(309, 159)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(94, 68)
        Me.Button4.TabIndex = 28
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 244)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(434, 26)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "ドロップシャドウはWindowsメタファイルおよび拡張メタファイルではサポートされません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "画面表示およびビットマッ" &
    "プ出力（コピーまたは保存）で利用してください。"
        '
        'colButton1
        '
        Me.colButton1.Color = 0
        Me.colButton1.Color2 = 0
        Me.colButton1.DefaultColor = System.Drawing.Color.Black
        Me.colButton1.DisableTransparent = False
        Me.colButton1.Location = New System.Drawing.Point(320, 108)
        Me.colButton1.Name = "colButton1"
        Me.colButton1.Size = New System.Drawing.Size(78, 21)
        Me.colButton1.TabIndex = 10
        Me.colButton1.ToolTipString = ""
        Me.colButton1.Transparent = False
        '
        'txtAngle
        '
        Me.txtAngle.DisableF2Edit = False
        Me.txtAngle.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAngle.Location = New System.Drawing.Point(320, 84)
        Me.txtAngle.Maximum = 32767.0!
        Me.txtAngle.Minimum = 0!
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(79, 20)
        Me.txtAngle.SmallChange = 1.0!
        Me.txtAngle.SpinDisabled = False
        Me.txtAngle.TabIndex = 8
        Me.txtAngle.Text = "315"
        Me.txtAngle.ToolTipString = ""
        '
        'txtDistance
        '
        Me.txtDistance.DisableF2Edit = False
        Me.txtDistance.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDistance.Location = New System.Drawing.Point(320, 60)
        Me.txtDistance.Maximum = 32767.0!
        Me.txtDistance.Minimum = 0!
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(79, 20)
        Me.txtDistance.SmallChange = 1.0!
        Me.txtDistance.SpinDisabled = False
        Me.txtDistance.TabIndex = 6
        Me.txtDistance.Text = "3"
        Me.txtDistance.ToolTipString = ""
        '
        'txtWidth
        '
        Me.txtWidth.DisableF2Edit = False
        Me.txtWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWidth.Location = New System.Drawing.Point(320, 36)
        Me.txtWidth.Maximum = 32767.0!
        Me.txtWidth.Minimum = 0!
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(79, 20)
        Me.txtWidth.SmallChange = 1.0!
        Me.txtWidth.SpinDisabled = False
        Me.txtWidth.TabIndex = 4
        Me.txtWidth.Text = "5"
        Me.txtWidth.ToolTipString = ""
        '
        'txtMode
        '
        Me.txtMode.DisableF2Edit = False
        Me.txtMode.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMode.Location = New System.Drawing.Point(320, 12)
        Me.txtMode.Maximum = 100.0!
        Me.txtMode.Minimum = -100.0!
        Me.txtMode.Name = "txtMode"
        Me.txtMode.Size = New System.Drawing.Size(79, 20)
        Me.txtMode.SmallChange = 1.0!
        Me.txtMode.SpinDisabled = False
        Me.txtMode.TabIndex = 2
        Me.txtMode.Text = "5"
        Me.txtMode.ToolTipString = ""
        '
        'frmDropShadow
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(524, 286)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.colButton1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtAngle)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDistance)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDropShadow"
        Me.Text = "ドロップシャドウ"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMode As SpinButton
    Friend WithEvents txtWidth As SpinButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDistance As SpinButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAngle As SpinButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents colButton1 As ColorButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
