<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBitmap
    Inherits DialogForm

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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkFix = New System.Windows.Forms.CheckBox
        Me.chkAdjustCanvas = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblXY = New System.Windows.Forms.Label
        Me.cmdFund = New System.Windows.Forms.Button
        Me.txtZoomH = New SpinButton
        Me.txtZoomW = New SpinButton
        Me.txtTop = New SpinButton
        Me.txtLeft = New SpinButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "左端(&L):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "上端(&T):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "横倍率%(&W):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "縦倍率%(&H):"
        '
        'chkFix
        '
        Me.chkFix.AutoSize = True
        Me.chkFix.Location = New System.Drawing.Point(8, 108)
        Me.chkFix.Name = "chkFix"
        Me.chkFix.Size = New System.Drawing.Size(117, 17)
        Me.chkFix.TabIndex = 8
        Me.chkFix.Text = "縦横比を固定(&A)"
        Me.chkFix.UseVisualStyleBackColor = True
        '
        'chkAdjustCanvas
        '
        Me.chkAdjustCanvas.AutoSize = True
        Me.chkAdjustCanvas.Location = New System.Drawing.Point(8, 132)
        Me.chkAdjustCanvas.Name = "chkAdjustCanvas"
        Me.chkAdjustCanvas.Size = New System.Drawing.Size(149, 17)
        Me.chkAdjustCanvas.TabIndex = 9
        Me.chkAdjustCanvas.Text = "キャンバスに合わせる(&C)"
        Me.chkAdjustCanvas.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "元のサイズ:"
        '
        'lblXY
        '
        Me.lblXY.AutoSize = True
        Me.lblXY.Location = New System.Drawing.Point(76, 156)
        Me.lblXY.Name = "lblXY"
        Me.lblXY.Size = New System.Drawing.Size(63, 13)
        Me.lblXY.TabIndex = 11
        Me.lblXY.Text = "000 x 000"
        '
        'cmdFund
        '
        Me.cmdFund.Location = New System.Drawing.Point(8, 176)
        Me.cmdFund.Name = "cmdFund"
        Me.cmdFund.Size = New System.Drawing.Size(176, 24)
        Me.cmdFund.TabIndex = 12
        Me.cmdFund.Text = "基本図形に変換(&F)"
        Me.ToolTip1.SetToolTip(Me.cmdFund, "背景ピクチャーをこのページの基本図形に変換します。")
        Me.cmdFund.UseVisualStyleBackColor = True
        '
        'txtZoomH
        '
        Me.txtZoomH.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtZoomH.Location = New System.Drawing.Point(84, 80)
        Me.txtZoomH.Maximum = 32767
        Me.txtZoomH.Minimum = 0
        Me.txtZoomH.Name = "txtZoomH"
        Me.txtZoomH.Size = New System.Drawing.Size(100, 20)
        Me.txtZoomH.SmallChange = 10
        Me.txtZoomH.SpinDisabled = False
        Me.txtZoomH.TabIndex = 7
        Me.txtZoomH.Text = "100"
        Me.txtZoomH.ToolTipString = Nothing
        '
        'txtZoomW
        '
        Me.txtZoomW.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtZoomW.Location = New System.Drawing.Point(84, 56)
        Me.txtZoomW.Maximum = 32767
        Me.txtZoomW.Minimum = 0
        Me.txtZoomW.Name = "txtZoomW"
        Me.txtZoomW.Size = New System.Drawing.Size(100, 20)
        Me.txtZoomW.SmallChange = 10
        Me.txtZoomW.SpinDisabled = False
        Me.txtZoomW.TabIndex = 5
        Me.txtZoomW.Text = "100"
        Me.txtZoomW.ToolTipString = Nothing
        '
        'txtTop
        '
        Me.txtTop.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTop.Location = New System.Drawing.Point(84, 32)
        Me.txtTop.Maximum = 32767
        Me.txtTop.Minimum = -32767
        Me.txtTop.Name = "txtTop"
        Me.txtTop.Size = New System.Drawing.Size(100, 20)
        Me.txtTop.SmallChange = 10
        Me.txtTop.SpinDisabled = False
        Me.txtTop.TabIndex = 3
        Me.txtTop.Text = "0"
        Me.txtTop.ToolTipString = Nothing
        '
        'txtLeft
        '
        Me.txtLeft.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLeft.Location = New System.Drawing.Point(84, 8)
        Me.txtLeft.Maximum = 32767
        Me.txtLeft.Minimum = -32767
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.Size = New System.Drawing.Size(100, 20)
        Me.txtLeft.SmallChange = 10
        Me.txtLeft.SpinDisabled = False
        Me.txtLeft.TabIndex = 1
        Me.txtLeft.Text = "0"
        Me.txtLeft.ToolTipString = Nothing
        '
        'frmBitmap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(192, 209)
        Me.Controls.Add(Me.cmdFund)
        Me.Controls.Add(Me.lblXY)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkAdjustCanvas)
        Me.Controls.Add(Me.chkFix)
        Me.Controls.Add(Me.txtZoomH)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtZoomW)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtTop)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLeft)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmBitmap"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "背景ピクチャーの位置とサイズ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLeft As SpinButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTop As SpinButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtZoomW As SpinButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtZoomH As SpinButton
    Friend WithEvents chkFix As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdjustCanvas As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblXY As System.Windows.Forms.Label
    Friend WithEvents cmdFund As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
