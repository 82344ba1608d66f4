<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjust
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optAdjustStart = New System.Windows.Forms.RadioButton()
        Me.optAdjustAll = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optAdjustY = New System.Windows.Forms.RadioButton()
        Me.optAdjustX = New System.Windows.Forms.RadioButton()
        Me.optAdjustXY = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(363, 100)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "座標の最小単位を入力してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "座標の最小単位が1のとき、オブジェクトの座標は" & _
    "小数点以下で四捨五入されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "座標の" & _
    "最小単位が0.5のとき、オブジェクトの座標は0.0か0.5の近い側に揃えられます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "座標の最小単位が1" & _
    "0のとき、オブジェクトの座標は10の整数倍で近い側に揃えられます。"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 111)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(472, 20)
        Me.TextBox1.TabIndex = 24
        Me.TextBox1.Text = "1"
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(380, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 23
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(380, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(380, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optAdjustStart)
        Me.GroupBox1.Controls.Add(Me.optAdjustAll)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 139)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 60)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "調整モード(&M):"
        '
        'optAdjustStart
        '
        Me.optAdjustStart.AutoSize = True
        Me.optAdjustStart.Location = New System.Drawing.Point(12, 36)
        Me.optAdjustStart.Name = "optAdjustStart"
        Me.optAdjustStart.Size = New System.Drawing.Size(380, 17)
        Me.optAdjustStart.TabIndex = 1
        Me.optAdjustStart.TabStop = True
        Me.optAdjustStart.Text = "始点の座標のみを調整し、他の頂点は始点に合わせて平行移動する"
        Me.optAdjustStart.UseVisualStyleBackColor = True
        '
        'optAdjustAll
        '
        Me.optAdjustAll.AutoSize = True
        Me.optAdjustAll.Checked = True
        Me.optAdjustAll.Location = New System.Drawing.Point(12, 16)
        Me.optAdjustAll.Name = "optAdjustAll"
        Me.optAdjustAll.Size = New System.Drawing.Size(188, 17)
        Me.optAdjustAll.TabIndex = 0
        Me.optAdjustAll.TabStop = True
        Me.optAdjustAll.Text = "すべての頂点の座標を調整する"
        Me.optAdjustAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optAdjustY)
        Me.GroupBox2.Controls.Add(Me.optAdjustX)
        Me.GroupBox2.Controls.Add(Me.optAdjustXY)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 207)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(472, 84)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "調整の方向(&D):"
        '
        'optAdjustY
        '
        Me.optAdjustY.AutoSize = True
        Me.optAdjustY.Location = New System.Drawing.Point(12, 60)
        Me.optAdjustY.Name = "optAdjustY"
        Me.optAdjustY.Size = New System.Drawing.Size(129, 17)
        Me.optAdjustY.TabIndex = 2
        Me.optAdjustY.TabStop = True
        Me.optAdjustY.Text = "Y座標のみ調整する"
        Me.optAdjustY.UseVisualStyleBackColor = True
        '
        'optAdjustX
        '
        Me.optAdjustX.AutoSize = True
        Me.optAdjustX.Location = New System.Drawing.Point(12, 40)
        Me.optAdjustX.Name = "optAdjustX"
        Me.optAdjustX.Size = New System.Drawing.Size(129, 17)
        Me.optAdjustX.TabIndex = 1
        Me.optAdjustX.TabStop = True
        Me.optAdjustX.Text = "X座標のみ調整する"
        Me.optAdjustX.UseVisualStyleBackColor = True
        '
        'optAdjustXY
        '
        Me.optAdjustXY.AutoSize = True
        Me.optAdjustXY.Checked = True
        Me.optAdjustXY.Location = New System.Drawing.Point(12, 20)
        Me.optAdjustXY.Name = "optAdjustXY"
        Me.optAdjustXY.Size = New System.Drawing.Size(167, 17)
        Me.optAdjustXY.TabIndex = 0
        Me.optAdjustXY.TabStop = True
        Me.optAdjustXY.Text = "X座標、Y座標とも調整する"
        Me.optAdjustXY.UseVisualStyleBackColor = True
        '
        'frmAdjust
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(488, 300)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdjust"
        Me.ShowInTaskbar = False
        Me.Text = "座標の調整"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optAdjustStart As System.Windows.Forms.RadioButton
    Friend WithEvents optAdjustAll As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optAdjustY As System.Windows.Forms.RadioButton
    Friend WithEvents optAdjustX As System.Windows.Forms.RadioButton
    Friend WithEvents optAdjustXY As System.Windows.Forms.RadioButton
End Class
