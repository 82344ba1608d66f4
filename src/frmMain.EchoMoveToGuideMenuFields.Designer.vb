Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuCanvasTrim4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator81 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCanvasTrim9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAdjustCoord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator112 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator115 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator62 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuFillGradationRect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillGradationEllipse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillAlpha As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEcho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEchoSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEchoClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_SwapXY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_CopyParam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCombinePages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexExtend_ByLength As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtend_ByScale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator117 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSaveMetafile_Pages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator118 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSaveBitmap_Pages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHilight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveObjectToGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator119 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuMoveToGuide_NextVertex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMoveToGuide_PrevVertex As System.Windows.Forms.ToolStripMenuItem
End Class
