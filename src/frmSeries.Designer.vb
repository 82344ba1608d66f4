<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSeries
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbSer = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbPitch = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.colLineColor = New ColorButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbWidth = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.imcStyle = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbSize = New MetafileComposer.SpinButton
        Me.lblMKSize = New System.Windows.Forms.Label
        Me.colMarkerFill = New ColorButton
        Me.lblMKFColor = New System.Windows.Forms.Label
        Me.colMarkerLine = New ColorButton
        Me.lblMKLColor = New System.Windows.Forms.Label
        Me.cmbMarkerWidth = New System.Windows.Forms.ComboBox
        Me.lblMKLWidth = New System.Windows.Forms.Label
        Me.imcMarker = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmbErrorLen = New MetafileComposer.SpinButton
        Me.colEBLColor = New ColorButton
        Me.lblEBLColor = New System.Windows.Forms.Label
        Me.cmbEBLWidth = New System.Windows.Forms.ComboBox
        Me.lblEBLWidth = New System.Windows.Forms.Label
        Me.chkRemoveErrorBar = New System.Windows.Forms.CheckBox
        Me.lblErrorLen = New System.Windows.Forms.Label
        Me.cmbErrorX = New System.Windows.Forms.ComboBox
        Me.lblErrorX = New System.Windows.Forms.Label
        Me.cmbErrorY = New System.Windows.Forms.ComboBox
        Me.lblErrorY = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtXOffset = New MetafileComposer.XText
        Me.lblXOffset = New System.Windows.Forms.Label
        Me.lblNumPoints = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdPaste = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdMoveUp = New System.Windows.Forms.Button
        Me.cmdMoveDown = New System.Windows.Forms.Button
        Me.cmdCopyDown = New System.Windows.Forms.Button
        Me.cmdReverse = New System.Windows.Forms.Button
        Me.cmdPop_0 = New System.Windows.Forms.Button
        Me.cmdPop_1 = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdColList = New System.Windows.Forms.Button
        Me.lblFont = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PopupMenuColList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuColList_Default = New System.Windows.Forms.ToolStripMenuItem
        Me.PopupMenuColList_Export = New System.Windows.Forms.ToolStripMenuItem
        Me.PopupMenuColList_Import = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PopupMenuColList.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(212, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "系列の選択(&A)"
        '
        'cmbSer
        '
        Me.cmbSer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSer.FormattingEnabled = True
        Me.cmbSer.Location = New System.Drawing.Point(312, 8)
        Me.cmbSer.Name = "cmbSer"
        Me.cmbSer.Size = New System.Drawing.Size(80, 21)
        Me.cmbSer.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbPitch)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.colLineColor)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmbWidth)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.imcStyle)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 116)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "線の設定(&L):"
        '
        'cmbPitch
        '
        Me.cmbPitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPitch.FormattingEnabled = True
        Me.cmbPitch.Location = New System.Drawing.Point(108, 88)
        Me.cmbPitch.Name = "cmbPitch"
        Me.cmbPitch.Size = New System.Drawing.Size(80, 21)
        Me.cmbPitch.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 92)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "点線のピッチ:"
        '
        'colLineColor
        '
        Me.colLineColor.Color = 0
        Me.colLineColor.Color2 = 0
        Me.colLineColor.DefaultColor = System.Drawing.Color.Black
        Me.colLineColor.DisableTransparent = False
        Me.colLineColor.Location = New System.Drawing.Point(108, 64)
        Me.colLineColor.Margin = New System.Windows.Forms.Padding(4)
        Me.colLineColor.Name = "colLineColor"
        Me.colLineColor.Size = New System.Drawing.Size(80, 21)
        Me.colLineColor.TabIndex = 5
        Me.colLineColor.ToolTipString = ""
        Me.colLineColor.Transparent = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "線の色:"
        '
        'cmbWidth
        '
        Me.cmbWidth.FormattingEnabled = True
        Me.cmbWidth.Location = New System.Drawing.Point(108, 40)
        Me.cmbWidth.Name = "cmbWidth"
        Me.cmbWidth.Size = New System.Drawing.Size(80, 21)
        Me.cmbWidth.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmbWidth, "すべての系列に同じ値を設定するには、最後に*を付けてください。")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "線の太さ:"
        '
        'imcStyle
        '
        Me.imcStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcStyle.FormattingEnabled = True
        Me.imcStyle.Location = New System.Drawing.Point(108, 16)
        Me.imcStyle.Name = "imcStyle"
        Me.imcStyle.Size = New System.Drawing.Size(80, 21)
        Me.imcStyle.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "線の種類:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbSize)
        Me.GroupBox2.Controls.Add(Me.lblMKSize)
        Me.GroupBox2.Controls.Add(Me.colMarkerFill)
        Me.GroupBox2.Controls.Add(Me.lblMKFColor)
        Me.GroupBox2.Controls.Add(Me.colMarkerLine)
        Me.GroupBox2.Controls.Add(Me.lblMKLColor)
        Me.GroupBox2.Controls.Add(Me.cmbMarkerWidth)
        Me.GroupBox2.Controls.Add(Me.lblMKLWidth)
        Me.GroupBox2.Controls.Add(Me.imcMarker)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(196, 144)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "マーカーの設定(&M):"
        '
        'cmbSize
        '
        Me.cmbSize.DisableF2Edit = False
        Me.cmbSize.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSize.Location = New System.Drawing.Point(108, 116)
        Me.cmbSize.Maximum = 32767.0!
        Me.cmbSize.Minimum = 0.0!
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(80, 20)
        Me.cmbSize.SmallChange = 1.0!
        Me.cmbSize.SpinDisabled = False
        Me.cmbSize.TabIndex = 9
        Me.cmbSize.Text = "10"
        Me.cmbSize.ToolTipString = Nothing
        '
        'lblMKSize
        '
        Me.lblMKSize.AutoSize = True
        Me.lblMKSize.Location = New System.Drawing.Point(8, 120)
        Me.lblMKSize.Name = "lblMKSize"
        Me.lblMKSize.Size = New System.Drawing.Size(41, 13)
        Me.lblMKSize.TabIndex = 8
        Me.lblMKSize.Text = "サイズ:"
        '
        'colMarkerFill
        '
        Me.colMarkerFill.Color = 0
        Me.colMarkerFill.Color2 = 0
        Me.colMarkerFill.DefaultColor = System.Drawing.Color.Black
        Me.colMarkerFill.DisableTransparent = False
        Me.colMarkerFill.Location = New System.Drawing.Point(108, 92)
        Me.colMarkerFill.Margin = New System.Windows.Forms.Padding(4)
        Me.colMarkerFill.Name = "colMarkerFill"
        Me.colMarkerFill.Size = New System.Drawing.Size(80, 21)
        Me.colMarkerFill.TabIndex = 7
        Me.colMarkerFill.ToolTipString = ""
        Me.colMarkerFill.Transparent = False
        '
        'lblMKFColor
        '
        Me.lblMKFColor.AutoSize = True
        Me.lblMKFColor.Location = New System.Drawing.Point(8, 96)
        Me.lblMKFColor.Name = "lblMKFColor"
        Me.lblMKFColor.Size = New System.Drawing.Size(85, 13)
        Me.lblMKFColor.TabIndex = 6
        Me.lblMKFColor.Text = "塗りつぶしの色:"
        '
        'colMarkerLine
        '
        Me.colMarkerLine.Color = 0
        Me.colMarkerLine.Color2 = 0
        Me.colMarkerLine.DefaultColor = System.Drawing.Color.Black
        Me.colMarkerLine.DisableTransparent = False
        Me.colMarkerLine.Location = New System.Drawing.Point(108, 68)
        Me.colMarkerLine.Margin = New System.Windows.Forms.Padding(4)
        Me.colMarkerLine.Name = "colMarkerLine"
        Me.colMarkerLine.Size = New System.Drawing.Size(80, 21)
        Me.colMarkerLine.TabIndex = 5
        Me.colMarkerLine.ToolTipString = ""
        Me.colMarkerLine.Transparent = False
        '
        'lblMKLColor
        '
        Me.lblMKLColor.AutoSize = True
        Me.lblMKLColor.Location = New System.Drawing.Point(8, 72)
        Me.lblMKLColor.Name = "lblMKLColor"
        Me.lblMKLColor.Size = New System.Drawing.Size(73, 13)
        Me.lblMKLColor.TabIndex = 4
        Me.lblMKLColor.Text = "輪郭線の色:"
        '
        'cmbMarkerWidth
        '
        Me.cmbMarkerWidth.FormattingEnabled = True
        Me.cmbMarkerWidth.Location = New System.Drawing.Point(108, 44)
        Me.cmbMarkerWidth.Name = "cmbMarkerWidth"
        Me.cmbMarkerWidth.Size = New System.Drawing.Size(80, 21)
        Me.cmbMarkerWidth.TabIndex = 3
        Me.cmbMarkerWidth.Text = "1"
        Me.ToolTip1.SetToolTip(Me.cmbMarkerWidth, "すべての系列に同じ値を設定するには、最後に*を付けてください。")
        '
        'lblMKLWidth
        '
        Me.lblMKLWidth.AutoSize = True
        Me.lblMKLWidth.Location = New System.Drawing.Point(8, 48)
        Me.lblMKLWidth.Name = "lblMKLWidth"
        Me.lblMKLWidth.Size = New System.Drawing.Size(82, 13)
        Me.lblMKLWidth.TabIndex = 2
        Me.lblMKLWidth.Text = "輪郭線の太さ:"
        '
        'imcMarker
        '
        Me.imcMarker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcMarker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcMarker.FormattingEnabled = True
        Me.imcMarker.IntegralHeight = False
        Me.imcMarker.Location = New System.Drawing.Point(108, 20)
        Me.imcMarker.Name = "imcMarker"
        Me.imcMarker.Size = New System.Drawing.Size(80, 21)
        Me.imcMarker.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "マーカーの種類:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbErrorLen)
        Me.GroupBox3.Controls.Add(Me.colEBLColor)
        Me.GroupBox3.Controls.Add(Me.lblEBLColor)
        Me.GroupBox3.Controls.Add(Me.cmbEBLWidth)
        Me.GroupBox3.Controls.Add(Me.lblEBLWidth)
        Me.GroupBox3.Controls.Add(Me.chkRemoveErrorBar)
        Me.GroupBox3.Controls.Add(Me.lblErrorLen)
        Me.GroupBox3.Controls.Add(Me.cmbErrorX)
        Me.GroupBox3.Controls.Add(Me.lblErrorX)
        Me.GroupBox3.Controls.Add(Me.cmbErrorY)
        Me.GroupBox3.Controls.Add(Me.lblErrorY)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 288)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(196, 168)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "エラーバーの設定(&E):"
        '
        'cmbErrorLen
        '
        Me.cmbErrorLen.DisableF2Edit = False
        Me.cmbErrorLen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbErrorLen.Location = New System.Drawing.Point(108, 68)
        Me.cmbErrorLen.Maximum = 32767.0!
        Me.cmbErrorLen.Minimum = 0.0!
        Me.cmbErrorLen.Name = "cmbErrorLen"
        Me.cmbErrorLen.Size = New System.Drawing.Size(80, 20)
        Me.cmbErrorLen.SmallChange = 1.0!
        Me.cmbErrorLen.SpinDisabled = False
        Me.cmbErrorLen.TabIndex = 5
        Me.cmbErrorLen.Text = "10"
        Me.cmbErrorLen.ToolTipString = Nothing
        '
        'colEBLColor
        '
        Me.colEBLColor.Color = 0
        Me.colEBLColor.Color2 = 0
        Me.colEBLColor.DefaultColor = System.Drawing.Color.Black
        Me.colEBLColor.DisableTransparent = True
        Me.colEBLColor.Location = New System.Drawing.Point(108, 116)
        Me.colEBLColor.Margin = New System.Windows.Forms.Padding(4)
        Me.colEBLColor.Name = "colEBLColor"
        Me.colEBLColor.Size = New System.Drawing.Size(80, 21)
        Me.colEBLColor.TabIndex = 9
        Me.colEBLColor.ToolTipString = ""
        Me.colEBLColor.Transparent = False
        '
        'lblEBLColor
        '
        Me.lblEBLColor.AutoSize = True
        Me.lblEBLColor.Location = New System.Drawing.Point(8, 120)
        Me.lblEBLColor.Name = "lblEBLColor"
        Me.lblEBLColor.Size = New System.Drawing.Size(47, 13)
        Me.lblEBLColor.TabIndex = 8
        Me.lblEBLColor.Text = "線の色:"
        '
        'cmbEBLWidth
        '
        Me.cmbEBLWidth.FormattingEnabled = True
        Me.cmbEBLWidth.Location = New System.Drawing.Point(108, 92)
        Me.cmbEBLWidth.Name = "cmbEBLWidth"
        Me.cmbEBLWidth.Size = New System.Drawing.Size(80, 21)
        Me.cmbEBLWidth.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cmbEBLWidth, "すべての系列に同じ値を設定するには、最後に*を付けてください。")
        '
        'lblEBLWidth
        '
        Me.lblEBLWidth.AutoSize = True
        Me.lblEBLWidth.Location = New System.Drawing.Point(8, 96)
        Me.lblEBLWidth.Name = "lblEBLWidth"
        Me.lblEBLWidth.Size = New System.Drawing.Size(56, 13)
        Me.lblEBLWidth.TabIndex = 6
        Me.lblEBLWidth.Text = "線の太さ:"
        '
        'chkRemoveErrorBar
        '
        Me.chkRemoveErrorBar.AutoSize = True
        Me.chkRemoveErrorBar.Location = New System.Drawing.Point(12, 144)
        Me.chkRemoveErrorBar.Name = "chkRemoveErrorBar"
        Me.chkRemoveErrorBar.Size = New System.Drawing.Size(146, 17)
        Me.chkRemoveErrorBar.TabIndex = 10
        Me.chkRemoveErrorBar.Text = "エラーバーをすべて削除"
        Me.chkRemoveErrorBar.UseVisualStyleBackColor = True
        '
        'lblErrorLen
        '
        Me.lblErrorLen.AutoSize = True
        Me.lblErrorLen.Location = New System.Drawing.Point(8, 72)
        Me.lblErrorLen.Name = "lblErrorLen"
        Me.lblErrorLen.Size = New System.Drawing.Size(69, 13)
        Me.lblErrorLen.TabIndex = 4
        Me.lblErrorLen.Text = "終端の長さ:"
        '
        'cmbErrorX
        '
        Me.cmbErrorX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbErrorX.FormattingEnabled = True
        Me.cmbErrorX.Location = New System.Drawing.Point(108, 44)
        Me.cmbErrorX.Name = "cmbErrorX"
        Me.cmbErrorX.Size = New System.Drawing.Size(80, 21)
        Me.cmbErrorX.TabIndex = 3
        '
        'lblErrorX
        '
        Me.lblErrorX.AutoSize = True
        Me.lblErrorX.Location = New System.Drawing.Point(8, 48)
        Me.lblErrorX.Name = "lblErrorX"
        Me.lblErrorX.Size = New System.Drawing.Size(57, 13)
        Me.lblErrorX.TabIndex = 2
        Me.lblErrorX.Text = "X軸誤差:"
        '
        'cmbErrorY
        '
        Me.cmbErrorY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbErrorY.FormattingEnabled = True
        Me.cmbErrorY.Location = New System.Drawing.Point(108, 20)
        Me.cmbErrorY.Name = "cmbErrorY"
        Me.cmbErrorY.Size = New System.Drawing.Size(80, 21)
        Me.cmbErrorY.TabIndex = 1
        '
        'lblErrorY
        '
        Me.lblErrorY.AutoSize = True
        Me.lblErrorY.Location = New System.Drawing.Point(8, 24)
        Me.lblErrorY.Name = "lblErrorY"
        Me.lblErrorY.Size = New System.Drawing.Size(57, 13)
        Me.lblErrorY.TabIndex = 0
        Me.lblErrorY.Text = "Y軸誤差:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtXOffset)
        Me.GroupBox4.Controls.Add(Me.lblXOffset)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 464)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(196, 48)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "系列1との描画オフセット(&F):"
        '
        'txtXOffset
        '
        Me.txtXOffset.DisableAutoSelect = False
        Me.txtXOffset.DisableF2Edit = False
        Me.txtXOffset.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXOffset.HandleReturn = False
        Me.txtXOffset.Location = New System.Drawing.Point(108, 20)
        Me.txtXOffset.Name = "txtXOffset"
        Me.txtXOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtXOffset.TabIndex = 1
        Me.txtXOffset.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtXOffset, "系列1に対してX方向に何ピクセルずらせて描画するかを設定します。")
        '
        'lblXOffset
        '
        Me.lblXOffset.AutoSize = True
        Me.lblXOffset.Location = New System.Drawing.Point(8, 24)
        Me.lblXOffset.Name = "lblXOffset"
        Me.lblXOffset.Size = New System.Drawing.Size(91, 13)
        Me.lblXOffset.TabIndex = 0
        Me.lblXOffset.Text = "X方向オフセット:"
        '
        'lblNumPoints
        '
        Me.lblNumPoints.AutoSize = True
        Me.lblNumPoints.Location = New System.Drawing.Point(212, 36)
        Me.lblNumPoints.Name = "lblNumPoints"
        Me.lblNumPoints.Size = New System.Drawing.Size(60, 13)
        Me.lblNumPoints.TabIndex = 2
        Me.lblNumPoints.Text = "頂点の数:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.VScrollBar1)
        Me.GroupBox5.Controls.Add(Me.PictureBox1)
        Me.GroupBox5.Location = New System.Drawing.Point(212, 60)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(277, 420)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "サンプル:"
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(255, 16)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(16, 349)
        Me.VScrollBar1.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(244, 396)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(246, 484)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(100, 24)
        Me.cmdCopy.TabIndex = 8
        Me.cmdCopy.Text = "コピー(&O)"
        Me.ToolTip1.SetToolTip(Me.cmdCopy, "系列のスタイルをクリップボードにコピーします。")
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdPaste
        '
        Me.cmdPaste.Location = New System.Drawing.Point(352, 484)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Size = New System.Drawing.Size(100, 24)
        Me.cmdPaste.TabIndex = 9
        Me.cmdPaste.Text = "貼り付け(&P)"
        Me.ToolTip1.SetToolTip(Me.cmdPaste, "クリップボードから系列のスタイルを貼り付けます。")
        Me.cmdPaste.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(495, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(495, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.Location = New System.Drawing.Point(495, 104)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.Size = New System.Drawing.Size(100, 24)
        Me.cmdMoveUp.TabIndex = 13
        Me.cmdMoveUp.Text = "上に移動(&U)"
        Me.ToolTip1.SetToolTip(Me.cmdMoveUp, "選択したスタイルを直前のスタイルと入れ替えます。")
        Me.cmdMoveUp.UseVisualStyleBackColor = True
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.Location = New System.Drawing.Point(495, 130)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.Size = New System.Drawing.Size(100, 24)
        Me.cmdMoveDown.TabIndex = 14
        Me.cmdMoveDown.Text = "下に移動(&D)"
        Me.ToolTip1.SetToolTip(Me.cmdMoveDown, "選択したスタイルを直後のスタイルと入れ替えます。")
        Me.cmdMoveDown.UseVisualStyleBackColor = True
        '
        'cmdCopyDown
        '
        Me.cmdCopyDown.Location = New System.Drawing.Point(495, 156)
        Me.cmdCopyDown.Name = "cmdCopyDown"
        Me.cmdCopyDown.Size = New System.Drawing.Size(100, 24)
        Me.cmdCopyDown.TabIndex = 15
        Me.cmdCopyDown.Text = "下にコピー(&C)"
        Me.ToolTip1.SetToolTip(Me.cmdCopyDown, "選択したスタイルを直後のスタイルにコピーします。")
        Me.cmdCopyDown.UseVisualStyleBackColor = True
        '
        'cmdReverse
        '
        Me.cmdReverse.Location = New System.Drawing.Point(495, 182)
        Me.cmdReverse.Name = "cmdReverse"
        Me.cmdReverse.Size = New System.Drawing.Size(100, 24)
        Me.cmdReverse.TabIndex = 16
        Me.cmdReverse.Text = "逆順(&R)"
        Me.ToolTip1.SetToolTip(Me.cmdReverse, "すべてのスタイルを逆に並べ替えます。")
        Me.cmdReverse.UseVisualStyleBackColor = True
        '
        'cmdPop_0
        '
        Me.cmdPop_0.Location = New System.Drawing.Point(495, 252)
        Me.cmdPop_0.Name = "cmdPop_0"
        Me.cmdPop_0.Size = New System.Drawing.Size(48, 24)
        Me.cmdPop_0.TabIndex = 18
        Me.cmdPop_0.Text = "≪"
        Me.ToolTip1.SetToolTip(Me.cmdPop_0, "使用した設定の前候補")
        Me.cmdPop_0.UseVisualStyleBackColor = True
        '
        'cmdPop_1
        '
        Me.cmdPop_1.Location = New System.Drawing.Point(547, 252)
        Me.cmdPop_1.Name = "cmdPop_1"
        Me.cmdPop_1.Size = New System.Drawing.Size(48, 24)
        Me.cmdPop_1.TabIndex = 19
        Me.cmdPop_1.Text = "≫"
        Me.ToolTip1.SetToolTip(Me.cmdPop_1, "使用した設定の次候補")
        Me.cmdPop_1.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(495, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 12
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdColList
        '
        Me.cmdColList.Location = New System.Drawing.Point(495, 208)
        Me.cmdColList.Name = "cmdColList"
        Me.cmdColList.Size = New System.Drawing.Size(100, 24)
        Me.cmdColList.TabIndex = 17
        Me.cmdColList.Text = "色リスト(&S)"
        Me.ToolTip1.SetToolTip(Me.cmdColList, "すべてのスタイルに規定の色を設定します。")
        Me.cmdColList.UseVisualStyleBackColor = True
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFont.Location = New System.Drawing.Point(504, 312)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(53, 14)
        Me.lblFont.TabIndex = 19
        Me.lblFont.Text = "Label11"
        Me.lblFont.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PopupMenuColList
        '
        Me.PopupMenuColList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuColList_Default, Me.PopupMenuColList_Export, Me.PopupMenuColList_Import})
        Me.PopupMenuColList.Name = "PopupMenuColList"
        Me.PopupMenuColList.Size = New System.Drawing.Size(162, 70)
        '
        'PopupMenuColList_Default
        '
        Me.PopupMenuColList_Default.Name = "PopupMenuColList_Default"
        Me.PopupMenuColList_Default.Size = New System.Drawing.Size(161, 22)
        Me.PopupMenuColList_Default.Text = "既定の色リスト(&D)"
        '
        'PopupMenuColList_Export
        '
        Me.PopupMenuColList_Export.Name = "PopupMenuColList_Export"
        Me.PopupMenuColList_Export.Size = New System.Drawing.Size(161, 22)
        Me.PopupMenuColList_Export.Text = "エクスポート(&E)..."
        '
        'PopupMenuColList_Import
        '
        Me.PopupMenuColList_Import.Name = "PopupMenuColList_Import"
        Me.PopupMenuColList_Import.Size = New System.Drawing.Size(161, 22)
        Me.PopupMenuColList_Import.Text = "インポート(&I)..."
        '
        'frmSeries
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(607, 518)
        Me.Controls.Add(Me.cmdColList)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdPop_1)
        Me.Controls.Add(Me.cmdPop_0)
        Me.Controls.Add(Me.cmdReverse)
        Me.Controls.Add(Me.cmdCopyDown)
        Me.Controls.Add(Me.cmdMoveDown)
        Me.Controls.Add(Me.cmdMoveUp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdPaste)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.lblNumPoints)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbSer)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSeries"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "系列スタイルの設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PopupMenuColList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSer As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents imcStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbPitch As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents imcMarker As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblMKSize As System.Windows.Forms.Label
    Friend WithEvents colMarkerFill As ColorButton
    Friend WithEvents lblMKFColor As System.Windows.Forms.Label
    Friend WithEvents colMarkerLine As ColorButton
    Friend WithEvents lblMKLColor As System.Windows.Forms.Label
    Friend WithEvents cmbMarkerWidth As System.Windows.Forms.ComboBox
    Friend WithEvents lblMKLWidth As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbErrorY As System.Windows.Forms.ComboBox
    Friend WithEvents lblErrorY As System.Windows.Forms.Label
    Friend WithEvents lblErrorLen As System.Windows.Forms.Label
    Friend WithEvents cmbErrorX As System.Windows.Forms.ComboBox
    Friend WithEvents lblErrorX As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblXOffset As System.Windows.Forms.Label
    Friend WithEvents lblNumPoints As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdPaste As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdMoveUp As System.Windows.Forms.Button
    Friend WithEvents cmdMoveDown As System.Windows.Forms.Button
    Friend WithEvents cmdCopyDown As System.Windows.Forms.Button
    Friend WithEvents cmdReverse As System.Windows.Forms.Button
    Friend WithEvents cmdPop_0 As System.Windows.Forms.Button
    Friend WithEvents cmdPop_1 As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtXOffset As MetafileComposer.XText
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkRemoveErrorBar As System.Windows.Forms.CheckBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents colEBLColor As ColorButton
    Friend WithEvents lblEBLColor As System.Windows.Forms.Label
    Friend WithEvents cmbEBLWidth As System.Windows.Forms.ComboBox
    Friend WithEvents lblEBLWidth As System.Windows.Forms.Label
    Friend WithEvents colLineColor As ColorButton
    Friend WithEvents cmbSize As MetafileComposer.SpinButton
    Friend WithEvents cmbErrorLen As MetafileComposer.SpinButton
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents cmdColList As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PopupMenuColList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuColList_Default As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuColList_Export As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuColList_Import As System.Windows.Forms.ToolStripMenuItem
End Class
