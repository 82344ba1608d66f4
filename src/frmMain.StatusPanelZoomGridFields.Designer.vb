Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnStartEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlPage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlPrint As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlMaster As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlActive As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlArea As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlCanvas As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlHint As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents picWork As System.Windows.Forms.PictureBox
    Friend WithEvents imgPat As System.Windows.Forms.PictureBox
    Friend WithEvents picHome As System.Windows.Forms.Panel
    Friend WithEvents picCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlGuide As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PopupMenuZoom As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuZoom_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_150 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_300 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_500 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_600 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_800 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_Window As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnZoom As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PopupMenuGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuGrid_Line As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_Point As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_Invisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator78 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGrid_Dark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_Normal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_Light As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGrid_UserColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator79 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGrid_5 As System.Windows.Forms.ToolStripMenuItem
End Class
