Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuBkgPicture_Load As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBkgPicture_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBkgPicture_PosSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBkgPicture_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBkgPicture_Invisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditHeader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMovePage_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMovePage_Prev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMovePage_Next As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMovePage_Last As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThisPagePrintable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuThisPageMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFind_Find As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFind_FindNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFind_Replace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyMetafile_Canvas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyMetafile_Objects As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyMetafile_Rectarea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyBitmap_Canvas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyBitmap_Objects As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyBitmap_Rectarea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexFigure_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexFigure_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexFigure_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexFigure_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator49 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexFigure_Wizard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStringFigure_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStringFigure_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStringFigure_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStringFigure_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolAxis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolBargraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolParenthesis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTool3Dplot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolFuncImp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolSpuit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_Load As System.Windows.Forms.ToolStripMenuItem
End Class
