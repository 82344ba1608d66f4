<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMeanSD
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
        Me.components = New System.ComponentModel.Container
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optMode_MeanCI = New System.Windows.Forms.RadioButton
        Me.optMode_MeanSDn = New System.Windows.Forms.RadioButton
        Me.optMode_MeanSE = New System.Windows.Forms.RadioButton
        Me.optMode_MeanSD = New System.Windows.Forms.RadioButton
        Me.optMode_Mean = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkErrorBar = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbErrorBar = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkOrgObject = New System.Windows.Forms.CheckBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkPhase = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtLimitX = New XText
        Me.chkFill = New System.Windows.Forms.CheckBox
        Me.ColorButton1 = New ColorButton
        Me.cmbErrorLen = New SpinButton
        Me.cmbMarkerSize = New SpinButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optMode_MeanCI)
        Me.GroupBox1.Controls.Add(Me.optMode_MeanSDn)
        Me.GroupBox1.Controls.Add(Me.optMode_MeanSE)
        Me.GroupBox1.Controls.Add(Me.optMode_MeanSD)
        Me.GroupBox1.Controls.Add(Me.optMode_Mean)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(175, 124)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "スタイル(&S):"
        '
        'optMode_MeanCI
        '
        Me.optMode_MeanCI.AutoSize = True
        Me.optMode_MeanCI.Location = New System.Drawing.Point(8, 100)
        Me.optMode_MeanCI.Name = "optMode_MeanCI"
        Me.optMode_MeanCI.Size = New System.Drawing.Size(150, 17)
        Me.optMode_MeanCI.TabIndex = 5
        Me.optMode_MeanCI.Text = "平均値±95%信頼区間"
        Me.ToolTip1.SetToolTip(Me.optMode_MeanCI, "平均値の95%信頼区間")
        Me.optMode_MeanCI.UseVisualStyleBackColor = True
        '
        'optMode_MeanSDn
        '
        Me.optMode_MeanSDn.AutoSize = True
        Me.optMode_MeanSDn.Location = New System.Drawing.Point(8, 60)
        Me.optMode_MeanSDn.Name = "optMode_MeanSDn"
        Me.optMode_MeanSDn.Size = New System.Drawing.Size(100, 17)
        Me.optMode_MeanSDn.TabIndex = 3
        Me.optMode_MeanSDn.Text = "平均値±SDn"
        Me.ToolTip1.SetToolTip(Me.optMode_MeanSDn, "分母をnとした標準偏差")
        Me.optMode_MeanSDn.UseVisualStyleBackColor = True
        '
        'optMode_MeanSE
        '
        Me.optMode_MeanSE.AutoSize = True
        Me.optMode_MeanSE.Location = New System.Drawing.Point(8, 80)
        Me.optMode_MeanSE.Name = "optMode_MeanSE"
        Me.optMode_MeanSE.Size = New System.Drawing.Size(92, 17)
        Me.optMode_MeanSE.TabIndex = 4
        Me.optMode_MeanSE.Text = "平均値±SE"
        Me.ToolTip1.SetToolTip(Me.optMode_MeanSE, "標準誤差")
        Me.optMode_MeanSE.UseVisualStyleBackColor = True
        '
        'optMode_MeanSD
        '
        Me.optMode_MeanSD.AutoSize = True
        Me.optMode_MeanSD.Checked = True
        Me.optMode_MeanSD.Location = New System.Drawing.Point(8, 40)
        Me.optMode_MeanSD.Name = "optMode_MeanSD"
        Me.optMode_MeanSD.Size = New System.Drawing.Size(93, 17)
        Me.optMode_MeanSD.TabIndex = 2
        Me.optMode_MeanSD.TabStop = True
        Me.optMode_MeanSD.Text = "平均値±SD"
        Me.ToolTip1.SetToolTip(Me.optMode_MeanSD, "分母をn-1とした標準偏差")
        Me.optMode_MeanSD.UseVisualStyleBackColor = True
        '
        'optMode_Mean
        '
        Me.optMode_Mean.AutoSize = True
        Me.optMode_Mean.Location = New System.Drawing.Point(8, 20)
        Me.optMode_Mean.Name = "optMode_Mean"
        Me.optMode_Mean.Size = New System.Drawing.Size(87, 17)
        Me.optMode_Mean.TabIndex = 1
        Me.optMode_Mean.Text = "平均値のみ"
        Me.optMode_Mean.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(157, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "&X座標を同じとみなす限界値:"
        '
        'chkErrorBar
        '
        Me.chkErrorBar.AutoSize = True
        Me.chkErrorBar.Checked = True
        Me.chkErrorBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkErrorBar.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkErrorBar.Location = New System.Drawing.Point(5, 177)
        Me.chkErrorBar.Name = "chkErrorBar"
        Me.chkErrorBar.Size = New System.Drawing.Size(193, 17)
        Me.chkErrorBar.TabIndex = 7
        Me.chkErrorBar.Text = "平均値とエラーバーとして表示(&E)"
        Me.chkErrorBar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 225)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "エラーバーのスタイル(&T):"
        '
        'cmbErrorBar
        '
        Me.cmbErrorBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbErrorBar.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbErrorBar.FormattingEnabled = True
        Me.cmbErrorBar.Location = New System.Drawing.Point(189, 221)
        Me.cmbErrorBar.Name = "cmbErrorBar"
        Me.cmbErrorBar.Size = New System.Drawing.Size(100, 21)
        Me.cmbErrorBar.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 249)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "エラーバーの終端のサイズ(&Z):"
        '
        'chkOrgObject
        '
        Me.chkOrgObject.AutoSize = True
        Me.chkOrgObject.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOrgObject.Location = New System.Drawing.Point(5, 299)
        Me.chkOrgObject.Name = "chkOrgObject"
        Me.chkOrgObject.Size = New System.Drawing.Size(158, 17)
        Me.chkOrgObject.TabIndex = 16
        Me.chkOrgObject.Text = "元のオブジェクトを残す(&O)"
        Me.chkOrgObject.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(192, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 20
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(192, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(192, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 18
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 201)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(111, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "マーカーのサイズ(&M):"
        '
        'chkPhase
        '
        Me.chkPhase.AutoSize = True
        Me.chkPhase.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPhase.Location = New System.Drawing.Point(5, 323)
        Me.chkPhase.Name = "chkPhase"
        Me.chkPhase.Size = New System.Drawing.Size(186, 17)
        Me.chkPhase.TabIndex = 17
        Me.chkPhase.Text = "Y座標を位相として計算する(&P)"
        Me.ToolTip1.SetToolTip(Me.chkPhase, "縦軸の範囲を0～2πとして平均値と誤差を計算します。")
        Me.chkPhase.UseVisualStyleBackColor = True
        '
        'txtLimitX
        '
        Me.txtLimitX.DisableAutoSelect = False
        Me.txtLimitX.DisableF2Edit = False
        Me.txtLimitX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimitX.HandleReturn = False
        Me.txtLimitX.Location = New System.Drawing.Point(189, 149)
        Me.txtLimitX.Name = "txtLimitX"
        Me.txtLimitX.Size = New System.Drawing.Size(100, 20)
        Me.txtLimitX.TabIndex = 6
        Me.txtLimitX.Text = "0.1"
        Me.ToolTip1.SetToolTip(Me.txtLimitX, "X座標を同じとみなす限界値をピクセル単位で設定します。")
        '
        'chkFill
        '
        Me.chkFill.AutoSize = True
        Me.chkFill.Location = New System.Drawing.Point(5, 275)
        Me.chkFill.Name = "chkFill"
        Me.chkFill.Size = New System.Drawing.Size(156, 17)
        Me.chkFill.TabIndex = 14
        Me.chkFill.Text = "誤差範囲を塗りつぶす(&F)"
        Me.chkFill.UseVisualStyleBackColor = True
        '
        'ColorButton1
        '
        Me.ColorButton1.Color = CType(14745599, Long)
        Me.ColorButton1.Color2 = CType(14745599, Long)
        Me.ColorButton1.DefaultColor = System.Drawing.Color.LightYellow
        Me.ColorButton1.DisableTransparent = True
        Me.ColorButton1.Enabled = False
        Me.ColorButton1.Location = New System.Drawing.Point(189, 271)
        Me.ColorButton1.Name = "ColorButton1"
        Me.ColorButton1.Size = New System.Drawing.Size(99, 21)
        Me.ColorButton1.TabIndex = 15
        Me.ColorButton1.ToolTipString = Nothing
        Me.ColorButton1.Transparent = False
        '
        'cmbErrorLen
        '
        Me.cmbErrorLen.DisableF2Edit = False
        Me.cmbErrorLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbErrorLen.Location = New System.Drawing.Point(189, 245)
        Me.cmbErrorLen.Maximum = 32767.0!
        Me.cmbErrorLen.Minimum = 0.0!
        Me.cmbErrorLen.Name = "cmbErrorLen"
        Me.cmbErrorLen.Size = New System.Drawing.Size(100, 20)
        Me.cmbErrorLen.SmallChange = 1.0!
        Me.cmbErrorLen.SpinDisabled = False
        Me.cmbErrorLen.TabIndex = 13
        Me.cmbErrorLen.Text = "10"
        Me.cmbErrorLen.ToolTipString = Nothing
        '
        'cmbMarkerSize
        '
        Me.cmbMarkerSize.DisableF2Edit = False
        Me.cmbMarkerSize.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbMarkerSize.Location = New System.Drawing.Point(189, 197)
        Me.cmbMarkerSize.Maximum = 32767.0!
        Me.cmbMarkerSize.Minimum = 0.0!
        Me.cmbMarkerSize.Name = "cmbMarkerSize"
        Me.cmbMarkerSize.Size = New System.Drawing.Size(100, 20)
        Me.cmbMarkerSize.SmallChange = 1.0!
        Me.cmbMarkerSize.SpinDisabled = False
        Me.cmbMarkerSize.TabIndex = 9
        Me.cmbMarkerSize.Text = "10"
        Me.cmbMarkerSize.ToolTipString = Nothing
        '
        'frmMeanSD
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(302, 358)
        Me.Controls.Add(Me.ColorButton1)
        Me.Controls.Add(Me.chkFill)
        Me.Controls.Add(Me.cmbErrorLen)
        Me.Controls.Add(Me.cmbMarkerSize)
        Me.Controls.Add(Me.chkPhase)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtLimitX)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkOrgObject)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbErrorBar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkErrorBar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMeanSD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Y座標の平均値と誤差"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optMode_MeanSDn As System.Windows.Forms.RadioButton
    Friend WithEvents optMode_MeanSE As System.Windows.Forms.RadioButton
    Friend WithEvents optMode_MeanSD As System.Windows.Forms.RadioButton
    Friend WithEvents optMode_Mean As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkErrorBar As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbErrorBar As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkOrgObject As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtLimitX As XText
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkPhase As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMarkerSize As SpinButton
    Friend WithEvents cmbErrorLen As SpinButton
    Friend WithEvents chkFill As System.Windows.Forms.CheckBox
    Friend WithEvents ColorButton1 As ColorButton
    Friend WithEvents optMode_MeanCI As System.Windows.Forms.RadioButton
End Class
