Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuConvertToLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuLock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuPointerSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTool_VertexBind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTool_VertexSeparate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTool_VertexAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTool_VertexDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexAlign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexTrim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexDivide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexDivideByNum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtractByNum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexSwap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexBindStartEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexExtend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexTrimByFigure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexMove_Free As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexMove_Vertical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexMove_Horizontal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTransform As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFlip_LeftRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFlip_UpDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuRotate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSlant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSetSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFreeTransform As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSymmetric As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDeformMode_Center As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDeformMode_LeftTop As System.Windows.Forms.ToolStripMenuItem
End Class
