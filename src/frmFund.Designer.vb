Partial Class frmFund
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFund))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.lblRoundRadius = New System.Windows.Forms.Label()
        Me.chkSWBorder = New System.Windows.Forms.CheckBox()
        Me.chkInvisible = New System.Windows.Forms.CheckBox()
        Me.chkNormal = New System.Windows.Forms.CheckBox()
        Me.GroupGVAlign = New System.Windows.Forms.GroupBox()
        Me.optGVAlignBottom = New System.Windows.Forms.RadioButton()
        Me.optGVAlignMiddle = New System.Windows.Forms.RadioButton()
        Me.optGVAlignTop = New System.Windows.Forms.RadioButton()
        Me.lblFontNameSize = New System.Windows.Forms.Label()
        Me.txtCaption1 = New System.Windows.Forms.TextBox()
        Me.PopupMenuEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuEdit_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuEdit_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuEdit_CopyText = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_PasteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuEdit_SelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optTHAlignLeft = New System.Windows.Forms.RadioButton()
        Me.optTHAlignBoth = New System.Windows.Forms.RadioButton()
        Me.optTHAlignRight = New System.Windows.Forms.RadioButton()
        Me.optTHAlignCenter = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optTVAlignBottom = New System.Windows.Forms.RadioButton()
        Me.optTVAlignCenter = New System.Windows.Forms.RadioButton()
        Me.optTVAlignTop = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbBreakHeight = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkParNextLine = New System.Windows.Forms.CheckBox()
        Me.optWrap_AutoSize = New System.Windows.Forms.RadioButton()
        Me.optWrap_Fold = New System.Windows.Forms.RadioButton()
        Me.optWrap_NoFold = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdPicture = New System.Windows.Forms.Button()
        Me.cmdFont = New System.Windows.Forms.Button()
        Me.cmdCode = New System.Windows.Forms.Button()
        Me.cmdTag = New System.Windows.Forms.Button()
        Me.cmdLong = New System.Windows.Forms.Button()
        Me.cmdCalc = New System.Windows.Forms.Button()
        Me.cmdOpenWindow = New System.Windows.Forms.Button()
        Me.lblPicInfo = New System.Windows.Forms.Label()
        Me.txtCaption2 = New System.Windows.Forms.TextBox()
        Me.cmdEscapement = New System.Windows.Forms.Button()
        Me.PopupMenuFont = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuFont_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuFont_90 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuFont_180 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuFont_270 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuCode_Times = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode_Arial = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode_Courier = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode_Tahoma = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode_Symbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode_Current = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuCode_User = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlCode = New System.Windows.Forms.Panel()
        Me.cmdCodeNext = New System.Windows.Forms.Button()
        Me.cmdCodePrev = New System.Windows.Forms.Button()
        Me.cmdUnicode = New System.Windows.Forms.Button()
        Me.cmdCodeClose = New System.Windows.Forms.Button()
        Me.PopupMenuTag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuTag_Format1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Sup = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_SupEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Sub = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_SubEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Bold = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_BoldEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Italic = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_ItalicEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Under = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_UnderEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Strike = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_StrikeEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Big = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_BigEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Small = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_SmallEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FSizeEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FWidthEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Format2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Tab = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Br = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Pos = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Cur = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_OvWrt = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Push = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Pop = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Get = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Line = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Mov = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_RTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_CTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_LText = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_RText = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_CText = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Indent = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Bullet = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Number = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Frac = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Par = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Def = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Calc = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FormatTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Font = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_MSMincho = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_MSGothic = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_MSPMincho = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_MSPGothic = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Times = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Arial = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Courier = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Tahoma = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Symbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Meiryo = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FontUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FontEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Color = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Red = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Green = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Blue = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Yellow = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Gray = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Black = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_White = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Cyan = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Magenta = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_LGreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_LGray = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_DGray = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_ColorTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_ColorEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Other = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Lt = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Gt = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Dot = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Page = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_MaxPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_PrintPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Date = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Time = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_FileName = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Figure = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_PasteX = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuTag_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteX1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPicture = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuLoadPic = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRestoreFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPicCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteEMF = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteBMP = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuToPNG = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuBitmapConvert = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSizePercent = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPictureFill = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkImmediate = New System.Windows.Forms.CheckBox()
        Me.cmbRadius = New System.Windows.Forms.ComboBox()
        Me.txtExtra = New MetafileComposer.SpinButton()
        Me.txtBaseline = New MetafileComposer.SpinButton()
        Me.txtEscapement = New MetafileComposer.SpinButton()
        Me.txtRoundRadius = New MetafileComposer.SpinButton()
        Me.GroupGVAlign.SuspendLayout()
        Me.PopupMenuEdit.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.PopupMenuFont.SuspendLayout()
        Me.PopupMenuCode.SuspendLayout()
        Me.pnlCode.SuspendLayout()
        Me.PopupMenuTag.SuspendLayout()
        Me.PopupMenuPicture.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "図形の種類(&G):"
        '
        'ComboBox1
        '
        Me.ComboBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.IntegralHeight = False
        Me.ComboBox1.Items.AddRange(New Object() {"四角形", "円と楕円", "角の丸い四角形", "上三角形", "下三角形", "左三角形", "右三角形", "ひし形", "×記号", "＋記号", "文字列のみ", "領域指定", "他ページの表示", "二重丸", "丸と×記号", "丸と＋記号", "二重四角", "四角と×記号", "四角と＋記号", "四角形とひし形", "外接円と外接楕円"})
        Me.ComboBox1.Location = New System.Drawing.Point(108, 8)
        Me.ComboBox1.MaxDropDownItems = 12
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(157, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'lblRoundRadius
        '
        Me.lblRoundRadius.AutoSize = True
        Me.lblRoundRadius.Location = New System.Drawing.Point(48, 36)
        Me.lblRoundRadius.Name = "lblRoundRadius"
        Me.lblRoundRadius.Size = New System.Drawing.Size(53, 13)
        Me.lblRoundRadius.TabIndex = 2
        Me.lblRoundRadius.Text = "角の丸さ"
        '
        'chkSWBorder
        '
        Me.chkSWBorder.AutoSize = True
        Me.chkSWBorder.Location = New System.Drawing.Point(12, 60)
        Me.chkSWBorder.Name = "chkSWBorder"
        Me.chkSWBorder.Size = New System.Drawing.Size(190, 17)
        Me.chkSWBorder.TabIndex = 4
        Me.chkSWBorder.Text = "輪郭線に拡張スタイルを許す(&U)"
        Me.ToolTip1.SetToolTip(Me.chkSWBorder, "輪郭線を描くときに拡張スタイルを有効にします。")
        Me.chkSWBorder.UseVisualStyleBackColor = True
        '
        'chkInvisible
        '
        Me.chkInvisible.AutoSize = True
        Me.chkInvisible.Location = New System.Drawing.Point(12, 80)
        Me.chkInvisible.Name = "chkInvisible"
        Me.chkInvisible.Size = New System.Drawing.Size(150, 17)
        Me.chkInvisible.TabIndex = 5
        Me.chkInvisible.Text = "この図形を出力しない(&I)"
        Me.ToolTip1.SetToolTip(Me.chkInvisible, "この図形をファイル出力および印刷から除外します。")
        Me.chkInvisible.UseVisualStyleBackColor = True
        '
        'chkNormal
        '
        Me.chkNormal.AutoSize = True
        Me.chkNormal.Location = New System.Drawing.Point(12, 100)
        Me.chkNormal.Name = "chkNormal"
        Me.chkNormal.Size = New System.Drawing.Size(213, 17)
        Me.chkNormal.TabIndex = 6
        Me.chkNormal.Text = "横幅を基準に正方な図形を表示(&N)"
        Me.ToolTip1.SetToolTip(Me.chkNormal, "図形の縦横比を1:1に保ちます。")
        Me.chkNormal.UseVisualStyleBackColor = True
        '
        'GroupGVAlign
        '
        Me.GroupGVAlign.Controls.Add(Me.optGVAlignBottom)
        Me.GroupGVAlign.Controls.Add(Me.optGVAlignMiddle)
        Me.GroupGVAlign.Controls.Add(Me.optGVAlignTop)
        Me.GroupGVAlign.Location = New System.Drawing.Point(12, 124)
        Me.GroupGVAlign.Name = "GroupGVAlign"
        Me.GroupGVAlign.Size = New System.Drawing.Size(121, 51)
        Me.GroupGVAlign.TabIndex = 7
        Me.GroupGVAlign.TabStop = False
        Me.GroupGVAlign.Text = "図形の縦配置(&M):"
        '
        'optGVAlignBottom
        '
        Me.optGVAlignBottom.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGVAlignBottom.Location = New System.Drawing.Point(80, 16)
        Me.optGVAlignBottom.Name = "optGVAlignBottom"
        Me.optGVAlignBottom.Size = New System.Drawing.Size(29, 29)
        Me.optGVAlignBottom.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.optGVAlignBottom, "下揃え")
        Me.optGVAlignBottom.UseVisualStyleBackColor = True
        '
        'optGVAlignMiddle
        '
        Me.optGVAlignMiddle.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGVAlignMiddle.Location = New System.Drawing.Point(44, 16)
        Me.optGVAlignMiddle.Name = "optGVAlignMiddle"
        Me.optGVAlignMiddle.Size = New System.Drawing.Size(29, 29)
        Me.optGVAlignMiddle.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.optGVAlignMiddle, "縦中央揃え")
        Me.optGVAlignMiddle.UseVisualStyleBackColor = True
        '
        'optGVAlignTop
        '
        Me.optGVAlignTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.optGVAlignTop.Location = New System.Drawing.Point(8, 16)
        Me.optGVAlignTop.Name = "optGVAlignTop"
        Me.optGVAlignTop.Size = New System.Drawing.Size(29, 29)
        Me.optGVAlignTop.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.optGVAlignTop, "上揃え")
        Me.optGVAlignTop.UseVisualStyleBackColor = True
        '
        'lblFontNameSize
        '
        Me.lblFontNameSize.AutoSize = True
        Me.lblFontNameSize.Location = New System.Drawing.Point(12, 188)
        Me.lblFontNameSize.Name = "lblFontNameSize"
        Me.lblFontNameSize.Size = New System.Drawing.Size(92, 13)
        Me.lblFontNameSize.TabIndex = 9
        Me.lblFontNameSize.Text = "表示文字列(&C):"
        '
        'txtCaption1
        '
        Me.txtCaption1.ContextMenuStrip = Me.PopupMenuEdit
        Me.txtCaption1.HideSelection = False
        Me.txtCaption1.Location = New System.Drawing.Point(11, 206)
        Me.txtCaption1.Name = "txtCaption1"
        Me.txtCaption1.Size = New System.Drawing.Size(254, 20)
        Me.txtCaption1.TabIndex = 10
        '
        'PopupMenuEdit
        '
        Me.PopupMenuEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuEdit_Undo, Me.ToolStripSeparator3, Me.PopupMenuEdit_Cut, Me.PopupMenuEdit_Copy, Me.PopupMenuEdit_Paste, Me.PopupMenuEdit_Delete, Me.ToolStripSeparator4, Me.PopupMenuEdit_CopyText, Me.PopupMenuEdit_PasteText, Me.ToolStripSeparator5, Me.PopupMenuEdit_SelectAll})
        Me.PopupMenuEdit.Name = "PopupMenuEdit"
        Me.PopupMenuEdit.Size = New System.Drawing.Size(218, 198)
        '
        'PopupMenuEdit_Undo
        '
        Me.PopupMenuEdit_Undo.Name = "PopupMenuEdit_Undo"
        Me.PopupMenuEdit_Undo.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_Undo.Text = "元に戻す"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(214, 6)
        '
        'PopupMenuEdit_Cut
        '
        Me.PopupMenuEdit_Cut.Name = "PopupMenuEdit_Cut"
        Me.PopupMenuEdit_Cut.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_Cut.Text = "切り取り"
        '
        'PopupMenuEdit_Copy
        '
        Me.PopupMenuEdit_Copy.Name = "PopupMenuEdit_Copy"
        Me.PopupMenuEdit_Copy.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_Copy.Text = "コピー"
        '
        'PopupMenuEdit_Paste
        '
        Me.PopupMenuEdit_Paste.Name = "PopupMenuEdit_Paste"
        Me.PopupMenuEdit_Paste.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_Paste.Text = "貼り付け"
        '
        'PopupMenuEdit_Delete
        '
        Me.PopupMenuEdit_Delete.Name = "PopupMenuEdit_Delete"
        Me.PopupMenuEdit_Delete.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_Delete.Text = "削除"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(214, 6)
        '
        'PopupMenuEdit_CopyText
        '
        Me.PopupMenuEdit_CopyText.Name = "PopupMenuEdit_CopyText"
        Me.PopupMenuEdit_CopyText.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_CopyText.Text = "タグのないテキストとしてコピー"
        '
        'PopupMenuEdit_PasteText
        '
        Me.PopupMenuEdit_PasteText.Name = "PopupMenuEdit_PasteText"
        Me.PopupMenuEdit_PasteText.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_PasteText.Text = "タグのないテキストから貼り付け"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(214, 6)
        '
        'PopupMenuEdit_SelectAll
        '
        Me.PopupMenuEdit_SelectAll.Name = "PopupMenuEdit_SelectAll"
        Me.PopupMenuEdit_SelectAll.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_SelectAll.Text = "すべて選択"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optTHAlignLeft)
        Me.GroupBox2.Controls.Add(Me.optTHAlignBoth)
        Me.GroupBox2.Controls.Add(Me.optTHAlignRight)
        Me.GroupBox2.Controls.Add(Me.optTHAlignCenter)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 232)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(140, 52)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "横配置(&H):"
        '
        'optTHAlignLeft
        '
        Me.optTHAlignLeft.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTHAlignLeft.Location = New System.Drawing.Point(8, 16)
        Me.optTHAlignLeft.Name = "optTHAlignLeft"
        Me.optTHAlignLeft.Size = New System.Drawing.Size(29, 29)
        Me.optTHAlignLeft.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.optTHAlignLeft, "左揃え")
        Me.optTHAlignLeft.UseVisualStyleBackColor = True
        '
        'optTHAlignBoth
        '
        Me.optTHAlignBoth.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTHAlignBoth.Location = New System.Drawing.Point(104, 16)
        Me.optTHAlignBoth.Name = "optTHAlignBoth"
        Me.optTHAlignBoth.Size = New System.Drawing.Size(29, 29)
        Me.optTHAlignBoth.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.optTHAlignBoth, "両端揃え")
        Me.optTHAlignBoth.UseVisualStyleBackColor = True
        '
        'optTHAlignRight
        '
        Me.optTHAlignRight.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTHAlignRight.Location = New System.Drawing.Point(72, 16)
        Me.optTHAlignRight.Name = "optTHAlignRight"
        Me.optTHAlignRight.Size = New System.Drawing.Size(29, 29)
        Me.optTHAlignRight.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.optTHAlignRight, "右揃え")
        Me.optTHAlignRight.UseVisualStyleBackColor = True
        '
        'optTHAlignCenter
        '
        Me.optTHAlignCenter.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTHAlignCenter.Location = New System.Drawing.Point(40, 16)
        Me.optTHAlignCenter.Name = "optTHAlignCenter"
        Me.optTHAlignCenter.Size = New System.Drawing.Size(29, 29)
        Me.optTHAlignCenter.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.optTHAlignCenter, "横中央揃え")
        Me.optTHAlignCenter.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optTVAlignBottom)
        Me.GroupBox3.Controls.Add(Me.optTVAlignCenter)
        Me.GroupBox3.Controls.Add(Me.optTVAlignTop)
        Me.GroupBox3.Location = New System.Drawing.Point(156, 232)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(108, 52)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "縦配置(&V):"
        '
        'optTVAlignBottom
        '
        Me.optTVAlignBottom.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTVAlignBottom.Location = New System.Drawing.Point(72, 16)
        Me.optTVAlignBottom.Name = "optTVAlignBottom"
        Me.optTVAlignBottom.Size = New System.Drawing.Size(29, 29)
        Me.optTVAlignBottom.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.optTVAlignBottom, "下揃え")
        Me.optTVAlignBottom.UseVisualStyleBackColor = True
        '
        'optTVAlignCenter
        '
        Me.optTVAlignCenter.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTVAlignCenter.Location = New System.Drawing.Point(40, 16)
        Me.optTVAlignCenter.Name = "optTVAlignCenter"
        Me.optTVAlignCenter.Size = New System.Drawing.Size(29, 29)
        Me.optTVAlignCenter.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.optTVAlignCenter, "縦中央揃え")
        Me.optTVAlignCenter.UseVisualStyleBackColor = True
        '
        'optTVAlignTop
        '
        Me.optTVAlignTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.optTVAlignTop.Location = New System.Drawing.Point(8, 16)
        Me.optTVAlignTop.Name = "optTVAlignTop"
        Me.optTVAlignTop.Size = New System.Drawing.Size(29, 29)
        Me.optTVAlignTop.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.optTVAlignTop, "上揃え")
        Me.optTVAlignTop.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 292)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "文字の回転角度(&R):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 316)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "英文フォントの基線調整(&B):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(525, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "VB.NETでは無効"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbBreakHeight)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.chkParNextLine)
        Me.GroupBox4.Controls.Add(Me.optWrap_AutoSize)
        Me.GroupBox4.Controls.Add(Me.optWrap_Fold)
        Me.GroupBox4.Controls.Add(Me.optWrap_NoFold)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 348)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(252, 136)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "折り返し(&W):"
        '
        'cmbBreakHeight
        '
        Me.cmbBreakHeight.FormattingEnabled = True
        Me.cmbBreakHeight.Location = New System.Drawing.Point(144, 84)
        Me.cmbBreakHeight.Name = "cmbBreakHeight"
        Me.cmbBreakHeight.Size = New System.Drawing.Size(76, 21)
        Me.cmbBreakHeight.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(103, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "折り返しの改行高:"
        '
        'chkParNextLine
        '
        Me.chkParNextLine.AutoSize = True
        Me.chkParNextLine.Location = New System.Drawing.Point(12, 112)
        Me.chkParNextLine.Name = "chkParNextLine"
        Me.chkParNextLine.Size = New System.Drawing.Size(208, 17)
        Me.chkParNextLine.TabIndex = 6
        Me.chkParNextLine.Text = "行末の半角左括弧を次の行に送る"
        Me.chkParNextLine.UseVisualStyleBackColor = True
        '
        'optWrap_AutoSize
        '
        Me.optWrap_AutoSize.AutoSize = True
        Me.optWrap_AutoSize.Location = New System.Drawing.Point(12, 60)
        Me.optWrap_AutoSize.Name = "optWrap_AutoSize"
        Me.optWrap_AutoSize.Size = New System.Drawing.Size(228, 17)
        Me.optWrap_AutoSize.TabIndex = 2
        Me.optWrap_AutoSize.Text = "オブジェクトのサイズを文字列に合わせる"
        Me.optWrap_AutoSize.UseVisualStyleBackColor = True
        '
        'optWrap_Fold
        '
        Me.optWrap_Fold.AutoSize = True
        Me.optWrap_Fold.Location = New System.Drawing.Point(12, 40)
        Me.optWrap_Fold.Name = "optWrap_Fold"
        Me.optWrap_Fold.Size = New System.Drawing.Size(168, 17)
        Me.optWrap_Fold.TabIndex = 1
        Me.optWrap_Fold.Text = "文字列を自動的に折り返す"
        Me.optWrap_Fold.UseVisualStyleBackColor = True
        '
        'optWrap_NoFold
        '
        Me.optWrap_NoFold.AutoSize = True
        Me.optWrap_NoFold.Checked = True
        Me.optWrap_NoFold.Location = New System.Drawing.Point(12, 20)
        Me.optWrap_NoFold.Name = "optWrap_NoFold"
        Me.optWrap_NoFold.Size = New System.Drawing.Size(188, 17)
        Me.optWrap_NoFold.TabIndex = 0
        Me.optWrap_NoFold.TabStop = True
        Me.optWrap_NoFold.Text = "文字列を自動的に折り返さない"
        Me.optWrap_NoFold.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(274, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(274, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdPicture
        '
        Me.cmdPicture.Location = New System.Drawing.Point(274, 86)
        Me.cmdPicture.Name = "cmdPicture"
        Me.cmdPicture.Size = New System.Drawing.Size(100, 24)
        Me.cmdPicture.TabIndex = 24
        Me.cmdPicture.Text = "ピクチャー(&P)"
        Me.ToolTip1.SetToolTip(Me.cmdPicture, "基本図形にピクチャーを設定します。")
        Me.cmdPicture.UseVisualStyleBackColor = True
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(274, 202)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(100, 24)
        Me.cmdFont.TabIndex = 25
        Me.cmdFont.Text = "フォント(&F)..."
        Me.ToolTip1.SetToolTip(Me.cmdFont, "表示文字列の初期フォントを設定します。")
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'cmdCode
        '
        Me.cmdCode.Location = New System.Drawing.Point(274, 228)
        Me.cmdCode.Name = "cmdCode"
        Me.cmdCode.Size = New System.Drawing.Size(100, 24)
        Me.cmdCode.TabIndex = 26
        Me.cmdCode.Text = "記号(&K)"
        Me.ToolTip1.SetToolTip(Me.cmdCode, "記号を一覧表示して入力します。")
        Me.cmdCode.UseVisualStyleBackColor = True
        '
        'cmdTag
        '
        Me.cmdTag.Location = New System.Drawing.Point(274, 254)
        Me.cmdTag.Name = "cmdTag"
        Me.cmdTag.Size = New System.Drawing.Size(100, 24)
        Me.cmdTag.TabIndex = 27
        Me.cmdTag.Text = "タグ(&T)..."
        Me.ToolTip1.SetToolTip(Me.cmdTag, "文字修飾のタグを挿入します。")
        Me.cmdTag.UseVisualStyleBackColor = True
        '
        'cmdLong
        '
        Me.cmdLong.Location = New System.Drawing.Point(274, 280)
        Me.cmdLong.Name = "cmdLong"
        Me.cmdLong.Size = New System.Drawing.Size(100, 24)
        Me.cmdLong.TabIndex = 28
        Me.cmdLong.Text = "長文編集(&L)"
        Me.ToolTip1.SetToolTip(Me.cmdLong, "文字列の編集モードを切り替えます。")
        Me.cmdLong.UseVisualStyleBackColor = True
        '
        'cmdCalc
        '
        Me.cmdCalc.Location = New System.Drawing.Point(274, 306)
        Me.cmdCalc.Name = "cmdCalc"
        Me.cmdCalc.Size = New System.Drawing.Size(100, 24)
        Me.cmdCalc.TabIndex = 29
        Me.cmdCalc.Text = "計算(&A)"
        Me.ToolTip1.SetToolTip(Me.cmdCalc, "表示文字列に与えた式を計算します。")
        Me.cmdCalc.UseVisualStyleBackColor = True
        '
        'cmdOpenWindow
        '
        Me.cmdOpenWindow.Location = New System.Drawing.Point(274, 460)
        Me.cmdOpenWindow.Name = "cmdOpenWindow"
        Me.cmdOpenWindow.Size = New System.Drawing.Size(100, 24)
        Me.cmdOpenWindow.TabIndex = 30
        Me.cmdOpenWindow.Text = "別窓編集(&E)"
        Me.ToolTip1.SetToolTip(Me.cmdOpenWindow, "テキスト編集用のウィンドウを開きます(F2)。")
        Me.cmdOpenWindow.UseVisualStyleBackColor = True
        '
        'lblPicInfo
        '
        Me.lblPicInfo.Location = New System.Drawing.Point(148, 124)
        Me.lblPicInfo.Name = "lblPicInfo"
        Me.lblPicInfo.Size = New System.Drawing.Size(232, 52)
        Me.lblPicInfo.TabIndex = 8
        Me.lblPicInfo.Text = "ピクチャー: なし"
        '
        'txtCaption2
        '
        Me.txtCaption2.ContextMenuStrip = Me.PopupMenuEdit
        Me.txtCaption2.HideSelection = False
        Me.txtCaption2.Location = New System.Drawing.Point(384, 206)
        Me.txtCaption2.Multiline = True
        Me.txtCaption2.Name = "txtCaption2"
        Me.txtCaption2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCaption2.Size = New System.Drawing.Size(252, 278)
        Me.txtCaption2.TabIndex = 29
        Me.txtCaption2.Visible = False
        '
        'cmdEscapement
        '
        Me.cmdEscapement.Location = New System.Drawing.Point(240, 288)
        Me.cmdEscapement.Name = "cmdEscapement"
        Me.cmdEscapement.Size = New System.Drawing.Size(24, 20)
        Me.cmdEscapement.TabIndex = 15
        Me.cmdEscapement.Text = "..."
        Me.cmdEscapement.UseVisualStyleBackColor = True
        '
        'PopupMenuFont
        '
        Me.PopupMenuFont.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuFont_0, Me.PopupMenuFont_90, Me.PopupMenuFont_180, Me.PopupMenuFont_270})
        Me.PopupMenuFont.Name = "PopupMenuFont"
        Me.PopupMenuFont.Size = New System.Drawing.Size(98, 92)
        '
        'PopupMenuFont_0
        '
        Me.PopupMenuFont_0.Image = CType(resources.GetObject("PopupMenuFont_0.Image"), System.Drawing.Image)
        Me.PopupMenuFont_0.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFont_0.Name = "PopupMenuFont_0"
        Me.PopupMenuFont_0.Size = New System.Drawing.Size(97, 22)
        Me.PopupMenuFont_0.Text = "0°"
        '
        'PopupMenuFont_90
        '
        Me.PopupMenuFont_90.Image = CType(resources.GetObject("PopupMenuFont_90.Image"), System.Drawing.Image)
        Me.PopupMenuFont_90.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFont_90.Name = "PopupMenuFont_90"
        Me.PopupMenuFont_90.Size = New System.Drawing.Size(97, 22)
        Me.PopupMenuFont_90.Text = "90°"
        '
        'PopupMenuFont_180
        '
        Me.PopupMenuFont_180.Image = CType(resources.GetObject("PopupMenuFont_180.Image"), System.Drawing.Image)
        Me.PopupMenuFont_180.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFont_180.Name = "PopupMenuFont_180"
        Me.PopupMenuFont_180.Size = New System.Drawing.Size(97, 22)
        Me.PopupMenuFont_180.Text = "180°"
        '
        'PopupMenuFont_270
        '
        Me.PopupMenuFont_270.Image = CType(resources.GetObject("PopupMenuFont_270.Image"), System.Drawing.Image)
        Me.PopupMenuFont_270.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFont_270.Name = "PopupMenuFont_270"
        Me.PopupMenuFont_270.Size = New System.Drawing.Size(97, 22)
        Me.PopupMenuFont_270.Text = "270°"
        '
        'PopupMenuCode
        '
        Me.PopupMenuCode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuCode_Times, Me.PopupMenuCode_Arial, Me.PopupMenuCode_Courier, Me.PopupMenuCode_Tahoma, Me.PopupMenuCode_Symbol, Me.PopupMenuCode_Current, Me.PopupMenuCode_User})
        Me.PopupMenuCode.Name = "PopupMenuCode"
        Me.PopupMenuCode.Size = New System.Drawing.Size(172, 158)
        '
        'PopupMenuCode_Times
        '
        Me.PopupMenuCode_Times.Name = "PopupMenuCode_Times"
        Me.PopupMenuCode_Times.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_Times.Text = "Times New Roman"
        '
        'PopupMenuCode_Arial
        '
        Me.PopupMenuCode_Arial.Name = "PopupMenuCode_Arial"
        Me.PopupMenuCode_Arial.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_Arial.Text = "Arial"
        '
        'PopupMenuCode_Courier
        '
        Me.PopupMenuCode_Courier.Name = "PopupMenuCode_Courier"
        Me.PopupMenuCode_Courier.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_Courier.Text = "Courier New"
        '
        'PopupMenuCode_Tahoma
        '
        Me.PopupMenuCode_Tahoma.Name = "PopupMenuCode_Tahoma"
        Me.PopupMenuCode_Tahoma.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_Tahoma.Text = "Tahoma"
        '
        'PopupMenuCode_Symbol
        '
        Me.PopupMenuCode_Symbol.Name = "PopupMenuCode_Symbol"
        Me.PopupMenuCode_Symbol.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_Symbol.Text = "Symbol"
        '
        'PopupMenuCode_Current
        '
        Me.PopupMenuCode_Current.Name = "PopupMenuCode_Current"
        Me.PopupMenuCode_Current.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_Current.Text = "現在のフォント"
        '
        'PopupMenuCode_User
        '
        Me.PopupMenuCode_User.Name = "PopupMenuCode_User"
        Me.PopupMenuCode_User.Size = New System.Drawing.Size(171, 22)
        Me.PopupMenuCode_User.Text = "指定..."
        '
        'pnlCode
        '
        Me.pnlCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlCode.Controls.Add(Me.cmdCodeNext)
        Me.pnlCode.Controls.Add(Me.cmdCodePrev)
        Me.pnlCode.Controls.Add(Me.cmdUnicode)
        Me.pnlCode.Controls.Add(Me.cmdCodeClose)
        Me.pnlCode.Location = New System.Drawing.Point(472, 140)
        Me.pnlCode.Name = "pnlCode"
        Me.pnlCode.Size = New System.Drawing.Size(396, 92)
        Me.pnlCode.TabIndex = 32
        Me.pnlCode.Visible = False
        '
        'cmdCodeNext
        '
        Me.cmdCodeNext.Location = New System.Drawing.Point(152, 4)
        Me.cmdCodeNext.Name = "cmdCodeNext"
        Me.cmdCodeNext.Size = New System.Drawing.Size(56, 24)
        Me.cmdCodeNext.TabIndex = 3
        Me.cmdCodeNext.Text = "次候補"
        Me.cmdCodeNext.UseVisualStyleBackColor = True
        '
        'cmdCodePrev
        '
        Me.cmdCodePrev.Location = New System.Drawing.Point(88, 4)
        Me.cmdCodePrev.Name = "cmdCodePrev"
        Me.cmdCodePrev.Size = New System.Drawing.Size(56, 24)
        Me.cmdCodePrev.TabIndex = 2
        Me.cmdCodePrev.Text = "前候補"
        Me.cmdCodePrev.UseVisualStyleBackColor = True
        '
        'cmdUnicode
        '
        Me.cmdUnicode.Location = New System.Drawing.Point(8, 4)
        Me.cmdUnicode.Name = "cmdUnicode"
        Me.cmdUnicode.Size = New System.Drawing.Size(72, 24)
        Me.cmdUnicode.TabIndex = 1
        Me.cmdUnicode.Text = "Unicode..."
        Me.cmdUnicode.UseVisualStyleBackColor = True
        '
        'cmdCodeClose
        '
        Me.cmdCodeClose.Location = New System.Drawing.Point(328, 4)
        Me.cmdCodeClose.Name = "cmdCodeClose"
        Me.cmdCodeClose.Size = New System.Drawing.Size(56, 24)
        Me.cmdCodeClose.TabIndex = 0
        Me.cmdCodeClose.Text = "閉じる"
        Me.cmdCodeClose.UseVisualStyleBackColor = True
        '
        'PopupMenuTag
        '
        Me.PopupMenuTag.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_Format1, Me.PopupMenuTag_Format2, Me.PopupMenuTag_Font, Me.PopupMenuTag_Color, Me.PopupMenuTag_Other, Me.PopupMenuTag_Figure})
        Me.PopupMenuTag.Name = "ContextMenuStrip1"
        Me.PopupMenuTag.Size = New System.Drawing.Size(133, 136)
        '
        'PopupMenuTag_Format1
        '
        Me.PopupMenuTag_Format1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_Sup, Me.PopupMenuTag_SupEnd, Me.PopupMenuTag_Sub, Me.PopupMenuTag_SubEnd, Me.PopupMenuTag_Bold, Me.PopupMenuTag_BoldEnd, Me.PopupMenuTag_Italic, Me.PopupMenuTag_ItalicEnd, Me.PopupMenuTag_Under, Me.PopupMenuTag_UnderEnd, Me.PopupMenuTag_Strike, Me.PopupMenuTag_StrikeEnd, Me.PopupMenuTag_Big, Me.PopupMenuTag_BigEnd, Me.PopupMenuTag_Small, Me.PopupMenuTag_SmallEnd, Me.PopupMenuTag_FSize, Me.PopupMenuTag_FSizeEnd, Me.PopupMenuTag_FWidth, Me.PopupMenuTag_FWidthEnd})
        Me.PopupMenuTag_Format1.Name = "PopupMenuTag_Format1"
        Me.PopupMenuTag_Format1.Size = New System.Drawing.Size(132, 22)
        Me.PopupMenuTag_Format1.Text = "書式1"
        '
        'PopupMenuTag_Sup
        '
        Me.PopupMenuTag_Sup.Name = "PopupMenuTag_Sup"
        Me.PopupMenuTag_Sup.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Sup.Text = "<SUP> 上付き (Ctrl+A)"
        '
        'PopupMenuTag_SupEnd
        '
        Me.PopupMenuTag_SupEnd.Name = "PopupMenuTag_SupEnd"
        Me.PopupMenuTag_SupEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_SupEnd.Text = "</SUP>"
        '
        'PopupMenuTag_Sub
        '
        Me.PopupMenuTag_Sub.Name = "PopupMenuTag_Sub"
        Me.PopupMenuTag_Sub.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Sub.Text = "<SUB> 下付き (Ctrl+S)"
        '
        'PopupMenuTag_SubEnd
        '
        Me.PopupMenuTag_SubEnd.Name = "PopupMenuTag_SubEnd"
        Me.PopupMenuTag_SubEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_SubEnd.Text = "</SUB>"
        '
        'PopupMenuTag_Bold
        '
        Me.PopupMenuTag_Bold.Name = "PopupMenuTag_Bold"
        Me.PopupMenuTag_Bold.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Bold.Text = "<B> 太字 (Ctrl+B)"
        '
        'PopupMenuTag_BoldEnd
        '
        Me.PopupMenuTag_BoldEnd.Name = "PopupMenuTag_BoldEnd"
        Me.PopupMenuTag_BoldEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_BoldEnd.Text = "</B>"
        '
        'PopupMenuTag_Italic
        '
        Me.PopupMenuTag_Italic.Name = "PopupMenuTag_Italic"
        Me.PopupMenuTag_Italic.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Italic.Text = "<I> 斜体 (Ctrl+I)"
        '
        'PopupMenuTag_ItalicEnd
        '
        Me.PopupMenuTag_ItalicEnd.Name = "PopupMenuTag_ItalicEnd"
        Me.PopupMenuTag_ItalicEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_ItalicEnd.Text = "</I>"
        '
        'PopupMenuTag_Under
        '
        Me.PopupMenuTag_Under.Name = "PopupMenuTag_Under"
        Me.PopupMenuTag_Under.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Under.Text = "<U> 下線 (Ctrl+U)"
        '
        'PopupMenuTag_UnderEnd
        '
        Me.PopupMenuTag_UnderEnd.Name = "PopupMenuTag_UnderEnd"
        Me.PopupMenuTag_UnderEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_UnderEnd.Text = "</U>"
        '
        'PopupMenuTag_Strike
        '
        Me.PopupMenuTag_Strike.Name = "PopupMenuTag_Strike"
        Me.PopupMenuTag_Strike.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Strike.Text = "<STRIKE> 取り消し線"
        '
        'PopupMenuTag_StrikeEnd
        '
        Me.PopupMenuTag_StrikeEnd.Name = "PopupMenuTag_StrikeEnd"
        Me.PopupMenuTag_StrikeEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_StrikeEnd.Text = "</STRIKE>"
        '
        'PopupMenuTag_Big
        '
        Me.PopupMenuTag_Big.Name = "PopupMenuTag_Big"
        Me.PopupMenuTag_Big.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Big.Text = "<BIG> 文字の拡大"
        '
        'PopupMenuTag_BigEnd
        '
        Me.PopupMenuTag_BigEnd.Name = "PopupMenuTag_BigEnd"
        Me.PopupMenuTag_BigEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_BigEnd.Text = "</BIG>"
        '
        'PopupMenuTag_Small
        '
        Me.PopupMenuTag_Small.Name = "PopupMenuTag_Small"
        Me.PopupMenuTag_Small.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_Small.Text = "<SMALL> 文字の縮小"
        '
        'PopupMenuTag_SmallEnd
        '
        Me.PopupMenuTag_SmallEnd.Name = "PopupMenuTag_SmallEnd"
        Me.PopupMenuTag_SmallEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_SmallEnd.Text = "</SMALL>"
        '
        'PopupMenuTag_FSize
        '
        Me.PopupMenuTag_FSize.Name = "PopupMenuTag_FSize"
        Me.PopupMenuTag_FSize.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_FSize.Text = "<FSIZE n> 文字サイズ変更(%)"
        '
        'PopupMenuTag_FSizeEnd
        '
        Me.PopupMenuTag_FSizeEnd.Name = "PopupMenuTag_FSizeEnd"
        Me.PopupMenuTag_FSizeEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_FSizeEnd.Text = "</FSIZE>"
        '
        'PopupMenuTag_FWidth
        '
        Me.PopupMenuTag_FWidth.Name = "PopupMenuTag_FWidth"
        Me.PopupMenuTag_FWidth.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_FWidth.Text = "<FWIDTH n> 文字幅(%)"
        '
        'PopupMenuTag_FWidthEnd
        '
        Me.PopupMenuTag_FWidthEnd.Name = "PopupMenuTag_FWidthEnd"
        Me.PopupMenuTag_FWidthEnd.Size = New System.Drawing.Size(225, 22)
        Me.PopupMenuTag_FWidthEnd.Text = "</FWIDTH>"
        '
        'PopupMenuTag_Format2
        '
        Me.PopupMenuTag_Format2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_Tab, Me.PopupMenuTag_Br, Me.PopupMenuTag_Pos, Me.PopupMenuTag_Cur, Me.PopupMenuTag_OvWrt, Me.PopupMenuTag_Push, Me.PopupMenuTag_Pop, Me.PopupMenuTag_Get, Me.PopupMenuTag_Line, Me.PopupMenuTag_Mov, Me.PopupMenuTag_RTab, Me.PopupMenuTag_CTab, Me.PopupMenuTag_LText, Me.PopupMenuTag_RText, Me.PopupMenuTag_CText, Me.PopupMenuTag_Indent, Me.PopupMenuTag_Bullet, Me.PopupMenuTag_Number, Me.PopupMenuTag_Frac, Me.PopupMenuTag_Par, Me.PopupMenuTag_Def, Me.PopupMenuTag_Calc, Me.PopupMenuTag_FormatTag})
        Me.PopupMenuTag_Format2.Name = "PopupMenuTag_Format2"
        Me.PopupMenuTag_Format2.Size = New System.Drawing.Size(132, 22)
        Me.PopupMenuTag_Format2.Text = "書式2"
        '
        'PopupMenuTag_Tab
        '
        Me.PopupMenuTag_Tab.Name = "PopupMenuTag_Tab"
        Me.PopupMenuTag_Tab.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Tab.Text = "<TAB> タブ"
        '
        'PopupMenuTag_Br
        '
        Me.PopupMenuTag_Br.Name = "PopupMenuTag_Br"
        Me.PopupMenuTag_Br.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Br.Text = "<BR> 改行高を指定して改行"
        '
        'PopupMenuTag_Pos
        '
        Me.PopupMenuTag_Pos.Name = "PopupMenuTag_Pos"
        Me.PopupMenuTag_Pos.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Pos.Text = "<POS> 文字位置の上下調整"
        '
        'PopupMenuTag_Cur
        '
        Me.PopupMenuTag_Cur.Name = "PopupMenuTag_Cur"
        Me.PopupMenuTag_Cur.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Cur.Text = "<CUR> 文字位置の左右調整"
        '
        'PopupMenuTag_OvWrt
        '
        Me.PopupMenuTag_OvWrt.Name = "PopupMenuTag_OvWrt"
        Me.PopupMenuTag_OvWrt.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_OvWrt.Text = "<OVWRT> 重ね書き"
        '
        'PopupMenuTag_Push
        '
        Me.PopupMenuTag_Push.Name = "PopupMenuTag_Push"
        Me.PopupMenuTag_Push.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Push.Text = "<PUSH> 現在位置をスタックに退避"
        '
        'PopupMenuTag_Pop
        '
        Me.PopupMenuTag_Pop.Name = "PopupMenuTag_Pop"
        Me.PopupMenuTag_Pop.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Pop.Text = "<POP> スタックから位置を回復"
        '
        'PopupMenuTag_Get
        '
        Me.PopupMenuTag_Get.Name = "PopupMenuTag_Get"
        Me.PopupMenuTag_Get.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Get.Text = "<GET> スタックから位置を取得"
        '
        'PopupMenuTag_Line
        '
        Me.PopupMenuTag_Line.Name = "PopupMenuTag_Line"
        Me.PopupMenuTag_Line.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Line.Text = "<LINE> 直線"
        '
        'PopupMenuTag_Mov
        '
        Me.PopupMenuTag_Mov.Name = "PopupMenuTag_Mov"
        Me.PopupMenuTag_Mov.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Mov.Text = "<MOV> 位置の調整(ピクセル単位)"
        '
        'PopupMenuTag_RTab
        '
        Me.PopupMenuTag_RTab.Name = "PopupMenuTag_RTab"
        Me.PopupMenuTag_RTab.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_RTab.Text = "<RTAB> 右揃えタブ"
        '
        'PopupMenuTag_CTab
        '
        Me.PopupMenuTag_CTab.Name = "PopupMenuTag_CTab"
        Me.PopupMenuTag_CTab.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_CTab.Text = "<CTAB> 中央揃えタブ"
        '
        'PopupMenuTag_LText
        '
        Me.PopupMenuTag_LText.Name = "PopupMenuTag_LText"
        Me.PopupMenuTag_LText.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_LText.Text = "<LTEXT> 左揃えテキスト位置設定"
        '
        'PopupMenuTag_RText
        '
        Me.PopupMenuTag_RText.Name = "PopupMenuTag_RText"
        Me.PopupMenuTag_RText.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_RText.Text = "<RTEXT> 右揃えテキスト位置設定"
        '
        'PopupMenuTag_CText
        '
        Me.PopupMenuTag_CText.Name = "PopupMenuTag_CText"
        Me.PopupMenuTag_CText.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_CText.Text = "<CTEXT> 中央揃えテキスト位置設定"
        '
        'PopupMenuTag_Indent
        '
        Me.PopupMenuTag_Indent.Name = "PopupMenuTag_Indent"
        Me.PopupMenuTag_Indent.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Indent.Text = "<INDENT> 字下げ"
        '
        'PopupMenuTag_Bullet
        '
        Me.PopupMenuTag_Bullet.Name = "PopupMenuTag_Bullet"
        Me.PopupMenuTag_Bullet.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Bullet.Text = "<BULLET> 行頭文字"
        '
        'PopupMenuTag_Number
        '
        Me.PopupMenuTag_Number.Name = "PopupMenuTag_Number"
        Me.PopupMenuTag_Number.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Number.Text = "<NUMBER> 行頭番号"
        '
        'PopupMenuTag_Frac
        '
        Me.PopupMenuTag_Frac.Name = "PopupMenuTag_Frac"
        Me.PopupMenuTag_Frac.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Frac.Text = "<FRAC> 分数"
        '
        'PopupMenuTag_Par
        '
        Me.PopupMenuTag_Par.Name = "PopupMenuTag_Par"
        Me.PopupMenuTag_Par.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Par.Text = "<PAR> 括弧"
        '
        'PopupMenuTag_Def
        '
        Me.PopupMenuTag_Def.Name = "PopupMenuTag_Def"
        Me.PopupMenuTag_Def.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Def.Text = "<DEF> ユーザー定義"
        '
        'PopupMenuTag_Calc
        '
        Me.PopupMenuTag_Calc.Name = "PopupMenuTag_Calc"
        Me.PopupMenuTag_Calc.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_Calc.Text = "<CALC> 計算"
        '
        'PopupMenuTag_FormatTag
        '
        Me.PopupMenuTag_FormatTag.Name = "PopupMenuTag_FormatTag"
        Me.PopupMenuTag_FormatTag.Size = New System.Drawing.Size(253, 22)
        Me.PopupMenuTag_FormatTag.Text = "<FORMAT> 書式設定"
        '
        'PopupMenuTag_Font
        '
        Me.PopupMenuTag_Font.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_MSMincho, Me.PopupMenuTag_MSGothic, Me.PopupMenuTag_MSPMincho, Me.PopupMenuTag_MSPGothic, Me.PopupMenuTag_Times, Me.PopupMenuTag_Arial, Me.PopupMenuTag_Courier, Me.PopupMenuTag_Tahoma, Me.PopupMenuTag_Symbol, Me.PopupMenuTag_Meiryo, Me.PopupMenuTag_FontUser, Me.PopupMenuTag_FontEnd})
        Me.PopupMenuTag_Font.Name = "PopupMenuTag_Font"
        Me.PopupMenuTag_Font.Size = New System.Drawing.Size(132, 22)
        Me.PopupMenuTag_Font.Text = "フォント"
        '
        'PopupMenuTag_MSMincho
        '
        Me.PopupMenuTag_MSMincho.Name = "PopupMenuTag_MSMincho"
        Me.PopupMenuTag_MSMincho.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_MSMincho.Text = "<Min> ＭＳ 明朝"
        '
        'PopupMenuTag_MSGothic
        '
        Me.PopupMenuTag_MSGothic.Name = "PopupMenuTag_MSGothic"
        Me.PopupMenuTag_MSGothic.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_MSGothic.Text = "<Got> ＭＳ ゴシック"
        '
        'PopupMenuTag_MSPMincho
        '
        Me.PopupMenuTag_MSPMincho.Name = "PopupMenuTag_MSPMincho"
        Me.PopupMenuTag_MSPMincho.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_MSPMincho.Text = "<MinP> ＭＳ Ｐ明朝"
        '
        'PopupMenuTag_MSPGothic
        '
        Me.PopupMenuTag_MSPGothic.Name = "PopupMenuTag_MSPGothic"
        Me.PopupMenuTag_MSPGothic.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_MSPGothic.Text = "<GotP> ＭＳ Ｐゴシック"
        '
        'PopupMenuTag_Times
        '
        Me.PopupMenuTag_Times.Name = "PopupMenuTag_Times"
        Me.PopupMenuTag_Times.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_Times.Text = "<Times> Times New Roman"
        '
        'PopupMenuTag_Arial
        '
        Me.PopupMenuTag_Arial.Name = "PopupMenuTag_Arial"
        Me.PopupMenuTag_Arial.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_Arial.Text = "<Arial> Arial"
        '
        'PopupMenuTag_Courier
        '
        Me.PopupMenuTag_Courier.Name = "PopupMenuTag_Courier"
        Me.PopupMenuTag_Courier.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_Courier.Text = "<Courier> Courier New"
        '
        'PopupMenuTag_Tahoma
        '
        Me.PopupMenuTag_Tahoma.Name = "PopupMenuTag_Tahoma"
        Me.PopupMenuTag_Tahoma.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_Tahoma.Text = "<Tahoma> Tahoma"
        '
        'PopupMenuTag_Symbol
        '
        Me.PopupMenuTag_Symbol.Name = "PopupMenuTag_Symbol"
        Me.PopupMenuTag_Symbol.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_Symbol.Text = "<Symbol> Symbol"
        '
        'PopupMenuTag_Meiryo
        '
        Me.PopupMenuTag_Meiryo.Name = "PopupMenuTag_Meiryo"
        Me.PopupMenuTag_Meiryo.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_Meiryo.Text = "<Meiryo> メイリオ"
        '
        'PopupMenuTag_FontUser
        '
        Me.PopupMenuTag_FontUser.Name = "PopupMenuTag_FontUser"
        Me.PopupMenuTag_FontUser.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_FontUser.Text = "<FONT 指定>..."
        '
        'PopupMenuTag_FontEnd
        '
        Me.PopupMenuTag_FontEnd.Name = "PopupMenuTag_FontEnd"
        Me.PopupMenuTag_FontEnd.Size = New System.Drawing.Size(220, 22)
        Me.PopupMenuTag_FontEnd.Text = "</Font> 元のフォントに戻す"
        '
        'PopupMenuTag_Color
        '
        Me.PopupMenuTag_Color.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_Red, Me.PopupMenuTag_Green, Me.PopupMenuTag_Blue, Me.PopupMenuTag_Yellow, Me.PopupMenuTag_Gray, Me.PopupMenuTag_Black, Me.PopupMenuTag_White, Me.PopupMenuTag_Cyan, Me.PopupMenuTag_Magenta, Me.PopupMenuTag_LGreen, Me.PopupMenuTag_LGray, Me.PopupMenuTag_DGray, Me.PopupMenuTag_ColorTag, Me.PopupMenuTag_ColorEnd})
        Me.PopupMenuTag_Color.Name = "PopupMenuTag_Color"
        Me.PopupMenuTag_Color.Size = New System.Drawing.Size(132, 22)
        Me.PopupMenuTag_Color.Text = "色"
        '
        'PopupMenuTag_Red
        '
        Me.PopupMenuTag_Red.Name = "PopupMenuTag_Red"
        Me.PopupMenuTag_Red.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Red.Text = "<Red> 赤"
        '
        'PopupMenuTag_Green
        '
        Me.PopupMenuTag_Green.Name = "PopupMenuTag_Green"
        Me.PopupMenuTag_Green.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Green.Text = "<Green> 緑"
        '
        'PopupMenuTag_Blue
        '
        Me.PopupMenuTag_Blue.Name = "PopupMenuTag_Blue"
        Me.PopupMenuTag_Blue.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Blue.Text = "<Blue> 青"
        '
        'PopupMenuTag_Yellow
        '
        Me.PopupMenuTag_Yellow.Name = "PopupMenuTag_Yellow"
        Me.PopupMenuTag_Yellow.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Yellow.Text = "<Yellow> 黄"
        '
        'PopupMenuTag_Gray
        '
        Me.PopupMenuTag_Gray.Name = "PopupMenuTag_Gray"
        Me.PopupMenuTag_Gray.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Gray.Text = "<Gray> 灰色"
        '
        'PopupMenuTag_Black
        '
        Me.PopupMenuTag_Black.Name = "PopupMenuTag_Black"
        Me.PopupMenuTag_Black.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Black.Text = "<Black> 黒"
        '
        'PopupMenuTag_White
        '
        Me.PopupMenuTag_White.Name = "PopupMenuTag_White"
        Me.PopupMenuTag_White.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_White.Text = "<White> 白"
        '
        'PopupMenuTag_Cyan
        '
        Me.PopupMenuTag_Cyan.Name = "PopupMenuTag_Cyan"
        Me.PopupMenuTag_Cyan.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Cyan.Text = "<Cyan> シアン"
        '
        'PopupMenuTag_Magenta
        '
        Me.PopupMenuTag_Magenta.Name = "PopupMenuTag_Magenta"
        Me.PopupMenuTag_Magenta.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_Magenta.Text = "<Magenta> マゼンタ"
        '
        'PopupMenuTag_LGreen
        '
        Me.PopupMenuTag_LGreen.Name = "PopupMenuTag_LGreen"
        Me.PopupMenuTag_LGreen.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_LGreen.Text = "<LGreen> 黄緑"
        '
        'PopupMenuTag_LGray
        '
        Me.PopupMenuTag_LGray.Name = "PopupMenuTag_LGray"
        Me.PopupMenuTag_LGray.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_LGray.Text = "<LGray> 明るい灰色"
        '
        'PopupMenuTag_DGray
        '
        Me.PopupMenuTag_DGray.Name = "PopupMenuTag_DGray"
        Me.PopupMenuTag_DGray.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_DGray.Text = "<DGray> 暗い灰色"
        '
        'PopupMenuTag_ColorTag
        '
        Me.PopupMenuTag_ColorTag.Name = "PopupMenuTag_ColorTag"
        Me.PopupMenuTag_ColorTag.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_ColorTag.Text = "<Col0x> 指定"
        '
        'PopupMenuTag_ColorEnd
        '
        Me.PopupMenuTag_ColorEnd.Name = "PopupMenuTag_ColorEnd"
        Me.PopupMenuTag_ColorEnd.Size = New System.Drawing.Size(180, 22)
        Me.PopupMenuTag_ColorEnd.Text = "</Col> 元の色に戻す"
        '
        'PopupMenuTag_Other
        '
        Me.PopupMenuTag_Other.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_Lt, Me.PopupMenuTag_Gt, Me.PopupMenuTag_Dot, Me.PopupMenuTag_Page, Me.PopupMenuTag_MaxPage, Me.PopupMenuTag_PrintPage, Me.PopupMenuTag_Date, Me.PopupMenuTag_Time, Me.PopupMenuTag_FileName})
        Me.PopupMenuTag_Other.Name = "PopupMenuTag_Other"
        Me.PopupMenuTag_Other.Size = New System.Drawing.Size(132, 22)
        Me.PopupMenuTag_Other.Text = "その他"
        '
        'PopupMenuTag_Lt
        '
        Me.PopupMenuTag_Lt.Name = "PopupMenuTag_Lt"
        Me.PopupMenuTag_Lt.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_Lt.Text = "<LT> 半角小なり記号 (Ctrl+L)"
        '
        'PopupMenuTag_Gt
        '
        Me.PopupMenuTag_Gt.Name = "PopupMenuTag_Gt"
        Me.PopupMenuTag_Gt.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_Gt.Text = "<GT> 半角大なり記号 (Ctrl+R)"
        '
        'PopupMenuTag_Dot
        '
        Me.PopupMenuTag_Dot.Name = "PopupMenuTag_Dot"
        Me.PopupMenuTag_Dot.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_Dot.Text = "<.> 中点"
        '
        'PopupMenuTag_Page
        '
        Me.PopupMenuTag_Page.Name = "PopupMenuTag_Page"
        Me.PopupMenuTag_Page.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_Page.Text = "<Page> ページ番号"
        '
        'PopupMenuTag_MaxPage
        '
        Me.PopupMenuTag_MaxPage.Name = "PopupMenuTag_MaxPage"
        Me.PopupMenuTag_MaxPage.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_MaxPage.Text = "<MaxPage> 最大ページ数"
        '
        'PopupMenuTag_PrintPage
        '
        Me.PopupMenuTag_PrintPage.Name = "PopupMenuTag_PrintPage"
        Me.PopupMenuTag_PrintPage.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_PrintPage.Text = "<PrintPage> 印刷ページ番号"
        '
        'PopupMenuTag_Date
        '
        Me.PopupMenuTag_Date.Name = "PopupMenuTag_Date"
        Me.PopupMenuTag_Date.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_Date.Text = "<Date yy/mm/dd> 日付"
        '
        'PopupMenuTag_Time
        '
        Me.PopupMenuTag_Time.Name = "PopupMenuTag_Time"
        Me.PopupMenuTag_Time.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_Time.Text = "<Time hh:mm> 時刻"
        '
        'PopupMenuTag_FileName
        '
        Me.PopupMenuTag_FileName.Name = "PopupMenuTag_FileName"
        Me.PopupMenuTag_FileName.Size = New System.Drawing.Size(229, 22)
        Me.PopupMenuTag_FileName.Text = "<FileName> ファイル名"
        '
        'PopupMenuTag_Figure
        '
        Me.PopupMenuTag_Figure.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTag_PasteX, Me.PopupMenuTag_Paste, Me.MenuPasteX1})
        Me.PopupMenuTag_Figure.Name = "PopupMenuTag_Figure"
        Me.PopupMenuTag_Figure.Size = New System.Drawing.Size(132, 22)
        Me.PopupMenuTag_Figure.Text = "図形の挿入"
        '
        'PopupMenuTag_PasteX
        '
        Me.PopupMenuTag_PasteX.Name = "PopupMenuTag_PasteX"
        Me.PopupMenuTag_PasteX.Size = New System.Drawing.Size(193, 22)
        Me.PopupMenuTag_PasteX.Text = "PasteXタグの説明"
        '
        'PopupMenuTag_Paste
        '
        Me.PopupMenuTag_Paste.Name = "PopupMenuTag_Paste"
        Me.PopupMenuTag_Paste.Size = New System.Drawing.Size(193, 22)
        Me.PopupMenuTag_Paste.Text = "クリップボードから貼り付け"
        '
        'MenuPasteX1
        '
        Me.MenuPasteX1.Name = "MenuPasteX1"
        Me.MenuPasteX1.Size = New System.Drawing.Size(193, 22)
        Me.MenuPasteX1.Text = "P1"
        '
        'PopupMenuPicture
        '
        Me.PopupMenuPicture.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuLoadPic, Me.MenuRestoreFile, Me.MenuPicCopy, Me.MenuPasteEMF, Me.MenuPasteBMP, Me.PopupMenuToPNG, Me.ToolStripSeparator1, Me.MenuBitmapConvert, Me.MenuSizePercent, Me.MenuPictureFill})
        Me.PopupMenuPicture.Name = "PopupMenuPicture"
        Me.PopupMenuPicture.Size = New System.Drawing.Size(214, 208)
        '
        'MenuLoadPic
        '
        Me.MenuLoadPic.Name = "MenuLoadPic"
        Me.MenuLoadPic.Size = New System.Drawing.Size(213, 22)
        Me.MenuLoadPic.Text = "ファイルから読み込み(&L)..."
        Me.MenuLoadPic.ToolTipText = "ファイルからピクチャーを読み込みます。"
        '
        'MenuRestoreFile
        '
        Me.MenuRestoreFile.Name = "MenuRestoreFile"
        Me.MenuRestoreFile.Size = New System.Drawing.Size(213, 22)
        Me.MenuRestoreFile.Text = "ピクチャーの保存(&S)..."
        Me.MenuRestoreFile.ToolTipText = "ピクチャーをファイルに保存します。"
        '
        'MenuPicCopy
        '
        Me.MenuPicCopy.Name = "MenuPicCopy"
        Me.MenuPicCopy.Size = New System.Drawing.Size(213, 22)
        Me.MenuPicCopy.Text = "ピクチャーのコピー(&C)"
        Me.MenuPicCopy.ToolTipText = "ピクチャーをクリップボードにコピーします。"
        '
        'MenuPasteEMF
        '
        Me.MenuPasteEMF.Name = "MenuPasteEMF"
        Me.MenuPasteEMF.Size = New System.Drawing.Size(213, 22)
        Me.MenuPasteEMF.Text = "メタファイルの貼り付け(&M)"
        Me.MenuPasteEMF.ToolTipText = "クリップボードのメタファイルを基本図形に貼り付けます。"
        '
        'MenuPasteBMP
        '
        Me.MenuPasteBMP.Name = "MenuPasteBMP"
        Me.MenuPasteBMP.Size = New System.Drawing.Size(213, 22)
        Me.MenuPasteBMP.Text = "ビットマップの貼り付け(&B)"
        Me.MenuPasteBMP.ToolTipText = "クリップボードのビットマップを基本図形に貼り付けます。"
        '
        'PopupMenuToPNG
        '
        Me.PopupMenuToPNG.Name = "PopupMenuToPNG"
        Me.PopupMenuToPNG.Size = New System.Drawing.Size(213, 22)
        Me.PopupMenuToPNG.Text = "PNG形式に変換(&N)"
        Me.PopupMenuToPNG.ToolTipText = "ピクチャーをPNG形式に変換します。"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(210, 6)
        '
        'MenuBitmapConvert
        '
        Me.MenuBitmapConvert.Name = "MenuBitmapConvert"
        Me.MenuBitmapConvert.Size = New System.Drawing.Size(213, 22)
        Me.MenuBitmapConvert.Text = "ビットマップ操作(&A)..."
        '
        'MenuSizePercent
        '
        Me.MenuSizePercent.Name = "MenuSizePercent"
        Me.MenuSizePercent.Size = New System.Drawing.Size(213, 22)
        Me.MenuSizePercent.Text = "表示サイズの設定(&S)..."
        '
        'MenuPictureFill
        '
        Me.MenuPictureFill.Name = "MenuPictureFill"
        Me.MenuPictureFill.Size = New System.Drawing.Size(213, 22)
        Me.MenuPictureFill.Text = "ピクチャーによる塗りつぶし(&F)..."
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(274, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 23
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'FontDialog1
        '
        Me.FontDialog1.FontMustExist = True
        '
        'chkImmediate
        '
        Me.chkImmediate.AutoSize = True
        Me.chkImmediate.Location = New System.Drawing.Point(280, 336)
        Me.chkImmediate.Name = "chkImmediate"
        Me.chkImmediate.Size = New System.Drawing.Size(85, 17)
        Me.chkImmediate.TabIndex = 34
        Me.chkImmediate.Text = "直ちに更新"
        Me.ToolTip1.SetToolTip(Me.chkImmediate, "文字列の編集を直ちにキャンバスに反映させます。")
        Me.chkImmediate.UseVisualStyleBackColor = True
        '
        'cmbRadius
        '
        Me.cmbRadius.FormattingEnabled = True
        Me.cmbRadius.Items.AddRange(New Object() {"短辺の%", "横幅の%", "高さの%", "ピクセル"})
        Me.cmbRadius.Location = New System.Drawing.Point(108, 32)
        Me.cmbRadius.Name = "cmbRadius"
        Me.cmbRadius.Size = New System.Drawing.Size(93, 21)
        Me.cmbRadius.TabIndex = 33
        '
        'txtExtra
        '
        Me.txtExtra.DisableF2Edit = False
        Me.txtExtra.Enabled = False
        Me.txtExtra.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExtra.Location = New System.Drawing.Point(528, 90)
        Me.txtExtra.Maximum = 32767!
        Me.txtExtra.Minimum = 0!
        Me.txtExtra.Name = "txtExtra"
        Me.txtExtra.Size = New System.Drawing.Size(68, 20)
        Me.txtExtra.SmallChange = 1.0!
        Me.txtExtra.SpinDisabled = False
        Me.txtExtra.TabIndex = 19
        Me.txtExtra.Text = "0"
        Me.txtExtra.ToolTipString = "文字の間に何ピクセルのスペーシングを入れるかを設定します。"
        '
        'txtBaseline
        '
        Me.txtBaseline.DisableF2Edit = False
        Me.txtBaseline.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBaseline.Location = New System.Drawing.Point(168, 312)
        Me.txtBaseline.Maximum = 32767!
        Me.txtBaseline.Minimum = 0!
        Me.txtBaseline.Name = "txtBaseline"
        Me.txtBaseline.Size = New System.Drawing.Size(68, 20)
        Me.txtBaseline.SmallChange = 5.0!
        Me.txtBaseline.SpinDisabled = False
        Me.txtBaseline.TabIndex = 17
        Me.txtBaseline.Text = "0"
        Me.txtBaseline.ToolTipString = "英文フォントの基線を何パーセント上にずらすかを設定します。"
        '
        'txtEscapement
        '
        Me.txtEscapement.DisableF2Edit = False
        Me.txtEscapement.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEscapement.Location = New System.Drawing.Point(168, 288)
        Me.txtEscapement.Maximum = 360.0!
        Me.txtEscapement.Minimum = -360.0!
        Me.txtEscapement.Name = "txtEscapement"
        Me.txtEscapement.Size = New System.Drawing.Size(68, 20)
        Me.txtEscapement.SmallChange = 10.0!
        Me.txtEscapement.SpinDisabled = False
        Me.txtEscapement.TabIndex = 14
        Me.txtEscapement.Text = "0"
        Me.txtEscapement.ToolTipString = "文字の回転角度を-360～360度の範囲で設定します。"
        '
        'txtRoundRadius
        '
        Me.txtRoundRadius.DisableF2Edit = False
        Me.txtRoundRadius.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRoundRadius.Location = New System.Drawing.Point(207, 32)
        Me.txtRoundRadius.Maximum = 100!
        Me.txtRoundRadius.Minimum = 0!
        Me.txtRoundRadius.Name = "txtRoundRadius"
        Me.txtRoundRadius.Size = New System.Drawing.Size(57, 20)
        Me.txtRoundRadius.SmallChange = 10.0!
        Me.txtRoundRadius.SpinDisabled = False
        Me.txtRoundRadius.TabIndex = 3
        Me.txtRoundRadius.Text = "50"
        Me.txtRoundRadius.ToolTipString = "角を丸める円の直径を短辺に対するパーセントで設定します。100のとき短辺は半円になります。"
        '
        'frmFund
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(380, 495)
        Me.Controls.Add(Me.chkImmediate)
        Me.Controls.Add(Me.cmbRadius)
        Me.Controls.Add(Me.txtExtra)
        Me.Controls.Add(Me.txtBaseline)
        Me.Controls.Add(Me.txtEscapement)
        Me.Controls.Add(Me.txtRoundRadius)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdEscapement)
        Me.Controls.Add(Me.txtCaption2)
        Me.Controls.Add(Me.lblPicInfo)
        Me.Controls.Add(Me.cmdOpenWindow)
        Me.Controls.Add(Me.pnlCode)
        Me.Controls.Add(Me.cmdCalc)
        Me.Controls.Add(Me.cmdLong)
        Me.Controls.Add(Me.cmdTag)
        Me.Controls.Add(Me.cmdCode)
        Me.Controls.Add(Me.cmdFont)
        Me.Controls.Add(Me.cmdPicture)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtCaption1)
        Me.Controls.Add(Me.lblFontNameSize)
        Me.Controls.Add(Me.GroupGVAlign)
        Me.Controls.Add(Me.chkNormal)
        Me.Controls.Add(Me.chkInvisible)
        Me.Controls.Add(Me.chkSWBorder)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblRoundRadius)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFund"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "基本図形の設定"
        Me.GroupGVAlign.ResumeLayout(False)
        Me.PopupMenuEdit.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.PopupMenuFont.ResumeLayout(False)
        Me.PopupMenuCode.ResumeLayout(False)
        Me.pnlCode.ResumeLayout(False)
        Me.PopupMenuTag.ResumeLayout(False)
        Me.PopupMenuPicture.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
