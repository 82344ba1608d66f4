<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPageView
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
        Me.MenuPageView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuPageCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPageCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPagePaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPageDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuNewPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuShowPageNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New MetafileComposer.XPanel()
        Me.MenuPageView.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuPageView
        '
        Me.MenuPageView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPageCut, Me.MenuPageCopy, Me.MenuPagePaste, Me.MenuPageDelete, Me.MenuNewPage, Me.ToolStripSeparator1, Me.MenuShowPageNumber, Me.ToolStripSeparator2, Me.MenuClose})
        Me.MenuPageView.Name = "MenuPageView"
        Me.MenuPageView.Size = New System.Drawing.Size(177, 170)
        '
        'MenuPageCut
        '
        Me.MenuPageCut.Image = My.Resources.Resources.TBR_CUT
        Me.MenuPageCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPageCut.Name = "MenuPageCut"
        Me.MenuPageCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuPageCut.Size = New System.Drawing.Size(176, 22)
        Me.MenuPageCut.Text = "切り取り(&T)"
        '
        'MenuPageCopy
        '
        Me.MenuPageCopy.Image = My.Resources.Resources.TBR_COPY
        Me.MenuPageCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPageCopy.Name = "MenuPageCopy"
        Me.MenuPageCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuPageCopy.Size = New System.Drawing.Size(176, 22)
        Me.MenuPageCopy.Text = "コピー(&C)"
        '
        'MenuPagePaste
        '
        Me.MenuPagePaste.Image = My.Resources.Resources.TBR_PASTE
        Me.MenuPagePaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPagePaste.Name = "MenuPagePaste"
        Me.MenuPagePaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MenuPagePaste.Size = New System.Drawing.Size(176, 22)
        Me.MenuPagePaste.Text = "貼り付け(&P)"
        '
        'MenuPageDelete
        '
        Me.MenuPageDelete.Image = My.Resources.Resources.TBR_DELETE
        Me.MenuPageDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPageDelete.Name = "MenuPageDelete"
        Me.MenuPageDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.MenuPageDelete.Size = New System.Drawing.Size(176, 22)
        Me.MenuPageDelete.Text = "削除(&L)"
        '
        'MenuNewPage
        '
        Me.MenuNewPage.Name = "MenuNewPage"
        Me.MenuNewPage.Size = New System.Drawing.Size(176, 22)
        Me.MenuNewPage.Text = "新規ページ挿入(&N)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(173, 6)
        '
        'MenuShowPageNumber
        '
        Me.MenuShowPageNumber.Name = "MenuShowPageNumber"
        Me.MenuShowPageNumber.Size = New System.Drawing.Size(176, 22)
        Me.MenuShowPageNumber.Text = "ページ番号の表示(&G)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(173, 6)
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(176, 22)
        Me.MenuClose.Text = "一覧表示を閉じる(&X)"
        '
        'Panel1
        '
        Me.Panel1.AllowDrop = True
        Me.Panel1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel1.Location = New System.Drawing.Point(104, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(424, 332)
        Me.Panel1.TabIndex = 0
        '
        'frmPageView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 521)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPageView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "一覧表示"
        Me.MenuPageView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As XPanel
    Friend WithEvents MenuPageView As ContextMenuStrip
    Friend WithEvents MenuPageCut As ToolStripMenuItem
    Friend WithEvents MenuPageCopy As ToolStripMenuItem
    Friend WithEvents MenuPagePaste As ToolStripMenuItem
    Friend WithEvents MenuPageDelete As ToolStripMenuItem
    Friend WithEvents MenuNewPage As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MenuShowPageNumber As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents MenuClose As ToolStripMenuItem
End Class
