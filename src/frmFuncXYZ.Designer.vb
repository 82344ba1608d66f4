Partial Class frmFuncXYZ
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFuncXYZ))
        Me.lblMin = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblPoints = New System.Windows.Forms.Label
        Me.lblNumLines2 = New System.Windows.Forms.Label
        Me.lblMin2 = New System.Windows.Forms.Label
        Me.lblMax2 = New System.Windows.Forms.Label
        Me.lblPoints2 = New System.Windows.Forms.Label
        Me.lblNumLines = New System.Windows.Forms.Label
        Me.lblMinT = New System.Windows.Forms.Label
        Me.lblMaxT = New System.Windows.Forms.Label
        Me.lblNumT = New System.Windows.Forms.Label
        Me.chkUseData = New System.Windows.Forms.CheckBox
        Me.cmdWorksheet = New System.Windows.Forms.Button
        Me.cmdMinMax = New System.Windows.Forms.Button
        Me.chkXAxisData = New System.Windows.Forms.CheckBox
        Me.chkYAxisData = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdWizard = New System.Windows.Forms.Button
        Me.lblXFunc = New System.Windows.Forms.Label
        Me.optDataType_0 = New System.Windows.Forms.RadioButton
        Me.optDataType_1 = New System.Windows.Forms.RadioButton
        Me.optDataType_2 = New System.Windows.Forms.RadioButton
        Me.cmbPlotStyle = New System.Windows.Forms.ComboBox
        Me.framePlot = New System.Windows.Forms.GroupBox
        Me.colLineColor = New MetafileComposer.ColorButton
        Me.chkLineColor = New System.Windows.Forms.CheckBox
        Me.txtLineWidth = New MetafileComposer.XText
        Me.lblLineWidth = New System.Windows.Forms.Label
        Me.cmbLineStyle = New System.Windows.Forms.ComboBox
        Me.lblLineStyle = New System.Windows.Forms.Label
        Me.frameFace = New System.Windows.Forms.GroupBox
        Me.colFillColor = New MetafileComposer.ColorButton
        Me.chkFillColor = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkUserAxis = New System.Windows.Forms.CheckBox
        Me.chkUseXY = New System.Windows.Forms.CheckBox
        Me.chkIgnoreX = New System.Windows.Forms.CheckBox
        Me.chkIgnoreY = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.frameColorMap = New System.Windows.Forms.GroupBox
        Me.chkUseZ = New System.Windows.Forms.CheckBox
        Me.txtColMapMax = New MetafileComposer.XText
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtColMapMin = New MetafileComposer.XText
        Me.Label26 = New System.Windows.Forms.Label
        Me.colMap_6 = New MetafileComposer.ColorButton
        Me.Label25 = New System.Windows.Forms.Label
        Me.colMap_5 = New MetafileComposer.ColorButton
        Me.Label24 = New System.Windows.Forms.Label
        Me.colMap_4 = New MetafileComposer.ColorButton
        Me.Label23 = New System.Windows.Forms.Label
        Me.cmdColorMap = New System.Windows.Forms.Button
        Me.colMap_3 = New MetafileComposer.ColorButton
        Me.Label22 = New System.Windows.Forms.Label
        Me.colMap_2 = New MetafileComposer.ColorButton
        Me.Label21 = New System.Windows.Forms.Label
        Me.colMap_1 = New MetafileComposer.ColorButton
        Me.Label20 = New System.Windows.Forms.Label
        Me.colMap_0 = New MetafileComposer.ColorButton
        Me.Label19 = New System.Windows.Forms.Label
        Me.cmbNumColorMap = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.frameRay = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAmbient = New MetafileComposer.XText
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdLight = New System.Windows.Forms.ComboBox
        Me.colReflection = New MetafileComposer.ColorButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRefPower = New MetafileComposer.XText
        Me.cmdRayVector = New System.Windows.Forms.Button
        Me.txtRayXYZ = New MetafileComposer.XText
        Me.Label28 = New System.Windows.Forms.Label
        Me.frameContour = New System.Windows.Forms.GroupBox
        Me.colContourColor2 = New MetafileComposer.ColorButton
        Me.chkContourColor2 = New System.Windows.Forms.CheckBox
        Me.txtContourWidth2 = New MetafileComposer.XText
        Me.Label35 = New System.Windows.Forms.Label
        Me.cmbContourStyle2 = New System.Windows.Forms.ComboBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.colContourColor = New MetafileComposer.ColorButton
        Me.chkContourColor = New System.Windows.Forms.CheckBox
        Me.txtContourWidth = New MetafileComposer.XText
        Me.Label33 = New System.Windows.Forms.Label
        Me.cmbContourStyle = New System.Windows.Forms.ComboBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.cmbContourFloor = New System.Windows.Forms.ComboBox
        Me.cmbContour3D = New System.Windows.Forms.ComboBox
        Me.txtContourNum = New MetafileComposer.SpinButton
        Me.Label31 = New System.Windows.Forms.Label
        Me.TabStrip1 = New System.Windows.Forms.TabControl
        Me.TabGeneral = New System.Windows.Forms.TabPage
        Me.colBackPlane = New MetafileComposer.ColorButton
        Me.Label40 = New System.Windows.Forms.Label
        Me.chkGridColor = New System.Windows.Forms.CheckBox
        Me.colGridLine = New MetafileComposer.ColorButton
        Me.txtTickWidth = New MetafileComposer.XText
        Me.cmbTickStyle = New System.Windows.Forms.ComboBox
        Me.chkTickGrid = New System.Windows.Forms.CheckBox
        Me.chkSubAxisColor = New System.Windows.Forms.CheckBox
        Me.colSubAxisLine = New MetafileComposer.ColorButton
        Me.txtSubAxisWidth = New MetafileComposer.XText
        Me.cmbSubAxisStyle = New System.Windows.Forms.ComboBox
        Me.chkSubAxisBorder = New System.Windows.Forms.CheckBox
        Me.chkSubAxis = New System.Windows.Forms.CheckBox
        Me.colAxisLine = New MetafileComposer.ColorButton
        Me.Label39 = New System.Windows.Forms.Label
        Me.txtAxisWidth = New MetafileComposer.XText
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.chkMainAxis = New System.Windows.Forms.CheckBox
        Me.TabAxisX = New System.Windows.Forms.TabPage
        Me.cmbStrFmtX = New System.Windows.Forms.ComboBox
        Me.cmbStrVAlignX = New System.Windows.Forms.ComboBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.cmbStrHAlignX = New System.Windows.Forms.ComboBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.Label50 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.chkTickStrX = New System.Windows.Forms.CheckBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.txtStrVPosX = New MetafileComposer.SpinButton
        Me.txtStrHPosX = New MetafileComposer.SpinButton
        Me.txtTickSpaceX = New MetafileComposer.SpinButton
        Me.txtSmTickLenX = New MetafileComposer.SpinButton
        Me.txtSmTickX = New MetafileComposer.XText
        Me.txtTickLenX = New MetafileComposer.SpinButton
        Me.txtTickX = New MetafileComposer.XText
        Me.txtOrgX = New MetafileComposer.XText
        Me.txtLimX2 = New MetafileComposer.XText
        Me.txtLimX1 = New MetafileComposer.XText
        Me.TabAxisY = New System.Windows.Forms.TabPage
        Me.cmbStrFmtY = New System.Windows.Forms.ComboBox
        Me.cmbStrVAlignY = New System.Windows.Forms.ComboBox
        Me.Label53 = New System.Windows.Forms.Label
        Me.cmbStrHAlignY = New System.Windows.Forms.ComboBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.Label55 = New System.Windows.Forms.Label
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.chkTickStrY = New System.Windows.Forms.CheckBox
        Me.Label58 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.Label61 = New System.Windows.Forms.Label
        Me.Label62 = New System.Windows.Forms.Label
        Me.Label63 = New System.Windows.Forms.Label
        Me.Label64 = New System.Windows.Forms.Label
        Me.txtStrVPosY = New MetafileComposer.SpinButton
        Me.txtStrHPosY = New MetafileComposer.SpinButton
        Me.txtTickSpaceY = New MetafileComposer.SpinButton
        Me.txtSmTickLenY = New MetafileComposer.SpinButton
        Me.txtSmTickY = New MetafileComposer.XText
        Me.txtTickLenY = New MetafileComposer.SpinButton
        Me.txtTickY = New MetafileComposer.XText
        Me.txtOrgY = New MetafileComposer.XText
        Me.txtLimY2 = New MetafileComposer.XText
        Me.txtLimY1 = New MetafileComposer.XText
        Me.TabAxisZ = New System.Windows.Forms.TabPage
        Me.cmbStrFmtZ = New System.Windows.Forms.ComboBox
        Me.cmbStrVAlignZ = New System.Windows.Forms.ComboBox
        Me.Label65 = New System.Windows.Forms.Label
        Me.cmbStrHAlignZ = New System.Windows.Forms.ComboBox
        Me.Label66 = New System.Windows.Forms.Label
        Me.Label67 = New System.Windows.Forms.Label
        Me.Label68 = New System.Windows.Forms.Label
        Me.Label69 = New System.Windows.Forms.Label
        Me.chkTickStrZ = New System.Windows.Forms.CheckBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.Label71 = New System.Windows.Forms.Label
        Me.Label72 = New System.Windows.Forms.Label
        Me.Label73 = New System.Windows.Forms.Label
        Me.Label74 = New System.Windows.Forms.Label
        Me.Label75 = New System.Windows.Forms.Label
        Me.Label76 = New System.Windows.Forms.Label
        Me.txtStrVPosZ = New MetafileComposer.SpinButton
        Me.txtStrHPosZ = New MetafileComposer.SpinButton
        Me.txtTickSpaceZ = New MetafileComposer.SpinButton
        Me.txtSmTickLenZ = New MetafileComposer.SpinButton
        Me.txtSmTickZ = New MetafileComposer.XText
        Me.txtTickLenZ = New MetafileComposer.SpinButton
        Me.txtTickZ = New MetafileComposer.XText
        Me.txtOrgZ = New MetafileComposer.XText
        Me.txtLimZ2 = New MetafileComposer.XText
        Me.txtLimZ1 = New MetafileComposer.XText
        Me.Tab3DPoint = New System.Windows.Forms.TabPage
        Me.Label80 = New System.Windows.Forms.Label
        Me.chk3DPointColZ = New System.Windows.Forms.CheckBox
        Me.cmb3DPointZ = New System.Windows.Forms.ComboBox
        Me.chk3DPointZ = New System.Windows.Forms.CheckBox
        Me.chk3DPointColY = New System.Windows.Forms.CheckBox
        Me.cmb3DPointY = New System.Windows.Forms.ComboBox
        Me.chk3DPointY = New System.Windows.Forms.CheckBox
        Me.Label79 = New System.Windows.Forms.Label
        Me.chk3DPointColX = New System.Windows.Forms.CheckBox
        Me.Label78 = New System.Windows.Forms.Label
        Me.cmb3DPointX = New System.Windows.Forms.ComboBox
        Me.Label77 = New System.Windows.Forms.Label
        Me.chk3DPointX = New System.Windows.Forms.CheckBox
        Me.col3DPointZ = New MetafileComposer.ColorButton
        Me.txt3DPointZ = New MetafileComposer.XText
        Me.col3DPointY = New MetafileComposer.ColorButton
        Me.txt3DPointY = New MetafileComposer.XText
        Me.col3DPointX = New MetafileComposer.ColorButton
        Me.txt3DPointX = New MetafileComposer.XText
        Me.TabBoundZ = New System.Windows.Forms.TabPage
        Me.txtUBoundZ = New MetafileComposer.XText
        Me.chkUBoundZ = New System.Windows.Forms.CheckBox
        Me.chkLBoundZ = New System.Windows.Forms.CheckBox
        Me.txtLBoundZ = New MetafileComposer.XText
        Me.PopupMenuDemo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuX2MinusY2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRide = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuBell = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuMountainHole = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSinc = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuWave = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuHemisphere = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDownHemisphere = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSphere = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHemisphereBottom1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHemisphereBottom = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCone = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuConeBottom = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDoughnut = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuY2Rotator = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuY2Rotator2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHypRotator = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHypRotator2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSpiralPlane = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSlantCircle = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuSpiral = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuVortex = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu3DLineSphere = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu3DLinePlane = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu3DLineDisk = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuXZLine = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblZoom = New System.Windows.Forms.Label
        Me.txtZoom = New MetafileComposer.SpinButton
        Me.txtElevation = New MetafileComposer.SpinButton
        Me.txtAzimuth = New MetafileComposer.SpinButton
        Me.txtXFunc = New MetafileComposer.XText
        Me.txtNumT = New MetafileComposer.XText
        Me.txtMaxT = New MetafileComposer.XText
        Me.txtMinT = New MetafileComposer.XText
        Me.txtNumLines = New MetafileComposer.XText
        Me.txtPoints2 = New MetafileComposer.XText
        Me.txtMax2 = New MetafileComposer.XText
        Me.txtMin2 = New MetafileComposer.XText
        Me.txtNumLines2 = New MetafileComposer.XText
        Me.txtPoints = New MetafileComposer.XText
        Me.txtMax = New MetafileComposer.XText
        Me.txtMin = New MetafileComposer.XText
        Me.framePlot.SuspendLayout()
        Me.frameFace.SuspendLayout()
        Me.frameColorMap.SuspendLayout()
        Me.frameRay.SuspendLayout()
        Me.frameContour.SuspendLayout()
        Me.TabStrip1.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.TabAxisX.SuspendLayout()
        Me.TabAxisY.SuspendLayout()
        Me.TabAxisZ.SuspendLayout()
        Me.Tab3DPoint.SuspendLayout()
        Me.TabBoundZ.SuspendLayout()
        Me.PopupMenuDemo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(8, 12)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(68, 13)
        Me.lblMin.TabIndex = 0
        Me.lblMin.Text = "Xの最小値:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Xの最大値:"
        '
        'lblPoints
        '
        Me.lblPoints.AutoSize = True
        Me.lblPoints.Location = New System.Drawing.Point(8, 60)
        Me.lblPoints.Name = "lblPoints"
        Me.lblPoints.Size = New System.Drawing.Size(70, 13)
        Me.lblPoints.TabIndex = 4
        Me.lblPoints.Text = "X描画点数:"
        '
        'lblNumLines2
        '
        Me.lblNumLines2.AutoSize = True
        Me.lblNumLines2.Location = New System.Drawing.Point(8, 84)
        Me.lblNumLines2.Name = "lblNumLines2"
        Me.lblNumLines2.Size = New System.Drawing.Size(68, 13)
        Me.lblNumLines2.TabIndex = 6
        Me.lblNumLines2.Text = "Xメッシュ数:"
        '
        'lblMin2
        '
        Me.lblMin2.AutoSize = True
        Me.lblMin2.Location = New System.Drawing.Point(184, 12)
        Me.lblMin2.Name = "lblMin2"
        Me.lblMin2.Size = New System.Drawing.Size(68, 13)
        Me.lblMin2.TabIndex = 8
        Me.lblMin2.Text = "Yの最小値:"
        '
        'lblMax2
        '
        Me.lblMax2.AutoSize = True
        Me.lblMax2.Location = New System.Drawing.Point(184, 36)
        Me.lblMax2.Name = "lblMax2"
        Me.lblMax2.Size = New System.Drawing.Size(68, 13)
        Me.lblMax2.TabIndex = 10
        Me.lblMax2.Text = "Yの最大値:"
        '
        'lblPoints2
        '
        Me.lblPoints2.AutoSize = True
        Me.lblPoints2.Location = New System.Drawing.Point(184, 60)
        Me.lblPoints2.Name = "lblPoints2"
        Me.lblPoints2.Size = New System.Drawing.Size(70, 13)
        Me.lblPoints2.TabIndex = 12
        Me.lblPoints2.Text = "Y描画点数:"
        '
        'lblNumLines
        '
        Me.lblNumLines.AutoSize = True
        Me.lblNumLines.Location = New System.Drawing.Point(184, 84)
        Me.lblNumLines.Name = "lblNumLines"
        Me.lblNumLines.Size = New System.Drawing.Size(68, 13)
        Me.lblNumLines.TabIndex = 14
        Me.lblNumLines.Text = "Yメッシュ数:"
        '
        'lblMinT
        '
        Me.lblMinT.AutoSize = True
        Me.lblMinT.Location = New System.Drawing.Point(360, 12)
        Me.lblMinT.Name = "lblMinT"
        Me.lblMinT.Size = New System.Drawing.Size(68, 13)
        Me.lblMinT.TabIndex = 16
        Me.lblMinT.Text = "Tの最小値:"
        '
        'lblMaxT
        '
        Me.lblMaxT.AutoSize = True
        Me.lblMaxT.Location = New System.Drawing.Point(360, 36)
        Me.lblMaxT.Name = "lblMaxT"
        Me.lblMaxT.Size = New System.Drawing.Size(68, 13)
        Me.lblMaxT.TabIndex = 18
        Me.lblMaxT.Text = "Tの最大値:"
        '
        'lblNumT
        '
        Me.lblNumT.AutoSize = True
        Me.lblNumT.Location = New System.Drawing.Point(360, 60)
        Me.lblNumT.Name = "lblNumT"
        Me.lblNumT.Size = New System.Drawing.Size(70, 13)
        Me.lblNumT.TabIndex = 20
        Me.lblNumT.Text = "T描画点数:"
        '
        'chkUseData
        '
        Me.chkUseData.AutoSize = True
        Me.chkUseData.Location = New System.Drawing.Point(364, 84)
        Me.chkUseData.Name = "chkUseData"
        Me.chkUseData.Size = New System.Drawing.Size(162, 17)
        Me.chkUseData.TabIndex = 22
        Me.chkUseData.Text = "読み込んだデータをプロット"
        Me.chkUseData.UseVisualStyleBackColor = True
        '
        'cmdWorksheet
        '
        Me.cmdWorksheet.Location = New System.Drawing.Point(536, 8)
        Me.cmdWorksheet.Name = "cmdWorksheet"
        Me.cmdWorksheet.Size = New System.Drawing.Size(100, 24)
        Me.cmdWorksheet.TabIndex = 23
        Me.cmdWorksheet.Text = "データシート"
        Me.cmdWorksheet.UseVisualStyleBackColor = True
        '
        'cmdMinMax
        '
        Me.cmdMinMax.Location = New System.Drawing.Point(536, 32)
        Me.cmdMinMax.Name = "cmdMinMax"
        Me.cmdMinMax.Size = New System.Drawing.Size(100, 24)
        Me.cmdMinMax.TabIndex = 24
        Me.cmdMinMax.Text = "最大・最小"
        Me.cmdMinMax.UseVisualStyleBackColor = True
        '
        'chkXAxisData
        '
        Me.chkXAxisData.AutoSize = True
        Me.chkXAxisData.Location = New System.Drawing.Point(536, 60)
        Me.chkXAxisData.Name = "chkXAxisData"
        Me.chkXAxisData.Size = New System.Drawing.Size(93, 17)
        Me.chkXAxisData.TabIndex = 25
        Me.chkXAxisData.Text = "1行目⇒X軸"
        Me.chkXAxisData.UseVisualStyleBackColor = True
        '
        'chkYAxisData
        '
        Me.chkYAxisData.AutoSize = True
        Me.chkYAxisData.Location = New System.Drawing.Point(536, 84)
        Me.chkYAxisData.Name = "chkYAxisData"
        Me.chkYAxisData.Size = New System.Drawing.Size(93, 17)
        Me.chkYAxisData.TabIndex = 26
        Me.chkYAxisData.Text = "1列目⇒Y軸"
        Me.chkYAxisData.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(644, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 27
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(644, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(644, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 29
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdWizard
        '
        Me.cmdWizard.Location = New System.Drawing.Point(644, 86)
        Me.cmdWizard.Name = "cmdWizard"
        Me.cmdWizard.Size = New System.Drawing.Size(100, 24)
        Me.cmdWizard.TabIndex = 30
        Me.cmdWizard.Text = "ウィザード"
        Me.cmdWizard.UseVisualStyleBackColor = True
        '
        'lblXFunc
        '
        Me.lblXFunc.AutoSize = True
        Me.lblXFunc.Location = New System.Drawing.Point(8, 108)
        Me.lblXFunc.Name = "lblXFunc"
        Me.lblXFunc.Size = New System.Drawing.Size(36, 13)
        Me.lblXFunc.TabIndex = 31
        Me.lblXFunc.Text = "関数:"
        '
        'optDataType_0
        '
        Me.optDataType_0.AutoSize = True
        Me.optDataType_0.Checked = True
        Me.optDataType_0.Location = New System.Drawing.Point(12, 136)
        Me.optDataType_0.Name = "optDataType_0"
        Me.optDataType_0.Size = New System.Drawing.Size(173, 17)
        Me.optDataType_0.TabIndex = 33
        Me.optDataType_0.TabStop = True
        Me.optDataType_0.Text = "XYに対するZの値(面)を描画"
        Me.optDataType_0.UseVisualStyleBackColor = True
        '
        'optDataType_1
        '
        Me.optDataType_1.AutoSize = True
        Me.optDataType_1.Location = New System.Drawing.Point(12, 156)
        Me.optDataType_1.Name = "optDataType_1"
        Me.optDataType_1.Size = New System.Drawing.Size(159, 17)
        Me.optDataType_1.TabIndex = 34
        Me.optDataType_1.Text = "XYZの値(3Dライン)を描画"
        Me.optDataType_1.UseVisualStyleBackColor = True
        '
        'optDataType_2
        '
        Me.optDataType_2.AutoSize = True
        Me.optDataType_2.Location = New System.Drawing.Point(12, 176)
        Me.optDataType_2.Name = "optDataType_2"
        Me.optDataType_2.Size = New System.Drawing.Size(170, 17)
        Me.optDataType_2.TabIndex = 35
        Me.optDataType_2.Text = "XYZの値(3Dポイント)を描画"
        Me.optDataType_2.UseVisualStyleBackColor = True
        '
        'cmbPlotStyle
        '
        Me.cmbPlotStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlotStyle.FormattingEnabled = True
        Me.cmbPlotStyle.Location = New System.Drawing.Point(8, 200)
        Me.cmbPlotStyle.Name = "cmbPlotStyle"
        Me.cmbPlotStyle.Size = New System.Drawing.Size(164, 21)
        Me.cmbPlotStyle.TabIndex = 36
        '
        'framePlot
        '
        Me.framePlot.Controls.Add(Me.colLineColor)
        Me.framePlot.Controls.Add(Me.chkLineColor)
        Me.framePlot.Controls.Add(Me.txtLineWidth)
        Me.framePlot.Controls.Add(Me.lblLineWidth)
        Me.framePlot.Controls.Add(Me.cmbLineStyle)
        Me.framePlot.Controls.Add(Me.lblLineStyle)
        Me.framePlot.Location = New System.Drawing.Point(8, 228)
        Me.framePlot.Name = "framePlot"
        Me.framePlot.Size = New System.Drawing.Size(164, 92)
        Me.framePlot.TabIndex = 37
        Me.framePlot.TabStop = False
        Me.framePlot.Text = "3Dプロットの描画線:"
        '
        'colLineColor
        '
        Me.colLineColor.Color = 0
        Me.colLineColor.Color2 = 0
        Me.colLineColor.DefaultColor = System.Drawing.Color.Black
        Me.colLineColor.DisableTransparent = False
        Me.colLineColor.Location = New System.Drawing.Point(76, 64)
        Me.colLineColor.Name = "colLineColor"
        Me.colLineColor.Size = New System.Drawing.Size(80, 21)
        Me.colLineColor.TabIndex = 5
        Me.colLineColor.ToolTipString = ""
        Me.colLineColor.Transparent = False
        '
        'chkLineColor
        '
        Me.chkLineColor.AutoSize = True
        Me.chkLineColor.Checked = True
        Me.chkLineColor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLineColor.Location = New System.Drawing.Point(8, 68)
        Me.chkLineColor.Name = "chkLineColor"
        Me.chkLineColor.Size = New System.Drawing.Size(65, 17)
        Me.chkLineColor.TabIndex = 4
        Me.chkLineColor.Text = "色固定"
        Me.chkLineColor.UseVisualStyleBackColor = True
        '
        'txtLineWidth
        '
        Me.txtLineWidth.DisableAutoSelect = False
        Me.txtLineWidth.DisableF2Edit = False
        Me.txtLineWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLineWidth.HandleReturn = False
        Me.txtLineWidth.Location = New System.Drawing.Point(76, 40)
        Me.txtLineWidth.Name = "txtLineWidth"
        Me.txtLineWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtLineWidth.TabIndex = 3
        Me.txtLineWidth.Text = "1"
        '
        'lblLineWidth
        '
        Me.lblLineWidth.AutoSize = True
        Me.lblLineWidth.Location = New System.Drawing.Point(8, 44)
        Me.lblLineWidth.Name = "lblLineWidth"
        Me.lblLineWidth.Size = New System.Drawing.Size(56, 13)
        Me.lblLineWidth.TabIndex = 2
        Me.lblLineWidth.Text = "線の太さ:"
        '
        'cmbLineStyle
        '
        Me.cmbLineStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineStyle.FormattingEnabled = True
        Me.cmbLineStyle.Location = New System.Drawing.Point(76, 16)
        Me.cmbLineStyle.Name = "cmbLineStyle"
        Me.cmbLineStyle.Size = New System.Drawing.Size(80, 21)
        Me.cmbLineStyle.TabIndex = 1
        '
        'lblLineStyle
        '
        Me.lblLineStyle.AutoSize = True
        Me.lblLineStyle.Location = New System.Drawing.Point(8, 20)
        Me.lblLineStyle.Name = "lblLineStyle"
        Me.lblLineStyle.Size = New System.Drawing.Size(60, 13)
        Me.lblLineStyle.TabIndex = 0
        Me.lblLineStyle.Text = "線の種類:"
        '
        'frameFace
        '
        Me.frameFace.Controls.Add(Me.colFillColor)
        Me.frameFace.Controls.Add(Me.chkFillColor)
        Me.frameFace.Location = New System.Drawing.Point(8, 328)
        Me.frameFace.Name = "frameFace"
        Me.frameFace.Size = New System.Drawing.Size(164, 44)
        Me.frameFace.TabIndex = 38
        Me.frameFace.TabStop = False
        Me.frameFace.Text = "3Dプロットの描画面:"
        '
        'colFillColor
        '
        Me.colFillColor.Color = 16777215
        Me.colFillColor.Color2 = 16777215
        Me.colFillColor.DefaultColor = System.Drawing.Color.White
        Me.colFillColor.DisableTransparent = False
        Me.colFillColor.Location = New System.Drawing.Point(76, 16)
        Me.colFillColor.Name = "colFillColor"
        Me.colFillColor.Size = New System.Drawing.Size(80, 21)
        Me.colFillColor.TabIndex = 1
        Me.colFillColor.ToolTipString = ""
        Me.colFillColor.Transparent = False
        '
        'chkFillColor
        '
        Me.chkFillColor.AutoSize = True
        Me.chkFillColor.Location = New System.Drawing.Point(8, 20)
        Me.chkFillColor.Name = "chkFillColor"
        Me.chkFillColor.Size = New System.Drawing.Size(65, 17)
        Me.chkFillColor.TabIndex = 0
        Me.chkFillColor.Text = "色固定"
        Me.chkFillColor.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 380)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 13)
        Me.Label15.TabIndex = 39
        Me.Label15.Text = "座標軸:"
        '
        'chkUserAxis
        '
        Me.chkUserAxis.AutoSize = True
        Me.chkUserAxis.Checked = True
        Me.chkUserAxis.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUserAxis.Location = New System.Drawing.Point(12, 400)
        Me.chkUserAxis.Name = "chkUserAxis"
        Me.chkUserAxis.Size = New System.Drawing.Size(96, 17)
        Me.chkUserAxis.TabIndex = 40
        Me.chkUserAxis.Text = "座標軸を使う"
        Me.chkUserAxis.UseVisualStyleBackColor = True
        '
        'chkUseXY
        '
        Me.chkUseXY.AutoSize = True
        Me.chkUseXY.Checked = True
        Me.chkUseXY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseXY.Location = New System.Drawing.Point(12, 420)
        Me.chkUseXY.Name = "chkUseXY"
        Me.chkUseXY.Size = New System.Drawing.Size(183, 17)
        Me.chkUseXY.TabIndex = 41
        Me.chkUseXY.Text = "XY軸の範囲を変数に合わせる"
        Me.chkUseXY.UseVisualStyleBackColor = True
        '
        'chkIgnoreX
        '
        Me.chkIgnoreX.AutoSize = True
        Me.chkIgnoreX.Location = New System.Drawing.Point(12, 440)
        Me.chkIgnoreX.Name = "chkIgnoreX"
        Me.chkIgnoreX.Size = New System.Drawing.Size(173, 17)
        Me.chkIgnoreX.TabIndex = 42
        Me.chkIgnoreX.Text = "X座標を無視して高さを計算"
        Me.chkIgnoreX.UseVisualStyleBackColor = True
        '
        'chkIgnoreY
        '
        Me.chkIgnoreY.AutoSize = True
        Me.chkIgnoreY.Location = New System.Drawing.Point(12, 460)
        Me.chkIgnoreY.Name = "chkIgnoreY"
        Me.chkIgnoreY.Size = New System.Drawing.Size(173, 17)
        Me.chkIgnoreY.TabIndex = 43
        Me.chkIgnoreY.Text = "Y座標を無視して高さを計算"
        Me.chkIgnoreY.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 484)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 13)
        Me.Label16.TabIndex = 44
        Me.Label16.Text = "水平回転:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 508)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(62, 13)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "垂直回転:"
        '
        'frameColorMap
        '
        Me.frameColorMap.Controls.Add(Me.chkUseZ)
        Me.frameColorMap.Controls.Add(Me.txtColMapMax)
        Me.frameColorMap.Controls.Add(Me.Label27)
        Me.frameColorMap.Controls.Add(Me.txtColMapMin)
        Me.frameColorMap.Controls.Add(Me.Label26)
        Me.frameColorMap.Controls.Add(Me.colMap_6)
        Me.frameColorMap.Controls.Add(Me.Label25)
        Me.frameColorMap.Controls.Add(Me.colMap_5)
        Me.frameColorMap.Controls.Add(Me.Label24)
        Me.frameColorMap.Controls.Add(Me.colMap_4)
        Me.frameColorMap.Controls.Add(Me.Label23)
        Me.frameColorMap.Controls.Add(Me.cmdColorMap)
        Me.frameColorMap.Controls.Add(Me.colMap_3)
        Me.frameColorMap.Controls.Add(Me.Label22)
        Me.frameColorMap.Controls.Add(Me.colMap_2)
        Me.frameColorMap.Controls.Add(Me.Label21)
        Me.frameColorMap.Controls.Add(Me.colMap_1)
        Me.frameColorMap.Controls.Add(Me.Label20)
        Me.frameColorMap.Controls.Add(Me.colMap_0)
        Me.frameColorMap.Controls.Add(Me.Label19)
        Me.frameColorMap.Controls.Add(Me.cmbNumColorMap)
        Me.frameColorMap.Controls.Add(Me.Label18)
        Me.frameColorMap.Location = New System.Drawing.Point(200, 132)
        Me.frameColorMap.Name = "frameColorMap"
        Me.frameColorMap.Size = New System.Drawing.Size(168, 220)
        Me.frameColorMap.TabIndex = 48
        Me.frameColorMap.TabStop = False
        Me.frameColorMap.Text = "カラーマップ:"
        '
        'chkUseZ
        '
        Me.chkUseZ.AutoSize = True
        Me.chkUseZ.Checked = True
        Me.chkUseZ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseZ.Location = New System.Drawing.Point(12, 196)
        Me.chkUseZ.Name = "chkUseZ"
        Me.chkUseZ.Size = New System.Drawing.Size(132, 17)
        Me.chkUseZ.TabIndex = 21
        Me.chkUseZ.Text = "Z軸の設定値を適用"
        Me.chkUseZ.UseVisualStyleBackColor = True
        '
        'txtColMapMax
        '
        Me.txtColMapMax.DisableAutoSelect = False
        Me.txtColMapMax.DisableF2Edit = False
        Me.txtColMapMax.Enabled = False
        Me.txtColMapMax.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtColMapMax.HandleReturn = False
        Me.txtColMapMax.Location = New System.Drawing.Point(84, 168)
        Me.txtColMapMax.Name = "txtColMapMax"
        Me.txtColMapMax.Size = New System.Drawing.Size(76, 20)
        Me.txtColMapMax.TabIndex = 20
        Me.txtColMapMax.Text = "-9"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(8, 172)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(49, 13)
        Me.Label27.TabIndex = 19
        Me.Label27.Text = "最大値:"
        '
        'txtColMapMin
        '
        Me.txtColMapMin.DisableAutoSelect = False
        Me.txtColMapMin.DisableF2Edit = False
        Me.txtColMapMin.Enabled = False
        Me.txtColMapMin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtColMapMin.HandleReturn = False
        Me.txtColMapMin.Location = New System.Drawing.Point(84, 144)
        Me.txtColMapMin.Name = "txtColMapMin"
        Me.txtColMapMin.Size = New System.Drawing.Size(76, 20)
        Me.txtColMapMin.TabIndex = 18
        Me.txtColMapMin.Text = "-9"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(8, 148)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(49, 13)
        Me.Label26.TabIndex = 17
        Me.Label26.Text = "最小値:"
        '
        'colMap_6
        '
        Me.colMap_6.Color = 8388608
        Me.colMap_6.Color2 = 8388608
        Me.colMap_6.DefaultColor = System.Drawing.Color.Navy
        Me.colMap_6.DisableTransparent = False
        Me.colMap_6.Location = New System.Drawing.Point(112, 116)
        Me.colMap_6.Name = "colMap_6"
        Me.colMap_6.Size = New System.Drawing.Size(48, 21)
        Me.colMap_6.TabIndex = 16
        Me.colMap_6.ToolTipString = ""
        Me.colMap_6.Transparent = False
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(92, 120)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(14, 13)
        Me.Label25.TabIndex = 15
        Me.Label25.Text = "7"
        '
        'colMap_5
        '
        Me.colMap_5.Color = 16711680
        Me.colMap_5.Color2 = 16711680
        Me.colMap_5.DefaultColor = System.Drawing.Color.Blue
        Me.colMap_5.DisableTransparent = False
        Me.colMap_5.Location = New System.Drawing.Point(112, 92)
        Me.colMap_5.Name = "colMap_5"
        Me.colMap_5.Size = New System.Drawing.Size(48, 21)
        Me.colMap_5.TabIndex = 14
        Me.colMap_5.ToolTipString = ""
        Me.colMap_5.Transparent = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(92, 96)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(14, 13)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = "6"
        '
        'colMap_4
        '
        Me.colMap_4.Color = 16776960
        Me.colMap_4.Color2 = 16776960
        Me.colMap_4.DefaultColor = System.Drawing.Color.Aqua
        Me.colMap_4.DisableTransparent = False
        Me.colMap_4.Location = New System.Drawing.Point(112, 68)
        Me.colMap_4.Name = "colMap_4"
        Me.colMap_4.Size = New System.Drawing.Size(48, 21)
        Me.colMap_4.TabIndex = 12
        Me.colMap_4.ToolTipString = ""
        Me.colMap_4.Transparent = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(92, 72)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(14, 13)
        Me.Label23.TabIndex = 11
        Me.Label23.Text = "5"
        '
        'cmdColorMap
        '
        Me.cmdColorMap.Location = New System.Drawing.Point(88, 40)
        Me.cmdColorMap.Name = "cmdColorMap"
        Me.cmdColorMap.Size = New System.Drawing.Size(72, 24)
        Me.cmdColorMap.TabIndex = 10
        Me.cmdColorMap.Text = "規定値..."
        Me.cmdColorMap.UseVisualStyleBackColor = True
        '
        'colMap_3
        '
        Me.colMap_3.Color = 65280
        Me.colMap_3.Color2 = 65280
        Me.colMap_3.DefaultColor = System.Drawing.Color.Lime
        Me.colMap_3.DisableTransparent = False
        Me.colMap_3.Location = New System.Drawing.Point(32, 116)
        Me.colMap_3.Name = "colMap_3"
        Me.colMap_3.Size = New System.Drawing.Size(48, 21)
        Me.colMap_3.TabIndex = 9
        Me.colMap_3.ToolTipString = ""
        Me.colMap_3.Transparent = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 120)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(14, 13)
        Me.Label22.TabIndex = 8
        Me.Label22.Text = "4"
        '
        'colMap_2
        '
        Me.colMap_2.Color = 65535
        Me.colMap_2.Color2 = 65535
        Me.colMap_2.DefaultColor = System.Drawing.Color.Yellow
        Me.colMap_2.DisableTransparent = False
        Me.colMap_2.Location = New System.Drawing.Point(32, 92)
        Me.colMap_2.Name = "colMap_2"
        Me.colMap_2.Size = New System.Drawing.Size(48, 21)
        Me.colMap_2.TabIndex = 7
        Me.colMap_2.ToolTipString = ""
        Me.colMap_2.Transparent = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(12, 96)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(14, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "3"
        '
        'colMap_1
        '
        Me.colMap_1.Color = 255
        Me.colMap_1.Color2 = 255
        Me.colMap_1.DefaultColor = System.Drawing.Color.Red
        Me.colMap_1.DisableTransparent = False
        Me.colMap_1.Location = New System.Drawing.Point(32, 68)
        Me.colMap_1.Name = "colMap_1"
        Me.colMap_1.Size = New System.Drawing.Size(48, 21)
        Me.colMap_1.TabIndex = 5
        Me.colMap_1.ToolTipString = ""
        Me.colMap_1.Transparent = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 72)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(14, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "2"
        '
        'colMap_0
        '
        Me.colMap_0.Color = 128
        Me.colMap_0.Color2 = 128
        Me.colMap_0.DefaultColor = System.Drawing.Color.Maroon
        Me.colMap_0.DisableTransparent = False
        Me.colMap_0.Location = New System.Drawing.Point(32, 44)
        Me.colMap_0.Name = "colMap_0"
        Me.colMap_0.Size = New System.Drawing.Size(48, 21)
        Me.colMap_0.TabIndex = 3
        Me.colMap_0.ToolTipString = ""
        Me.colMap_0.Transparent = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 48)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(14, 13)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "1"
        '
        'cmbNumColorMap
        '
        Me.cmbNumColorMap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNumColorMap.FormattingEnabled = True
        Me.cmbNumColorMap.Location = New System.Drawing.Point(100, 16)
        Me.cmbNumColorMap.Name = "cmbNumColorMap"
        Me.cmbNumColorMap.Size = New System.Drawing.Size(60, 21)
        Me.cmbNumColorMap.TabIndex = 1
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 20)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(87, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "キーとなる色数:"
        '
        'frameRay
        '
        Me.frameRay.Controls.Add(Me.Label5)
        Me.frameRay.Controls.Add(Me.txtAmbient)
        Me.frameRay.Controls.Add(Me.Label4)
        Me.frameRay.Controls.Add(Me.cmdLight)
        Me.frameRay.Controls.Add(Me.colReflection)
        Me.frameRay.Controls.Add(Me.Label3)
        Me.frameRay.Controls.Add(Me.Label1)
        Me.frameRay.Controls.Add(Me.txtRefPower)
        Me.frameRay.Controls.Add(Me.cmdRayVector)
        Me.frameRay.Controls.Add(Me.txtRayXYZ)
        Me.frameRay.Controls.Add(Me.Label28)
        Me.frameRay.Location = New System.Drawing.Point(384, 132)
        Me.frameRay.Name = "frameRay"
        Me.frameRay.Size = New System.Drawing.Size(324, 84)
        Me.frameRay.TabIndex = 49
        Me.frameRay.TabStop = False
        Me.frameRay.Text = "光源:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(168, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "最低輝度:"
        '
        'txtAmbient
        '
        Me.txtAmbient.DisableAutoSelect = False
        Me.txtAmbient.DisableF2Edit = False
        Me.txtAmbient.Enabled = False
        Me.txtAmbient.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAmbient.HandleReturn = False
        Me.txtAmbient.Location = New System.Drawing.Point(236, 36)
        Me.txtAmbient.Name = "txtAmbient"
        Me.txtAmbient.Size = New System.Drawing.Size(80, 20)
        Me.txtAmbient.TabIndex = 15
        Me.txtAmbient.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtAmbient, "最低輝度を0.0～1.0で指定します。")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "光源タイプ:"
        '
        'cmdLight
        '
        Me.cmdLight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdLight.FormattingEnabled = True
        Me.cmdLight.Location = New System.Drawing.Point(84, 12)
        Me.cmdLight.Name = "cmdLight"
        Me.cmdLight.Size = New System.Drawing.Size(148, 21)
        Me.cmdLight.TabIndex = 13
        '
        'colReflection
        '
        Me.colReflection.Color = 0
        Me.colReflection.Color2 = 0
        Me.colReflection.DefaultColor = System.Drawing.Color.Black
        Me.colReflection.DisableTransparent = True
        Me.colReflection.Location = New System.Drawing.Point(84, 60)
        Me.colReflection.Name = "colReflection"
        Me.colReflection.Size = New System.Drawing.Size(80, 21)
        Me.colReflection.TabIndex = 11
        Me.colReflection.ToolTipString = "鏡面反射の色（使わないときは黒を指定）"
        Me.colReflection.Transparent = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(168, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "集中係数:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "鏡面反射:"
        '
        'txtRefPower
        '
        Me.txtRefPower.DisableAutoSelect = False
        Me.txtRefPower.DisableF2Edit = False
        Me.txtRefPower.Enabled = False
        Me.txtRefPower.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRefPower.HandleReturn = False
        Me.txtRefPower.Location = New System.Drawing.Point(236, 60)
        Me.txtRefPower.Name = "txtRefPower"
        Me.txtRefPower.Size = New System.Drawing.Size(80, 20)
        Me.txtRefPower.TabIndex = 8
        Me.txtRefPower.Text = "1"
        Me.ToolTip1.SetToolTip(Me.txtRefPower, "鏡面反射の集中係数（1～100）")
        '
        'cmdRayVector
        '
        Me.cmdRayVector.Location = New System.Drawing.Point(236, 12)
        Me.cmdRayVector.Name = "cmdRayVector"
        Me.cmdRayVector.Size = New System.Drawing.Size(80, 24)
        Me.cmdRayVector.TabIndex = 6
        Me.cmdRayVector.Text = "規定値..."
        Me.cmdRayVector.UseVisualStyleBackColor = True
        '
        'txtRayXYZ
        '
        Me.txtRayXYZ.DisableAutoSelect = False
        Me.txtRayXYZ.DisableF2Edit = False
        Me.txtRayXYZ.Enabled = False
        Me.txtRayXYZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRayXYZ.HandleReturn = False
        Me.txtRayXYZ.Location = New System.Drawing.Point(84, 36)
        Me.txtRayXYZ.Name = "txtRayXYZ"
        Me.txtRayXYZ.Size = New System.Drawing.Size(80, 20)
        Me.txtRayXYZ.TabIndex = 1
        Me.txtRayXYZ.Text = "-1,-1,1"
        Me.ToolTip1.SetToolTip(Me.txtRayXYZ, "光源のベクトルまたは光源の座標（点光源のとき）を設定します。")
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(8, 40)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(76, 13)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "光源ベクトル:"
        '
        'frameContour
        '
        Me.frameContour.Controls.Add(Me.colContourColor2)
        Me.frameContour.Controls.Add(Me.chkContourColor2)
        Me.frameContour.Controls.Add(Me.txtContourWidth2)
        Me.frameContour.Controls.Add(Me.Label35)
        Me.frameContour.Controls.Add(Me.cmbContourStyle2)
        Me.frameContour.Controls.Add(Me.Label34)
        Me.frameContour.Controls.Add(Me.colContourColor)
        Me.frameContour.Controls.Add(Me.chkContourColor)
        Me.frameContour.Controls.Add(Me.txtContourWidth)
        Me.frameContour.Controls.Add(Me.Label33)
        Me.frameContour.Controls.Add(Me.cmbContourStyle)
        Me.frameContour.Controls.Add(Me.Label32)
        Me.frameContour.Controls.Add(Me.cmbContourFloor)
        Me.frameContour.Controls.Add(Me.cmbContour3D)
        Me.frameContour.Controls.Add(Me.txtContourNum)
        Me.frameContour.Controls.Add(Me.Label31)
        Me.frameContour.Location = New System.Drawing.Point(384, 220)
        Me.frameContour.Name = "frameContour"
        Me.frameContour.Size = New System.Drawing.Size(324, 132)
        Me.frameContour.TabIndex = 50
        Me.frameContour.TabStop = False
        Me.frameContour.Text = "等高線:"
        '
        'colContourColor2
        '
        Me.colContourColor2.Color = 0
        Me.colContourColor2.Color2 = 0
        Me.colContourColor2.DefaultColor = System.Drawing.Color.Black
        Me.colContourColor2.DisableTransparent = False
        Me.colContourColor2.Location = New System.Drawing.Point(232, 108)
        Me.colContourColor2.Name = "colContourColor2"
        Me.colContourColor2.Size = New System.Drawing.Size(80, 21)
        Me.colContourColor2.TabIndex = 15
        Me.colContourColor2.ToolTipString = ""
        Me.colContourColor2.Transparent = False
        '
        'chkContourColor2
        '
        Me.chkContourColor2.AutoSize = True
        Me.chkContourColor2.Location = New System.Drawing.Point(164, 112)
        Me.chkContourColor2.Name = "chkContourColor2"
        Me.chkContourColor2.Size = New System.Drawing.Size(65, 17)
        Me.chkContourColor2.TabIndex = 14
        Me.chkContourColor2.Text = "色固定"
        Me.chkContourColor2.UseVisualStyleBackColor = True
        '
        'txtContourWidth2
        '
        Me.txtContourWidth2.DisableAutoSelect = False
        Me.txtContourWidth2.DisableF2Edit = False
        Me.txtContourWidth2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtContourWidth2.HandleReturn = False
        Me.txtContourWidth2.Location = New System.Drawing.Point(232, 84)
        Me.txtContourWidth2.Name = "txtContourWidth2"
        Me.txtContourWidth2.Size = New System.Drawing.Size(80, 20)
        Me.txtContourWidth2.TabIndex = 13
        Me.txtContourWidth2.Text = "1"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(160, 88)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(56, 13)
        Me.Label35.TabIndex = 12
        Me.Label35.Text = "線の太さ:"
        '
        'cmbContourStyle2
        '
        Me.cmbContourStyle2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbContourStyle2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContourStyle2.FormattingEnabled = True
        Me.cmbContourStyle2.Location = New System.Drawing.Point(232, 60)
        Me.cmbContourStyle2.Name = "cmbContourStyle2"
        Me.cmbContourStyle2.Size = New System.Drawing.Size(80, 21)
        Me.cmbContourStyle2.TabIndex = 11
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(160, 64)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(60, 13)
        Me.Label34.TabIndex = 10
        Me.Label34.Text = "線の種類:"
        '
        'colContourColor
        '
        Me.colContourColor.Color = 0
        Me.colContourColor.Color2 = 0
        Me.colContourColor.DefaultColor = System.Drawing.Color.Black
        Me.colContourColor.DisableTransparent = False
        Me.colContourColor.Location = New System.Drawing.Point(76, 108)
        Me.colContourColor.Name = "colContourColor"
        Me.colContourColor.Size = New System.Drawing.Size(80, 21)
        Me.colContourColor.TabIndex = 9
        Me.colContourColor.ToolTipString = ""
        Me.colContourColor.Transparent = False
        '
        'chkContourColor
        '
        Me.chkContourColor.AutoSize = True
        Me.chkContourColor.Location = New System.Drawing.Point(8, 112)
        Me.chkContourColor.Name = "chkContourColor"
        Me.chkContourColor.Size = New System.Drawing.Size(65, 17)
        Me.chkContourColor.TabIndex = 8
        Me.chkContourColor.Text = "色固定"
        Me.chkContourColor.UseVisualStyleBackColor = True
        '
        'txtContourWidth
        '
        Me.txtContourWidth.DisableAutoSelect = False
        Me.txtContourWidth.DisableF2Edit = False
        Me.txtContourWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtContourWidth.HandleReturn = False
        Me.txtContourWidth.Location = New System.Drawing.Point(76, 84)
        Me.txtContourWidth.Name = "txtContourWidth"
        Me.txtContourWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtContourWidth.TabIndex = 7
        Me.txtContourWidth.Text = "1"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(4, 88)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(56, 13)
        Me.Label33.TabIndex = 6
        Me.Label33.Text = "線の太さ:"
        '
        'cmbContourStyle
        '
        Me.cmbContourStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbContourStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContourStyle.FormattingEnabled = True
        Me.cmbContourStyle.Location = New System.Drawing.Point(76, 60)
        Me.cmbContourStyle.Name = "cmbContourStyle"
        Me.cmbContourStyle.Size = New System.Drawing.Size(80, 21)
        Me.cmbContourStyle.TabIndex = 5
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(4, 64)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(60, 13)
        Me.Label32.TabIndex = 4
        Me.Label32.Text = "線の種類:"
        '
        'cmbContourFloor
        '
        Me.cmbContourFloor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContourFloor.FormattingEnabled = True
        Me.cmbContourFloor.Location = New System.Drawing.Point(168, 36)
        Me.cmbContourFloor.Name = "cmbContourFloor"
        Me.cmbContourFloor.Size = New System.Drawing.Size(148, 21)
        Me.cmbContourFloor.TabIndex = 3
        '
        'cmbContour3D
        '
        Me.cmbContour3D.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContour3D.FormattingEnabled = True
        Me.cmbContour3D.Location = New System.Drawing.Point(12, 36)
        Me.cmbContour3D.Name = "cmbContour3D"
        Me.cmbContour3D.Size = New System.Drawing.Size(148, 21)
        Me.cmbContour3D.TabIndex = 2
        '
        'txtContourNum
        '
        Me.txtContourNum.DisableF2Edit = False
        Me.txtContourNum.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtContourNum.Location = New System.Drawing.Point(84, 12)
        Me.txtContourNum.Maximum = 32767.0!
        Me.txtContourNum.Minimum = 2.0!
        Me.txtContourNum.Name = "txtContourNum"
        Me.txtContourNum.Size = New System.Drawing.Size(76, 20)
        Me.txtContourNum.SmallChange = 1.0!
        Me.txtContourNum.SpinDisabled = False
        Me.txtContourNum.TabIndex = 1
        Me.txtContourNum.Text = "10"
        Me.txtContourNum.ToolTipString = ""
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(8, 16)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(73, 13)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "等高線の数:"
        '
        'TabStrip1
        '
        Me.TabStrip1.Controls.Add(Me.TabGeneral)
        Me.TabStrip1.Controls.Add(Me.TabAxisX)
        Me.TabStrip1.Controls.Add(Me.TabAxisY)
        Me.TabStrip1.Controls.Add(Me.TabAxisZ)
        Me.TabStrip1.Controls.Add(Me.Tab3DPoint)
        Me.TabStrip1.Controls.Add(Me.TabBoundZ)
        Me.TabStrip1.Location = New System.Drawing.Point(200, 356)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedIndex = 0
        Me.TabStrip1.Size = New System.Drawing.Size(508, 208)
        Me.TabStrip1.TabIndex = 51
        '
        'TabGeneral
        '
        Me.TabGeneral.BackColor = System.Drawing.SystemColors.Control
        Me.TabGeneral.Controls.Add(Me.colBackPlane)
        Me.TabGeneral.Controls.Add(Me.Label40)
        Me.TabGeneral.Controls.Add(Me.chkGridColor)
        Me.TabGeneral.Controls.Add(Me.colGridLine)
        Me.TabGeneral.Controls.Add(Me.txtTickWidth)
        Me.TabGeneral.Controls.Add(Me.cmbTickStyle)
        Me.TabGeneral.Controls.Add(Me.chkTickGrid)
        Me.TabGeneral.Controls.Add(Me.chkSubAxisColor)
        Me.TabGeneral.Controls.Add(Me.colSubAxisLine)
        Me.TabGeneral.Controls.Add(Me.txtSubAxisWidth)
        Me.TabGeneral.Controls.Add(Me.cmbSubAxisStyle)
        Me.TabGeneral.Controls.Add(Me.chkSubAxisBorder)
        Me.TabGeneral.Controls.Add(Me.chkSubAxis)
        Me.TabGeneral.Controls.Add(Me.colAxisLine)
        Me.TabGeneral.Controls.Add(Me.Label39)
        Me.TabGeneral.Controls.Add(Me.txtAxisWidth)
        Me.TabGeneral.Controls.Add(Me.Label38)
        Me.TabGeneral.Controls.Add(Me.Label37)
        Me.TabGeneral.Controls.Add(Me.Label36)
        Me.TabGeneral.Controls.Add(Me.chkMainAxis)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 23)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(500, 181)
        Me.TabGeneral.TabIndex = 0
        Me.TabGeneral.Text = "全般"
        '
        'colBackPlane
        '
        Me.colBackPlane.Color = 0
        Me.colBackPlane.Color2 = -1
        Me.colBackPlane.DefaultColor = System.Drawing.Color.Black
        Me.colBackPlane.DisableTransparent = False
        Me.colBackPlane.Location = New System.Drawing.Point(72, 144)
        Me.colBackPlane.Name = "colBackPlane"
        Me.colBackPlane.Size = New System.Drawing.Size(80, 21)
        Me.colBackPlane.TabIndex = 19
        Me.colBackPlane.ToolTipString = ""
        Me.colBackPlane.Transparent = True
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(8, 148)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(60, 13)
        Me.Label40.TabIndex = 18
        Me.Label40.Text = "背景の色:"
        '
        'chkGridColor
        '
        Me.chkGridColor.AutoSize = True
        Me.chkGridColor.Location = New System.Drawing.Point(408, 100)
        Me.chkGridColor.Name = "chkGridColor"
        Me.chkGridColor.Size = New System.Drawing.Size(65, 17)
        Me.chkGridColor.TabIndex = 17
        Me.chkGridColor.Text = "別指定"
        Me.chkGridColor.UseVisualStyleBackColor = True
        '
        'colGridLine
        '
        Me.colGridLine.Color = 0
        Me.colGridLine.Color2 = 0
        Me.colGridLine.DefaultColor = System.Drawing.Color.Black
        Me.colGridLine.DisableTransparent = False
        Me.colGridLine.Location = New System.Drawing.Point(320, 96)
        Me.colGridLine.Name = "colGridLine"
        Me.colGridLine.Size = New System.Drawing.Size(80, 21)
        Me.colGridLine.TabIndex = 16
        Me.colGridLine.ToolTipString = ""
        Me.colGridLine.Transparent = False
        '
        'txtTickWidth
        '
        Me.txtTickWidth.DisableAutoSelect = False
        Me.txtTickWidth.DisableF2Edit = False
        Me.txtTickWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickWidth.HandleReturn = False
        Me.txtTickWidth.Location = New System.Drawing.Point(212, 96)
        Me.txtTickWidth.Name = "txtTickWidth"
        Me.txtTickWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtTickWidth.TabIndex = 15
        Me.txtTickWidth.Text = "0.5"
        '
        'cmbTickStyle
        '
        Me.cmbTickStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbTickStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTickStyle.FormattingEnabled = True
        Me.cmbTickStyle.Location = New System.Drawing.Point(120, 96)
        Me.cmbTickStyle.Name = "cmbTickStyle"
        Me.cmbTickStyle.Size = New System.Drawing.Size(80, 21)
        Me.cmbTickStyle.TabIndex = 14
        '
        'chkTickGrid
        '
        Me.chkTickGrid.AutoSize = True
        Me.chkTickGrid.Checked = True
        Me.chkTickGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTickGrid.Location = New System.Drawing.Point(8, 100)
        Me.chkTickGrid.Name = "chkTickGrid"
        Me.chkTickGrid.Size = New System.Drawing.Size(108, 17)
        Me.chkTickGrid.TabIndex = 13
        Me.chkTickGrid.Text = "目盛りグリッド線"
        Me.chkTickGrid.UseVisualStyleBackColor = True
        '
        'chkSubAxisColor
        '
        Me.chkSubAxisColor.AutoSize = True
        Me.chkSubAxisColor.Location = New System.Drawing.Point(408, 64)
        Me.chkSubAxisColor.Name = "chkSubAxisColor"
        Me.chkSubAxisColor.Size = New System.Drawing.Size(65, 17)
        Me.chkSubAxisColor.TabIndex = 12
        Me.chkSubAxisColor.Text = "別指定"
        Me.chkSubAxisColor.UseVisualStyleBackColor = True
        '
        'colSubAxisLine
        '
        Me.colSubAxisLine.Color = 0
        Me.colSubAxisLine.Color2 = 0
        Me.colSubAxisLine.DefaultColor = System.Drawing.Color.Black
        Me.colSubAxisLine.DisableTransparent = False
        Me.colSubAxisLine.Location = New System.Drawing.Point(320, 60)
        Me.colSubAxisLine.Name = "colSubAxisLine"
        Me.colSubAxisLine.Size = New System.Drawing.Size(80, 21)
        Me.colSubAxisLine.TabIndex = 11
        Me.colSubAxisLine.ToolTipString = ""
        Me.colSubAxisLine.Transparent = False
        '
        'txtSubAxisWidth
        '
        Me.txtSubAxisWidth.DisableAutoSelect = False
        Me.txtSubAxisWidth.DisableF2Edit = False
        Me.txtSubAxisWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSubAxisWidth.HandleReturn = False
        Me.txtSubAxisWidth.Location = New System.Drawing.Point(212, 60)
        Me.txtSubAxisWidth.Name = "txtSubAxisWidth"
        Me.txtSubAxisWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtSubAxisWidth.TabIndex = 10
        Me.txtSubAxisWidth.Text = "0.5"
        '
        'cmbSubAxisStyle
        '
        Me.cmbSubAxisStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbSubAxisStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubAxisStyle.FormattingEnabled = True
        Me.cmbSubAxisStyle.Location = New System.Drawing.Point(120, 60)
        Me.cmbSubAxisStyle.Name = "cmbSubAxisStyle"
        Me.cmbSubAxisStyle.Size = New System.Drawing.Size(80, 21)
        Me.cmbSubAxisStyle.TabIndex = 9
        '
        'chkSubAxisBorder
        '
        Me.chkSubAxisBorder.AutoSize = True
        Me.chkSubAxisBorder.Checked = True
        Me.chkSubAxisBorder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubAxisBorder.Location = New System.Drawing.Point(8, 76)
        Me.chkSubAxisBorder.Name = "chkSubAxisBorder"
        Me.chkSubAxisBorder.Size = New System.Drawing.Size(99, 17)
        Me.chkSubAxisBorder.TabIndex = 8
        Me.chkSubAxisBorder.Text = "副軸線(境界)"
        Me.chkSubAxisBorder.UseVisualStyleBackColor = True
        '
        'chkSubAxis
        '
        Me.chkSubAxis.AutoSize = True
        Me.chkSubAxis.Checked = True
        Me.chkSubAxis.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubAxis.Location = New System.Drawing.Point(8, 56)
        Me.chkSubAxis.Name = "chkSubAxis"
        Me.chkSubAxis.Size = New System.Drawing.Size(99, 17)
        Me.chkSubAxis.TabIndex = 7
        Me.chkSubAxis.Text = "副軸線(背面)"
        Me.chkSubAxis.UseVisualStyleBackColor = True
        '
        'colAxisLine
        '
        Me.colAxisLine.Color = 0
        Me.colAxisLine.Color2 = 0
        Me.colAxisLine.DefaultColor = System.Drawing.Color.Black
        Me.colAxisLine.DisableTransparent = False
        Me.colAxisLine.Location = New System.Drawing.Point(320, 28)
        Me.colAxisLine.Name = "colAxisLine"
        Me.colAxisLine.Size = New System.Drawing.Size(80, 21)
        Me.colAxisLine.TabIndex = 6
        Me.colAxisLine.ToolTipString = ""
        Me.colAxisLine.Transparent = False
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(336, 8)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(44, 13)
        Me.Label39.TabIndex = 5
        Me.Label39.Text = "軸の色"
        '
        'txtAxisWidth
        '
        Me.txtAxisWidth.DisableAutoSelect = False
        Me.txtAxisWidth.DisableF2Edit = False
        Me.txtAxisWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAxisWidth.HandleReturn = False
        Me.txtAxisWidth.Location = New System.Drawing.Point(212, 28)
        Me.txtAxisWidth.Name = "txtAxisWidth"
        Me.txtAxisWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtAxisWidth.TabIndex = 4
        Me.txtAxisWidth.Text = "1"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(224, 8)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(53, 13)
        Me.Label38.TabIndex = 3
        Me.Label38.Text = "線の太さ"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(140, 32)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(33, 13)
        Me.Label37.TabIndex = 2
        Me.Label37.Text = "実線"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(128, 8)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(57, 13)
        Me.Label36.TabIndex = 1
        Me.Label36.Text = "線の種類"
        '
        'chkMainAxis
        '
        Me.chkMainAxis.AutoSize = True
        Me.chkMainAxis.Checked = True
        Me.chkMainAxis.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMainAxis.Location = New System.Drawing.Point(8, 32)
        Me.chkMainAxis.Name = "chkMainAxis"
        Me.chkMainAxis.Size = New System.Drawing.Size(65, 17)
        Me.chkMainAxis.TabIndex = 0
        Me.chkMainAxis.Text = "主軸線"
        Me.chkMainAxis.UseVisualStyleBackColor = True
        '
        'TabAxisX
        '
        Me.TabAxisX.BackColor = System.Drawing.SystemColors.Control
        Me.TabAxisX.Controls.Add(Me.cmbStrFmtX)
        Me.TabAxisX.Controls.Add(Me.cmbStrVAlignX)
        Me.TabAxisX.Controls.Add(Me.Label52)
        Me.TabAxisX.Controls.Add(Me.cmbStrHAlignX)
        Me.TabAxisX.Controls.Add(Me.Label51)
        Me.TabAxisX.Controls.Add(Me.Label50)
        Me.TabAxisX.Controls.Add(Me.Label49)
        Me.TabAxisX.Controls.Add(Me.Label48)
        Me.TabAxisX.Controls.Add(Me.chkTickStrX)
        Me.TabAxisX.Controls.Add(Me.Label47)
        Me.TabAxisX.Controls.Add(Me.Label46)
        Me.TabAxisX.Controls.Add(Me.Label45)
        Me.TabAxisX.Controls.Add(Me.Label44)
        Me.TabAxisX.Controls.Add(Me.Label43)
        Me.TabAxisX.Controls.Add(Me.Label42)
        Me.TabAxisX.Controls.Add(Me.Label41)
        Me.TabAxisX.Controls.Add(Me.txtStrVPosX)
        Me.TabAxisX.Controls.Add(Me.txtStrHPosX)
        Me.TabAxisX.Controls.Add(Me.txtTickSpaceX)
        Me.TabAxisX.Controls.Add(Me.txtSmTickLenX)
        Me.TabAxisX.Controls.Add(Me.txtSmTickX)
        Me.TabAxisX.Controls.Add(Me.txtTickLenX)
        Me.TabAxisX.Controls.Add(Me.txtTickX)
        Me.TabAxisX.Controls.Add(Me.txtOrgX)
        Me.TabAxisX.Controls.Add(Me.txtLimX2)
        Me.TabAxisX.Controls.Add(Me.txtLimX1)
        Me.TabAxisX.Location = New System.Drawing.Point(4, 23)
        Me.TabAxisX.Name = "TabAxisX"
        Me.TabAxisX.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAxisX.Size = New System.Drawing.Size(500, 181)
        Me.TabAxisX.TabIndex = 1
        Me.TabAxisX.Text = "X軸"
        '
        'cmbStrFmtX
        '
        Me.cmbStrFmtX.FormattingEnabled = True
        Me.cmbStrFmtX.Location = New System.Drawing.Point(368, 8)
        Me.cmbStrFmtX.Name = "cmbStrFmtX"
        Me.cmbStrFmtX.Size = New System.Drawing.Size(96, 21)
        Me.cmbStrFmtX.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.cmbStrFmtX, "X軸の書式")
        '
        'cmbStrVAlignX
        '
        Me.cmbStrVAlignX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrVAlignX.FormattingEnabled = True
        Me.cmbStrVAlignX.Location = New System.Drawing.Point(368, 128)
        Me.cmbStrVAlignX.Name = "cmbStrVAlignX"
        Me.cmbStrVAlignX.Size = New System.Drawing.Size(80, 21)
        Me.cmbStrVAlignX.TabIndex = 24
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(240, 132)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(86, 13)
        Me.Label52.TabIndex = 23
        Me.Label52.Text = "文字の縦配置:"
        '
        'cmbStrHAlignX
        '
        Me.cmbStrHAlignX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrHAlignX.FormattingEnabled = True
        Me.cmbStrHAlignX.Location = New System.Drawing.Point(368, 104)
        Me.cmbStrHAlignX.Name = "cmbStrHAlignX"
        Me.cmbStrHAlignX.Size = New System.Drawing.Size(80, 21)
        Me.cmbStrHAlignX.TabIndex = 22
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(240, 108)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(86, 13)
        Me.Label51.TabIndex = 21
        Me.Label51.Text = "文字の横配置:"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(240, 84)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(125, 13)
        Me.Label50.TabIndex = 19
        Me.Label50.Text = "文字位置の上下調整:"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(240, 60)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(125, 13)
        Me.Label49.TabIndex = 17
        Me.Label49.Text = "文字位置の左右調整:"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(240, 36)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(115, 13)
        Me.Label48.TabIndex = 15
        Me.Label48.Text = "軸と文字列との距離:"
        '
        'chkTickStrX
        '
        Me.chkTickStrX.AutoSize = True
        Me.chkTickStrX.Checked = True
        Me.chkTickStrX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTickStrX.Location = New System.Drawing.Point(240, 12)
        Me.chkTickStrX.Name = "chkTickStrX"
        Me.chkTickStrX.Size = New System.Drawing.Size(99, 17)
        Me.chkTickStrX.TabIndex = 14
        Me.chkTickStrX.Text = "目盛り文字列"
        Me.chkTickStrX.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(16, 156)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(116, 13)
        Me.Label47.TabIndex = 12
        Me.Label47.Text = "補助目盛り線の長さ:"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(16, 132)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(96, 13)
        Me.Label46.TabIndex = 10
        Me.Label46.Text = "補助目盛り間隔:"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(16, 108)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(90, 13)
        Me.Label45.TabIndex = 8
        Me.Label45.Text = "目盛り線の長さ:"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(16, 84)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(70, 13)
        Me.Label44.TabIndex = 6
        Me.Label44.Text = "目盛り間隔:"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(16, 60)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(70, 13)
        Me.Label43.TabIndex = 4
        Me.Label43.Text = "目盛り原点:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(16, 36)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(49, 13)
        Me.Label42.TabIndex = 2
        Me.Label42.Text = "最大値:"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(16, 12)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(49, 13)
        Me.Label41.TabIndex = 0
        Me.Label41.Text = "最小値:"
        '
        'txtStrVPosX
        '
        Me.txtStrVPosX.DisableF2Edit = False
        Me.txtStrVPosX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStrVPosX.Location = New System.Drawing.Point(368, 80)
        Me.txtStrVPosX.Maximum = 100.0!
        Me.txtStrVPosX.Minimum = -100.0!
        Me.txtStrVPosX.Name = "txtStrVPosX"
        Me.txtStrVPosX.Size = New System.Drawing.Size(80, 20)
        Me.txtStrVPosX.SmallChange = 1.0!
        Me.txtStrVPosX.SpinDisabled = False
        Me.txtStrVPosX.TabIndex = 20
        Me.txtStrVPosX.Text = "0"
        Me.txtStrVPosX.ToolTipString = ""
        '
        'txtStrHPosX
        '
        Me.txtStrHPosX.DisableF2Edit = False
        Me.txtStrHPosX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStrHPosX.Location = New System.Drawing.Point(368, 56)
        Me.txtStrHPosX.Maximum = 100.0!
        Me.txtStrHPosX.Minimum = -100.0!
        Me.txtStrHPosX.Name = "txtStrHPosX"
        Me.txtStrHPosX.Size = New System.Drawing.Size(80, 20)
        Me.txtStrHPosX.SmallChange = 1.0!
        Me.txtStrHPosX.SpinDisabled = False
        Me.txtStrHPosX.TabIndex = 18
        Me.txtStrHPosX.Text = "0"
        Me.txtStrHPosX.ToolTipString = ""
        '
        'txtTickSpaceX
        '
        Me.txtTickSpaceX.DisableF2Edit = False
        Me.txtTickSpaceX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickSpaceX.Location = New System.Drawing.Point(368, 32)
        Me.txtTickSpaceX.Maximum = 100.0!
        Me.txtTickSpaceX.Minimum = -100.0!
        Me.txtTickSpaceX.Name = "txtTickSpaceX"
        Me.txtTickSpaceX.Size = New System.Drawing.Size(80, 20)
        Me.txtTickSpaceX.SmallChange = 1.0!
        Me.txtTickSpaceX.SpinDisabled = False
        Me.txtTickSpaceX.TabIndex = 16
        Me.txtTickSpaceX.Text = "15"
        Me.txtTickSpaceX.ToolTipString = ""
        '
        'txtSmTickLenX
        '
        Me.txtSmTickLenX.DisableF2Edit = False
        Me.txtSmTickLenX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSmTickLenX.Location = New System.Drawing.Point(136, 152)
        Me.txtSmTickLenX.Maximum = 100.0!
        Me.txtSmTickLenX.Minimum = -100.0!
        Me.txtSmTickLenX.Name = "txtSmTickLenX"
        Me.txtSmTickLenX.Size = New System.Drawing.Size(80, 20)
        Me.txtSmTickLenX.SmallChange = 1.0!
        Me.txtSmTickLenX.SpinDisabled = False
        Me.txtSmTickLenX.TabIndex = 13
        Me.txtSmTickLenX.Text = "10"
        Me.txtSmTickLenX.ToolTipString = "0にすると補助目盛り線を表示しません。"
        '
        'txtSmTickX
        '
        Me.txtSmTickX.DisableAutoSelect = False
        Me.txtSmTickX.DisableF2Edit = False
        Me.txtSmTickX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSmTickX.HandleReturn = False
        Me.txtSmTickX.Location = New System.Drawing.Point(136, 128)
        Me.txtSmTickX.Name = "txtSmTickX"
        Me.txtSmTickX.Size = New System.Drawing.Size(80, 20)
        Me.txtSmTickX.TabIndex = 11
        Me.txtSmTickX.Text = "0.5"
        '
        'txtTickLenX
        '
        Me.txtTickLenX.DisableF2Edit = False
        Me.txtTickLenX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickLenX.Location = New System.Drawing.Point(136, 104)
        Me.txtTickLenX.Maximum = 100.0!
        Me.txtTickLenX.Minimum = -100.0!
        Me.txtTickLenX.Name = "txtTickLenX"
        Me.txtTickLenX.Size = New System.Drawing.Size(80, 20)
        Me.txtTickLenX.SmallChange = 1.0!
        Me.txtTickLenX.SpinDisabled = False
        Me.txtTickLenX.TabIndex = 9
        Me.txtTickLenX.Text = "10"
        Me.txtTickLenX.ToolTipString = "0にすると目盛り線を表示しません。"
        '
        'txtTickX
        '
        Me.txtTickX.DisableAutoSelect = False
        Me.txtTickX.DisableF2Edit = False
        Me.txtTickX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickX.HandleReturn = False
        Me.txtTickX.Location = New System.Drawing.Point(136, 80)
        Me.txtTickX.Name = "txtTickX"
        Me.txtTickX.Size = New System.Drawing.Size(80, 20)
        Me.txtTickX.TabIndex = 7
        Me.txtTickX.Text = "1"
        '
        'txtOrgX
        '
        Me.txtOrgX.DisableAutoSelect = False
        Me.txtOrgX.DisableF2Edit = False
        Me.txtOrgX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrgX.HandleReturn = False
        Me.txtOrgX.Location = New System.Drawing.Point(136, 56)
        Me.txtOrgX.Name = "txtOrgX"
        Me.txtOrgX.Size = New System.Drawing.Size(80, 20)
        Me.txtOrgX.TabIndex = 5
        Me.txtOrgX.Text = "0"
        '
        'txtLimX2
        '
        Me.txtLimX2.DisableAutoSelect = False
        Me.txtLimX2.DisableF2Edit = False
        Me.txtLimX2.Enabled = False
        Me.txtLimX2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimX2.HandleReturn = False
        Me.txtLimX2.Location = New System.Drawing.Point(136, 32)
        Me.txtLimX2.Name = "txtLimX2"
        Me.txtLimX2.Size = New System.Drawing.Size(80, 20)
        Me.txtLimX2.TabIndex = 3
        Me.txtLimX2.Text = "-3"
        '
        'txtLimX1
        '
        Me.txtLimX1.DisableAutoSelect = False
        Me.txtLimX1.DisableF2Edit = False
        Me.txtLimX1.Enabled = False
        Me.txtLimX1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimX1.HandleReturn = False
        Me.txtLimX1.Location = New System.Drawing.Point(136, 8)
        Me.txtLimX1.Name = "txtLimX1"
        Me.txtLimX1.Size = New System.Drawing.Size(80, 20)
        Me.txtLimX1.TabIndex = 1
        Me.txtLimX1.Text = "-3"
        '
        'TabAxisY
        '
        Me.TabAxisY.BackColor = System.Drawing.SystemColors.Control
        Me.TabAxisY.Controls.Add(Me.cmbStrFmtY)
        Me.TabAxisY.Controls.Add(Me.cmbStrVAlignY)
        Me.TabAxisY.Controls.Add(Me.Label53)
        Me.TabAxisY.Controls.Add(Me.cmbStrHAlignY)
        Me.TabAxisY.Controls.Add(Me.Label54)
        Me.TabAxisY.Controls.Add(Me.Label55)
        Me.TabAxisY.Controls.Add(Me.Label56)
        Me.TabAxisY.Controls.Add(Me.Label57)
        Me.TabAxisY.Controls.Add(Me.chkTickStrY)
        Me.TabAxisY.Controls.Add(Me.Label58)
        Me.TabAxisY.Controls.Add(Me.Label59)
        Me.TabAxisY.Controls.Add(Me.Label60)
        Me.TabAxisY.Controls.Add(Me.Label61)
        Me.TabAxisY.Controls.Add(Me.Label62)
        Me.TabAxisY.Controls.Add(Me.Label63)
        Me.TabAxisY.Controls.Add(Me.Label64)
        Me.TabAxisY.Controls.Add(Me.txtStrVPosY)
        Me.TabAxisY.Controls.Add(Me.txtStrHPosY)
        Me.TabAxisY.Controls.Add(Me.txtTickSpaceY)
        Me.TabAxisY.Controls.Add(Me.txtSmTickLenY)
        Me.TabAxisY.Controls.Add(Me.txtSmTickY)
        Me.TabAxisY.Controls.Add(Me.txtTickLenY)
        Me.TabAxisY.Controls.Add(Me.txtTickY)
        Me.TabAxisY.Controls.Add(Me.txtOrgY)
        Me.TabAxisY.Controls.Add(Me.txtLimY2)
        Me.TabAxisY.Controls.Add(Me.txtLimY1)
        Me.TabAxisY.Location = New System.Drawing.Point(4, 23)
        Me.TabAxisY.Name = "TabAxisY"
        Me.TabAxisY.Size = New System.Drawing.Size(500, 181)
        Me.TabAxisY.TabIndex = 2
        Me.TabAxisY.Text = "Y軸"
        '
        'cmbStrFmtY
        '
        Me.cmbStrFmtY.FormattingEnabled = True
        Me.cmbStrFmtY.Location = New System.Drawing.Point(368, 8)
        Me.cmbStrFmtY.Name = "cmbStrFmtY"
        Me.cmbStrFmtY.Size = New System.Drawing.Size(96, 21)
        Me.cmbStrFmtY.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.cmbStrFmtY, "Y軸の書式")
        '
        'cmbStrVAlignY
        '
        Me.cmbStrVAlignY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrVAlignY.FormattingEnabled = True
        Me.cmbStrVAlignY.Location = New System.Drawing.Point(368, 128)
        Me.cmbStrVAlignY.Name = "cmbStrVAlignY"
        Me.cmbStrVAlignY.Size = New System.Drawing.Size(80, 21)
        Me.cmbStrVAlignY.TabIndex = 49
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(240, 132)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(86, 13)
        Me.Label53.TabIndex = 48
        Me.Label53.Text = "文字の縦配置:"
        '
        'cmbStrHAlignY
        '
        Me.cmbStrHAlignY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrHAlignY.FormattingEnabled = True
        Me.cmbStrHAlignY.Location = New System.Drawing.Point(368, 104)
        Me.cmbStrHAlignY.Name = "cmbStrHAlignY"
        Me.cmbStrHAlignY.Size = New System.Drawing.Size(80, 21)
        Me.cmbStrHAlignY.TabIndex = 47
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(240, 108)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(86, 13)
        Me.Label54.TabIndex = 46
        Me.Label54.Text = "文字の横配置:"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(240, 84)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(125, 13)
        Me.Label55.TabIndex = 44
        Me.Label55.Text = "文字位置の上下調整:"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(240, 60)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(125, 13)
        Me.Label56.TabIndex = 42
        Me.Label56.Text = "文字位置の左右調整:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(240, 36)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(115, 13)
        Me.Label57.TabIndex = 40
        Me.Label57.Text = "軸と文字列との距離:"
        '
        'chkTickStrY
        '
        Me.chkTickStrY.AutoSize = True
        Me.chkTickStrY.Checked = True
        Me.chkTickStrY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTickStrY.Location = New System.Drawing.Point(240, 12)
        Me.chkTickStrY.Name = "chkTickStrY"
        Me.chkTickStrY.Size = New System.Drawing.Size(99, 17)
        Me.chkTickStrY.TabIndex = 39
        Me.chkTickStrY.Text = "目盛り文字列"
        Me.chkTickStrY.UseVisualStyleBackColor = True
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(16, 156)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(116, 13)
        Me.Label58.TabIndex = 37
        Me.Label58.Text = "補助目盛り線の長さ:"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(16, 132)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(96, 13)
        Me.Label59.TabIndex = 35
        Me.Label59.Text = "補助目盛り間隔:"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(16, 108)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(90, 13)
        Me.Label60.TabIndex = 33
        Me.Label60.Text = "目盛り線の長さ:"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(16, 84)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(70, 13)
        Me.Label61.TabIndex = 31
        Me.Label61.Text = "目盛り間隔:"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(16, 60)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(70, 13)
        Me.Label62.TabIndex = 29
        Me.Label62.Text = "目盛り原点:"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(16, 36)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(49, 13)
        Me.Label63.TabIndex = 27
        Me.Label63.Text = "最大値:"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(16, 12)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(49, 13)
        Me.Label64.TabIndex = 25
        Me.Label64.Text = "最小値:"
        '
        'txtStrVPosY
        '
        Me.txtStrVPosY.DisableF2Edit = False
        Me.txtStrVPosY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStrVPosY.Location = New System.Drawing.Point(368, 80)
        Me.txtStrVPosY.Maximum = 100.0!
        Me.txtStrVPosY.Minimum = -100.0!
        Me.txtStrVPosY.Name = "txtStrVPosY"
        Me.txtStrVPosY.Size = New System.Drawing.Size(80, 20)
        Me.txtStrVPosY.SmallChange = 1.0!
        Me.txtStrVPosY.SpinDisabled = False
        Me.txtStrVPosY.TabIndex = 45
        Me.txtStrVPosY.Text = "0"
        Me.txtStrVPosY.ToolTipString = ""
        '
        'txtStrHPosY
        '
        Me.txtStrHPosY.DisableF2Edit = False
        Me.txtStrHPosY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStrHPosY.Location = New System.Drawing.Point(368, 56)
        Me.txtStrHPosY.Maximum = 100.0!
        Me.txtStrHPosY.Minimum = -100.0!
        Me.txtStrHPosY.Name = "txtStrHPosY"
        Me.txtStrHPosY.Size = New System.Drawing.Size(80, 20)
        Me.txtStrHPosY.SmallChange = 1.0!
        Me.txtStrHPosY.SpinDisabled = False
        Me.txtStrHPosY.TabIndex = 43
        Me.txtStrHPosY.Text = "0"
        Me.txtStrHPosY.ToolTipString = ""
        '
        'txtTickSpaceY
        '
        Me.txtTickSpaceY.DisableF2Edit = False
        Me.txtTickSpaceY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickSpaceY.Location = New System.Drawing.Point(368, 32)
        Me.txtTickSpaceY.Maximum = 100.0!
        Me.txtTickSpaceY.Minimum = -100.0!
        Me.txtTickSpaceY.Name = "txtTickSpaceY"
        Me.txtTickSpaceY.Size = New System.Drawing.Size(80, 20)
        Me.txtTickSpaceY.SmallChange = 1.0!
        Me.txtTickSpaceY.SpinDisabled = False
        Me.txtTickSpaceY.TabIndex = 41
        Me.txtTickSpaceY.Text = "15"
        Me.txtTickSpaceY.ToolTipString = ""
        '
        'txtSmTickLenY
        '
        Me.txtSmTickLenY.DisableF2Edit = False
        Me.txtSmTickLenY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSmTickLenY.Location = New System.Drawing.Point(136, 152)
        Me.txtSmTickLenY.Maximum = 100.0!
        Me.txtSmTickLenY.Minimum = -100.0!
        Me.txtSmTickLenY.Name = "txtSmTickLenY"
        Me.txtSmTickLenY.Size = New System.Drawing.Size(80, 20)
        Me.txtSmTickLenY.SmallChange = 1.0!
        Me.txtSmTickLenY.SpinDisabled = False
        Me.txtSmTickLenY.TabIndex = 38
        Me.txtSmTickLenY.Text = "10"
        Me.txtSmTickLenY.ToolTipString = "0にすると補助目盛り線を表示しません。"
        '
        'txtSmTickY
        '
        Me.txtSmTickY.DisableAutoSelect = False
        Me.txtSmTickY.DisableF2Edit = False
        Me.txtSmTickY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSmTickY.HandleReturn = False
        Me.txtSmTickY.Location = New System.Drawing.Point(136, 128)
        Me.txtSmTickY.Name = "txtSmTickY"
        Me.txtSmTickY.Size = New System.Drawing.Size(80, 20)
        Me.txtSmTickY.TabIndex = 36
        Me.txtSmTickY.Text = "0.5"
        '
        'txtTickLenY
        '
        Me.txtTickLenY.DisableF2Edit = False
        Me.txtTickLenY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickLenY.Location = New System.Drawing.Point(136, 104)
        Me.txtTickLenY.Maximum = 100.0!
        Me.txtTickLenY.Minimum = -100.0!
        Me.txtTickLenY.Name = "txtTickLenY"
        Me.txtTickLenY.Size = New System.Drawing.Size(80, 20)
        Me.txtTickLenY.SmallChange = 1.0!
        Me.txtTickLenY.SpinDisabled = False
        Me.txtTickLenY.TabIndex = 34
        Me.txtTickLenY.Text = "10"
        Me.txtTickLenY.ToolTipString = "0にすると目盛り線を表示しません。"
        '
        'txtTickY
        '
        Me.txtTickY.DisableAutoSelect = False
        Me.txtTickY.DisableF2Edit = False
        Me.txtTickY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickY.HandleReturn = False
        Me.txtTickY.Location = New System.Drawing.Point(136, 80)
        Me.txtTickY.Name = "txtTickY"
        Me.txtTickY.Size = New System.Drawing.Size(80, 20)
        Me.txtTickY.TabIndex = 32
        Me.txtTickY.Text = "1"
        '
        'txtOrgY
        '
        Me.txtOrgY.DisableAutoSelect = False
        Me.txtOrgY.DisableF2Edit = False
        Me.txtOrgY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrgY.HandleReturn = False
        Me.txtOrgY.Location = New System.Drawing.Point(136, 56)
        Me.txtOrgY.Name = "txtOrgY"
        Me.txtOrgY.Size = New System.Drawing.Size(80, 20)
        Me.txtOrgY.TabIndex = 30
        Me.txtOrgY.Text = "0"
        '
        'txtLimY2
        '
        Me.txtLimY2.DisableAutoSelect = False
        Me.txtLimY2.DisableF2Edit = False
        Me.txtLimY2.Enabled = False
        Me.txtLimY2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimY2.HandleReturn = False
        Me.txtLimY2.Location = New System.Drawing.Point(136, 32)
        Me.txtLimY2.Name = "txtLimY2"
        Me.txtLimY2.Size = New System.Drawing.Size(80, 20)
        Me.txtLimY2.TabIndex = 28
        Me.txtLimY2.Text = "-3"
        '
        'txtLimY1
        '
        Me.txtLimY1.DisableAutoSelect = False
        Me.txtLimY1.DisableF2Edit = False
        Me.txtLimY1.Enabled = False
        Me.txtLimY1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimY1.HandleReturn = False
        Me.txtLimY1.Location = New System.Drawing.Point(136, 8)
        Me.txtLimY1.Name = "txtLimY1"
        Me.txtLimY1.Size = New System.Drawing.Size(80, 20)
        Me.txtLimY1.TabIndex = 26
        Me.txtLimY1.Text = "-3"
        '
        'TabAxisZ
        '
        Me.TabAxisZ.BackColor = System.Drawing.SystemColors.Control
        Me.TabAxisZ.Controls.Add(Me.cmbStrFmtZ)
        Me.TabAxisZ.Controls.Add(Me.cmbStrVAlignZ)
        Me.TabAxisZ.Controls.Add(Me.Label65)
        Me.TabAxisZ.Controls.Add(Me.cmbStrHAlignZ)
        Me.TabAxisZ.Controls.Add(Me.Label66)
        Me.TabAxisZ.Controls.Add(Me.Label67)
        Me.TabAxisZ.Controls.Add(Me.Label68)
        Me.TabAxisZ.Controls.Add(Me.Label69)
        Me.TabAxisZ.Controls.Add(Me.chkTickStrZ)
        Me.TabAxisZ.Controls.Add(Me.Label70)
        Me.TabAxisZ.Controls.Add(Me.Label71)
        Me.TabAxisZ.Controls.Add(Me.Label72)
        Me.TabAxisZ.Controls.Add(Me.Label73)
        Me.TabAxisZ.Controls.Add(Me.Label74)
        Me.TabAxisZ.Controls.Add(Me.Label75)
        Me.TabAxisZ.Controls.Add(Me.Label76)
        Me.TabAxisZ.Controls.Add(Me.txtStrVPosZ)
        Me.TabAxisZ.Controls.Add(Me.txtStrHPosZ)
        Me.TabAxisZ.Controls.Add(Me.txtTickSpaceZ)
        Me.TabAxisZ.Controls.Add(Me.txtSmTickLenZ)
        Me.TabAxisZ.Controls.Add(Me.txtSmTickZ)
        Me.TabAxisZ.Controls.Add(Me.txtTickLenZ)
        Me.TabAxisZ.Controls.Add(Me.txtTickZ)
        Me.TabAxisZ.Controls.Add(Me.txtOrgZ)
        Me.TabAxisZ.Controls.Add(Me.txtLimZ2)
        Me.TabAxisZ.Controls.Add(Me.txtLimZ1)
        Me.TabAxisZ.Location = New System.Drawing.Point(4, 23)
        Me.TabAxisZ.Name = "TabAxisZ"
        Me.TabAxisZ.Size = New System.Drawing.Size(500, 181)
        Me.TabAxisZ.TabIndex = 3
        Me.TabAxisZ.Text = "Z軸"
        '
        'cmbStrFmtZ
        '
        Me.cmbStrFmtZ.FormattingEnabled = True
        Me.cmbStrFmtZ.Location = New System.Drawing.Point(368, 8)
        Me.cmbStrFmtZ.Name = "cmbStrFmtZ"
        Me.cmbStrFmtZ.Size = New System.Drawing.Size(96, 21)
        Me.cmbStrFmtZ.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.cmbStrFmtZ, "Z軸の書式")
        '
        'cmbStrVAlignZ
        '
        Me.cmbStrVAlignZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrVAlignZ.FormattingEnabled = True
        Me.cmbStrVAlignZ.Location = New System.Drawing.Point(368, 128)
        Me.cmbStrVAlignZ.Name = "cmbStrVAlignZ"
        Me.cmbStrVAlignZ.Size = New System.Drawing.Size(80, 21)
        Me.cmbStrVAlignZ.TabIndex = 49
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(240, 132)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(86, 13)
        Me.Label65.TabIndex = 48
        Me.Label65.Text = "文字の縦配置:"
        '
        'cmbStrHAlignZ
        '
        Me.cmbStrHAlignZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrHAlignZ.FormattingEnabled = True
        Me.cmbStrHAlignZ.Location = New System.Drawing.Point(368, 104)
        Me.cmbStrHAlignZ.Name = "cmbStrHAlignZ"
        Me.cmbStrHAlignZ.Size = New System.Drawing.Size(80, 21)
        Me.cmbStrHAlignZ.TabIndex = 47
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(240, 108)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(86, 13)
        Me.Label66.TabIndex = 46
        Me.Label66.Text = "文字の横配置:"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(240, 84)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(125, 13)
        Me.Label67.TabIndex = 44
        Me.Label67.Text = "文字位置の上下調整:"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(240, 60)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(125, 13)
        Me.Label68.TabIndex = 42
        Me.Label68.Text = "文字位置の左右調整:"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(240, 36)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(115, 13)
        Me.Label69.TabIndex = 40
        Me.Label69.Text = "軸と文字列との距離:"
        '
        'chkTickStrZ
        '
        Me.chkTickStrZ.AutoSize = True
        Me.chkTickStrZ.Checked = True
        Me.chkTickStrZ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTickStrZ.Location = New System.Drawing.Point(240, 12)
        Me.chkTickStrZ.Name = "chkTickStrZ"
        Me.chkTickStrZ.Size = New System.Drawing.Size(99, 17)
        Me.chkTickStrZ.TabIndex = 39
        Me.chkTickStrZ.Text = "目盛り文字列"
        Me.chkTickStrZ.UseVisualStyleBackColor = True
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(16, 156)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(116, 13)
        Me.Label70.TabIndex = 37
        Me.Label70.Text = "補助目盛り線の長さ:"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(16, 132)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(96, 13)
        Me.Label71.TabIndex = 35
        Me.Label71.Text = "補助目盛り間隔:"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(16, 108)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(90, 13)
        Me.Label72.TabIndex = 33
        Me.Label72.Text = "目盛り線の長さ:"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(16, 84)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(70, 13)
        Me.Label73.TabIndex = 31
        Me.Label73.Text = "目盛り間隔:"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(16, 60)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(70, 13)
        Me.Label74.TabIndex = 29
        Me.Label74.Text = "目盛り原点:"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(16, 36)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(49, 13)
        Me.Label75.TabIndex = 27
        Me.Label75.Text = "最大値:"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(16, 12)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(49, 13)
        Me.Label76.TabIndex = 25
        Me.Label76.Text = "最小値:"
        '
        'txtStrVPosZ
        '
        Me.txtStrVPosZ.DisableF2Edit = False
        Me.txtStrVPosZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStrVPosZ.Location = New System.Drawing.Point(368, 80)
        Me.txtStrVPosZ.Maximum = 100.0!
        Me.txtStrVPosZ.Minimum = -100.0!
        Me.txtStrVPosZ.Name = "txtStrVPosZ"
        Me.txtStrVPosZ.Size = New System.Drawing.Size(80, 20)
        Me.txtStrVPosZ.SmallChange = 1.0!
        Me.txtStrVPosZ.SpinDisabled = False
        Me.txtStrVPosZ.TabIndex = 45
        Me.txtStrVPosZ.Text = "0"
        Me.txtStrVPosZ.ToolTipString = ""
        '
        'txtStrHPosZ
        '
        Me.txtStrHPosZ.DisableF2Edit = False
        Me.txtStrHPosZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStrHPosZ.Location = New System.Drawing.Point(368, 56)
        Me.txtStrHPosZ.Maximum = 100.0!
        Me.txtStrHPosZ.Minimum = -100.0!
        Me.txtStrHPosZ.Name = "txtStrHPosZ"
        Me.txtStrHPosZ.Size = New System.Drawing.Size(80, 20)
        Me.txtStrHPosZ.SmallChange = 1.0!
        Me.txtStrHPosZ.SpinDisabled = False
        Me.txtStrHPosZ.TabIndex = 43
        Me.txtStrHPosZ.Text = "0"
        Me.txtStrHPosZ.ToolTipString = ""
        '
        'txtTickSpaceZ
        '
        Me.txtTickSpaceZ.DisableF2Edit = False
        Me.txtTickSpaceZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickSpaceZ.Location = New System.Drawing.Point(368, 32)
        Me.txtTickSpaceZ.Maximum = 100.0!
        Me.txtTickSpaceZ.Minimum = -100.0!
        Me.txtTickSpaceZ.Name = "txtTickSpaceZ"
        Me.txtTickSpaceZ.Size = New System.Drawing.Size(80, 20)
        Me.txtTickSpaceZ.SmallChange = 1.0!
        Me.txtTickSpaceZ.SpinDisabled = False
        Me.txtTickSpaceZ.TabIndex = 41
        Me.txtTickSpaceZ.Text = "15"
        Me.txtTickSpaceZ.ToolTipString = ""
        '
        'txtSmTickLenZ
        '
        Me.txtSmTickLenZ.DisableF2Edit = False
        Me.txtSmTickLenZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSmTickLenZ.Location = New System.Drawing.Point(136, 152)
        Me.txtSmTickLenZ.Maximum = 100.0!
        Me.txtSmTickLenZ.Minimum = -100.0!
        Me.txtSmTickLenZ.Name = "txtSmTickLenZ"
        Me.txtSmTickLenZ.Size = New System.Drawing.Size(80, 20)
        Me.txtSmTickLenZ.SmallChange = 1.0!
        Me.txtSmTickLenZ.SpinDisabled = False
        Me.txtSmTickLenZ.TabIndex = 38
        Me.txtSmTickLenZ.Text = "10"
        Me.txtSmTickLenZ.ToolTipString = "0にすると補助目盛り線を表示しません。"
        '
        'txtSmTickZ
        '
        Me.txtSmTickZ.DisableAutoSelect = False
        Me.txtSmTickZ.DisableF2Edit = False
        Me.txtSmTickZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSmTickZ.HandleReturn = False
        Me.txtSmTickZ.Location = New System.Drawing.Point(136, 128)
        Me.txtSmTickZ.Name = "txtSmTickZ"
        Me.txtSmTickZ.Size = New System.Drawing.Size(80, 20)
        Me.txtSmTickZ.TabIndex = 36
        Me.txtSmTickZ.Text = "0.5"
        '
        'txtTickLenZ
        '
        Me.txtTickLenZ.DisableF2Edit = False
        Me.txtTickLenZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickLenZ.Location = New System.Drawing.Point(136, 104)
        Me.txtTickLenZ.Maximum = 100.0!
        Me.txtTickLenZ.Minimum = -100.0!
        Me.txtTickLenZ.Name = "txtTickLenZ"
        Me.txtTickLenZ.Size = New System.Drawing.Size(80, 20)
        Me.txtTickLenZ.SmallChange = 1.0!
        Me.txtTickLenZ.SpinDisabled = False
        Me.txtTickLenZ.TabIndex = 34
        Me.txtTickLenZ.Text = "10"
        Me.txtTickLenZ.ToolTipString = "0にすると目盛り線を表示しません。"
        '
        'txtTickZ
        '
        Me.txtTickZ.DisableAutoSelect = False
        Me.txtTickZ.DisableF2Edit = False
        Me.txtTickZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTickZ.HandleReturn = False
        Me.txtTickZ.Location = New System.Drawing.Point(136, 80)
        Me.txtTickZ.Name = "txtTickZ"
        Me.txtTickZ.Size = New System.Drawing.Size(80, 20)
        Me.txtTickZ.TabIndex = 32
        Me.txtTickZ.Text = "1"
        '
        'txtOrgZ
        '
        Me.txtOrgZ.DisableAutoSelect = False
        Me.txtOrgZ.DisableF2Edit = False
        Me.txtOrgZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrgZ.HandleReturn = False
        Me.txtOrgZ.Location = New System.Drawing.Point(136, 56)
        Me.txtOrgZ.Name = "txtOrgZ"
        Me.txtOrgZ.Size = New System.Drawing.Size(80, 20)
        Me.txtOrgZ.TabIndex = 30
        Me.txtOrgZ.Text = "0"
        '
        'txtLimZ2
        '
        Me.txtLimZ2.DisableAutoSelect = False
        Me.txtLimZ2.DisableF2Edit = False
        Me.txtLimZ2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimZ2.HandleReturn = False
        Me.txtLimZ2.Location = New System.Drawing.Point(136, 32)
        Me.txtLimZ2.Name = "txtLimZ2"
        Me.txtLimZ2.Size = New System.Drawing.Size(80, 20)
        Me.txtLimZ2.TabIndex = 28
        Me.txtLimZ2.Text = "-3"
        '
        'txtLimZ1
        '
        Me.txtLimZ1.DisableAutoSelect = False
        Me.txtLimZ1.DisableF2Edit = False
        Me.txtLimZ1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimZ1.HandleReturn = False
        Me.txtLimZ1.Location = New System.Drawing.Point(136, 8)
        Me.txtLimZ1.Name = "txtLimZ1"
        Me.txtLimZ1.Size = New System.Drawing.Size(80, 20)
        Me.txtLimZ1.TabIndex = 26
        Me.txtLimZ1.Text = "-3"
        '
        'Tab3DPoint
        '
        Me.Tab3DPoint.BackColor = System.Drawing.SystemColors.Control
        Me.Tab3DPoint.Controls.Add(Me.Label80)
        Me.Tab3DPoint.Controls.Add(Me.chk3DPointColZ)
        Me.Tab3DPoint.Controls.Add(Me.cmb3DPointZ)
        Me.Tab3DPoint.Controls.Add(Me.chk3DPointZ)
        Me.Tab3DPoint.Controls.Add(Me.chk3DPointColY)
        Me.Tab3DPoint.Controls.Add(Me.cmb3DPointY)
        Me.Tab3DPoint.Controls.Add(Me.chk3DPointY)
        Me.Tab3DPoint.Controls.Add(Me.Label79)
        Me.Tab3DPoint.Controls.Add(Me.chk3DPointColX)
        Me.Tab3DPoint.Controls.Add(Me.Label78)
        Me.Tab3DPoint.Controls.Add(Me.cmb3DPointX)
        Me.Tab3DPoint.Controls.Add(Me.Label77)
        Me.Tab3DPoint.Controls.Add(Me.chk3DPointX)
        Me.Tab3DPoint.Controls.Add(Me.col3DPointZ)
        Me.Tab3DPoint.Controls.Add(Me.txt3DPointZ)
        Me.Tab3DPoint.Controls.Add(Me.col3DPointY)
        Me.Tab3DPoint.Controls.Add(Me.txt3DPointY)
        Me.Tab3DPoint.Controls.Add(Me.col3DPointX)
        Me.Tab3DPoint.Controls.Add(Me.txt3DPointX)
        Me.Tab3DPoint.Location = New System.Drawing.Point(4, 23)
        Me.Tab3DPoint.Name = "Tab3DPoint"
        Me.Tab3DPoint.Size = New System.Drawing.Size(500, 181)
        Me.Tab3DPoint.TabIndex = 4
        Me.Tab3DPoint.Text = "3Dポイント"
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(12, 108)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(345, 13)
        Me.Label80.TabIndex = 18
        Me.Label80.Text = "これらの設定はXYZの値(3Dポイント)を描画するときに使われます。"
        '
        'chk3DPointColZ
        '
        Me.chk3DPointColZ.AutoSize = True
        Me.chk3DPointColZ.Location = New System.Drawing.Point(408, 84)
        Me.chk3DPointColZ.Name = "chk3DPointColZ"
        Me.chk3DPointColZ.Size = New System.Drawing.Size(65, 17)
        Me.chk3DPointColZ.TabIndex = 16
        Me.chk3DPointColZ.Text = "色固定"
        Me.chk3DPointColZ.UseVisualStyleBackColor = True
        '
        'cmb3DPointZ
        '
        Me.cmb3DPointZ.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmb3DPointZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3DPointZ.FormattingEnabled = True
        Me.cmb3DPointZ.Location = New System.Drawing.Point(116, 80)
        Me.cmb3DPointZ.Name = "cmb3DPointZ"
        Me.cmb3DPointZ.Size = New System.Drawing.Size(80, 21)
        Me.cmb3DPointZ.TabIndex = 14
        '
        'chk3DPointZ
        '
        Me.chk3DPointZ.AutoSize = True
        Me.chk3DPointZ.Location = New System.Drawing.Point(8, 84)
        Me.chk3DPointZ.Name = "chk3DPointZ"
        Me.chk3DPointZ.Size = New System.Drawing.Size(94, 17)
        Me.chk3DPointZ.TabIndex = 13
        Me.chk3DPointZ.Text = "Z軸への垂線"
        Me.chk3DPointZ.UseVisualStyleBackColor = True
        '
        'chk3DPointColY
        '
        Me.chk3DPointColY.AutoSize = True
        Me.chk3DPointColY.Location = New System.Drawing.Point(408, 60)
        Me.chk3DPointColY.Name = "chk3DPointColY"
        Me.chk3DPointColY.Size = New System.Drawing.Size(65, 17)
        Me.chk3DPointColY.TabIndex = 11
        Me.chk3DPointColY.Text = "色固定"
        Me.chk3DPointColY.UseVisualStyleBackColor = True
        '
        'cmb3DPointY
        '
        Me.cmb3DPointY.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmb3DPointY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3DPointY.FormattingEnabled = True
        Me.cmb3DPointY.Location = New System.Drawing.Point(116, 56)
        Me.cmb3DPointY.Name = "cmb3DPointY"
        Me.cmb3DPointY.Size = New System.Drawing.Size(80, 21)
        Me.cmb3DPointY.TabIndex = 9
        '
        'chk3DPointY
        '
        Me.chk3DPointY.AutoSize = True
        Me.chk3DPointY.Location = New System.Drawing.Point(8, 60)
        Me.chk3DPointY.Name = "chk3DPointY"
        Me.chk3DPointY.Size = New System.Drawing.Size(95, 17)
        Me.chk3DPointY.TabIndex = 8
        Me.chk3DPointY.Text = "Y軸への垂線"
        Me.chk3DPointY.UseVisualStyleBackColor = True
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(336, 12)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(44, 13)
        Me.Label79.TabIndex = 6
        Me.Label79.Text = "線の色"
        '
        'chk3DPointColX
        '
        Me.chk3DPointColX.AutoSize = True
        Me.chk3DPointColX.Location = New System.Drawing.Point(408, 36)
        Me.chk3DPointColX.Name = "chk3DPointColX"
        Me.chk3DPointColX.Size = New System.Drawing.Size(65, 17)
        Me.chk3DPointColX.TabIndex = 5
        Me.chk3DPointColX.Text = "色固定"
        Me.chk3DPointColX.UseVisualStyleBackColor = True
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(228, 12)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(53, 13)
        Me.Label78.TabIndex = 3
        Me.Label78.Text = "線の太さ"
        '
        'cmb3DPointX
        '
        Me.cmb3DPointX.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmb3DPointX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3DPointX.FormattingEnabled = True
        Me.cmb3DPointX.Location = New System.Drawing.Point(116, 32)
        Me.cmb3DPointX.Name = "cmb3DPointX"
        Me.cmb3DPointX.Size = New System.Drawing.Size(80, 21)
        Me.cmb3DPointX.TabIndex = 2
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(128, 12)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(57, 13)
        Me.Label77.TabIndex = 1
        Me.Label77.Text = "線の種類"
        '
        'chk3DPointX
        '
        Me.chk3DPointX.AutoSize = True
        Me.chk3DPointX.Location = New System.Drawing.Point(8, 36)
        Me.chk3DPointX.Name = "chk3DPointX"
        Me.chk3DPointX.Size = New System.Drawing.Size(95, 17)
        Me.chk3DPointX.TabIndex = 0
        Me.chk3DPointX.Text = "X軸への垂線"
        Me.chk3DPointX.UseVisualStyleBackColor = True
        '
        'col3DPointZ
        '
        Me.col3DPointZ.Color = 0
        Me.col3DPointZ.Color2 = 0
        Me.col3DPointZ.DefaultColor = System.Drawing.Color.Black
        Me.col3DPointZ.DisableTransparent = False
        Me.col3DPointZ.Location = New System.Drawing.Point(320, 80)
        Me.col3DPointZ.Name = "col3DPointZ"
        Me.col3DPointZ.Size = New System.Drawing.Size(80, 21)
        Me.col3DPointZ.TabIndex = 17
        Me.col3DPointZ.ToolTipString = ""
        Me.col3DPointZ.Transparent = False
        '
        'txt3DPointZ
        '
        Me.txt3DPointZ.DisableAutoSelect = False
        Me.txt3DPointZ.DisableF2Edit = False
        Me.txt3DPointZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt3DPointZ.HandleReturn = False
        Me.txt3DPointZ.Location = New System.Drawing.Point(220, 80)
        Me.txt3DPointZ.Name = "txt3DPointZ"
        Me.txt3DPointZ.Size = New System.Drawing.Size(80, 20)
        Me.txt3DPointZ.TabIndex = 15
        Me.txt3DPointZ.Text = "1"
        '
        'col3DPointY
        '
        Me.col3DPointY.Color = 0
        Me.col3DPointY.Color2 = 0
        Me.col3DPointY.DefaultColor = System.Drawing.Color.Black
        Me.col3DPointY.DisableTransparent = False
        Me.col3DPointY.Location = New System.Drawing.Point(320, 56)
        Me.col3DPointY.Name = "col3DPointY"
        Me.col3DPointY.Size = New System.Drawing.Size(80, 21)
        Me.col3DPointY.TabIndex = 12
        Me.col3DPointY.ToolTipString = ""
        Me.col3DPointY.Transparent = False
        '
        'txt3DPointY
        '
        Me.txt3DPointY.DisableAutoSelect = False
        Me.txt3DPointY.DisableF2Edit = False
        Me.txt3DPointY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt3DPointY.HandleReturn = False
        Me.txt3DPointY.Location = New System.Drawing.Point(220, 56)
        Me.txt3DPointY.Name = "txt3DPointY"
        Me.txt3DPointY.Size = New System.Drawing.Size(80, 20)
        Me.txt3DPointY.TabIndex = 10
        Me.txt3DPointY.Text = "1"
        '
        'col3DPointX
        '
        Me.col3DPointX.Color = 0
        Me.col3DPointX.Color2 = 0
        Me.col3DPointX.DefaultColor = System.Drawing.Color.Black
        Me.col3DPointX.DisableTransparent = False
        Me.col3DPointX.Location = New System.Drawing.Point(320, 32)
        Me.col3DPointX.Name = "col3DPointX"
        Me.col3DPointX.Size = New System.Drawing.Size(80, 21)
        Me.col3DPointX.TabIndex = 7
        Me.col3DPointX.ToolTipString = ""
        Me.col3DPointX.Transparent = False
        '
        'txt3DPointX
        '
        Me.txt3DPointX.DisableAutoSelect = False
        Me.txt3DPointX.DisableF2Edit = False
        Me.txt3DPointX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt3DPointX.HandleReturn = False
        Me.txt3DPointX.Location = New System.Drawing.Point(220, 32)
        Me.txt3DPointX.Name = "txt3DPointX"
        Me.txt3DPointX.Size = New System.Drawing.Size(80, 20)
        Me.txt3DPointX.TabIndex = 4
        Me.txt3DPointX.Text = "1"
        '
        'TabBoundZ
        '
        Me.TabBoundZ.BackColor = System.Drawing.SystemColors.Control
        Me.TabBoundZ.Controls.Add(Me.txtUBoundZ)
        Me.TabBoundZ.Controls.Add(Me.chkUBoundZ)
        Me.TabBoundZ.Controls.Add(Me.chkLBoundZ)
        Me.TabBoundZ.Controls.Add(Me.txtLBoundZ)
        Me.TabBoundZ.Location = New System.Drawing.Point(4, 23)
        Me.TabBoundZ.Name = "TabBoundZ"
        Me.TabBoundZ.Size = New System.Drawing.Size(500, 181)
        Me.TabBoundZ.TabIndex = 5
        Me.TabBoundZ.Text = "描画制限"
        '
        'txtUBoundZ
        '
        Me.txtUBoundZ.DisableAutoSelect = False
        Me.txtUBoundZ.DisableF2Edit = False
        Me.txtUBoundZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUBoundZ.HandleReturn = False
        Me.txtUBoundZ.Location = New System.Drawing.Point(244, 32)
        Me.txtUBoundZ.Name = "txtUBoundZ"
        Me.txtUBoundZ.Size = New System.Drawing.Size(80, 20)
        Me.txtUBoundZ.TabIndex = 3
        Me.txtUBoundZ.Text = "0"
        '
        'chkUBoundZ
        '
        Me.chkUBoundZ.AutoSize = True
        Me.chkUBoundZ.Location = New System.Drawing.Point(12, 32)
        Me.chkUBoundZ.Name = "chkUBoundZ"
        Me.chkUBoundZ.Size = New System.Drawing.Size(224, 17)
        Me.chkUBoundZ.TabIndex = 2
        Me.chkUBoundZ.Text = "描画する面のZ座標の上限を設定する"
        Me.ToolTip1.SetToolTip(Me.chkUBoundZ, "すべての頂点のZ座標が上限値よりも小さい面だけを描画します。")
        Me.chkUBoundZ.UseVisualStyleBackColor = True
        '
        'chkLBoundZ
        '
        Me.chkLBoundZ.AutoSize = True
        Me.chkLBoundZ.Location = New System.Drawing.Point(12, 12)
        Me.chkLBoundZ.Name = "chkLBoundZ"
        Me.chkLBoundZ.Size = New System.Drawing.Size(224, 17)
        Me.chkLBoundZ.TabIndex = 0
        Me.chkLBoundZ.Text = "描画する面のZ座標の下限を設定する"
        Me.ToolTip1.SetToolTip(Me.chkLBoundZ, "すべての頂点のZ座標が下限値よりも大きい面だけを描画します。")
        Me.chkLBoundZ.UseVisualStyleBackColor = True
        '
        'txtLBoundZ
        '
        Me.txtLBoundZ.DisableAutoSelect = False
        Me.txtLBoundZ.DisableF2Edit = False
        Me.txtLBoundZ.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLBoundZ.HandleReturn = False
        Me.txtLBoundZ.Location = New System.Drawing.Point(244, 8)
        Me.txtLBoundZ.Name = "txtLBoundZ"
        Me.txtLBoundZ.Size = New System.Drawing.Size(80, 20)
        Me.txtLBoundZ.TabIndex = 1
        Me.txtLBoundZ.Text = "0"
        '
        'PopupMenuDemo
        '
        Me.PopupMenuDemo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuX2MinusY2, Me.MenuRide, Me.MenuBell, Me.MenuMountainHole, Me.MenuSinc, Me.MenuWave, Me.ToolStripSeparator1, Me.MenuHemisphere, Me.MenuDownHemisphere, Me.MenuSphere, Me.MenuHemisphereBottom1, Me.MenuHemisphereBottom, Me.MenuCone, Me.MenuConeBottom, Me.MenuDoughnut, Me.MenuY2Rotator, Me.MenuY2Rotator2, Me.MenuHypRotator, Me.MenuHypRotator2, Me.MenuSpiralPlane, Me.MenuSlantCircle, Me.ToolStripSeparator2, Me.MenuSpiral, Me.MenuVortex, Me.Menu3DLineSphere, Me.Menu3DLinePlane, Me.Menu3DLineDisk, Me.ToolStripSeparator3, Me.MenuXZLine})
        Me.PopupMenuDemo.Name = "PopupMenuDemo"
        Me.PopupMenuDemo.Size = New System.Drawing.Size(179, 594)
        '
        'MenuX2MinusY2
        '
        Me.MenuX2MinusY2.Name = "MenuX2MinusY2"
        Me.MenuX2MinusY2.Size = New System.Drawing.Size(178, 22)
        Me.MenuX2MinusY2.Text = "鞍(1)"
        '
        'MenuRide
        '
        Me.MenuRide.Name = "MenuRide"
        Me.MenuRide.Size = New System.Drawing.Size(178, 22)
        Me.MenuRide.Text = "鞍(2)"
        '
        'MenuBell
        '
        Me.MenuBell.Name = "MenuBell"
        Me.MenuBell.Size = New System.Drawing.Size(178, 22)
        Me.MenuBell.Text = "釣鐘"
        '
        'MenuMountainHole
        '
        Me.MenuMountainHole.Name = "MenuMountainHole"
        Me.MenuMountainHole.Size = New System.Drawing.Size(178, 22)
        Me.MenuMountainHole.Text = "山と穴"
        '
        'MenuSinc
        '
        Me.MenuSinc.Name = "MenuSinc"
        Me.MenuSinc.Size = New System.Drawing.Size(178, 22)
        Me.MenuSinc.Text = "波(1)"
        '
        'MenuWave
        '
        Me.MenuWave.Name = "MenuWave"
        Me.MenuWave.Size = New System.Drawing.Size(178, 22)
        Me.MenuWave.Text = "波(2)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(175, 6)
        '
        'MenuHemisphere
        '
        Me.MenuHemisphere.Name = "MenuHemisphere"
        Me.MenuHemisphere.Size = New System.Drawing.Size(178, 22)
        Me.MenuHemisphere.Text = "上半球"
        '
        'MenuDownHemisphere
        '
        Me.MenuDownHemisphere.Name = "MenuDownHemisphere"
        Me.MenuDownHemisphere.Size = New System.Drawing.Size(178, 22)
        Me.MenuDownHemisphere.Text = "下半球"
        '
        'MenuSphere
        '
        Me.MenuSphere.Name = "MenuSphere"
        Me.MenuSphere.Size = New System.Drawing.Size(178, 22)
        Me.MenuSphere.Text = "球"
        '
        'MenuHemisphereBottom1
        '
        Me.MenuHemisphereBottom1.Name = "MenuHemisphereBottom1"
        Me.MenuHemisphereBottom1.Size = New System.Drawing.Size(178, 22)
        Me.MenuHemisphereBottom1.Text = "半球と底面(1)"
        '
        'MenuHemisphereBottom
        '
        Me.MenuHemisphereBottom.Name = "MenuHemisphereBottom"
        Me.MenuHemisphereBottom.Size = New System.Drawing.Size(178, 22)
        Me.MenuHemisphereBottom.Text = "半球と底面(2)"
        '
        'MenuCone
        '
        Me.MenuCone.Name = "MenuCone"
        Me.MenuCone.Size = New System.Drawing.Size(178, 22)
        Me.MenuCone.Text = "円錐"
        '
        'MenuConeBottom
        '
        Me.MenuConeBottom.Name = "MenuConeBottom"
        Me.MenuConeBottom.Size = New System.Drawing.Size(178, 22)
        Me.MenuConeBottom.Text = "円錐と底面"
        '
        'MenuDoughnut
        '
        Me.MenuDoughnut.Name = "MenuDoughnut"
        Me.MenuDoughnut.Size = New System.Drawing.Size(178, 22)
        Me.MenuDoughnut.Text = "ドーナッツ"
        '
        'MenuY2Rotator
        '
        Me.MenuY2Rotator.Name = "MenuY2Rotator"
        Me.MenuY2Rotator.Size = New System.Drawing.Size(178, 22)
        Me.MenuY2Rotator.Text = "回転放物面(1)"
        '
        'MenuY2Rotator2
        '
        Me.MenuY2Rotator2.Name = "MenuY2Rotator2"
        Me.MenuY2Rotator2.Size = New System.Drawing.Size(178, 22)
        Me.MenuY2Rotator2.Text = "回転放物面(2)"
        '
        'MenuHypRotator
        '
        Me.MenuHypRotator.Name = "MenuHypRotator"
        Me.MenuHypRotator.Size = New System.Drawing.Size(178, 22)
        Me.MenuHypRotator.Text = "回転双曲面(1)"
        '
        'MenuHypRotator2
        '
        Me.MenuHypRotator2.Name = "MenuHypRotator2"
        Me.MenuHypRotator2.Size = New System.Drawing.Size(178, 22)
        Me.MenuHypRotator2.Text = "回転双曲面(2)"
        '
        'MenuSpiralPlane
        '
        Me.MenuSpiralPlane.Name = "MenuSpiralPlane"
        Me.MenuSpiralPlane.Size = New System.Drawing.Size(178, 22)
        Me.MenuSpiralPlane.Text = "らせん面"
        '
        'MenuSlantCircle
        '
        Me.MenuSlantCircle.Name = "MenuSlantCircle"
        Me.MenuSlantCircle.Size = New System.Drawing.Size(178, 22)
        Me.MenuSlantCircle.Text = "斜め円盤"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(175, 6)
        '
        'MenuSpiral
        '
        Me.MenuSpiral.Name = "MenuSpiral"
        Me.MenuSpiral.Size = New System.Drawing.Size(178, 22)
        Me.MenuSpiral.Text = "3Dライン-らせん"
        '
        'MenuVortex
        '
        Me.MenuVortex.Name = "MenuVortex"
        Me.MenuVortex.Size = New System.Drawing.Size(178, 22)
        Me.MenuVortex.Text = "3Dライン-渦巻き"
        '
        'Menu3DLineSphere
        '
        Me.Menu3DLineSphere.Name = "Menu3DLineSphere"
        Me.Menu3DLineSphere.Size = New System.Drawing.Size(178, 22)
        Me.Menu3DLineSphere.Text = "3Dライン-球"
        '
        'Menu3DLinePlane
        '
        Me.Menu3DLinePlane.Name = "Menu3DLinePlane"
        Me.Menu3DLinePlane.Size = New System.Drawing.Size(178, 22)
        Me.Menu3DLinePlane.Text = "3Dライン-平面"
        '
        'Menu3DLineDisk
        '
        Me.Menu3DLineDisk.Name = "Menu3DLineDisk"
        Me.Menu3DLineDisk.Size = New System.Drawing.Size(178, 22)
        Me.Menu3DLineDisk.Text = "3Dライン-円盤"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(175, 6)
        '
        'MenuXZLine
        '
        Me.MenuXZLine.Name = "MenuXZLine"
        Me.MenuXZLine.Size = New System.Drawing.Size(178, 22)
        Me.MenuXZLine.Text = "XZライン-ステップ応答"
        '
        'lblZoom
        '
        Me.lblZoom.AutoSize = True
        Me.lblZoom.Location = New System.Drawing.Point(8, 532)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(74, 13)
        Me.lblZoom.TabIndex = 47
        Me.lblZoom.Text = "近接歪み率:"
        '
        'txtZoom
        '
        Me.txtZoom.DisableF2Edit = False
        Me.txtZoom.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtZoom.Location = New System.Drawing.Point(101, 528)
        Me.txtZoom.Maximum = 100.0!
        Me.txtZoom.Minimum = 0.0!
        Me.txtZoom.Name = "txtZoom"
        Me.txtZoom.Size = New System.Drawing.Size(71, 20)
        Me.txtZoom.SmallChange = 1.0!
        Me.txtZoom.SpinDisabled = False
        Me.txtZoom.TabIndex = 47
        Me.txtZoom.Text = "0"
        Me.txtZoom.ToolTipString = "透視投影で手前を拡大する係数を0～100で設定します。"
        '
        'txtElevation
        '
        Me.txtElevation.DisableF2Edit = False
        Me.txtElevation.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtElevation.Location = New System.Drawing.Point(101, 504)
        Me.txtElevation.Maximum = 90.0!
        Me.txtElevation.Minimum = -90.0!
        Me.txtElevation.Name = "txtElevation"
        Me.txtElevation.Size = New System.Drawing.Size(71, 20)
        Me.txtElevation.SmallChange = 5.0!
        Me.txtElevation.SpinDisabled = False
        Me.txtElevation.TabIndex = 46
        Me.txtElevation.Text = "30"
        Me.txtElevation.ToolTipString = ""
        '
        'txtAzimuth
        '
        Me.txtAzimuth.DisableF2Edit = False
        Me.txtAzimuth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAzimuth.Location = New System.Drawing.Point(101, 480)
        Me.txtAzimuth.Maximum = 360.0!
        Me.txtAzimuth.Minimum = -360.0!
        Me.txtAzimuth.Name = "txtAzimuth"
        Me.txtAzimuth.Size = New System.Drawing.Size(71, 20)
        Me.txtAzimuth.SmallChange = 5.0!
        Me.txtAzimuth.SpinDisabled = False
        Me.txtAzimuth.TabIndex = 45
        Me.txtAzimuth.Text = "30"
        Me.txtAzimuth.ToolTipString = ""
        '
        'txtXFunc
        '
        Me.txtXFunc.DisableAutoSelect = False
        Me.txtXFunc.DisableF2Edit = False
        Me.txtXFunc.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXFunc.HandleReturn = False
        Me.txtXFunc.Location = New System.Drawing.Point(48, 104)
        Me.txtXFunc.Name = "txtXFunc"
        Me.txtXFunc.Size = New System.Drawing.Size(588, 20)
        Me.txtXFunc.TabIndex = 32
        '
        'txtNumT
        '
        Me.txtNumT.DisableAutoSelect = False
        Me.txtNumT.DisableF2Edit = False
        Me.txtNumT.Enabled = False
        Me.txtNumT.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumT.HandleReturn = False
        Me.txtNumT.Location = New System.Drawing.Point(428, 56)
        Me.txtNumT.Name = "txtNumT"
        Me.txtNumT.Size = New System.Drawing.Size(100, 20)
        Me.txtNumT.TabIndex = 21
        Me.txtNumT.Text = "200"
        '
        'txtMaxT
        '
        Me.txtMaxT.DisableAutoSelect = False
        Me.txtMaxT.DisableF2Edit = False
        Me.txtMaxT.Enabled = False
        Me.txtMaxT.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxT.HandleReturn = False
        Me.txtMaxT.Location = New System.Drawing.Point(428, 32)
        Me.txtMaxT.Name = "txtMaxT"
        Me.txtMaxT.Size = New System.Drawing.Size(100, 20)
        Me.txtMaxT.TabIndex = 19
        Me.txtMaxT.Text = "3"
        '
        'txtMinT
        '
        Me.txtMinT.DisableAutoSelect = False
        Me.txtMinT.DisableF2Edit = False
        Me.txtMinT.Enabled = False
        Me.txtMinT.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinT.HandleReturn = False
        Me.txtMinT.Location = New System.Drawing.Point(428, 8)
        Me.txtMinT.Name = "txtMinT"
        Me.txtMinT.Size = New System.Drawing.Size(100, 20)
        Me.txtMinT.TabIndex = 17
        Me.txtMinT.Text = "-3"
        '
        'txtNumLines
        '
        Me.txtNumLines.DisableAutoSelect = False
        Me.txtNumLines.DisableF2Edit = False
        Me.txtNumLines.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumLines.HandleReturn = False
        Me.txtNumLines.Location = New System.Drawing.Point(252, 80)
        Me.txtNumLines.Name = "txtNumLines"
        Me.txtNumLines.Size = New System.Drawing.Size(100, 20)
        Me.txtNumLines.TabIndex = 15
        Me.txtNumLines.Text = "30"
        '
        'txtPoints2
        '
        Me.txtPoints2.DisableAutoSelect = False
        Me.txtPoints2.DisableF2Edit = False
        Me.txtPoints2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPoints2.HandleReturn = False
        Me.txtPoints2.Location = New System.Drawing.Point(252, 56)
        Me.txtPoints2.Name = "txtPoints2"
        Me.txtPoints2.Size = New System.Drawing.Size(100, 20)
        Me.txtPoints2.TabIndex = 13
        Me.txtPoints2.Text = "200"
        '
        'txtMax2
        '
        Me.txtMax2.DisableAutoSelect = False
        Me.txtMax2.DisableF2Edit = False
        Me.txtMax2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMax2.HandleReturn = False
        Me.txtMax2.Location = New System.Drawing.Point(252, 32)
        Me.txtMax2.Name = "txtMax2"
        Me.txtMax2.Size = New System.Drawing.Size(100, 20)
        Me.txtMax2.TabIndex = 11
        Me.txtMax2.Text = "3"
        '
        'txtMin2
        '
        Me.txtMin2.DisableAutoSelect = False
        Me.txtMin2.DisableF2Edit = False
        Me.txtMin2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMin2.HandleReturn = False
        Me.txtMin2.Location = New System.Drawing.Point(252, 8)
        Me.txtMin2.Name = "txtMin2"
        Me.txtMin2.Size = New System.Drawing.Size(100, 20)
        Me.txtMin2.TabIndex = 9
        Me.txtMin2.Text = "-3"
        '
        'txtNumLines2
        '
        Me.txtNumLines2.DisableAutoSelect = False
        Me.txtNumLines2.DisableF2Edit = False
        Me.txtNumLines2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumLines2.HandleReturn = False
        Me.txtNumLines2.Location = New System.Drawing.Point(76, 80)
        Me.txtNumLines2.Name = "txtNumLines2"
        Me.txtNumLines2.Size = New System.Drawing.Size(100, 20)
        Me.txtNumLines2.TabIndex = 7
        Me.txtNumLines2.Text = "30"
        '
        'txtPoints
        '
        Me.txtPoints.DisableAutoSelect = False
        Me.txtPoints.DisableF2Edit = False
        Me.txtPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPoints.HandleReturn = False
        Me.txtPoints.Location = New System.Drawing.Point(76, 56)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(100, 20)
        Me.txtPoints.TabIndex = 5
        Me.txtPoints.Text = "200"
        '
        'txtMax
        '
        Me.txtMax.DisableAutoSelect = False
        Me.txtMax.DisableF2Edit = False
        Me.txtMax.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMax.HandleReturn = False
        Me.txtMax.Location = New System.Drawing.Point(76, 32)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(100, 20)
        Me.txtMax.TabIndex = 3
        Me.txtMax.Text = "3"
        '
        'txtMin
        '
        Me.txtMin.DisableAutoSelect = False
        Me.txtMin.DisableF2Edit = False
        Me.txtMin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMin.HandleReturn = False
        Me.txtMin.Location = New System.Drawing.Point(76, 8)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(100, 20)
        Me.txtMin.TabIndex = 1
        Me.txtMin.Text = "-3"
        '
        'frmFuncXYZ
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(755, 571)
        Me.Controls.Add(Me.txtZoom)
        Me.Controls.Add(Me.lblZoom)
        Me.Controls.Add(Me.TabStrip1)
        Me.Controls.Add(Me.frameRay)
        Me.Controls.Add(Me.frameContour)
        Me.Controls.Add(Me.frameColorMap)
        Me.Controls.Add(Me.txtElevation)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtAzimuth)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.chkIgnoreY)
        Me.Controls.Add(Me.chkIgnoreX)
        Me.Controls.Add(Me.chkUseXY)
        Me.Controls.Add(Me.chkUserAxis)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.frameFace)
        Me.Controls.Add(Me.framePlot)
        Me.Controls.Add(Me.cmbPlotStyle)
        Me.Controls.Add(Me.optDataType_2)
        Me.Controls.Add(Me.optDataType_1)
        Me.Controls.Add(Me.optDataType_0)
        Me.Controls.Add(Me.txtXFunc)
        Me.Controls.Add(Me.lblXFunc)
        Me.Controls.Add(Me.cmdWizard)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkYAxisData)
        Me.Controls.Add(Me.chkXAxisData)
        Me.Controls.Add(Me.cmdMinMax)
        Me.Controls.Add(Me.cmdWorksheet)
        Me.Controls.Add(Me.chkUseData)
        Me.Controls.Add(Me.txtNumT)
        Me.Controls.Add(Me.lblNumT)
        Me.Controls.Add(Me.txtMaxT)
        Me.Controls.Add(Me.lblMaxT)
        Me.Controls.Add(Me.txtMinT)
        Me.Controls.Add(Me.lblMinT)
        Me.Controls.Add(Me.txtNumLines)
        Me.Controls.Add(Me.lblNumLines)
        Me.Controls.Add(Me.txtPoints2)
        Me.Controls.Add(Me.lblPoints2)
        Me.Controls.Add(Me.txtMax2)
        Me.Controls.Add(Me.lblMax2)
        Me.Controls.Add(Me.txtMin2)
        Me.Controls.Add(Me.lblMin2)
        Me.Controls.Add(Me.txtNumLines2)
        Me.Controls.Add(Me.lblNumLines2)
        Me.Controls.Add(Me.txtPoints)
        Me.Controls.Add(Me.lblPoints)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.lblMin)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFuncXYZ"
        Me.ShowInTaskbar = False
        Me.Text = "3次元プロットの設定"
        Me.framePlot.ResumeLayout(False)
        Me.framePlot.PerformLayout()
        Me.frameFace.ResumeLayout(False)
        Me.frameFace.PerformLayout()
        Me.frameColorMap.ResumeLayout(False)
        Me.frameColorMap.PerformLayout()
        Me.frameRay.ResumeLayout(False)
        Me.frameRay.PerformLayout()
        Me.frameContour.ResumeLayout(False)
        Me.frameContour.PerformLayout()
        Me.TabStrip1.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        Me.TabAxisX.ResumeLayout(False)
        Me.TabAxisX.PerformLayout()
        Me.TabAxisY.ResumeLayout(False)
        Me.TabAxisY.PerformLayout()
        Me.TabAxisZ.ResumeLayout(False)
        Me.TabAxisZ.PerformLayout()
        Me.Tab3DPoint.ResumeLayout(False)
        Me.Tab3DPoint.PerformLayout()
        Me.TabBoundZ.ResumeLayout(False)
        Me.TabBoundZ.PerformLayout()
        Me.PopupMenuDemo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
