Partial Class frmSheet
    Inherits DialogForm

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSheet))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopyAsValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOtherCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyExcgValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyAsRowValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyAsColValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyBarValue = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopyBothRowsValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyBothColsValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopyExcg = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyAsRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyAsCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSheetCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyButOne = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyOdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyEven = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyColInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyColInfo_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyColInfo_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyColInfo_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopySameRows = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopySameCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopySeparator = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOtherPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteExcg = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteAsRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteAsCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteFromRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteFromRow_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteFromRow_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteFromCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteFromCol_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteFromCol_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManuPasteEvery2Row = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteEvery2Col = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuPasteAnotherTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuReverse = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuReverseUD = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuReverseLR = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuShiftUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShiftDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShiftLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShiftRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuEdit_Sort_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEdit_Sort_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelectRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCopyFromPages = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyToPages = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuConversion = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCheckDup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLinkRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCloseCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuModify = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuLeaveSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDelRows = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDelCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExchange = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMarks_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMarks_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMarks_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMarks_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuProcess = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuResampling = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCulling = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelData = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExtract = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCellFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuAlign = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAligns_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAligns_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAligns_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontStyle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBoldItalic_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBoldItalic_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBoldItalic_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColors_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuColors_List = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisps_Last = New System.Windows.Forms.ToolStripMenuItem()
        Me.SepCopyToWorksheet = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStyle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStyleSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStyleClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStyleView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackStyle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackStyleSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackStyleClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackStyleView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyToWorksheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCalcStat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCalcRowCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCalcFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuColumnInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHistogram = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDeriv = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDerivs_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDerivs_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDerivs_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSGolay = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuButter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuIntegral = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOutlier = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOutliers_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOutliers_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStatusBar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStatusSum = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStatusMean = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStatusMin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStatusMax = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuModes_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuModes_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuModeNW = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuModeNWs_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuModeNWs_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSetRowCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuTopMost = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSync = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSyncGuide = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pnlSheetSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlSelSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlCellEdit = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlCellEqu = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlSum = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlMean = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlMin = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlMax = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.timHide = New System.Windows.Forms.Timer(Me.components)
        Me.xs2 = New MetafileComposer.XSheet()
        Me.xs = New MetafileComposer.XSheet()
        Me.XSheet1 = New MetafileComposer.XSheet()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEdit, Me.MenuModify, Me.MenuMark, Me.MenuProcess, Me.MenuCellFormat, Me.MenuCalc, Me.MenuMode, Me.MenuModeNW, Me.MenuSync})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(718, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuEdit
        '
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCut, Me.MenuCopy, Me.MenuPaste, Me.MenuDelete, Me.ToolStripSeparator7, Me.MenuCopyAsValue, Me.MenuOtherCopy, Me.MenuOtherPaste, Me.MenuReverse, Me.ToolStripSeparator1, Me.MenuSelectAll, Me.MenuSelectRange, Me.ToolStripSeparator2, Me.MenuCopyFromPages, Me.MenuCopyToPages, Me.ToolStripSeparator10, Me.MenuConversion, Me.MenuCheckDup, Me.MenuLinkRange, Me.ToolStripSeparator3, Me.MenuClose, Me.MenuCloseCancel})
        Me.MenuEdit.Name = "MenuEdit"
        Me.MenuEdit.Size = New System.Drawing.Size(57, 20)
        Me.MenuEdit.Text = "編集(&E)"
        '
        'MenuCut
        '
        Me.MenuCut.Image = My.Resources.Resources.TBR_CUT
        Me.MenuCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.ShortcutKeyDisplayString = "Ctrl+X"
        Me.MenuCut.Size = New System.Drawing.Size(265, 22)
        Me.MenuCut.Text = "切り取り(&T)"
        '
        'MenuCopy
        '
        Me.MenuCopy.Image = My.Resources.Resources.TBR_COPY
        Me.MenuCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.ShortcutKeyDisplayString = "Ctrl+C"
        Me.MenuCopy.Size = New System.Drawing.Size(265, 22)
        Me.MenuCopy.Text = "コピー(&C)"
        '
        'MenuPaste
        '
        Me.MenuPaste.Image = My.Resources.Resources.TBR_PASTE
        Me.MenuPaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPaste.Name = "MenuPaste"
        Me.MenuPaste.ShortcutKeyDisplayString = "Ctrl+V"
        Me.MenuPaste.Size = New System.Drawing.Size(265, 22)
        Me.MenuPaste.Text = "貼り付け(&P)"
        '
        'MenuDelete
        '
        Me.MenuDelete.Image = My.Resources.Resources.TBR_DELETE
        Me.MenuDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.ShortcutKeyDisplayString = "Del"
        Me.MenuDelete.Size = New System.Drawing.Size(265, 22)
        Me.MenuDelete.Text = "削除(&L)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(262, 6)
        '
        'MenuCopyAsValue
        '
        Me.MenuCopyAsValue.Image = My.Resources.Resources.TBR_COPYNUM
        Me.MenuCopyAsValue.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyAsValue.Name = "MenuCopyAsValue"
        Me.MenuCopyAsValue.Size = New System.Drawing.Size(265, 22)
        Me.MenuCopyAsValue.Text = "値をコピー(&V)"
        '
        'MenuOtherCopy
        '
        Me.MenuOtherCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyExcgValue, Me.MenuCopyAsRowValue, Me.MenuCopyAsColValue, Me.MenuCopyBarValue, Me.MenuCopyBothRowsValue, Me.MenuCopyBothColsValue, Me.ToolStripSeparator12, Me.MenuCopyExcg, Me.MenuCopyAsRow, Me.MenuCopyAsCol, Me.ToolStripSeparator16, Me.MenuSheetCopy, Me.MenuCopyColInfo, Me.ToolStripSeparator11, Me.MenuCopySameRows, Me.MenuCopySameCols, Me.ToolStripSeparator17, Me.MenuCopySeparator})
        Me.MenuOtherCopy.Name = "MenuOtherCopy"
        Me.MenuOtherCopy.Size = New System.Drawing.Size(265, 22)
        Me.MenuOtherCopy.Text = "その他のコピー(&O)"
        '
        'MenuCopyExcgValue
        '
        Me.MenuCopyExcgValue.Name = "MenuCopyExcgValue"
        Me.MenuCopyExcgValue.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyExcgValue.Text = "行/列を入れ替えて値をコピー(&T)"
        '
        'MenuCopyAsRowValue
        '
        Me.MenuCopyAsRowValue.Name = "MenuCopyAsRowValue"
        Me.MenuCopyAsRowValue.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyAsRowValue.Text = "→1行に値をコピー(&X)"
        '
        'MenuCopyAsColValue
        '
        Me.MenuCopyAsColValue.Name = "MenuCopyAsColValue"
        Me.MenuCopyAsColValue.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyAsColValue.Text = "↓1列に値をコピー(&Y)"
        '
        'MenuCopyBarValue
        '
        Me.MenuCopyBarValue.Name = "MenuCopyBarValue"
        Me.MenuCopyBarValue.Size = New System.Drawing.Size(233, 6)
        '
        'MenuCopyBothRowsValue
        '
        Me.MenuCopyBothRowsValue.Name = "MenuCopyBothRowsValue"
        Me.MenuCopyBothRowsValue.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyBothRowsValue.Text = "上端と下端の2行をコピー(&D)"
        '
        'MenuCopyBothColsValue
        '
        Me.MenuCopyBothColsValue.Name = "MenuCopyBothColsValue"
        Me.MenuCopyBothColsValue.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyBothColsValue.Text = "左端と右端の2列をコピー(&B)"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(233, 6)
        '
        'MenuCopyExcg
        '
        Me.MenuCopyExcg.Name = "MenuCopyExcg"
        Me.MenuCopyExcg.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyExcg.Text = "行/列を入れ替えてコピー(&O)"
        '
        'MenuCopyAsRow
        '
        Me.MenuCopyAsRow.Name = "MenuCopyAsRow"
        Me.MenuCopyAsRow.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyAsRow.Text = "→1行にコピー(&R)"
        '
        'MenuCopyAsCol
        '
        Me.MenuCopyAsCol.Name = "MenuCopyAsCol"
        Me.MenuCopyAsCol.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyAsCol.Text = "↓1列にコピー(&C)"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(233, 6)
        '
        'MenuSheetCopy
        '
        Me.MenuSheetCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyButOne, Me.MenuCopyOdd, Me.MenuCopyEven})
        Me.MenuSheetCopy.Name = "MenuSheetCopy"
        Me.MenuSheetCopy.Size = New System.Drawing.Size(236, 22)
        Me.MenuSheetCopy.Text = "シートのコピー(&S)"
        '
        'MenuCopyButOne
        '
        Me.MenuCopyButOne.Name = "MenuCopyButOne"
        Me.MenuCopyButOne.Size = New System.Drawing.Size(178, 22)
        Me.MenuCopyButOne.Text = "2列目以降をコピー(&U)"
        '
        'MenuCopyOdd
        '
        Me.MenuCopyOdd.Name = "MenuCopyOdd"
        Me.MenuCopyOdd.Size = New System.Drawing.Size(178, 22)
        Me.MenuCopyOdd.Text = "奇数列をコピー(&V)"
        '
        'MenuCopyEven
        '
        Me.MenuCopyEven.Name = "MenuCopyEven"
        Me.MenuCopyEven.Size = New System.Drawing.Size(178, 22)
        Me.MenuCopyEven.Text = "偶数列をコピー(&W)"
        '
        'MenuCopyColInfo
        '
        Me.MenuCopyColInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyColInfo_0, Me.MenuCopyColInfo_1, Me.MenuCopyColInfo_2})
        Me.MenuCopyColInfo.Name = "MenuCopyColInfo"
        Me.MenuCopyColInfo.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyColInfo.Text = "各列の情報をコピー(&I)"
        '
        'MenuCopyColInfo_0
        '
        Me.MenuCopyColInfo_0.Name = "MenuCopyColInfo_0"
        Me.MenuCopyColInfo_0.Size = New System.Drawing.Size(163, 22)
        Me.MenuCopyColInfo_0.Text = "平均値をコピー(&M)"
        '
        'MenuCopyColInfo_1
        '
        Me.MenuCopyColInfo_1.Name = "MenuCopyColInfo_1"
        Me.MenuCopyColInfo_1.Size = New System.Drawing.Size(163, 22)
        Me.MenuCopyColInfo_1.Text = "合計をコピー(&S)"
        '
        'MenuCopyColInfo_2
        '
        Me.MenuCopyColInfo_2.Name = "MenuCopyColInfo_2"
        Me.MenuCopyColInfo_2.Size = New System.Drawing.Size(163, 22)
        Me.MenuCopyColInfo_2.Text = "中央値をコピー(&I)"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(233, 6)
        '
        'MenuCopySameRows
        '
        Me.MenuCopySameRows.Name = "MenuCopySameRows"
        Me.MenuCopySameRows.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopySameRows.Text = "先頭セルが一致する行をコピー(&M)"
        '
        'MenuCopySameCols
        '
        Me.MenuCopySameCols.Name = "MenuCopySameCols"
        Me.MenuCopySameCols.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopySameCols.Text = "先頭セルが一致する列をコピー(&N)"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(233, 6)
        '
        'MenuCopySeparator
        '
        Me.MenuCopySeparator.Name = "MenuCopySeparator"
        Me.MenuCopySeparator.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopySeparator.Text = "区切り文字列を指定してコピー(&L)"
        '
        'MenuOtherPaste
        '
        Me.MenuOtherPaste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPasteExcg, Me.MenuPasteAsRow, Me.MenuPasteAsCol, Me.MenuPasteFromRow, Me.MenuPasteFromCol, Me.ManuPasteEvery2Row, Me.MenuPasteEvery2Col, Me.ToolStripSeparator14, Me.MenuPasteAnotherTab})
        Me.MenuOtherPaste.Name = "MenuOtherPaste"
        Me.MenuOtherPaste.Size = New System.Drawing.Size(265, 22)
        Me.MenuOtherPaste.Text = "その他の貼り付け(&E)"
        '
        'MenuPasteExcg
        '
        Me.MenuPasteExcg.Name = "MenuPasteExcg"
        Me.MenuPasteExcg.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteExcg.Text = "行/列を入れ替えて貼り付け(&E)"
        Me.MenuPasteExcg.ToolTipText = "行データと列データを入れ替えて貼り付けます。"
        '
        'MenuPasteAsRow
        '
        Me.MenuPasteAsRow.Name = "MenuPasteAsRow"
        Me.MenuPasteAsRow.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteAsRow.Text = "→1行に貼り付け(&R)"
        Me.MenuPasteAsRow.ToolTipText = "複数行のデータを1行にまとめて貼り付けます。"
        '
        'MenuPasteAsCol
        '
        Me.MenuPasteAsCol.Name = "MenuPasteAsCol"
        Me.MenuPasteAsCol.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteAsCol.Text = "↓1列に貼り付け(&C)"
        Me.MenuPasteAsCol.ToolTipText = "複数列のデータを1列にまとめて貼り付けます。"
        '
        'MenuPasteFromRow
        '
        Me.MenuPasteFromRow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPasteFromRow_0, Me.MenuPasteFromRow_1})
        Me.MenuPasteFromRow.Name = "MenuPasteFromRow"
        Me.MenuPasteFromRow.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteFromRow.Text = "→行データから貼り付け(&M)"
        '
        'MenuPasteFromRow_0
        '
        Me.MenuPasteFromRow_0.Name = "MenuPasteFromRow_0"
        Me.MenuPasteFromRow_0.Size = New System.Drawing.Size(255, 22)
        Me.MenuPasteFromRow_0.Text = "→横方向に貼り付け [列数を指定](&C)"
        '
        'MenuPasteFromRow_1
        '
        Me.MenuPasteFromRow_1.Name = "MenuPasteFromRow_1"
        Me.MenuPasteFromRow_1.Size = New System.Drawing.Size(255, 22)
        Me.MenuPasteFromRow_1.Text = "↓縦方向に貼り付け [行数を指定](&R)"
        '
        'MenuPasteFromCol
        '
        Me.MenuPasteFromCol.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPasteFromCol_0, Me.MenuPasteFromCol_1})
        Me.MenuPasteFromCol.Name = "MenuPasteFromCol"
        Me.MenuPasteFromCol.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteFromCol.Text = "↓列データから貼り付け(&N)"
        '
        'MenuPasteFromCol_0
        '
        Me.MenuPasteFromCol_0.Name = "MenuPasteFromCol_0"
        Me.MenuPasteFromCol_0.Size = New System.Drawing.Size(255, 22)
        Me.MenuPasteFromCol_0.Text = "↓縦方向に貼り付け [行数を指定](&R)"
        '
        'MenuPasteFromCol_1
        '
        Me.MenuPasteFromCol_1.Name = "MenuPasteFromCol_1"
        Me.MenuPasteFromCol_1.Size = New System.Drawing.Size(255, 22)
        Me.MenuPasteFromCol_1.Text = "→横方向に貼り付け [列数を指定](&C)"
        '
        'ManuPasteEvery2Row
        '
        Me.ManuPasteEvery2Row.Name = "ManuPasteEvery2Row"
        Me.ManuPasteEvery2Row.Size = New System.Drawing.Size(232, 22)
        Me.ManuPasteEvery2Row.Text = "1行おきに貼り付け(&A)"
        '
        'MenuPasteEvery2Col
        '
        Me.MenuPasteEvery2Col.Name = "MenuPasteEvery2Col"
        Me.MenuPasteEvery2Col.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteEvery2Col.Text = "1列おきに貼り付け(&B)"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(229, 6)
        '
        'MenuPasteAnotherTab
        '
        Me.MenuPasteAnotherTab.Name = "MenuPasteAnotherTab"
        Me.MenuPasteAnotherTab.Size = New System.Drawing.Size(232, 22)
        Me.MenuPasteAnotherTab.Text = "タブ以外の区切りから貼り付け(&T)"
        '
        'MenuReverse
        '
        Me.MenuReverse.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuReverseUD, Me.MenuReverseLR, Me.ToolStripSeparator18, Me.MenuShiftUp, Me.MenuShiftDown, Me.MenuShiftLeft, Me.MenuShiftRight, Me.ToolStripSeparator19, Me.MenuEdit_Sort_0, Me.MenuEdit_Sort_1})
        Me.MenuReverse.Name = "MenuReverse"
        Me.MenuReverse.Size = New System.Drawing.Size(265, 22)
        Me.MenuReverse.Text = "並べ替え(&I)"
        '
        'MenuReverseUD
        '
        Me.MenuReverseUD.Name = "MenuReverseUD"
        Me.MenuReverseUD.Size = New System.Drawing.Size(199, 22)
        Me.MenuReverseUD.Text = "行を逆順に並べ替え(&V)"
        '
        'MenuReverseLR
        '
        Me.MenuReverseLR.Name = "MenuReverseLR"
        Me.MenuReverseLR.Size = New System.Drawing.Size(199, 22)
        Me.MenuReverseLR.Text = "列を逆順に並べ替え(&H)"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(196, 6)
        '
        'MenuShiftUp
        '
        Me.MenuShiftUp.Name = "MenuShiftUp"
        Me.MenuShiftUp.Size = New System.Drawing.Size(199, 22)
        Me.MenuShiftUp.Text = "行を上にシフトして循環(&U)"
        '
        'MenuShiftDown
        '
        Me.MenuShiftDown.Name = "MenuShiftDown"
        Me.MenuShiftDown.Size = New System.Drawing.Size(199, 22)
        Me.MenuShiftDown.Text = "行を下にシフトして循環(&D)"
        '
        'MenuShiftLeft
        '
        Me.MenuShiftLeft.Name = "MenuShiftLeft"
        Me.MenuShiftLeft.Size = New System.Drawing.Size(199, 22)
        Me.MenuShiftLeft.Text = "列を左にシフトして循環(&L)"
        '
        'MenuShiftRight
        '
        Me.MenuShiftRight.Name = "MenuShiftRight"
        Me.MenuShiftRight.Size = New System.Drawing.Size(199, 22)
        Me.MenuShiftRight.Text = "列を右にシフトして循環(&R)"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(196, 6)
        '
        'MenuEdit_Sort_0
        '
        Me.MenuEdit_Sort_0.Name = "MenuEdit_Sort_0"
        Me.MenuEdit_Sort_0.Size = New System.Drawing.Size(199, 22)
        Me.MenuEdit_Sort_0.Text = "行を昇順に並べ替え(&S)"
        '
        'MenuEdit_Sort_1
        '
        Me.MenuEdit_Sort_1.Name = "MenuEdit_Sort_1"
        Me.MenuEdit_Sort_1.Size = New System.Drawing.Size(199, 22)
        Me.MenuEdit_Sort_1.Text = "行を降順に並べ替え(&T)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(262, 6)
        '
        'MenuSelectAll
        '
        Me.MenuSelectAll.Name = "MenuSelectAll"
        Me.MenuSelectAll.ShortcutKeyDisplayString = "Ctrl+A"
        Me.MenuSelectAll.Size = New System.Drawing.Size(265, 22)
        Me.MenuSelectAll.Text = "すべて選択(&A)"
        '
        'MenuSelectRange
        '
        Me.MenuSelectRange.Name = "MenuSelectRange"
        Me.MenuSelectRange.Size = New System.Drawing.Size(265, 22)
        Me.MenuSelectRange.Text = "範囲を指定して選択(&R)..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(262, 6)
        '
        'MenuCopyFromPages
        '
        Me.MenuCopyFromPages.Name = "MenuCopyFromPages"
        Me.MenuCopyFromPages.Size = New System.Drawing.Size(265, 22)
        Me.MenuCopyFromPages.Text = "複数ページからコピー(&M)..."
        '
        'MenuCopyToPages
        '
        Me.MenuCopyToPages.Name = "MenuCopyToPages"
        Me.MenuCopyToPages.Size = New System.Drawing.Size(265, 22)
        Me.MenuCopyToPages.Text = "複数ページにセルの内容を貼り付け(&Q)..."
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(262, 6)
        '
        'MenuConversion
        '
        Me.MenuConversion.Name = "MenuConversion"
        Me.MenuConversion.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.MenuConversion.Size = New System.Drawing.Size(265, 22)
        Me.MenuConversion.Text = "変換(&N)..."
        '
        'MenuCheckDup
        '
        Me.MenuCheckDup.Name = "MenuCheckDup"
        Me.MenuCheckDup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.MenuCheckDup.Size = New System.Drawing.Size(265, 22)
        Me.MenuCheckDup.Text = "重複値のチェック(&D)"
        '
        'MenuLinkRange
        '
        Me.MenuLinkRange.Name = "MenuLinkRange"
        Me.MenuLinkRange.Size = New System.Drawing.Size(265, 22)
        Me.MenuLinkRange.Text = "リンク範囲の変更(&S)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(262, 6)
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(265, 22)
        Me.MenuClose.Text = "閉じる(&X)"
        '
        'MenuCloseCancel
        '
        Me.MenuCloseCancel.Name = "MenuCloseCancel"
        Me.MenuCloseCancel.Size = New System.Drawing.Size(265, 22)
        Me.MenuCloseCancel.Text = "変更をキャンセルして閉じる(&U)"
        Me.MenuCloseCancel.Visible = False
        '
        'MenuModify
        '
        Me.MenuModify.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuNew, Me.MenuClipboard, Me.ToolStripSeparator4, Me.MenuLeaveSelect, Me.MenuDelRows, Me.MenuDelCols, Me.MenuExchange})
        Me.MenuModify.Name = "MenuModify"
        Me.MenuModify.Size = New System.Drawing.Size(57, 20)
        Me.MenuModify.Text = "特殊(&S)"
        Me.MenuModify.Visible = False
        '
        'MenuNew
        '
        Me.MenuNew.Name = "MenuNew"
        Me.MenuNew.Size = New System.Drawing.Size(203, 22)
        Me.MenuNew.Text = "新規作成(&N)"
        '
        'MenuClipboard
        '
        Me.MenuClipboard.Name = "MenuClipboard"
        Me.MenuClipboard.Size = New System.Drawing.Size(203, 22)
        Me.MenuClipboard.Text = "クリップボードの読み込み(&T)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(200, 6)
        '
        'MenuLeaveSelect
        '
        Me.MenuLeaveSelect.Name = "MenuLeaveSelect"
        Me.MenuLeaveSelect.Size = New System.Drawing.Size(203, 22)
        Me.MenuLeaveSelect.Text = "選択領域だけを残す(&S)"
        '
        'MenuDelRows
        '
        Me.MenuDelRows.Name = "MenuDelRows"
        Me.MenuDelRows.Size = New System.Drawing.Size(203, 22)
        Me.MenuDelRows.Text = "選択した行の削除(&R)"
        '
        'MenuDelCols
        '
        Me.MenuDelCols.Name = "MenuDelCols"
        Me.MenuDelCols.Size = New System.Drawing.Size(203, 22)
        Me.MenuDelCols.Text = "選択した列の削除(&C)"
        '
        'MenuExchange
        '
        Me.MenuExchange.Name = "MenuExchange"
        Me.MenuExchange.Size = New System.Drawing.Size(203, 22)
        Me.MenuExchange.Text = "行と列の交換(&X)"
        '
        'MenuMark
        '
        Me.MenuMark.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMarks_0, Me.MenuMarks_1, Me.MenuMarks_2, Me.MenuMarks_3})
        Me.MenuMark.Name = "MenuMark"
        Me.MenuMark.Size = New System.Drawing.Size(100, 20)
        Me.MenuMark.Text = "有意差マーク(&M)"
        Me.MenuMark.Visible = False
        '
        'MenuMarks_0
        '
        Me.MenuMarks_0.Name = "MenuMarks_0"
        Me.MenuMarks_0.Size = New System.Drawing.Size(147, 22)
        Me.MenuMarks_0.Text = "なし"
        '
        'MenuMarks_1
        '
        Me.MenuMarks_1.Name = "MenuMarks_1"
        Me.MenuMarks_1.Size = New System.Drawing.Size(147, 22)
        Me.MenuMarks_1.Text = "＊(アスタリスク)"
        '
        'MenuMarks_2
        '
        Me.MenuMarks_2.Name = "MenuMarks_2"
        Me.MenuMarks_2.Size = New System.Drawing.Size(147, 22)
        Me.MenuMarks_2.Text = "†(ダガー)"
        '
        'MenuMarks_3
        '
        Me.MenuMarks_3.Name = "MenuMarks_3"
        Me.MenuMarks_3.Size = New System.Drawing.Size(147, 22)
        Me.MenuMarks_3.Text = "‡(ダブルダガー)"
        '
        'MenuProcess
        '
        Me.MenuProcess.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuResampling, Me.MenuCulling, Me.MenuSelData, Me.MenuExtract})
        Me.MenuProcess.Name = "MenuProcess"
        Me.MenuProcess.Size = New System.Drawing.Size(58, 20)
        Me.MenuProcess.Text = "処理(&P)"
        Me.MenuProcess.Visible = False
        '
        'MenuResampling
        '
        Me.MenuResampling.Name = "MenuResampling"
        Me.MenuResampling.Size = New System.Drawing.Size(206, 22)
        Me.MenuResampling.Text = "行方向のリサンプリング(&R)..."
        '
        'MenuCulling
        '
        Me.MenuCulling.Name = "MenuCulling"
        Me.MenuCulling.Size = New System.Drawing.Size(206, 22)
        Me.MenuCulling.Text = "行方向の間引き(&L)..."
        '
        'MenuSelData
        '
        Me.MenuSelData.Name = "MenuSelData"
        Me.MenuSelData.Size = New System.Drawing.Size(206, 22)
        Me.MenuSelData.Text = "行の抽出(&S)..."
        '
        'MenuExtract
        '
        Me.MenuExtract.Name = "MenuExtract"
        Me.MenuExtract.Size = New System.Drawing.Size(206, 22)
        Me.MenuExtract.Text = "値による行の抽出(&E)..."
        '
        'MenuCellFormat
        '
        Me.MenuCellFormat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFormat, Me.ToolStripSeparator5, Me.MenuAlign, Me.MenuFontStyle, Me.MenuColor, Me.MenuDisp, Me.SepCopyToWorksheet, Me.MenuStyle, Me.MenuBackStyle, Me.MenuCopyToWorksheet})
        Me.MenuCellFormat.Name = "MenuCellFormat"
        Me.MenuCellFormat.Size = New System.Drawing.Size(57, 20)
        Me.MenuCellFormat.Text = "書式(&F)"
        Me.MenuCellFormat.Visible = False
        '
        'MenuFormat
        '
        Me.MenuFormat.Name = "MenuFormat"
        Me.MenuFormat.Size = New System.Drawing.Size(212, 22)
        Me.MenuFormat.Text = "テーブルの様式(&T)..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(209, 6)
        '
        'MenuAlign
        '
        Me.MenuAlign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuAligns_0, Me.MenuAligns_1, Me.MenuAligns_2})
        Me.MenuAlign.Name = "MenuAlign"
        Me.MenuAlign.Size = New System.Drawing.Size(212, 22)
        Me.MenuAlign.Text = "位置合わせ(&A)"
        '
        'MenuAligns_0
        '
        Me.MenuAligns_0.Name = "MenuAligns_0"
        Me.MenuAligns_0.Size = New System.Drawing.Size(134, 22)
        Me.MenuAligns_0.Text = "左揃え(&L)"
        '
        'MenuAligns_1
        '
        Me.MenuAligns_1.Name = "MenuAligns_1"
        Me.MenuAligns_1.Size = New System.Drawing.Size(134, 22)
        Me.MenuAligns_1.Text = "中央揃え(&C)"
        '
        'MenuAligns_2
        '
        Me.MenuAligns_2.Name = "MenuAligns_2"
        Me.MenuAligns_2.Size = New System.Drawing.Size(134, 22)
        Me.MenuAligns_2.Text = "右揃え(&R)"
        '
        'MenuFontStyle
        '
        Me.MenuFontStyle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuBoldItalic_0, Me.MenuBoldItalic_1, Me.MenuBoldItalic_2})
        Me.MenuFontStyle.Name = "MenuFontStyle"
        Me.MenuFontStyle.Size = New System.Drawing.Size(212, 22)
        Me.MenuFontStyle.Text = "書体(&F)"
        '
        'MenuBoldItalic_0
        '
        Me.MenuBoldItalic_0.Name = "MenuBoldItalic_0"
        Me.MenuBoldItalic_0.Size = New System.Drawing.Size(153, 22)
        Me.MenuBoldItalic_0.Text = "規定値(&D)"
        '
        'MenuBoldItalic_1
        '
        Me.MenuBoldItalic_1.Name = "MenuBoldItalic_1"
        Me.MenuBoldItalic_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.MenuBoldItalic_1.Size = New System.Drawing.Size(153, 22)
        Me.MenuBoldItalic_1.Text = "太字(&B)"
        '
        'MenuBoldItalic_2
        '
        Me.MenuBoldItalic_2.Name = "MenuBoldItalic_2"
        Me.MenuBoldItalic_2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.MenuBoldItalic_2.Size = New System.Drawing.Size(153, 22)
        Me.MenuBoldItalic_2.Text = "斜体(&I)"
        '
        'MenuColor
        '
        Me.MenuColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuColors_0, Me.MenuColors_1, Me.MenuColors_2, Me.MenuColors_3, Me.MenuColors_4, Me.MenuColors_5, Me.MenuColors_6, Me.MenuColors_7, Me.MenuColors_8, Me.MenuColors_9, Me.MenuColors_10, Me.ToolStripSeparator20, Me.MenuColors_List})
        Me.MenuColor.Name = "MenuColor"
        Me.MenuColor.Size = New System.Drawing.Size(212, 22)
        Me.MenuColor.Text = "色(&C)"
        '
        'MenuColors_0
        '
        Me.MenuColors_0.Name = "MenuColors_0"
        Me.MenuColors_0.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_0.Text = "規定値(&D)"
        '
        'MenuColors_1
        '
        Me.MenuColors_1.Name = "MenuColors_1"
        Me.MenuColors_1.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_1.Text = "黒(&K)"
        '
        'MenuColors_2
        '
        Me.MenuColors_2.Name = "MenuColors_2"
        Me.MenuColors_2.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_2.Text = "赤(&R)"
        '
        'MenuColors_3
        '
        Me.MenuColors_3.Name = "MenuColors_3"
        Me.MenuColors_3.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_3.Text = "緑(&G)"
        '
        'MenuColors_4
        '
        Me.MenuColors_4.Name = "MenuColors_4"
        Me.MenuColors_4.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_4.Text = "青(&B)"
        '
        'MenuColors_5
        '
        Me.MenuColors_5.Name = "MenuColors_5"
        Me.MenuColors_5.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_5.Text = "黄(&Y)"
        '
        'MenuColors_6
        '
        Me.MenuColors_6.Name = "MenuColors_6"
        Me.MenuColors_6.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_6.Text = "シアン(&C)"
        '
        'MenuColors_7
        '
        Me.MenuColors_7.Name = "MenuColors_7"
        Me.MenuColors_7.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_7.Text = "マゼンタ(&M)"
        '
        'MenuColors_8
        '
        Me.MenuColors_8.Name = "MenuColors_8"
        Me.MenuColors_8.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_8.Text = "黄緑(&L)"
        '
        'MenuColors_9
        '
        Me.MenuColors_9.Name = "MenuColors_9"
        Me.MenuColors_9.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_9.Text = "灰(&A)"
        '
        'MenuColors_10
        '
        Me.MenuColors_10.Name = "MenuColors_10"
        Me.MenuColors_10.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_10.Text = "指定(&U)..."
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(144, 6)
        '
        'MenuColors_List
        '
        Me.MenuColors_List.Name = "MenuColors_List"
        Me.MenuColors_List.Size = New System.Drawing.Size(147, 22)
        Me.MenuColors_List.Text = "条件リスト(X)..."
        '
        'MenuDisp
        '
        Me.MenuDisp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDisps_0, Me.MenuDisps_1, Me.MenuDisps_2, Me.MenuDisps_3, Me.MenuDisps_4, Me.MenuDisps_5, Me.MenuDisps_6, Me.MenuDisps_7, Me.MenuDisps_8, Me.MenuDisps_Last})
        Me.MenuDisp.Name = "MenuDisp"
        Me.MenuDisp.Size = New System.Drawing.Size(212, 22)
        Me.MenuDisp.Text = "表示形式(&D)"
        '
        'MenuDisps_0
        '
        Me.MenuDisps_0.Name = "MenuDisps_0"
        Me.MenuDisps_0.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_0.Text = "規定値(&D)"
        '
        'MenuDisps_1
        '
        Me.MenuDisps_1.Name = "MenuDisps_1"
        Me.MenuDisps_1.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_1.Text = "0.0"
        '
        'MenuDisps_2
        '
        Me.MenuDisps_2.Name = "MenuDisps_2"
        Me.MenuDisps_2.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_2.Text = "0.00"
        '
        'MenuDisps_3
        '
        Me.MenuDisps_3.Name = "MenuDisps_3"
        Me.MenuDisps_3.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_3.Text = "0.000"
        '
        'MenuDisps_4
        '
        Me.MenuDisps_4.Name = "MenuDisps_4"
        Me.MenuDisps_4.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_4.Text = "0.0000"
        '
        'MenuDisps_5
        '
        Me.MenuDisps_5.Name = "MenuDisps_5"
        Me.MenuDisps_5.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_5.Text = "0.0E+"
        '
        'MenuDisps_6
        '
        Me.MenuDisps_6.Name = "MenuDisps_6"
        Me.MenuDisps_6.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_6.Text = "0.00E+"
        '
        'MenuDisps_7
        '
        Me.MenuDisps_7.Name = "MenuDisps_7"
        Me.MenuDisps_7.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_7.Text = "0.000E+"
        '
        'MenuDisps_8
        '
        Me.MenuDisps_8.Name = "MenuDisps_8"
        Me.MenuDisps_8.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_8.Text = "Single"
        '
        'MenuDisps_Last
        '
        Me.MenuDisps_Last.Name = "MenuDisps_Last"
        Me.MenuDisps_Last.Size = New System.Drawing.Size(147, 22)
        Me.MenuDisps_Last.Text = "任意指定(&U)..."
        '
        'SepCopyToWorksheet
        '
        Me.SepCopyToWorksheet.Name = "SepCopyToWorksheet"
        Me.SepCopyToWorksheet.Size = New System.Drawing.Size(209, 6)
        '
        'MenuStyle
        '
        Me.MenuStyle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuStyleSet, Me.MenuStyleClear, Me.MenuStyleView})
        Me.MenuStyle.Name = "MenuStyle"
        Me.MenuStyle.Size = New System.Drawing.Size(212, 22)
        Me.MenuStyle.Text = "条件付き書式(&S)"
        '
        'MenuStyleSet
        '
        Me.MenuStyleSet.Name = "MenuStyleSet"
        Me.MenuStyleSet.Size = New System.Drawing.Size(122, 22)
        Me.MenuStyleSet.Text = "設定(&S)..."
        '
        'MenuStyleClear
        '
        Me.MenuStyleClear.Name = "MenuStyleClear"
        Me.MenuStyleClear.Size = New System.Drawing.Size(122, 22)
        Me.MenuStyleClear.Text = "解除(&R)"
        '
        'MenuStyleView
        '
        Me.MenuStyleView.Name = "MenuStyleView"
        Me.MenuStyleView.Size = New System.Drawing.Size(122, 22)
        Me.MenuStyleView.Text = "一覧(&V)..."
        '
        'MenuBackStyle
        '
        Me.MenuBackStyle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuBackStyleSet, Me.MenuBackStyleClear, Me.MenuBackStyleView})
        Me.MenuBackStyle.Name = "MenuBackStyle"
        Me.MenuBackStyle.Size = New System.Drawing.Size(212, 22)
        Me.MenuBackStyle.Text = "背景色(&B)"
        '
        'MenuBackStyleSet
        '
        Me.MenuBackStyleSet.Name = "MenuBackStyleSet"
        Me.MenuBackStyleSet.Size = New System.Drawing.Size(122, 22)
        Me.MenuBackStyleSet.Text = "設定(&S)..."
        '
        'MenuBackStyleClear
        '
        Me.MenuBackStyleClear.Name = "MenuBackStyleClear"
        Me.MenuBackStyleClear.Size = New System.Drawing.Size(122, 22)
        Me.MenuBackStyleClear.Text = "解除(&R)"
        '
        'MenuBackStyleView
        '
        Me.MenuBackStyleView.Name = "MenuBackStyleView"
        Me.MenuBackStyleView.Size = New System.Drawing.Size(122, 22)
        Me.MenuBackStyleView.Text = "一覧(&V)..."
        '
        'MenuCopyToWorksheet
        '
        Me.MenuCopyToWorksheet.Name = "MenuCopyToWorksheet"
        Me.MenuCopyToWorksheet.Size = New System.Drawing.Size(212, 22)
        Me.MenuCopyToWorksheet.Text = "ワークシートにコピーを作成(&W)"
        '
        'MenuCalc
        '
        Me.MenuCalc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCalcStat, Me.MenuCalcRowCol, Me.ToolStripSeparator8, Me.MenuCalcFind, Me.ToolStripSeparator9, Me.MenuColumnInfo, Me.MenuHistogram, Me.MenuDeriv, Me.MenuSGolay, Me.MenuButter, Me.MenuIntegral, Me.MenuOutlier, Me.ToolStripSeparator13, Me.MenuStatusBar})
        Me.MenuCalc.Name = "MenuCalc"
        Me.MenuCalc.Size = New System.Drawing.Size(58, 20)
        Me.MenuCalc.Text = "計算(&C)"
        Me.MenuCalc.Visible = False
        '
        'MenuCalcStat
        '
        Me.MenuCalcStat.Name = "MenuCalcStat"
        Me.MenuCalcStat.Size = New System.Drawing.Size(242, 22)
        Me.MenuCalcStat.Text = "選択範囲の統計量(&S)"
        '
        'MenuCalcRowCol
        '
        Me.MenuCalcRowCol.Name = "MenuCalcRowCol"
        Me.MenuCalcRowCol.Size = New System.Drawing.Size(242, 22)
        Me.MenuCalcRowCol.Text = "範囲を行列で指定して統計量(&K)..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(239, 6)
        '
        'MenuCalcFind
        '
        Me.MenuCalcFind.Name = "MenuCalcFind"
        Me.MenuCalcFind.Size = New System.Drawing.Size(242, 22)
        Me.MenuCalcFind.Text = "値の検索(&F)..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(239, 6)
        '
        'MenuColumnInfo
        '
        Me.MenuColumnInfo.Name = "MenuColumnInfo"
        Me.MenuColumnInfo.Size = New System.Drawing.Size(242, 22)
        Me.MenuColumnInfo.Text = "列ごとの情報(&C)..."
        '
        'MenuHistogram
        '
        Me.MenuHistogram.Name = "MenuHistogram"
        Me.MenuHistogram.Size = New System.Drawing.Size(242, 22)
        Me.MenuHistogram.Text = "ヒストグラム(&H)..."
        '
        'MenuDeriv
        '
        Me.MenuDeriv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDerivs_0, Me.MenuDerivs_1, Me.MenuDerivs_2})
        Me.MenuDeriv.Name = "MenuDeriv"
        Me.MenuDeriv.Size = New System.Drawing.Size(242, 22)
        Me.MenuDeriv.Text = "微分(&D)..."
        '
        'MenuDerivs_0
        '
        Me.MenuDerivs_0.Name = "MenuDerivs_0"
        Me.MenuDerivs_0.Size = New System.Drawing.Size(137, 22)
        Me.MenuDerivs_0.Text = "前方差分(&F)"
        '
        'MenuDerivs_1
        '
        Me.MenuDerivs_1.Name = "MenuDerivs_1"
        Me.MenuDerivs_1.Size = New System.Drawing.Size(137, 22)
        Me.MenuDerivs_1.Text = "後方差分(&B)"
        '
        'MenuDerivs_2
        '
        Me.MenuDerivs_2.Name = "MenuDerivs_2"
        Me.MenuDerivs_2.Size = New System.Drawing.Size(137, 22)
        Me.MenuDerivs_2.Text = "中央差分(&C)"
        '
        'MenuSGolay
        '
        Me.MenuSGolay.Name = "MenuSGolay"
        Me.MenuSGolay.Size = New System.Drawing.Size(242, 22)
        Me.MenuSGolay.Text = "Savitzky-Golayフィルタ(&G)..."
        '
        'MenuButter
        '
        Me.MenuButter.Name = "MenuButter"
        Me.MenuButter.Size = New System.Drawing.Size(242, 22)
        Me.MenuButter.Text = "Butterworthフィルタ(&B)..."
        '
        'MenuIntegral
        '
        Me.MenuIntegral.Name = "MenuIntegral"
        Me.MenuIntegral.Size = New System.Drawing.Size(242, 22)
        Me.MenuIntegral.Text = "積分(&I)"
        '
        'MenuOutlier
        '
        Me.MenuOutlier.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOutliers_0, Me.MenuOutliers_1})
        Me.MenuOutlier.Name = "MenuOutlier"
        Me.MenuOutlier.Size = New System.Drawing.Size(242, 22)
        Me.MenuOutlier.Text = "外れ値の除去(&O)"
        '
        'MenuOutliers_0
        '
        Me.MenuOutliers_0.Name = "MenuOutliers_0"
        Me.MenuOutliers_0.Size = New System.Drawing.Size(193, 22)
        Me.MenuOutliers_0.Text = "3σ法(&S)"
        '
        'MenuOutliers_1
        '
        Me.MenuOutliers_1.Name = "MenuOutliers_1"
        Me.MenuOutliers_1.Size = New System.Drawing.Size(193, 22)
        Me.MenuOutliers_1.Text = "Hampel Identifier法(&H)"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(239, 6)
        '
        'MenuStatusBar
        '
        Me.MenuStatusBar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuStatusSum, Me.MenuStatusMean, Me.MenuStatusMin, Me.MenuStatusMax})
        Me.MenuStatusBar.Name = "MenuStatusBar"
        Me.MenuStatusBar.Size = New System.Drawing.Size(242, 22)
        Me.MenuStatusBar.Text = "ステータスバーの表示(&D)"
        '
        'MenuStatusSum
        '
        Me.MenuStatusSum.Name = "MenuStatusSum"
        Me.MenuStatusSum.Size = New System.Drawing.Size(129, 22)
        Me.MenuStatusSum.Text = "合計(&S)"
        '
        'MenuStatusMean
        '
        Me.MenuStatusMean.Name = "MenuStatusMean"
        Me.MenuStatusMean.Size = New System.Drawing.Size(129, 22)
        Me.MenuStatusMean.Text = "平均値(&M)"
        '
        'MenuStatusMin
        '
        Me.MenuStatusMin.Name = "MenuStatusMin"
        Me.MenuStatusMin.Size = New System.Drawing.Size(129, 22)
        Me.MenuStatusMin.Text = "最小値(&I)"
        '
        'MenuStatusMax
        '
        Me.MenuStatusMax.Name = "MenuStatusMax"
        Me.MenuStatusMax.Size = New System.Drawing.Size(129, 22)
        Me.MenuStatusMax.Text = "最大値(&X)"
        '
        'MenuMode
        '
        Me.MenuMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuModes_0, Me.MenuModes_1})
        Me.MenuMode.Name = "MenuMode"
        Me.MenuMode.Size = New System.Drawing.Size(63, 20)
        Me.MenuMode.Text = "モード(&M)"
        Me.MenuMode.Visible = False
        '
        'MenuModes_0
        '
        Me.MenuModes_0.Name = "MenuModes_0"
        Me.MenuModes_0.Size = New System.Drawing.Size(169, 22)
        Me.MenuModes_0.Text = "数値データ編集(&N)"
        '
        'MenuModes_1
        '
        Me.MenuModes_1.Name = "MenuModes_1"
        Me.MenuModes_1.Size = New System.Drawing.Size(169, 22)
        Me.MenuModes_1.Text = "ワークシート編集(&W)"
        '
        'MenuModeNW
        '
        Me.MenuModeNW.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuModeNWs_0, Me.MenuModeNWs_1, Me.ToolStripSeparator6, Me.MenuSetRowCols, Me.ToolStripSeparator15, Me.MenuTopMost})
        Me.MenuModeNW.Name = "MenuModeNW"
        Me.MenuModeNW.Size = New System.Drawing.Size(63, 20)
        Me.MenuModeNW.Text = "モード(&M)"
        Me.MenuModeNW.Visible = False
        '
        'MenuModeNWs_0
        '
        Me.MenuModeNWs_0.Name = "MenuModeNWs_0"
        Me.MenuModeNWs_0.Size = New System.Drawing.Size(188, 22)
        Me.MenuModeNWs_0.Text = "数値データ編集(&N)"
        '
        'MenuModeNWs_1
        '
        Me.MenuModeNWs_1.Name = "MenuModeNWs_1"
        Me.MenuModeNWs_1.Size = New System.Drawing.Size(188, 22)
        Me.MenuModeNWs_1.Text = "ワークシート編集(&W)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(185, 6)
        '
        'MenuSetRowCols
        '
        Me.MenuSetRowCols.Name = "MenuSetRowCols"
        Me.MenuSetRowCols.Size = New System.Drawing.Size(188, 22)
        Me.MenuSetRowCols.Text = "行数と列数の設定(&S)..."
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(185, 6)
        '
        'MenuTopMost
        '
        Me.MenuTopMost.Name = "MenuTopMost"
        Me.MenuTopMost.Size = New System.Drawing.Size(188, 22)
        Me.MenuTopMost.Text = "常に手前に表示(&T)"
        '
        'MenuSync
        '
        Me.MenuSync.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSyncGuide})
        Me.MenuSync.Name = "MenuSync"
        Me.MenuSync.Size = New System.Drawing.Size(57, 20)
        Me.MenuSync.Text = "同期(&S)"
        Me.MenuSync.Visible = False
        '
        'MenuSyncGuide
        '
        Me.MenuSyncGuide.Name = "MenuSyncGuide"
        Me.MenuSyncGuide.Size = New System.Drawing.Size(178, 22)
        Me.MenuSyncGuide.Text = "ガイド線を同期する(&S)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pnlSheetSize, Me.pnlSelSize, Me.pnlInfo, Me.pnlCellEdit, Me.pnlCellEqu, Me.pnlSum, Me.pnlMean, Me.pnlMin, Me.pnlMax})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 413)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(718, 27)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pnlSheetSize
        '
        Me.pnlSheetSize.AutoSize = False
        Me.pnlSheetSize.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlSheetSize.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlSheetSize.Name = "pnlSheetSize"
        Me.pnlSheetSize.Size = New System.Drawing.Size(100, 22)
        Me.pnlSheetSize.Text = "100 x 100"
        Me.pnlSheetSize.ToolTipText = "シートのサイズ"
        '
        'pnlSelSize
        '
        Me.pnlSelSize.AutoSize = False
        Me.pnlSelSize.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlSelSize.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlSelSize.Name = "pnlSelSize"
        Me.pnlSelSize.Size = New System.Drawing.Size(100, 22)
        Me.pnlSelSize.Text = "100 x 100"
        Me.pnlSelSize.ToolTipText = "選択サイズ"
        '
        'pnlInfo
        '
        Me.pnlInfo.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlInfo.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(32, 22)
        Me.pnlInfo.Text = "info"
        Me.pnlInfo.Visible = False
        '
        'pnlCellEdit
        '
        Me.pnlCellEdit.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlCellEdit.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlCellEdit.Name = "pnlCellEdit"
        Me.pnlCellEdit.Size = New System.Drawing.Size(52, 22)
        Me.pnlCellEdit.Text = "cell edit"
        Me.pnlCellEdit.Visible = False
        '
        'pnlCellEqu
        '
        Me.pnlCellEqu.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlCellEqu.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlCellEqu.Name = "pnlCellEqu"
        Me.pnlCellEqu.Size = New System.Drawing.Size(52, 22)
        Me.pnlCellEqu.Text = "cell equ"
        Me.pnlCellEqu.Visible = False
        '
        'pnlSum
        '
        Me.pnlSum.AutoSize = False
        Me.pnlSum.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlSum.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlSum.Name = "pnlSum"
        Me.pnlSum.Size = New System.Drawing.Size(100, 22)
        Me.pnlSum.Text = "sum"
        Me.pnlSum.ToolTipText = "合計（クリックしてコピー）"
        Me.pnlSum.Visible = False
        '
        'pnlMean
        '
        Me.pnlMean.AutoSize = False
        Me.pnlMean.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlMean.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlMean.Name = "pnlMean"
        Me.pnlMean.Size = New System.Drawing.Size(100, 22)
        Me.pnlMean.Text = "mean"
        Me.pnlMean.ToolTipText = "平均値（クリックしてコピー）"
        Me.pnlMean.Visible = False
        '
        'pnlMin
        '
        Me.pnlMin.AutoSize = False
        Me.pnlMin.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlMin.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlMin.Name = "pnlMin"
        Me.pnlMin.Size = New System.Drawing.Size(100, 22)
        Me.pnlMin.Text = "min"
        Me.pnlMin.ToolTipText = "最小値（クリックしてコピー）"
        Me.pnlMin.Visible = False
        '
        'pnlMax
        '
        Me.pnlMax.AutoSize = False
        Me.pnlMax.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlMax.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlMax.Name = "pnlMax"
        Me.pnlMax.Size = New System.Drawing.Size(100, 22)
        Me.pnlMax.Text = "max"
        Me.pnlMax.ToolTipText = "最大値（クリックしてコピー）"
        Me.pnlMax.Visible = False
        '
        'xs2
        '
        Me.xs2.AutoExpand = False
        Me.xs2.BackColor = System.Drawing.Color.White
        Me.xs2.CellFormat = Nothing
        Me.xs2.CellHeight = 17
        Me.xs2.CellWidth = 100
        Me.xs2.ColCount = 10
        Me.xs2.Cursor = System.Windows.Forms.Cursors.Default
        Me.xs2.Font = New System.Drawing.Font("MS UI Gothic", 10.0!)
        Me.xs2.ForeColor = System.Drawing.Color.Black
        Me.xs2.IndexWidth = 38
        Me.xs2.Location = New System.Drawing.Point(513, 311)
        Me.xs2.MousePointer = System.Windows.Forms.Cursors.Default
        Me.xs2.Name = "xs2"
        Me.xs2.RowCount = 20
        Me.xs2.SelAlign = 0
        Me.xs2.SelBold = False
        Me.xs2.SelColor = Nothing
        Me.xs2.SelFormat = Nothing
        Me.xs2.SelItalic = False
        Me.xs2.Size = New System.Drawing.Size(112, 80)
        Me.xs2.TabIndex = 4
        Me.xs2.TableMode = True
        Me.xs2.TextMode = True
        Me.xs2.UseColColor = False
        Me.xs2.Value = Nothing
        Me.xs2.Visible = False
        '
        'xs
        '
        Me.xs.AutoExpand = False
        Me.xs.BackColor = System.Drawing.Color.White
        Me.xs.CellFormat = Nothing
        Me.xs.CellHeight = 17
        Me.xs.CellWidth = 100
        Me.xs.ColCount = 10
        Me.xs.Cursor = System.Windows.Forms.Cursors.Default
        Me.xs.Font = New System.Drawing.Font("MS UI Gothic", 10.0!)
        Me.xs.ForeColor = System.Drawing.Color.Black
        Me.xs.IndexWidth = 38
        Me.xs.Location = New System.Drawing.Point(513, 214)
        Me.xs.MousePointer = System.Windows.Forms.Cursors.Default
        Me.xs.Name = "xs"
        Me.xs.RowCount = 20
        Me.xs.SelAlign = 0
        Me.xs.SelBold = False
        Me.xs.SelColor = Nothing
        Me.xs.SelFormat = Nothing
        Me.xs.SelItalic = False
        Me.xs.Size = New System.Drawing.Size(112, 80)
        Me.xs.TabIndex = 3
        Me.xs.TableMode = True
        Me.xs.TextMode = True
        Me.xs.UseColColor = False
        Me.xs.Value = Nothing
        Me.xs.Visible = False
        '
        'XSheet1
        '
        Me.XSheet1.AutoExpand = False
        Me.XSheet1.BackColor = System.Drawing.Color.White
        Me.XSheet1.CellFormat = Nothing
        Me.XSheet1.CellHeight = 17
        Me.XSheet1.CellWidth = 100
        Me.XSheet1.ColCount = 10
        Me.XSheet1.Cursor = System.Windows.Forms.Cursors.Default
        Me.XSheet1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!)
        Me.XSheet1.ForeColor = System.Drawing.Color.Black
        Me.XSheet1.IndexWidth = 50
        Me.XSheet1.Location = New System.Drawing.Point(28, 52)
        Me.XSheet1.MousePointer = System.Windows.Forms.Cursors.Default
        Me.XSheet1.Name = "XSheet1"
        Me.XSheet1.RowCount = 10
        Me.XSheet1.SelAlign = -1
        Me.XSheet1.SelBold = False
        Me.XSheet1.SelColor = ""
        Me.XSheet1.SelFormat = ""
        Me.XSheet1.SelItalic = False
        Me.XSheet1.Size = New System.Drawing.Size(412, 328)
        Me.XSheet1.TabIndex = 0
        Me.XSheet1.TableMode = False
        Me.XSheet1.TextMode = False
        Me.XSheet1.UseColColor = False
        Me.XSheet1.Value = CType(-0.4100732!, Object)
        '
        'frmSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(718, 440)
        Me.Controls.Add(Me.xs2)
        Me.Controls.Add(Me.xs)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.XSheet1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "frmSheet"
        Me.Text = "frmSheet"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
