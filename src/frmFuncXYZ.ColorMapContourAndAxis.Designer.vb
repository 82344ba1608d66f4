Partial Class frmFuncXYZ
#Disable Warning BC42105 ' 関数はすべてのコード パスで値を返すとは限りません
#Disable Warning BC42105 ' 関数はすべてのコード パスで値を返すとは限りません
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents colMap_2 As MetafileComposer.ColorButton
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents colMap_1 As MetafileComposer.ColorButton
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents colMap_0 As MetafileComposer.ColorButton
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbNumColorMap As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseZ As System.Windows.Forms.CheckBox
    Friend WithEvents txtColMapMax As MetafileComposer.XText
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtColMapMin As MetafileComposer.XText
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents colMap_6 As MetafileComposer.ColorButton
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents colMap_5 As MetafileComposer.ColorButton
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents colMap_4 As MetafileComposer.ColorButton
    Friend WithEvents frameRay As System.Windows.Forms.GroupBox
    Friend WithEvents txtRayXYZ As MetafileComposer.XText
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents cmdRayVector As System.Windows.Forms.Button
    Friend WithEvents frameContour As System.Windows.Forms.GroupBox
    Friend WithEvents cmbContourFloor As System.Windows.Forms.ComboBox
    Friend WithEvents cmbContour3D As System.Windows.Forms.ComboBox
    Friend WithEvents txtContourNum As MetafileComposer.SpinButton
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents colContourColor As MetafileComposer.ColorButton
    Friend WithEvents chkContourColor As System.Windows.Forms.CheckBox
    Friend WithEvents txtContourWidth As MetafileComposer.XText
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents cmbContourStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents colContourColor2 As MetafileComposer.ColorButton
    Friend WithEvents chkContourColor2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtContourWidth2 As MetafileComposer.XText
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cmbContourStyle2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents TabStrip1 As System.Windows.Forms.TabControl
    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabAxisX As System.Windows.Forms.TabPage
    Friend WithEvents TabAxisY As System.Windows.Forms.TabPage
    Friend WithEvents TabAxisZ As System.Windows.Forms.TabPage
    Friend WithEvents Tab3DPoint As System.Windows.Forms.TabPage
    Friend WithEvents chkMainAxis As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubAxisBorder As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubAxis As System.Windows.Forms.CheckBox
    Friend WithEvents colAxisLine As MetafileComposer.ColorButton
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtAxisWidth As MetafileComposer.XText
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents chkSubAxisColor As System.Windows.Forms.CheckBox
    Friend WithEvents colSubAxisLine As MetafileComposer.ColorButton
    Friend WithEvents txtSubAxisWidth As MetafileComposer.XText
    Friend WithEvents cmbSubAxisStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkGridColor As System.Windows.Forms.CheckBox
    Friend WithEvents colGridLine As MetafileComposer.ColorButton
    Friend WithEvents txtTickWidth As MetafileComposer.XText
    Friend WithEvents cmbTickStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkTickGrid As System.Windows.Forms.CheckBox
    Friend WithEvents colBackPlane As MetafileComposer.ColorButton
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
End Class
#Enable Warning BC42105 ' 関数はすべてのコード パスで値を返すとは限りません
#Enable Warning BC42105 ' 関数はすべてのコード パスで値を返すとは限りません
