<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmArrow
    Inherits DialogForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.chkVersion = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtRotation = New SpinButton()
        Me.txtArrowLineWidth = New SpinButton()
        Me.txtAngle = New SpinButton()
        Me.txtLength = New SpinButton()
        Me.chkImmediate = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "矢印の長さ(&L):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "矢印の角度(&A):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "始点の矢印(&S):"
        '
        'ComboBox1
        '
        Me.ComboBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.IntegralHeight = False
        Me.ComboBox1.Items.AddRange(New Object() {"なし", "直線", "三角", "楔", "小円", "大円", "停止", "小菱形", "菱形", "上直線", "下直線", "上三角", "下三角", "上楔", "下楔", "上停止", "下停止"})
        Me.ComboBox1.Location = New System.Drawing.Point(96, 8)
        Me.ComboBox1.MaxDropDownItems = 7
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(69, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "終点の矢印(&E):"
        '
        'ComboBox2
        '
        Me.ComboBox2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.IntegralHeight = False
        Me.ComboBox2.ItemHeight = 15
        Me.ComboBox2.Items.AddRange(New Object() {"なし", "直線", "三角", "楔", "小円", "大円", "停止", "小菱形", "菱形", "上直線", "下直線", "上三角", "下三角", "上楔", "下楔", "上停止", "下停止"})
        Me.ComboBox2.Location = New System.Drawing.Point(96, 32)
        Me.ComboBox2.MaxDropDownItems = 7
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(69, 21)
        Me.ComboBox2.TabIndex = 3
        '
        'chkVersion
        '
        Me.chkVersion.AutoSize = True
        Me.chkVersion.Checked = True
        Me.chkVersion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVersion.Location = New System.Drawing.Point(181, 107)
        Me.chkVersion.Name = "chkVersion"
        Me.chkVersion.Size = New System.Drawing.Size(234, 17)
        Me.chkVersion.TabIndex = 13
        Me.chkVersion.Text = "線幅に応じて矢印のサイズを調整する(&J)"
        Me.chkVersion.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(181, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(199, 89)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プレビュー:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(6, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(190, 67)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(388, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(388, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(388, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "輪郭線の幅(&W):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "矢印の回転(&R):"
        '
        'txtRotation
        '
        Me.txtRotation.DisableF2Edit = False
        Me.txtRotation.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRotation.Location = New System.Drawing.Point(96, 104)
        Me.txtRotation.Maximum = 32767.0!
        Me.txtRotation.Minimum = -32767.0!
        Me.txtRotation.Name = "txtRotation"
        Me.txtRotation.Size = New System.Drawing.Size(69, 20)
        Me.txtRotation.SmallChange = 1.0!
        Me.txtRotation.SpinDisabled = False
        Me.txtRotation.TabIndex = 9
        Me.txtRotation.Text = "0"
        Me.txtRotation.ToolTipString = Nothing
        '
        'txtArrowLineWidth
        '
        Me.txtArrowLineWidth.DisableF2Edit = False
        Me.txtArrowLineWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtArrowLineWidth.Location = New System.Drawing.Point(96, 128)
        Me.txtArrowLineWidth.Maximum = 32767.0!
        Me.txtArrowLineWidth.Minimum = 1.0!
        Me.txtArrowLineWidth.Name = "txtArrowLineWidth"
        Me.txtArrowLineWidth.Size = New System.Drawing.Size(69, 20)
        Me.txtArrowLineWidth.SmallChange = 1.0!
        Me.txtArrowLineWidth.SpinDisabled = False
        Me.txtArrowLineWidth.TabIndex = 11
        Me.txtArrowLineWidth.Text = "0"
        Me.txtArrowLineWidth.ToolTipString = "矢印の先端の輪郭線の幅を設定します。"
        '
        'txtAngle
        '
        Me.txtAngle.DisableF2Edit = False
        Me.txtAngle.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAngle.Location = New System.Drawing.Point(96, 80)
        Me.txtAngle.Maximum = 32767.0!
        Me.txtAngle.Minimum = 1.0!
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(69, 20)
        Me.txtAngle.SmallChange = 1.0!
        Me.txtAngle.SpinDisabled = False
        Me.txtAngle.TabIndex = 7
        Me.txtAngle.Text = "0"
        Me.txtAngle.ToolTipString = Nothing
        '
        'txtLength
        '
        Me.txtLength.DisableF2Edit = False
        Me.txtLength.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLength.Location = New System.Drawing.Point(96, 56)
        Me.txtLength.Maximum = 32767.0!
        Me.txtLength.Minimum = 1.0!
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(69, 20)
        Me.txtLength.SmallChange = 1.0!
        Me.txtLength.SpinDisabled = False
        Me.txtLength.TabIndex = 5
        Me.txtLength.Text = "0"
        Me.txtLength.ToolTipString = Nothing
        '
        'chkImmediate
        '
        Me.chkImmediate.AutoSize = True
        Me.chkImmediate.Location = New System.Drawing.Point(181, 128)
        Me.chkImmediate.Name = "chkImmediate"
        Me.chkImmediate.Size = New System.Drawing.Size(183, 17)
        Me.chkImmediate.TabIndex = 17
        Me.chkImmediate.Text = "キャンバスを直ちに更新する(&U)"
        Me.ToolTip1.SetToolTip(Me.chkImmediate, "矢印の変更を直ちにキャンバスに反映させます。")
        Me.chkImmediate.UseVisualStyleBackColor = True
        '
        'frmArrow
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(498, 154)
        Me.Controls.Add(Me.chkImmediate)
        Me.Controls.Add(Me.txtRotation)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtArrowLineWidth)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkVersion)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtAngle)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLength)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmArrow"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "矢印の設定"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents txtLength As SpinButton
    Friend WithEvents Label2 As Label
    Friend WithEvents txtAngle As SpinButton
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents chkVersion As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label5 As Label
    Friend WithEvents txtArrowLineWidth As SpinButton
    Friend WithEvents txtRotation As SpinButton
    Friend WithEvents Label6 As Label
    Friend WithEvents chkImmediate As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
End Class
