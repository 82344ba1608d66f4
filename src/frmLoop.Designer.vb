<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoop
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PopupMenuEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuPasteValues = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCopyValuesTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCopyValuesCrLf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCanel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtInner = New MetafileComposer.XText()
        Me.txtLoop = New MetafileComposer.XText()
        Me.txtOuter = New MetafileComposer.XText()
        Me.PopupMenuEdit.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ループ前処理(&P):"
        '
        'PopupMenuEdit
        '
        Me.PopupMenuEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuUndo, Me.ToolStripSeparator1, Me.PopupMenuCut, Me.PopupMenuCopy, Me.PopupMenuPaste, Me.PopupMenuDelete, Me.PopupMenuClear, Me.ToolStripSeparator3, Me.PopupMenuPasteValues, Me.PopupMenuCopyValuesTab, Me.PopupMenuCopyValuesCrLf, Me.ToolStripSeparator2, Me.PopupMenuSelectAll})
        Me.PopupMenuEdit.Name = "PopupMenuEdit"
        Me.PopupMenuEdit.Size = New System.Drawing.Size(250, 242)
        '
        'PopupMenuUndo
        '
        Me.PopupMenuUndo.Name = "PopupMenuUndo"
        Me.PopupMenuUndo.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuUndo.Text = "元に戻す(&U)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(246, 6)
        '
        'PopupMenuCut
        '
        Me.PopupMenuCut.Name = "PopupMenuCut"
        Me.PopupMenuCut.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuCut.Text = "切り取り(&T)"
        '
        'PopupMenuCopy
        '
        Me.PopupMenuCopy.Name = "PopupMenuCopy"
        Me.PopupMenuCopy.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuCopy.Text = "コピー(&C)"
        '
        'PopupMenuPaste
        '
        Me.PopupMenuPaste.Name = "PopupMenuPaste"
        Me.PopupMenuPaste.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuPaste.Text = "貼り付け(&P)"
        '
        'PopupMenuDelete
        '
        Me.PopupMenuDelete.Name = "PopupMenuDelete"
        Me.PopupMenuDelete.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuDelete.Text = "削除(&L)"
        '
        'PopupMenuClear
        '
        Me.PopupMenuClear.Name = "PopupMenuClear"
        Me.PopupMenuClear.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuClear.Text = "すべてクリア(&R)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(246, 6)
        '
        'PopupMenuPasteValues
        '
        Me.PopupMenuPasteValues.Name = "PopupMenuPasteValues"
        Me.PopupMenuPasteValues.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuPasteValues.Text = "各変数に数値を貼り付け(&V)"
        '
        'PopupMenuCopyValuesTab
        '
        Me.PopupMenuCopyValuesTab.Name = "PopupMenuCopyValuesTab"
        Me.PopupMenuCopyValuesTab.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuCopyValuesTab.Text = "各変数の値をタブ区切りでコピー(&M)"
        '
        'PopupMenuCopyValuesCrLf
        '
        Me.PopupMenuCopyValuesCrLf.Name = "PopupMenuCopyValuesCrLf"
        Me.PopupMenuCopyValuesCrLf.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuCopyValuesCrLf.Text = "各変数の値を改行区切りでコピー(&N)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(246, 6)
        '
        'PopupMenuSelectAll
        '
        Me.PopupMenuSelectAll.Name = "PopupMenuSelectAll"
        Me.PopupMenuSelectAll.Size = New System.Drawing.Size(249, 22)
        Me.PopupMenuSelectAll.Text = "すべて選択(&A)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(283, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "ループ処理(&L): ループ変数名 = 初期値:増分:最終値"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "ループ内処理(&I):"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(3, 0)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCanel
        '
        Me.cmdCanel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCanel.Location = New System.Drawing.Point(109, 0)
        Me.cmdCanel.Name = "cmdCanel"
        Me.cmdCanel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCanel.TabIndex = 7
        Me.cmdCanel.Text = "キャンセル"
        Me.cmdCanel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(215, 0)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Controls.Add(Me.cmdCanel)
        Me.Panel1.Controls.Add(Me.cmdHelp)
        Me.Panel1.Location = New System.Drawing.Point(105, 151)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(318, 24)
        Me.Panel1.TabIndex = 9
        '
        'txtInner
        '
        Me.txtInner.ContextMenuStrip = Me.PopupMenuEdit
        Me.txtInner.DisableAutoSelect = False
        Me.txtInner.DisableF2Edit = False
        Me.txtInner.HandleReturn = False
        Me.txtInner.Location = New System.Drawing.Point(12, 112)
        Me.txtInner.Name = "txtInner"
        Me.txtInner.Size = New System.Drawing.Size(543, 20)
        Me.txtInner.TabIndex = 5
        '
        'txtLoop
        '
        Me.txtLoop.ContextMenuStrip = Me.PopupMenuEdit
        Me.txtLoop.DisableAutoSelect = False
        Me.txtLoop.DisableF2Edit = False
        Me.txtLoop.HandleReturn = False
        Me.txtLoop.Location = New System.Drawing.Point(12, 68)
        Me.txtLoop.Name = "txtLoop"
        Me.txtLoop.Size = New System.Drawing.Size(543, 20)
        Me.txtLoop.TabIndex = 3
        '
        'txtOuter
        '
        Me.txtOuter.ContextMenuStrip = Me.PopupMenuEdit
        Me.txtOuter.DisableAutoSelect = False
        Me.txtOuter.DisableF2Edit = False
        Me.txtOuter.HandleReturn = False
        Me.txtOuter.Location = New System.Drawing.Point(12, 24)
        Me.txtOuter.Name = "txtOuter"
        Me.txtOuter.Size = New System.Drawing.Size(543, 20)
        Me.txtOuter.TabIndex = 1
        '
        'frmLoop
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCanel
        Me.ClientSize = New System.Drawing.Size(567, 187)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtInner)
        Me.Controls.Add(Me.txtLoop)
        Me.Controls.Add(Me.txtOuter)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoop"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "拡張処理"
        Me.PopupMenuEdit.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCanel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents PopupMenuEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuPasteValues As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCopyValuesTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCopyValuesCrLf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtOuter As MetafileComposer.XText
    Friend WithEvents txtLoop As MetafileComposer.XText
    Friend WithEvents txtInner As MetafileComposer.XText
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
