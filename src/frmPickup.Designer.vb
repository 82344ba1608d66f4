<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPickup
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.chkObjects_8 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_7 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_6 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_5 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_4 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_3 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_2 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_1 = New System.Windows.Forms.CheckBox()
        Me.chkObjects_0 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbLineColor = New System.Windows.Forms.ComboBox()
        Me.colLineColor = New MetafileComposer.ColorButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbTextColor = New System.Windows.Forms.ComboBox()
        Me.colTextColor = New MetafileComposer.ColorButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optSelect = New System.Windows.Forms.RadioButton()
        Me.optCopy = New System.Windows.Forms.RadioButton()
        Me.optDelete = New System.Windows.Forms.RadioButton()
        Me.optLeave = New System.Windows.Forms.RadioButton()
        Me.optAND = New System.Windows.Forms.RadioButton()
        Me.optOR = New System.Windows.Forms.RadioButton()
        Me.chkMenuKey = New System.Windows.Forms.CheckBox()
        Me.cmbKey = New MetafileComposer.XCombo()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbLineWidth = New System.Windows.Forms.ComboBox()
        Me.txtLineWidth = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cmbLineStyle = New System.Windows.Forms.ComboBox()
        Me.imcStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.chkObjects_8)
        Me.GroupBox1.Controls.Add(Me.chkObjects_7)
        Me.GroupBox1.Controls.Add(Me.chkObjects_6)
        Me.GroupBox1.Controls.Add(Me.chkObjects_5)
        Me.GroupBox1.Controls.Add(Me.chkObjects_4)
        Me.GroupBox1.Controls.Add(Me.chkObjects_3)
        Me.GroupBox1.Controls.Add(Me.chkObjects_2)
        Me.GroupBox1.Controls.Add(Me.chkObjects_1)
        Me.GroupBox1.Controls.Add(Me.chkObjects_0)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(247, 243)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "選択するオブジェクト:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(10, 203)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(226, 24)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "次にチェックするものだけを選択(&N)"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chkObjects_8
        '
        Me.chkObjects_8.AutoSize = True
        Me.chkObjects_8.Location = New System.Drawing.Point(10, 180)
        Me.chkObjects_8.Name = "chkObjects_8"
        Me.chkObjects_8.Size = New System.Drawing.Size(127, 17)
        Me.chkObjects_8.TabIndex = 8
        Me.chkObjects_8.Text = "&9. その他のグループ"
        Me.chkObjects_8.UseVisualStyleBackColor = True
        '
        'chkObjects_7
        '
        Me.chkObjects_7.AutoSize = True
        Me.chkObjects_7.Location = New System.Drawing.Point(10, 160)
        Me.chkObjects_7.Name = "chkObjects_7"
        Me.chkObjects_7.Size = New System.Drawing.Size(174, 17)
        Me.chkObjects_7.TabIndex = 7
        Me.chkObjects_7.Text = "&8. 特殊グループ（座標軸等）"
        Me.chkObjects_7.UseVisualStyleBackColor = True
        '
        'chkObjects_6
        '
        Me.chkObjects_6.AutoSize = True
        Me.chkObjects_6.Location = New System.Drawing.Point(10, 140)
        Me.chkObjects_6.Name = "chkObjects_6"
        Me.chkObjects_6.Size = New System.Drawing.Size(209, 17)
        Me.chkObjects_6.TabIndex = 6
        Me.chkObjects_6.Text = "&7. グループ化された曲線オブジェクト"
        Me.chkObjects_6.UseVisualStyleBackColor = True
        '
        'chkObjects_5
        '
        Me.chkObjects_5.AutoSize = True
        Me.chkObjects_5.Location = New System.Drawing.Point(10, 120)
        Me.chkObjects_5.Name = "chkObjects_5"
        Me.chkObjects_5.Size = New System.Drawing.Size(209, 17)
        Me.chkObjects_5.TabIndex = 5
        Me.chkObjects_5.Text = "&6. グループ化された直線オブジェクト"
        Me.chkObjects_5.UseVisualStyleBackColor = True
        '
        'chkObjects_4
        '
        Me.chkObjects_4.AutoSize = True
        Me.chkObjects_4.Location = New System.Drawing.Point(10, 100)
        Me.chkObjects_4.Name = "chkObjects_4"
        Me.chkObjects_4.Size = New System.Drawing.Size(123, 17)
        Me.chkObjects_4.TabIndex = 4
        Me.chkObjects_4.Text = "&5. 関数オブジェクト"
        Me.chkObjects_4.UseVisualStyleBackColor = True
        '
        'chkObjects_3
        '
        Me.chkObjects_3.AutoSize = True
        Me.chkObjects_3.Location = New System.Drawing.Point(10, 80)
        Me.chkObjects_3.Name = "chkObjects_3"
        Me.chkObjects_3.Size = New System.Drawing.Size(222, 17)
        Me.chkObjects_3.TabIndex = 3
        Me.chkObjects_3.Text = "&4. 基本図形オブジェクト（文字列なし）"
        Me.chkObjects_3.UseVisualStyleBackColor = True
        '
        'chkObjects_2
        '
        Me.chkObjects_2.AutoSize = True
        Me.chkObjects_2.Location = New System.Drawing.Point(10, 60)
        Me.chkObjects_2.Name = "chkObjects_2"
        Me.chkObjects_2.Size = New System.Drawing.Size(221, 17)
        Me.chkObjects_2.TabIndex = 2
        Me.chkObjects_2.Text = "&3. 基本図形オブジェクト（文字列あり）"
        Me.chkObjects_2.UseVisualStyleBackColor = True
        '
        'chkObjects_1
        '
        Me.chkObjects_1.AutoSize = True
        Me.chkObjects_1.Location = New System.Drawing.Point(10, 40)
        Me.chkObjects_1.Name = "chkObjects_1"
        Me.chkObjects_1.Size = New System.Drawing.Size(123, 17)
        Me.chkObjects_1.TabIndex = 1
        Me.chkObjects_1.Text = "&2. 曲線オブジェクト"
        Me.chkObjects_1.UseVisualStyleBackColor = True
        '
        'chkObjects_0
        '
        Me.chkObjects_0.AutoSize = True
        Me.chkObjects_0.Location = New System.Drawing.Point(10, 20)
        Me.chkObjects_0.Name = "chkObjects_0"
        Me.chkObjects_0.Size = New System.Drawing.Size(123, 17)
        Me.chkObjects_0.TabIndex = 0
        Me.chkObjects_0.Text = "&1. 直線オブジェクト"
        Me.chkObjects_0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbLineColor)
        Me.GroupBox2.Controls.Add(Me.colLineColor)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 257)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(247, 48)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "線の色(&L):"
        '
        'cmbLineColor
        '
        Me.cmbLineColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineColor.FormattingEnabled = True
        Me.cmbLineColor.Location = New System.Drawing.Point(84, 20)
        Me.cmbLineColor.Name = "cmbLineColor"
        Me.cmbLineColor.Size = New System.Drawing.Size(157, 21)
        Me.cmbLineColor.TabIndex = 1
        '
        'colLineColor
        '
        Me.colLineColor.Color = 0
        Me.colLineColor.Color2 = 0
        Me.colLineColor.DefaultColor = System.Drawing.Color.Black
        Me.colLineColor.DisableTransparent = False
        Me.colLineColor.Location = New System.Drawing.Point(8, 20)
        Me.colLineColor.Name = "colLineColor"
        Me.colLineColor.Size = New System.Drawing.Size(72, 21)
        Me.colLineColor.TabIndex = 0
        Me.colLineColor.ToolTipString = ""
        Me.colLineColor.Transparent = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbTextColor)
        Me.GroupBox3.Controls.Add(Me.colTextColor)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 309)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(247, 48)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "文字の色(&T):"
        '
        'cmbTextColor
        '
        Me.cmbTextColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextColor.FormattingEnabled = True
        Me.cmbTextColor.Location = New System.Drawing.Point(84, 20)
        Me.cmbTextColor.Name = "cmbTextColor"
        Me.cmbTextColor.Size = New System.Drawing.Size(157, 21)
        Me.cmbTextColor.TabIndex = 1
        '
        'colTextColor
        '
        Me.colTextColor.Color = 0
        Me.colTextColor.Color2 = 0
        Me.colTextColor.DefaultColor = System.Drawing.Color.Black
        Me.colTextColor.DisableTransparent = True
        Me.colTextColor.Location = New System.Drawing.Point(8, 20)
        Me.colTextColor.Name = "colTextColor"
        Me.colTextColor.Size = New System.Drawing.Size(72, 21)
        Me.colTextColor.TabIndex = 0
        Me.colTextColor.ToolTipString = ""
        Me.colTextColor.Transparent = False
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(261, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(106, 24)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(261, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(106, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(261, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(106, 24)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'optSelect
        '
        Me.optSelect.AutoSize = True
        Me.optSelect.Checked = True
        Me.optSelect.Location = New System.Drawing.Point(269, 100)
        Me.optSelect.Name = "optSelect"
        Me.optSelect.Size = New System.Drawing.Size(67, 17)
        Me.optSelect.TabIndex = 8
        Me.optSelect.TabStop = True
        Me.optSelect.Text = "選択(&S)"
        Me.ToolTip1.SetToolTip(Me.optSelect, "指定した条件のオブジェクトを選択します。")
        Me.optSelect.UseVisualStyleBackColor = True
        '
        'optCopy
        '
        Me.optCopy.AutoSize = True
        Me.optCopy.Location = New System.Drawing.Point(269, 120)
        Me.optCopy.Name = "optCopy"
        Me.optCopy.Size = New System.Drawing.Size(71, 17)
        Me.optCopy.TabIndex = 9
        Me.optCopy.Text = "コピー(&Y)"
        Me.ToolTip1.SetToolTip(Me.optCopy, "指定した条件のオブジェクトを選択してコピーします。")
        Me.optCopy.UseVisualStyleBackColor = True
        '
        'optDelete
        '
        Me.optDelete.AutoSize = True
        Me.optDelete.Location = New System.Drawing.Point(269, 140)
        Me.optDelete.Name = "optDelete"
        Me.optDelete.Size = New System.Drawing.Size(67, 17)
        Me.optDelete.TabIndex = 10
        Me.optDelete.Text = "削除(&D)"
        Me.ToolTip1.SetToolTip(Me.optDelete, "指定した条件のオブジェクトを削除します。")
        Me.optDelete.UseVisualStyleBackColor = True
        '
        'optLeave
        '
        Me.optLeave.AutoSize = True
        Me.optLeave.Location = New System.Drawing.Point(269, 160)
        Me.optLeave.Name = "optLeave"
        Me.optLeave.Size = New System.Drawing.Size(89, 17)
        Me.optLeave.TabIndex = 11
        Me.optLeave.Text = "他を削除(&E)"
        Me.ToolTip1.SetToolTip(Me.optLeave, "指定した条件のオブジェクト以外を削除します。")
        Me.optLeave.UseVisualStyleBackColor = True
        '
        'optAND
        '
        Me.optAND.AutoSize = True
        Me.optAND.Checked = True
        Me.optAND.Location = New System.Drawing.Point(19, 31)
        Me.optAND.Name = "optAND"
        Me.optAND.Size = New System.Drawing.Size(49, 17)
        Me.optAND.TabIndex = 0
        Me.optAND.TabStop = True
        Me.optAND.Text = "AND"
        Me.ToolTip1.SetToolTip(Me.optAND, "線の色、文字の色、線の幅をANDで絞り込む")
        Me.optAND.UseVisualStyleBackColor = True
        '
        'optOR
        '
        Me.optOR.AutoSize = True
        Me.optOR.Location = New System.Drawing.Point(19, 54)
        Me.optOR.Name = "optOR"
        Me.optOR.Size = New System.Drawing.Size(42, 17)
        Me.optOR.TabIndex = 1
        Me.optOR.Text = "OR"
        Me.ToolTip1.SetToolTip(Me.optOR, "線の色、文字の色、線の幅をORで絞り込む")
        Me.optOR.UseVisualStyleBackColor = True
        '
        'chkMenuKey
        '
        Me.chkMenuKey.AutoSize = True
        Me.chkMenuKey.Location = New System.Drawing.Point(261, 191)
        Me.chkMenuKey.Name = "chkMenuKey"
        Me.chkMenuKey.Size = New System.Drawing.Size(103, 17)
        Me.chkMenuKey.TabIndex = 12
        Me.chkMenuKey.Text = "メニューキー(&K)"
        Me.ToolTip1.SetToolTip(Me.chkMenuKey, "ダイアログを閉じた後にメニューキーを実行します。")
        Me.chkMenuKey.UseVisualStyleBackColor = True
        '
        'cmbKey
        '
        Me.cmbKey.DisableAutoSelect = False
        Me.cmbKey.DisableF2Edit = False
        Me.cmbKey.FormattingEnabled = True
        Me.cmbKey.HandleReturn = False
        Me.cmbKey.Location = New System.Drawing.Point(261, 214)
        Me.cmbKey.Name = "cmbKey"
        Me.cmbKey.Size = New System.Drawing.Size(106, 21)
        Me.cmbKey.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.cmbKey, "メニューキーを設定します。%でALTキーを示します。")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbLineWidth)
        Me.GroupBox4.Controls.Add(Me.txtLineWidth)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 361)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(247, 48)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "線の幅(&W):"
        '
        'cmbLineWidth
        '
        Me.cmbLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineWidth.FormattingEnabled = True
        Me.cmbLineWidth.Location = New System.Drawing.Point(84, 20)
        Me.cmbLineWidth.Name = "cmbLineWidth"
        Me.cmbLineWidth.Size = New System.Drawing.Size(157, 21)
        Me.cmbLineWidth.TabIndex = 1
        '
        'txtLineWidth
        '
        Me.txtLineWidth.FormattingEnabled = True
        Me.txtLineWidth.Location = New System.Drawing.Point(8, 20)
        Me.txtLineWidth.Name = "txtLineWidth"
        Me.txtLineWidth.Size = New System.Drawing.Size(72, 21)
        Me.txtLineWidth.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.optOR)
        Me.GroupBox5.Controls.Add(Me.optAND)
        Me.GroupBox5.Location = New System.Drawing.Point(261, 257)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(97, 93)
        Me.GroupBox5.TabIndex = 14
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "条件設定(&P):"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmbLineStyle)
        Me.GroupBox6.Controls.Add(Me.imcStyle)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 418)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(247, 53)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "線の種類(&L):"
        '
        'cmbLineStyle
        '
        Me.cmbLineStyle.FormattingEnabled = True
        Me.cmbLineStyle.Location = New System.Drawing.Point(84, 20)
        Me.cmbLineStyle.Name = "cmbLineStyle"
        Me.cmbLineStyle.Size = New System.Drawing.Size(157, 21)
        Me.cmbLineStyle.TabIndex = 1
        '
        'imcStyle
        '
        Me.imcStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcStyle.FormattingEnabled = True
        Me.imcStyle.Location = New System.Drawing.Point(8, 20)
        Me.imcStyle.Name = "imcStyle"
        Me.imcStyle.Size = New System.Drawing.Size(72, 21)
        Me.imcStyle.TabIndex = 0
        '
        'frmPickup
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(376, 483)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.chkMenuKey)
        Me.Controls.Add(Me.cmbKey)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.optLeave)
        Me.Controls.Add(Me.optDelete)
        Me.Controls.Add(Me.optCopy)
        Me.Controls.Add(Me.optSelect)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPickup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "選択オブジェクトの絞込み"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkObjects_0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkObjects_1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents colLineColor As MetafileComposer.ColorButton
    Friend WithEvents cmbLineColor As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbTextColor As System.Windows.Forms.ComboBox
    Friend WithEvents colTextColor As MetafileComposer.ColorButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents optSelect As System.Windows.Forms.RadioButton
    Friend WithEvents optCopy As System.Windows.Forms.RadioButton
    Friend WithEvents optDelete As System.Windows.Forms.RadioButton
    Friend WithEvents optLeave As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents txtLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents optOR As System.Windows.Forms.RadioButton
    Friend WithEvents optAND As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmbKey As XCombo
    Friend WithEvents chkMenuKey As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents imcStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineStyle As System.Windows.Forms.ComboBox
End Class
