<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHilight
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
        Me.chkFundamental = New System.Windows.Forms.CheckBox()
        Me.chkFunction = New System.Windows.Forms.CheckBox()
        Me.chkGroup = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.colGroup = New MetafileComposer.ColorButton()
        Me.colFunction = New MetafileComposer.ColorButton()
        Me.colFundamental = New MetafileComposer.ColorButton()
        Me.chkNoClipping = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkFundamental
        '
        Me.chkFundamental.AutoSize = True
        Me.chkFundamental.Checked = True
        Me.chkFundamental.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFundamental.Location = New System.Drawing.Point(12, 12)
        Me.chkFundamental.Name = "chkFundamental"
        Me.chkFundamental.Size = New System.Drawing.Size(150, 17)
        Me.chkFundamental.TabIndex = 0
        Me.chkFundamental.Text = "基本図形オブジェクト(E)"
        Me.chkFundamental.UseVisualStyleBackColor = True
        '
        'chkFunction
        '
        Me.chkFunction.AutoSize = True
        Me.chkFunction.Checked = True
        Me.chkFunction.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFunction.Location = New System.Drawing.Point(12, 36)
        Me.chkFunction.Name = "chkFunction"
        Me.chkFunction.Size = New System.Drawing.Size(124, 17)
        Me.chkFunction.TabIndex = 2
        Me.chkFunction.Text = "関数オブジェクト(&F)"
        Me.chkFunction.UseVisualStyleBackColor = True
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.Checked = True
        Me.chkGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGroup.Location = New System.Drawing.Point(12, 60)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.Size = New System.Drawing.Size(85, 17)
        Me.chkGroup.TabIndex = 4
        Me.chkGroup.Text = "グループ(&G)"
        Me.chkGroup.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(339, 36)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "指定されたオブジェクトの境界線をハイライト表示します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ハイライト表示は新しいマウス操作を開始す" & _
    "ると消去されます。"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(272, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(272, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(272, 60)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(100, 24)
        Me.cmdApply.TabIndex = 10
        Me.cmdApply.Text = "適用(&A)"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'colGroup
        '
        Me.colGroup.Color = 32768
        Me.colGroup.Color2 = 32768
        Me.colGroup.DefaultColor = System.Drawing.Color.Green
        Me.colGroup.DisableTransparent = False
        Me.colGroup.Location = New System.Drawing.Point(176, 56)
        Me.colGroup.Name = "colGroup"
        Me.colGroup.Size = New System.Drawing.Size(76, 21)
        Me.colGroup.TabIndex = 5
        Me.colGroup.ToolTipString = ""
        Me.colGroup.Transparent = False
        '
        'colFunction
        '
        Me.colFunction.Color = 16711680
        Me.colFunction.Color2 = 16711680
        Me.colFunction.DefaultColor = System.Drawing.Color.Blue
        Me.colFunction.DisableTransparent = False
        Me.colFunction.Location = New System.Drawing.Point(176, 32)
        Me.colFunction.Name = "colFunction"
        Me.colFunction.Size = New System.Drawing.Size(76, 21)
        Me.colFunction.TabIndex = 3
        Me.colFunction.ToolTipString = ""
        Me.colFunction.Transparent = False
        '
        'colFundamental
        '
        Me.colFundamental.Color = 255
        Me.colFundamental.Color2 = 255
        Me.colFundamental.DefaultColor = System.Drawing.Color.Red
        Me.colFundamental.DisableTransparent = False
        Me.colFundamental.Location = New System.Drawing.Point(177, 8)
        Me.colFundamental.Name = "colFundamental"
        Me.colFundamental.Size = New System.Drawing.Size(76, 21)
        Me.colFundamental.TabIndex = 1
        Me.colFundamental.ToolTipString = ""
        Me.colFundamental.Transparent = False
        '
        'chkNoClipping
        '
        Me.chkNoClipping.AutoSize = True
        Me.chkNoClipping.Location = New System.Drawing.Point(12, 84)
        Me.chkNoClipping.Name = "chkNoClipping"
        Me.chkNoClipping.Size = New System.Drawing.Size(215, 17)
        Me.chkNoClipping.TabIndex = 6
        Me.chkNoClipping.Text = "クリッピングの設定を解除して表示(&N)"
        Me.chkNoClipping.UseVisualStyleBackColor = True
        '
        'frmHilight
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(379, 150)
        Me.Controls.Add(Me.chkNoClipping)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.colGroup)
        Me.Controls.Add(Me.chkGroup)
        Me.Controls.Add(Me.colFunction)
        Me.Controls.Add(Me.chkFunction)
        Me.Controls.Add(Me.colFundamental)
        Me.Controls.Add(Me.chkFundamental)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHilight"
        Me.Text = "境界線をハイライト表示"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkFundamental As System.Windows.Forms.CheckBox
    Friend WithEvents colFundamental As MetafileComposer.ColorButton
    Friend WithEvents chkFunction As System.Windows.Forms.CheckBox
    Friend WithEvents colFunction As MetafileComposer.ColorButton
    Friend WithEvents colGroup As MetafileComposer.ColorButton
    Friend WithEvents chkGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents chkNoClipping As System.Windows.Forms.CheckBox
End Class
