<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarGraphs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBarGraphs))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.optType_2 = New System.Windows.Forms.RadioButton()
        Me.optType_1 = New System.Windows.Forms.RadioButton()
        Me.optType_0 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkNegative = New System.Windows.Forms.CheckBox()
        Me.chkCircle = New System.Windows.Forms.CheckBox()
        Me.chk3D = New System.Windows.Forms.CheckBox()
        Me.cmd3D = New System.Windows.Forms.Button()
        Me.txtDistance = New MetafileComposer.SpinButton()
        Me.txtSDWidth = New MetafileComposer.SpinButton()
        Me.txtWidth = New MetafileComposer.SpinButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.imcMarker = New System.Windows.Forms.ComboBox()
        Me.txtMin = New MetafileComposer.XCombo()
        Me.txtMax = New MetafileComposer.XCombo()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "軸の最小値(&N):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "軸の最大値(&A):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "グラフの幅(&W):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(4, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "エラーバーの幅(&E):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(4, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "グラフの間隔(&I):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(4, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "グラフの形式(&G):"
        '
        'optType_2
        '
        Me.optType_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optType_2.Location = New System.Drawing.Point(208, 132)
        Me.optType_2.Name = "optType_2"
        Me.optType_2.Size = New System.Drawing.Size(40, 36)
        Me.optType_2.TabIndex = 13
        Me.optType_2.UseVisualStyleBackColor = True
        '
        'optType_1
        '
        Me.optType_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optType_1.Location = New System.Drawing.Point(164, 132)
        Me.optType_1.Name = "optType_1"
        Me.optType_1.Size = New System.Drawing.Size(40, 36)
        Me.optType_1.TabIndex = 12
        Me.optType_1.UseVisualStyleBackColor = True
        '
        'optType_0
        '
        Me.optType_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_0.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optType_0.Location = New System.Drawing.Point(120, 132)
        Me.optType_0.Name = "optType_0"
        Me.optType_0.Size = New System.Drawing.Size(40, 36)
        Me.optType_0.TabIndex = 11
        Me.optType_0.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(280, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 19
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(280, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(280, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 21
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkNegative
        '
        Me.chkNegative.AutoSize = True
        Me.chkNegative.Location = New System.Drawing.Point(8, 176)
        Me.chkNegative.Name = "chkNegative"
        Me.chkNegative.Size = New System.Drawing.Size(209, 17)
        Me.chkNegative.TabIndex = 14
        Me.chkNegative.Text = "軸の最大値側から棒グラフを描く(&R)"
        Me.ToolTip1.SetToolTip(Me.chkNegative, "軸の最小値がマイナスで最大値が0のときなどに、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "最大値側から棒グラフを描きま" &
        "す。")
        Me.chkNegative.UseVisualStyleBackColor = True
        '
        'chkCircle
        '
        Me.chkCircle.AutoSize = True
        Me.chkCircle.Location = New System.Drawing.Point(8, 200)
        Me.chkCircle.Name = "chkCircle"
        Me.chkCircle.Size = New System.Drawing.Size(149, 17)
        Me.chkCircle.TabIndex = 15
        Me.chkCircle.Text = "平均値を図形で描く(&C)"
        Me.ToolTip1.SetToolTip(Me.chkCircle, "棒グラフではなく平均値を図形で描きます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "丸のサイズはオブジェクトの幅の半分になります" &
        "。")
        Me.chkCircle.UseVisualStyleBackColor = True
        '
        'chk3D
        '
        Me.chk3D.AutoSize = True
        Me.chk3D.Location = New System.Drawing.Point(8, 224)
        Me.chk3D.Name = "chk3D"
        Me.chk3D.Size = New System.Drawing.Size(94, 17)
        Me.chk3D.TabIndex = 17
        Me.chk3D.Text = "立体表示(&T)"
        Me.ToolTip1.SetToolTip(Me.chk3D, "棒グラフを立体的に表示します。")
        Me.chk3D.UseVisualStyleBackColor = True
        '
        'cmd3D
        '
        Me.cmd3D.Location = New System.Drawing.Point(172, 221)
        Me.cmd3D.Name = "cmd3D"
        Me.cmd3D.Size = New System.Drawing.Size(76, 24)
        Me.cmd3D.TabIndex = 18
        Me.cmd3D.Text = "設定..."
        Me.ToolTip1.SetToolTip(Me.cmd3D, "立体表示のパラメーターを設定します。")
        Me.cmd3D.UseVisualStyleBackColor = True
        '
        'txtDistance
        '
        Me.txtDistance.DisableF2Edit = False
        Me.txtDistance.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDistance.Location = New System.Drawing.Point(120, 104)
        Me.txtDistance.Maximum = 32767!
        Me.txtDistance.Minimum = 0!
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(100, 20)
        Me.txtDistance.SmallChange = 10.0!
        Me.txtDistance.SpinDisabled = False
        Me.txtDistance.TabIndex = 9
        Me.txtDistance.Text = "100"
        Me.txtDistance.ToolTipString = "隣の棒グラフとの間隔をピクセル単位で指定します。"
        '
        'txtSDWidth
        '
        Me.txtSDWidth.DisableF2Edit = False
        Me.txtSDWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSDWidth.Location = New System.Drawing.Point(120, 80)
        Me.txtSDWidth.Maximum = 32767!
        Me.txtSDWidth.Minimum = 0!
        Me.txtSDWidth.Name = "txtSDWidth"
        Me.txtSDWidth.Size = New System.Drawing.Size(100, 20)
        Me.txtSDWidth.SmallChange = 10.0!
        Me.txtSDWidth.SpinDisabled = False
        Me.txtSDWidth.TabIndex = 7
        Me.txtSDWidth.Text = "50"
        Me.txtSDWidth.ToolTipString = "グラフの横幅を100%として、誤差の終端線の長さを指定します。"
        '
        'txtWidth
        '
        Me.txtWidth.DisableF2Edit = False
        Me.txtWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWidth.Location = New System.Drawing.Point(120, 56)
        Me.txtWidth.Maximum = 32767!
        Me.txtWidth.Minimum = 0!
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(100, 20)
        Me.txtWidth.SmallChange = 10.0!
        Me.txtWidth.SpinDisabled = False
        Me.txtWidth.TabIndex = 5
        Me.txtWidth.Text = "100"
        Me.txtWidth.ToolTipString = ""
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(224, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "ピクセル"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(224, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "幅の％"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(224, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "ピクセル"
        '
        'imcMarker
        '
        Me.imcMarker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcMarker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcMarker.Enabled = False
        Me.imcMarker.FormattingEnabled = True
        Me.imcMarker.Location = New System.Drawing.Point(172, 196)
        Me.imcMarker.Name = "imcMarker"
        Me.imcMarker.Size = New System.Drawing.Size(76, 21)
        Me.imcMarker.TabIndex = 16
        '
        'txtMin
        '
        Me.txtMin.DisableAutoSelect = False
        Me.txtMin.DisableF2Edit = False
        Me.txtMin.FormattingEnabled = True
        Me.txtMin.HandleReturn = False
        Me.txtMin.Location = New System.Drawing.Point(120, 8)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(128, 21)
        Me.txtMin.TabIndex = 1
        Me.txtMin.Text = "0"
        '
        'txtMax
        '
        Me.txtMax.DisableAutoSelect = False
        Me.txtMax.DisableF2Edit = False
        Me.txtMax.FormattingEnabled = True
        Me.txtMax.HandleReturn = False
        Me.txtMax.Location = New System.Drawing.Point(120, 32)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(128, 21)
        Me.txtMax.TabIndex = 3
        Me.txtMax.Text = "100"
        '
        'frmBarGraphs
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(388, 251)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.cmd3D)
        Me.Controls.Add(Me.chk3D)
        Me.Controls.Add(Me.imcMarker)
        Me.Controls.Add(Me.chkCircle)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.chkNegative)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.optType_2)
        Me.Controls.Add(Me.optType_1)
        Me.Controls.Add(Me.optType_0)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtDistance)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSDWidth)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBarGraphs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "棒グラフグループの設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As MetafileComposer.SpinButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSDWidth As MetafileComposer.SpinButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDistance As MetafileComposer.SpinButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents optType_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkNegative As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkCircle As System.Windows.Forms.CheckBox
    Friend WithEvents imcMarker As System.Windows.Forms.ComboBox
    Friend WithEvents chk3D As System.Windows.Forms.CheckBox
    Friend WithEvents cmd3D As System.Windows.Forms.Button
    Friend WithEvents txtMin As MetafileComposer.XCombo
    Friend WithEvents txtMax As MetafileComposer.XCombo
End Class
