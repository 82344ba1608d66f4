Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuData_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator50 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuData_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_Worksheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator51 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuData_Mapping As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_Restore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_Group As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_Ungroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_Regroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator52 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuGroup_Border As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_Separate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuGroup_Isotropic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOrder_FrontMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOrder_Front As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOrder_Back As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOrder_BackMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator54 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuOrder_BackGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOrder_Reverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConnectedObject_Prev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConnectedObject_Next As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConnectedObject_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator55 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuConnectedObject_Unify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_Front As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_NoGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_Group As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_Special As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_LineAndCurve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_Fundamental As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPointer_Func As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexAlign_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexAlign_Bottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexAlign_Left As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexAlign_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexRemove_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexRemove_Bottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexRemove_Left As System.Windows.Forms.ToolStripMenuItem
End Class
