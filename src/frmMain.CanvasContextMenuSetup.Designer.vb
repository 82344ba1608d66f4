Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.PopupMenuFillVertical.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillVertical.Name = "PopupMenuFillVertical"
        Me.PopupMenuFillVertical.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillVertical.Text = "縦縞"
        '
        'PopupMenuFillRightDiagonal
        '
        Me.PopupMenuFillRightDiagonal.Image = CType(resources.GetObject("PopupMenuFillRightDiagonal.Image"), System.Drawing.Image)
        Me.PopupMenuFillRightDiagonal.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillRightDiagonal.Name = "PopupMenuFillRightDiagonal"
        Me.PopupMenuFillRightDiagonal.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillRightDiagonal.Text = "右斜め下"
        '
        'PopupMenuFillLeftDiagonal
        '
        Me.PopupMenuFillLeftDiagonal.Image = CType(resources.GetObject("PopupMenuFillLeftDiagonal.Image"), System.Drawing.Image)
        Me.PopupMenuFillLeftDiagonal.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillLeftDiagonal.Name = "PopupMenuFillLeftDiagonal"
        Me.PopupMenuFillLeftDiagonal.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillLeftDiagonal.Text = "左斜め下"
        '
        'PopupMenuFillCross
        '
        Me.PopupMenuFillCross.Image = CType(resources.GetObject("PopupMenuFillCross.Image"), System.Drawing.Image)
        Me.PopupMenuFillCross.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillCross.Name = "PopupMenuFillCross"
        Me.PopupMenuFillCross.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillCross.Text = "格子"
        '
        'PopupMenuFillDiagonalCross
        '
        Me.PopupMenuFillDiagonalCross.Image = CType(resources.GetObject("PopupMenuFillDiagonalCross.Image"), System.Drawing.Image)
        Me.PopupMenuFillDiagonalCross.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillDiagonalCross.Name = "PopupMenuFillDiagonalCross"
        Me.PopupMenuFillDiagonalCross.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillDiagonalCross.Text = "斜め格子"
        '
        'PopupMenuFillGradationRight
        '
        Me.PopupMenuFillGradationRight.Image = CType(resources.GetObject("PopupMenuFillGradationRight.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationRight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationRight.Name = "PopupMenuFillGradationRight"
        Me.PopupMenuFillGradationRight.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationRight.Text = "右グラデーション"
        '
        'PopupMenuFillGradationLeft
        '
        Me.PopupMenuFillGradationLeft.Image = CType(resources.GetObject("PopupMenuFillGradationLeft.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationLeft.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationLeft.Name = "PopupMenuFillGradationLeft"
        Me.PopupMenuFillGradationLeft.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationLeft.Text = "左グラデーション"
        '
        'PopupMenuFillGradationDown
        '
        Me.PopupMenuFillGradationDown.Image = CType(resources.GetObject("PopupMenuFillGradationDown.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationDown.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationDown.Name = "PopupMenuFillGradationDown"
        Me.PopupMenuFillGradationDown.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationDown.Text = "下グラデーション"
        '
        'PopupMenuFillGradationUp
        '
        Me.PopupMenuFillGradationUp.Image = CType(resources.GetObject("PopupMenuFillGradationUp.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationUp.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationUp.Name = "PopupMenuFillGradationUp"
        Me.PopupMenuFillGradationUp.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationUp.Text = "上グラデーション"
        '
        'PopupMenuFillGradationRightDown
        '
        Me.PopupMenuFillGradationRightDown.Image = CType(resources.GetObject("PopupMenuFillGradationRightDown.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationRightDown.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationRightDown.Name = "PopupMenuFillGradationRightDown"
        Me.PopupMenuFillGradationRightDown.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationRightDown.Text = "右下グラデーション"
        '
        'PopupMenuFillGradationRightUp
        '
        Me.PopupMenuFillGradationRightUp.Image = CType(resources.GetObject("PopupMenuFillGradationRightUp.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationRightUp.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationRightUp.Name = "PopupMenuFillGradationRightUp"
        Me.PopupMenuFillGradationRightUp.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationRightUp.Text = "右上グラデーション"
        '
        'PopupMenuFillGradationLeftDown
        '
        Me.PopupMenuFillGradationLeftDown.Image = CType(resources.GetObject("PopupMenuFillGradationLeftDown.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationLeftDown.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationLeftDown.Name = "PopupMenuFillGradationLeftDown"
        Me.PopupMenuFillGradationLeftDown.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationLeftDown.Text = "左下グラデーション"
        '
        'PopupMenuFillGradationLeftUp
        '
        Me.PopupMenuFillGradationLeftUp.Image = CType(resources.GetObject("PopupMenuFillGradationLeftUp.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationLeftUp.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationLeftUp.Name = "PopupMenuFillGradationLeftUp"
        Me.PopupMenuFillGradationLeftUp.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationLeftUp.Text = "左上グラデーション"
        '
        'PopupMenuFillGradationLeftRight
        '
        Me.PopupMenuFillGradationLeftRight.Image = CType(resources.GetObject("PopupMenuFillGradationLeftRight.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationLeftRight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationLeftRight.Name = "PopupMenuFillGradationLeftRight"
        Me.PopupMenuFillGradationLeftRight.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationLeftRight.Text = "左右グラデーション"
        '
        'PopupMenuFillGradationUpDown
        '
        Me.PopupMenuFillGradationUpDown.Image = CType(resources.GetObject("PopupMenuFillGradationUpDown.Image"), System.Drawing.Image)
        Me.PopupMenuFillGradationUpDown.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationUpDown.Name = "PopupMenuFillGradationUpDown"
        Me.PopupMenuFillGradationUpDown.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationUpDown.Text = "上下グラデーション"
        '
        'PopupMenuFillAlpha
        '
        Me.PopupMenuFillAlpha.Image = My.Resources.Resources.fill_alpha
        Me.PopupMenuFillAlpha.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillAlpha.Name = "PopupMenuFillAlpha"
        Me.PopupMenuFillAlpha.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillAlpha.Text = "半透明"
        '
        'PopupMenuFillGradationRect
        '
        Me.PopupMenuFillGradationRect.Image = My.Resources.Resources.fill_rectangle
        Me.PopupMenuFillGradationRect.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationRect.Name = "PopupMenuFillGradationRect"
        Me.PopupMenuFillGradationRect.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationRect.Text = "長方形グラデーション"
        '
        'PopupMenuFillGradationEllipse
        '
        Me.PopupMenuFillGradationEllipse.Image = My.Resources.Resources.fill_ellipse
        Me.PopupMenuFillGradationEllipse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuFillGradationEllipse.Name = "PopupMenuFillGradationEllipse"
        Me.PopupMenuFillGradationEllipse.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuFillGradationEllipse.Text = "楕円形グラデーション"
        '
        'ToolStripSeparator84
        '
        Me.ToolStripSeparator84.Name = "ToolStripSeparator84"
        Me.ToolStripSeparator84.Size = New System.Drawing.Size(167, 6)
        '
        'PopupMenuPolyFillWinding
        '
        Me.PopupMenuPolyFillWinding.Image = CType(resources.GetObject("PopupMenuPolyFillWinding.Image"), System.Drawing.Image)
        Me.PopupMenuPolyFillWinding.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuPolyFillWinding.Name = "PopupMenuPolyFillWinding"
        Me.PopupMenuPolyFillWinding.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuPolyFillWinding.Text = "囲い込み"
        '
        'PopupMenuPolyFillAlternate
        '
        Me.PopupMenuPolyFillAlternate.Image = CType(resources.GetObject("PopupMenuPolyFillAlternate.Image"), System.Drawing.Image)
        Me.PopupMenuPolyFillAlternate.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuPolyFillAlternate.Name = "PopupMenuPolyFillAlternate"
        Me.PopupMenuPolyFillAlternate.Size = New System.Drawing.Size(170, 22)
        Me.PopupMenuPolyFillAlternate.Text = "互い違い"
        '
        'btnFillColor
        '
        Me.btnFillColor.AutoSize = False
        Me.btnFillColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFillColor.Image = CType(resources.GetObject("btnFillColor.Image"), System.Drawing.Image)
        Me.btnFillColor.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnFillColor.Name = "btnFillColor"
        Me.btnFillColor.Size = New System.Drawing.Size(24, 23)
        Me.btnFillColor.Text = "ToolStripButton1"
        Me.btnFillColor.ToolTipText = "塗りつぶし色"
        '
        'btnBackColor
        '
        Me.btnBackColor.AutoSize = False
        Me.btnBackColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBackColor.Image = CType(resources.GetObject("btnBackColor.Image"), System.Drawing.Image)
        Me.btnBackColor.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnBackColor.Name = "btnBackColor"
        Me.btnBackColor.Size = New System.Drawing.Size(24, 23)
        Me.btnBackColor.Text = "ToolStripButton1"
        Me.btnBackColor.ToolTipText = "塗りつぶしの間隙色" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "文字背景の色" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "グラデーションの第２色"
        '
        'ToolStripSeparator74
        '
        Me.ToolStripSeparator74.Name = "ToolStripSeparator74"
        Me.ToolStripSeparator74.Size = New System.Drawing.Size(6, 26)
        '
        'btnFontName
        '
        Me.btnFontName.AutoSize = False
        Me.btnFontName.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuFont_Mincho, Me.PopupMenuFont_Gothic, Me.PopupMenuFont_PMincho, Me.PopupMenuFont_PGothic, Me.PopupMenuFont_Meiryo, Me.PopupMenuFont_Times, Me.PopupMenuFont_Arial, Me.PopupMenuFont_Courier, Me.PopupMenuFont_Tahoma, Me.PopupMenuFont_Symbol, Me.PopupMenuFont_User})
        Me.btnFontName.Name = "btnFontName"
        Me.btnFontName.Size = New System.Drawing.Size(128, 23)
        Me.btnFontName.ToolTipText = "書体"
        '
        'PopupMenuFont_Mincho
        '
        Me.PopupMenuFont_Mincho.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!)
        Me.PopupMenuFont_Mincho.Name = "PopupMenuFont_Mincho"
        Me.PopupMenuFont_Mincho.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Mincho.Text = "ＭＳ 明朝"
        '
        'PopupMenuFont_Gothic
        '
        Me.PopupMenuFont_Gothic.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.PopupMenuFont_Gothic.Name = "PopupMenuFont_Gothic"
        Me.PopupMenuFont_Gothic.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Gothic.Text = "ＭＳ ゴシック"
        '
        'PopupMenuFont_PMincho
        '
        Me.PopupMenuFont_PMincho.Font = New System.Drawing.Font("ＭＳ Ｐ明朝", 9.0!)
        Me.PopupMenuFont_PMincho.Name = "PopupMenuFont_PMincho"
        Me.PopupMenuFont_PMincho.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_PMincho.Text = "ＭＳ Ｐ明朝"
        '
        'PopupMenuFont_PGothic
        '
        Me.PopupMenuFont_PGothic.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!)
        Me.PopupMenuFont_PGothic.Name = "PopupMenuFont_PGothic"
        Me.PopupMenuFont_PGothic.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_PGothic.Text = "ＭＳ Ｐゴシック"
        '
        'PopupMenuFont_Meiryo
        '
        Me.PopupMenuFont_Meiryo.Name = "PopupMenuFont_Meiryo"
        Me.PopupMenuFont_Meiryo.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Meiryo.Text = "メイリオ"
        '
        'PopupMenuFont_Times
        '
        Me.PopupMenuFont_Times.Font = New System.Drawing.Font("Times New Roman", 9.0!)
        Me.PopupMenuFont_Times.Name = "PopupMenuFont_Times"
        Me.PopupMenuFont_Times.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Times.Text = "Times New Roman"
        '
        'PopupMenuFont_Arial
        '
        Me.PopupMenuFont_Arial.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.PopupMenuFont_Arial.Name = "PopupMenuFont_Arial"
        Me.PopupMenuFont_Arial.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Arial.Text = "Arial"
        '
        'PopupMenuFont_Courier
        '
        Me.PopupMenuFont_Courier.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.PopupMenuFont_Courier.Name = "PopupMenuFont_Courier"
        Me.PopupMenuFont_Courier.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Courier.Text = "Courier New"
        '
        'PopupMenuFont_Tahoma
        '
        Me.PopupMenuFont_Tahoma.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.PopupMenuFont_Tahoma.Name = "PopupMenuFont_Tahoma"
        Me.PopupMenuFont_Tahoma.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Tahoma.Text = "Tahoma"
        '
        'PopupMenuFont_Symbol
        '
        Me.PopupMenuFont_Symbol.Name = "PopupMenuFont_Symbol"
        Me.PopupMenuFont_Symbol.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_Symbol.Text = "Symbol"
        '
        'PopupMenuFont_User
        '
        Me.PopupMenuFont_User.Name = "PopupMenuFont_User"
        Me.PopupMenuFont_User.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuFont_User.Text = "指定..."
        '
        'btnFontSize
        '
        Me.btnFontSize.AutoSize = False
        Me.btnFontSize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.btnFontSize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFontSize.Name = "btnFontSize"
        Me.btnFontSize.Size = New System.Drawing.Size(48, 23)
        Me.btnFontSize.ToolTipText = "文字サイズ"
        '
        'btnBold
        '
        Me.btnBold.AutoSize = False
        Me.btnBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBold.Image = CType(resources.GetObject("btnBold.Image"), System.Drawing.Image)
        Me.btnBold.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnBold.Name = "btnBold"
        Me.btnBold.Size = New System.Drawing.Size(24, 23)
        Me.btnBold.Text = "ToolStripButton1"
        Me.btnBold.ToolTipText = "太字(Ctrl+B)"
        '
        'btnItalic
        '
        Me.btnItalic.AutoSize = False
        Me.btnItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnItalic.Image = CType(resources.GetObject("btnItalic.Image"), System.Drawing.Image)
        Me.btnItalic.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnItalic.Name = "btnItalic"
        Me.btnItalic.Size = New System.Drawing.Size(24, 23)
        Me.btnItalic.Text = "ToolStripButton1"
        Me.btnItalic.ToolTipText = "斜体(Ctrl+I)"
        '
        'btnTextColor
        '
        Me.btnTextColor.AutoSize = False
        Me.btnTextColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTextColor.Image = CType(resources.GetObject("btnTextColor.Image"), System.Drawing.Image)
        Me.btnTextColor.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnTextColor.Name = "btnTextColor"
        Me.btnTextColor.Size = New System.Drawing.Size(24, 23)
        Me.btnTextColor.Text = "ToolStripButton1"
        Me.btnTextColor.ToolTipText = "文字の色"
        '
        'btnTextAlign
        '
        Me.btnTextAlign.AutoSize = False
        Me.btnTextAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTextAlign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuTextEdit, Me.PopupMenuTextPaste, Me.ToolStripSeparator85, Me.PopupMenuTextAlign_Top, Me.PopupMenuTextAlign_VCenter, Me.PopupMenuTextAlign_Bottom, Me.ToolStripSeparator86, Me.PopupMenuTextAlign_Left, Me.PopupMenuTextAlign_HCenter, Me.PopupMenuTextAlign_Right, Me.PopupMenuTextAlign_Both})
        Me.btnTextAlign.Image = CType(resources.GetObject("btnTextAlign.Image"), System.Drawing.Image)
        Me.btnTextAlign.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnTextAlign.Name = "btnTextAlign"
        Me.btnTextAlign.ShowDropDownArrow = False
        Me.btnTextAlign.Size = New System.Drawing.Size(24, 23)
        Me.btnTextAlign.Text = "ToolStripButton1"
        Me.btnTextAlign.ToolTipText = "テキストの配置"
        '
        'PopupMenuTextEdit
        '
        Me.PopupMenuTextEdit.Image = CType(resources.GetObject("PopupMenuTextEdit.Image"), System.Drawing.Image)
        Me.PopupMenuTextEdit.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuTextEdit.Name = "PopupMenuTextEdit"
        Me.PopupMenuTextEdit.ShortcutKeyDisplayString = "Ctrl+T"
        Me.PopupMenuTextEdit.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextEdit.Text = "テキストの編集..."
        '
        'PopupMenuTextPaste
        '
        Me.PopupMenuTextPaste.Image = My.Resources.Resources.TBR_PASTE
        Me.PopupMenuTextPaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuTextPaste.Name = "PopupMenuTextPaste"
        Me.PopupMenuTextPaste.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextPaste.Text = "テキストの貼り付け"
        '
        'ToolStripSeparator85
        '
        Me.ToolStripSeparator85.Name = "ToolStripSeparator85"
        Me.ToolStripSeparator85.Size = New System.Drawing.Size(188, 6)
        '
        'PopupMenuTextAlign_Top
        '
        Me.PopupMenuTextAlign_Top.Image = My.Resources.Resources.TA_TOP
        Me.PopupMenuTextAlign_Top.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PopupMenuTextAlign_Top.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_Top.Name = "PopupMenuTextAlign_Top"
        Me.PopupMenuTextAlign_Top.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_Top.Text = "上揃え"
        '
        'PopupMenuTextAlign_VCenter
        '
        Me.PopupMenuTextAlign_VCenter.Image = My.Resources.Resources.TA_MIDDLE
        Me.PopupMenuTextAlign_VCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PopupMenuTextAlign_VCenter.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_VCenter.Name = "PopupMenuTextAlign_VCenter"
        Me.PopupMenuTextAlign_VCenter.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_VCenter.Text = "縦中央"
        '
        'PopupMenuTextAlign_Bottom
        '
        Me.PopupMenuTextAlign_Bottom.Image = My.Resources.Resources.TA_BOTTOM
        Me.PopupMenuTextAlign_Bottom.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PopupMenuTextAlign_Bottom.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_Bottom.Name = "PopupMenuTextAlign_Bottom"
        Me.PopupMenuTextAlign_Bottom.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_Bottom.Text = "下揃え"
        '
        'ToolStripSeparator86
        '
        Me.ToolStripSeparator86.Name = "ToolStripSeparator86"
        Me.ToolStripSeparator86.Size = New System.Drawing.Size(188, 6)
        '
        'PopupMenuTextAlign_Left
        '
        Me.PopupMenuTextAlign_Left.Image = My.Resources.Resources.TA_LEFT
        Me.PopupMenuTextAlign_Left.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PopupMenuTextAlign_Left.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_Left.Name = "PopupMenuTextAlign_Left"
        Me.PopupMenuTextAlign_Left.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_Left.Text = "左揃え"
        '
        'PopupMenuTextAlign_HCenter
        '
        Me.PopupMenuTextAlign_HCenter.Image = My.Resources.Resources.TA_CENTER
        Me.PopupMenuTextAlign_HCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PopupMenuTextAlign_HCenter.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_HCenter.Name = "PopupMenuTextAlign_HCenter"
        Me.PopupMenuTextAlign_HCenter.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_HCenter.Text = "横中央"
        '
        'PopupMenuTextAlign_Right
        '
        Me.PopupMenuTextAlign_Right.Image = My.Resources.Resources.TA_RIGHT
        Me.PopupMenuTextAlign_Right.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PopupMenuTextAlign_Right.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_Right.Name = "PopupMenuTextAlign_Right"
        Me.PopupMenuTextAlign_Right.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_Right.Text = "右揃え"
        '
        'PopupMenuTextAlign_Both
        '
        Me.PopupMenuTextAlign_Both.Image = My.Resources.Resources.TA_BOTH
        Me.PopupMenuTextAlign_Both.ImageTransparentColor = System.Drawing.Color.Red
        Me.PopupMenuTextAlign_Both.Name = "PopupMenuTextAlign_Both"
        Me.PopupMenuTextAlign_Both.Size = New System.Drawing.Size(191, 22)
        Me.PopupMenuTextAlign_Both.Text = "両端揃え"
        '
        'ToolStripSeparator75
        '
        Me.ToolStripSeparator75.Name = "ToolStripSeparator75"
        Me.ToolStripSeparator75.Size = New System.Drawing.Size(6, 26)
        '
        'btnSelectAlternate
        '
        Me.btnSelectAlternate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSelectAlternate.Image = My.Resources.Resources.TBR_SELECT
        Me.btnSelectAlternate.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnSelectAlternate.Name = "btnSelectAlternate"
        Me.btnSelectAlternate.Size = New System.Drawing.Size(23, 23)
        Me.btnSelectAlternate.Text = "ToolStripButton1"
        Me.btnSelectAlternate.ToolTipText = "次の候補を選択(\)"
        '
        'btnFrontMost
        '
        Me.btnFrontMost.AutoSize = False
        Me.btnFrontMost.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFrontMost.Image = CType(resources.GetObject("btnFrontMost.Image"), System.Drawing.Image)
        Me.btnFrontMost.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnFrontMost.Name = "btnFrontMost"
        Me.btnFrontMost.Size = New System.Drawing.Size(24, 23)
        Me.btnFrontMost.Text = "ToolStripButton1"
        Me.btnFrontMost.ToolTipText = "最前面に移動([)"
        '
        'btnBackMost
        '
        Me.btnBackMost.AutoSize = False
        Me.btnBackMost.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBackMost.Image = CType(resources.GetObject("btnBackMost.Image"), System.Drawing.Image)
        Me.btnBackMost.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnBackMost.Name = "btnBackMost"
        Me.btnBackMost.Size = New System.Drawing.Size(24, 23)
        Me.btnBackMost.Text = "ToolStripButton1"
        Me.btnBackMost.ToolTipText = "最背面に移動(])"
        '
        'btnGroup
        '
        Me.btnGroup.AutoSize = False
        Me.btnGroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGroup.Image = CType(resources.GetObject("btnGroup.Image"), System.Drawing.Image)
        Me.btnGroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnGroup.Name = "btnGroup"
        Me.btnGroup.Size = New System.Drawing.Size(24, 23)
        Me.btnGroup.Text = "ToolStripButton1"
        Me.btnGroup.ToolTipText = "グループ化(Ctrl+G)"
        '
        'btnUngroup
        '
        Me.btnUngroup.AutoSize = False
        Me.btnUngroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnUngroup.Image = CType(resources.GetObject("btnUngroup.Image"), System.Drawing.Image)
        Me.btnUngroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnUngroup.Name = "btnUngroup"
        Me.btnUngroup.Size = New System.Drawing.Size(24, 23)
        Me.btnUngroup.Text = "ToolStripButton1"
        Me.btnUngroup.ToolTipText = "グループ解除(Ctrl+H)"
        '
        'btnRegroup
        '
        Me.btnRegroup.AutoSize = False
        Me.btnRegroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRegroup.Image = CType(resources.GetObject("btnRegroup.Image"), System.Drawing.Image)
        Me.btnRegroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnRegroup.Name = "btnRegroup"
        Me.btnRegroup.Size = New System.Drawing.Size(24, 23)
        Me.btnRegroup.Text = "ToolStripButton1"
        Me.btnRegroup.ToolTipText = "再グループ化(Ctrl+R)"
        '
        'ToolStripSeparator76
        '
        Me.ToolStripSeparator76.Name = "ToolStripSeparator76"
        Me.ToolStripSeparator76.Size = New System.Drawing.Size(6, 26)
        '
        'btnFlipLR
        '
        Me.btnFlipLR.AutoSize = False
        Me.btnFlipLR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFlipLR.Image = CType(resources.GetObject("btnFlipLR.Image"), System.Drawing.Image)
        Me.btnFlipLR.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnFlipLR.Name = "btnFlipLR"
        Me.btnFlipLR.Size = New System.Drawing.Size(24, 23)
        Me.btnFlipLR.Text = "ToolStripButton1"
        Me.btnFlipLR.ToolTipText = "左右反転"
        '
        'btnFlipUD
        '
        Me.btnFlipUD.AutoSize = False
        Me.btnFlipUD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFlipUD.Image = CType(resources.GetObject("btnFlipUD.Image"), System.Drawing.Image)
        Me.btnFlipUD.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnFlipUD.Name = "btnFlipUD"
        Me.btnFlipUD.Size = New System.Drawing.Size(24, 23)
        Me.btnFlipUD.Text = "ToolStripButton1"
        Me.btnFlipUD.ToolTipText = "上下反転"
        '
        'btnRotateL
        '
        Me.btnRotateL.AutoSize = False
        Me.btnRotateL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRotateL.Image = CType(resources.GetObject("btnRotateL.Image"), System.Drawing.Image)
        Me.btnRotateL.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnRotateL.Name = "btnRotateL"
        Me.btnRotateL.Size = New System.Drawing.Size(24, 23)
        Me.btnRotateL.Text = "ToolStripButton1"
        Me.btnRotateL.ToolTipText = "左回転"
        '
        'btnRotateR
        '
        Me.btnRotateR.AutoSize = False
        Me.btnRotateR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRotateR.Image = CType(resources.GetObject("btnRotateR.Image"), System.Drawing.Image)
        Me.btnRotateR.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnRotateR.Name = "btnRotateR"
        Me.btnRotateR.Size = New System.Drawing.Size(24, 23)
        Me.btnRotateR.Text = "ToolStripButton1"
        Me.btnRotateR.ToolTipText = "右回転"
        '
        'ToolStripSeparator77
        '
        Me.ToolStripSeparator77.Name = "ToolStripSeparator77"
        Me.ToolStripSeparator77.Size = New System.Drawing.Size(6, 26)
        '
        'btnGridAlign
        '
        Me.btnGridAlign.AutoSize = False
        Me.btnGridAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGridAlign.Image = CType(resources.GetObject("btnGridAlign.Image"), System.Drawing.Image)
        Me.btnGridAlign.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnGridAlign.Name = "btnGridAlign"
        Me.btnGridAlign.Size = New System.Drawing.Size(24, 23)
        Me.btnGridAlign.Text = "ToolStripButton1"
        Me.btnGridAlign.ToolTipText = "グリッドに合わせる(F8)"
        '
        'btnStartEnd
        '
        Me.btnStartEnd.AutoSize = False
        Me.btnStartEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStartEnd.Image = CType(resources.GetObject("btnStartEnd.Image"), System.Drawing.Image)
        Me.btnStartEnd.ImageTransparentColor = System.Drawing.Color.Lime
        Me.btnStartEnd.Name = "btnStartEnd"
        Me.btnStartEnd.Size = New System.Drawing.Size(24, 23)
        Me.btnStartEnd.Text = "ToolStripButton1"
        Me.btnStartEnd.ToolTipText = "非選択オブジェクトの始点と終点の表示"
        '
        'picHome
        '
        Me.picHome.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picHome.Controls.Add(Me.picCanvas2)
        Me.picHome.Controls.Add(Me.picName)
        Me.picHome.Controls.Add(Me.picCanvas)
        Me.picHome.Location = New System.Drawing.Point(340, 56)
        Me.picHome.Name = "picHome"
        Me.picHome.Size = New System.Drawing.Size(240, 212)
        Me.picHome.TabIndex = 7
        '
        'picCanvas2
        '
        Me.picCanvas2.BackColor = System.Drawing.Color.White
        Me.picCanvas2.Location = New System.Drawing.Point(44, 144)
        Me.picCanvas2.Name = "picCanvas2"
        Me.picCanvas2.Size = New System.Drawing.Size(159, 59)
        Me.picCanvas2.TabIndex = 12
        Me.picCanvas2.TabStop = False
        Me.picCanvas2.Visible = False
        '
        'picName
        '
        Me.picName.Enabled = False
        Me.picName.Location = New System.Drawing.Point(83, 94)
        Me.picName.Name = "picName"
        Me.picName.Size = New System.Drawing.Size(70, 20)
        Me.picName.TabIndex = 11
        Me.picName.TabStop = False
        Me.picName.Visible = False
        '
        'picCanvas
        '
        Me.picCanvas.BackColor = System.Drawing.Color.White
        Me.picCanvas.Location = New System.Drawing.Point(44, 20)
        Me.picCanvas.Name = "picCanvas"
        Me.picCanvas.Size = New System.Drawing.Size(160, 115)
        Me.picCanvas.TabIndex = 0
        Me.picCanvas.TabStop = False
        '
        'PopupMenuBackColor
        '
        Me.PopupMenuBackColor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuSetBackColor})
        Me.PopupMenuBackColor.Name = "PopupMenuBackColor"
        Me.PopupMenuBackColor.Size = New System.Drawing.Size(121, 26)
        '
        'PopupMenuSetBackColor
        '
        Me.PopupMenuSetBackColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuBackColor_Default, Me.PopupMenuBackColor_User})
        Me.PopupMenuSetBackColor.Name = "PopupMenuSetBackColor"
        Me.PopupMenuSetBackColor.Size = New System.Drawing.Size(120, 22)
        Me.PopupMenuSetBackColor.Text = "色の設定"
        '
        'PopupMenuBackColor_Default
        '
        Me.PopupMenuBackColor_Default.Name = "PopupMenuBackColor_Default"
        Me.PopupMenuBackColor_Default.Size = New System.Drawing.Size(192, 22)
        Me.PopupMenuBackColor_Default.Text = "規定色(ボタンの表面色)"
        '
        'PopupMenuBackColor_User
        '
        Me.PopupMenuBackColor_User.Name = "PopupMenuBackColor_User"
        Me.PopupMenuBackColor_User.Size = New System.Drawing.Size(192, 22)
        Me.PopupMenuBackColor_User.Text = "任意指定..."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "mfx"
        Me.OpenFileDialog1.Filter = "mfxファイル|*.mfx|すべて|*.*"
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'FontDialog1
        '
        Me.FontDialog1.ShowColor = True
        '
        'imgLineStyle
        '
        Me.imgLineStyle.ImageStream = CType(resources.GetObject("imgLineStyle.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLineStyle.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLineStyle.Images.SetKeyName(0, "Solid")
        Me.imgLineStyle.Images.SetKeyName(1, "Dash")
        Me.imgLineStyle.Images.SetKeyName(2, "Dot")
        Me.imgLineStyle.Images.SetKeyName(3, "DashDot")
        Me.imgLineStyle.Images.SetKeyName(4, "DashDotDot")
        Me.imgLineStyle.Images.SetKeyName(5, "InsideSolid")
        Me.imgLineStyle.Images.SetKeyName(6, "Circle")
        Me.imgLineStyle.Images.SetKeyName(7, "Box")
        Me.imgLineStyle.Images.SetKeyName(8, "Triangle")
        Me.imgLineStyle.Images.SetKeyName(9, "Rhombus")
        Me.imgLineStyle.Images.SetKeyName(10, "Cross")
        Me.imgLineStyle.Images.SetKeyName(11, "Plus")
        Me.imgLineStyle.Images.SetKeyName(12, "ArrowNone")
        Me.imgLineStyle.Images.SetKeyName(13, "ArrowLine")
        Me.imgLineStyle.Images.SetKeyName(14, "ArrowTriangle")
        Me.imgLineStyle.Images.SetKeyName(15, "ArrowSharp")
        Me.imgLineStyle.Images.SetKeyName(16, "ArrowCircle")
        Me.imgLineStyle.Images.SetKeyName(17, "ArrowSmallCircle")
        Me.imgLineStyle.Images.SetKeyName(18, "ArrowStop")
        Me.imgLineStyle.Images.SetKeyName(19, "GeoRound")
        Me.imgLineStyle.Images.SetKeyName(20, "GeoBox")
        Me.imgLineStyle.Images.SetKeyName(21, "GeoFlat")
        '
        'lbPage
        '
        Me.lbPage.FormattingEnabled = True
        Me.lbPage.ItemHeight = 12
        Me.lbPage.Location = New System.Drawing.Point(4, 276)
        Me.lbPage.Name = "lbPage"
        Me.lbPage.Size = New System.Drawing.Size(89, 220)
        Me.lbPage.TabIndex = 9
        Me.lbPage.Visible = False
        '
        'lbFontSize
        '
        Me.lbFontSize.FormattingEnabled = True
        Me.lbFontSize.ItemHeight = 12
        Me.lbFontSize.Location = New System.Drawing.Point(278, 278)
        Me.lbFontSize.Name = "lbFontSize"
        Me.lbFontSize.Size = New System.Drawing.Size(54, 220)
        Me.lbFontSize.TabIndex = 11
        Me.lbFontSize.Visible = False
        '
        'txtLink
        '
        Me.txtLink.Location = New System.Drawing.Point(12, 232)
        Me.txtLink.Name = "txtLink"
        Me.txtLink.Size = New System.Drawing.Size(68, 19)
        Me.txtLink.TabIndex = 12
        Me.txtLink.Visible = False
        '
        'picThumbnail
        '
        Me.picThumbnail.AllowDrop = True
        Me.picThumbnail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picThumbnail.ContextMenuStrip = Me.PopupMenuBackColor
        Me.picThumbnail.Location = New System.Drawing.Point(MENU_LINESTYLE_WIDTH, 56)
        Me.picThumbnail.Name = "picThumbnail"
        Me.picThumbnail.Size = New System.Drawing.Size(212, 212)
        Me.picThumbnail.TabIndex = 13
        Me.picThumbnail.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.AllowCurrentPage = True
        Me.PrintDialog1.AllowPrintToFile = False
        Me.PrintDialog1.AllowSelection = True
        Me.PrintDialog1.AllowSomePages = True
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PopupMenuMouse
        '
        Me.PopupMenuMouse.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuCut, Me.PMenuCopy, Me.PMenuCopyAppend, Me.PMenuPaste, Me.PMenuPasteStyle, Me.ToolStripSeparator96, Me.PMenuConvert, Me.PMenuLineColor, Me.PMenuFillColor, Me.PMenuObjectName, Me.ToolStripSeparator97, Me.PMenuFrontMost, Me.PMenuBackMost, Me.PMenuGroup, Me.PMenuUngroup, Me.PMenuRegroup, Me.ToolStripSeparator98, Me.PMenuTransform, Me.PMenuMove, Me.PMenuTextAlign_Bar, Me.PMenuTextAlign})
        Me.PopupMenuMouse.Name = "PopupMenuMouse"
        Me.PopupMenuMouse.Size = New System.Drawing.Size(198, 402)
        '
        'PMenuCut
        '
        Me.PMenuCut.Image = CType(resources.GetObject("PMenuCut.Image"), System.Drawing.Image)
        Me.PMenuCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuCut.Name = "PMenuCut"
        Me.PMenuCut.Size = New System.Drawing.Size(197, 22)
        Me.PMenuCut.Text = "切り取り(&T)"
        '
        'PMenuCopy
        '
        Me.PMenuCopy.Image = CType(resources.GetObject("PMenuCopy.Image"), System.Drawing.Image)
        Me.PMenuCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuCopy.Name = "PMenuCopy"
        Me.PMenuCopy.Size = New System.Drawing.Size(197, 22)
        Me.PMenuCopy.Text = "コピー(&C)"
        '
        'PMenuCopyAppend
        '
        Me.PMenuCopyAppend.Image = CType(resources.GetObject("PMenuCopyAppend.Image"), System.Drawing.Image)
        Me.PMenuCopyAppend.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuCopyAppend.Name = "PMenuCopyAppend"
        Me.PMenuCopyAppend.Size = New System.Drawing.Size(197, 22)
        Me.PMenuCopyAppend.Text = "追加コピー(&D)"
        '
        'PMenuPaste
        '
        Me.PMenuPaste.Image = CType(resources.GetObject("PMenuPaste.Image"), System.Drawing.Image)
        Me.PMenuPaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPaste.Name = "PMenuPaste"
        Me.PMenuPaste.Size = New System.Drawing.Size(197, 22)
        Me.PMenuPaste.Text = "貼り付け(&P)"
        '
        'PMenuPasteStyle
        '
        Me.PMenuPasteStyle.Image = CType(resources.GetObject("PMenuPasteStyle.Image"), System.Drawing.Image)
        Me.PMenuPasteStyle.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPasteStyle.Name = "PMenuPasteStyle"
        Me.PMenuPasteStyle.Size = New System.Drawing.Size(197, 22)
        Me.PMenuPasteStyle.Text = "スタイルの貼り付け(&E)"
        '
        'ToolStripSeparator96
        '
        Me.ToolStripSeparator96.Name = "ToolStripSeparator96"
        Me.ToolStripSeparator96.Size = New System.Drawing.Size(194, 6)
        '
        'PMenuConvert
        '
        Me.PMenuConvert.Image = CType(resources.GetObject("PMenuConvert.Image"), System.Drawing.Image)
        Me.PMenuConvert.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuConvert.Name = "PMenuConvert"
        Me.PMenuConvert.Size = New System.Drawing.Size(197, 22)
        Me.PMenuConvert.Text = "図形の設定(&V)..."
        '
        'PMenuLineColor
        '
        Me.PMenuLineColor.Image = CType(resources.GetObject("PMenuLineColor.Image"), System.Drawing.Image)
        Me.PMenuLineColor.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuLineColor.Name = "PMenuLineColor"
        Me.PMenuLineColor.Size = New System.Drawing.Size(197, 22)
        Me.PMenuLineColor.Text = "線の色(&L)..."
        '
        'PMenuFillColor
        '
        Me.PMenuFillColor.Image = CType(resources.GetObject("PMenuFillColor.Image"), System.Drawing.Image)
        Me.PMenuFillColor.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuFillColor.Name = "PMenuFillColor"
        Me.PMenuFillColor.Size = New System.Drawing.Size(197, 22)
        Me.PMenuFillColor.Text = "塗りつぶしの色(&I)..."
        '
        'PMenuObjectName
        '
        Me.PMenuObjectName.Name = "PMenuObjectName"
        Me.PMenuObjectName.Size = New System.Drawing.Size(197, 22)
        Me.PMenuObjectName.Text = "オブジェクト名の設定(&N)..."
        '
        'ToolStripSeparator97
        '
        Me.ToolStripSeparator97.Name = "ToolStripSeparator97"
        Me.ToolStripSeparator97.Size = New System.Drawing.Size(194, 6)
        '
        'PMenuFrontMost
        '
        Me.PMenuFrontMost.Image = CType(resources.GetObject("PMenuFrontMost.Image"), System.Drawing.Image)
        Me.PMenuFrontMost.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuFrontMost.Name = "PMenuFrontMost"
        Me.PMenuFrontMost.Size = New System.Drawing.Size(197, 22)
        Me.PMenuFrontMost.Text = "最前面に移動(&F)"
        '
        'PMenuBackMost
        '
        Me.PMenuBackMost.Image = CType(resources.GetObject("PMenuBackMost.Image"), System.Drawing.Image)
        Me.PMenuBackMost.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuBackMost.Name = "PMenuBackMost"
        Me.PMenuBackMost.Size = New System.Drawing.Size(197, 22)
        Me.PMenuBackMost.Text = "最背面に移動(&B)"
        '
        'PMenuGroup
        '
        Me.PMenuGroup.Image = CType(resources.GetObject("PMenuGroup.Image"), System.Drawing.Image)
        Me.PMenuGroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuGroup.Name = "PMenuGroup"
        Me.PMenuGroup.Size = New System.Drawing.Size(197, 22)
        Me.PMenuGroup.Text = "グループ化(&G)"
        '
        'PMenuUngroup
        '
        Me.PMenuUngroup.Image = CType(resources.GetObject("PMenuUngroup.Image"), System.Drawing.Image)
        Me.PMenuUngroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuUngroup.Name = "PMenuUngroup"
        Me.PMenuUngroup.Size = New System.Drawing.Size(197, 22)
        Me.PMenuUngroup.Text = "グループ解除(&H)"
        '
        'PMenuRegroup
        '
        Me.PMenuRegroup.Image = CType(resources.GetObject("PMenuRegroup.Image"), System.Drawing.Image)
        Me.PMenuRegroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuRegroup.Name = "PMenuRegroup"
        Me.PMenuRegroup.Size = New System.Drawing.Size(197, 22)
        Me.PMenuRegroup.Text = "再グループ化(&R)"
        '
        'ToolStripSeparator98
        '
        Me.ToolStripSeparator98.Name = "ToolStripSeparator98"
        Me.ToolStripSeparator98.Size = New System.Drawing.Size(194, 6)
        '
        'PMenuTransform
        '
        Me.PMenuTransform.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuFlipLR, Me.PMenuFlipUD, Me.PMenuRotateL, Me.PMenuRotateR})
        Me.PMenuTransform.Name = "PMenuTransform"
        Me.PMenuTransform.Size = New System.Drawing.Size(197, 22)
        Me.PMenuTransform.Text = "変形(&O)"
        '
        'PMenuFlipLR
        '
        Me.PMenuFlipLR.Image = CType(resources.GetObject("PMenuFlipLR.Image"), System.Drawing.Image)
        Me.PMenuFlipLR.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuFlipLR.Name = "PMenuFlipLR"
        Me.PMenuFlipLR.Size = New System.Drawing.Size(142, 22)
        Me.PMenuFlipLR.Text = "左右反転(&H)"
        '
        'PMenuFlipUD
        '
        Me.PMenuFlipUD.Image = CType(resources.GetObject("PMenuFlipUD.Image"), System.Drawing.Image)
        Me.PMenuFlipUD.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuFlipUD.Name = "PMenuFlipUD"
        Me.PMenuFlipUD.Size = New System.Drawing.Size(142, 22)
        Me.PMenuFlipUD.Text = "上下反転(&V)"
        '
        'PMenuRotateL
        '
        Me.PMenuRotateL.Image = CType(resources.GetObject("PMenuRotateL.Image"), System.Drawing.Image)
        Me.PMenuRotateL.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuRotateL.Name = "PMenuRotateL"
        Me.PMenuRotateL.Size = New System.Drawing.Size(142, 22)
        Me.PMenuRotateL.Text = "左90°回転(&L)"
        '
        'PMenuRotateR
        '
        Me.PMenuRotateR.Image = CType(resources.GetObject("PMenuRotateR.Image"), System.Drawing.Image)
        Me.PMenuRotateR.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuRotateR.Name = "PMenuRotateR"
        Me.PMenuRotateR.Size = New System.Drawing.Size(142, 22)
        Me.PMenuRotateR.Text = "右90°回転(&R)"
        '
        'PMenuMove
        '
        Me.PMenuMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuMoveCenter, Me.PMenuMoveHorzCenter, Me.PMenuMoveVertCenter, Me.ToolStripSeparator99, Me.PMenuMoveOnCanvas, Me.PMenuMoveOnAxis, Me.ToolStripSeparator100, Me.PMenuMoveToGuideCenter, Me.PMenuMoveToGuideStart, Me.PMenuMoveToGuideEnd})
        Me.PMenuMove.Name = "PMenuMove"
        Me.PMenuMove.Size = New System.Drawing.Size(197, 22)
        Me.PMenuMove.Text = "移動(&M)"
        '
        'PMenuMoveCenter
        '
        Me.PMenuMoveCenter.Image = CType(resources.GetObject("PMenuMoveCenter.Image"), System.Drawing.Image)
        Me.PMenuMoveCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveCenter.Name = "PMenuMoveCenter"
        Me.PMenuMoveCenter.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveCenter.Text = "キャンバスの中央に(&C)"
        '
        'PMenuMoveHorzCenter
        '
        Me.PMenuMoveHorzCenter.Image = CType(resources.GetObject("PMenuMoveHorzCenter.Image"), System.Drawing.Image)
        Me.PMenuMoveHorzCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveHorzCenter.Name = "PMenuMoveHorzCenter"
        Me.PMenuMoveHorzCenter.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveHorzCenter.Text = "キャンバスの横中央に(&H)"
        '
        'PMenuMoveVertCenter
        '
        Me.PMenuMoveVertCenter.Image = CType(resources.GetObject("PMenuMoveVertCenter.Image"), System.Drawing.Image)
        Me.PMenuMoveVertCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveVertCenter.Name = "PMenuMoveVertCenter"
        Me.PMenuMoveVertCenter.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveVertCenter.Text = "キャンバスの縦中央に(&V)"
        '
        'ToolStripSeparator99
        '
        Me.ToolStripSeparator99.Name = "ToolStripSeparator99"
        Me.ToolStripSeparator99.Size = New System.Drawing.Size(264, 6)
        '
        'PMenuMoveOnCanvas
        '
        Me.PMenuMoveOnCanvas.Image = CType(resources.GetObject("PMenuMoveOnCanvas.Image"), System.Drawing.Image)
        Me.PMenuMoveOnCanvas.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveOnCanvas.Name = "PMenuMoveOnCanvas"
        Me.PMenuMoveOnCanvas.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveOnCanvas.Text = "キャンバス上で位置を指定(&O)..."
        '
        'PMenuMoveOnAxis
        '
        Me.PMenuMoveOnAxis.Image = CType(resources.GetObject("PMenuMoveOnAxis.Image"), System.Drawing.Image)
        Me.PMenuMoveOnAxis.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveOnAxis.Name = "PMenuMoveOnAxis"
        Me.PMenuMoveOnAxis.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveOnAxis.Text = "座標軸上で位置を指定(&A)..."
        '
        'ToolStripSeparator100
        '
        Me.ToolStripSeparator100.Name = "ToolStripSeparator100"
        Me.ToolStripSeparator100.Size = New System.Drawing.Size(264, 6)
        '
        'PMenuMoveToGuideCenter
        '
        Me.PMenuMoveToGuideCenter.Image = My.Resources.Resources.menu_aln5
        Me.PMenuMoveToGuideCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveToGuideCenter.Name = "PMenuMoveToGuideCenter"
        Me.PMenuMoveToGuideCenter.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveToGuideCenter.Text = "中心をガイド線の交点に(&G)"
        '
        'PMenuMoveToGuideStart
        '
        Me.PMenuMoveToGuideStart.Image = My.Resources.Resources.menu_aln7
        Me.PMenuMoveToGuideStart.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveToGuideStart.Name = "PMenuMoveToGuideStart"
        Me.PMenuMoveToGuideStart.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveToGuideStart.Text = "始点または左上隅をガイド線の交点に(&X)"
        '
        'PMenuMoveToGuideEnd
        '
        Me.PMenuMoveToGuideEnd.Image = My.Resources.Resources.menu_aln3
        Me.PMenuMoveToGuideEnd.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuMoveToGuideEnd.Name = "PMenuMoveToGuideEnd"
        Me.PMenuMoveToGuideEnd.Size = New System.Drawing.Size(267, 22)
        Me.PMenuMoveToGuideEnd.Text = "終点または右下隅をガイド線の交点に(&Y)"
        '
        'PMenuTextAlign_Bar
        '
        Me.PMenuTextAlign_Bar.Name = "PMenuTextAlign_Bar"
        Me.PMenuTextAlign_Bar.Size = New System.Drawing.Size(194, 6)
        Me.PMenuTextAlign_Bar.Visible = False
        '
        'PMenuTextAlign
        '
        Me.PMenuTextAlign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuTextAlign_Top, Me.PMenuTextAlign_Middle, Me.PMenuTextAlign_Bottom, Me.PMenuTextAlign_Separator, Me.PMenuTextAlign_Left, Me.PMenuTextAlign_Center, Me.PMenuTextAlign_Right, Me.PMenuTextAlign_Both})
        Me.PMenuTextAlign.Name = "PMenuTextAlign"
        Me.PMenuTextAlign.Size = New System.Drawing.Size(197, 22)
        Me.PMenuTextAlign.Text = "テキストの配置"
        Me.PMenuTextAlign.Visible = False
        '
        'PMenuTextAlign_Top
        '
        Me.PMenuTextAlign_Top.Image = My.Resources.Resources.TA_TOP
        Me.PMenuTextAlign_Top.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Top.Name = "PMenuTextAlign_Top"
        Me.PMenuTextAlign_Top.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Top.Text = "上揃え"
        '
        'PMenuTextAlign_Middle
        '
        Me.PMenuTextAlign_Middle.Image = My.Resources.Resources.TA_MIDDLE
        Me.PMenuTextAlign_Middle.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Middle.Name = "PMenuTextAlign_Middle"
        Me.PMenuTextAlign_Middle.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Middle.Text = "上下中央揃え"
        '
        'PMenuTextAlign_Bottom
        '
        Me.PMenuTextAlign_Bottom.Image = My.Resources.Resources.TA_BOTTOM
        Me.PMenuTextAlign_Bottom.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Bottom.Name = "PMenuTextAlign_Bottom"
        Me.PMenuTextAlign_Bottom.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Bottom.Text = "下揃え"
        '
        'PMenuTextAlign_Separator
        '
        Me.PMenuTextAlign_Separator.Name = "PMenuTextAlign_Separator"
        Me.PMenuTextAlign_Separator.Size = New System.Drawing.Size(140, 6)
        '
        'PMenuTextAlign_Left
        '
        Me.PMenuTextAlign_Left.Image = My.Resources.Resources.TA_LEFT
        Me.PMenuTextAlign_Left.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Left.Name = "PMenuTextAlign_Left"
        Me.PMenuTextAlign_Left.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Left.Text = "左揃え"
        '
        'PMenuTextAlign_Center
        '
        Me.PMenuTextAlign_Center.Image = My.Resources.Resources.TA_CENTER
        Me.PMenuTextAlign_Center.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Center.Name = "PMenuTextAlign_Center"
        Me.PMenuTextAlign_Center.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Center.Text = "左右中央揃え"
        '
        'PMenuTextAlign_Right
        '
        Me.PMenuTextAlign_Right.Image = My.Resources.Resources.TA_RIGHT
        Me.PMenuTextAlign_Right.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Right.Name = "PMenuTextAlign_Right"
        Me.PMenuTextAlign_Right.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Right.Text = "右揃え"
        '
        'PMenuTextAlign_Both
        '
        Me.PMenuTextAlign_Both.Image = My.Resources.Resources.TA_BOTH
        Me.PMenuTextAlign_Both.ImageTransparentColor = System.Drawing.Color.Red
        Me.PMenuTextAlign_Both.Name = "PMenuTextAlign_Both"
        Me.PMenuTextAlign_Both.Size = New System.Drawing.Size(143, 22)
        Me.PMenuTextAlign_Both.Text = "両端揃え"
        '
        'PopupMenuPage
        '
        Me.PopupMenuPage.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.PopupMenuPage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuPasteHere, Me.PMenuGuideHere, Me.ToolStripSeparator101, Me.PMenuPageBkgColor, Me.PMenuPrintableSetting, Me.PMenuMasterSetting})
        Me.PopupMenuPage.Name = "PopupMenuPage"
        Me.PopupMenuPage.Size = New System.Drawing.Size(190, 120)
        '
        'PMenuPasteHere
        '
        Me.PMenuPasteHere.Name = "PMenuPasteHere"
        Me.PMenuPasteHere.Size = New System.Drawing.Size(189, 22)
        Me.PMenuPasteHere.Text = "ここに貼り付け"
        '
        'PMenuGuideHere
        '
        Me.PMenuGuideHere.Name = "PMenuGuideHere"
        Me.PMenuGuideHere.Size = New System.Drawing.Size(189, 22)
        Me.PMenuGuideHere.Text = "ここにガイド線を移動(,)"
        '
        'ToolStripSeparator101
        '
        Me.ToolStripSeparator101.Name = "ToolStripSeparator101"
        Me.ToolStripSeparator101.Size = New System.Drawing.Size(186, 6)
        '
        'PMenuPageBkgColor
        '
        Me.PMenuPageBkgColor.Name = "PMenuPageBkgColor"
        Me.PMenuPageBkgColor.Size = New System.Drawing.Size(189, 22)
        Me.PMenuPageBkgColor.Text = "背景色..."
        '
        'PMenuPrintableSetting
        '
        Me.PMenuPrintableSetting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuPrintable})
        Me.PMenuPrintableSetting.Name = "PMenuPrintableSetting"
        Me.PMenuPrintableSetting.Size = New System.Drawing.Size(189, 22)
        Me.PMenuPrintableSetting.Text = "このページの印刷設定"
        '
        'PMenuPrintable
        '
        Me.PMenuPrintable.Name = "PMenuPrintable"
        Me.PMenuPrintable.Size = New System.Drawing.Size(132, 22)
        Me.PMenuPrintable.Text = "印刷する(&P)"
        '
        'PMenuMasterSetting
        '
        Me.PMenuMasterSetting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuMaster})
        Me.PMenuMasterSetting.Name = "PMenuMasterSetting"
        Me.PMenuMasterSetting.Size = New System.Drawing.Size(189, 22)
        Me.PMenuMasterSetting.Text = "このページのマスター設定"
        '
        'PMenuMaster
        '
        Me.PMenuMaster.Name = "PMenuMaster"
        Me.PMenuMaster.Size = New System.Drawing.Size(171, 22)
        Me.PMenuMaster.Text = "マスター表示する(&M)"
        '
        'imgPat
        '
        Me.imgPat.Image = My.Resources.Resources.PAT3
        Me.imgPat.Location = New System.Drawing.Point(12, 156)
        Me.imgPat.Name = "imgPat"
        Me.imgPat.Size = New System.Drawing.Size(34, 22)
        Me.imgPat.TabIndex = 6
        Me.imgPat.TabStop = False
        Me.imgPat.Visible = False
        '
        'picWork
        '
        Me.picWork.Location = New System.Drawing.Point(13, 118)
        Me.picWork.Name = "picWork"
        Me.picWork.Size = New System.Drawing.Size(46, 31)
        Me.picWork.TabIndex = 5
        Me.picWork.TabStop = False
        Me.picWork.Visible = False
        '
        'picColor
        '
        Me.picColor.BackColor = System.Drawing.SystemColors.Control
        Me.picColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picColor.Controls.Add(Me.btnColor_55)
        Me.picColor.Controls.Add(Me.btnColor_54)
        Me.picColor.Controls.Add(Me.btnColor_53)
        Me.picColor.Controls.Add(Me.btnColor_52)
        Me.picColor.Controls.Add(Me.btnColor_51)
        Me.picColor.Controls.Add(Me.btnColor_50)
        Me.picColor.Controls.Add(Me.btnColor_49)
        Me.picColor.Controls.Add(Me.btnColor_48)
        Me.picColor.Controls.Add(Me.btnColorUser_Create)
        Me.picColor.Controls.Add(Me.btnColorUser_15)
        Me.picColor.Controls.Add(Me.btnColorUser_7)
        Me.picColor.Controls.Add(Me.btnColorUser_14)
        Me.picColor.Controls.Add(Me.btnColorUser_6)
        Me.picColor.Controls.Add(Me.btnColorUser_13)
        Me.picColor.Controls.Add(Me.btnColorUser_5)
        Me.picColor.Controls.Add(Me.btnColorUser_12)
        Me.picColor.Controls.Add(Me.btnColorUser_4)
        Me.picColor.Controls.Add(Me.btnColorUser_11)
        Me.picColor.Controls.Add(Me.btnColorUser_3)
        Me.picColor.Controls.Add(Me.btnColorUser_10)
        Me.picColor.Controls.Add(Me.btnColorUser_2)
        Me.picColor.Controls.Add(Me.btnColorUser_9)
        Me.picColor.Controls.Add(Me.btnColorUser_1)
        Me.picColor.Controls.Add(Me.btnColorUser_8)
        Me.picColor.Controls.Add(Me.btnColorUser_0)
        Me.picColor.Controls.Add(Me.btnTransparentColor)
        Me.picColor.Controls.Add(Me.btnColor_47)
        Me.picColor.Controls.Add(Me.btnColor_39)
        Me.picColor.Controls.Add(Me.btnColor_31)
        Me.picColor.Controls.Add(Me.btnColor_23)
        Me.picColor.Controls.Add(Me.btnColor_15)
        Me.picColor.Controls.Add(Me.btnColor_7)
        Me.picColor.Controls.Add(Me.btnColor_46)
        Me.picColor.Controls.Add(Me.btnColor_38)
        Me.picColor.Controls.Add(Me.btnColor_30)
        Me.picColor.Controls.Add(Me.btnColor_22)
        Me.picColor.Controls.Add(Me.btnColor_14)
        Me.picColor.Controls.Add(Me.btnColor_6)
        Me.picColor.Controls.Add(Me.btnColor_45)
        Me.picColor.Controls.Add(Me.btnColor_37)
        Me.picColor.Controls.Add(Me.btnColor_29)
        Me.picColor.Controls.Add(Me.btnColor_21)
        Me.picColor.Controls.Add(Me.btnColor_13)
        Me.picColor.Controls.Add(Me.btnColor_5)
        Me.picColor.Controls.Add(Me.btnColor_44)
        Me.picColor.Controls.Add(Me.btnColor_36)
        Me.picColor.Controls.Add(Me.btnColor_28)
        Me.picColor.Controls.Add(Me.btnColor_20)
        Me.picColor.Controls.Add(Me.btnColor_12)
        Me.picColor.Controls.Add(Me.btnColor_4)
        Me.picColor.Controls.Add(Me.btnColor_43)
        Me.picColor.Controls.Add(Me.btnColor_35)
        Me.picColor.Controls.Add(Me.btnColor_27)
        Me.picColor.Controls.Add(Me.btnColor_19)
        Me.picColor.Controls.Add(Me.btnColor_11)
        Me.picColor.Controls.Add(Me.btnColor_3)
        Me.picColor.Controls.Add(Me.btnColor_42)
        Me.picColor.Controls.Add(Me.btnColor_34)
        Me.picColor.Controls.Add(Me.btnColor_26)
        Me.picColor.Controls.Add(Me.btnColor_18)
        Me.picColor.Controls.Add(Me.btnColor_10)
        Me.picColor.Controls.Add(Me.btnColor_2)
        Me.picColor.Controls.Add(Me.btnColor_41)
        Me.picColor.Controls.Add(Me.btnColor_33)
        Me.picColor.Controls.Add(Me.btnColor_25)
        Me.picColor.Controls.Add(Me.btnColor_17)
        Me.picColor.Controls.Add(Me.btnColor_9)
        Me.picColor.Controls.Add(Me.btnColor_1)
        Me.picColor.Controls.Add(Me.btnColor_40)
        Me.picColor.Controls.Add(Me.btnColor_32)
        Me.picColor.Controls.Add(Me.btnColor_24)
        Me.picColor.Controls.Add(Me.btnColor_16)
        Me.picColor.Controls.Add(Me.btnColor_8)
        Me.picColor.Controls.Add(Me.btnColor_0)
        Me.picColor.Location = New System.Drawing.Point(624, 72)
        Me.picColor.Name = "picColor"
        Me.picColor.Size = New System.Drawing.Size(164, 232)
        Me.picColor.TabIndex = 14
        Me.picColor.Visible = False
        '
        'btnColor_55
        '
        Me.btnColor_55.BackColor = System.Drawing.Color.Purple
        Me.btnColor_55.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_55.Location = New System.Drawing.Point(142, 122)
        Me.btnColor_55.Name = "btnColor_55"
        Me.btnColor_55.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_55.TabIndex = 55
        Me.btnColor_55.UseVisualStyleBackColor = False
        '
        'btnColor_54
        '
        Me.btnColor_54.BackColor = System.Drawing.Color.Navy
        Me.btnColor_54.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_54.Location = New System.Drawing.Point(122, 122)
        Me.btnColor_54.Name = "btnColor_54"
        Me.btnColor_54.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_54.TabIndex = 48
        Me.btnColor_54.UseVisualStyleBackColor = False
        '
        'btnColor_53
        '
        Me.btnColor_53.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_53.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_53.Location = New System.Drawing.Point(102, 122)
        Me.btnColor_53.Name = "btnColor_53"
        Me.btnColor_53.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_53.TabIndex = 41
        Me.btnColor_53.UseVisualStyleBackColor = False
        '
        'btnColor_52
        '
        Me.btnColor_52.BackColor = System.Drawing.Color.Green
        Me.btnColor_52.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_52.Location = New System.Drawing.Point(82, 122)
        Me.btnColor_52.Name = "btnColor_52"
        Me.btnColor_52.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_52.TabIndex = 34
        Me.btnColor_52.UseVisualStyleBackColor = False
        '
        'btnColor_51
        '
        Me.btnColor_51.BackColor = System.Drawing.Color.Olive
        Me.btnColor_51.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_51.Location = New System.Drawing.Point(62, 122)
        Me.btnColor_51.Name = "btnColor_51"
        Me.btnColor_51.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_51.TabIndex = 27
        Me.btnColor_51.UseVisualStyleBackColor = False
        '
        'btnColor_50
        '
        Me.btnColor_50.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_50.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_50.Location = New System.Drawing.Point(42, 122)
        Me.btnColor_50.Name = "btnColor_50"
        Me.btnColor_50.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_50.TabIndex = 20
        Me.btnColor_50.UseVisualStyleBackColor = False
        '
        'btnColor_49
        '
        Me.btnColor_49.BackColor = System.Drawing.Color.Maroon
        Me.btnColor_49.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    End Sub

End Class
