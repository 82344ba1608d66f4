Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D
Imports System.Math
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '----- メニュー絶対座標系を与えるための描画（２）
    Friend WithEvents PopupMenuGeometricPen_Complex As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This ContextMenuStrip is a separate top-level menu, so its items appear only after being
    ''' added to its Items collection.
    ''' </summary>
    Friend WithEvents PopupMenuBackColor As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' WithEvents lets any method with a Handles clause on these fields receive their Click and
    ''' other events, and assigning a new object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents PopupMenuSetBackColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuBackColor_Default As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuBackColor_User As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Separators raise no commands, so these fields matter only for layout and for code that
    ''' shows, hides or reorders them.
    ''' </summary>
    Friend WithEvents ToolStripSeparator106 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator107 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexStart_ToEndX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexStart_ToEndY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator108 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuVertexEnd_ToStartX As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The name is used as it stands, so any Handles clause that refers to this item must use the
    ''' same identifier.
    ''' </summary>
    Friend WithEvents Y座標を始点のY座標に合わせるHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator109 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSpellCheck_UserDictionary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMultiPageEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator110 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAllPagePrintable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator111 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSetFontWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPasteAtGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideMove_Canvas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideMove_Window As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Like PopupMenuBackColor, this is a ContextMenuStrip rather than a menu item, so it is shown
    ''' on its own and not as part of the main menu bar.
    ''' </summary>
    Friend WithEvents PopupMenuGuideActive As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuGuideActive_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_Bottom As System.Windows.Forms.ToolStripMenuItem

End Class
