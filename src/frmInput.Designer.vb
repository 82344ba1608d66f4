<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInput
    Inherits System.Windows.Forms.Form

    'フォームがデザイナーの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.hscNumeric = New System.Windows.Forms.HScrollBar()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.MenuInput = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopyTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyCrLf = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.optSizeCenter = New System.Windows.Forms.RadioButton()
        Me.optSizeLeftTop = New System.Windows.Forms.RadioButton()
        Me.ColButton1 = New MetafileComposer.ColorButton()
        Me.cmbInput = New System.Windows.Forms.ComboBox()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuInput.SuspendLayout()
        Me.SuspendLayout()
        '
        'Image1
        '
        Me.Image1.Location = New System.Drawing.Point(12, 12)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(40, 40)
        Me.Image1.TabIndex = 2
        Me.Image1.TabStop = False
        '
        'Picture1
        '
        Me.Picture1.Location = New System.Drawing.Point(60, 12)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(308, 92)
        Me.Picture1.TabIndex = 3
        Me.Picture1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(380, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 16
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
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'hscNumeric
        '
        Me.hscNumeric.Location = New System.Drawing.Point(380, 88)
        Me.hscNumeric.Name = "hscNumeric"
        Me.hscNumeric.Size = New System.Drawing.Size(100, 16)
        Me.hscNumeric.TabIndex = 17
        Me.hscNumeric.Visible = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(380, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 19
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        Me.cmdHelp.Visible = False
        '
        'MenuInput
        '
        Me.MenuInput.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUndo, Me.ToolStripSeparator1, Me.MenuCut, Me.MenuCopy, Me.MenuPaste, Me.MenuDelete, Me.ToolStripSeparator2, Me.MenuCopyTab, Me.MenuCopyCrLf})
        Me.MenuInput.Name = "MenuInput"
        Me.MenuInput.Size = New System.Drawing.Size(227, 170)
        '
        'MenuUndo
        '
        Me.MenuUndo.Name = "MenuUndo"
        Me.MenuUndo.Size = New System.Drawing.Size(226, 22)
        Me.MenuUndo.Text = "元に戻す(&U)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(223, 6)
        '
        'MenuCut
        '
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.Size = New System.Drawing.Size(226, 22)
        Me.MenuCut.Text = "切り取り(&T)"
        '
        'MenuCopy
        '
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.Size = New System.Drawing.Size(226, 22)
        Me.MenuCopy.Text = "コピー(&C)"
        '
        'MenuPaste
        '
        Me.MenuPaste.Name = "MenuPaste"
        Me.MenuPaste.Size = New System.Drawing.Size(226, 22)
        Me.MenuPaste.Text = "貼り付け(&P)"
        '
        'MenuDelete
        '
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.Size = New System.Drawing.Size(226, 22)
        Me.MenuDelete.Text = "削除(&L)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(223, 6)
        '
        'MenuCopyTab
        '
        Me.MenuCopyTab.Name = "MenuCopyTab"
        Me.MenuCopyTab.Size = New System.Drawing.Size(226, 22)
        Me.MenuCopyTab.Text = "カンマをタブに変換してコピー(&M)"
        '
        'MenuCopyCrLf
        '
        Me.MenuCopyCrLf.Name = "MenuCopyCrLf"
        Me.MenuCopyCrLf.Size = New System.Drawing.Size(226, 22)
        Me.MenuCopyCrLf.Text = "カンマを改行に変換してコピー(&N)"
        '
        'txtInput
        '
        Me.txtInput.ContextMenuStrip = Me.MenuInput
        Me.txtInput.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtInput.Location = New System.Drawing.Point(8, 116)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(472, 20)
        Me.txtInput.TabIndex = 20
        '
        'optSizeCenter
        '
        Me.optSizeCenter.AutoSize = True
        Me.optSizeCenter.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSizeCenter.Location = New System.Drawing.Point(64, 72)
        Me.optSizeCenter.Name = "optSizeCenter"
        Me.optSizeCenter.Size = New System.Drawing.Size(203, 17)
        Me.optSizeCenter.TabIndex = 26
        Me.optSizeCenter.Text = "オブジェクトの中心を保って変形(&C)"
        Me.optSizeCenter.UseVisualStyleBackColor = True
        Me.optSizeCenter.Visible = False
        '
        'optSizeLeftTop
        '
        Me.optSizeLeftTop.AutoSize = True
        Me.optSizeLeftTop.Checked = True
        Me.optSizeLeftTop.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSizeLeftTop.Location = New System.Drawing.Point(64, 52)
        Me.optSizeLeftTop.Name = "optSizeLeftTop"
        Me.optSizeLeftTop.Size = New System.Drawing.Size(201, 17)
        Me.optSizeLeftTop.TabIndex = 25
        Me.optSizeLeftTop.TabStop = True
        Me.optSizeLeftTop.Text = "オブジェクトの左上を保って変形(&L)"
        Me.optSizeLeftTop.UseVisualStyleBackColor = True
        Me.optSizeLeftTop.Visible = False
        '
        'ColButton1
        '
        Me.ColButton1.Color = 0
        Me.ColButton1.Color2 = 0
        Me.ColButton1.DefaultColor = System.Drawing.Color.Black
        Me.ColButton1.DisableTransparent = False
        Me.ColButton1.Location = New System.Drawing.Point(380, 60)
        Me.ColButton1.Name = "ColButton1"
        Me.ColButton1.Size = New System.Drawing.Size(100, 21)
        Me.ColButton1.TabIndex = 0
        Me.ColButton1.ToolTipString = ""
        Me.ColButton1.Transparent = False
        Me.ColButton1.Visible = False
        '
        'cmbInput
        '
        Me.cmbInput.ContextMenuStrip = Me.MenuInput
        Me.cmbInput.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbInput.FormattingEnabled = True
        Me.cmbInput.Location = New System.Drawing.Point(8, 115)
        Me.cmbInput.Name = "cmbInput"
        Me.cmbInput.Size = New System.Drawing.Size(472, 21)
        Me.cmbInput.TabIndex = 27
        Me.cmbInput.Visible = False
        '
        'frmInput
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(488, 147)
        Me.Controls.Add(Me.cmbInput)
        Me.Controls.Add(Me.optSizeCenter)
        Me.Controls.Add(Me.optSizeLeftTop)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.hscNumeric)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.ColButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInput"
        Me.ShowInTaskbar = False
        Me.Text = "frmInput"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuInput.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ColButton1 As ColorButton
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents hscNumeric As System.Windows.Forms.HScrollBar
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents MenuInput As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCopyTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyCrLf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents optSizeCenter As System.Windows.Forms.RadioButton
    Friend WithEvents optSizeLeftTop As System.Windows.Forms.RadioButton
    Friend WithEvents cmbInput As System.Windows.Forms.ComboBox
End Class
