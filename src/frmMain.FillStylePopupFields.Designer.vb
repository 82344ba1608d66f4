Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuLinePlus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLinePitch_Wide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLinePitch_Normal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLinePitch_Narrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator82 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuLinePitch_Position As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLinePitch_Interval As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnLineStyle As System.Windows.Forms.ToolStripDropDownButton

    Friend WithEvents PopupMenuFillStyle As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuGradationMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator83 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuFillSolid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillHorizontal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillVertical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillRightDiagonal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLeftDiagonal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillCross As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillDiagonalCross As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationRightDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationRightUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationLeftDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationLeftUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationLeftRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationUpDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator84 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuPolyFillWinding As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPolyFillAlternate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFillStyle As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PopupMenuGradationMode_Linear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGradationMode_NonLinear1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGradationMode_NonLinear2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGradationMode_Asymmetric1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGradationMode_Asymmetric2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGradationMode_Asymmetric3 As System.Windows.Forms.ToolStripMenuItem
End Class
