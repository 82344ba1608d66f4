<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBunpuGraph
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBunpuGraph))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblData = New System.Windows.Forms.Label
        Me.imcMarker = New System.Windows.Forms.ComboBox
        Me.cmbMarkerWidth = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbSize = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkNoOverwrap = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.optSD = New System.Windows.Forms.RadioButton
        Me.optSE = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkSwap = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtData = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optSDn = New System.Windows.Forms.RadioButton
        Me.chkKeyPoints = New System.Windows.Forms.CheckBox
        Me.cmdPaste = New System.Windows.Forms.Button
        Me.cmdBarGraph = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdDisplay = New System.Windows.Forms.Button
        Me.chkFront = New System.Windows.Forms.CheckBox
        Me.cmdLinkRemove = New System.Windows.Forms.Button
        Me.cmdQTL = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.optBox = New System.Windows.Forms.RadioButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.cmbMedLineWidth = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.optNoGraph = New System.Windows.Forms.RadioButton
        Me.MenuCopy = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCopy_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy_3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy_4 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy_5 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuBarGraph = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuConvert = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopyAndConvert = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuDisp_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDisp_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDisp_3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDisp_4 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDisp_5 = New System.Windows.Forms.ToolStripMenuItem
        Me.chkMedLineWidth = New System.Windows.Forms.CheckBox
        Me.chkMedLineColor = New System.Windows.Forms.CheckBox
        Me.chkPasteData = New System.Windows.Forms.CheckBox
        Me.lblDistance2 = New System.Windows.Forms.Label
        Me.lblDistance1 = New System.Windows.Forms.Label
        Me.lblNum = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.grpQTL = New System.Windows.Forms.GroupBox
        Me.cmbQTL = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtDistance = New MetafileComposer.SpinButton
        Me.txtMax = New MetafileComposer.XCombo
        Me.txtMin = New MetafileComposer.XCombo
        Me.colMedLine = New MetafileComposer.ColorButton
        Me.txtSDWidth = New MetafileComposer.SpinButton
        Me.txtDataPos = New MetafileComposer.SpinButton
        Me.colMarkerFill = New MetafileComposer.ColorButton
        Me.colMarkerLine = New MetafileComposer.ColorButton
        Me.optCI = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuCopy.SuspendLayout()
        Me.MenuBarGraph.SuspendLayout()
        Me.MenuDisplay.SuspendLayout()
        Me.grpQTL.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "軸の最小値(&N):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "軸の最大値(&A):"
        '
        'lblData
        '
        Me.lblData.AutoSize = True
        Me.lblData.Location = New System.Drawing.Point(4, 220)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(107, 13)
        Me.lblData.TabIndex = 20
        Me.lblData.Text = "データ点の種類(&K):"
        '
        'imcMarker
        '
        Me.imcMarker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcMarker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcMarker.FormattingEnabled = True
        Me.imcMarker.Location = New System.Drawing.Point(124, 216)
        Me.imcMarker.Name = "imcMarker"
        Me.imcMarker.Size = New System.Drawing.Size(85, 21)
        Me.imcMarker.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.imcMarker, "データ点を表示しないときは「なし」を選択")
        '
        'cmbMarkerWidth
        '
        Me.cmbMarkerWidth.FormattingEnabled = True
        Me.cmbMarkerWidth.Location = New System.Drawing.Point(124, 240)
        Me.cmbMarkerWidth.Name = "cmbMarkerWidth"
        Me.cmbMarkerWidth.Size = New System.Drawing.Size(85, 21)
        Me.cmbMarkerWidth.TabIndex = 23
        Me.cmbMarkerWidth.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 244)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "輪郭線の太さ(&L):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 268)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "輪郭線の色(&C):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 292)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "塗りつぶし(&F):"
        '
        'cmbSize
        '
        Me.cmbSize.FormattingEnabled = True
        Me.cmbSize.Location = New System.Drawing.Point(124, 312)
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(85, 21)
        Me.cmbSize.TabIndex = 29
        Me.cmbSize.Text = "10"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 316)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "サイズ(&S):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 340)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(107, 13)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "データ点の位置(&P):"
        '
        'chkNoOverwrap
        '
        Me.chkNoOverwrap.AutoSize = True
        Me.chkNoOverwrap.Checked = True
        Me.chkNoOverwrap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNoOverwrap.Location = New System.Drawing.Point(68, 362)
        Me.chkNoOverwrap.Name = "chkNoOverwrap"
        Me.chkNoOverwrap.Size = New System.Drawing.Size(135, 17)
        Me.chkNoOverwrap.TabIndex = 34
        Me.chkNoOverwrap.Text = "重ならないように表示"
        Me.ToolTip1.SetToolTip(Me.chkNoOverwrap, "データ点どうしが重ならないようにずらせて表示します。")
        Me.chkNoOverwrap.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "グラフのスタイル(&G):"
        '
        'optSD
        '
        Me.optSD.AutoSize = True
        Me.optSD.Checked = True
        Me.optSD.Location = New System.Drawing.Point(124, 60)
        Me.optSD.Name = "optSD"
        Me.optSD.Size = New System.Drawing.Size(80, 17)
        Me.optSD.TabIndex = 5
        Me.optSD.TabStop = True
        Me.optSD.Text = "平均±SD"
        Me.ToolTip1.SetToolTip(Me.optSD, "分母をn-1とした標準偏差")
        Me.optSD.UseVisualStyleBackColor = True
        '
        'optSE
        '
        Me.optSE.AutoSize = True
        Me.optSE.Location = New System.Drawing.Point(124, 80)
        Me.optSE.Name = "optSE"
        Me.optSE.Size = New System.Drawing.Size(79, 17)
        Me.optSE.TabIndex = 7
        Me.optSE.Text = "平均±SE"
        Me.ToolTip1.SetToolTip(Me.optSE, "標準誤差")
        Me.optSE.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 128)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(101, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "エラーバーの幅(&E):"
        '
        'chkSwap
        '
        Me.chkSwap.AutoSize = True
        Me.chkSwap.Location = New System.Drawing.Point(8, 148)
        Me.chkSwap.Name = "chkSwap"
        Me.chkSwap.Size = New System.Drawing.Size(146, 17)
        Me.chkSwap.TabIndex = 13
        Me.chkSwap.Text = "グラフを横向きに描く(&R)"
        Me.chkSwap.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(326, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 13)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "データ(&D):"
        '
        'txtData
        '
        Me.txtData.Location = New System.Drawing.Point(389, 8)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtData.Size = New System.Drawing.Size(150, 345)
        Me.txtData.TabIndex = 40
        Me.txtData.Text = "30" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "50" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "60" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "70" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ToolTip1.SetToolTip(Me.txtData, "データを各行に1つずつ入力します。")
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(547, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 47
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(547, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 46
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(547, 86)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(100, 24)
        Me.cmdClear.TabIndex = 49
        Me.cmdClear.Text = "データクリア(&X)"
        Me.ToolTip1.SetToolTip(Me.cmdClear, "テキストボックスをクリアします。")
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(216, 240)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(149, 92)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プレビュー:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(40, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(74, 66)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'optSDn
        '
        Me.optSDn.AutoSize = True
        Me.optSDn.Location = New System.Drawing.Point(216, 60)
        Me.optSDn.Name = "optSDn"
        Me.optSDn.Size = New System.Drawing.Size(87, 17)
        Me.optSDn.TabIndex = 6
        Me.optSDn.Text = "平均±SDn"
        Me.ToolTip1.SetToolTip(Me.optSDn, "分母をnとした標準偏差")
        Me.optSDn.UseVisualStyleBackColor = True
        '
        'chkKeyPoints
        '
        Me.chkKeyPoints.AutoSize = True
        Me.chkKeyPoints.Location = New System.Drawing.Point(389, 362)
        Me.chkKeyPoints.Name = "chkKeyPoints"
        Me.chkKeyPoints.Size = New System.Drawing.Size(157, 17)
        Me.chkKeyPoints.TabIndex = 41
        Me.chkKeyPoints.Text = "5つの基準値として扱う(&V)"
        Me.ToolTip1.SetToolTip(Me.chkKeyPoints, "入力値を最小値、第1四分位値、中央値、第3四分位値、最大値として扱います。")
        Me.chkKeyPoints.UseVisualStyleBackColor = True
        '
        'cmdPaste
        '
        Me.cmdPaste.Location = New System.Drawing.Point(547, 112)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Size = New System.Drawing.Size(100, 24)
        Me.cmdPaste.TabIndex = 50
        Me.cmdPaste.Text = "貼り付け(&Y)"
        Me.ToolTip1.SetToolTip(Me.cmdPaste, "クリップボードのデータをテキストボックスに貼り付けます。")
        Me.cmdPaste.UseVisualStyleBackColor = True
        '
        'cmdBarGraph
        '
        Me.cmdBarGraph.Location = New System.Drawing.Point(547, 190)
        Me.cmdBarGraph.Name = "cmdBarGraph"
        Me.cmdBarGraph.Size = New System.Drawing.Size(100, 24)
        Me.cmdBarGraph.TabIndex = 53
        Me.cmdBarGraph.Text = "→ 棒グラフ(&B)"
        Me.ToolTip1.SetToolTip(Me.cmdBarGraph, "分布グラフのデータから棒グラフを作ります。")
        Me.cmdBarGraph.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(547, 138)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(100, 24)
        Me.cmdCopy.TabIndex = 51
        Me.cmdCopy.Text = "コピー(&O)"
        Me.ToolTip1.SetToolTip(Me.cmdCopy, "コピーのメニューを開きます。")
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdDisplay
        '
        Me.cmdDisplay.Location = New System.Drawing.Point(547, 164)
        Me.cmdDisplay.Name = "cmdDisplay"
        Me.cmdDisplay.Size = New System.Drawing.Size(100, 24)
        Me.cmdDisplay.TabIndex = 52
        Me.cmdDisplay.Text = "表示(&U)"
        Me.ToolTip1.SetToolTip(Me.cmdDisplay, "表示のメニューを開きます。")
        Me.cmdDisplay.UseVisualStyleBackColor = True
        '
        'chkFront
        '
        Me.chkFront.AutoSize = True
        Me.chkFront.Checked = True
        Me.chkFront.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFront.Location = New System.Drawing.Point(225, 362)
        Me.chkFront.Name = "chkFront"
        Me.chkFront.Size = New System.Drawing.Size(88, 17)
        Me.chkFront.TabIndex = 35
        Me.chkFront.Text = "手前に表示"
        Me.ToolTip1.SetToolTip(Me.chkFront, "データ点をグラフの前面に表示します。")
        Me.chkFront.UseVisualStyleBackColor = True
        '
        'cmdLinkRemove
        '
        Me.cmdLinkRemove.Location = New System.Drawing.Point(547, 216)
        Me.cmdLinkRemove.Name = "cmdLinkRemove"
        Me.cmdLinkRemove.Size = New System.Drawing.Size(100, 24)
        Me.cmdLinkRemove.TabIndex = 54
        Me.cmdLinkRemove.Text = "リンク解除(&Q)"
        Me.ToolTip1.SetToolTip(Me.cmdLinkRemove, "テーブルとのリンクを解除します。")
        Me.cmdLinkRemove.UseVisualStyleBackColor = True
        Me.cmdLinkRemove.Visible = False
        '
        'cmdQTL
        '
        Me.cmdQTL.Location = New System.Drawing.Point(182, 45)
        Me.cmdQTL.Name = "cmdQTL"
        Me.cmdQTL.Size = New System.Drawing.Size(165, 23)
        Me.cmdQTL.TabIndex = 38
        Me.cmdQTL.Text = "現在のページに適用(&Z)"
        Me.ToolTip1.SetToolTip(Me.cmdQTL, "四分位値の計算方法を現在のページのすべてのオブジェクトに適用します。")
        Me.cmdQTL.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(547, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 48
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'optBox
        '
        Me.optBox.AutoSize = True
        Me.optBox.Location = New System.Drawing.Point(124, 100)
        Me.optBox.Name = "optBox"
        Me.optBox.Size = New System.Drawing.Size(73, 17)
        Me.optBox.TabIndex = 8
        Me.optBox.Text = "箱ひげ図"
        Me.optBox.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(4, 172)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "中央値の線幅(&M):"
        '
        'cmbMedLineWidth
        '
        Me.cmbMedLineWidth.FormattingEnabled = True
        Me.cmbMedLineWidth.ItemHeight = 13
        Me.cmbMedLineWidth.Location = New System.Drawing.Point(124, 168)
        Me.cmbMedLineWidth.Name = "cmbMedLineWidth"
        Me.cmbMedLineWidth.Size = New System.Drawing.Size(85, 21)
        Me.cmbMedLineWidth.TabIndex = 15
        Me.cmbMedLineWidth.Text = "1"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 196)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(84, 13)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "中央値の色(&I):"
        '
        'optNoGraph
        '
        Me.optNoGraph.AutoSize = True
        Me.optNoGraph.Location = New System.Drawing.Point(216, 100)
        Me.optNoGraph.Name = "optNoGraph"
        Me.optNoGraph.Size = New System.Drawing.Size(152, 17)
        Me.optNoGraph.TabIndex = 9
        Me.optNoGraph.Text = "グラフなし (データ点のみ)"
        Me.optNoGraph.UseVisualStyleBackColor = True
        '
        'MenuCopy
        '
        Me.MenuCopy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopy_0, Me.MenuCopy_1, Me.MenuCopy_2, Me.MenuCopy_3, Me.MenuCopy_4, Me.MenuCopy_5})
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.Size = New System.Drawing.Size(182, 136)
        '
        'MenuCopy_0
        '
        Me.MenuCopy_0.Name = "MenuCopy_0"
        Me.MenuCopy_0.Size = New System.Drawing.Size(181, 22)
        Me.MenuCopy_0.Text = "データのコピー(&D)"
        '
        'MenuCopy_1
        '
        Me.MenuCopy_1.Name = "MenuCopy_1"
        Me.MenuCopy_1.Size = New System.Drawing.Size(181, 22)
        Me.MenuCopy_1.Text = "平均値(&M)"
        '
        'MenuCopy_2
        '
        Me.MenuCopy_2.Name = "MenuCopy_2"
        Me.MenuCopy_2.Size = New System.Drawing.Size(181, 22)
        Me.MenuCopy_2.Text = "平均値とSD (&S)"
        '
        'MenuCopy_3
        '
        Me.MenuCopy_3.Name = "MenuCopy_3"
        Me.MenuCopy_3.Size = New System.Drawing.Size(181, 22)
        Me.MenuCopy_3.Text = "平均値とSDn (&N)"
        '
        'MenuCopy_4
        '
        Me.MenuCopy_4.Name = "MenuCopy_4"
        Me.MenuCopy_4.Size = New System.Drawing.Size(181, 22)
        Me.MenuCopy_4.Text = "平均値とSE (&E)"
        '
        'MenuCopy_5
        '
        Me.MenuCopy_5.Name = "MenuCopy_5"
        Me.MenuCopy_5.Size = New System.Drawing.Size(181, 22)
        Me.MenuCopy_5.Text = "箱ひげの四分位値(&Q)"
        '
        'MenuBarGraph
        '
        Me.MenuBarGraph.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuConvert, Me.MenuCopyAndConvert})
        Me.MenuBarGraph.Name = "MenuBarGraph"
        Me.MenuBarGraph.Size = New System.Drawing.Size(156, 48)
        '
        'MenuConvert
        '
        Me.MenuConvert.Name = "MenuConvert"
        Me.MenuConvert.Size = New System.Drawing.Size(155, 22)
        Me.MenuConvert.Text = "そのまま変換(&V)"
        '
        'MenuCopyAndConvert
        '
        Me.MenuCopyAndConvert.Name = "MenuCopyAndConvert"
        Me.MenuCopyAndConvert.Size = New System.Drawing.Size(155, 22)
        Me.MenuCopyAndConvert.Text = "コピーして変換(&C)"
        '
        'MenuDisplay
        '
        Me.MenuDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDisp_1, Me.MenuDisp_2, Me.MenuDisp_3, Me.MenuDisp_4, Me.MenuDisp_5})
        Me.MenuDisplay.Name = "ContextMenuStrip1"
        Me.MenuDisplay.Size = New System.Drawing.Size(182, 114)
        '
        'MenuDisp_1
        '
        Me.MenuDisp_1.Name = "MenuDisp_1"
        Me.MenuDisp_1.Size = New System.Drawing.Size(181, 22)
        Me.MenuDisp_1.Text = "平均値(&M)"
        '
        'MenuDisp_2
        '
        Me.MenuDisp_2.Name = "MenuDisp_2"
        Me.MenuDisp_2.Size = New System.Drawing.Size(181, 22)
        Me.MenuDisp_2.Text = "平均値とSD (&S)"
        '
        'MenuDisp_3
        '
        Me.MenuDisp_3.Name = "MenuDisp_3"
        Me.MenuDisp_3.Size = New System.Drawing.Size(181, 22)
        Me.MenuDisp_3.Text = "平均値とSDn (&N)"
        '
        'MenuDisp_4
        '
        Me.MenuDisp_4.Name = "MenuDisp_4"
        Me.MenuDisp_4.Size = New System.Drawing.Size(181, 22)
        Me.MenuDisp_4.Text = "平均値とSE (&E)"
        '
        'MenuDisp_5
        '
        Me.MenuDisp_5.Name = "MenuDisp_5"
        Me.MenuDisp_5.Size = New System.Drawing.Size(181, 22)
        Me.MenuDisp_5.Text = "箱ひげの四分位値(&Q)"
        '
        'chkMedLineWidth
        '
        Me.chkMedLineWidth.AutoSize = True
        Me.chkMedLineWidth.Location = New System.Drawing.Point(215, 172)
        Me.chkMedLineWidth.Name = "chkMedLineWidth"
        Me.chkMedLineWidth.Size = New System.Drawing.Size(151, 17)
        Me.chkMedLineWidth.TabIndex = 16
        Me.chkMedLineWidth.Text = "中央値の線幅を別指定"
        Me.chkMedLineWidth.UseVisualStyleBackColor = True
        '
        'chkMedLineColor
        '
        Me.chkMedLineColor.AutoSize = True
        Me.chkMedLineColor.Location = New System.Drawing.Point(215, 196)
        Me.chkMedLineColor.Name = "chkMedLineColor"
        Me.chkMedLineColor.Size = New System.Drawing.Size(138, 17)
        Me.chkMedLineColor.TabIndex = 19
        Me.chkMedLineColor.Text = "中央値の色を別指定"
        Me.chkMedLineColor.UseVisualStyleBackColor = True
        '
        'chkPasteData
        '
        Me.chkPasteData.AutoSize = True
        Me.chkPasteData.Location = New System.Drawing.Point(14, 19)
        Me.chkPasteData.Name = "chkPasteData"
        Me.chkPasteData.Size = New System.Drawing.Size(211, 17)
        Me.chkPasteData.TabIndex = 42
        Me.chkPasteData.Text = "クリップボードから貼り付けて作成(&W)"
        Me.chkPasteData.UseVisualStyleBackColor = True
        '
        'lblDistance2
        '
        Me.lblDistance2.AutoSize = True
        Me.lblDistance2.Location = New System.Drawing.Point(195, 48)
        Me.lblDistance2.Name = "lblDistance2"
        Me.lblDistance2.Size = New System.Drawing.Size(44, 13)
        Me.lblDistance2.TabIndex = 45
        Me.lblDistance2.Text = "幅の％"
        '
        'lblDistance1
        '
        Me.lblDistance1.AutoSize = True
        Me.lblDistance1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDistance1.Location = New System.Drawing.Point(14, 48)
        Me.lblDistance1.Name = "lblDistance1"
        Me.lblDistance1.Size = New System.Drawing.Size(90, 13)
        Me.lblDistance1.TabIndex = 43
        Me.lblDistance1.Text = "グラフの間隔(&J):"
        '
        'lblNum
        '
        Me.lblNum.Location = New System.Drawing.Point(547, 329)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Size = New System.Drawing.Size(54, 24)
        Me.lblNum.TabIndex = 51
        Me.lblNum.Text = "n = 4"
        Me.lblNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(217, 128)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(101, 13)
        Me.Label16.TabIndex = 12
        Me.Label16.Text = "オブジェクト幅の％"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(217, 340)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(101, 13)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "オブジェクト幅の％"
        '
        'grpQTL
        '
        Me.grpQTL.Controls.Add(Me.cmbQTL)
        Me.grpQTL.Controls.Add(Me.cmdQTL)
        Me.grpQTL.Location = New System.Drawing.Point(6, 385)
        Me.grpQTL.Name = "grpQTL"
        Me.grpQTL.Size = New System.Drawing.Size(359, 76)
        Me.grpQTL.TabIndex = 55
        Me.grpQTL.TabStop = False
        Me.grpQTL.Text = "四分位値の計算方法(&H):"
        '
        'cmbQTL
        '
        Me.cmbQTL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQTL.FormattingEnabled = True
        Me.cmbQTL.Location = New System.Drawing.Point(6, 19)
        Me.cmbQTL.Name = "cmbQTL"
        Me.cmbQTL.Size = New System.Drawing.Size(341, 21)
        Me.cmbQTL.TabIndex = 37
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkPasteData)
        Me.GroupBox2.Controls.Add(Me.lblDistance1)
        Me.GroupBox2.Controls.Add(Me.txtDistance)
        Me.GroupBox2.Controls.Add(Me.lblDistance2)
        Me.GroupBox2.Location = New System.Drawing.Point(375, 385)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(272, 76)
        Me.GroupBox2.TabIndex = 56
        Me.GroupBox2.TabStop = False
        '
        'txtDistance
        '
        Me.txtDistance.DisableF2Edit = False
        Me.txtDistance.Enabled = False
        Me.txtDistance.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDistance.Location = New System.Drawing.Point(108, 45)
        Me.txtDistance.Maximum = 32767
        Me.txtDistance.Minimum = 0
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(76, 20)
        Me.txtDistance.SmallChange = 10
        Me.txtDistance.SpinDisabled = False
        Me.txtDistance.TabIndex = 44
        Me.txtDistance.Text = "100"
        Me.txtDistance.ToolTipString = "グラフの横幅を100%として、隣の棒グラフとの間隔を指定します。"
        '
        'txtMax
        '
        Me.txtMax.DisableAutoSelect = False
        Me.txtMax.DisableF2Edit = False
        Me.txtMax.FormattingEnabled = True
        Me.txtMax.HandleReturn = False
        Me.txtMax.Location = New System.Drawing.Point(124, 33)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(120, 21)
        Me.txtMax.TabIndex = 3
        Me.txtMax.Text = "100"
        '
        'txtMin
        '
        Me.txtMin.DisableAutoSelect = False
        Me.txtMin.DisableF2Edit = False
        Me.txtMin.FormattingEnabled = True
        Me.txtMin.HandleReturn = False
        Me.txtMin.Location = New System.Drawing.Point(124, 8)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(120, 21)
        Me.txtMin.TabIndex = 1
        Me.txtMin.Text = "0"
        '
        'colMedLine
        '
        Me.colMedLine.Color = 0
        Me.colMedLine.Color2 = 0
        Me.colMedLine.DefaultColor = System.Drawing.Color.Black
        Me.colMedLine.DisableTransparent = False
        Me.colMedLine.Location = New System.Drawing.Point(124, 192)
        Me.colMedLine.Name = "colMedLine"
        Me.colMedLine.Size = New System.Drawing.Size(85, 21)
        Me.colMedLine.TabIndex = 18
        Me.colMedLine.ToolTipString = ""
        Me.colMedLine.Transparent = False
        '
        'txtSDWidth
        '
        Me.txtSDWidth.DisableF2Edit = False
        Me.txtSDWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDWidth.Location = New System.Drawing.Point(124, 124)
        Me.txtSDWidth.Maximum = 100
        Me.txtSDWidth.Minimum = 0
        Me.txtSDWidth.Name = "txtSDWidth"
        Me.txtSDWidth.Size = New System.Drawing.Size(85, 20)
        Me.txtSDWidth.SmallChange = 10
        Me.txtSDWidth.SpinDisabled = False
        Me.txtSDWidth.TabIndex = 11
        Me.txtSDWidth.Text = "50"
        Me.txtSDWidth.ToolTipString = "グラフの横幅を100%として、誤差の終端線の長さを指定します。"
        '
        'txtDataPos
        '
        Me.txtDataPos.DisableF2Edit = False
        Me.txtDataPos.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDataPos.Location = New System.Drawing.Point(124, 336)
        Me.txtDataPos.Maximum = 300
        Me.txtDataPos.Minimum = -300
        Me.txtDataPos.Name = "txtDataPos"
        Me.txtDataPos.Size = New System.Drawing.Size(85, 20)
        Me.txtDataPos.SmallChange = 10
        Me.txtDataPos.SpinDisabled = False
        Me.txtDataPos.TabIndex = 32
        Me.txtDataPos.Text = "-100"
        Me.txtDataPos.ToolTipString = "グラフの横幅を100%として、データ点の表示位置を指定します。"
        '
        'colMarkerFill
        '
        Me.colMarkerFill.Color = 0
        Me.colMarkerFill.Color2 = 0
        Me.colMarkerFill.DefaultColor = System.Drawing.Color.Black
        Me.colMarkerFill.DisableTransparent = False
        Me.colMarkerFill.Location = New System.Drawing.Point(124, 288)
        Me.colMarkerFill.Name = "colMarkerFill"
        Me.colMarkerFill.Size = New System.Drawing.Size(85, 21)
        Me.colMarkerFill.TabIndex = 27
        Me.colMarkerFill.ToolTipString = ""
        Me.colMarkerFill.Transparent = False
        '
        'colMarkerLine
        '
        Me.colMarkerLine.Color = 0
        Me.colMarkerLine.Color2 = 0
        Me.colMarkerLine.DefaultColor = System.Drawing.Color.Black
        Me.colMarkerLine.DisableTransparent = False
        Me.colMarkerLine.Location = New System.Drawing.Point(124, 264)
        Me.colMarkerLine.Name = "colMarkerLine"
        Me.colMarkerLine.Size = New System.Drawing.Size(85, 21)
        Me.colMarkerLine.TabIndex = 25
        Me.colMarkerLine.ToolTipString = ""
        Me.colMarkerLine.Transparent = False
        '
        'optCI
        '
        Me.optCI.AutoSize = True
        Me.optCI.Location = New System.Drawing.Point(216, 80)
        Me.optCI.Name = "optCI"
        Me.optCI.Size = New System.Drawing.Size(97, 17)
        Me.optCI.TabIndex = 7
        Me.optCI.Text = "平均±95%CI"
        Me.ToolTip1.SetToolTip(Me.optCI, "95%信頼区間")
        Me.optCI.UseVisualStyleBackColor = True
        '
        'frmBunpuGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(654, 469)
        Me.Controls.Add(Me.optCI)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpQTL)
        Me.Controls.Add(Me.cmdLinkRemove)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.lblNum)
        Me.Controls.Add(Me.chkFront)
        Me.Controls.Add(Me.chkMedLineColor)
        Me.Controls.Add(Me.chkMedLineWidth)
        Me.Controls.Add(Me.cmdDisplay)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.cmdBarGraph)
        Me.Controls.Add(Me.cmdPaste)
        Me.Controls.Add(Me.chkKeyPoints)
        Me.Controls.Add(Me.optNoGraph)
        Me.Controls.Add(Me.optSDn)
        Me.Controls.Add(Me.colMedLine)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cmbMedLineWidth)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.optBox)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.chkSwap)
        Me.Controls.Add(Me.txtSDWidth)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.optSE)
        Me.Controls.Add(Me.optSD)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.chkNoOverwrap)
        Me.Controls.Add(Me.txtDataPos)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmbSize)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.colMarkerFill)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.colMarkerLine)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbMarkerWidth)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.imcMarker)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBunpuGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "分布グラフの設定"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuCopy.ResumeLayout(False)
        Me.MenuBarGraph.ResumeLayout(False)
        Me.MenuDisplay.ResumeLayout(False)
        Me.grpQTL.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents imcMarker As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMarkerWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents colMarkerLine As ColorButton
    Friend WithEvents colMarkerFill As ColorButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDataPos As SpinButton
    Friend WithEvents chkNoOverwrap As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents optSD As System.Windows.Forms.RadioButton
    Friend WithEvents optSE As System.Windows.Forms.RadioButton
    Friend WithEvents txtSDWidth As SpinButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkSwap As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtData As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents optBox As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbMedLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents colMedLine As ColorButton
    Friend WithEvents optSDn As System.Windows.Forms.RadioButton
    Friend WithEvents optNoGraph As System.Windows.Forms.RadioButton
    Friend WithEvents chkKeyPoints As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPaste As System.Windows.Forms.Button
    Friend WithEvents cmdBarGraph As System.Windows.Forms.Button
    Friend WithEvents txtMin As XCombo
    Friend WithEvents txtMax As XCombo
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents MenuCopy As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCopy_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBarGraph As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyAndConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdDisplay As System.Windows.Forms.Button
    Friend WithEvents MenuDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuDisp_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkMedLineWidth As System.Windows.Forms.CheckBox
    Friend WithEvents chkMedLineColor As System.Windows.Forms.CheckBox
    Friend WithEvents MenuCopy_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkPasteData As System.Windows.Forms.CheckBox
    Friend WithEvents lblDistance2 As System.Windows.Forms.Label
    Friend WithEvents txtDistance As SpinButton
    Friend WithEvents lblDistance1 As System.Windows.Forms.Label
    Friend WithEvents chkFront As System.Windows.Forms.CheckBox
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmdLinkRemove As System.Windows.Forms.Button
    Friend WithEvents grpQTL As System.Windows.Forms.GroupBox
    Friend WithEvents cmbQTL As System.Windows.Forms.ComboBox
    Friend WithEvents cmdQTL As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optCI As System.Windows.Forms.RadioButton

End Class
