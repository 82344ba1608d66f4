Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuThumbnails_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThumbnails_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThumbnails_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator94 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuThumbCols_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThumbCols_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThumbCols_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThumbCols_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThumbnails_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuNewPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuAddPageCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuDeletePage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuMovePage_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuMovePage_Last As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuCopyPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPastePage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator88 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuThumbnail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbnails_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbnails_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbnails_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbnails_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator95 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuThumbCols_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbCols_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbCols_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuThumbCols_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuMouse As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PMenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuCopyAppend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPasteStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator96 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuLineColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuFillColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator97 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuFrontMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuBackMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuUngroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuRegroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator98 As System.Windows.Forms.ToolStripSeparator
End Class
