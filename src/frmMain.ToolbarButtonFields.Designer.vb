Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnFunc1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFunc2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPasteData As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnToolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator70 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnMoveLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator71 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnVertexBind As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnVertexDivide As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnVertexAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnVertexRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator72 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPageTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPagePrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPageNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPageLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnLineColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator73 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnFillColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBackColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator74 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTextColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator75 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnFrontMost As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBackMost As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUngroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRegroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator76 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnFlipLR As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFlipUD As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRotateR As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRotateL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator77 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnGridAlign As System.Windows.Forms.ToolStripButton
End Class
