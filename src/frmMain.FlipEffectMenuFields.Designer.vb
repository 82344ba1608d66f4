Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuLineAlpha As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLineWidth_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSaveBitmap_PowerPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSaveMetafile_PowerPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExportToPowerPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuGuideHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFlipEffectToAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator130 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuFlipEffect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuFlipEffectToAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuFlipEffectParent As ContextMenuStrip
    Friend WithEvents PMenuFlipEffect_None As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_SlideIn As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_Push As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_RightWipe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_LeftWipe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_HorzWipe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_VertWipe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_BoxWipe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_CircleWipe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_HorzSplit As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_VertSplit As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_VertStripe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_HorzStripe As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_Cube As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_FallDown As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_BlackTurn As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_WhiteTurn As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_ZoomBlend As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_ZoomBlur As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_SlideBlend As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_SlideBlur As ToolStripMenuItem
    Friend WithEvents PMenuFlipEffect_AlphaBlend As ToolStripMenuItem
    Friend WithEvents MenuSetObjectName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDeviceAndPrinter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
End Class
