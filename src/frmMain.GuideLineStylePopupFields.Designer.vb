Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuGrid_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_UserUnit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGrid As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PopupMenuGuide As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuGuide_Black As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Red As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Blue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Green As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Invisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator65 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGuide_Window As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Active As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Intersect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Axis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGuide As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PopupMenuLineStyle As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuGeometricPen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator61 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuLinePitch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator63 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuLineSolid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineDash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineDot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineDashDot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineDashDotDot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineInsideSolid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator64 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuLineCircle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineBox As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGeometricPen_None As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGeometricPen_Round As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGeometricPen_Box As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGeometricPen_Flat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineTriangle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineRhombus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineCross As System.Windows.Forms.ToolStripMenuItem
End Class
