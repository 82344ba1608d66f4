<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmColorTone
    Inherits System.Windows.Forms.Form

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
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColorTone))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.chkBitmap = New System.Windows.Forms.CheckBox()
        Me.cmdWizard = New System.Windows.Forms.Button()
        Me.PopupMenuWizard = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuGray = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuBinary = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRed = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRedOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuLight = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuWhite = New System.Windows.Forms.ToolStripMenuItem()
        Me.PoupuMenuBlack2Red = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtBlue = New MetafileComposer.XText()
        Me.txtGreen = New MetafileComposer.XText()
        Me.txtRed = New MetafileComposer.XText()
        Me.GroupBox1.SuspendLayout()
        Me.PopupMenuWizard.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "変換後の赤の輝度(&R):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "変換後の緑の輝度(&G):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(126, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "変換後の青の輝度(&B):"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(412, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(412, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(500, 80)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "説明:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(484, 56)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "赤(R)、緑(G)、青(B)の輝度(0.0～1.0)を使って、変換後の輝度を設定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "このコマンドはオブジェクトを選択せずに実行すると、キャ" &
    "ンバス全体に適用されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "書式タグで指定した文字の色は、こ" &
    "のコマンドでは変更できません。"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(412, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 14
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkBitmap
        '
        Me.chkBitmap.AutoSize = True
        Me.chkBitmap.Location = New System.Drawing.Point(12, 88)
        Me.chkBitmap.Name = "chkBitmap"
        Me.chkBitmap.Size = New System.Drawing.Size(344, 17)
        Me.chkBitmap.TabIndex = 17
        Me.chkBitmap.Text = "基本図形に読み込んだビットマップにも色の調整を適用する(&P)"
        Me.chkBitmap.UseVisualStyleBackColor = True
        '
        'cmdWizard
        '
        Me.cmdWizard.Location = New System.Drawing.Point(412, 86)
        Me.cmdWizard.Name = "cmdWizard"
        Me.cmdWizard.Size = New System.Drawing.Size(100, 24)
        Me.cmdWizard.TabIndex = 18
        Me.cmdWizard.Text = "ウィザード(&W)"
        Me.cmdWizard.UseVisualStyleBackColor = True
        '
        'PopupMenuWizard
        '
        Me.PopupMenuWizard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuGray, Me.PopupMenuBinary, Me.PopupMenuRed, Me.PopupMenuRedOnly, Me.PopupMenuLight, Me.PopupMenuWhite, Me.PoupuMenuBlack2Red})
        Me.PopupMenuWizard.Name = "PopupMenuWizard"
        Me.PopupMenuWizard.Size = New System.Drawing.Size(210, 158)
        '
        'PopupMenuGray
        '
        Me.PopupMenuGray.Name = "PopupMenuGray"
        Me.PopupMenuGray.Size = New System.Drawing.Size(209, 22)
        Me.PopupMenuGray.Text = "グレースケール(&G)"
        Me.PopupMenuGray.ToolTipText = "灰色を使った白黒にします。"
        '
        'PopupMenuBinary
        '
        Me.PopupMenuBinary.Name = "PopupMenuBinary"
        Me.PopupMenuBinary.Size = New System.Drawing.Size(209, 22)
        Me.PopupMenuBinary.Text = "白黒二値化(&B)"
        Me.PopupMenuBinary.ToolTipText = "白黒にします。"
        '
        'PopupMenuRed
        '
        Me.PopupMenuRed.Name = "PopupMenuRed"
        Me.PopupMenuRed.Size = New System.Drawing.Size(209, 22)
        Me.PopupMenuRed.Text = "赤の輝度を抽出(&R)"
        Me.PopupMenuRed.ToolTipText = "赤色の輝度を抽出します。"
        '
        'PopupMenuRedOnly
        '
        Me.PopupMenuRedOnly.Name = "PopupMenuRedOnly"
        Me.PopupMenuRedOnly.Size = New System.Drawing.Size(209, 22)
        Me.PopupMenuRedOnly.Text = "赤だけを抽出(O)"
        Me.PopupMenuRedOnly.ToolTipText = "赤の輝度しか含まない点を抽出します。"
        '
        'PopupMenuLight
        '
        Me.PopupMenuLight.Name = "PopupMenuLight"
        Me.PopupMenuLight.Size = New System.Drawing.Size(209, 22)
        Me.PopupMenuLight.Text = "淡色化(&L)"
        Me.PopupMenuLight.ToolTipText = "カラーを保ったまま色を淡くします。"
        '
        'PopupMenuWhite
        '
        Me.PopupMenuWhite.Name = "PopupMenuWhite"
        Me.PopupMenuWhite.Size = New System.Drawing.Size(209, 22)
        Me.PopupMenuWhite.Text = "白クリーン(&W)"
        Me.PopupMenuWhite.ToolTipText = "白に近い色を白に変えます。"
        '
        'PoupuMenuBlack2Red
        '
        Me.PoupuMenuBlack2Red.Name = "PoupuMenuBlack2Red"
        Me.PoupuMenuBlack2Red.Size = New System.Drawing.Size(209, 22)
        Me.PoupuMenuBlack2Red.Text = "ほぼ黒い色を赤色に変換(&C)"
        '
        'txtBlue
        '
        Me.txtBlue.DisableAutoSelect = False
        Me.txtBlue.DisableF2Edit = False
        Me.txtBlue.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBlue.HandleReturn = False
        Me.txtBlue.Location = New System.Drawing.Point(140, 56)
        Me.txtBlue.Name = "txtBlue"
        Me.txtBlue.Size = New System.Drawing.Size(264, 20)
        Me.txtBlue.TabIndex = 6
        Me.txtBlue.Text = "1.0*B"
        '
        'txtGreen
        '
        Me.txtGreen.DisableAutoSelect = False
        Me.txtGreen.DisableF2Edit = False
        Me.txtGreen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGreen.HandleReturn = False
        Me.txtGreen.Location = New System.Drawing.Point(140, 32)
        Me.txtGreen.Name = "txtGreen"
        Me.txtGreen.Size = New System.Drawing.Size(264, 20)
        Me.txtGreen.TabIndex = 4
        Me.txtGreen.Text = "1.0*G"
        '
        'txtRed
        '
        Me.txtRed.DisableAutoSelect = False
        Me.txtRed.DisableF2Edit = False
        Me.txtRed.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRed.HandleReturn = False
        Me.txtRed.Location = New System.Drawing.Point(140, 8)
        Me.txtRed.Name = "txtRed"
        Me.txtRed.Size = New System.Drawing.Size(264, 20)
        Me.txtRed.TabIndex = 2
        Me.txtRed.Text = "1.0*R"
        '
        'frmColorTone
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(518, 209)
        Me.Controls.Add(Me.cmdWizard)
        Me.Controls.Add(Me.chkBitmap)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtBlue)
        Me.Controls.Add(Me.txtGreen)
        Me.Controls.Add(Me.txtRed)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColorTone"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "色の調整"
        Me.GroupBox1.ResumeLayout(False)
        Me.PopupMenuWizard.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents txtRed As XText
    Friend WithEvents txtGreen As XText
    Friend WithEvents txtBlue As XText
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdHelp As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents chkBitmap As CheckBox
    Friend WithEvents cmdWizard As Button
    Friend WithEvents PopupMenuWizard As ContextMenuStrip
    Friend WithEvents PopupMenuGray As ToolStripMenuItem
    Friend WithEvents PopupMenuBinary As ToolStripMenuItem
    Friend WithEvents PopupMenuRed As ToolStripMenuItem
    Friend WithEvents PopupMenuLight As ToolStripMenuItem
    Friend WithEvents PopupMenuWhite As ToolStripMenuItem
    Friend WithEvents PopupMenuRedOnly As ToolStripMenuItem
    Friend WithEvents PoupuMenuBlack2Red As ToolStripMenuItem
End Class
