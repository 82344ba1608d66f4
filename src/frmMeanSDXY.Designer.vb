<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMeanSDXY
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optMode_MeanCI = New System.Windows.Forms.RadioButton()
        Me.optMode_MeanSDn = New System.Windows.Forms.RadioButton()
        Me.optMode_MeanSE = New System.Windows.Forms.RadioButton()
        Me.optMode_MeanSD = New System.Windows.Forms.RadioButton()
        Me.optMode_Mean = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbErrorBar = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbErrorBarX = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkOrgObject = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbMarkerSize = New MetafileComposer.SpinButton()
        Me.cmbErrorLen = New MetafileComposer.SpinButton()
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
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(175, 118)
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
        Me.Label1.Location = New System.Drawing.Point(8, 167)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "&Y軸エラーバーのスタイル:"
        '
        'cmbErrorBar
        '
        Me.cmbErrorBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbErrorBar.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbErrorBar.FormattingEnabled = True
        Me.cmbErrorBar.Location = New System.Drawing.Point(192, 163)
        Me.cmbErrorBar.Name = "cmbErrorBar"
        Me.cmbErrorBar.Size = New System.Drawing.Size(100, 21)
        Me.cmbErrorBar.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 191)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "&X軸エラーバーのスタイル:"
        '
        'cmbErrorBarX
        '
        Me.cmbErrorBarX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbErrorBarX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbErrorBarX.FormattingEnabled = True
        Me.cmbErrorBarX.Location = New System.Drawing.Point(192, 187)
        Me.cmbErrorBarX.Name = "cmbErrorBarX"
        Me.cmbErrorBarX.Size = New System.Drawing.Size(100, 21)
        Me.cmbErrorBarX.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 215)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "エラーバーの終端のサイズ(&L):"
        '
        'chkOrgObject
        '
        Me.chkOrgObject.AutoSize = True
        Me.chkOrgObject.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOrgObject.Location = New System.Drawing.Point(8, 239)
        Me.chkOrgObject.Name = "chkOrgObject"
        Me.chkOrgObject.Size = New System.Drawing.Size(158, 17)
        Me.chkOrgObject.TabIndex = 13
        Me.chkOrgObject.Text = "元のオブジェクトを残す(&O)"
        Me.chkOrgObject.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(192, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 16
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
        Me.cmdCancel.TabIndex = 15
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
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 143)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(111, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "マーカーのサイズ(&M):"
        '
        'cmbMarkerSize
        '
        Me.cmbMarkerSize.DisableF2Edit = False
        Me.cmbMarkerSize.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbMarkerSize.Location = New System.Drawing.Point(192, 139)
        Me.cmbMarkerSize.Maximum = 32767.0!
        Me.cmbMarkerSize.Minimum = 0!
        Me.cmbMarkerSize.Name = "cmbMarkerSize"
        Me.cmbMarkerSize.Size = New System.Drawing.Size(100, 20)
        Me.cmbMarkerSize.SmallChange = 1.0!
        Me.cmbMarkerSize.SpinDisabled = False
        Me.cmbMarkerSize.TabIndex = 6
        Me.cmbMarkerSize.Text = "10"
        Me.cmbMarkerSize.ToolTipString = Nothing
        '
        'cmbErrorLen
        '
        Me.cmbErrorLen.DisableF2Edit = False
        Me.cmbErrorLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbErrorLen.Location = New System.Drawing.Point(192, 211)
        Me.cmbErrorLen.Maximum = 32767.0!
        Me.cmbErrorLen.Minimum = 0!
        Me.cmbErrorLen.Name = "cmbErrorLen"
        Me.cmbErrorLen.Size = New System.Drawing.Size(100, 20)
        Me.cmbErrorLen.SmallChange = 1.0!
        Me.cmbErrorLen.SpinDisabled = False
        Me.cmbErrorLen.TabIndex = 12
        Me.cmbErrorLen.Text = "10"
        Me.cmbErrorLen.ToolTipString = Nothing
        '
        'frmMeanSDXY
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(302, 276)
        Me.Controls.Add(Me.cmbErrorLen)
        Me.Controls.Add(Me.cmbMarkerSize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkOrgObject)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbErrorBarX)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbErrorBar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMeanSDXY"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "XY座標の平均値と誤差"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optMode_MeanSDn As RadioButton
    Friend WithEvents optMode_MeanSE As RadioButton
    Friend WithEvents optMode_MeanSD As RadioButton
    Friend WithEvents optMode_Mean As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbErrorBar As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbErrorBarX As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents chkOrgObject As CheckBox
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbMarkerSize As SpinButton
    Friend WithEvents cmbErrorLen As SpinButton
    Friend WithEvents optMode_MeanCI As RadioButton
End Class
