' Declares, in one part of the partial form class, the form's menu item and separator fields as
' WithEvents members, so any method in the class can bind to their events with a Handles clause
' instead of calling AddHandler.
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend lets other code in the same assembly reach these items. Because the field is
    ''' WithEvents, assigning a new object to it moves every Handles-bound handler from the old item
    ''' to the new one, so replacing an item keeps its event wiring.
    ''' </summary>
    Friend WithEvents MenuVertexRemove_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexTrim_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexTrim_Bottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexTrim_Left As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexTrim_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexDivideByNum_Start As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexDivideByNum_End As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtractByNum_Start As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtractByNum_End As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtractByNum_Middle As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A separator carries no command of its own. Where it appears in a menu depends on where it is
    ''' added to an item collection, not on the order of these declarations.
    ''' </summary>
    Friend WithEvents ToolStripSeparator56 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexStart_Guide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexStart_GuideX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexStart_GuideY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator57 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexEnd_Guide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexEnd_GuideX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexEnd_GuideY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtend_Figure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRotate_Degree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator58 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuRotate_Mouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSlant_Horz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSlant_Vert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator59 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSlant_HorzMouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSlant_VertMouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid_Bottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid_Left As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTrapezoid_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator60 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' A Handles clause naming a field that is not declared here fails to compile. Renaming or
    ''' removing a field therefore means updating every handler that names it.
    ''' </summary>
    Friend WithEvents MenuTrapezoid_TopMouse As System.Windows.Forms.ToolStripMenuItem
End Class
