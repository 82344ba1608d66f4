Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuPeriodicDivide As ToolStripMenuItem
    Friend WithEvents MenuGotoMaster As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator139 As ToolStripSeparator
    Friend WithEvents MenuData_Link As ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_125 As ToolStripMenuItem
    Friend WithEvents PopupMenuZoom_All As ToolStripMenuItem
    Friend WithEvents MenuFindLink As ToolStripMenuItem
    Friend WithEvents MenuGroup_Move As ToolStripMenuItem
    Friend WithEvents MenuConvertToTable As ToolStripMenuItem
    Friend WithEvents MenuData_ConfInt As ToolStripMenuItem
    Friend WithEvents MenuConfInt_0 As ToolStripMenuItem
    Friend WithEvents MenuConfInt_1 As ToolStripMenuItem
    Friend WithEvents MenuConfInt_2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents MenuLevene As ToolStripMenuItem
    Friend WithEvents MenuLevene_0 As ToolStripMenuItem
    Friend WithEvents MenuLevene_1 As ToolStripMenuItem
    Friend WithEvents PopupMenuColor As ContextMenuStrip

    Friend WithEvents MenuRGBCopy As ToolStripMenuItem
    Friend WithEvents MenuRGBPaste As ToolStripMenuItem
    Friend WithEvents MenuRGBFromAO As ToolStripMenuItem
    Friend WithEvents MenuOrder_Position As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator140 As ToolStripSeparator
    Friend WithEvents MenuCopyTextCR As ToolStripMenuItem
    Friend WithEvents MenuUColors As ToolStripMenuItem
    Friend WithEvents MenuUColorExport As ToolStripMenuItem
    Friend WithEvents MenuUColorImport As ToolStripMenuItem
    Friend WithEvents MenuGraphAxisConvert As ToolStripMenuItem
    Friend WithEvents MenuGAScale As ToolStripMenuItem
    Friend WithEvents MenuGALimitX As ToolStripMenuItem
    Friend WithEvents MenuGALimitY As ToolStripMenuItem
    Friend WithEvents MenuCombineFiles As ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_UR As ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_LL As ToolStripMenuItem
    Friend WithEvents PopupMenuGuideActive_StartEnd As ToolStripMenuItem
    Friend WithEvents MenuPolyPolygon As ToolStripMenuItem
    Friend WithEvents MenuGroupFrame As ToolStripMenuItem
    Friend WithEvents MenuGroupFrameSet As ToolStripMenuItem
    Friend WithEvents MenuGroupFrameClear As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator141 As ToolStripSeparator
    Friend WithEvents MenuUpdateAxis As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator131 As ToolStripSeparator
    Friend WithEvents MenuConfInt_4 As ToolStripMenuItem
    Friend WithEvents MenuDeleteByRange As ToolStripMenuItem
    Friend WithEvents PMenuObjectName As ToolStripMenuItem
End Class
