Partial Class frmFunc2
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで必要です。"

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkUserAxis As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCalc As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKeepLimitX As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKeepLimitY As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkExchange As System.Windows.Forms.CheckBox
    Friend WithEvents chkClosed As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdWizard As System.Windows.Forms.Button
    Friend WithEvents cmdString As System.Windows.Forms.Button
    Friend WithEvents PopupMenuWizard1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuSineWave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTriWave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuLeastSquare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuNonlinearLS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuDataSheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuWizard2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuPolygon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuStar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuStar2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFlower As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuFlower2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuSpring As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuSpiral As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTornado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuSaw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPulse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuCircles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuArcs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuSpiralCircles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEllipses As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
