<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotePad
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNotePad))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuPasteSpecial = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteNumbers = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuFontType = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuUpperCase = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLowerCase = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuProperCase = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuNarrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuWide = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuKatakana = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHiragana = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEditFont = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Mincho = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Gothic = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_PMincho = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_PGothic = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Meiryo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Times = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Arial = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Courier = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFont_Tahoma = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuFontSize_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontSize_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontSize_12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontSize_14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontSize_16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontSize_18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFontSize_20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFormat1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_SupStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_SupEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_SubStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_SubEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_BoldStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_BoldEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_ItalicStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_ItalicEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_UnderStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_UnderEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_StrikeStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_StrikeEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFormat2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Tab = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Br = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Pos = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Cur = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Ovwrt = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Push = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Pop = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Get = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Line = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Mov = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Rtab = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Ctab = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Ltext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Rtext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Ctext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Indent = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Bullet = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Number = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Frac = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Par = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Def = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Calc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Format = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Font = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Min = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Got = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_MinP = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_GotP = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Meiryo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Times = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Arial = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Courier = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Tahoma = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Symbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_FontUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_FontEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Red = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Green = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Blue = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Yellow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Gray = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Black = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_White = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_LGray = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_DGray = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Cyan = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_Magenta = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_LGreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_ColorStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTag_ColorEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFindNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRead = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRead_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRead_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuRead_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuRead_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRead_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblSimpleText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.PopupMenuEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuEdit_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuEdit_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuEdit_CopyText = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuEdit_PasteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.PopupMenuEdit_SelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PopupMenuEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.HideSelection = False
        Me.TextBox1.Location = New System.Drawing.Point(40, 52)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(344, 316)
        Me.TextBox1.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEdit, Me.MenuEditFont, Me.MenuTag, Me.MenuSearch, Me.MenuRead})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(414, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuEdit
        '
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUndo, Me.ToolStripSeparator1, Me.MenuCut, Me.MenuCopy, Me.MenuPaste, Me.MenuDelete, Me.MenuSelectAll, Me.ToolStripSeparator2, Me.MenuPasteSpecial, Me.ToolStripSeparator3, Me.MenuFontType, Me.ToolStripSeparator4, Me.MenuExit})
        Me.MenuEdit.Name = "MenuEdit"
        Me.MenuEdit.Size = New System.Drawing.Size(57, 20)
        Me.MenuEdit.Text = "編集(&E)"
        '
        'MenuUndo
        '
        Me.MenuUndo.Image = My.Resources.Resources.TBR_UNDO
        Me.MenuUndo.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuUndo.Name = "MenuUndo"
        Me.MenuUndo.Size = New System.Drawing.Size(163, 22)
        Me.MenuUndo.Text = "元に戻す(&U)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(160, 6)
        '
        'MenuCut
        '
        Me.MenuCut.Image = My.Resources.Resources.TBR_CUT
        Me.MenuCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.Size = New System.Drawing.Size(163, 22)
        Me.MenuCut.Text = "切り取り(&T)"
        '
        'MenuCopy
        '
        Me.MenuCopy.Image = My.Resources.Resources.TBR_COPY
        Me.MenuCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.Size = New System.Drawing.Size(163, 22)
        Me.MenuCopy.Text = "コピー(&C)"
        '
        'MenuPaste
        '
        Me.MenuPaste.Image = My.Resources.Resources.TBR_PASTE
        Me.MenuPaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPaste.Name = "MenuPaste"
        Me.MenuPaste.Size = New System.Drawing.Size(163, 22)
        Me.MenuPaste.Text = "貼り付け(&P)"
        '
        'MenuDelete
        '
        Me.MenuDelete.Image = My.Resources.Resources.TBR_DELETE
        Me.MenuDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.Size = New System.Drawing.Size(163, 22)
        Me.MenuDelete.Text = "削除(&L)"
        '
        'MenuSelectAll
        '
        Me.MenuSelectAll.Name = "MenuSelectAll"
        Me.MenuSelectAll.Size = New System.Drawing.Size(163, 22)
        Me.MenuSelectAll.Text = "すべて選択(&A)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(160, 6)
        '
        'MenuPasteSpecial
        '
        Me.MenuPasteSpecial.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPasteNumbers})
        Me.MenuPasteSpecial.Name = "MenuPasteSpecial"
        Me.MenuPasteSpecial.Size = New System.Drawing.Size(163, 22)
        Me.MenuPasteSpecial.Text = "特殊な貼り付け(&S)"
        '
        'MenuPasteNumbers
        '
        Me.MenuPasteNumbers.Name = "MenuPasteNumbers"
        Me.MenuPasteNumbers.Size = New System.Drawing.Size(168, 22)
        Me.MenuPasteNumbers.Text = "数値の流し込み(&N)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(160, 6)
        '
        'MenuFontType
        '
        Me.MenuFontType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUpperCase, Me.MenuLowerCase, Me.MenuProperCase, Me.MenuNarrow, Me.MenuWide, Me.MenuKatakana, Me.MenuHiragana})
        Me.MenuFontType.Name = "MenuFontType"
        Me.MenuFontType.Size = New System.Drawing.Size(163, 22)
        Me.MenuFontType.Text = "文字種(&F)"
        '
        'MenuUpperCase
        '
        Me.MenuUpperCase.Name = "MenuUpperCase"
        Me.MenuUpperCase.Size = New System.Drawing.Size(192, 22)
        Me.MenuUpperCase.Text = "大文字(&U)"
        '
        'MenuLowerCase
        '
        Me.MenuLowerCase.Name = "MenuLowerCase"
        Me.MenuLowerCase.Size = New System.Drawing.Size(192, 22)
        Me.MenuLowerCase.Text = "小文字(&L)"
        '
        'MenuProperCase
        '
        Me.MenuProperCase.Name = "MenuProperCase"
        Me.MenuProperCase.Size = New System.Drawing.Size(192, 22)
        Me.MenuProperCase.Text = "単語の先頭を大文字(&P)"
        '
        'MenuNarrow
        '
        Me.MenuNarrow.Name = "MenuNarrow"
        Me.MenuNarrow.Size = New System.Drawing.Size(192, 22)
        Me.MenuNarrow.Text = "半角(&N)"
        '
        'MenuWide
        '
        Me.MenuWide.Name = "MenuWide"
        Me.MenuWide.Size = New System.Drawing.Size(192, 22)
        Me.MenuWide.Text = "全角(&W)"
        '
        'MenuKatakana
        '
        Me.MenuKatakana.Name = "MenuKatakana"
        Me.MenuKatakana.Size = New System.Drawing.Size(192, 22)
        Me.MenuKatakana.Text = "カタカナ(&K)"
        '
        'MenuHiragana
        '
        Me.MenuHiragana.Name = "MenuHiragana"
        Me.MenuHiragana.Size = New System.Drawing.Size(192, 22)
        Me.MenuHiragana.Text = "ひらがな(&H)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(160, 6)
        '
        'MenuExit
        '
        Me.MenuExit.Name = "MenuExit"
        Me.MenuExit.Size = New System.Drawing.Size(163, 22)
        Me.MenuExit.Text = "閉じる(&X)"
        '
        'MenuEditFont
        '
        Me.MenuEditFont.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFont_Mincho, Me.MenuFont_Gothic, Me.MenuFont_PMincho, Me.MenuFont_PGothic, Me.MenuFont_Meiryo, Me.MenuFont_Times, Me.MenuFont_Arial, Me.MenuFont_Courier, Me.MenuFont_Tahoma, Me.ToolStripSeparator5, Me.MenuFontSize_8, Me.MenuFontSize_10, Me.MenuFontSize_12, Me.MenuFontSize_14, Me.MenuFontSize_16, Me.MenuFontSize_18, Me.MenuFontSize_20})
        Me.MenuEditFont.Name = "MenuEditFont"
        Me.MenuEditFont.Size = New System.Drawing.Size(102, 20)
        Me.MenuEditFont.Text = "編集用フォント(&F)"
        '
        'MenuFont_Mincho
        '
        Me.MenuFont_Mincho.Name = "MenuFont_Mincho"
        Me.MenuFont_Mincho.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Mincho.Text = "ＭＳ 明朝"
        '
        'MenuFont_Gothic
        '
        Me.MenuFont_Gothic.Name = "MenuFont_Gothic"
        Me.MenuFont_Gothic.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Gothic.Text = "ＭＳ ゴシック"
        '
        'MenuFont_PMincho
        '
        Me.MenuFont_PMincho.Name = "MenuFont_PMincho"
        Me.MenuFont_PMincho.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_PMincho.Text = "ＭＳ Ｐ明朝"
        '
        'MenuFont_PGothic
        '
        Me.MenuFont_PGothic.Name = "MenuFont_PGothic"
        Me.MenuFont_PGothic.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_PGothic.Text = "ＭＳ Ｐゴシック"
        '
        'MenuFont_Meiryo
        '
        Me.MenuFont_Meiryo.Name = "MenuFont_Meiryo"
        Me.MenuFont_Meiryo.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Meiryo.Text = "メイリオ"
        '
        'MenuFont_Times
        '
        Me.MenuFont_Times.Name = "MenuFont_Times"
        Me.MenuFont_Times.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Times.Text = "Times New Roman"
        '
        'MenuFont_Arial
        '
        Me.MenuFont_Arial.Name = "MenuFont_Arial"
        Me.MenuFont_Arial.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Arial.Text = "Arial"
        '
        'MenuFont_Courier
        '
        Me.MenuFont_Courier.Name = "MenuFont_Courier"
        Me.MenuFont_Courier.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Courier.Text = "Courier New"
        '
        'MenuFont_Tahoma
        '
        Me.MenuFont_Tahoma.Name = "MenuFont_Tahoma"
        Me.MenuFont_Tahoma.Size = New System.Drawing.Size(171, 22)
        Me.MenuFont_Tahoma.Text = "Tahoma"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(168, 6)
        '
        'MenuFontSize_8
        '
        Me.MenuFontSize_8.Name = "MenuFontSize_8"
        Me.MenuFontSize_8.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_8.Text = "8"
        '
        'MenuFontSize_10
        '
        Me.MenuFontSize_10.Name = "MenuFontSize_10"
        Me.MenuFontSize_10.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_10.Text = "10"
        '
        'MenuFontSize_12
        '
        Me.MenuFontSize_12.Name = "MenuFontSize_12"
        Me.MenuFontSize_12.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_12.Text = "12"
        '
        'MenuFontSize_14
        '
        Me.MenuFontSize_14.Name = "MenuFontSize_14"
        Me.MenuFontSize_14.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_14.Text = "14"
        '
        'MenuFontSize_16
        '
        Me.MenuFontSize_16.Name = "MenuFontSize_16"
        Me.MenuFontSize_16.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_16.Text = "16"
        '
        'MenuFontSize_18
        '
        Me.MenuFontSize_18.Name = "MenuFontSize_18"
        Me.MenuFontSize_18.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_18.Text = "18"
        '
        'MenuFontSize_20
        '
        Me.MenuFontSize_20.Name = "MenuFontSize_20"
        Me.MenuFontSize_20.Size = New System.Drawing.Size(171, 22)
        Me.MenuFontSize_20.Text = "20"
        '
        'MenuTag
        '
        Me.MenuTag.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFormat1, Me.MenuFormat2, Me.MenuTag_Font, Me.MenuColor})
        Me.MenuTag.Name = "MenuTag"
        Me.MenuTag.Size = New System.Drawing.Size(51, 20)
        Me.MenuTag.Text = "タグ(&T)"
        '
        'MenuFormat1
        '
        Me.MenuFormat1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTag_SupStart, Me.MenuTag_SupEnd, Me.MenuTag_SubStart, Me.MenuTag_SubEnd, Me.MenuTag_BoldStart, Me.MenuTag_BoldEnd, Me.MenuTag_ItalicStart, Me.MenuTag_ItalicEnd, Me.MenuTag_UnderStart, Me.MenuTag_UnderEnd, Me.MenuTag_StrikeStart, Me.MenuTag_StrikeEnd})
        Me.MenuFormat1.Name = "MenuFormat1"
        Me.MenuFormat1.Size = New System.Drawing.Size(124, 22)
        Me.MenuFormat1.Text = "書式1(&F)"
        '
        'MenuTag_SupStart
        '
        Me.MenuTag_SupStart.Name = "MenuTag_SupStart"
        Me.MenuTag_SupStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.MenuTag_SupStart.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_SupStart.Text = "<SUP> 上付き"
        '
        'MenuTag_SupEnd
        '
        Me.MenuTag_SupEnd.Name = "MenuTag_SupEnd"
        Me.MenuTag_SupEnd.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_SupEnd.Text = "</SUP>"
        '
        'MenuTag_SubStart
        '
        Me.MenuTag_SubStart.Name = "MenuTag_SubStart"
        Me.MenuTag_SubStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MenuTag_SubStart.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_SubStart.Text = "<SUB> 下付き"
        '
        'MenuTag_SubEnd
        '
        Me.MenuTag_SubEnd.Name = "MenuTag_SubEnd"
        Me.MenuTag_SubEnd.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_SubEnd.Text = "</SUB>"
        '
        'MenuTag_BoldStart
        '
        Me.MenuTag_BoldStart.Name = "MenuTag_BoldStart"
        Me.MenuTag_BoldStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.MenuTag_BoldStart.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_BoldStart.Text = "<B> 太字"
        '
        'MenuTag_BoldEnd
        '
        Me.MenuTag_BoldEnd.Name = "MenuTag_BoldEnd"
        Me.MenuTag_BoldEnd.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_BoldEnd.Text = "</B>"
        '
        'MenuTag_ItalicStart
        '
        Me.MenuTag_ItalicStart.Name = "MenuTag_ItalicStart"
        Me.MenuTag_ItalicStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.MenuTag_ItalicStart.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_ItalicStart.Text = "<I> 斜体"
        '
        'MenuTag_ItalicEnd
        '
        Me.MenuTag_ItalicEnd.Name = "MenuTag_ItalicEnd"
        Me.MenuTag_ItalicEnd.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_ItalicEnd.Text = "</I>"
        '
        'MenuTag_UnderStart
        '
        Me.MenuTag_UnderStart.Name = "MenuTag_UnderStart"
        Me.MenuTag_UnderStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.MenuTag_UnderStart.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_UnderStart.Text = "<U> 下線"
        '
        'MenuTag_UnderEnd
        '
        Me.MenuTag_UnderEnd.Name = "MenuTag_UnderEnd"
        Me.MenuTag_UnderEnd.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_UnderEnd.Text = "</U>"
        '
        'MenuTag_StrikeStart
        '
        Me.MenuTag_StrikeStart.Name = "MenuTag_StrikeStart"
        Me.MenuTag_StrikeStart.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_StrikeStart.Text = "<STRIKE> 取消線"
        '
        'MenuTag_StrikeEnd
        '
        Me.MenuTag_StrikeEnd.Name = "MenuTag_StrikeEnd"
        Me.MenuTag_StrikeEnd.Size = New System.Drawing.Size(188, 22)
        Me.MenuTag_StrikeEnd.Text = "</STRIKE>"
        '
        'MenuFormat2
        '
        Me.MenuFormat2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTag_Tab, Me.MenuTag_Br, Me.MenuTag_Pos, Me.MenuTag_Cur, Me.MenuTag_Ovwrt, Me.MenuTag_Push, Me.MenuTag_Pop, Me.MenuTag_Get, Me.MenuTag_Line, Me.MenuTag_Mov, Me.MenuTag_Rtab, Me.MenuTag_Ctab, Me.MenuTag_Ltext, Me.MenuTag_Rtext, Me.MenuTag_Ctext, Me.MenuTag_Indent, Me.MenuTag_Bullet, Me.MenuTag_Number, Me.MenuTag_Frac, Me.MenuTag_Par, Me.MenuTag_Def, Me.MenuTag_Calc, Me.MenuTag_Format})
        Me.MenuFormat2.Name = "MenuFormat2"
        Me.MenuFormat2.Size = New System.Drawing.Size(124, 22)
        Me.MenuFormat2.Text = "書式2(&G)"
        '
        'MenuTag_Tab
        '
        Me.MenuTag_Tab.Name = "MenuTag_Tab"
        Me.MenuTag_Tab.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Tab.Text = "<TAB> タブ"
        '
        'MenuTag_Br
        '
        Me.MenuTag_Br.Name = "MenuTag_Br"
        Me.MenuTag_Br.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Br.Text = "<BR> 改行幅を指定して改行"
        '
        'MenuTag_Pos
        '
        Me.MenuTag_Pos.Name = "MenuTag_Pos"
        Me.MenuTag_Pos.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Pos.Text = "<POS> 文字位置の調整(上下)"
        '
        'MenuTag_Cur
        '
        Me.MenuTag_Cur.Name = "MenuTag_Cur"
        Me.MenuTag_Cur.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Cur.Text = "<CUR> 文字位置の調整(左右)"
        '
        'MenuTag_Ovwrt
        '
        Me.MenuTag_Ovwrt.Name = "MenuTag_Ovwrt"
        Me.MenuTag_Ovwrt.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Ovwrt.Text = "<OVWRT> 上書き"
        '
        'MenuTag_Push
        '
        Me.MenuTag_Push.Name = "MenuTag_Push"
        Me.MenuTag_Push.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Push.Text = "<PUSH> 現在位置をスタックに退避"
        '
        'MenuTag_Pop
        '
        Me.MenuTag_Pop.Name = "MenuTag_Pop"
        Me.MenuTag_Pop.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Pop.Text = "<POP> スタックから位置を回復"
        '
        'MenuTag_Get
        '
        Me.MenuTag_Get.Name = "MenuTag_Get"
        Me.MenuTag_Get.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Get.Text = "<GET> スタックから位置を取得"
        '
        'MenuTag_Line
        '
        Me.MenuTag_Line.Name = "MenuTag_Line"
        Me.MenuTag_Line.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Line.Text = "<LINE> 直線"
        '
        'MenuTag_Mov
        '
        Me.MenuTag_Mov.Name = "MenuTag_Mov"
        Me.MenuTag_Mov.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Mov.Text = "<MOV> 位置の調整(ピクセル単位)"
        '
        'MenuTag_Rtab
        '
        Me.MenuTag_Rtab.Name = "MenuTag_Rtab"
        Me.MenuTag_Rtab.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Rtab.Text = "<RTAB> 右揃えタブ"
        '
        'MenuTag_Ctab
        '
        Me.MenuTag_Ctab.Name = "MenuTag_Ctab"
        Me.MenuTag_Ctab.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Ctab.Text = "<CTAB> 中央揃えタブ"
        '
        'MenuTag_Ltext
        '
        Me.MenuTag_Ltext.Name = "MenuTag_Ltext"
        Me.MenuTag_Ltext.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Ltext.Text = "<LTEXT> 左揃えテキスト位置設定"
        '
        'MenuTag_Rtext
        '
        Me.MenuTag_Rtext.Name = "MenuTag_Rtext"
        Me.MenuTag_Rtext.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Rtext.Text = "<RTEXT> 右揃えテキスト位置設定"
        '
        'MenuTag_Ctext
        '
        Me.MenuTag_Ctext.Name = "MenuTag_Ctext"
        Me.MenuTag_Ctext.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Ctext.Text = "<CTEXT> 中央揃えテキスト位置設定"
        '
        'MenuTag_Indent
        '
        Me.MenuTag_Indent.Name = "MenuTag_Indent"
        Me.MenuTag_Indent.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Indent.Text = "<INDENT> 字下げ"
        '
        'MenuTag_Bullet
        '
        Me.MenuTag_Bullet.Name = "MenuTag_Bullet"
        Me.MenuTag_Bullet.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Bullet.Text = "<BULLET> 行頭文字"
        '
        'MenuTag_Number
        '
        Me.MenuTag_Number.Name = "MenuTag_Number"
        Me.MenuTag_Number.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Number.Text = "<NUMBER> 行頭番号"
        '
        'MenuTag_Frac
        '
        Me.MenuTag_Frac.Name = "MenuTag_Frac"
        Me.MenuTag_Frac.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Frac.Text = "<FRAC> 分数"
        '
        'MenuTag_Par
        '
        Me.MenuTag_Par.Name = "MenuTag_Par"
        Me.MenuTag_Par.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Par.Text = "<PAR> 括弧"
        '
        'MenuTag_Def
        '
        Me.MenuTag_Def.Name = "MenuTag_Def"
        Me.MenuTag_Def.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Def.Text = "<DEF> ユーザー定義"
        '
        'MenuTag_Calc
        '
        Me.MenuTag_Calc.Name = "MenuTag_Calc"
        Me.MenuTag_Calc.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Calc.Text = "<CALC> 計算"
        '
        'MenuTag_Format
        '
        Me.MenuTag_Format.Name = "MenuTag_Format"
        Me.MenuTag_Format.Size = New System.Drawing.Size(253, 22)
        Me.MenuTag_Format.Text = "<FORMAT> 書式指定"
        '
        'MenuTag_Font
        '
        Me.MenuTag_Font.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTag_Min, Me.MenuTag_Got, Me.MenuTag_MinP, Me.MenuTag_GotP, Me.MenuTag_Meiryo, Me.MenuTag_Times, Me.MenuTag_Arial, Me.MenuTag_Courier, Me.MenuTag_Tahoma, Me.MenuTag_Symbol, Me.MenuTag_FontUser, Me.MenuTag_FontEnd})
        Me.MenuTag_Font.Name = "MenuTag_Font"
        Me.MenuTag_Font.Size = New System.Drawing.Size(124, 22)
        Me.MenuTag_Font.Text = "フォント(&O)"
        '
        'MenuTag_Min
        '
        Me.MenuTag_Min.Name = "MenuTag_Min"
        Me.MenuTag_Min.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Min.Text = "<Min> ＭＳ 明朝"
        '
        'MenuTag_Got
        '
        Me.MenuTag_Got.Name = "MenuTag_Got"
        Me.MenuTag_Got.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Got.Text = "<Got> ＭＳ ゴシック"
        '
        'MenuTag_MinP
        '
        Me.MenuTag_MinP.Name = "MenuTag_MinP"
        Me.MenuTag_MinP.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_MinP.Text = "<MinP> ＭＳ Ｐ明朝"
        '
        'MenuTag_GotP
        '
        Me.MenuTag_GotP.Name = "MenuTag_GotP"
        Me.MenuTag_GotP.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_GotP.Text = "<GotP> ＭＳ Ｐゴシック"
        '
        'MenuTag_Meiryo
        '
        Me.MenuTag_Meiryo.Name = "MenuTag_Meiryo"
        Me.MenuTag_Meiryo.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Meiryo.Text = "<Meiryo> メイリオ"
        '
        'MenuTag_Times
        '
        Me.MenuTag_Times.Name = "MenuTag_Times"
        Me.MenuTag_Times.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Times.Text = "<Times> Times New Roman"
        '
        'MenuTag_Arial
        '
        Me.MenuTag_Arial.Name = "MenuTag_Arial"
        Me.MenuTag_Arial.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Arial.Text = "<Arial> Arial"
        '
        'MenuTag_Courier
        '
        Me.MenuTag_Courier.Name = "MenuTag_Courier"
        Me.MenuTag_Courier.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Courier.Text = "<Courier> Courier New"
        '
        'MenuTag_Tahoma
        '
        Me.MenuTag_Tahoma.Name = "MenuTag_Tahoma"
        Me.MenuTag_Tahoma.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Tahoma.Text = "<Tahoma> Tahoma"
        '
        'MenuTag_Symbol
        '
        Me.MenuTag_Symbol.Name = "MenuTag_Symbol"
        Me.MenuTag_Symbol.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_Symbol.Text = "<Symbol> Symbol"
        '
        'MenuTag_FontUser
        '
        Me.MenuTag_FontUser.Name = "MenuTag_FontUser"
        Me.MenuTag_FontUser.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_FontUser.Text = "<FONT 指定>..."
        '
        'MenuTag_FontEnd
        '
        Me.MenuTag_FontEnd.Name = "MenuTag_FontEnd"
        Me.MenuTag_FontEnd.Size = New System.Drawing.Size(220, 22)
        Me.MenuTag_FontEnd.Text = "</Font> 元のフォントに戻す"
        '
        'MenuColor
        '
        Me.MenuColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTag_Red, Me.MenuTag_Green, Me.MenuTag_Blue, Me.MenuTag_Yellow, Me.MenuTag_Gray, Me.MenuTag_Black, Me.MenuTag_White, Me.MenuTag_LGray, Me.MenuTag_DGray, Me.MenuTag_Cyan, Me.MenuTag_Magenta, Me.MenuTag_LGreen, Me.MenuTag_ColorStart, Me.MenuTag_ColorEnd})
        Me.MenuColor.Name = "MenuColor"
        Me.MenuColor.Size = New System.Drawing.Size(124, 22)
        Me.MenuColor.Text = "色(&C)"
        '
        'MenuTag_Red
        '
        Me.MenuTag_Red.Name = "MenuTag_Red"
        Me.MenuTag_Red.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Red.Text = "<Red> 赤"
        '
        'MenuTag_Green
        '
        Me.MenuTag_Green.Name = "MenuTag_Green"
        Me.MenuTag_Green.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Green.Text = "<Green> 緑"
        '
        'MenuTag_Blue
        '
        Me.MenuTag_Blue.Name = "MenuTag_Blue"
        Me.MenuTag_Blue.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Blue.Text = "<Blue> 青"
        '
        'MenuTag_Yellow
        '
        Me.MenuTag_Yellow.Name = "MenuTag_Yellow"
        Me.MenuTag_Yellow.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Yellow.Text = "<Yellow> 黄"
        '
        'MenuTag_Gray
        '
        Me.MenuTag_Gray.Name = "MenuTag_Gray"
        Me.MenuTag_Gray.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Gray.Text = "<Gray> 灰色"
        '
        'MenuTag_Black
        '
        Me.MenuTag_Black.Name = "MenuTag_Black"
        Me.MenuTag_Black.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Black.Text = "<Black> 黒"
        '
        'MenuTag_White
        '
        Me.MenuTag_White.Name = "MenuTag_White"
        Me.MenuTag_White.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_White.Text = "<White> 白"
        '
        'MenuTag_LGray
        '
        Me.MenuTag_LGray.Name = "MenuTag_LGray"
        Me.MenuTag_LGray.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_LGray.Text = "<LGray> 明るい灰色"
        '
        'MenuTag_DGray
        '
        Me.MenuTag_DGray.Name = "MenuTag_DGray"
        Me.MenuTag_DGray.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_DGray.Text = "<DGray> 暗い灰色"
        '
        'MenuTag_Cyan
        '
        Me.MenuTag_Cyan.Name = "MenuTag_Cyan"
        Me.MenuTag_Cyan.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Cyan.Text = "<Cyan> シアン"
        '
        'MenuTag_Magenta
        '
        Me.MenuTag_Magenta.Name = "MenuTag_Magenta"
        Me.MenuTag_Magenta.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_Magenta.Text = "<Magenta> マゼンタ"
        '
        'MenuTag_LGreen
        '
        Me.MenuTag_LGreen.Name = "MenuTag_LGreen"
        Me.MenuTag_LGreen.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_LGreen.Text = "<LGreen> 黄緑"
        '
        'MenuTag_ColorStart
        '
        Me.MenuTag_ColorStart.Name = "MenuTag_ColorStart"
        Me.MenuTag_ColorStart.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_ColorStart.Text = "<Col0X> 指定..."
        '
        'MenuTag_ColorEnd
        '
        Me.MenuTag_ColorEnd.Name = "MenuTag_ColorEnd"
        Me.MenuTag_ColorEnd.Size = New System.Drawing.Size(180, 22)
        Me.MenuTag_ColorEnd.Text = "</Col> 元の色に戻す"
        '
        'MenuSearch
        '
        Me.MenuSearch.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFind, Me.MenuFindNext, Me.ToolStripSeparator6, Me.MenuReplace})
        Me.MenuSearch.Name = "MenuSearch"
        Me.MenuSearch.Size = New System.Drawing.Size(57, 20)
        Me.MenuSearch.Text = "検索(&S)"
        '
        'MenuFind
        '
        Me.MenuFind.Image = My.Resources.Resources.MENU_FIND
        Me.MenuFind.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFind.Name = "MenuFind"
        Me.MenuFind.Size = New System.Drawing.Size(168, 22)
        Me.MenuFind.Text = "文字列の検索(&F)..."
        '
        'MenuFindNext
        '
        Me.MenuFindNext.Name = "MenuFindNext"
        Me.MenuFindNext.Size = New System.Drawing.Size(168, 22)
        Me.MenuFindNext.Text = "次を検索(&N)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(165, 6)
        '
        'MenuReplace
        '
        Me.MenuReplace.Name = "MenuReplace"
        Me.MenuReplace.Size = New System.Drawing.Size(168, 22)
        Me.MenuReplace.Text = "文字列の置換(&R)..."
        '
        'MenuRead
        '
        Me.MenuRead.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuRead_0, Me.MenuRead_1, Me.ToolStripSeparator7, Me.MenuRead_3, Me.ToolStripSeparator8, Me.MenuRead_5, Me.MenuRead_6})
        Me.MenuRead.Name = "MenuRead"
        Me.MenuRead.Size = New System.Drawing.Size(79, 20)
        Me.MenuRead.Text = "読み上げ(&R)"
        '
        'MenuRead_0
        '
        Me.MenuRead_0.Name = "MenuRead_0"
        Me.MenuRead_0.Size = New System.Drawing.Size(197, 22)
        Me.MenuRead_0.Text = "開始(&S)"
        '
        'MenuRead_1
        '
        Me.MenuRead_1.Name = "MenuRead_1"
        Me.MenuRead_1.Size = New System.Drawing.Size(197, 22)
        Me.MenuRead_1.Text = "停止(&T)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(194, 6)
        '
        'MenuRead_3
        '
        Me.MenuRead_3.Name = "MenuRead_3"
        Me.MenuRead_3.Size = New System.Drawing.Size(197, 22)
        Me.MenuRead_3.Text = "読み上げ変換ﾃｰﾌﾞﾙ(&R)..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(194, 6)
        '
        'MenuRead_5
        '
        Me.MenuRead_5.Name = "MenuRead_5"
        Me.MenuRead_5.Size = New System.Drawing.Size(197, 22)
        Me.MenuRead_5.Text = "( )内を読み飛ばす(&P)"
        '
        'MenuRead_6
        '
        Me.MenuRead_6.Name = "MenuRead_6"
        Me.MenuRead_6.Size = New System.Drawing.Size(197, 22)
        Me.MenuRead_6.Text = "[ ]内を読み飛ばす(&B)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblSimpleText})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 390)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(414, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblSimpleText
        '
        Me.lblSimpleText.Name = "lblSimpleText"
        Me.lblSimpleText.Size = New System.Drawing.Size(0, 17)
        '
        'PopupMenuEdit
        '
        Me.PopupMenuEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuEdit_Undo, Me.ToolStripSeparator9, Me.PopupMenuEdit_Cut, Me.PopupMenuEdit_Copy, Me.PopupMenuEdit_Paste, Me.PopupMenuEdit_Delete, Me.ToolStripSeparator10, Me.PopupMenuEdit_CopyText, Me.PopupMenuEdit_PasteText, Me.ToolStripSeparator11, Me.PopupMenuEdit_SelectAll})
        Me.PopupMenuEdit.Name = "PopupMenuEdit"
        Me.PopupMenuEdit.Size = New System.Drawing.Size(218, 220)
        '
        'PopupMenuEdit_Undo
        '
        Me.PopupMenuEdit_Undo.Name = "PopupMenuEdit_Undo"
        Me.PopupMenuEdit_Undo.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_Undo.Text = "元に戻す"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(214, 6)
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
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(214, 6)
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
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(214, 6)
        '
        'PopupMenuEdit_SelectAll
        '
        Me.PopupMenuEdit_SelectAll.Name = "PopupMenuEdit_SelectAll"
        Me.PopupMenuEdit_SelectAll.Size = New System.Drawing.Size(217, 22)
        Me.PopupMenuEdit_SelectAll.Text = "すべて選択"
        '
        'frmNotePad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(414, 412)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "frmNotePad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "テキストの編集"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PopupMenuEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuPasteSpecial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteNumbers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFontType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuUpperCase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLowerCase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuProperCase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuNarrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuWide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuKatakana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHiragana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Mincho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Gothic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_PMincho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_PGothic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Meiryo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Times As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Arial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Courier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFont_Tahoma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFontSize_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFontSize_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFontSize_12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFontSize_14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFontSize_16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFontSize_18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFontSize_20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormat1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_SupStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_SupEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_SubStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_SubEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_BoldStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_BoldEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_ItalicStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_ItalicEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_UnderStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_UnderEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_StrikeStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_StrikeEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormat2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Tab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Br As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Pos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Cur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Ovwrt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Push As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Pop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Line As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Mov As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Rtab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Ctab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Ltext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Rtext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Ctext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Bullet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Number As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Frac As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Par As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Def As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Font As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Min As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Got As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_MinP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_GotP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Meiryo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Times As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Arial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Courier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Tahoma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Symbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_FontEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Red As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Green As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Blue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Yellow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Gray As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Black As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_White As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_LGray As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_DGray As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Cyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Magenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_LGreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_ColorStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_ColorEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFindNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblSimpleText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuTag_FontUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents MenuTag_Get As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Calc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Format As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTag_Indent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuRead_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuRead_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRead_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuEdit_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuEdit_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuEdit_CopyText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuEdit_PasteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PopupMenuEdit_SelectAll As System.Windows.Forms.ToolStripMenuItem
End Class
