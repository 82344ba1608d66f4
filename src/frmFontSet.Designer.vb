<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmFontSet
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents cmdWindows As System.Windows.Forms.Button
	Public WithEvents cmdPostScript As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtSymbol As System.Windows.Forms.TextBox
	Public WithEvents txtCourierBoldItalic As System.Windows.Forms.TextBox
	Public WithEvents txtCourierBold As System.Windows.Forms.TextBox
	Public WithEvents txtCourierItalic As System.Windows.Forms.TextBox
	Public WithEvents txtCourier As System.Windows.Forms.TextBox
	Public WithEvents txtArialBoldItalic As System.Windows.Forms.TextBox
	Public WithEvents txtArialBold As System.Windows.Forms.TextBox
	Public WithEvents txtArialItalic As System.Windows.Forms.TextBox
	Public WithEvents txtArial As System.Windows.Forms.TextBox
	Public WithEvents txtTimesBoldItalic As System.Windows.Forms.TextBox
	Public WithEvents txtTimesBold As System.Windows.Forms.TextBox
	Public WithEvents txtTimesItalic As System.Windows.Forms.TextBox
	Public WithEvents txtTimesRoman As System.Windows.Forms.TextBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
	'変更するには、Windows フォーム デザイナを使用して行ってください。  コード エディタは使用しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdWindows = New System.Windows.Forms.Button
		Me.cmdPostScript = New System.Windows.Forms.Button
		Me.cmdSave = New System.Windows.Forms.Button
		Me.cmdOpen = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.txtSymbol = New System.Windows.Forms.TextBox
		Me.txtCourierBoldItalic = New System.Windows.Forms.TextBox
		Me.txtCourierBold = New System.Windows.Forms.TextBox
		Me.txtCourierItalic = New System.Windows.Forms.TextBox
		Me.txtCourier = New System.Windows.Forms.TextBox
		Me.txtArialBoldItalic = New System.Windows.Forms.TextBox
		Me.txtArialBold = New System.Windows.Forms.TextBox
		Me.txtArialItalic = New System.Windows.Forms.TextBox
		Me.txtArial = New System.Windows.Forms.TextBox
		Me.txtTimesBoldItalic = New System.Windows.Forms.TextBox
		Me.txtTimesBold = New System.Windows.Forms.TextBox
		Me.txtTimesItalic = New System.Windows.Forms.TextBox
		Me.txtTimesRoman = New System.Windows.Forms.TextBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.SuspendLayout()
		'
		'cmdWindows
		'
		Me.cmdWindows.BackColor = System.Drawing.SystemColors.Control
		Me.cmdWindows.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdWindows.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdWindows.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdWindows.Location = New System.Drawing.Point(8, 364)
		Me.cmdWindows.Name = "cmdWindows"
		Me.cmdWindows.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdWindows.Size = New System.Drawing.Size(197, 24)
		Me.cmdWindows.TabIndex = 27
		Me.cmdWindows.Text = "Windows用フォント"
		Me.ToolTip1.SetToolTip(Me.cmdWindows, "Windows PostScript用のﾃﾞﾌｫﾙﾄのﾌｫﾝﾄｾｯﾄを設定します。")
		Me.cmdWindows.UseVisualStyleBackColor = True
		'
		'cmdPostScript
		'
		Me.cmdPostScript.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPostScript.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPostScript.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdPostScript.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPostScript.Location = New System.Drawing.Point(8, 336)
		Me.cmdPostScript.Name = "cmdPostScript"
		Me.cmdPostScript.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPostScript.Size = New System.Drawing.Size(197, 24)
		Me.cmdPostScript.TabIndex = 26
		Me.cmdPostScript.Text = "PostScript Printer用フォント"
		Me.ToolTip1.SetToolTip(Me.cmdPostScript, "PostScriptﾌﾟﾘﾝﾀ用のﾃﾞﾌｫﾙﾄのﾌｫﾝﾄｾｯﾄを設定します。")
		Me.cmdPostScript.UseVisualStyleBackColor = True
		'
		'cmdSave
		'
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Location = New System.Drawing.Point(212, 364)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.Size = New System.Drawing.Size(100, 24)
		Me.cmdSave.TabIndex = 29
		Me.cmdSave.Text = "保存"
		Me.cmdSave.UseVisualStyleBackColor = True
		'
		'cmdOpen
		'
		Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpen.Location = New System.Drawing.Point(212, 336)
		Me.cmdOpen.Name = "cmdOpen"
		Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpen.Size = New System.Drawing.Size(100, 24)
		Me.cmdOpen.TabIndex = 28
		Me.cmdOpen.Text = "開く"
		Me.cmdOpen.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(316, 364)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.TabIndex = 31
		Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(316, 336)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.TabIndex = 30
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'txtSymbol
		'
		Me.txtSymbol.AcceptsReturn = True
		Me.txtSymbol.BackColor = System.Drawing.SystemColors.Window
		Me.txtSymbol.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSymbol.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSymbol.Location = New System.Drawing.Point(192, 308)
		Me.txtSymbol.MaxLength = 0
		Me.txtSymbol.Name = "txtSymbol"
		Me.txtSymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSymbol.Size = New System.Drawing.Size(225, 20)
		Me.txtSymbol.TabIndex = 25
		Me.txtSymbol.Text = "Symbol"
		'
		'txtCourierBoldItalic
		'
		Me.txtCourierBoldItalic.AcceptsReturn = True
		Me.txtCourierBoldItalic.BackColor = System.Drawing.SystemColors.Window
		Me.txtCourierBoldItalic.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCourierBoldItalic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCourierBoldItalic.Location = New System.Drawing.Point(192, 280)
		Me.txtCourierBoldItalic.MaxLength = 0
		Me.txtCourierBoldItalic.Name = "txtCourierBoldItalic"
		Me.txtCourierBoldItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCourierBoldItalic.Size = New System.Drawing.Size(225, 20)
		Me.txtCourierBoldItalic.TabIndex = 23
		Me.txtCourierBoldItalic.Text = "Courier-BoldOblique"
		'
		'txtCourierBold
		'
		Me.txtCourierBold.AcceptsReturn = True
		Me.txtCourierBold.BackColor = System.Drawing.SystemColors.Window
		Me.txtCourierBold.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCourierBold.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCourierBold.Location = New System.Drawing.Point(192, 256)
		Me.txtCourierBold.MaxLength = 0
		Me.txtCourierBold.Name = "txtCourierBold"
		Me.txtCourierBold.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCourierBold.Size = New System.Drawing.Size(225, 20)
		Me.txtCourierBold.TabIndex = 21
		Me.txtCourierBold.Text = "Courier-Bold"
		'
		'txtCourierItalic
		'
		Me.txtCourierItalic.AcceptsReturn = True
		Me.txtCourierItalic.BackColor = System.Drawing.SystemColors.Window
		Me.txtCourierItalic.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCourierItalic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCourierItalic.Location = New System.Drawing.Point(192, 232)
		Me.txtCourierItalic.MaxLength = 0
		Me.txtCourierItalic.Name = "txtCourierItalic"
		Me.txtCourierItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCourierItalic.Size = New System.Drawing.Size(225, 20)
		Me.txtCourierItalic.TabIndex = 19
		Me.txtCourierItalic.Text = "Courier-Oblique"
		'
		'txtCourier
		'
		Me.txtCourier.AcceptsReturn = True
		Me.txtCourier.BackColor = System.Drawing.SystemColors.Window
		Me.txtCourier.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCourier.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCourier.Location = New System.Drawing.Point(192, 208)
		Me.txtCourier.MaxLength = 0
		Me.txtCourier.Name = "txtCourier"
		Me.txtCourier.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCourier.Size = New System.Drawing.Size(225, 20)
		Me.txtCourier.TabIndex = 17
		Me.txtCourier.Text = "Courier"
		'
		'txtArialBoldItalic
		'
		Me.txtArialBoldItalic.AcceptsReturn = True
		Me.txtArialBoldItalic.BackColor = System.Drawing.SystemColors.Window
		Me.txtArialBoldItalic.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtArialBoldItalic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtArialBoldItalic.Location = New System.Drawing.Point(192, 180)
		Me.txtArialBoldItalic.MaxLength = 0
		Me.txtArialBoldItalic.Name = "txtArialBoldItalic"
		Me.txtArialBoldItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtArialBoldItalic.Size = New System.Drawing.Size(225, 20)
		Me.txtArialBoldItalic.TabIndex = 15
		Me.txtArialBoldItalic.Text = "Helvetica-BoldOblique"
		'
		'txtArialBold
		'
		Me.txtArialBold.AcceptsReturn = True
		Me.txtArialBold.BackColor = System.Drawing.SystemColors.Window
		Me.txtArialBold.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtArialBold.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtArialBold.Location = New System.Drawing.Point(192, 156)
		Me.txtArialBold.MaxLength = 0
		Me.txtArialBold.Name = "txtArialBold"
		Me.txtArialBold.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtArialBold.Size = New System.Drawing.Size(225, 20)
		Me.txtArialBold.TabIndex = 13
		Me.txtArialBold.Text = "Helvetica-Bold"
		'
		'txtArialItalic
		'
		Me.txtArialItalic.AcceptsReturn = True
		Me.txtArialItalic.BackColor = System.Drawing.SystemColors.Window
		Me.txtArialItalic.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtArialItalic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtArialItalic.Location = New System.Drawing.Point(192, 132)
		Me.txtArialItalic.MaxLength = 0
		Me.txtArialItalic.Name = "txtArialItalic"
		Me.txtArialItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtArialItalic.Size = New System.Drawing.Size(225, 20)
		Me.txtArialItalic.TabIndex = 11
		Me.txtArialItalic.Text = "Helvetica-Oblique"
		'
		'txtArial
		'
		Me.txtArial.AcceptsReturn = True
		Me.txtArial.BackColor = System.Drawing.SystemColors.Window
		Me.txtArial.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtArial.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtArial.Location = New System.Drawing.Point(192, 108)
		Me.txtArial.MaxLength = 0
		Me.txtArial.Name = "txtArial"
		Me.txtArial.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtArial.Size = New System.Drawing.Size(225, 20)
		Me.txtArial.TabIndex = 9
		Me.txtArial.Text = "Helvetica"
		'
		'txtTimesBoldItalic
		'
		Me.txtTimesBoldItalic.AcceptsReturn = True
		Me.txtTimesBoldItalic.BackColor = System.Drawing.SystemColors.Window
		Me.txtTimesBoldItalic.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTimesBoldItalic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTimesBoldItalic.Location = New System.Drawing.Point(192, 80)
		Me.txtTimesBoldItalic.MaxLength = 0
		Me.txtTimesBoldItalic.Name = "txtTimesBoldItalic"
		Me.txtTimesBoldItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTimesBoldItalic.Size = New System.Drawing.Size(225, 20)
		Me.txtTimesBoldItalic.TabIndex = 7
		Me.txtTimesBoldItalic.Text = "Times-BoldItalic"
		'
		'txtTimesBold
		'
		Me.txtTimesBold.AcceptsReturn = True
		Me.txtTimesBold.BackColor = System.Drawing.SystemColors.Window
		Me.txtTimesBold.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTimesBold.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTimesBold.Location = New System.Drawing.Point(192, 56)
		Me.txtTimesBold.MaxLength = 0
		Me.txtTimesBold.Name = "txtTimesBold"
		Me.txtTimesBold.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTimesBold.Size = New System.Drawing.Size(225, 20)
		Me.txtTimesBold.TabIndex = 5
		Me.txtTimesBold.Text = "Times-Bold"
		'
		'txtTimesItalic
		'
		Me.txtTimesItalic.AcceptsReturn = True
		Me.txtTimesItalic.BackColor = System.Drawing.SystemColors.Window
		Me.txtTimesItalic.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTimesItalic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTimesItalic.Location = New System.Drawing.Point(192, 32)
		Me.txtTimesItalic.MaxLength = 0
		Me.txtTimesItalic.Name = "txtTimesItalic"
		Me.txtTimesItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTimesItalic.Size = New System.Drawing.Size(225, 20)
		Me.txtTimesItalic.TabIndex = 3
		Me.txtTimesItalic.Text = "Times-Italic"
		'
		'txtTimesRoman
		'
		Me.txtTimesRoman.AcceptsReturn = True
		Me.txtTimesRoman.BackColor = System.Drawing.SystemColors.Window
		Me.txtTimesRoman.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTimesRoman.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTimesRoman.Location = New System.Drawing.Point(192, 8)
		Me.txtTimesRoman.MaxLength = 0
		Me.txtTimesRoman.Name = "txtTimesRoman"
		Me.txtTimesRoman.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTimesRoman.Size = New System.Drawing.Size(225, 20)
		Me.txtTimesRoman.TabIndex = 1
		Me.txtTimesRoman.Text = "Times-Roman"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(8, 312)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(50, 13)
		Me.Label13.TabIndex = 24
		Me.Label13.Text = "Symbol:"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.Font = New System.Drawing.Font("Courier New", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(8, 284)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(168, 16)
		Me.Label12.TabIndex = 22
		Me.Label12.Text = "Courier, BoldItalic:"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(8, 260)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(144, 16)
		Me.Label11.TabIndex = 20
		Me.Label11.Text = "Courier New, Bold"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(8, 236)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(168, 17)
		Me.Label10.TabIndex = 18
		Me.Label10.Text = "Courier New, Italic:"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(8, 212)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(104, 16)
		Me.Label9.TabIndex = 16
		Me.Label9.Text = "Courier New:"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(8, 184)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(108, 16)
		Me.Label8.TabIndex = 14
		Me.Label8.Text = "Arial, BoldItalic:"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(8, 160)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(79, 16)
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "Arial, Bold:"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(8, 136)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(74, 16)
		Me.Label6.TabIndex = 10
		Me.Label6.Text = "Arial, Italic:"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(8, 112)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(38, 16)
		Me.Label5.TabIndex = 8
		Me.Label5.Text = "Arial:"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Times New Roman", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 84)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(178, 16)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "Times New Roman, BoldItalic:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(8, 60)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(143, 15)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Times New Roman, Bold:"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 36)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(145, 15)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Times New Roman, Italic:"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(109, 15)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Times New Roman:"
		'
		'OpenFileDialog1
		'
		Me.OpenFileDialog1.FileName = "OpenFileDialog1"
		'
		'frmFontSet
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(427, 396)
		Me.Controls.Add(Me.cmdSave)
		Me.Controls.Add(Me.cmdOpen)
		Me.Controls.Add(Me.cmdWindows)
		Me.Controls.Add(Me.cmdPostScript)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.txtSymbol)
		Me.Controls.Add(Me.txtCourierBoldItalic)
		Me.Controls.Add(Me.txtCourierBold)
		Me.Controls.Add(Me.txtCourierItalic)
		Me.Controls.Add(Me.txtCourier)
		Me.Controls.Add(Me.txtArialBoldItalic)
		Me.Controls.Add(Me.txtArialBold)
		Me.Controls.Add(Me.txtArialItalic)
		Me.Controls.Add(Me.txtArial)
		Me.Controls.Add(Me.txtTimesBoldItalic)
		Me.Controls.Add(Me.txtTimesBold)
		Me.Controls.Add(Me.txtTimesItalic)
		Me.Controls.Add(Me.txtTimesRoman)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(233, 277)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFontSet"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "フォントセットの設定"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
#End Region
End Class
