Partial Class frmFunc2
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.PopupMenuCommentEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCommentUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCommentCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCommentCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCommentPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCommentDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCommentClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCommentCopyTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCommentCopyCrLf = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCommentCopyReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCommentSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkUserAxis = New System.Windows.Forms.CheckBox()
        Me.cmdCalc = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLimX2 = New MetafileComposer.XCombo()
        Me.txtLimX1 = New MetafileComposer.XCombo()
        Me.chkKeepLimitX = New System.Windows.Forms.CheckBox()
        Me.chkLogX = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtLimY2 = New MetafileComposer.XCombo()
        Me.txtLimY1 = New MetafileComposer.XCombo()
        Me.chkKeepLimitY = New System.Windows.Forms.CheckBox()
        Me.chkLogY = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkExchange = New System.Windows.Forms.CheckBox()
        Me.chkClosed = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdWizard = New System.Windows.Forms.Button()
        Me.cmdString = New System.Windows.Forms.Button()
        Me.PopupMenuWizard1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuSineWave = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTriWave = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuSinc = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuNormPDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuSinTaylor = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCosTaylor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuLeastSquare = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuNonlinearLS = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuDataSheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuWizard2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuPolygon = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuStar = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuStar2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuFlower = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuFlower2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuArc = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPie = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuSpring = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuSpiral = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTornado = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuSaw = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPulse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuCircles = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuArcs = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuSpiralCircles = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEllipses = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRadiation = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRadiationEllipses = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPolygonDiagonal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuCycloid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCycloid_Cycloid = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuCycloid_EpiCycloid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCycloid_Cardioid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCycloid_Nephroid = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuCycloid_HypoCycloid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCycloid_Deltoid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCycloid_Asteroid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTrochoid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTrochoid_Trochoid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTrochoid_EpiTrochoid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTrochoid_HypoTrochoid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuAsteroid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCardioid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuConchoid = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuConchoid_Nicomedes = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuConchoid_deSluze = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuKepler = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuKepler_SimpleFolium = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuKepler_BiFolium = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuKepler_TriFolium = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuKepler_SuperImpose = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRose = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRose_Natural = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuRose_Fractional = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuDescartes = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuBernoulli = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPascal = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEightCurve = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuTransfer_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTransfer_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTransfer_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTransfer_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTransfer_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTransfer_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdExt = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdPaste = New System.Windows.Forms.Button()
        Me.txtXFunc = New MetafileComposer.XText()
        Me.txtYFunc = New MetafileComposer.XText()
        Me.txtLoop = New MetafileComposer.XText()
        Me.txtPoints = New MetafileComposer.XText()
        Me.txtMax = New MetafileComposer.XText()
        Me.txtMin = New MetafileComposer.XText()
        Me.PopupMenuCopy = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCopyFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyParam = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopyValues = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCommentEdit.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PopupMenuWizard1.SuspendLayout()
        Me.PopupMenuWizard2.SuspendLayout()
        Me.PopupMenuCopy.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tの最小値(&I):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Tの最大値(&A):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "描画点数(&P):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "X = &F(T):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Y = &G(T):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 132)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "拡張処理(&D):"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 156)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "コメント(&N):"
        '
        'txtComment
        '
        Me.txtComment.ContextMenuStrip = Me.PopupMenuCommentEdit
        Me.txtComment.Location = New System.Drawing.Point(96, 152)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(376, 140)
        Me.txtComment.TabIndex = 14
        '
        'PopupMenuCommentEdit
        '
        Me.PopupMenuCommentEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCommentUndo, Me.ToolStripSeparator6, Me.MenuCommentCut, Me.MenuCommentCopy, Me.MenuCommentPaste, Me.MenuCommentDelete, Me.MenuCommentClear, Me.ToolStripSeparator7, Me.MenuCommentCopyTab, Me.MenuCommentCopyCrLf, Me.MenuCommentCopyReplace, Me.ToolStripSeparator8, Me.MenuCommentSelectAll})
        Me.PopupMenuCommentEdit.Name = "PopupMenuCommentEdit"
        Me.PopupMenuCommentEdit.Size = New System.Drawing.Size(293, 242)
        '
        'MenuCommentUndo
        '
        Me.MenuCommentUndo.Name = "MenuCommentUndo"
        Me.MenuCommentUndo.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentUndo.Text = "元に戻す(&U)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(289, 6)
        '
        'MenuCommentCut
        '
        Me.MenuCommentCut.Name = "MenuCommentCut"
        Me.MenuCommentCut.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentCut.Text = "切り取り(&T)"
        '
        'MenuCommentCopy
        '
        Me.MenuCommentCopy.Name = "MenuCommentCopy"
        Me.MenuCommentCopy.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentCopy.Text = "コピー(&C)"
        '
        'MenuCommentPaste
        '
        Me.MenuCommentPaste.Name = "MenuCommentPaste"
        Me.MenuCommentPaste.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentPaste.Text = "貼り付け(&P)"
        '
        'MenuCommentDelete
        '
        Me.MenuCommentDelete.Name = "MenuCommentDelete"
        Me.MenuCommentDelete.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentDelete.Text = "削除(&L)"
        '
        'MenuCommentClear
        '
        Me.MenuCommentClear.Name = "MenuCommentClear"
        Me.MenuCommentClear.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentClear.Text = "すべてクリア(&R)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(289, 6)
        '
        'MenuCommentCopyTab
        '
        Me.MenuCommentCopyTab.Name = "MenuCommentCopyTab"
        Me.MenuCommentCopyTab.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentCopyTab.Text = "イコール(=)よりも右側をタブ区切りでコピー(&M)"
        '
        'MenuCommentCopyCrLf
        '
        Me.MenuCommentCopyCrLf.Name = "MenuCommentCopyCrLf"
        Me.MenuCommentCopyCrLf.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentCopyCrLf.Text = "イコール(=)よりも右側を改行区切りでコピー(&N)"
        '
        'MenuCommentCopyReplace
        '
        Me.MenuCommentCopyReplace.Name = "MenuCommentCopyReplace"
        Me.MenuCommentCopyReplace.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentCopyReplace.Text = "イコール(=)をタブに置換してコピー(&O)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(289, 6)
        '
        'MenuCommentSelectAll
        '
        Me.MenuCommentSelectAll.Name = "MenuCommentSelectAll"
        Me.MenuCommentSelectAll.Size = New System.Drawing.Size(292, 22)
        Me.MenuCommentSelectAll.Text = "すべて選択(&A)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 304)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "座標軸:"
        '
        'chkUserAxis
        '
        Me.chkUserAxis.AutoSize = True
        Me.chkUserAxis.Location = New System.Drawing.Point(68, 304)
        Me.chkUserAxis.Name = "chkUserAxis"
        Me.chkUserAxis.Size = New System.Drawing.Size(175, 17)
        Me.chkUserAxis.TabIndex = 16
        Me.chkUserAxis.Text = "座標軸の設定を適用する(&U)"
        Me.ToolTip1.SetToolTip(Me.chkUserAxis, "指定した座標軸を使って関数を表示します。")
        Me.chkUserAxis.UseVisualStyleBackColor = True
        '
        'cmdCalc
        '
        Me.cmdCalc.Location = New System.Drawing.Point(264, 300)
        Me.cmdCalc.Name = "cmdCalc"
        Me.cmdCalc.Size = New System.Drawing.Size(208, 24)
        Me.cmdCalc.TabIndex = 17
        Me.cmdCalc.Text = "関数の最小値と最大値(&M)"
        Me.cmdCalc.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLimX2)
        Me.GroupBox1.Controls.Add(Me.txtLimX1)
        Me.GroupBox1.Controls.Add(Me.chkKeepLimitX)
        Me.GroupBox1.Controls.Add(Me.chkLogX)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(64, 328)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 116)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "&X軸:"
        '
        'txtLimX2
        '
        Me.txtLimX2.DisableAutoSelect = False
        Me.txtLimX2.DisableF2Edit = False
        Me.txtLimX2.FormattingEnabled = True
        Me.txtLimX2.HandleReturn = False
        Me.txtLimX2.Location = New System.Drawing.Point(60, 45)
        Me.txtLimX2.Name = "txtLimX2"
        Me.txtLimX2.Size = New System.Drawing.Size(128, 21)
        Me.txtLimX2.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtLimX2, "X軸の最大値を（対数変換前の値で）設定します。")
        '
        'txtLimX1
        '
        Me.txtLimX1.DisableAutoSelect = False
        Me.txtLimX1.DisableF2Edit = False
        Me.txtLimX1.FormattingEnabled = True
        Me.txtLimX1.HandleReturn = False
        Me.txtLimX1.Location = New System.Drawing.Point(60, 21)
        Me.txtLimX1.Name = "txtLimX1"
        Me.txtLimX1.Size = New System.Drawing.Size(128, 21)
        Me.txtLimX1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtLimX1, "X軸の最小値を（対数変換前の値で）設定します。")
        '
        'chkKeepLimitX
        '
        Me.chkKeepLimitX.AutoSize = True
        Me.chkKeepLimitX.Location = New System.Drawing.Point(60, 92)
        Me.chkKeepLimitX.Name = "chkKeepLimitX"
        Me.chkKeepLimitX.Size = New System.Drawing.Size(88, 17)
        Me.chkKeepLimitX.TabIndex = 5
        Me.chkKeepLimitX.Text = "軸内に制限"
        Me.chkKeepLimitX.UseVisualStyleBackColor = True
        '
        'chkLogX
        '
        Me.chkLogX.AutoSize = True
        Me.chkLogX.Location = New System.Drawing.Point(60, 72)
        Me.chkLogX.Name = "chkLogX"
        Me.chkLogX.Size = New System.Drawing.Size(86, 17)
        Me.chkLogX.TabIndex = 4
        Me.chkLogX.Text = "対数目盛り"
        Me.chkLogX.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "最大値"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "最小値"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtLimY2)
        Me.GroupBox2.Controls.Add(Me.txtLimY1)
        Me.GroupBox2.Controls.Add(Me.chkKeepLimitY)
        Me.GroupBox2.Controls.Add(Me.chkLogY)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(272, 328)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 116)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "&Y軸:"
        '
        'txtLimY2
        '
        Me.txtLimY2.DisableAutoSelect = False
        Me.txtLimY2.DisableF2Edit = False
        Me.txtLimY2.FormattingEnabled = True
        Me.txtLimY2.HandleReturn = False
        Me.txtLimY2.Location = New System.Drawing.Point(60, 45)
        Me.txtLimY2.Name = "txtLimY2"
        Me.txtLimY2.Size = New System.Drawing.Size(128, 21)
        Me.txtLimY2.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtLimY2, "Y軸の最大値を（対数変換前の値で）設定します。")
        '
        'txtLimY1
        '
        Me.txtLimY1.DisableAutoSelect = False
        Me.txtLimY1.DisableF2Edit = False
        Me.txtLimY1.FormattingEnabled = True
        Me.txtLimY1.HandleReturn = False
        Me.txtLimY1.Location = New System.Drawing.Point(60, 21)
        Me.txtLimY1.Name = "txtLimY1"
        Me.txtLimY1.Size = New System.Drawing.Size(128, 21)
        Me.txtLimY1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtLimY1, "Y軸の最小値を（対数変換前の値で）設定します。")
        '
        'chkKeepLimitY
        '
        Me.chkKeepLimitY.AutoSize = True
        Me.chkKeepLimitY.Location = New System.Drawing.Point(60, 92)
        Me.chkKeepLimitY.Name = "chkKeepLimitY"
        Me.chkKeepLimitY.Size = New System.Drawing.Size(88, 17)
        Me.chkKeepLimitY.TabIndex = 5
        Me.chkKeepLimitY.Text = "軸内に制限"
        Me.chkKeepLimitY.UseVisualStyleBackColor = True
        '
        'chkLogY
        '
        Me.chkLogY.AutoSize = True
        Me.chkLogY.Location = New System.Drawing.Point(60, 72)
        Me.chkLogY.Name = "chkLogY"
        Me.chkLogY.Size = New System.Drawing.Size(86, 17)
        Me.chkLogY.TabIndex = 4
        Me.chkLogY.Text = "対数目盛り"
        Me.chkLogY.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(46, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "最大値"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(46, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "最小値"
        '
        'chkExchange
        '
        Me.chkExchange.AutoSize = True
        Me.chkExchange.Location = New System.Drawing.Point(300, 12)
        Me.chkExchange.Name = "chkExchange"
        Me.chkExchange.Size = New System.Drawing.Size(160, 17)
        Me.chkExchange.TabIndex = 19
        Me.chkExchange.Text = "X軸とY軸を入れ替える(&R)"
        Me.chkExchange.UseVisualStyleBackColor = True
        '
        'chkClosed
        '
        Me.chkClosed.AutoSize = True
        Me.chkClosed.Location = New System.Drawing.Point(300, 36)
        Me.chkClosed.Name = "chkClosed"
        Me.chkClosed.Size = New System.Drawing.Size(160, 17)
        Me.chkClosed.TabIndex = 20
        Me.chkClosed.Text = "最初と最後の点を結ぶ(&B)"
        Me.chkClosed.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(480, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(480, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdWizard
        '
        Me.cmdWizard.Location = New System.Drawing.Point(480, 86)
        Me.cmdWizard.Name = "cmdWizard"
        Me.cmdWizard.Size = New System.Drawing.Size(100, 24)
        Me.cmdWizard.TabIndex = 23
        Me.cmdWizard.Text = "ウィザード(&W)"
        Me.cmdWizard.UseVisualStyleBackColor = True
        '
        'cmdString
        '
        Me.cmdString.Location = New System.Drawing.Point(480, 112)
        Me.cmdString.Name = "cmdString"
        Me.cmdString.Size = New System.Drawing.Size(100, 24)
        Me.cmdString.TabIndex = 24
        Me.cmdString.Text = "文字列(&S)..."
        Me.ToolTip1.SetToolTip(Me.cmdString, "回り込み表示する文字列を設定します。")
        Me.cmdString.UseVisualStyleBackColor = True
        '
        'PopupMenuWizard1
        '
        Me.PopupMenuWizard1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuSineWave, Me.PopupMenuTriWave, Me.PopupMenuSinc, Me.PopupMenuNormPDF, Me.PopupMenuSinTaylor, Me.PopupMenuCosTaylor, Me.ToolStripSeparator1, Me.PopupMenuLeastSquare, Me.PopupMenuNonlinearLS, Me.PopupMenuDataSheet})
        Me.PopupMenuWizard1.Name = "PopupMenuWizard1"
        Me.PopupMenuWizard1.Size = New System.Drawing.Size(229, 208)
        '
        'PopupMenuSineWave
        '
        Me.PopupMenuSineWave.Name = "PopupMenuSineWave"
        Me.PopupMenuSineWave.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuSineWave.Text = "サイン波(&S)..."
        '
        'PopupMenuTriWave
        '
        Me.PopupMenuTriWave.Name = "PopupMenuTriWave"
        Me.PopupMenuTriWave.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuTriWave.Text = "三角波(&T)..."
        '
        'PopupMenuSinc
        '
        Me.PopupMenuSinc.Name = "PopupMenuSinc"
        Me.PopupMenuSinc.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuSinc.Text = "sinc関数(&C)..."
        '
        'PopupMenuNormPDF
        '
        Me.PopupMenuNormPDF.Name = "PopupMenuNormPDF"
        Me.PopupMenuNormPDF.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuNormPDF.Text = "正規分布の確率密度関数(&P)..."
        '
        'PopupMenuSinTaylor
        '
        Me.PopupMenuSinTaylor.Name = "PopupMenuSinTaylor"
        Me.PopupMenuSinTaylor.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuSinTaylor.Text = "サイン波のテイラー展開(&W)..."
        '
        'PopupMenuCosTaylor
        '
        Me.PopupMenuCosTaylor.Name = "PopupMenuCosTaylor"
        Me.PopupMenuCosTaylor.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuCosTaylor.Text = "コサイン波のテイラー展開(&V)..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(225, 6)
        '
        'PopupMenuLeastSquare
        '
        Me.PopupMenuLeastSquare.Name = "PopupMenuLeastSquare"
        Me.PopupMenuLeastSquare.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuLeastSquare.Text = "直線近似(&L)..."
        '
        'PopupMenuNonlinearLS
        '
        Me.PopupMenuNonlinearLS.Name = "PopupMenuNonlinearLS"
        Me.PopupMenuNonlinearLS.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuNonlinearLS.Text = "関数近似(&N)..."
        '
        'PopupMenuDataSheet
        '
        Me.PopupMenuDataSheet.Name = "PopupMenuDataSheet"
        Me.PopupMenuDataSheet.Size = New System.Drawing.Size(228, 22)
        Me.PopupMenuDataSheet.Text = "データシート(&D)..."
        '
        'PopupMenuWizard2
        '
        Me.PopupMenuWizard2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuPolygon, Me.PopupMenuStar, Me.PopupMenuStar2, Me.PopupMenuFlower, Me.PopupMenuFlower2, Me.PopupMenuArc, Me.PopupMenuPie, Me.PopupMenuSpring, Me.PopupMenuSpiral, Me.PopupMenuTornado, Me.PopupMenuSaw, Me.PopupMenuPulse, Me.ToolStripSeparator2, Me.PopupMenuCircles, Me.PopupMenuArcs, Me.PopupMenuSpiralCircles, Me.PopupMenuEllipses, Me.PopupMenuRadiation, Me.PopupMenuRadiationEllipses, Me.PopupMenuPolygonDiagonal, Me.ToolStripSeparator3, Me.PopupMenuCycloid, Me.PopupMenuTrochoid, Me.PopupMenuAsteroid, Me.PopupMenuCardioid, Me.PopupMenuConchoid, Me.PopupMenuKepler, Me.PopupMenuRose, Me.PopupMenuDescartes, Me.PopupMenuBernoulli, Me.PopupMenuPascal, Me.PopupMenuEightCurve, Me.ToolStripSeparator9, Me.PopupMenuTransfer_0, Me.PopupMenuTransfer_1, Me.PopupMenuTransfer_2, Me.PopupMenuTransfer_3, Me.PopupMenuTransfer_4, Me.PopupMenuTransfer_5})
        Me.PopupMenuWizard2.Name = "PopupMenuWizard2"
        Me.PopupMenuWizard2.Size = New System.Drawing.Size(189, 814)
        '
        'PopupMenuPolygon
        '
        Me.PopupMenuPolygon.Name = "PopupMenuPolygon"
        Me.PopupMenuPolygon.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuPolygon.Text = "正多角形..."
        '
        'PopupMenuStar
        '
        Me.PopupMenuStar.Name = "PopupMenuStar"
        Me.PopupMenuStar.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuStar.Text = "星形..."
        '
        'PopupMenuStar2
        '
        Me.PopupMenuStar2.Name = "PopupMenuStar2"
        Me.PopupMenuStar2.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuStar2.Text = "星形2..."
        '
        'PopupMenuFlower
        '
        Me.PopupMenuFlower.Name = "PopupMenuFlower"
        Me.PopupMenuFlower.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuFlower.Text = "花びら..."
        '
        'PopupMenuFlower2
        '
        Me.PopupMenuFlower2.Name = "PopupMenuFlower2"
        Me.PopupMenuFlower2.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuFlower2.Text = "花びら2..."
        '
        'PopupMenuArc
        '
        Me.PopupMenuArc.Name = "PopupMenuArc"
        Me.PopupMenuArc.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuArc.Text = "円弧..."
        '
        'PopupMenuPie
        '
        Me.PopupMenuPie.Name = "PopupMenuPie"
        Me.PopupMenuPie.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuPie.Text = "扇形..."
        '
        'PopupMenuSpring
        '
        Me.PopupMenuSpring.Name = "PopupMenuSpring"
        Me.PopupMenuSpring.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuSpring.Text = "ばね..."
        '
        'PopupMenuSpiral
        '
        Me.PopupMenuSpiral.Name = "PopupMenuSpiral"
        Me.PopupMenuSpiral.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuSpiral.Text = "渦巻き..."
        '
        'PopupMenuTornado
        '
        Me.PopupMenuTornado.Name = "PopupMenuTornado"
        Me.PopupMenuTornado.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTornado.Text = "竜巻..."
        '
        'PopupMenuSaw
        '
        Me.PopupMenuSaw.Name = "PopupMenuSaw"
        Me.PopupMenuSaw.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuSaw.Text = "のこぎり波..."
        '
        'PopupMenuPulse
        '
        Me.PopupMenuPulse.Name = "PopupMenuPulse"
        Me.PopupMenuPulse.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuPulse.Text = "パルス..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(185, 6)
        '
        'PopupMenuCircles
        '
        Me.PopupMenuCircles.Name = "PopupMenuCircles"
        Me.PopupMenuCircles.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuCircles.Text = "同心円..."
        '
        'PopupMenuArcs
        '
        Me.PopupMenuArcs.Name = "PopupMenuArcs"
        Me.PopupMenuArcs.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuArcs.Text = "同心円弧..."
        '
        'PopupMenuSpiralCircles
        '
        Me.PopupMenuSpiralCircles.Name = "PopupMenuSpiralCircles"
        Me.PopupMenuSpiralCircles.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuSpiralCircles.Text = "渦巻き円..."
        '
        'PopupMenuEllipses
        '
        Me.PopupMenuEllipses.Name = "PopupMenuEllipses"
        Me.PopupMenuEllipses.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuEllipses.Text = "楕円軌道..."
        '
        'PopupMenuRadiation
        '
        Me.PopupMenuRadiation.Name = "PopupMenuRadiation"
        Me.PopupMenuRadiation.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuRadiation.Text = "放射..."
        '
        'PopupMenuRadiationEllipses
        '
        Me.PopupMenuRadiationEllipses.Name = "PopupMenuRadiationEllipses"
        Me.PopupMenuRadiationEllipses.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuRadiationEllipses.Text = "放射楕円..."
        '
        'PopupMenuPolygonDiagonal
        '
        Me.PopupMenuPolygonDiagonal.Name = "PopupMenuPolygonDiagonal"
        Me.PopupMenuPolygonDiagonal.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuPolygonDiagonal.Text = "正多角形対角線..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(185, 6)
        '
        'PopupMenuCycloid
        '
        Me.PopupMenuCycloid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuCycloid_Cycloid, Me.ToolStripSeparator4, Me.PopupMenuCycloid_EpiCycloid, Me.PopupMenuCycloid_Cardioid, Me.PopupMenuCycloid_Nephroid, Me.ToolStripSeparator5, Me.PopupMenuCycloid_HypoCycloid, Me.PopupMenuCycloid_Deltoid, Me.PopupMenuCycloid_Asteroid})
        Me.PopupMenuCycloid.Name = "PopupMenuCycloid"
        Me.PopupMenuCycloid.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuCycloid.Text = "サイクロイド"
        '
        'PopupMenuCycloid_Cycloid
        '
        Me.PopupMenuCycloid_Cycloid.Name = "PopupMenuCycloid_Cycloid"
        Me.PopupMenuCycloid_Cycloid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_Cycloid.Text = "サイクロイド"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(174, 6)
        '
        'PopupMenuCycloid_EpiCycloid
        '
        Me.PopupMenuCycloid_EpiCycloid.Name = "PopupMenuCycloid_EpiCycloid"
        Me.PopupMenuCycloid_EpiCycloid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_EpiCycloid.Text = "エピサイクロイド"
        '
        'PopupMenuCycloid_Cardioid
        '
        Me.PopupMenuCycloid_Cardioid.Name = "PopupMenuCycloid_Cardioid"
        Me.PopupMenuCycloid_Cardioid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_Cardioid.Text = "カーディオイド(心臓形)"
        '
        'PopupMenuCycloid_Nephroid
        '
        Me.PopupMenuCycloid_Nephroid.Name = "PopupMenuCycloid_Nephroid"
        Me.PopupMenuCycloid_Nephroid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_Nephroid.Text = "ネフロイド(腎臓形)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(174, 6)
        '
        'PopupMenuCycloid_HypoCycloid
        '
        Me.PopupMenuCycloid_HypoCycloid.Name = "PopupMenuCycloid_HypoCycloid"
        Me.PopupMenuCycloid_HypoCycloid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_HypoCycloid.Text = "ハイポサイクロイド"
        '
        'PopupMenuCycloid_Deltoid
        '
        Me.PopupMenuCycloid_Deltoid.Name = "PopupMenuCycloid_Deltoid"
        Me.PopupMenuCycloid_Deltoid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_Deltoid.Text = "デルトイド(Δ形)"
        '
        'PopupMenuCycloid_Asteroid
        '
        Me.PopupMenuCycloid_Asteroid.Name = "PopupMenuCycloid_Asteroid"
        Me.PopupMenuCycloid_Asteroid.Size = New System.Drawing.Size(177, 22)
        Me.PopupMenuCycloid_Asteroid.Text = "アステロイド(星芒形)"
        '
        'PopupMenuTrochoid
        '
        Me.PopupMenuTrochoid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTrochoid_Trochoid, Me.PopupMenuTrochoid_EpiTrochoid, Me.PopupMenuTrochoid_HypoTrochoid})
        Me.PopupMenuTrochoid.Name = "PopupMenuTrochoid"
        Me.PopupMenuTrochoid.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTrochoid.Text = "トロコイド"
        '
        'PopupMenuTrochoid_Trochoid
        '
        Me.PopupMenuTrochoid_Trochoid.Name = "PopupMenuTrochoid_Trochoid"
        Me.PopupMenuTrochoid_Trochoid.Size = New System.Drawing.Size(144, 22)
        Me.PopupMenuTrochoid_Trochoid.Text = "トロコイド"
        '
        'PopupMenuTrochoid_EpiTrochoid
        '
        Me.PopupMenuTrochoid_EpiTrochoid.Name = "PopupMenuTrochoid_EpiTrochoid"
        Me.PopupMenuTrochoid_EpiTrochoid.Size = New System.Drawing.Size(144, 22)
        Me.PopupMenuTrochoid_EpiTrochoid.Text = "エピトロコイド"
        '
        'PopupMenuTrochoid_HypoTrochoid
        '
        Me.PopupMenuTrochoid_HypoTrochoid.Name = "PopupMenuTrochoid_HypoTrochoid"
        Me.PopupMenuTrochoid_HypoTrochoid.Size = New System.Drawing.Size(144, 22)
        Me.PopupMenuTrochoid_HypoTrochoid.Text = "ハイポトロコイド"
        '
        'PopupMenuAsteroid
        '
        Me.PopupMenuAsteroid.Name = "PopupMenuAsteroid"
        Me.PopupMenuAsteroid.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuAsteroid.Text = "アステロイド(星芒形)"
        '
        'PopupMenuCardioid
        '
        Me.PopupMenuCardioid.Name = "PopupMenuCardioid"
        Me.PopupMenuCardioid.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuCardioid.Text = "カーディオイド(心臓形)"
        '
        'PopupMenuConchoid
        '
        Me.PopupMenuConchoid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuConchoid_Nicomedes, Me.PopupMenuConchoid_deSluze})
        Me.PopupMenuConchoid.Name = "PopupMenuConchoid"
        Me.PopupMenuConchoid.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuConchoid.Text = "コンコイド(螺獅線)"
        '
        'PopupMenuConchoid_Nicomedes
        '
        Me.PopupMenuConchoid_Nicomedes.Name = "PopupMenuConchoid_Nicomedes"
        Me.PopupMenuConchoid_Nicomedes.Size = New System.Drawing.Size(176, 22)
        Me.PopupMenuConchoid_Nicomedes.Text = "ニコメデスのコンコイド"
        '
        'PopupMenuConchoid_deSluze
        '
        Me.PopupMenuConchoid_deSluze.Name = "PopupMenuConchoid_deSluze"
        Me.PopupMenuConchoid_deSluze.Size = New System.Drawing.Size(176, 22)
        Me.PopupMenuConchoid_deSluze.Text = "ドスリューズのコンコイド"
        '
        'PopupMenuKepler
        '
        Me.PopupMenuKepler.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuKepler_SimpleFolium, Me.PopupMenuKepler_BiFolium, Me.PopupMenuKepler_TriFolium, Me.PopupMenuKepler_SuperImpose})
        Me.PopupMenuKepler.Name = "PopupMenuKepler"
        Me.PopupMenuKepler.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuKepler.Text = "ケプラーの葉"
        '
        'PopupMenuKepler_SimpleFolium
        '
        Me.PopupMenuKepler_SimpleFolium.Name = "PopupMenuKepler_SimpleFolium"
        Me.PopupMenuKepler_SimpleFolium.Size = New System.Drawing.Size(184, 22)
        Me.PopupMenuKepler_SimpleFolium.Text = "シンプルフォリウム(単葉)"
        '
        'PopupMenuKepler_BiFolium
        '
        Me.PopupMenuKepler_BiFolium.Name = "PopupMenuKepler_BiFolium"
        Me.PopupMenuKepler_BiFolium.Size = New System.Drawing.Size(184, 22)
        Me.PopupMenuKepler_BiFolium.Text = "バイフォリウム(二葉)"
        '
        'PopupMenuKepler_TriFolium
        '
        Me.PopupMenuKepler_TriFolium.Name = "PopupMenuKepler_TriFolium"
        Me.PopupMenuKepler_TriFolium.Size = New System.Drawing.Size(184, 22)
        Me.PopupMenuKepler_TriFolium.Text = "トリフォリウム(三葉)"
        '
        'PopupMenuKepler_SuperImpose
        '
        Me.PopupMenuKepler_SuperImpose.Name = "PopupMenuKepler_SuperImpose"
        Me.PopupMenuKepler_SuperImpose.Size = New System.Drawing.Size(184, 22)
        Me.PopupMenuKepler_SuperImpose.Text = "重ね書き"
        '
        'PopupMenuRose
        '
        Me.PopupMenuRose.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuRose_Natural, Me.PopupMenuRose_Fractional})
        Me.PopupMenuRose.Name = "PopupMenuRose"
        Me.PopupMenuRose.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuRose.Text = "バラ曲線"
        '
        'PopupMenuRose_Natural
        '
        Me.PopupMenuRose_Natural.Name = "PopupMenuRose_Natural"
        Me.PopupMenuRose_Natural.Size = New System.Drawing.Size(127, 22)
        Me.PopupMenuRose_Natural.Text = "nが自然数"
        '
        'PopupMenuRose_Fractional
        '
        Me.PopupMenuRose_Fractional.Name = "PopupMenuRose_Fractional"
        Me.PopupMenuRose_Fractional.Size = New System.Drawing.Size(127, 22)
        Me.PopupMenuRose_Fractional.Text = "nが分数"
        '
        'PopupMenuDescartes
        '
        Me.PopupMenuDescartes.Name = "PopupMenuDescartes"
        Me.PopupMenuDescartes.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuDescartes.Text = "デカルトの正葉線"
        '
        'PopupMenuBernoulli
        '
        Me.PopupMenuBernoulli.Name = "PopupMenuBernoulli"
        Me.PopupMenuBernoulli.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuBernoulli.Text = "ベルヌーイの連珠形"
        '
        'PopupMenuPascal
        '
        Me.PopupMenuPascal.Name = "PopupMenuPascal"
        Me.PopupMenuPascal.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuPascal.Text = "パスカルの蝸牛形"
        '
        'PopupMenuEightCurve
        '
        Me.PopupMenuEightCurve.Name = "PopupMenuEightCurve"
        Me.PopupMenuEightCurve.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuEightCurve.Text = "8字曲線"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(185, 6)
        '
        'PopupMenuTransfer_0
        '
        Me.PopupMenuTransfer_0.Name = "PopupMenuTransfer_0"
        Me.PopupMenuTransfer_0.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTransfer_0.Text = "一次遅れ H(f) のゲイン"
        '
        'PopupMenuTransfer_1
        '
        Me.PopupMenuTransfer_1.Name = "PopupMenuTransfer_1"
        Me.PopupMenuTransfer_1.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTransfer_1.Text = "一次遅れ H(f) の位相"
        '
        'PopupMenuTransfer_2
        '
        Me.PopupMenuTransfer_2.Name = "PopupMenuTransfer_2"
        Me.PopupMenuTransfer_2.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTransfer_2.Text = "二次遅れ H(f) のゲイン"
        '
        'PopupMenuTransfer_3
        '
        Me.PopupMenuTransfer_3.Name = "PopupMenuTransfer_3"
        Me.PopupMenuTransfer_3.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTransfer_3.Text = "二次遅れ H(f) の位相"
        '
        'PopupMenuTransfer_4
        '
        Me.PopupMenuTransfer_4.Name = "PopupMenuTransfer_4"
        Me.PopupMenuTransfer_4.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTransfer_4.Text = "伝達関数 H(z) のゲイン"
        '
        'PopupMenuTransfer_5
        '
        Me.PopupMenuTransfer_5.Name = "PopupMenuTransfer_5"
        Me.PopupMenuTransfer_5.Size = New System.Drawing.Size(188, 22)
        Me.PopupMenuTransfer_5.Text = "伝達関数 H(z) の位相"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(480, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 22
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdExt
        '
        Me.cmdExt.Location = New System.Drawing.Point(448, 128)
        Me.cmdExt.Name = "cmdExt"
        Me.cmdExt.Size = New System.Drawing.Size(24, 20)
        Me.cmdExt.TabIndex = 12
        Me.cmdExt.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdExt, "拡張処理を別窓で編集します。")
        Me.cmdExt.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(480, 138)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(100, 24)
        Me.cmdCopy.TabIndex = 25
        Me.cmdCopy.Text = "コピー(&C)..."
        Me.ToolTip1.SetToolTip(Me.cmdCopy, "関数式と拡張処理をクリップボードにコピーします。")
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdPaste
        '
        Me.cmdPaste.Location = New System.Drawing.Point(480, 164)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Size = New System.Drawing.Size(100, 24)
        Me.cmdPaste.TabIndex = 26
        Me.cmdPaste.Text = "貼り付け(&V)"
        Me.ToolTip1.SetToolTip(Me.cmdPaste, "関数式と拡張処理をクリップボードから貼り付けます。")
        Me.cmdPaste.UseVisualStyleBackColor = True
        '
        'txtXFunc
        '
        Me.txtXFunc.DisableAutoSelect = False
        Me.txtXFunc.DisableF2Edit = False
        Me.txtXFunc.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXFunc.HandleReturn = False
        Me.txtXFunc.Location = New System.Drawing.Point(96, 80)
        Me.txtXFunc.Name = "txtXFunc"
        Me.txtXFunc.Size = New System.Drawing.Size(376, 20)
        Me.txtXFunc.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtXFunc, "F2で入力欄を拡大")
        '
        'txtYFunc
        '
        Me.txtYFunc.DisableAutoSelect = False
        Me.txtYFunc.DisableF2Edit = False
        Me.txtYFunc.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYFunc.HandleReturn = False
        Me.txtYFunc.Location = New System.Drawing.Point(96, 104)
        Me.txtYFunc.Name = "txtYFunc"
        Me.txtYFunc.Size = New System.Drawing.Size(376, 20)
        Me.txtYFunc.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtYFunc, "F2で入力欄を拡大")
        '
        'txtLoop
        '
        Me.txtLoop.DisableAutoSelect = False
        Me.txtLoop.DisableF2Edit = False
        Me.txtLoop.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoop.HandleReturn = False
        Me.txtLoop.Location = New System.Drawing.Point(96, 128)
        Me.txtLoop.Name = "txtLoop"
        Me.txtLoop.Size = New System.Drawing.Size(348, 20)
        Me.txtLoop.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtLoop, "F2で入力欄を拡大")
        '
        'txtPoints
        '
        Me.txtPoints.DisableAutoSelect = False
        Me.txtPoints.DisableF2Edit = False
        Me.txtPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPoints.HandleReturn = False
        Me.txtPoints.Location = New System.Drawing.Point(96, 56)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(192, 20)
        Me.txtPoints.TabIndex = 5
        '
        'txtMax
        '
        Me.txtMax.DisableAutoSelect = False
        Me.txtMax.DisableF2Edit = False
        Me.txtMax.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMax.HandleReturn = False
        Me.txtMax.Location = New System.Drawing.Point(96, 32)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(192, 20)
        Me.txtMax.TabIndex = 3
        '
        'txtMin
        '
        Me.txtMin.DisableAutoSelect = False
        Me.txtMin.DisableF2Edit = False
        Me.txtMin.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMin.HandleReturn = False
        Me.txtMin.Location = New System.Drawing.Point(96, 8)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(192, 20)
        Me.txtMin.TabIndex = 1
        '
        'PopupMenuCopy
        '
        Me.PopupMenuCopy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyFunc, Me.MenuCopyParam, Me.MenuCopyComment, Me.MenuCopyValues})
        Me.PopupMenuCopy.Name = "PopupMenuCopy"
        Me.PopupMenuCopy.Size = New System.Drawing.Size(216, 92)
        '
        'MenuCopyFunc
        '
        Me.MenuCopyFunc.Name = "MenuCopyFunc"
        Me.MenuCopyFunc.Size = New System.Drawing.Size(215, 22)
        Me.MenuCopyFunc.Text = "関数式と拡張処理をコピー(&F)"
        '
        'MenuCopyParam
        '
        Me.MenuCopyParam.Name = "MenuCopyParam"
        Me.MenuCopyParam.Size = New System.Drawing.Size(215, 22)
        Me.MenuCopyParam.Text = "関数のパラメータをコピー(&O)"
        '
        'MenuCopyComment
        '
        Me.MenuCopyComment.Name = "MenuCopyComment"
        Me.MenuCopyComment.Size = New System.Drawing.Size(215, 22)
        Me.MenuCopyComment.Text = "コメント欄の変数をコピー(&N)..."
        '
        'MenuCopyValues
        '
        Me.MenuCopyValues.Name = "MenuCopyValues"
        Me.MenuCopyValues.Size = New System.Drawing.Size(215, 22)
        Me.MenuCopyValues.Text = "関数の値をコピー(&V)"
        '
        'frmFunc2
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(587, 452)
        Me.Controls.Add(Me.cmdPaste)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.txtLoop)
        Me.Controls.Add(Me.txtYFunc)
        Me.Controls.Add(Me.txtXFunc)
        Me.Controls.Add(Me.txtPoints)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.cmdExt)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdString)
        Me.Controls.Add(Me.cmdWizard)
        Me.Controls.Add(Me.chkClosed)
        Me.Controls.Add(Me.chkExchange)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCalc)
        Me.Controls.Add(Me.chkUserAxis)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFunc2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "関数の設定"
        Me.PopupMenuCommentEdit.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.PopupMenuWizard1.ResumeLayout(False)
        Me.PopupMenuWizard2.ResumeLayout(False)
        Me.PopupMenuCopy.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
