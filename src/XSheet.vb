Imports FC = System.Windows.Forms.Control
Imports System.Drawing.Drawing2D
Imports TS = System.Windows.Forms.ToolStripMenuItem

Partial Class XSheet
    Inherits System.Windows.Forms.UserControl

#Region "クラス部品"
    'Windows Form デザイナーで必要です。

    '注意: コントロール配列を作成するには、プロジェクト内の Form または UserControl に
    'このコントロールのアイコン (アイコンは、このコントロールが選択されている状態の
    'プロパティ ウィンドウの左上隅に表示されます) を表示してください。
    '次に、コードからコントロールの Name プロパティを削除して、作成するコントロール
    'の名前にしてください。その名前と一致しない名前の変数をコードで使用すると、
    'エラーが発生します。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.MenuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteExcg = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuInsertCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAddCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuInsertRows = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAddRows = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCopyMean = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteEvery2Col = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuReverse = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuReverseUD = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuReverseLR = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuShiftUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShiftDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShiftLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShiftRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorInsert = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSetColWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSetFontSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAxisBar = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuAxisX = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAxisY = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.Color.Black
        Me.Text1.Location = New System.Drawing.Point(56, 80)
        Me.Text1.MaxLength = 0
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(85, 15)
        Me.Text1.TabIndex = 0
        Me.Text1.Visible = False
        '
        'MenuCut
        '
        Me.MenuCut.Image = My.Resources.Resources.TBR_CUT
        Me.MenuCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.Size = New System.Drawing.Size(201, 22)
        Me.MenuCut.Text = "切り取り"
        '
        'MenuCopy
        '
        Me.MenuCopy.Image = My.Resources.Resources.TBR_COPY
        Me.MenuCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.Size = New System.Drawing.Size(201, 22)
        Me.MenuCopy.Text = "コピー"
        '
        'MenuCopyValue
        '
        Me.MenuCopyValue.Image = My.Resources.Resources.TBR_COPYNUM
        Me.MenuCopyValue.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyValue.Name = "MenuCopyValue"
        Me.MenuCopyValue.Size = New System.Drawing.Size(201, 22)
        Me.MenuCopyValue.Text = "値をコピー"
        Me.MenuCopyValue.Visible = False
        '
        'MenuPaste
        '
        Me.MenuPaste.Image = My.Resources.Resources.TBR_PASTE
        Me.MenuPaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPaste.Name = "MenuPaste"
        Me.MenuPaste.Size = New System.Drawing.Size(201, 22)
        Me.MenuPaste.Text = "貼り付け"
        '
        'MenuPasteExcg
        '
        Me.MenuPasteExcg.Name = "MenuPasteExcg"
        Me.MenuPasteExcg.Size = New System.Drawing.Size(201, 22)
        Me.MenuPasteExcg.Text = "行列を入れ替えて貼り付け"
        '
        'MenuDelete
        '
        Me.MenuDelete.Image = My.Resources.Resources.TBR_DELETE
        Me.MenuDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.Size = New System.Drawing.Size(201, 22)
        Me.MenuDelete.Text = "削除"
        '
        'MenuSelectAll
        '
        Me.MenuSelectAll.Name = "MenuSelectAll"
        Me.MenuSelectAll.Size = New System.Drawing.Size(201, 22)
        Me.MenuSelectAll.Text = "すべて選択"
        '
        'MenuInsertCols
        '
        Me.MenuInsertCols.Name = "MenuInsertCols"
        Me.MenuInsertCols.Size = New System.Drawing.Size(201, 22)
        Me.MenuInsertCols.Text = "左に列を挿入..."
        '
        'MenuAddCols
        '
        Me.MenuAddCols.Name = "MenuAddCols"
        Me.MenuAddCols.Size = New System.Drawing.Size(201, 22)
        Me.MenuAddCols.Text = "右に列を追加..."
        '
        'MenuInsertRows
        '
        Me.MenuInsertRows.Name = "MenuInsertRows"
        Me.MenuInsertRows.Size = New System.Drawing.Size(201, 22)
        Me.MenuInsertRows.Text = "上に行を挿入..."
        '
        'MenuAddRows
        '
        Me.MenuAddRows.Name = "MenuAddRows"
        Me.MenuAddRows.Size = New System.Drawing.Size(201, 22)
        Me.MenuAddRows.Text = "下に行を追加..."
        '
        'PopupMenu
        '
        Me.PopupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCut, Me.MenuCopy, Me.MenuCopyValue, Me.MenuCopyMean, Me.MenuPaste, Me.MenuPasteExcg, Me.MenuPasteEvery2Col, Me.MenuDelete, Me.MenuSeparator, Me.MenuSelectAll, Me.MenuReverse, Me.MenuSeparatorInsert, Me.MenuInsertCols, Me.MenuAddCols, Me.MenuInsertRows, Me.MenuAddRows, Me.MenuSetColWidth, Me.MenuSetFontSize, Me.MenuAxisBar, Me.MenuAxisX, Me.MenuAxisY})
        Me.PopupMenu.Name = "PopupMenu"
        Me.PopupMenu.Size = New System.Drawing.Size(202, 418)
        '
        'MenuCopyMean
        '
        Me.MenuCopyMean.Name = "MenuCopyMean"
        Me.MenuCopyMean.Size = New System.Drawing.Size(201, 22)
        Me.MenuCopyMean.Text = "平均値をコピー"
        '
        'MenuPasteEvery2Col
        '
        Me.MenuPasteEvery2Col.Name = "MenuPasteEvery2Col"
        Me.MenuPasteEvery2Col.Size = New System.Drawing.Size(201, 22)
        Me.MenuPasteEvery2Col.Text = "1列おきに貼り付け"
        Me.MenuPasteEvery2Col.Visible = False
        '
        'MenuSeparator
        '
        Me.MenuSeparator.Name = "MenuSeparator"
        Me.MenuSeparator.Size = New System.Drawing.Size(198, 6)
        '
        'MenuReverse
        '
        Me.MenuReverse.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuReverseUD, Me.MenuReverseLR, Me.ToolStripSeparator1, Me.MenuShiftUp, Me.MenuShiftDown, Me.MenuShiftLeft, Me.MenuShiftRight})
        Me.MenuReverse.Name = "MenuReverse"
        Me.MenuReverse.Size = New System.Drawing.Size(201, 22)
        Me.MenuReverse.Text = "並べ替え"
        '
        'MenuReverseUD
        '
        Me.MenuReverseUD.Name = "MenuReverseUD"
        Me.MenuReverseUD.Size = New System.Drawing.Size(183, 22)
        Me.MenuReverseUD.Text = "上下を逆順に並べ替え"
        '
        'MenuReverseLR
        '
        Me.MenuReverseLR.Name = "MenuReverseLR"
        Me.MenuReverseLR.Size = New System.Drawing.Size(183, 22)
        Me.MenuReverseLR.Text = "左右を逆順に並べ替え"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(180, 6)
        '
        'MenuShiftUp
        '
        Me.MenuShiftUp.Name = "MenuShiftUp"
        Me.MenuShiftUp.Size = New System.Drawing.Size(183, 22)
        Me.MenuShiftUp.Text = "上にシフトして循環"
        '
        'MenuShiftDown
        '
        Me.MenuShiftDown.Name = "MenuShiftDown"
        Me.MenuShiftDown.Size = New System.Drawing.Size(183, 22)
        Me.MenuShiftDown.Text = "下にシフトして循環"
        '
        'MenuShiftLeft
        '
        Me.MenuShiftLeft.Name = "MenuShiftLeft"
        Me.MenuShiftLeft.Size = New System.Drawing.Size(183, 22)
        Me.MenuShiftLeft.Text = "左にシフトして循環"
        '
        'MenuShiftRight
        '
        Me.MenuShiftRight.Name = "MenuShiftRight"
        Me.MenuShiftRight.Size = New System.Drawing.Size(183, 22)
        Me.MenuShiftRight.Text = "右にシフトして循環"
        '
        'MenuSeparatorInsert
        '
        Me.MenuSeparatorInsert.Name = "MenuSeparatorInsert"
        Me.MenuSeparatorInsert.Size = New System.Drawing.Size(198, 6)
        '
        'MenuSetColWidth
        '
        Me.MenuSetColWidth.Name = "MenuSetColWidth"
        Me.MenuSetColWidth.Size = New System.Drawing.Size(201, 22)
        Me.MenuSetColWidth.Text = "セル幅の設定..."
        '
        'MenuSetFontSize
        '
        Me.MenuSetFontSize.Name = "MenuSetFontSize"
        Me.MenuSetFontSize.Size = New System.Drawing.Size(201, 22)
        Me.MenuSetFontSize.Text = "文字サイズの設定..."
        '
        'MenuAxisBar
        '
        Me.MenuAxisBar.Name = "MenuAxisBar"
        Me.MenuAxisBar.Size = New System.Drawing.Size(198, 6)
        Me.MenuAxisBar.Visible = False
        '
        'MenuAxisX
        '
        Me.MenuAxisX.Name = "MenuAxisX"
        Me.MenuAxisX.Size = New System.Drawing.Size(201, 22)
        Me.MenuAxisX.Text = "ガイド線のX座標を取得"
        Me.MenuAxisX.Visible = False
        '
        'MenuAxisY
        '
        Me.MenuAxisY.Name = "MenuAxisY"
        Me.MenuAxisY.Size = New System.Drawing.Size(201, 22)
        Me.MenuAxisY.Text = "ガイド線のY座標を取得"
        Me.MenuAxisY.Visible = False
        '
        'XSheet
        '
        Me.Controls.Add(Me.Text1)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "XSheet"
        Me.Size = New System.Drawing.Size(320, 240)
        Me.PopupMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
