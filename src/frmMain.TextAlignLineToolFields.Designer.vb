Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuLineWidth_5 As ToolStripMenuItem
    Friend WithEvents lbPage As ListBox
    Friend WithEvents btnTextAlign As ToolStripDropDownButton
    Friend WithEvents PopupMenuTextEdit As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator85 As ToolStripSeparator
    Friend WithEvents PopupMenuTextAlign_Left As ToolStripMenuItem
    Friend WithEvents PopupMenuTextAlign_HCenter As ToolStripMenuItem
    Friend WithEvents PopupMenuTextAlign_Right As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator86 As ToolStripSeparator
    Friend WithEvents PopupMenuTextAlign_Top As ToolStripMenuItem
    Friend WithEvents PopupMenuTextAlign_VCenter As ToolStripMenuItem
    Friend WithEvents PopupMenuTextAlign_Bottom As ToolStripMenuItem
    Friend WithEvents MenuRotate_180 As ToolStripMenuItem
    Friend WithEvents lbFontSize As ListBox
    Friend WithEvents txtLink As TextBox
    Friend WithEvents picThumbnail As Panel
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents MenuTraceCanvas As ToolStripMenuItem
    Friend WithEvents MenuConnectLines As ToolStripMenuItem
    Friend WithEvents MenuConnectCenters As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator89 As ToolStripSeparator
    Friend WithEvents MenuSmoothing As ToolStripMenuItem
    Friend WithEvents MenuResampling As ToolStripMenuItem
    Friend WithEvents MenuEqualAxisX As ToolStripMenuItem
    Friend WithEvents MenuDecimatePoints As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator90 As ToolStripSeparator
    Friend WithEvents MenuUnifyX As ToolStripMenuItem
    Friend WithEvents MenuMeanSDY As ToolStripMenuItem
    Friend WithEvents MenuMeanSDXY As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator91 As ToolStripSeparator
    Friend WithEvents MenuHVCorrect As ToolStripMenuItem
    Friend WithEvents MenuTCorrect As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator92 As ToolStripSeparator
    Friend WithEvents MenuParallels As ToolStripMenuItem
    Friend WithEvents MenuTangent As ToolStripMenuItem
    Friend WithEvents MenuBisector As ToolStripMenuItem
    Friend WithEvents MenuAlignToGrid As ToolStripMenuItem
    Friend WithEvents PopupMenuThumbnail As ContextMenuStrip
    Friend WithEvents ToolStripSeparator87 As ToolStripSeparator
    Friend WithEvents MenuUpdateThumbnail As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator93 As ToolStripSeparator
End Class
