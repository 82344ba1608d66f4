<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiPageEdit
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPages = New System.Windows.Forms.TextBox
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdMove = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.PopupMenuEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuPageList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.PopupMenuMove = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuMoveTop = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuMoveLast = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuMoveBefore = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuMoveAfter = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuReverse = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnTop = New System.Windows.Forms.ToolStripButton
        Me.btnPrev = New System.Windows.Forms.ToolStripButton
        Me.btnNext = New System.Windows.Forms.ToolStripButton
        Me.btnLast = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.btnAdd = New System.Windows.Forms.ToolStripButton
        Me.btnDel = New System.Windows.Forms.ToolStripButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.PopupMenuEdit.SuspendLayout()
        Me.PopupMenuMove.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "処理対象ページ(&P):"
        '
        'txtPages
        '
        Me.txtPages.Location = New System.Drawing.Point(8, 48)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(348, 20)
        Me.txtPages.TabIndex = 1
        '
        'cmdEdit
        '
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.Location = New System.Drawing.Point(8, 76)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(84, 24)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "編集(&E)"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'cmdMove
        '
        Me.cmdMove.Enabled = False
        Me.cmdMove.Location = New System.Drawing.Point(96, 76)
        Me.cmdMove.Name = "cmdMove"
        Me.cmdMove.Size = New System.Drawing.Size(84, 24)
        Me.cmdMove.TabIndex = 3
        Me.cmdMove.Text = "移動(&M)"
        Me.cmdMove.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(184, 76)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(84, 24)
        Me.cmdClear.TabIndex = 4
        Me.cmdClear.Text = "クリア(&C)"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(272, 76)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(84, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'PopupMenuEdit
        '
        Me.PopupMenuEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCut, Me.MenuCopy, Me.MenuDelete, Me.MenuRemove, Me.ToolStripSeparator1, Me.MenuPageList, Me.ToolStripSeparator3, Me.MenuPrint})
        Me.PopupMenuEdit.Name = "PopupMenuEdit"
        Me.PopupMenuEdit.Size = New System.Drawing.Size(221, 170)
        '
        'MenuCut
        '
        Me.MenuCut.Image = My.Resources.Resources.TBR_CUT
        Me.MenuCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.Size = New System.Drawing.Size(230, 22)
        Me.MenuCut.Text = "切り取り(&T)"
        '
        'MenuCopy
        '
        Me.MenuCopy.Image = My.Resources.Resources.TBR_COPY
        Me.MenuCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.Size = New System.Drawing.Size(230, 22)
        Me.MenuCopy.Text = "コピー(&C)"
        '
        'MenuDelete
        '
        Me.MenuDelete.Image = My.Resources.Resources.TBR_DELETE
        Me.MenuDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.Size = New System.Drawing.Size(230, 22)
        Me.MenuDelete.Text = "削除(&D)"
        '
        'MenuRemove
        '
        Me.MenuRemove.Name = "MenuRemove"
        Me.MenuRemove.Size = New System.Drawing.Size(220, 22)
        Me.MenuRemove.Text = "指定したページ以外を削除(&R)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(227, 6)
        '
        'MenuPageList
        '
        Me.MenuPageList.Name = "MenuPageList"
        Me.MenuPageList.Size = New System.Drawing.Size(220, 22)
        Me.MenuPageList.Text = "ページリストを更新して閉じる(&L)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(227, 6)
        '
        'MenuPrint
        '
        Me.MenuPrint.Image = My.Resources.Resources.TBR_PRINT
        Me.MenuPrint.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPrint.Name = "MenuPrint"
        Me.MenuPrint.Size = New System.Drawing.Size(230, 22)
        Me.MenuPrint.Text = "印刷(&P)..."
        '
        'PopupMenuMove
        '
        Me.PopupMenuMove.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMoveTop, Me.MenuMoveLast, Me.ToolStripSeparator2, Me.MenuMoveBefore, Me.MenuMoveAfter, Me.ToolStripSeparator5, Me.MenuReverse})
        Me.PopupMenuMove.Name = "PopupMenuMove"
        Me.PopupMenuMove.Size = New System.Drawing.Size(215, 126)
        '
        'MenuMoveTop
        '
        Me.MenuMoveTop.Name = "MenuMoveTop"
        Me.MenuMoveTop.Size = New System.Drawing.Size(214, 22)
        Me.MenuMoveTop.Text = "先頭に移動(&T)"
        '
        'MenuMoveLast
        '
        Me.MenuMoveLast.Name = "MenuMoveLast"
        Me.MenuMoveLast.Size = New System.Drawing.Size(214, 22)
        Me.MenuMoveLast.Text = "末尾に移動(&L)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(211, 6)
        '
        'MenuMoveBefore
        '
        Me.MenuMoveBefore.Name = "MenuMoveBefore"
        Me.MenuMoveBefore.Size = New System.Drawing.Size(214, 22)
        Me.MenuMoveBefore.Text = "指定したページの前に移動(&B)"
        '
        'MenuMoveAfter
        '
        Me.MenuMoveAfter.Name = "MenuMoveAfter"
        Me.MenuMoveAfter.Size = New System.Drawing.Size(214, 22)
        Me.MenuMoveAfter.Text = "指定したページの後に移動(&A)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(211, 6)
        '
        'MenuReverse
        '
        Me.MenuReverse.Name = "MenuReverse"
        Me.MenuReverse.Size = New System.Drawing.Size(214, 22)
        Me.MenuReverse.Text = "逆順に並べ替え(&R)"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnTop, Me.btnPrev, Me.btnNext, Me.btnLast, Me.ToolStripSeparator4, Me.btnAdd, Me.btnDel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(362, 25)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnTop
        '
        Me.btnTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTop.Image = My.Resources.Resources.TBR_TOP
        Me.btnTop.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnTop.Name = "btnTop"
        Me.btnTop.Size = New System.Drawing.Size(23, 22)
        Me.btnTop.Text = "ToolStripButton1"
        Me.btnTop.ToolTipText = "先頭ページ"
        '
        'btnPrev
        '
        Me.btnPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrev.Image = My.Resources.Resources.TBR_PREV
        Me.btnPrev.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(23, 22)
        Me.btnPrev.Text = "ToolStripButton2"
        Me.btnPrev.ToolTipText = "前ページ"
        '
        'btnNext
        '
        Me.btnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNext.Image = My.Resources.Resources.TBR_NEXT
        Me.btnNext.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(23, 22)
        Me.btnNext.Text = "ToolStripButton3"
        Me.btnNext.ToolTipText = "次ページ"
        '
        'btnLast
        '
        Me.btnLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLast.Image = My.Resources.Resources.TBR_LAST
        Me.btnLast.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(23, 22)
        Me.btnLast.Text = "ToolStripButton4"
        Me.btnLast.ToolTipText = "最終ページ"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btnAdd
        '
        Me.btnAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAdd.Image = My.Resources.Resources.TBR_ADDPAGE
        Me.btnAdd.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(23, 22)
        Me.btnAdd.Text = "ToolStripButton5"
        Me.btnAdd.ToolTipText = "現在のページをリストに追加"
        '
        'btnDel
        '
        Me.btnDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDel.Image = My.Resources.Resources.TBR_DELPAGE
        Me.btnDel.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(23, 22)
        Me.btnDel.Text = "ToolStripButton6"
        Me.btnDel.ToolTipText = "現在のページをリストから削除"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 108)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 56)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "説明:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(251, 26)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "処理ページをカンマで区切って入力してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "連続ページは「3-8」のように入力できます。"
        '
        'frmMultiPageEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 172)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdMove)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.txtPages)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMultiPageEdit"
        Me.Text = "複数ページ処理"
        Me.PopupMenuEdit.ResumeLayout(False)
        Me.PopupMenuMove.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPages As System.Windows.Forms.TextBox
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdMove As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents PopupMenuEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuMove As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuMoveTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveLast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuMoveBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveAfter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPageList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuReverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
