Partial Class frmFunc2
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuRadiation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuRadiationEllipses As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPolygonDiagonal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuCycloid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTrochoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuAsteroid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCardioid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuConchoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuKepler As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuRose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuDescartes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuBernoulli As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPascal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEightCurve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCycloid_Cycloid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuCycloid_EpiCycloid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCycloid_Cardioid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCycloid_Nephroid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuCycloid_HypoCycloid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCycloid_Deltoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCycloid_Asteroid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTrochoid_Trochoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTrochoid_EpiTrochoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTrochoid_HypoTrochoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuConchoid_Nicomedes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuConchoid_deSluze As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuKepler_SimpleFolium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuKepler_BiFolium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuKepler_TriFolium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuKepler_SuperImpose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuRose_Natural As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuRose_Fractional As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdExt As System.Windows.Forms.Button
    Friend WithEvents PopupMenuCommentEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCommentUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCommentCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCommentCopy As System.Windows.Forms.ToolStripMenuItem
End Class
