<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDrawPlot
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDrawPlot))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLimX2 = New MetafileComposer.XCombo()
        Me.txtLimX1 = New MetafileComposer.XCombo()
        Me.chkLogX = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtLimY2 = New MetafileComposer.XCombo()
        Me.txtLimY1 = New MetafileComposer.XCombo()
        Me.chkLogY = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdWizard = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdCommand = New System.Windows.Forms.Button()
        Me.MenuCommand = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPolyline = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLineC = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuVLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLTRBBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCircle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLTRBCircle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRhombus = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLTRBRhombus = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPlus = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLTRBPlus = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCross = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLTRBCross = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuText = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMarker = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuLineWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLineColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLineStyle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuFillColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFillStyle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuLet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuWizard = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuForestPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuXYPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCirclePlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCircle2Plot = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStackPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdStr = New System.Windows.Forms.Button()
        Me.cmdConv = New System.Windows.Forms.Button()
        Me.cmdStyle = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optYPos3 = New System.Windows.Forms.RadioButton()
        Me.optYPos2 = New System.Windows.Forms.RadioButton()
        Me.optYPos1 = New System.Windows.Forms.RadioButton()
        Me.chkIsotropic = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pnlF2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlCellInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.XSheet1 = New MetafileComposer.XSheet()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.MenuCommand.SuspendLayout()
        Me.MenuWizard.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLimX2)
        Me.GroupBox1.Controls.Add(Me.txtLimX1)
        Me.GroupBox1.Controls.Add(Me.chkLogX)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 288)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(188, 96)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "X軸:"
        '
        'txtLimX2
        '
        Me.txtLimX2.DisableAutoSelect = False
        Me.txtLimX2.DisableF2Edit = False
        Me.txtLimX2.FormattingEnabled = True
        Me.txtLimX2.HandleReturn = False
        Me.txtLimX2.Location = New System.Drawing.Point(60, 44)
        Me.txtLimX2.Name = "txtLimX2"
        Me.txtLimX2.Size = New System.Drawing.Size(120, 21)
        Me.txtLimX2.TabIndex = 3
        Me.txtLimX2.Text = "100"
        '
        'txtLimX1
        '
        Me.txtLimX1.DisableAutoSelect = False
        Me.txtLimX1.DisableF2Edit = False
        Me.txtLimX1.FormattingEnabled = True
        Me.txtLimX1.HandleReturn = False
        Me.txtLimX1.Location = New System.Drawing.Point(60, 19)
        Me.txtLimX1.Name = "txtLimX1"
        Me.txtLimX1.Size = New System.Drawing.Size(120, 21)
        Me.txtLimX1.TabIndex = 1
        Me.txtLimX1.Text = "0"
        '
        'chkLogX
        '
        Me.chkLogX.AutoSize = True
        Me.chkLogX.Location = New System.Drawing.Point(60, 71)
        Me.chkLogX.Name = "chkLogX"
        Me.chkLogX.Size = New System.Drawing.Size(86, 17)
        Me.chkLogX.TabIndex = 4
        Me.chkLogX.Text = "対数目盛り"
        Me.chkLogX.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "最大値:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "最小値:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtLimY2)
        Me.GroupBox2.Controls.Add(Me.txtLimY1)
        Me.GroupBox2.Controls.Add(Me.chkLogY)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(208, 288)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(188, 96)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Y軸:"
        '
        'txtLimY2
        '
        Me.txtLimY2.DisableAutoSelect = False
        Me.txtLimY2.DisableF2Edit = False
        Me.txtLimY2.FormattingEnabled = True
        Me.txtLimY2.HandleReturn = False
        Me.txtLimY2.Location = New System.Drawing.Point(60, 44)
        Me.txtLimY2.Name = "txtLimY2"
        Me.txtLimY2.Size = New System.Drawing.Size(120, 21)
        Me.txtLimY2.TabIndex = 3
        Me.txtLimY2.Text = "100"
        '
        'txtLimY1
        '
        Me.txtLimY1.DisableAutoSelect = False
        Me.txtLimY1.DisableF2Edit = False
        Me.txtLimY1.FormattingEnabled = True
        Me.txtLimY1.HandleReturn = False
        Me.txtLimY1.Location = New System.Drawing.Point(60, 19)
        Me.txtLimY1.Name = "txtLimY1"
        Me.txtLimY1.Size = New System.Drawing.Size(120, 21)
        Me.txtLimY1.TabIndex = 1
        Me.txtLimY1.Text = "0"
        '
        'chkLogY
        '
        Me.chkLogY.AutoSize = True
        Me.chkLogY.Location = New System.Drawing.Point(60, 71)
        Me.chkLogY.Name = "chkLogY"
        Me.chkLogY.Size = New System.Drawing.Size(86, 17)
        Me.chkLogY.TabIndex = 4
        Me.chkLogY.Text = "対数目盛り"
        Me.chkLogY.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "最大値:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "最小値:"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(547, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 24)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(546, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(547, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(112, 24)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdWizard
        '
        Me.cmdWizard.Location = New System.Drawing.Point(546, 216)
        Me.cmdWizard.Name = "cmdWizard"
        Me.cmdWizard.Size = New System.Drawing.Size(112, 24)
        Me.cmdWizard.TabIndex = 10
        Me.cmdWizard.Text = "ウィザード"
        Me.cmdWizard.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(547, 86)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(112, 24)
        Me.cmdClear.TabIndex = 6
        Me.cmdClear.Text = "クリア"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdCommand
        '
        Me.cmdCommand.Location = New System.Drawing.Point(547, 112)
        Me.cmdCommand.Name = "cmdCommand"
        Me.cmdCommand.Size = New System.Drawing.Size(112, 24)
        Me.cmdCommand.TabIndex = 7
        Me.cmdCommand.Text = "コマンド"
        Me.cmdCommand.UseVisualStyleBackColor = True
        '
        'MenuCommand
        '
        Me.MenuCommand.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuLine, Me.MenuPolyline, Me.MenuLineC, Me.MenuHLine, Me.MenuVLine, Me.MenuBox, Me.MenuLTRBBox, Me.MenuCircle, Me.MenuLTRBCircle, Me.MenuRhombus, Me.MenuLTRBRhombus, Me.MenuPlus, Me.MenuLTRBPlus, Me.MenuCross, Me.MenuLTRBCross, Me.MenuText, Me.MenuMarker, Me.ToolStripSeparator1, Me.MenuLineWidth, Me.MenuLineColor, Me.MenuLineStyle, Me.ToolStripSeparator2, Me.MenuFillColor, Me.MenuFillStyle, Me.ToolStripSeparator3, Me.MenuLet})
        Me.MenuCommand.Name = "MenuCommand"
        Me.MenuCommand.Size = New System.Drawing.Size(189, 528)
        '
        'MenuLine
        '
        Me.MenuLine.Name = "MenuLine"
        Me.MenuLine.Size = New System.Drawing.Size(188, 22)
        Me.MenuLine.Text = "LINE (直線)"
        '
        'MenuPolyline
        '
        Me.MenuPolyline.Name = "MenuPolyline"
        Me.MenuPolyline.Size = New System.Drawing.Size(188, 22)
        Me.MenuPolyline.Text = "POLYLINE (折れ線)"
        '
        'MenuLineC
        '
        Me.MenuLineC.Name = "MenuLineC"
        Me.MenuLineC.Size = New System.Drawing.Size(188, 22)
        Me.MenuLineC.Text = "POLYGON (閉鎖図形)"
        '
        'MenuHLine
        '
        Me.MenuHLine.Name = "MenuHLine"
        Me.MenuHLine.Size = New System.Drawing.Size(188, 22)
        Me.MenuHLine.Text = "HLINE (水平な直線)"
        '
        'MenuVLine
        '
        Me.MenuVLine.Name = "MenuVLine"
        Me.MenuVLine.Size = New System.Drawing.Size(188, 22)
        Me.MenuVLine.Text = "VLINE (垂直な直線)"
        '
        'MenuBox
        '
        Me.MenuBox.Name = "MenuBox"
        Me.MenuBox.Size = New System.Drawing.Size(188, 22)
        Me.MenuBox.Text = "BOX (四角形)"
        '
        'MenuLTRBBox
        '
        Me.MenuLTRBBox.Name = "MenuLTRBBox"
        Me.MenuLTRBBox.Size = New System.Drawing.Size(188, 22)
        Me.MenuLTRBBox.Text = "LTRB_BOX"
        '
        'MenuCircle
        '
        Me.MenuCircle.Name = "MenuCircle"
        Me.MenuCircle.Size = New System.Drawing.Size(188, 22)
        Me.MenuCircle.Text = "CIRCLE (円または楕円)"
        '
        'MenuLTRBCircle
        '
        Me.MenuLTRBCircle.Name = "MenuLTRBCircle"
        Me.MenuLTRBCircle.Size = New System.Drawing.Size(188, 22)
        Me.MenuLTRBCircle.Text = "LTRB_CIRCLE"
        '
        'MenuRhombus
        '
        Me.MenuRhombus.Name = "MenuRhombus"
        Me.MenuRhombus.Size = New System.Drawing.Size(188, 22)
        Me.MenuRhombus.Text = "RHOMBUS (ひし形)"
        '
        'MenuLTRBRhombus
        '
        Me.MenuLTRBRhombus.Name = "MenuLTRBRhombus"
        Me.MenuLTRBRhombus.Size = New System.Drawing.Size(188, 22)
        Me.MenuLTRBRhombus.Text = "LTRB_RHOMBUS"
        '
        'MenuPlus
        '
        Me.MenuPlus.Name = "MenuPlus"
        Me.MenuPlus.Size = New System.Drawing.Size(188, 22)
        Me.MenuPlus.Text = "PLUS (＋記号)"
        '
        'MenuLTRBPlus
        '
        Me.MenuLTRBPlus.Name = "MenuLTRBPlus"
        Me.MenuLTRBPlus.Size = New System.Drawing.Size(188, 22)
        Me.MenuLTRBPlus.Text = "LTRB_PLUS"
        '
        'MenuCross
        '
        Me.MenuCross.Name = "MenuCross"
        Me.MenuCross.Size = New System.Drawing.Size(188, 22)
        Me.MenuCross.Text = "CROSS (×記号)"
        '
        'MenuLTRBCross
        '
        Me.MenuLTRBCross.Name = "MenuLTRBCross"
        Me.MenuLTRBCross.Size = New System.Drawing.Size(188, 22)
        Me.MenuLTRBCross.Text = "LTRB_CROSS"
        '
        'MenuText
        '
        Me.MenuText.Name = "MenuText"
        Me.MenuText.Size = New System.Drawing.Size(188, 22)
        Me.MenuText.Text = "TEXT (文字列)"
        '
        'MenuMarker
        '
        Me.MenuMarker.Name = "MenuMarker"
        Me.MenuMarker.Size = New System.Drawing.Size(188, 22)
        Me.MenuMarker.Text = "MARKER (頂点図形)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        'MenuLineWidth
        '
        Me.MenuLineWidth.Name = "MenuLineWidth"
        Me.MenuLineWidth.Size = New System.Drawing.Size(188, 22)
        Me.MenuLineWidth.Text = "線の太さを設定"
        '
        'MenuLineColor
        '
        Me.MenuLineColor.Name = "MenuLineColor"
        Me.MenuLineColor.Size = New System.Drawing.Size(188, 22)
        Me.MenuLineColor.Text = "線の色を設定"
        '
        'MenuLineStyle
        '
        Me.MenuLineStyle.Name = "MenuLineStyle"
        Me.MenuLineStyle.Size = New System.Drawing.Size(188, 22)
        Me.MenuLineStyle.Text = "線の種類を設定"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(185, 6)
        '
        'MenuFillColor
        '
        Me.MenuFillColor.Name = "MenuFillColor"
        Me.MenuFillColor.Size = New System.Drawing.Size(188, 22)
        Me.MenuFillColor.Text = "塗りつぶしの色を設定"
        '
        'MenuFillStyle
        '
        Me.MenuFillStyle.Name = "MenuFillStyle"
        Me.MenuFillStyle.Size = New System.Drawing.Size(188, 22)
        Me.MenuFillStyle.Text = "塗りつぶしの種類を設定"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(185, 6)
        '
        'MenuLet
        '
        Me.MenuLet.Name = "MenuLet"
        Me.MenuLet.Size = New System.Drawing.Size(188, 22)
        Me.MenuLet.Text = "LET (変数に値を設定)"
        '
        'MenuWizard
        '
        Me.MenuWizard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuForestPlot, Me.MenuXYPlot, Me.MenuCirclePlot, Me.MenuCircle2Plot, Me.MenuStackPlot})
        Me.MenuWizard.Name = "MenuWizard"
        Me.MenuWizard.Size = New System.Drawing.Size(180, 114)
        '
        'MenuForestPlot
        '
        Me.MenuForestPlot.Name = "MenuForestPlot"
        Me.MenuForestPlot.Size = New System.Drawing.Size(179, 22)
        Me.MenuForestPlot.Text = "フォレストプロット"
        '
        'MenuXYPlot
        '
        Me.MenuXYPlot.Name = "MenuXYPlot"
        Me.MenuXYPlot.Size = New System.Drawing.Size(179, 22)
        Me.MenuXYPlot.Text = "XY座標の平均と誤差"
        '
        'MenuCirclePlot
        '
        Me.MenuCirclePlot.Name = "MenuCirclePlot"
        Me.MenuCirclePlot.Size = New System.Drawing.Size(179, 22)
        Me.MenuCirclePlot.Text = "円グラフ"
        '
        'MenuCircle2Plot
        '
        Me.MenuCircle2Plot.Name = "MenuCircle2Plot"
        Me.MenuCircle2Plot.Size = New System.Drawing.Size(179, 22)
        Me.MenuCircle2Plot.Text = "穴あき円グラフ"
        '
        'MenuStackPlot
        '
        Me.MenuStackPlot.Name = "MenuStackPlot"
        Me.MenuStackPlot.Size = New System.Drawing.Size(179, 22)
        Me.MenuStackPlot.Text = "積み上げ棒グラフ"
        '
        'cmdStr
        '
        Me.cmdStr.Location = New System.Drawing.Point(547, 164)
        Me.cmdStr.Name = "cmdStr"
        Me.cmdStr.Size = New System.Drawing.Size(112, 24)
        Me.cmdStr.TabIndex = 9
        Me.cmdStr.Text = "テキスト編集..."
        Me.ToolTip1.SetToolTip(Me.cmdStr, "セル内容を文字列として編集します。")
        Me.cmdStr.UseVisualStyleBackColor = True
        '
        'cmdConv
        '
        Me.cmdConv.Location = New System.Drawing.Point(547, 138)
        Me.cmdConv.Name = "cmdConv"
        Me.cmdConv.Size = New System.Drawing.Size(112, 24)
        Me.cmdConv.TabIndex = 8
        Me.cmdConv.Text = "値の変換..."
        Me.ToolTip1.SetToolTip(Me.cmdConv, "セルの値に関数などの変換式を適用します。")
        Me.cmdConv.UseVisualStyleBackColor = True
        '
        'cmdStyle
        '
        Me.cmdStyle.Location = New System.Drawing.Point(547, 190)
        Me.cmdStyle.Name = "cmdStyle"
        Me.cmdStyle.Size = New System.Drawing.Size(112, 24)
        Me.cmdStyle.TabIndex = 9
        Me.cmdStyle.Text = "スタイルの設定..."
        Me.ToolTip1.SetToolTip(Me.cmdStyle, "折れ線のスタイルを設定します。")
        Me.cmdStyle.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optYPos3)
        Me.GroupBox3.Controls.Add(Me.optYPos2)
        Me.GroupBox3.Controls.Add(Me.optYPos1)
        Me.GroupBox3.Controls.Add(Me.chkIsotropic)
        Me.GroupBox3.Location = New System.Drawing.Point(404, 288)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(188, 96)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "描画エリア:"
        '
        'optYPos3
        '
        Me.optYPos3.AutoSize = True
        Me.optYPos3.Enabled = False
        Me.optYPos3.Location = New System.Drawing.Point(124, 56)
        Me.optYPos3.Name = "optYPos3"
        Me.optYPos3.Size = New System.Drawing.Size(38, 17)
        Me.optYPos3.TabIndex = 3
        Me.optYPos3.Text = "下"
        Me.optYPos3.UseVisualStyleBackColor = True
        '
        'optYPos2
        '
        Me.optYPos2.AutoSize = True
        Me.optYPos2.Checked = True
        Me.optYPos2.Enabled = False
        Me.optYPos2.Location = New System.Drawing.Point(68, 56)
        Me.optYPos2.Name = "optYPos2"
        Me.optYPos2.Size = New System.Drawing.Size(51, 17)
        Me.optYPos2.TabIndex = 2
        Me.optYPos2.TabStop = True
        Me.optYPos2.Text = "中央"
        Me.optYPos2.UseVisualStyleBackColor = True
        '
        'optYPos1
        '
        Me.optYPos1.AutoSize = True
        Me.optYPos1.Enabled = False
        Me.optYPos1.Location = New System.Drawing.Point(24, 56)
        Me.optYPos1.Name = "optYPos1"
        Me.optYPos1.Size = New System.Drawing.Size(38, 17)
        Me.optYPos1.TabIndex = 1
        Me.optYPos1.Text = "上"
        Me.optYPos1.UseVisualStyleBackColor = True
        '
        'chkIsotropic
        '
        Me.chkIsotropic.AutoSize = True
        Me.chkIsotropic.Location = New System.Drawing.Point(16, 28)
        Me.chkIsotropic.Name = "chkIsotropic"
        Me.chkIsotropic.Size = New System.Drawing.Size(154, 17)
        Me.chkIsotropic.TabIndex = 0
        Me.chkIsotropic.Text = "横幅を基準に正方に描く"
        Me.chkIsotropic.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pnlF2, Me.pnlCellInfo})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 388)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(670, 24)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pnlF2
        '
        Me.pnlF2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlF2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlF2.Name = "pnlF2"
        Me.pnlF2.Size = New System.Drawing.Size(82, 19)
        Me.pnlF2.Text = "F2-セルの編集"
        '
        'pnlCellInfo
        '
        Me.pnlCellInfo.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.pnlCellInfo.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.pnlCellInfo.Name = "pnlCellInfo"
        Me.pnlCellInfo.Size = New System.Drawing.Size(32, 19)
        Me.pnlCellInfo.Text = "info"
        Me.pnlCellInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'XSheet1
        '
        Me.XSheet1.AutoExpand = False
        Me.XSheet1.BackColor = System.Drawing.Color.White
        Me.XSheet1.CellFormat = Nothing
        Me.XSheet1.CellHeight = 19
        Me.XSheet1.CellWidth = 100
        Me.XSheet1.ColCount = 10
        Me.XSheet1.Cursor = System.Windows.Forms.Cursors.Default
        Me.XSheet1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!)
        Me.XSheet1.ForeColor = System.Drawing.Color.Black
        Me.XSheet1.IndexWidth = 38
        Me.XSheet1.Location = New System.Drawing.Point(14, 13)
        Me.XSheet1.MousePointer = System.Windows.Forms.Cursors.Default
        Me.XSheet1.Name = "XSheet1"
        Me.XSheet1.RowCount = 10
        Me.XSheet1.SelAlign = 0
        Me.XSheet1.SelBold = False
        Me.XSheet1.SelColor = ""
        Me.XSheet1.SelFormat = ""
        Me.XSheet1.SelItalic = False
        Me.XSheet1.Size = New System.Drawing.Size(498, 260)
        Me.XSheet1.TabIndex = 0
        Me.XSheet1.TableMode = False
        Me.XSheet1.TextMode = True
        Me.XSheet1.UseColColor = False
        Me.XSheet1.Value = Nothing
        '
        'frmDrawPlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 412)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdStyle)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cmdConv)
        Me.Controls.Add(Me.cmdStr)
        Me.Controls.Add(Me.cmdCommand)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdWizard)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.XSheet1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDrawPlot"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "コマンドプロット"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.MenuCommand.ResumeLayout(False)
        Me.MenuWizard.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents XSheet1 As MetafileComposer.XSheet
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdWizard As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdCommand As System.Windows.Forms.Button
    Friend WithEvents MenuCommand As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLineC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBox As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLTRBBox As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCircle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLTRBCircle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRhombus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLTRBRhombus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPlus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLTRBPlus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCross As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLTRBCross As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuLineWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLineColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLineStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFillColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFillStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWizard As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuForestPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuPolyline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuLet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdStr As System.Windows.Forms.Button
    Friend WithEvents cmdConv As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optYPos3 As System.Windows.Forms.RadioButton
    Friend WithEvents optYPos2 As System.Windows.Forms.RadioButton
    Friend WithEvents optYPos1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkIsotropic As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents pnlCellInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlF2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtLimX2 As MetafileComposer.XCombo
    Friend WithEvents txtLimX1 As MetafileComposer.XCombo
    Friend WithEvents txtLimY2 As MetafileComposer.XCombo
    Friend WithEvents txtLimY1 As MetafileComposer.XCombo
    Friend WithEvents MenuXYPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCirclePlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStackPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCircle2Plot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMarker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdStyle As Button
End Class
