Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuGradationMode_Asymmetric4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillPitch_User As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFillLineWidth_User As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFontName As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PopupMenuFont_Mincho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Gothic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_PMincho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_PGothic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Meiryo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Times As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Arial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Courier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Tahoma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_Symbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_User As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnFontSize As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolTipColor As System.Windows.Forms.ToolTip
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents imgLineStyle As System.Windows.Forms.ImageList
    Friend WithEvents btnLineWidth As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PopupMenuLineWidth_User As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_4 As System.Windows.Forms.ToolStripMenuItem
End Class
