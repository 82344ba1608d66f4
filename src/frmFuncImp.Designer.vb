<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFuncImp
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFuncImp))
        Me.cmdWizard = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkExchange = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtLimY2 = New XCombo
        Me.txtLimY1 = New XCombo
        Me.chkKeepLimitY = New System.Windows.Forms.CheckBox
        Me.chkLogY = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtLimX2 = New XCombo
        Me.txtLimX1 = New XCombo
        Me.chkKeepLimitX = New System.Windows.Forms.CheckBox
        Me.chkLogX = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdRange = New System.Windows.Forms.Button
        Me.chkUserAxis = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmdLoop = New System.Windows.Forms.Button
        Me.PopupMenuWizard = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCircle = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHyperbola = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuAsteroid = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCardioid = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuConchoid = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuConchoids_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuConchoids_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFolium = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFoliums_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFoliums_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFoliums_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRoseCurve = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFoliumDescartes = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuOval = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuLemniscate = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuLimacon = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEightCurve = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHeart = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuLame = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.txtMinX = New XText
        Me.txtMaxX = New XText
        Me.txtMinY = New XText
        Me.txtMaxY = New XText
        Me.txtPoints = New XText
        Me.txtFuncXY = New XText
        Me.txtLoop = New XText
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PopupMenuWizard.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdWizard
        '
        Me.cmdWizard.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdWizard.Location = New System.Drawing.Point(480, 86)
        Me.cmdWizard.Name = "cmdWizard"
        Me.cmdWizard.Size = New System.Drawing.Size(100, 24)
        Me.cmdWizard.TabIndex = 26
        Me.cmdWizard.Text = "ウィザード(&W)"
        Me.cmdWizard.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(480, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(480, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkExchange
        '
        Me.chkExchange.AutoSize = True
        Me.chkExchange.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkExchange.Location = New System.Drawing.Point(300, 12)
        Me.chkExchange.Name = "chkExchange"
        Me.chkExchange.Size = New System.Drawing.Size(160, 17)
        Me.chkExchange.TabIndex = 22
        Me.chkExchange.Text = "X軸とY軸を入れ替える(&R)"
        Me.chkExchange.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtLimY2)
        Me.GroupBox2.Controls.Add(Me.txtLimY1)
        Me.GroupBox2.Controls.Add(Me.chkKeepLimitY)
        Me.GroupBox2.Controls.Add(Me.chkLogY)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(272, 352)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 116)
        Me.GroupBox2.TabIndex = 21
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLimX2)
        Me.GroupBox1.Controls.Add(Me.txtLimX1)
        Me.GroupBox1.Controls.Add(Me.chkKeepLimitX)
        Me.GroupBox1.Controls.Add(Me.chkLogX)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(64, 352)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 116)
        Me.GroupBox1.TabIndex = 20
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
        'cmdRange
        '
        Me.cmdRange.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdRange.Location = New System.Drawing.Point(264, 324)
        Me.cmdRange.Name = "cmdRange"
        Me.cmdRange.Size = New System.Drawing.Size(208, 24)
        Me.cmdRange.TabIndex = 19
        Me.cmdRange.Text = "XとYの範囲を取り込む(&R)"
        Me.ToolTip1.SetToolTip(Me.cmdRange, "座標軸にXの最小値と最大値、Yの最小値と最大値を取り込みます。")
        Me.cmdRange.UseVisualStyleBackColor = True
        '
        'chkUserAxis
        '
        Me.chkUserAxis.AutoSize = True
        Me.chkUserAxis.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUserAxis.Location = New System.Drawing.Point(68, 328)
        Me.chkUserAxis.Name = "chkUserAxis"
        Me.chkUserAxis.Size = New System.Drawing.Size(175, 17)
        Me.chkUserAxis.TabIndex = 18
        Me.chkUserAxis.Text = "座標軸の設定を適用する(&U)"
        Me.ToolTip1.SetToolTip(Me.chkUserAxis, "指定した座標軸を使って関数を表示します。")
        Me.chkUserAxis.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 328)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "座標軸:"
        '
        'txtComment
        '
        Me.txtComment.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtComment.Location = New System.Drawing.Point(96, 176)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(376, 140)
        Me.txtComment.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "コメント(&C):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "拡張処理(&D):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 132)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "&F(X, Y):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "分割数(&P):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Xの最大値(&A):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Xの最小値(&I):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(8, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(86, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Yの最大値(&M):"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 60)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Yの最小値(&N):"
        '
        'cmdLoop
        '
        Me.cmdLoop.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdLoop.Location = New System.Drawing.Point(448, 152)
        Me.cmdLoop.Name = "cmdLoop"
        Me.cmdLoop.Size = New System.Drawing.Size(24, 20)
        Me.cmdLoop.TabIndex = 14
        Me.cmdLoop.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdLoop, "拡張処理を別窓で編集します。")
        Me.cmdLoop.UseVisualStyleBackColor = True
        '
        'PopupMenuWizard
        '
        Me.PopupMenuWizard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCircle, Me.MenuHyperbola, Me.MenuAsteroid, Me.MenuCardioid, Me.MenuConchoid, Me.MenuFolium, Me.MenuRoseCurve, Me.MenuFoliumDescartes, Me.MenuOval, Me.MenuLemniscate, Me.MenuLimacon, Me.MenuEightCurve, Me.MenuHeart, Me.MenuLame})
        Me.PopupMenuWizard.Name = "MenuWizard"
        Me.PopupMenuWizard.Size = New System.Drawing.Size(178, 312)
        '
        'MenuCircle
        '
        Me.MenuCircle.Name = "MenuCircle"
        Me.MenuCircle.Size = New System.Drawing.Size(177, 22)
        Me.MenuCircle.Text = "円"
        '
        'MenuHyperbola
        '
        Me.MenuHyperbola.Name = "MenuHyperbola"
        Me.MenuHyperbola.Size = New System.Drawing.Size(177, 22)
        Me.MenuHyperbola.Text = "双曲線"
        '
        'MenuAsteroid
        '
        Me.MenuAsteroid.Name = "MenuAsteroid"
        Me.MenuAsteroid.Size = New System.Drawing.Size(177, 22)
        Me.MenuAsteroid.Text = "アステロイド(星芒形)"
        '
        'MenuCardioid
        '
        Me.MenuCardioid.Name = "MenuCardioid"
        Me.MenuCardioid.Size = New System.Drawing.Size(177, 22)
        Me.MenuCardioid.Text = "カーディオイド(心臓形)"
        '
        'MenuConchoid
        '
        Me.MenuConchoid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuConchoids_0, Me.MenuConchoids_1})
        Me.MenuConchoid.Name = "MenuConchoid"
        Me.MenuConchoid.Size = New System.Drawing.Size(177, 22)
        Me.MenuConchoid.Text = "コンコイド(螺獅線)"
        '
        'MenuConchoids_0
        '
        Me.MenuConchoids_0.Name = "MenuConchoids_0"
        Me.MenuConchoids_0.Size = New System.Drawing.Size(176, 22)
        Me.MenuConchoids_0.Text = "ニコメデスのコンコイド"
        '
        'MenuConchoids_1
        '
        Me.MenuConchoids_1.Name = "MenuConchoids_1"
        Me.MenuConchoids_1.Size = New System.Drawing.Size(176, 22)
        Me.MenuConchoids_1.Text = "ドスリューズのコンコイド"
        '
        'MenuFolium
        '
        Me.MenuFolium.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFoliums_0, Me.MenuFoliums_1, Me.MenuFoliums_2})
        Me.MenuFolium.Name = "MenuFolium"
        Me.MenuFolium.Size = New System.Drawing.Size(177, 22)
        Me.MenuFolium.Text = "ケプラーの葉"
        '
        'MenuFoliums_0
        '
        Me.MenuFoliums_0.Name = "MenuFoliums_0"
        Me.MenuFoliums_0.Size = New System.Drawing.Size(184, 22)
        Me.MenuFoliums_0.Text = "シンプルフォリウム(単葉)"
        '
        'MenuFoliums_1
        '
        Me.MenuFoliums_1.Name = "MenuFoliums_1"
        Me.MenuFoliums_1.Size = New System.Drawing.Size(184, 22)
        Me.MenuFoliums_1.Text = "バイフォリウム(二葉)"
        '
        'MenuFoliums_2
        '
        Me.MenuFoliums_2.Name = "MenuFoliums_2"
        Me.MenuFoliums_2.Size = New System.Drawing.Size(184, 22)
        Me.MenuFoliums_2.Text = "トリフォリウム(三葉)"
        '
        'MenuRoseCurve
        '
        Me.MenuRoseCurve.Name = "MenuRoseCurve"
        Me.MenuRoseCurve.Size = New System.Drawing.Size(177, 22)
        Me.MenuRoseCurve.Text = "バラ曲線(四葉)"
        '
        'MenuFoliumDescartes
        '
        Me.MenuFoliumDescartes.Name = "MenuFoliumDescartes"
        Me.MenuFoliumDescartes.Size = New System.Drawing.Size(177, 22)
        Me.MenuFoliumDescartes.Text = "デカルトの正葉線"
        '
        'MenuOval
        '
        Me.MenuOval.Name = "MenuOval"
        Me.MenuOval.Size = New System.Drawing.Size(177, 22)
        Me.MenuOval.Text = "カッシーニの卵形"
        '
        'MenuLemniscate
        '
        Me.MenuLemniscate.Name = "MenuLemniscate"
        Me.MenuLemniscate.Size = New System.Drawing.Size(177, 22)
        Me.MenuLemniscate.Text = "ベルヌーイの連珠形"
        '
        'MenuLimacon
        '
        Me.MenuLimacon.Name = "MenuLimacon"
        Me.MenuLimacon.Size = New System.Drawing.Size(177, 22)
        Me.MenuLimacon.Text = "パスカルの蝸牛形"
        '
        'MenuEightCurve
        '
        Me.MenuEightCurve.Name = "MenuEightCurve"
        Me.MenuEightCurve.Size = New System.Drawing.Size(177, 22)
        Me.MenuEightCurve.Text = "8字曲線"
        '
        'MenuHeart
        '
        Me.MenuHeart.Name = "MenuHeart"
        Me.MenuHeart.Size = New System.Drawing.Size(177, 22)
        Me.MenuHeart.Text = "ハート曲線"
        '
        'MenuLame
        '
        Me.MenuLame.Name = "MenuLame"
        Me.MenuLame.Size = New System.Drawing.Size(177, 22)
        Me.MenuLame.Text = "超楕円(ラメ曲線)"
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(480, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 25
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtMinX
        '
        Me.txtMinX.DisableAutoSelect = False
        Me.txtMinX.DisableF2Edit = False
        Me.txtMinX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinX.HandleReturn = False
        Me.txtMinX.Location = New System.Drawing.Point(96, 8)
        Me.txtMinX.Name = "txtMinX"
        Me.txtMinX.Size = New System.Drawing.Size(192, 20)
        Me.txtMinX.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtMinX, "Xの探索範囲の最小値を設定します。")
        '
        'txtMaxX
        '
        Me.txtMaxX.DisableAutoSelect = False
        Me.txtMaxX.DisableF2Edit = False
        Me.txtMaxX.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxX.HandleReturn = False
        Me.txtMaxX.Location = New System.Drawing.Point(96, 32)
        Me.txtMaxX.Name = "txtMaxX"
        Me.txtMaxX.Size = New System.Drawing.Size(192, 20)
        Me.txtMaxX.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtMaxX, "Xの探索範囲の最大値を設定します。")
        '
        'txtMinY
        '
        Me.txtMinY.DisableAutoSelect = False
        Me.txtMinY.DisableF2Edit = False
        Me.txtMinY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinY.HandleReturn = False
        Me.txtMinY.Location = New System.Drawing.Point(96, 56)
        Me.txtMinY.Name = "txtMinY"
        Me.txtMinY.Size = New System.Drawing.Size(192, 20)
        Me.txtMinY.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtMinY, "Yの探索範囲の最小値を設定します。")
        '
        'txtMaxY
        '
        Me.txtMaxY.DisableAutoSelect = False
        Me.txtMaxY.DisableF2Edit = False
        Me.txtMaxY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxY.HandleReturn = False
        Me.txtMaxY.Location = New System.Drawing.Point(96, 80)
        Me.txtMaxY.Name = "txtMaxY"
        Me.txtMaxY.Size = New System.Drawing.Size(192, 20)
        Me.txtMaxY.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtMaxY, "Yの探索範囲の最大値を設定します。")
        '
        'txtPoints
        '
        Me.txtPoints.DisableAutoSelect = False
        Me.txtPoints.DisableF2Edit = False
        Me.txtPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPoints.HandleReturn = False
        Me.txtPoints.Location = New System.Drawing.Point(96, 104)
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(192, 20)
        Me.txtPoints.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtPoints, "X方向およびY方向の探索分割数を設定します。")
        '
        'txtFuncXY
        '
        Me.txtFuncXY.DisableAutoSelect = False
        Me.txtFuncXY.DisableF2Edit = False
        Me.txtFuncXY.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFuncXY.HandleReturn = False
        Me.txtFuncXY.Location = New System.Drawing.Point(96, 128)
        Me.txtFuncXY.Name = "txtFuncXY"
        Me.txtFuncXY.Size = New System.Drawing.Size(376, 20)
        Me.txtFuncXY.TabIndex = 11
        '
        'txtLoop
        '
        Me.txtLoop.DisableAutoSelect = False
        Me.txtLoop.DisableF2Edit = False
        Me.txtLoop.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoop.HandleReturn = False
        Me.txtLoop.Location = New System.Drawing.Point(96, 152)
        Me.txtLoop.Name = "txtLoop"
        Me.txtLoop.Size = New System.Drawing.Size(348, 20)
        Me.txtLoop.TabIndex = 13
        '
        'frmFuncImp
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(586, 476)
        Me.Controls.Add(Me.txtLoop)
        Me.Controls.Add(Me.txtFuncXY)
        Me.Controls.Add(Me.txtPoints)
        Me.Controls.Add(Me.txtMaxY)
        Me.Controls.Add(Me.txtMinY)
        Me.Controls.Add(Me.txtMaxX)
        Me.Controls.Add(Me.txtMinX)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdLoop)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.cmdWizard)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkExchange)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdRange)
        Me.Controls.Add(Me.chkUserAxis)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFuncImp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "陰関数の設定"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PopupMenuWizard.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdWizard As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkExchange As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKeepLimitY As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKeepLimitX As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdRange As System.Windows.Forms.Button
    Friend WithEvents chkUserAxis As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmdLoop As System.Windows.Forms.Button
    Friend WithEvents PopupMenuWizard As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCircle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHyperbola As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAsteroid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCardioid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConchoid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConchoids_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConchoids_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFolium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFoliums_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFoliums_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFoliums_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRoseCurve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFoliumDescartes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOval As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLemniscate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLimacon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEightCurve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHeart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtMinX As XText
    Friend WithEvents txtMaxX As XText
    Friend WithEvents txtMinY As XText
    Friend WithEvents txtMaxY As XText
    Friend WithEvents txtPoints As XText
    Friend WithEvents txtFuncXY As XText
    Friend WithEvents txtLoop As XText
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuLame As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtLimY2 As XCombo
    Friend WithEvents txtLimY1 As XCombo
    Friend WithEvents txtLimX2 As XCombo
    Friend WithEvents txtLimX1 As XCombo
End Class
