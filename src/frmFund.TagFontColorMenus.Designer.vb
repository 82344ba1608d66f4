Partial Class frmFund
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuTag_Line As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Mov As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_RTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_CTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_LText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_RText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Bullet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Number As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Frac As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Par As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Def As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Calc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FormatTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_CText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_MSMincho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_MSGothic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_MSPMincho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_MSPGothic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Times As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Arial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Courier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Tahoma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Symbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Meiryo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FontEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Red As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Green As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Blue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Yellow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Gray As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Black As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_White As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Cyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Magenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_LGreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_LGray As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_DGray As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_ColorEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_ColorTag As System.Windows.Forms.ToolStripMenuItem

End Class
