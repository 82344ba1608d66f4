<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFolderView
    Inherits DialogForm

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuFolderView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuChangeDir = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuSort_Name = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSort_FromOld = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSort_FromNew = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSort_FromSmall = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSort_FromLarge = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuPageNext = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuPagePrev = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuDialogSetting = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1 = New XPanel
        Me.MenuFolderView.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(48, 108)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(72, 43)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 0
        Me.ListBox1.Visible = False
        '
        'Timer1
        '
        '
        'MenuFolderView
        '
        Me.MenuFolderView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOpen, Me.MenuChangeDir, Me.ToolStripSeparator1, Me.MenuDelete, Me.ToolStripSeparator2, Me.MenuSort_Name, Me.MenuSort_FromOld, Me.MenuSort_FromNew, Me.MenuSort_FromSmall, Me.MenuSort_FromLarge, Me.ToolStripSeparator3, Me.MenuPageNext, Me.MenuPagePrev, Me.ToolStripSeparator4, Me.MenuDialogSetting})
        Me.MenuFolderView.Name = "MenuFolderView"
        Me.MenuFolderView.Size = New System.Drawing.Size(210, 270)
        '
        'MenuOpen
        '
        Me.MenuOpen.Name = "MenuOpen"
        Me.MenuOpen.Size = New System.Drawing.Size(209, 22)
        Me.MenuOpen.Text = "開く(&O)"
        '
        'MenuChangeDir
        '
        Me.MenuChangeDir.Name = "MenuChangeDir"
        Me.MenuChangeDir.Size = New System.Drawing.Size(209, 22)
        Me.MenuChangeDir.Text = "ディレクトリの変更(&D)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(206, 6)
        '
        'MenuDelete
        '
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.MenuDelete.Size = New System.Drawing.Size(209, 22)
        Me.MenuDelete.Text = "削除"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(206, 6)
        '
        'MenuSort_Name
        '
        Me.MenuSort_Name.Name = "MenuSort_Name"
        Me.MenuSort_Name.Size = New System.Drawing.Size(209, 22)
        Me.MenuSort_Name.Text = "名前順(&A)"
        '
        'MenuSort_FromOld
        '
        Me.MenuSort_FromOld.Name = "MenuSort_FromOld"
        Me.MenuSort_FromOld.Size = New System.Drawing.Size(209, 22)
        Me.MenuSort_FromOld.Text = "日付順(古いものから)(&G)"
        '
        'MenuSort_FromNew
        '
        Me.MenuSort_FromNew.Name = "MenuSort_FromNew"
        Me.MenuSort_FromNew.Size = New System.Drawing.Size(209, 22)
        Me.MenuSort_FromNew.Text = "日付順(新しいものから)(&H)"
        '
        'MenuSort_FromSmall
        '
        Me.MenuSort_FromSmall.Name = "MenuSort_FromSmall"
        Me.MenuSort_FromSmall.Size = New System.Drawing.Size(209, 22)
        Me.MenuSort_FromSmall.Text = "サイズ順(小さいものから)(&M)"
        '
        'MenuSort_FromLarge
        '
        Me.MenuSort_FromLarge.Name = "MenuSort_FromLarge"
        Me.MenuSort_FromLarge.Size = New System.Drawing.Size(209, 22)
        Me.MenuSort_FromLarge.Text = "サイズ順(大きいものから)(&L)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(206, 6)
        '
        'MenuPageNext
        '
        Me.MenuPageNext.Name = "MenuPageNext"
        Me.MenuPageNext.Size = New System.Drawing.Size(209, 22)
        Me.MenuPageNext.Text = "次のページを表示(&N)"
        '
        'MenuPagePrev
        '
        Me.MenuPagePrev.Name = "MenuPagePrev"
        Me.MenuPagePrev.Size = New System.Drawing.Size(209, 22)
        Me.MenuPagePrev.Text = "前のページを表示(&B)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(206, 6)
        '
        'MenuDialogSetting
        '
        Me.MenuDialogSetting.Name = "MenuDialogSetting"
        Me.MenuDialogSetting.Size = New System.Drawing.Size(209, 22)
        Me.MenuDialogSetting.Text = "ダイアログの設定(&S)..."
        '
        'Panel1
        '
        Me.Panel1.ContextMenuStrip = Me.MenuFolderView
        Me.Panel1.Location = New System.Drawing.Point(316, 33)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(188, 117)
        Me.Panel1.TabIndex = 2
        '
        'frmFolderView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(661, 501)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ListBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFolderView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmFolderView"
        Me.MenuFolderView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuFolderView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuChangeDir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSort_Name As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSort_FromOld As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSort_FromNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSort_FromSmall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSort_FromLarge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuPageNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPagePrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As XPanel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDialogSetting As System.Windows.Forms.ToolStripMenuItem
End Class
