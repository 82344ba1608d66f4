Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuDeformMode_Guide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignHorzCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAlignTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignVertCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAlignWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignHeight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignWidthAndHeight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAlignHorzEqual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignVertEqual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAlignMode_Select As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignMode_Active As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAlignMode_Guide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveHorzCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveVertCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuMoveOnCanvas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveOnAxis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCopyPosSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPastePosSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPastePos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSwapPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPresentation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreenTimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreenPointer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreenMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuShowCount As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHideCount As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
End Class
