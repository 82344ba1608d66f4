<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarGraph
    Inherits DialogForm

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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBarGraph))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMax = New MetafileComposer.XCombo()
        Me.txtMin = New MetafileComposer.XCombo()
        Me.cmd3D = New System.Windows.Forms.Button()
        Me.chk3D = New System.Windows.Forms.CheckBox()
        Me.imcMarker = New System.Windows.Forms.ComboBox()
        Me.chkCircle = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkNegative = New System.Windows.Forms.CheckBox()
        Me.chkSwap = New System.Windows.Forms.CheckBox()
        Me.optType_2 = New System.Windows.Forms.RadioButton()
        Me.optType_1 = New System.Windows.Forms.RadioButton()
        Me.optType_0 = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSDWidth = New MetafileComposer.SpinButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSD = New MetafileComposer.XText()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtValue = New MetafileComposer.XText()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdFont = New System.Windows.Forms.Button()
        Me.txtMarkPos = New MetafileComposer.SpinButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdMark_3 = New System.Windows.Forms.Button()
        Me.cmdMark_2 = New System.Windows.Forms.Button()
        Me.cmdMark_1 = New System.Windows.Forms.Button()
        Me.cmdMark_0 = New System.Windows.Forms.Button()
        Me.txtMark = New MetafileComposer.XText()
        Me.chkPasteData = New System.Windows.Forms.CheckBox()
        Me.lblDistance1 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDisplay = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdPaste = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.txtData = New System.Windows.Forms.TextBox()
        Me.optSD_0 = New System.Windows.Forms.RadioButton()
        Me.optSD_1 = New System.Windows.Forms.RadioButton()
        Me.optSD_2 = New System.Windows.Forms.RadioButton()
        Me.optSD_3 = New System.Windows.Forms.RadioButton()
        Me.chkUseData = New System.Windows.Forms.CheckBox()
        Me.lblDistance2 = New System.Windows.Forms.Label()
        Me.MenuCopy = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCopy_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuDisp_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisp_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisp_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDisp_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblNum = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtGraphDistance = New MetafileComposer.SpinButton()
        Me.cmdRemoveLink = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.MenuCopy.SuspendLayout()
        Me.MenuDisplay.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtMax)
        Me.GroupBox1.Controls.Add(Me.txtMin)
        Me.GroupBox1.Controls.Add(Me.cmd3D)
        Me.GroupBox1.Controls.Add(Me.chk3D)
        Me.GroupBox1.Controls.Add(Me.imcMarker)
        Me.GroupBox1.Controls.Add(Me.chkCircle)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.chkNegative)
        Me.GroupBox1.Controls.Add(Me.chkSwap)
        Me.GroupBox1.Controls.Add(Me.optType_2)
        Me.GroupBox1.Controls.Add(Me.optType_1)
        Me.GroupBox1.Controls.Add(Me.optType_0)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtSDWidth)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtSD)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtValue)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 284)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "グラフ:"
        '
        'txtMax
        '
        Me.txtMax.DisableAutoSelect = False
        Me.txtMax.DisableF2Edit = False
        Me.txtMax.FormattingEnabled = True
        Me.txtMax.HandleReturn = False
        Me.txtMax.Location = New System.Drawing.Point(120, 44)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(128, 21)
        Me.txtMax.TabIndex = 3
        Me.txtMax.Text = "100"
        '
        'txtMin
        '
        Me.txtMin.DisableAutoSelect = False
        Me.txtMin.DisableF2Edit = False
        Me.txtMin.FormattingEnabled = True
        Me.txtMin.HandleReturn = False
        Me.txtMin.Location = New System.Drawing.Point(120, 20)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(128, 21)
        Me.txtMin.TabIndex = 1
        Me.txtMin.Text = "0"
        '
        'cmd3D
        '
        Me.cmd3D.Location = New System.Drawing.Point(172, 252)
        Me.cmd3D.Name = "cmd3D"
        Me.cmd3D.Size = New System.Drawing.Size(76, 24)
        Me.cmd3D.TabIndex = 19
        Me.cmd3D.Text = "設定..."
        Me.ToolTip1.SetToolTip(Me.cmd3D, "立体表示のパラメーターを設定します。")
        Me.cmd3D.UseVisualStyleBackColor = True
        '
        'chk3D
        '
        Me.chk3D.AutoSize = True
        Me.chk3D.Location = New System.Drawing.Point(12, 256)
        Me.chk3D.Name = "chk3D"
        Me.chk3D.Size = New System.Drawing.Size(94, 17)
        Me.chk3D.TabIndex = 18
        Me.chk3D.Text = "立体表示(&T)"
        Me.ToolTip1.SetToolTip(Me.chk3D, "棒グラフを立体的に表示します。")
        Me.chk3D.UseVisualStyleBackColor = True
        '
        'imcMarker
        '
        Me.imcMarker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcMarker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcMarker.Enabled = False
        Me.imcMarker.FormattingEnabled = True
        Me.imcMarker.Location = New System.Drawing.Point(172, 228)
        Me.imcMarker.Name = "imcMarker"
        Me.imcMarker.Size = New System.Drawing.Size(76, 21)
        Me.imcMarker.TabIndex = 17
        '
        'chkCircle
        '
        Me.chkCircle.AutoSize = True
        Me.chkCircle.Location = New System.Drawing.Point(12, 232)
        Me.chkCircle.Name = "chkCircle"
        Me.chkCircle.Size = New System.Drawing.Size(147, 17)
        Me.chkCircle.TabIndex = 16
        Me.chkCircle.Text = "平均値を図形で描く(&F)"
        Me.ToolTip1.SetToolTip(Me.chkCircle, "棒グラフではなく平均値を図形で描きます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "図形のサイズはオブジェクトの幅の半分になります。")
        Me.chkCircle.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(200, 120)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "幅の％"
        '
        'chkNegative
        '
        Me.chkNegative.AutoSize = True
        Me.chkNegative.Location = New System.Drawing.Point(12, 208)
        Me.chkNegative.Name = "chkNegative"
        Me.chkNegative.Size = New System.Drawing.Size(209, 17)
        Me.chkNegative.TabIndex = 15
        Me.chkNegative.Text = "軸の最大値側から棒グラフを描く(&R)"
        Me.ToolTip1.SetToolTip(Me.chkNegative, "軸の最小値がマイナスで最大値が0のときなどに、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "最大値側から棒グラフを描きます。")
        Me.chkNegative.UseVisualStyleBackColor = True
        '
        'chkSwap
        '
        Me.chkSwap.AutoSize = True
        Me.chkSwap.Location = New System.Drawing.Point(12, 184)
        Me.chkSwap.Name = "chkSwap"
        Me.chkSwap.Size = New System.Drawing.Size(159, 17)
        Me.chkSwap.TabIndex = 14
        Me.chkSwap.Text = "棒グラフを横向きに描く(&H)"
        Me.chkSwap.UseVisualStyleBackColor = True
        '
        'optType_2
        '
        Me.optType_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_2.Location = New System.Drawing.Point(208, 140)
        Me.optType_2.Name = "optType_2"
        Me.optType_2.Size = New System.Drawing.Size(40, 36)
        Me.optType_2.TabIndex = 13
        Me.optType_2.UseVisualStyleBackColor = True
        '
        'optType_1
        '
        Me.optType_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_1.Location = New System.Drawing.Point(164, 140)
        Me.optType_1.Name = "optType_1"
        Me.optType_1.Size = New System.Drawing.Size(40, 36)
        Me.optType_1.TabIndex = 12
        Me.optType_1.UseVisualStyleBackColor = True
        '
        'optType_0
        '
        Me.optType_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.optType_0.Location = New System.Drawing.Point(120, 140)
        Me.optType_0.Name = "optType_0"
        Me.optType_0.Size = New System.Drawing.Size(40, 36)
        Me.optType_0.TabIndex = 11
        Me.optType_0.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "グラフの形式(&G):"
        '
        'txtSDWidth
        '
        Me.txtSDWidth.DisableF2Edit = False
        Me.txtSDWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDWidth.Location = New System.Drawing.Point(120, 116)
        Me.txtSDWidth.Maximum = 32767.0!
        Me.txtSDWidth.Minimum = 0!
        Me.txtSDWidth.Name = "txtSDWidth"
        Me.txtSDWidth.Size = New System.Drawing.Size(76, 20)
        Me.txtSDWidth.SmallChange = 1.0!
        Me.txtSDWidth.SpinDisabled = False
        Me.txtSDWidth.TabIndex = 9
        Me.txtSDWidth.Text = "50"
        Me.txtSDWidth.ToolTipString = "グラフの横幅を100%として、誤差の終端線の長さを指定します。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "エラーバーの幅(&E):"
        '
        'txtSD
        '
        Me.txtSD.DisableAutoSelect = False
        Me.txtSD.DisableF2Edit = False
        Me.txtSD.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSD.HandleReturn = False
        Me.txtSD.Location = New System.Drawing.Point(120, 92)
        Me.txtSD.Name = "txtSD"
        Me.txtSD.Size = New System.Drawing.Size(128, 20)
        Me.txtSD.TabIndex = 7
        Me.txtSD.Text = "10"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "グラフの誤差値(&S):"
        '
        'txtValue
        '
        Me.txtValue.AcceptsReturn = True
        Me.txtValue.DisableAutoSelect = False
        Me.txtValue.DisableF2Edit = False
        Me.txtValue.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtValue.HandleReturn = False
        Me.txtValue.Location = New System.Drawing.Point(120, 68)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(128, 20)
        Me.txtValue.TabIndex = 5
        Me.txtValue.Text = "50"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "グラフの値(&V):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "軸の最大値(&A):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "軸の最小値(&N):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdFont)
        Me.GroupBox2.Controls.Add(Me.txtMarkPos)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.cmdMark_3)
        Me.GroupBox2.Controls.Add(Me.cmdMark_2)
        Me.GroupBox2.Controls.Add(Me.cmdMark_1)
        Me.GroupBox2.Controls.Add(Me.cmdMark_0)
        Me.GroupBox2.Controls.Add(Me.txtMark)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 298)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 120)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "有意差マーク(&M):"
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(184, 18)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(64, 24)
        Me.cmdFont.TabIndex = 7
        Me.cmdFont.Text = "フォント"
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'txtMarkPos
        '
        Me.txtMarkPos.DisableF2Edit = False
        Me.txtMarkPos.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMarkPos.Location = New System.Drawing.Point(120, 88)
        Me.txtMarkPos.Maximum = 32767.0!
        Me.txtMarkPos.Minimum = 0!
        Me.txtMarkPos.Name = "txtMarkPos"
        Me.txtMarkPos.Size = New System.Drawing.Size(87, 20)
        Me.txtMarkPos.SmallChange = 1.0!
        Me.txtMarkPos.SpinDisabled = False
        Me.txtMarkPos.TabIndex = 6
        Me.txtMarkPos.Text = "20"
        Me.txtMarkPos.ToolTipString = "グラフの横幅を100%として、有意差マークとグラフの間隔を指定します。"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "マークの位置(&P):"
        '
        'cmdMark_3
        '
        Me.cmdMark_3.Location = New System.Drawing.Point(138, 44)
        Me.cmdMark_3.Name = "cmdMark_3"
        Me.cmdMark_3.Size = New System.Drawing.Size(40, 36)
        Me.cmdMark_3.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cmdMark_3, "ダブルダガー")
        Me.cmdMark_3.UseVisualStyleBackColor = True
        '
        'cmdMark_2
        '
        Me.cmdMark_2.Location = New System.Drawing.Point(96, 44)
        Me.cmdMark_2.Name = "cmdMark_2"
        Me.cmdMark_2.Size = New System.Drawing.Size(40, 36)
        Me.cmdMark_2.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmdMark_2, "ダガー")
        Me.cmdMark_2.UseVisualStyleBackColor = True
        '
        'cmdMark_1
        '
        Me.cmdMark_1.Location = New System.Drawing.Point(54, 44)
        Me.cmdMark_1.Name = "cmdMark_1"
        Me.cmdMark_1.Size = New System.Drawing.Size(40, 36)
        Me.cmdMark_1.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cmdMark_1, "アスタリスク")
        Me.cmdMark_1.UseVisualStyleBackColor = True
        '
        'cmdMark_0
        '
        Me.cmdMark_0.Location = New System.Drawing.Point(12, 44)
        Me.cmdMark_0.Name = "cmdMark_0"
        Me.cmdMark_0.Size = New System.Drawing.Size(40, 36)
        Me.cmdMark_0.TabIndex = 1
        Me.cmdMark_0.Text = "なし"
        Me.cmdMark_0.UseVisualStyleBackColor = True
        '
        'txtMark
        '
        Me.txtMark.DisableAutoSelect = False
        Me.txtMark.DisableF2Edit = False
        Me.txtMark.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMark.HandleReturn = False
        Me.txtMark.Location = New System.Drawing.Point(12, 20)
        Me.txtMark.Name = "txtMark"
        Me.txtMark.Size = New System.Drawing.Size(166, 20)
        Me.txtMark.TabIndex = 0
        '
        'chkPasteData
        '
        Me.chkPasteData.AutoSize = True
        Me.chkPasteData.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPasteData.Location = New System.Drawing.Point(9, 16)
        Me.chkPasteData.Name = "chkPasteData"
        Me.chkPasteData.Size = New System.Drawing.Size(211, 17)
        Me.chkPasteData.TabIndex = 3
        Me.chkPasteData.Text = "クリップボードから貼り付けて作成(&W)"
        Me.chkPasteData.UseVisualStyleBackColor = True
        '
        'lblDistance1
        '
        Me.lblDistance1.AutoSize = True
        Me.lblDistance1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDistance1.Location = New System.Drawing.Point(24, 44)
        Me.lblDistance1.Name = "lblDistance1"
        Me.lblDistance1.Size = New System.Drawing.Size(90, 13)
        Me.lblDistance1.TabIndex = 4
        Me.lblDistance1.Text = "グラフの間隔(&J):"
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(440, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(440, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(440, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdDisplay
        '
        Me.cmdDisplay.Location = New System.Drawing.Point(440, 164)
        Me.cmdDisplay.Name = "cmdDisplay"
        Me.cmdDisplay.Size = New System.Drawing.Size(100, 24)
        Me.cmdDisplay.TabIndex = 48
        Me.cmdDisplay.Text = "表示(&U)"
        Me.ToolTip1.SetToolTip(Me.cmdDisplay, "表示のメニューを開きます。")
        Me.cmdDisplay.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(440, 138)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(100, 24)
        Me.cmdCopy.TabIndex = 47
        Me.cmdCopy.Text = "コピー(&C)"
        Me.ToolTip1.SetToolTip(Me.cmdCopy, "コピーのメニューを開きます。")
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdPaste
        '
        Me.cmdPaste.Location = New System.Drawing.Point(440, 112)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Size = New System.Drawing.Size(100, 24)
        Me.cmdPaste.TabIndex = 46
        Me.cmdPaste.Text = "貼り付け(&Y)"
        Me.ToolTip1.SetToolTip(Me.cmdPaste, "クリップボードのデータをテキストボックスに貼り付けます。")
        Me.cmdPaste.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(440, 86)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(100, 24)
        Me.cmdClear.TabIndex = 45
        Me.cmdClear.Text = "データクリア(&X)"
        Me.ToolTip1.SetToolTip(Me.cmdClear, "テキストボックスをクリアします。")
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'txtData
        '
        Me.txtData.BackColor = System.Drawing.SystemColors.Control
        Me.txtData.Enabled = False
        Me.txtData.Location = New System.Drawing.Point(283, 12)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtData.Size = New System.Drawing.Size(150, 262)
        Me.txtData.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.txtData, "データを各行に1つずつ入力します。")
        '
        'optSD_0
        '
        Me.optSD_0.AutoSize = True
        Me.optSD_0.Checked = True
        Me.optSD_0.Enabled = False
        Me.optSD_0.Location = New System.Drawing.Point(20, 40)
        Me.optSD_0.Name = "optSD_0"
        Me.optSD_0.Size = New System.Drawing.Size(41, 17)
        Me.optSD_0.TabIndex = 50
        Me.optSD_0.TabStop = True
        Me.optSD_0.Text = "SD"
        Me.ToolTip1.SetToolTip(Me.optSD_0, "分母をn-1とした標準偏差")
        Me.optSD_0.UseVisualStyleBackColor = True
        '
        'optSD_1
        '
        Me.optSD_1.AutoSize = True
        Me.optSD_1.Enabled = False
        Me.optSD_1.Location = New System.Drawing.Point(70, 40)
        Me.optSD_1.Name = "optSD_1"
        Me.optSD_1.Size = New System.Drawing.Size(48, 17)
        Me.optSD_1.TabIndex = 51
        Me.optSD_1.Text = "SDn"
        Me.ToolTip1.SetToolTip(Me.optSD_1, "分母をnとした標準偏差")
        Me.optSD_1.UseVisualStyleBackColor = True
        '
        'optSD_2
        '
        Me.optSD_2.AutoSize = True
        Me.optSD_2.Enabled = False
        Me.optSD_2.Location = New System.Drawing.Point(120, 40)
        Me.optSD_2.Name = "optSD_2"
        Me.optSD_2.Size = New System.Drawing.Size(40, 17)
        Me.optSD_2.TabIndex = 52
        Me.optSD_2.Text = "SE"
        Me.ToolTip1.SetToolTip(Me.optSD_2, "標準誤差（母集団の平均の標準偏差）")
        Me.optSD_2.UseVisualStyleBackColor = True
        '
        'optSD_3
        '
        Me.optSD_3.AutoSize = True
        Me.optSD_3.Enabled = False
        Me.optSD_3.Location = New System.Drawing.Point(170, 40)
        Me.optSD_3.Name = "optSD_3"
        Me.optSD_3.Size = New System.Drawing.Size(58, 17)
        Me.optSD_3.TabIndex = 53
        Me.optSD_3.Text = "95%CI"
        Me.ToolTip1.SetToolTip(Me.optSD_3, "母集団の平均値の95%信頼区間")
        Me.optSD_3.UseVisualStyleBackColor = True
        '
        'chkUseData
        '
        Me.chkUseData.AutoSize = True
        Me.chkUseData.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUseData.Location = New System.Drawing.Point(9, 16)
        Me.chkUseData.Name = "chkUseData"
        Me.chkUseData.Size = New System.Drawing.Size(215, 17)
        Me.chkUseData.TabIndex = 49
        Me.chkUseData.Text = "元データからグラフの値を計算する(&D)"
        Me.chkUseData.UseVisualStyleBackColor = True
        '
        'lblDistance2
        '
        Me.lblDistance2.AutoSize = True
        Me.lblDistance2.Location = New System.Drawing.Point(192, 44)
        Me.lblDistance2.Name = "lblDistance2"
        Me.lblDistance2.Size = New System.Drawing.Size(44, 13)
        Me.lblDistance2.TabIndex = 9
        Me.lblDistance2.Text = "幅の％"
        '
        'MenuCopy
        '
        Me.MenuCopy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopy_0, Me.MenuCopy_1, Me.MenuCopy_2, Me.MenuCopy_3, Me.MenuCopy_4})
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.Size = New System.Drawing.Size(161, 114)
        '
        'MenuCopy_0
        '
        Me.MenuCopy_0.Name = "MenuCopy_0"
        Me.MenuCopy_0.Size = New System.Drawing.Size(160, 22)
        Me.MenuCopy_0.Text = "データのコピー(&D)"
        '
        'MenuCopy_1
        '
        Me.MenuCopy_1.Name = "MenuCopy_1"
        Me.MenuCopy_1.Size = New System.Drawing.Size(160, 22)
        Me.MenuCopy_1.Text = "平均値(&M)"
        '
        'MenuCopy_2
        '
        Me.MenuCopy_2.Name = "MenuCopy_2"
        Me.MenuCopy_2.Size = New System.Drawing.Size(160, 22)
        Me.MenuCopy_2.Text = "平均値とSD (&S)"
        '
        'MenuCopy_3
        '
        Me.MenuCopy_3.Name = "MenuCopy_3"
        Me.MenuCopy_3.Size = New System.Drawing.Size(160, 22)
        Me.MenuCopy_3.Text = "平均値とSDn (&N)"
        '
        'MenuCopy_4
        '
        Me.MenuCopy_4.Name = "MenuCopy_4"
        Me.MenuCopy_4.Size = New System.Drawing.Size(160, 22)
        Me.MenuCopy_4.Text = "平均値とSE (&E)"
        '
        'MenuDisplay
        '
        Me.MenuDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDisp_1, Me.MenuDisp_2, Me.MenuDisp_3, Me.MenuDisp_4})
        Me.MenuDisplay.Name = "ContextMenuStrip1"
        Me.MenuDisplay.Size = New System.Drawing.Size(161, 92)
        '
        'MenuDisp_1
        '
        Me.MenuDisp_1.Name = "MenuDisp_1"
        Me.MenuDisp_1.Size = New System.Drawing.Size(160, 22)
        Me.MenuDisp_1.Text = "平均値(&M)"
        '
        'MenuDisp_2
        '
        Me.MenuDisp_2.Name = "MenuDisp_2"
        Me.MenuDisp_2.Size = New System.Drawing.Size(160, 22)
        Me.MenuDisp_2.Text = "平均値とSD (&S)"
        '
        'MenuDisp_3
        '
        Me.MenuDisp_3.Name = "MenuDisp_3"
        Me.MenuDisp_3.Size = New System.Drawing.Size(160, 22)
        Me.MenuDisp_3.Text = "平均値とSDn (&N)"
        '
        'MenuDisp_4
        '
        Me.MenuDisp_4.Name = "MenuDisp_4"
        Me.MenuDisp_4.Size = New System.Drawing.Size(160, 22)
        Me.MenuDisp_4.Text = "平均値とSE (&E)"
        '
        'lblNum
        '
        Me.lblNum.AutoSize = True
        Me.lblNum.Location = New System.Drawing.Point(439, 261)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Size = New System.Drawing.Size(36, 13)
        Me.lblNum.TabIndex = 53
        Me.lblNum.Text = "n = 0"
        Me.lblNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNum.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optSD_3)
        Me.GroupBox3.Controls.Add(Me.chkUseData)
        Me.GroupBox3.Controls.Add(Me.optSD_0)
        Me.GroupBox3.Controls.Add(Me.optSD_1)
        Me.GroupBox3.Controls.Add(Me.optSD_2)
        Me.GroupBox3.Location = New System.Drawing.Point(283, 280)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(257, 68)
        Me.GroupBox3.TabIndex = 54
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkPasteData)
        Me.GroupBox4.Controls.Add(Me.lblDistance1)
        Me.GroupBox4.Controls.Add(Me.txtGraphDistance)
        Me.GroupBox4.Controls.Add(Me.lblDistance2)
        Me.GroupBox4.Location = New System.Drawing.Point(283, 350)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(257, 68)
        Me.GroupBox4.TabIndex = 55
        Me.GroupBox4.TabStop = False
        '
        'txtGraphDistance
        '
        Me.txtGraphDistance.DisableF2Edit = False
        Me.txtGraphDistance.Enabled = False
        Me.txtGraphDistance.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGraphDistance.Location = New System.Drawing.Point(114, 40)
        Me.txtGraphDistance.Maximum = 32767.0!
        Me.txtGraphDistance.Minimum = 0!
        Me.txtGraphDistance.Name = "txtGraphDistance"
        Me.txtGraphDistance.Size = New System.Drawing.Size(74, 20)
        Me.txtGraphDistance.SmallChange = 10.0!
        Me.txtGraphDistance.SpinDisabled = False
        Me.txtGraphDistance.TabIndex = 5
        Me.txtGraphDistance.Text = "100"
        Me.txtGraphDistance.ToolTipString = "グラフの横幅を100%として、隣の棒グラフとの間隔を指定します。"
        '
        'cmdRemoveLink
        '
        Me.cmdRemoveLink.Location = New System.Drawing.Point(440, 190)
        Me.cmdRemoveLink.Name = "cmdRemoveLink"
        Me.cmdRemoveLink.Size = New System.Drawing.Size(100, 24)
        Me.cmdRemoveLink.TabIndex = 56
        Me.cmdRemoveLink.Text = "リンク解除(&Q)"
        Me.ToolTip1.SetToolTip(Me.cmdRemoveLink, "テーブルとのリンクを解除して独立に編集できるようにします。")
        Me.cmdRemoveLink.UseVisualStyleBackColor = True
        '
        'frmBarGraph
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(546, 431)
        Me.Controls.Add(Me.cmdRemoveLink)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lblNum)
        Me.Controls.Add(Me.cmdDisplay)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdPaste)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBarGraph"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "棒グラフの設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.MenuCopy.ResumeLayout(False)
        Me.MenuDisplay.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSD As MetafileComposer.XText
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtValue As MetafileComposer.XText
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optType_0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSDWidth As MetafileComposer.SpinButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkSwap As System.Windows.Forms.CheckBox
    Friend WithEvents optType_2 As System.Windows.Forms.RadioButton
    Friend WithEvents optType_1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMark As MetafileComposer.XText
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdMark_3 As System.Windows.Forms.Button
    Friend WithEvents cmdMark_2 As System.Windows.Forms.Button
    Friend WithEvents cmdMark_1 As System.Windows.Forms.Button
    Friend WithEvents cmdMark_0 As System.Windows.Forms.Button
    Friend WithEvents txtMarkPos As MetafileComposer.SpinButton
    Friend WithEvents chkPasteData As System.Windows.Forms.CheckBox
    Friend WithEvents lblDistance1 As System.Windows.Forms.Label
    Friend WithEvents txtGraphDistance As MetafileComposer.SpinButton
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkNegative As System.Windows.Forms.CheckBox
    Friend WithEvents lblDistance2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkCircle As System.Windows.Forms.CheckBox
    Friend WithEvents imcMarker As System.Windows.Forms.ComboBox
    Friend WithEvents cmd3D As System.Windows.Forms.Button
    Friend WithEvents chk3D As System.Windows.Forms.CheckBox
    Friend WithEvents txtMax As MetafileComposer.XCombo
    Friend WithEvents txtMin As MetafileComposer.XCombo
    Friend WithEvents cmdDisplay As System.Windows.Forms.Button
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdPaste As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents txtData As System.Windows.Forms.TextBox
    Friend WithEvents chkUseData As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents optSD_0 As System.Windows.Forms.RadioButton
    Friend WithEvents optSD_1 As System.Windows.Forms.RadioButton
    Friend WithEvents optSD_2 As System.Windows.Forms.RadioButton
    Friend WithEvents MenuCopy As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCopy_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuDisp_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRemoveLink As System.Windows.Forms.Button
    Friend WithEvents optSD_3 As System.Windows.Forms.RadioButton
End Class
