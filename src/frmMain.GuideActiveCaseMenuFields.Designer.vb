Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PopupMenuGuideActive_Left As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_Center As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator113 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGuideActive_UL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_LR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator114 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGuideActive_NextVertex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_PrevVertex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_NextMid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_PrevMid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator116 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGuideActive_MoveX_Next As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_MoveY_Next As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_MoveX_Prev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_MoveY_Prev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Position As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideMove_Position As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTextAlign_Both As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator66 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuMultiCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator80 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexFigure_Release As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuChangeCase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Upper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Lower As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Proper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Narrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Wide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Katakana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCase_Hiragana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuNoScaleDPI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picColor As System.Windows.Forms.Panel
    Friend WithEvents btnColor_55 As System.Windows.Forms.Button
    Friend WithEvents btnColor_54 As System.Windows.Forms.Button
    Friend WithEvents btnColor_53 As System.Windows.Forms.Button
    Friend WithEvents btnColor_52 As System.Windows.Forms.Button
    Friend WithEvents btnColor_51 As System.Windows.Forms.Button
    Friend WithEvents btnColor_50 As System.Windows.Forms.Button
    Friend WithEvents btnColor_49 As System.Windows.Forms.Button
End Class
