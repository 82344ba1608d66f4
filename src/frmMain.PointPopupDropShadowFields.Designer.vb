Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnCtrlLock As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblCanvas As System.Windows.Forms.Label
    Friend WithEvents PopupMenuPoint As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PMenuPointToGuideI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointToGuideV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointToGuideH As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointOnCanvas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointOnAxis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator120 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuPointGuideITo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointGuideVTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointGuideHTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator121 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuPointXToPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointXToNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointYToPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointYToNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator122 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuPointDivide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuPointDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFundamentalConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStringAlone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSizeToPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSelectAlternate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator123 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFreeTransform4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDropShadow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDropShadowSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDropShadowClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator124 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuRead_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator125 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuRead_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timReduceZoom As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator126 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuGeometric_GDIdotted As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolBunpu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAppDir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator127 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator128 As System.Windows.Forms.ToolStripSeparator

End Class
