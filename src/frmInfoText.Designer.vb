<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfoText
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PMenuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PMenuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.PMenuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.PMenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PMenuNotepad = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TextBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(64, 108)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(224, 116)
        Me.TextBox1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuCut, Me.PMenuCopy, Me.PMenuPaste, Me.PMenuDelete, Me.ToolStripSeparator1, Me.PMenuNotepad})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(184, 120)
        '
        'PMenuCut
        '
        Me.PMenuCut.Name = "PMenuCut"
        Me.PMenuCut.Size = New System.Drawing.Size(183, 22)
        Me.PMenuCut.Text = "切り取り"
        '
        'PMenuCopy
        '
        Me.PMenuCopy.Name = "PMenuCopy"
        Me.PMenuCopy.Size = New System.Drawing.Size(183, 22)
        Me.PMenuCopy.Text = "コピー"
        '
        'PMenuPaste
        '
        Me.PMenuPaste.Name = "PMenuPaste"
        Me.PMenuPaste.Size = New System.Drawing.Size(183, 22)
        Me.PMenuPaste.Text = "貼り付け"
        '
        'PMenuDelete
        '
        Me.PMenuDelete.Name = "PMenuDelete"
        Me.PMenuDelete.Size = New System.Drawing.Size(183, 22)
        Me.PMenuDelete.Text = "削除"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(180, 6)
        '
        'PMenuNotepad
        '
        Me.PMenuNotepad.Name = "PMenuNotepad"
        Me.PMenuNotepad.Size = New System.Drawing.Size(183, 22)
        Me.PMenuNotepad.Text = "メモ帳に転送して閉じる"
        '
        'frmInfoText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 288)
        Me.Controls.Add(Me.TextBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "frmInfoText"
        Me.Text = "Form1"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PMenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuNotepad As System.Windows.Forms.ToolStripMenuItem
End Class
