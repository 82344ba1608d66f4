Partial Class frmFund
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuFont As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuFont_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_90 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_180 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFont_270 As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents PopupMenuCode As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuCode_Times As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCode_Arial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCode_Courier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCode_Tahoma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCode_Symbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCode_Current As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlCode As System.Windows.Forms.Panel
    Friend WithEvents cmdCodeClose As System.Windows.Forms.Button

    Friend WithEvents PopupMenuTag As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuTag_Format1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Format2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Font As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Color As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Other As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Figure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Sup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_SupEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Sub As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_SubEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Bold As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_BoldEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Italic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_ItalicEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Under As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_UnderEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Strike As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_StrikeEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FWidthEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Tab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Br As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Pos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Cur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_OvWrt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Push As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Pop As System.Windows.Forms.ToolStripMenuItem
End Class
