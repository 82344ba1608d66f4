<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrorCurve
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
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmbParamName = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optPercent = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.chkAutoScale = New System.Windows.Forms.CheckBox()
        Me.txtMinPercent = New MetafileComposer.XText()
        Me.txtMaxPercent = New MetafileComposer.XText()
        Me.txtParamMax = New MetafileComposer.XText()
        Me.txtParamMin = New MetafileComposer.XText()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtErrorParam = New MetafileComposer.XText()
        Me.txtErrorWidth = New MetafileComposer.XText()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(100, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(360, 337)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "最小誤差を100%としたときの誤差の変化をプロットします。")
        '
        'cmbParamName
        '
        Me.cmbParamName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParamName.FormattingEnabled = True
        Me.cmbParamName.Location = New System.Drawing.Point(471, 8)
        Me.cmbParamName.Name = "cmbParamName"
        Me.cmbParamName.Size = New System.Drawing.Size(109, 21)
        Me.cmbParamName.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmbParamName, "誤差曲線を表示する係数を選択します。")
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(471, 34)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "描画(&D)"
        Me.ToolTip1.SetToolTip(Me.Button1, "誤差曲線を表示します。")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(471, 60)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(109, 24)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "値のコピー(&C)"
        Me.ToolTip1.SetToolTip(Me.Button2, "誤差曲線の値をクリップボードにコピーします。")
        Me.Button2.UseVisualStyleBackColor = True
        '
        'optPercent
        '
        Me.optPercent.AutoSize = True
        Me.optPercent.Checked = True
        Me.optPercent.Location = New System.Drawing.Point(4, 20)
        Me.optPercent.Name = "optPercent"
        Me.optPercent.Size = New System.Drawing.Size(93, 17)
        Me.optPercent.TabIndex = 0
        Me.optPercent.TabStop = True
        Me.optPercent.Text = "パーセント(&P)"
        Me.ToolTip1.SetToolTip(Me.optPercent, "最適点の残差を100%として誤差曲線を描きます。")
        Me.optPercent.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(4, 44)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(80, 17)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = "絶対値(&A)"
        Me.ToolTip1.SetToolTip(Me.RadioButton1, "残差の絶対値を用いて誤差曲線を描きます。")
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'chkAutoScale
        '
        Me.chkAutoScale.AutoSize = True
        Me.chkAutoScale.Location = New System.Drawing.Point(472, 188)
        Me.chkAutoScale.Name = "chkAutoScale"
        Me.chkAutoScale.Size = New System.Drawing.Size(94, 17)
        Me.chkAutoScale.TabIndex = 9
        Me.chkAutoScale.Text = "縦軸自動(&S)"
        Me.ToolTip1.SetToolTip(Me.chkAutoScale, "縦軸のスケールを自動で設定します。")
        Me.chkAutoScale.UseVisualStyleBackColor = True
        '
        'txtMinPercent
        '
        Me.txtMinPercent.DisableAutoSelect = False
        Me.txtMinPercent.DisableF2Edit = False
        Me.txtMinPercent.HandleReturn = False
        Me.txtMinPercent.Location = New System.Drawing.Point(12, 329)
        Me.txtMinPercent.Name = "txtMinPercent"
        Me.txtMinPercent.Size = New System.Drawing.Size(80, 20)
        Me.txtMinPercent.TabIndex = 6
        Me.txtMinPercent.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtMinPercent, "縦軸の最小値を設定します。")
        '
        'txtMaxPercent
        '
        Me.txtMaxPercent.DisableAutoSelect = False
        Me.txtMaxPercent.DisableF2Edit = False
        Me.txtMaxPercent.HandleReturn = False
        Me.txtMaxPercent.Location = New System.Drawing.Point(12, 12)
        Me.txtMaxPercent.Name = "txtMaxPercent"
        Me.txtMaxPercent.Size = New System.Drawing.Size(80, 20)
        Me.txtMaxPercent.TabIndex = 5
        Me.txtMaxPercent.Text = "200"
        Me.ToolTip1.SetToolTip(Me.txtMaxPercent, "縦軸の最大値を設定します。")
        '
        'txtParamMax
        '
        Me.txtParamMax.DisableAutoSelect = False
        Me.txtParamMax.DisableF2Edit = False
        Me.txtParamMax.HandleReturn = False
        Me.txtParamMax.Location = New System.Drawing.Point(380, 355)
        Me.txtParamMax.Name = "txtParamMax"
        Me.txtParamMax.Size = New System.Drawing.Size(80, 20)
        Me.txtParamMax.TabIndex = 2
        Me.txtParamMax.Text = "100"
        Me.ToolTip1.SetToolTip(Me.txtParamMax, "誤差表示する係数の範囲の最大値を設定します。")
        '
        'txtParamMin
        '
        Me.txtParamMin.DisableAutoSelect = False
        Me.txtParamMin.DisableF2Edit = False
        Me.txtParamMin.HandleReturn = False
        Me.txtParamMin.Location = New System.Drawing.Point(100, 355)
        Me.txtParamMin.Name = "txtParamMin"
        Me.txtParamMin.Size = New System.Drawing.Size(80, 20)
        Me.txtParamMin.TabIndex = 1
        Me.txtParamMin.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtParamMin, "誤差表示する係数の範囲の最小値を設定します。")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.optPercent)
        Me.GroupBox1.Location = New System.Drawing.Point(472, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(108, 72)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "誤差:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(476, 260)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "パーセントの誤差"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(476, 276)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "変化に対する係数"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(476, 292)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "変化のパーセント"
        '
        'txtErrorParam
        '
        Me.txtErrorParam.DisableAutoSelect = False
        Me.txtErrorParam.DisableF2Edit = False
        Me.txtErrorParam.HandleReturn = False
        Me.txtErrorParam.Location = New System.Drawing.Point(476, 312)
        Me.txtErrorParam.Name = "txtErrorParam"
        Me.txtErrorParam.ReadOnly = True
        Me.txtErrorParam.Size = New System.Drawing.Size(96, 20)
        Me.txtErrorParam.TabIndex = 14
        Me.txtErrorParam.Text = "10"
        '
        'txtErrorWidth
        '
        Me.txtErrorWidth.DisableAutoSelect = False
        Me.txtErrorWidth.DisableF2Edit = False
        Me.txtErrorWidth.HandleReturn = False
        Me.txtErrorWidth.Location = New System.Drawing.Point(476, 236)
        Me.txtErrorWidth.Name = "txtErrorWidth"
        Me.txtErrorWidth.Size = New System.Drawing.Size(96, 20)
        Me.txtErrorWidth.TabIndex = 10
        Me.txtErrorWidth.Text = "10"
        '
        'frmErrorCurve
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(590, 388)
        Me.Controls.Add(Me.txtErrorParam)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtErrorWidth)
        Me.Controls.Add(Me.chkAutoScale)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txtMinPercent)
        Me.Controls.Add(Me.txtMaxPercent)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmbParamName)
        Me.Controls.Add(Me.txtParamMax)
        Me.Controls.Add(Me.txtParamMin)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrorCurve"
        Me.ShowIcon = False
        Me.Text = "誤差曲線"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtParamMin As XText
    Friend WithEvents txtParamMax As XText
    Friend WithEvents cmbParamName As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtMaxPercent As XText
    Friend WithEvents txtMinPercent As XText
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents optPercent As System.Windows.Forms.RadioButton
    Friend WithEvents chkAutoScale As System.Windows.Forms.CheckBox
    Friend WithEvents txtErrorWidth As XText
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtErrorParam As XText
End Class
