Partial Class frmFuncXYZ
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents chk3DPointColX As System.Windows.Forms.CheckBox
    Friend WithEvents txt3DPointX As MetafileComposer.XText
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents cmb3DPointX As System.Windows.Forms.ComboBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents chk3DPointX As System.Windows.Forms.CheckBox
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents col3DPointZ As MetafileComposer.ColorButton
    Friend WithEvents chk3DPointColZ As System.Windows.Forms.CheckBox
    Friend WithEvents txt3DPointZ As MetafileComposer.XText
    Friend WithEvents cmb3DPointZ As System.Windows.Forms.ComboBox
    Friend WithEvents chk3DPointZ As System.Windows.Forms.CheckBox
    Friend WithEvents col3DPointY As MetafileComposer.ColorButton
    Friend WithEvents chk3DPointColY As System.Windows.Forms.CheckBox
    Friend WithEvents txt3DPointY As MetafileComposer.XText
    Friend WithEvents cmb3DPointY As System.Windows.Forms.ComboBox
    Friend WithEvents chk3DPointY As System.Windows.Forms.CheckBox
    Friend WithEvents col3DPointX As MetafileComposer.ColorButton
    Friend WithEvents PopupMenuDemo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuX2MinusY2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMountainHole As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSinc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuHemisphere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDownHemisphere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSphere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHemisphereBottom1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHemisphereBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConeBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDoughnut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSpiralPlane As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSlantCircle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSpiral As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVortex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Menu3DLineSphere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuY2Rotator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuY2Rotator2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHypRotator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHypRotator2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtRefPower As MetafileComposer.XText
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colReflection As MetafileComposer.ColorButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdLight As System.Windows.Forms.ComboBox

End Class
