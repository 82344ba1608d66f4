Partial Class frmFund
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuTag_Lt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Gt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Page As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_MaxPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Date As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Time As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FileName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_PasteX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPicture As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuLoadPic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRestoreFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPicCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteEMF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteBMP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuBitmapConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSizePercent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtRoundRadius As SpinButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents txtEscapement As SpinButton
    Friend WithEvents txtBaseline As SpinButton
    Friend WithEvents txtExtra As SpinButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Friend WithEvents PopupMenuToPNG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuEdit_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuEdit_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuEdit_CopyText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_PasteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuEdit_SelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents optTHAlignBoth As System.Windows.Forms.RadioButton
    Friend WithEvents MenuPasteX1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FontUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Get As System.Windows.Forms.ToolStripMenuItem
End Class
