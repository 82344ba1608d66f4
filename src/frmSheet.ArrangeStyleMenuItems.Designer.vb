Partial Class frmSheet
    Inherits DialogForm

    Friend WithEvents MenuCopySameCols As ToolStripMenuItem
    Friend WithEvents ManuPasteEvery2Row As ToolStripMenuItem
    Friend WithEvents MenuPasteEvery2Col As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents MenuCopySeparator As ToolStripMenuItem
    Friend WithEvents MenuIntegral As ToolStripMenuItem
    Friend WithEvents MenuCheckDup As ToolStripMenuItem
    Friend WithEvents MenuReverseUD As ToolStripMenuItem
    Friend WithEvents MenuReverseLR As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As ToolStripSeparator
    Friend WithEvents MenuShiftUp As ToolStripMenuItem
    Friend WithEvents MenuShiftDown As ToolStripMenuItem
    Friend WithEvents MenuShiftLeft As ToolStripMenuItem
    Friend WithEvents MenuShiftRight As ToolStripMenuItem
    Friend WithEvents MenuSheetCopy As ToolStripMenuItem
    Friend WithEvents MenuCopyButOne As ToolStripMenuItem
    Friend WithEvents MenuCopyOdd As ToolStripMenuItem
    Friend WithEvents MenuCopyEven As ToolStripMenuItem
    Friend WithEvents MenuCopyColInfo As ToolStripMenuItem
    Friend WithEvents MenuCopyColInfo_0 As ToolStripMenuItem
    Friend WithEvents MenuCopyColInfo_1 As ToolStripMenuItem
    Friend WithEvents MenuCopyColInfo_2 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As ToolStripSeparator
    Friend WithEvents MenuEdit_Sort_0 As ToolStripMenuItem
    Friend WithEvents MenuEdit_Sort_1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As ToolStripSeparator
    Friend WithEvents MenuColors_List As ToolStripMenuItem
    Friend WithEvents MenuStyle As ToolStripMenuItem
    Friend WithEvents MenuStyleSet As ToolStripMenuItem
    Friend WithEvents MenuStyleClear As ToolStripMenuItem
    Friend WithEvents MenuStyleView As ToolStripMenuItem
    Friend WithEvents MenuBackStyle As ToolStripMenuItem
    Friend WithEvents MenuBackStyleSet As ToolStripMenuItem
    Friend WithEvents MenuBackStyleClear As ToolStripMenuItem
    Friend WithEvents MenuBackStyleView As ToolStripMenuItem
    Friend WithEvents MenuOutlier As ToolStripMenuItem
    Friend WithEvents MenuOutliers_0 As ToolStripMenuItem
    Friend WithEvents MenuOutliers_1 As ToolStripMenuItem
    Friend WithEvents timHide As Timer
    Friend WithEvents MenuPasteFromRow_0 As ToolStripMenuItem
    Friend WithEvents MenuPasteFromRow_1 As ToolStripMenuItem
    Friend WithEvents MenuPasteFromCol_0 As ToolStripMenuItem
    Friend WithEvents MenuPasteFromCol_1 As ToolStripMenuItem
    Friend WithEvents MenuLinkRange As ToolStripMenuItem
End Class
