Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuVertexInterpolate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFourier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTextPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_At As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_Clipping As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectReverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectPickup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectSameKind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyVertexData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTangentBetween As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWindowList_0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuWindowList_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWindowList_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWindowList_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWindowList_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWindowList_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DoMenuRoundEdge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexLeftShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPerpendicular As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexSwapNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexSwapLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexSwapRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFullScreenPointer_Finger As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMovePage_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuMovePage_To As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_StretchLFix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_StretchRFix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_StretchTFix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_StretchBFix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator129 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAnova As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAnova1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAnova1Repeat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAnova2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator132 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAnova2Repeat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAnova2Within1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAnova2Within2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator133 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAddNewStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator134 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAddNewTerm As System.Windows.Forms.ToolStripMenuItem
End Class
