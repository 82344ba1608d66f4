' Holds part of the main form's fields: menu items, separators, a picture box and a timer, each
' declared Friend WithEvents so that any method in the assembly can reach it and methods with
' Handles clauses can receive its events, with every field staying Nothing until an instance is
' assigned.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Because the field is WithEvents, assigning a different item to it detaches the Handles-bound
    ''' handlers from the old item and attaches them to the new one.
    ''' </summary>
    Friend WithEvents MenuNewComposer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuClearPageList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuAddPageList As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Separator fields only divide neighbouring menu items visually and raise no command of their
    ''' own.
    ''' </summary>
    Friend WithEvents ToolStripSeparator135 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuPageListClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPageListAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator136 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexSwapTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexSwapBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLinePitch_Narrow15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuLinePitch_Narrow05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConvFundType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPerpendicularLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_CopyComment As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The PMenuTextAlign fields form one group: a leading separator, a parent item, the horizontal
    ''' choices, a separator, then the vertical choices and Both.
    ''' </summary>
    Friend WithEvents PMenuTextAlign_Bar As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuTextAlign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Left As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Center As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PMenuTextAlign_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Middle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Bottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMenuTextAlign_Both As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuGroup_Offset As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Events of this picture box, such as Paint or mouse events, reach handlers only through this
    ''' WithEvents field.
    ''' </summary>
    Friend WithEvents picCanvas2 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly, and it raises nothing until it is enabled.
    ''' </summary>
    Friend WithEvents timWaitCursor As System.Windows.Forms.Timer
    Friend WithEvents PopupMenuDelPageList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPageListDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCmdPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator137 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuData_FuncY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_FuncRsq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator138 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFontResize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCalcTF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFundUnify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFundLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuide_Canvas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuData_SetRange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPeriodic As System.Windows.Forms.ToolStripMenuItem
#Enable Warning IDE1006 ' 命名スタイル
End Class
