Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuTrapezoid_BottomMouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid_LeftMouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid_RightMouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreenPointer_Mouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreenPointer_Laser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFitMode_KeepRatio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFitMode_PanelFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuShowCount_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHideCount_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMetafile_SWDottedLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMetafile_SWFill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMetafile_Enhanced As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuResolution_Screen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuResolution_300 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuResolution_600 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuResolution_1200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDecimal_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDecimal_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDecimal_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDecimal_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTransparency_Opaque As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTransparency_Transparent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTransparency_UltraTransparent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator67 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator68 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator69 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPointer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCurve As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFundamental As ToolStripButton
End Class
