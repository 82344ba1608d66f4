Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuThumbCols_2.Name = "MenuThumbCols_2"
        Me.MenuThumbCols_2.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbCols_2.Text = "&3列"
        '
        'MenuThumbCols_3
        '
        Me.MenuThumbCols_3.Name = "MenuThumbCols_3"
        Me.MenuThumbCols_3.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbCols_3.Text = "&4列"
        '
        'MenuPageView
        '
        Me.MenuPageView.Name = "MenuPageView"
        Me.MenuPageView.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageView.Text = "別窓で一覧表示(&W)"
        '
        'MenuEdit
        '
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUndo, Me.MenuRedo, Me.ToolStripSeparator9, Me.MenuCut, Me.MenuCopy, Me.MenuCopyAppend, Me.MenuPaste, Me.MenuPasteStyle, Me.MenuPasteGuideline, Me.MenuDelete, Me.ToolStripSeparator10, Me.MenuSelectAll, Me.MenuSelectReverse, Me.MenuSelectPickup, Me.MenuSelectSameKind, Me.ToolStripSeparator11, Me.MenuFind, Me.MenuChangeCase, Me.ToolStripSeparator12, Me.MenuCopyMetafile, Me.MenuCopyBitmap, Me.ToolStripSeparator13, Me.MenuVertexFigure, Me.MenuStringFigure, Me.ToolStripSeparator15, Me.MenuPasteMetafile, Me.MenuConvertToBitmap, Me.MenuDeleteOutliers, Me.MenuDeleteDuplicated})
        Me.MenuEdit.Name = "MenuEdit"
        Me.MenuEdit.Size = New System.Drawing.Size(57, 19)
        Me.MenuEdit.Text = "編集(&E)"
        '
        'MenuUndo
        '
        Me.MenuUndo.Image = CType(resources.GetObject("MenuUndo.Image"), System.Drawing.Image)
        Me.MenuUndo.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuUndo.Name = "MenuUndo"
        Me.MenuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.MenuUndo.Size = New System.Drawing.Size(291, 22)
        Me.MenuUndo.Text = "元に戻す(&U)"
        '
        'MenuRedo
        '
        Me.MenuRedo.Image = CType(resources.GetObject("MenuRedo.Image"), System.Drawing.Image)
        Me.MenuRedo.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuRedo.Name = "MenuRedo"
        Me.MenuRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.MenuRedo.Size = New System.Drawing.Size(291, 22)
        Me.MenuRedo.Text = "やり直す(&Y)"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(288, 6)
        '
        'MenuCut
        '
        Me.MenuCut.Image = CType(resources.GetObject("MenuCut.Image"), System.Drawing.Image)
        Me.MenuCut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuCut.Size = New System.Drawing.Size(291, 22)
        Me.MenuCut.Text = "切り取り(&T)"
        '
        'MenuCopy
        '
        Me.MenuCopy.Image = CType(resources.GetObject("MenuCopy.Image"), System.Drawing.Image)
        Me.MenuCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuCopy.Size = New System.Drawing.Size(291, 22)
        Me.MenuCopy.Text = "コピー(&C)"
        '
        'MenuCopyAppend
        '
        Me.MenuCopyAppend.Image = CType(resources.GetObject("MenuCopyAppend.Image"), System.Drawing.Image)
        Me.MenuCopyAppend.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyAppend.Name = "MenuCopyAppend"
        Me.MenuCopyAppend.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuCopyAppend.Size = New System.Drawing.Size(291, 22)
        Me.MenuCopyAppend.Text = "追加コピー(&D)"
        '
        'MenuPaste
        '
        Me.MenuPaste.Image = CType(resources.GetObject("MenuPaste.Image"), System.Drawing.Image)
        Me.MenuPaste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPaste.Name = "MenuPaste"
        Me.MenuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MenuPaste.Size = New System.Drawing.Size(291, 22)
        Me.MenuPaste.Text = "貼り付け(&P)"
        '
        'MenuPasteStyle
        '
        Me.MenuPasteStyle.Image = CType(resources.GetObject("MenuPasteStyle.Image"), System.Drawing.Image)
        Me.MenuPasteStyle.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPasteStyle.Name = "MenuPasteStyle"
        Me.MenuPasteStyle.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MenuPasteStyle.Size = New System.Drawing.Size(291, 22)
        Me.MenuPasteStyle.Text = "スタイルの貼り付け(&E)"
        '
        'MenuPasteGuideline
        '
        Me.MenuPasteGuideline.Name = "MenuPasteGuideline"
        Me.MenuPasteGuideline.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MenuPasteGuideline.Size = New System.Drawing.Size(291, 22)
        Me.MenuPasteGuideline.Text = "ガイド線の位置に貼り付け(&H)"
        '
        'MenuDelete
        '
        Me.MenuDelete.Image = CType(resources.GetObject("MenuDelete.Image"), System.Drawing.Image)
        Me.MenuDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.ShortcutKeyDisplayString = "Del"
        Me.MenuDelete.Size = New System.Drawing.Size(291, 22)
        Me.MenuDelete.Text = "削除(&L)"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(288, 6)
        '
        'MenuSelectAll
        '
        Me.MenuSelectAll.Name = "MenuSelectAll"
        Me.MenuSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.MenuSelectAll.Size = New System.Drawing.Size(291, 22)
        Me.MenuSelectAll.Text = "すべて選択(&A)"
        '
        'MenuSelectReverse
        '
        Me.MenuSelectReverse.Name = "MenuSelectReverse"
        Me.MenuSelectReverse.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.MenuSelectReverse.Size = New System.Drawing.Size(291, 22)
        Me.MenuSelectReverse.Text = "選択状態の反転(&I)"
        '
        'MenuSelectPickup
        '
        Me.MenuSelectPickup.Name = "MenuSelectPickup"
        Me.MenuSelectPickup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.MenuSelectPickup.Size = New System.Drawing.Size(291, 22)
        Me.MenuSelectPickup.Text = "種類を指定して選択解除(&O)"
        '
        'MenuSelectSameKind
        '
        Me.MenuSelectSameKind.Name = "MenuSelectSameKind"
        Me.MenuSelectSameKind.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.MenuSelectSameKind.Size = New System.Drawing.Size(291, 22)
        Me.MenuSelectSameKind.Text = "同じ種類を残して選択解除(K)"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(288, 6)
        '
        'MenuFind
        '
        Me.MenuFind.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFind_Find, Me.MenuFind_FindNext, Me.ToolStripSeparator48, Me.MenuFind_Replace})
        Me.MenuFind.Image = My.Resources.Resources.MENU_FIND
        Me.MenuFind.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFind.Name = "MenuFind"
        Me.MenuFind.Size = New System.Drawing.Size(291, 22)
        Me.MenuFind.Text = "文字列の検索(&F)"
        '
        'MenuFind_Find
        '
        Me.MenuFind_Find.Name = "MenuFind_Find"
        Me.MenuFind_Find.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.MenuFind_Find.Size = New System.Drawing.Size(193, 22)
        Me.MenuFind_Find.Text = "検索(&F)..."
        '
        'MenuFind_FindNext
        '
        Me.MenuFind_FindNext.Name = "MenuFind_FindNext"
        Me.MenuFind_FindNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.MenuFind_FindNext.Size = New System.Drawing.Size(193, 22)
        Me.MenuFind_FindNext.Text = "次を検索(&N)"
        '
        'ToolStripSeparator48
        '
        Me.ToolStripSeparator48.Name = "ToolStripSeparator48"
        Me.ToolStripSeparator48.Size = New System.Drawing.Size(190, 6)
        '
        'MenuFind_Replace
        '
        Me.MenuFind_Replace.Name = "MenuFind_Replace"
        Me.MenuFind_Replace.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.MenuFind_Replace.Size = New System.Drawing.Size(193, 22)
        Me.MenuFind_Replace.Text = "置換(&R)..."
        '
        'MenuChangeCase
        '
        Me.MenuChangeCase.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCase_Upper, Me.MenuCase_Lower, Me.MenuCase_Proper, Me.MenuCase_Narrow, Me.MenuCase_Wide, Me.MenuCase_Katakana, Me.MenuCase_Hiragana, Me.ToolStripSeparator138, Me.MenuFontResize})
        Me.MenuChangeCase.Name = "MenuChangeCase"
        Me.MenuChangeCase.Size = New System.Drawing.Size(291, 22)
        Me.MenuChangeCase.Text = "文字種の変更(&N)"
        '
        'MenuCase_Upper
        '
        Me.MenuCase_Upper.Name = "MenuCase_Upper"
        Me.MenuCase_Upper.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Upper.Text = "すべて大文字に変更(&U)"
        '
        'MenuCase_Lower
        '
        Me.MenuCase_Lower.Name = "MenuCase_Lower"
        Me.MenuCase_Lower.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Lower.Text = "すべて小文字に変更(&L)"
        '
        'MenuCase_Proper
        '
        Me.MenuCase_Proper.Name = "MenuCase_Proper"
        Me.MenuCase_Proper.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Proper.Text = "単語の先頭を大文字に変更(&P)"
        '
        'MenuCase_Narrow
        '
        Me.MenuCase_Narrow.Name = "MenuCase_Narrow"
        Me.MenuCase_Narrow.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Narrow.Text = "半角文字に変更(&N)"
        '
        'MenuCase_Wide
        '
        Me.MenuCase_Wide.Name = "MenuCase_Wide"
        Me.MenuCase_Wide.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Wide.Text = "全角文字に変更(&W)"
        '
        'MenuCase_Katakana
        '
        Me.MenuCase_Katakana.Name = "MenuCase_Katakana"
        Me.MenuCase_Katakana.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Katakana.Text = "カタカナに変更(&K)"
        '
        'MenuCase_Hiragana
        '
        Me.MenuCase_Hiragana.Name = "MenuCase_Hiragana"
        Me.MenuCase_Hiragana.Size = New System.Drawing.Size(225, 22)
        Me.MenuCase_Hiragana.Text = "ひらがなに変更(&H)"
        '
        'ToolStripSeparator138
        '
        Me.ToolStripSeparator138.Name = "ToolStripSeparator138"
        Me.ToolStripSeparator138.Size = New System.Drawing.Size(222, 6)
        '
        'MenuFontResize
        '
        Me.MenuFontResize.Name = "MenuFontResize"
        Me.MenuFontResize.Size = New System.Drawing.Size(225, 22)
        Me.MenuFontResize.Text = "拡大／縮小(&Z)..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(288, 6)
        '
        'MenuCopyMetafile
        '
        Me.MenuCopyMetafile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyMetafile_Canvas, Me.MenuCopyMetafile_Objects, Me.MenuCopyMetafile_Rectarea})
        Me.MenuCopyMetafile.Image = CType(resources.GetObject("MenuCopyMetafile.Image"), System.Drawing.Image)
        Me.MenuCopyMetafile.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyMetafile.Name = "MenuCopyMetafile"
        Me.MenuCopyMetafile.Size = New System.Drawing.Size(291, 22)
        Me.MenuCopyMetafile.Text = "クリップボードにメタファイルをコピー(&M)"
        '
        'MenuCopyMetafile_Canvas
        '
        Me.MenuCopyMetafile_Canvas.Image = CType(resources.GetObject("MenuCopyMetafile_Canvas.Image"), System.Drawing.Image)
        Me.MenuCopyMetafile_Canvas.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyMetafile_Canvas.Name = "MenuCopyMetafile_Canvas"
        Me.MenuCopyMetafile_Canvas.Size = New System.Drawing.Size(175, 22)
        Me.MenuCopyMetafile_Canvas.Text = "キャンバス全体を(&A)"
        '
        'MenuCopyMetafile_Objects
        '
        Me.MenuCopyMetafile_Objects.Image = CType(resources.GetObject("MenuCopyMetafile_Objects.Image"), System.Drawing.Image)
        Me.MenuCopyMetafile_Objects.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyMetafile_Objects.Name = "MenuCopyMetafile_Objects"
        Me.MenuCopyMetafile_Objects.Size = New System.Drawing.Size(175, 22)
        Me.MenuCopyMetafile_Objects.Text = "選択オブジェクトを(&O)"
        '
        'MenuCopyMetafile_Rectarea
        '
        Me.MenuCopyMetafile_Rectarea.Image = CType(resources.GetObject("MenuCopyMetafile_Rectarea.Image"), System.Drawing.Image)
        Me.MenuCopyMetafile_Rectarea.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyMetafile_Rectarea.Name = "MenuCopyMetafile_Rectarea"
        Me.MenuCopyMetafile_Rectarea.Size = New System.Drawing.Size(175, 22)
        Me.MenuCopyMetafile_Rectarea.Text = "指定領域内を(&R)"
        '
        'MenuCopyBitmap
        '
        Me.MenuCopyBitmap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyBitmap_Canvas, Me.MenuCopyBitmap_Objects, Me.MenuCopyBitmap_Rectarea})
        Me.MenuCopyBitmap.Image = CType(resources.GetObject("MenuCopyBitmap.Image"), System.Drawing.Image)
        Me.MenuCopyBitmap.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyBitmap.Name = "MenuCopyBitmap"
        Me.MenuCopyBitmap.Size = New System.Drawing.Size(291, 22)
        Me.MenuCopyBitmap.Text = "クリップボードにビットマップをコピー(&B)"
        '
        'MenuCopyBitmap_Canvas
        '
        Me.MenuCopyBitmap_Canvas.Image = CType(resources.GetObject("MenuCopyBitmap_Canvas.Image"), System.Drawing.Image)
        Me.MenuCopyBitmap_Canvas.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyBitmap_Canvas.Name = "MenuCopyBitmap_Canvas"
        Me.MenuCopyBitmap_Canvas.Size = New System.Drawing.Size(175, 22)
        Me.MenuCopyBitmap_Canvas.Text = "キャンバス全体を(&A)"
        '
        'MenuCopyBitmap_Objects
        '
        Me.MenuCopyBitmap_Objects.Image = CType(resources.GetObject("MenuCopyBitmap_Objects.Image"), System.Drawing.Image)
        Me.MenuCopyBitmap_Objects.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyBitmap_Objects.Name = "MenuCopyBitmap_Objects"
        Me.MenuCopyBitmap_Objects.Size = New System.Drawing.Size(175, 22)
        Me.MenuCopyBitmap_Objects.Text = "選択オブジェクトを(&O)"
        '
        'MenuCopyBitmap_Rectarea
        '
        Me.MenuCopyBitmap_Rectarea.Image = CType(resources.GetObject("MenuCopyBitmap_Rectarea.Image"), System.Drawing.Image)
        Me.MenuCopyBitmap_Rectarea.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyBitmap_Rectarea.Name = "MenuCopyBitmap_Rectarea"
        Me.MenuCopyBitmap_Rectarea.Size = New System.Drawing.Size(175, 22)
        Me.MenuCopyBitmap_Rectarea.Text = "指定領域内を(&R)"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(288, 6)
        '
        'MenuVertexFigure
        '
        Me.MenuVertexFigure.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexFigure_Cut, Me.MenuVertexFigure_Copy, Me.MenuVertexFigure_Paste, Me.MenuVertexFigure_Delete, Me.ToolStripSeparator49, Me.MenuVertexFigure_Wizard, Me.ToolStripSeparator80, Me.MenuVertexFigure_Release})
        Me.MenuVertexFigure.Name = "MenuVertexFigure"
        Me.MenuVertexFigure.Size = New System.Drawing.Size(291, 22)
        Me.MenuVertexFigure.Text = "頂点の図形(&G)"
        '
        'MenuVertexFigure_Cut
        '
        Me.MenuVertexFigure_Cut.Image = CType(resources.GetObject("MenuVertexFigure_Cut.Image"), System.Drawing.Image)
        Me.MenuVertexFigure_Cut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexFigure_Cut.Name = "MenuVertexFigure_Cut"
        Me.MenuVertexFigure_Cut.Size = New System.Drawing.Size(269, 22)
        Me.MenuVertexFigure_Cut.Text = "切り取り(&T)"
        '
        'MenuVertexFigure_Copy
        '
        Me.MenuVertexFigure_Copy.Image = CType(resources.GetObject("MenuVertexFigure_Copy.Image"), System.Drawing.Image)
        Me.MenuVertexFigure_Copy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexFigure_Copy.Name = "MenuVertexFigure_Copy"
        Me.MenuVertexFigure_Copy.Size = New System.Drawing.Size(269, 22)
        Me.MenuVertexFigure_Copy.Text = "コピー(&C)"
        '
        'MenuVertexFigure_Paste
        '
        Me.MenuVertexFigure_Paste.Image = CType(resources.GetObject("MenuVertexFigure_Paste.Image"), System.Drawing.Image)
        Me.MenuVertexFigure_Paste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexFigure_Paste.Name = "MenuVertexFigure_Paste"
        Me.MenuVertexFigure_Paste.Size = New System.Drawing.Size(269, 22)
        Me.MenuVertexFigure_Paste.Text = "貼り付け(&P)"
        '
        'MenuVertexFigure_Delete
        '
        Me.MenuVertexFigure_Delete.Image = CType(resources.GetObject("MenuVertexFigure_Delete.Image"), System.Drawing.Image)
        Me.MenuVertexFigure_Delete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexFigure_Delete.Name = "MenuVertexFigure_Delete"
        Me.MenuVertexFigure_Delete.Size = New System.Drawing.Size(269, 22)
        Me.MenuVertexFigure_Delete.Text = "削除(&L)"
        '
        'ToolStripSeparator49
        '
        Me.ToolStripSeparator49.Name = "ToolStripSeparator49"
        Me.ToolStripSeparator49.Size = New System.Drawing.Size(266, 6)
        '
        'MenuVertexFigure_Wizard
        '
        Me.MenuVertexFigure_Wizard.Image = CType(resources.GetObject("MenuVertexFigure_Wizard.Image"), System.Drawing.Image)
        Me.MenuVertexFigure_Wizard.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexFigure_Wizard.Name = "MenuVertexFigure_Wizard"
        Me.MenuVertexFigure_Wizard.Size = New System.Drawing.Size(269, 22)
        Me.MenuVertexFigure_Wizard.Text = "編集(&E)..."
        '
        'ToolStripSeparator80
        '
        Me.ToolStripSeparator80.Name = "ToolStripSeparator80"
        Me.ToolStripSeparator80.Size = New System.Drawing.Size(266, 6)
        '
        'MenuVertexFigure_Release
        '
        Me.MenuVertexFigure_Release.Name = "MenuVertexFigure_Release"
        Me.MenuVertexFigure_Release.Size = New System.Drawing.Size(269, 22)
        Me.MenuVertexFigure_Release.Text = "頂点の図形を残してオブジェクトを削除(&X)"
        '
        'MenuStringFigure
        '
        Me.MenuStringFigure.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuStringFigure_Cut, Me.MenuStringFigure_Copy, Me.MenuStringFigure_Paste, Me.MenuStringFigure_Delete})
        Me.MenuStringFigure.Name = "MenuStringFigure"
        Me.MenuStringFigure.Size = New System.Drawing.Size(291, 22)
        Me.MenuStringFigure.Text = "文字列中の図形(&S)"
        '
        'MenuStringFigure_Cut
        '
        Me.MenuStringFigure_Cut.Image = CType(resources.GetObject("MenuStringFigure_Cut.Image"), System.Drawing.Image)
        Me.MenuStringFigure_Cut.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuStringFigure_Cut.Name = "MenuStringFigure_Cut"
        Me.MenuStringFigure_Cut.Size = New System.Drawing.Size(130, 22)
        Me.MenuStringFigure_Cut.Text = "切り取り(&T)"
        '
        'MenuStringFigure_Copy
        '
        Me.MenuStringFigure_Copy.Image = CType(resources.GetObject("MenuStringFigure_Copy.Image"), System.Drawing.Image)
        Me.MenuStringFigure_Copy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuStringFigure_Copy.Name = "MenuStringFigure_Copy"
        Me.MenuStringFigure_Copy.Size = New System.Drawing.Size(130, 22)
        Me.MenuStringFigure_Copy.Text = "コピー(&C)"
        '
        'MenuStringFigure_Paste
        '
        Me.MenuStringFigure_Paste.Image = CType(resources.GetObject("MenuStringFigure_Paste.Image"), System.Drawing.Image)
        Me.MenuStringFigure_Paste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuStringFigure_Paste.Name = "MenuStringFigure_Paste"
        Me.MenuStringFigure_Paste.Size = New System.Drawing.Size(130, 22)
        Me.MenuStringFigure_Paste.Text = "貼り付け(&P)"
        '
        'MenuStringFigure_Delete
        '
        Me.MenuStringFigure_Delete.Image = CType(resources.GetObject("MenuStringFigure_Delete.Image"), System.Drawing.Image)
        Me.MenuStringFigure_Delete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuStringFigure_Delete.Name = "MenuStringFigure_Delete"
        Me.MenuStringFigure_Delete.Size = New System.Drawing.Size(130, 22)
        Me.MenuStringFigure_Delete.Text = "削除(&L)"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(288, 6)
        '
        'MenuPasteMetafile
        '
        Me.MenuPasteMetafile.Image = CType(resources.GetObject("MenuPasteMetafile.Image"), System.Drawing.Image)
        Me.MenuPasteMetafile.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPasteMetafile.Name = "MenuPasteMetafile"
        Me.MenuPasteMetafile.Size = New System.Drawing.Size(291, 22)
        Me.MenuPasteMetafile.Text = "メタファイルをグループとして貼り付け(&Q)"
        Me.MenuPasteMetafile.ToolTipText = "クリップボードからメタファイルを編集可能な形で貼り付けます。"
        '
        'MenuConvertToBitmap
        '
        Me.MenuConvertToBitmap.Image = CType(resources.GetObject("MenuConvertToBitmap.Image"), System.Drawing.Image)
        Me.MenuConvertToBitmap.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuConvertToBitmap.Name = "MenuConvertToBitmap"
        Me.MenuConvertToBitmap.Size = New System.Drawing.Size(291, 22)
        Me.MenuConvertToBitmap.Text = "ビットマップに変換(&J)"
        '
        'MenuDeleteOutliers
        '
        Me.MenuDeleteOutliers.Name = "MenuDeleteOutliers"
        Me.MenuDeleteOutliers.Size = New System.Drawing.Size(291, 22)
        Me.MenuDeleteOutliers.Text = "キャンバス外のオブジェクトを削除(&X)"
        '
        'MenuDeleteDuplicated
        '
        Me.MenuDeleteDuplicated.Name = "MenuDeleteDuplicated"
        Me.MenuDeleteDuplicated.Size = New System.Drawing.Size(291, 22)
        Me.MenuDeleteDuplicated.Text = "重複オブジェクトの削除(&R)"
        '
        'MenuGraphics
        '
        Me.MenuGraphics.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolPointer, Me.MenuToolLine, Me.MenuToolCurve, Me.MenuToolFundamental, Me.MenuToolFunc1, Me.MenuToolFunc2, Me.MenuToolSpecial, Me.ToolStripSeparator16, Me.MenuData, Me.ToolStripSeparator17, Me.MenuConvert, Me.MenuSetStyles, Me.MenuConvertColors, Me.ToolStripSeparator18, Me.MenuZOrder, Me.MenuGroup, Me.ToolStripSeparator19, Me.MenuConnectedObject, Me.ToolStripSeparator20, Me.MenuConvertToLine, Me.MenuFundamentalConvert, Me.MenuGraphAxisConvert, Me.ToolStripSeparator21, Me.MenuLock, Me.MenuFigHide, Me.MenuHilight, Me.ToolStripSeparator22, Me.MenuPointerSelect})
        Me.MenuGraphics.Name = "MenuGraphics"
        Me.MenuGraphics.Size = New System.Drawing.Size(59, 19)
        Me.MenuGraphics.Text = "図形(&G)"
        '
        'MenuToolPointer
        '
        Me.MenuToolPointer.Image = CType(resources.GetObject("MenuToolPointer.Image"), System.Drawing.Image)
        Me.MenuToolPointer.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolPointer.Name = "MenuToolPointer"
        Me.MenuToolPointer.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolPointer.Text = "マウスポインタ(&M)"
        '
        'MenuToolLine
        '
        Me.MenuToolLine.Image = CType(resources.GetObject("MenuToolLine.Image"), System.Drawing.Image)
        Me.MenuToolLine.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolLine.Name = "MenuToolLine"
        Me.MenuToolLine.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolLine.Text = "直線ツール(&I)"
        '
        'MenuToolCurve
        '
        Me.MenuToolCurve.Image = CType(resources.GetObject("MenuToolCurve.Image"), System.Drawing.Image)
        Me.MenuToolCurve.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolCurve.Name = "MenuToolCurve"
        Me.MenuToolCurve.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolCurve.Text = "曲線ツール(&C)"
        '
        'MenuToolFundamental
        '
        Me.MenuToolFundamental.Image = CType(resources.GetObject("MenuToolFundamental.Image"), System.Drawing.Image)
        Me.MenuToolFundamental.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolFundamental.Name = "MenuToolFundamental"
        Me.MenuToolFundamental.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolFundamental.Text = "基本図形ツール(&E)"
        '
        'MenuToolFunc1
        '
        Me.MenuToolFunc1.Image = CType(resources.GetObject("MenuToolFunc1.Image"), System.Drawing.Image)
        Me.MenuToolFunc1.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolFunc1.Name = "MenuToolFunc1"
        Me.MenuToolFunc1.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolFunc1.Text = "関数ツール y=f(x) (&F)"
        '
        'MenuToolFunc2
        '
        Me.MenuToolFunc2.Image = CType(resources.GetObject("MenuToolFunc2.Image"), System.Drawing.Image)
        Me.MenuToolFunc2.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolFunc2.Name = "MenuToolFunc2"
        Me.MenuToolFunc2.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolFunc2.Text = "関数ツール x=f(t),y=g(t) (&N)"
        '
        'MenuToolSpecial
        '
        Me.MenuToolSpecial.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolAxis, Me.MenuToolBargraph, Me.MenuToolBunpu, Me.MenuToolParenthesis, Me.MenuTool3Dplot, Me.MenuToolFuncImp, Me.MenuToolTable, Me.MenuCmdPlot, Me.MenuToolSpuit})
        Me.MenuToolSpecial.Image = CType(resources.GetObject("MenuToolSpecial.Image"), System.Drawing.Image)
        Me.MenuToolSpecial.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolSpecial.Name = "MenuToolSpecial"
        Me.MenuToolSpecial.Size = New System.Drawing.Size(214, 22)
        Me.MenuToolSpecial.Text = "特殊ツール(&S)"
        '
        'MenuToolAxis
        '
        Me.MenuToolAxis.Image = CType(resources.GetObject("MenuToolAxis.Image"), System.Drawing.Image)
        Me.MenuToolAxis.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolAxis.Name = "MenuToolAxis"
        Me.MenuToolAxis.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolAxis.Text = "座標軸(&A)"
        '
        'MenuToolBargraph
        '
        Me.MenuToolBargraph.Image = CType(resources.GetObject("MenuToolBargraph.Image"), System.Drawing.Image)
        Me.MenuToolBargraph.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolBargraph.Name = "MenuToolBargraph"
        Me.MenuToolBargraph.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolBargraph.Text = "棒グラフ(&B)"
        '
        'MenuToolBunpu
        '
        Me.MenuToolBunpu.Image = My.Resources.Resources.menu_bunpu
        Me.MenuToolBunpu.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolBunpu.Name = "MenuToolBunpu"
        Me.MenuToolBunpu.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolBunpu.Text = "分布グラフ(&S)"
        '
        'MenuToolParenthesis
        '
        Me.MenuToolParenthesis.Image = CType(resources.GetObject("MenuToolParenthesis.Image"), System.Drawing.Image)
        Me.MenuToolParenthesis.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolParenthesis.Name = "MenuToolParenthesis"
        Me.MenuToolParenthesis.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolParenthesis.Text = "括弧(&P)"
        '
        'MenuTool3Dplot
        '
        Me.MenuTool3Dplot.Image = CType(resources.GetObject("MenuTool3Dplot.Image"), System.Drawing.Image)
        Me.MenuTool3Dplot.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTool3Dplot.Name = "MenuTool3Dplot"
        Me.MenuTool3Dplot.Size = New System.Drawing.Size(190, 22)
        Me.MenuTool3Dplot.Text = "3次元プロット(&D)"
        '
        'MenuToolFuncImp
        '
        Me.MenuToolFuncImp.Image = CType(resources.GetObject("MenuToolFuncImp.Image"), System.Drawing.Image)
        Me.MenuToolFuncImp.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolFuncImp.Name = "MenuToolFuncImp"
        Me.MenuToolFuncImp.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolFuncImp.Text = "陰関数(&I)"
        '
        'MenuToolTable
        '
        Me.MenuToolTable.Image = CType(resources.GetObject("MenuToolTable.Image"), System.Drawing.Image)
        Me.MenuToolTable.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolTable.Name = "MenuToolTable"
        Me.MenuToolTable.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolTable.Text = "テーブル(&T)"
        '
        'MenuCmdPlot
        '
        Me.MenuCmdPlot.Image = CType(resources.GetObject("MenuCmdPlot.Image"), System.Drawing.Image)
        Me.MenuCmdPlot.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCmdPlot.Name = "MenuCmdPlot"
        Me.MenuCmdPlot.Size = New System.Drawing.Size(190, 22)
        Me.MenuCmdPlot.Text = "コマンドプロット(&C)"
        '
        'MenuToolSpuit
        '
        Me.MenuToolSpuit.Image = CType(resources.GetObject("MenuToolSpuit.Image"), System.Drawing.Image)
        Me.MenuToolSpuit.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuToolSpuit.Name = "MenuToolSpuit"
        Me.MenuToolSpuit.Size = New System.Drawing.Size(190, 22)
        Me.MenuToolSpuit.Text = "キャンバスの色を取得(&G)"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(211, 6)
        '
        'MenuData
        '
        Me.MenuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuData_Load, Me.MenuData_Paste, Me.MenuData_Link, Me.ToolStripSeparator50, Me.MenuData_Save, Me.MenuData_Copy, Me.MenuData_Worksheet, Me.ToolStripSeparator51, Me.MenuData_Mapping, Me.MenuData_SwapXY, Me.MenuData_ConvX, Me.MenuData_ConvY, Me.ToolStripSeparator106, Me.MenuData_Restore, Me.MenuData_CopyParam, Me.MenuData_CopyComment, Me.MenuData_SetRange, Me.MenuData_ConfInt, Me.ToolStripSeparator137, Me.MenuData_FuncY, Me.MenuData_FuncRsq, Me.MenuCalcTF, Me.MenuFindLink})
        Me.MenuData.Image = CType(resources.GetObject("MenuData.Image"), System.Drawing.Image)
        Me.MenuData.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData.Name = "MenuData"
        Me.MenuData.Size = New System.Drawing.Size(214, 22)
        Me.MenuData.Text = "データと折れ線グラフ(&D)"
        '
        'MenuData_Load
        '
        Me.MenuData_Load.Image = CType(resources.GetObject("MenuData_Load.Image"), System.Drawing.Image)
        Me.MenuData_Load.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData_Load.Name = "MenuData_Load"
        Me.MenuData_Load.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.MenuData_Load.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Load.Text = "ファイルから読み込み(&F)"
        '
        'MenuData_Paste
        '
        Me.MenuData_Paste.Image = My.Resources.Resources.TBR_PASTEDATA2
        Me.MenuData_Paste.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData_Paste.Name = "MenuData_Paste"
        Me.MenuData_Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.MenuData_Paste.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Paste.Text = "クリップボードから貼り付け(&D)"
        '
        'MenuData_Link
        '
        Me.MenuData_Link.Image = My.Resources.Resources.menu_link
        Me.MenuData_Link.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData_Link.Name = "MenuData_Link"
        Me.MenuData_Link.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.MenuData_Link.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Link.Text = "テーブルからリンク貼り付け(&K)..."
        '
        'ToolStripSeparator50
        '
        Me.ToolStripSeparator50.Name = "ToolStripSeparator50"
        Me.ToolStripSeparator50.Size = New System.Drawing.Size(288, 6)
        '
        'MenuData_Save
        '
        Me.MenuData_Save.Image = CType(resources.GetObject("MenuData_Save.Image"), System.Drawing.Image)
        Me.MenuData_Save.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData_Save.Name = "MenuData_Save"
        Me.MenuData_Save.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Save.Text = "ファイルに保存(&S)"
        '
        'MenuData_Copy
        '
        Me.MenuData_Copy.Image = CType(resources.GetObject("MenuData_Copy.Image"), System.Drawing.Image)
        Me.MenuData_Copy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData_Copy.Name = "MenuData_Copy"
        Me.MenuData_Copy.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuData_Copy.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Copy.Text = "クリップボードにコピー(&C)"
        '
        'MenuData_Worksheet
        '
        Me.MenuData_Worksheet.Image = CType(resources.GetObject("MenuData_Worksheet.Image"), System.Drawing.Image)
        Me.MenuData_Worksheet.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuData_Worksheet.Name = "MenuData_Worksheet"
        Me.MenuData_Worksheet.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Worksheet.Text = "ワークシートに出力(&W)"
        '
        'ToolStripSeparator51
        '
        Me.ToolStripSeparator51.Name = "ToolStripSeparator51"
        Me.ToolStripSeparator51.Size = New System.Drawing.Size(288, 6)
        '
        'MenuData_Mapping
        '
        Me.MenuData_Mapping.Name = "MenuData_Mapping"
        Me.MenuData_Mapping.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Mapping.Text = "再マッピング(&M)"
        '
        'MenuData_SwapXY
        '
        Me.MenuData_SwapXY.Name = "MenuData_SwapXY"
        Me.MenuData_SwapXY.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_SwapXY.Text = "X座標とY座標の交換(&E)"
        '
        'MenuData_ConvX
        '
        Me.MenuData_ConvX.Name = "MenuData_ConvX"
        Me.MenuData_ConvX.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_ConvX.Text = "X値を変換(&X)..."
        '
        'MenuData_ConvY
        '
        Me.MenuData_ConvY.Name = "MenuData_ConvY"
        Me.MenuData_ConvY.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_ConvY.Text = "Y値を変換(&Y)..."
        '
        'ToolStripSeparator106
        '
        Me.ToolStripSeparator106.Name = "ToolStripSeparator106"
        Me.ToolStripSeparator106.Size = New System.Drawing.Size(288, 6)
        '
        'MenuData_Restore
        '
        Me.MenuData_Restore.Name = "MenuData_Restore"
        Me.MenuData_Restore.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_Restore.Text = "関数近似の元データを復元(&R)..."
        '
        'MenuData_CopyParam
        '
        Me.MenuData_CopyParam.Name = "MenuData_CopyParam"
        Me.MenuData_CopyParam.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_CopyParam.Text = "関数のパラメータをコピー(&O)"
        '
        'MenuData_CopyComment
        '
        Me.MenuData_CopyComment.Name = "MenuData_CopyComment"
        Me.MenuData_CopyComment.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_CopyComment.Text = "関数のコメント欄の変数をコピー(&N)..."
        '
        'MenuData_SetRange
        '
        Me.MenuData_SetRange.Name = "MenuData_SetRange"
        Me.MenuData_SetRange.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_SetRange.Text = "関数の独立変数の範囲を設定(&V)..."
        '
        'MenuData_ConfInt
        '
        Me.MenuData_ConfInt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuConfInt_1, Me.MenuConfInt_0, Me.MenuConfInt_2, Me.ToolStripSeparator131, Me.MenuConfInt_4})
        Me.MenuData_ConfInt.Name = "MenuData_ConfInt"
        Me.MenuData_ConfInt.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_ConfInt.Text = "近似直線に関する処理(&I)"
        '
        'MenuConfInt_1
        '
        Me.MenuConfInt_1.Name = "MenuConfInt_1"
        Me.MenuConfInt_1.Size = New System.Drawing.Size(204, 22)
        Me.MenuConfInt_1.Text = "Yの平均値の信頼区間(&M)"
        '
        'MenuConfInt_0
        '
        Me.MenuConfInt_0.Name = "MenuConfInt_0"
        Me.MenuConfInt_0.Size = New System.Drawing.Size(204, 22)
        Me.MenuConfInt_0.Text = "Yの推定値の予測区間(&Y)"
        '
        'MenuConfInt_2
        '
        Me.MenuConfInt_2.Name = "MenuConfInt_2"
        Me.MenuConfInt_2.Size = New System.Drawing.Size(204, 22)
        Me.MenuConfInt_2.Text = "等確率楕円(&E)"
        '
        'ToolStripSeparator131
        '
        Me.ToolStripSeparator131.Name = "ToolStripSeparator131"
        Me.ToolStripSeparator131.Size = New System.Drawing.Size(201, 6)
        '
        'MenuConfInt_4
        '
        Me.MenuConfInt_4.Name = "MenuConfInt_4"
        Me.MenuConfInt_4.Size = New System.Drawing.Size(204, 22)
        Me.MenuConfInt_4.Text = "回帰直線の差の検定(&S)"
        '
        'ToolStripSeparator137
        '
        Me.ToolStripSeparator137.Name = "ToolStripSeparator137"
        Me.ToolStripSeparator137.Size = New System.Drawing.Size(288, 6)
        '
        'MenuData_FuncY
        '
        Me.MenuData_FuncY.Name = "MenuData_FuncY"
        Me.MenuData_FuncY.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_FuncY.Text = "クリッポボードX→関数のY(&F)"
        '
        'MenuData_FuncRsq
        '
        Me.MenuData_FuncRsq.Name = "MenuData_FuncRsq"
        Me.MenuData_FuncRsq.Size = New System.Drawing.Size(291, 22)
        Me.MenuData_FuncRsq.Text = "直線オブジェクトと関数のr2(&Q)..."
        '
        'MenuCalcTF
        '
        Me.MenuCalcTF.Name = "MenuCalcTF"
        Me.MenuCalcTF.Size = New System.Drawing.Size(291, 22)
        Me.MenuCalcTF.Text = "パワースペクトルと伝達関数(&T)..."
        '
        'MenuFindLink
        '
        Me.MenuFindLink.Name = "MenuFindLink"
        Me.MenuFindLink.Size = New System.Drawing.Size(291, 22)
        Me.MenuFindLink.Text = "テーブルとのリンクを自動生成(&L)"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(211, 6)
        '
        'MenuConvert
        '
        Me.MenuConvert.Image = My.Resources.Resources.TBR_TOOL
        Me.MenuConvert.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuConvert.Name = "MenuConvert"
        Me.MenuConvert.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.MenuConvert.Size = New System.Drawing.Size(214, 22)
        Me.MenuConvert.Text = "図形の設定(&V)..."
        '
        'MenuSetStyles
        '
        Me.MenuSetStyles.Image = CType(resources.GetObject("MenuSetStyles.Image"), System.Drawing.Image)
        Me.MenuSetStyles.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSetStyles.Name = "MenuSetStyles"
        Me.MenuSetStyles.Size = New System.Drawing.Size(214, 22)
        Me.MenuSetStyles.Text = "スタイルの一括変更(&T)..."
        '
        'MenuConvertColors
        '
        Me.MenuConvertColors.Image = My.Resources.Resources.MENU_TONE
        Me.MenuConvertColors.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuConvertColors.Name = "MenuConvertColors"
        Me.MenuConvertColors.Size = New System.Drawing.Size(214, 22)
        Me.MenuConvertColors.Text = "色の調整(&A)..."
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(211, 6)
        '
        'MenuZOrder
        '
        Me.MenuZOrder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSelectNext, Me.MenuOrder_FrontMost, Me.MenuOrder_Front, Me.MenuOrder_Back, Me.MenuOrder_BackMost, Me.ToolStripSeparator54, Me.MenuOrder_BackGrid, Me.ToolStripSeparator140, Me.MenuOrder_Reverse, Me.MenuOrder_Position})
        Me.MenuZOrder.Name = "MenuZOrder"
        Me.MenuZOrder.Size = New System.Drawing.Size(214, 22)
        Me.MenuZOrder.Text = "順序(&Z)"
        '
        'MenuSelectNext
        '
        Me.MenuSelectNext.Image = My.Resources.Resources.TBR_SELECT
        Me.MenuSelectNext.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSelectNext.Name = "MenuSelectNext"
        Me.MenuSelectNext.ShortcutKeyDisplayString = "\"
        Me.MenuSelectNext.Size = New System.Drawing.Size(190, 22)
        Me.MenuSelectNext.Text = "次の候補を選択(&A)"
        '
        'MenuOrder_FrontMost
        '
        Me.MenuOrder_FrontMost.Image = CType(resources.GetObject("MenuOrder_FrontMost.Image"), System.Drawing.Image)
        Me.MenuOrder_FrontMost.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuOrder_FrontMost.Name = "MenuOrder_FrontMost"
        Me.MenuOrder_FrontMost.ShortcutKeyDisplayString = "["
        Me.MenuOrder_FrontMost.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_FrontMost.Text = "最前面に移動(&F)"
        '
        'MenuOrder_Front
        '
        Me.MenuOrder_Front.Image = CType(resources.GetObject("MenuOrder_Front.Image"), System.Drawing.Image)
        Me.MenuOrder_Front.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuOrder_Front.Name = "MenuOrder_Front"
        Me.MenuOrder_Front.ShortcutKeyDisplayString = "Shift+["
        Me.MenuOrder_Front.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_Front.Text = "前面に移動(&R)"
        '
        'MenuOrder_Back
        '
        Me.MenuOrder_Back.Image = CType(resources.GetObject("MenuOrder_Back.Image"), System.Drawing.Image)
        Me.MenuOrder_Back.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuOrder_Back.Name = "MenuOrder_Back"
        Me.MenuOrder_Back.ShortcutKeyDisplayString = "Shift+]"
        Me.MenuOrder_Back.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_Back.Text = "背面に移動(&K)"
        '
        'MenuOrder_BackMost
        '
        Me.MenuOrder_BackMost.Image = CType(resources.GetObject("MenuOrder_BackMost.Image"), System.Drawing.Image)
        Me.MenuOrder_BackMost.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuOrder_BackMost.Name = "MenuOrder_BackMost"
        Me.MenuOrder_BackMost.ShortcutKeyDisplayString = "]"
        Me.MenuOrder_BackMost.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_BackMost.Text = "最背面に移動(&B)"
        '
        'ToolStripSeparator54
        '
        Me.ToolStripSeparator54.Name = "ToolStripSeparator54"
        Me.ToolStripSeparator54.Size = New System.Drawing.Size(187, 6)
        '
        'MenuOrder_BackGrid
        '
        Me.MenuOrder_BackGrid.Name = "MenuOrder_BackGrid"
        Me.MenuOrder_BackGrid.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_BackGrid.Text = "グリッドの背面に移動(&G)"
        '
        'ToolStripSeparator140
        '
        Me.ToolStripSeparator140.Name = "ToolStripSeparator140"
        Me.ToolStripSeparator140.Size = New System.Drawing.Size(187, 6)
        '
        'MenuOrder_Reverse
        '
        Me.MenuOrder_Reverse.Name = "MenuOrder_Reverse"
        Me.MenuOrder_Reverse.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_Reverse.Text = "逆順に並べ替え(&V)"
        '
        'MenuOrder_Position
        '
        Me.MenuOrder_Position.Name = "MenuOrder_Position"
        Me.MenuOrder_Position.Size = New System.Drawing.Size(190, 22)
        Me.MenuOrder_Position.Text = "位置順に並べ替え(&P)"
        '
        'MenuGroup
        '
        Me.MenuGroup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuGroup_Group, Me.MenuGroup_Ungroup, Me.MenuGroup_Regroup, Me.ToolStripSeparator52, Me.MenuGroup_Border, Me.MenuGroup_Separate, Me.MenuGroup_ApplyBorder, Me.ToolStripSeparator53, Me.MenuGroup_Clipping, Me.MenuGroup_Isotropic, Me.MenuGroupFrame, Me.MenuPolyPolygon, Me.ToolStripSeparator129, Me.MenuGroup_StretchLFix, Me.MenuGroup_StretchRFix, Me.MenuGroup_StretchTFix, Me.MenuGroup_StretchBFix, Me.MenuGroup_Move, Me.MenuGroup_Offset})
        Me.MenuGroup.Name = "MenuGroup"
        Me.MenuGroup.Size = New System.Drawing.Size(214, 22)
        Me.MenuGroup.Text = "グループ(&G)"
        '
        'MenuGroup_Group
        '
        Me.MenuGroup_Group.Image = CType(resources.GetObject("MenuGroup_Group.Image"), System.Drawing.Image)
        Me.MenuGroup_Group.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuGroup_Group.Name = "MenuGroup_Group"
        Me.MenuGroup_Group.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.MenuGroup_Group.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Group.Text = "グループ化(&G)"
        '
        'MenuGroup_Ungroup
        '
        Me.MenuGroup_Ungroup.Image = CType(resources.GetObject("MenuGroup_Ungroup.Image"), System.Drawing.Image)
        Me.MenuGroup_Ungroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuGroup_Ungroup.Name = "MenuGroup_Ungroup"
        Me.MenuGroup_Ungroup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.MenuGroup_Ungroup.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Ungroup.Text = "グループ解除(&H)"
        '
        'MenuGroup_Regroup
        '
        Me.MenuGroup_Regroup.Image = CType(resources.GetObject("MenuGroup_Regroup.Image"), System.Drawing.Image)
        Me.MenuGroup_Regroup.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuGroup_Regroup.Name = "MenuGroup_Regroup"
        Me.MenuGroup_Regroup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.MenuGroup_Regroup.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Regroup.Text = "再グループ化(&R)"
        '
        'ToolStripSeparator52
        '
        Me.ToolStripSeparator52.Name = "ToolStripSeparator52"
        Me.ToolStripSeparator52.Size = New System.Drawing.Size(310, 6)
        '
        'MenuGroup_Border
        '
        Me.MenuGroup_Border.Name = "MenuGroup_Border"
        Me.MenuGroup_Border.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.MenuGroup_Border.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Border.Text = "境界長方形を変更(&B)"
        '
        'MenuGroup_Separate
        '
        Me.MenuGroup_Separate.Name = "MenuGroup_Separate"
        Me.MenuGroup_Separate.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.MenuGroup_Separate.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Separate.Text = "個別化(&S)"
        '
        'MenuGroup_ApplyBorder
        '
        Me.MenuGroup_ApplyBorder.Name = "MenuGroup_ApplyBorder"
        Me.MenuGroup_ApplyBorder.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.MenuGroup_ApplyBorder.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_ApplyBorder.Text = "記録した位置とサイズでグループ化(&A)"
        '
        'ToolStripSeparator53
        '
        Me.ToolStripSeparator53.Name = "ToolStripSeparator53"
        Me.ToolStripSeparator53.Size = New System.Drawing.Size(310, 6)
        '
        'MenuGroup_Clipping
        '
        Me.MenuGroup_Clipping.Name = "MenuGroup_Clipping"
        Me.MenuGroup_Clipping.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Clipping.Text = "クリッピング(&C)..."
        '
        'MenuGroup_Isotropic
        '
        Me.MenuGroup_Isotropic.Name = "MenuGroup_Isotropic"
        Me.MenuGroup_Isotropic.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Isotropic.Text = "縦横比を保つ(&I)"
        '
        'MenuGroupFrame
        '
        Me.MenuGroupFrame.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCreateWinding, Me.ToolStripSeparator142, Me.MenuGroupFrameSet, Me.MenuGroupFrameClear})
        Me.MenuGroupFrame.Name = "MenuGroupFrame"
        Me.MenuGroupFrame.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroupFrame.Text = "外枠を表示(&F)"
        '
        'MenuCreateWinding
        '
        Me.MenuCreateWinding.Name = "MenuCreateWinding"
        Me.MenuCreateWinding.Size = New System.Drawing.Size(235, 22)
        Me.MenuCreateWinding.Text = "直線オブジェクトに変換して描く(&O)"
        '
        'ToolStripSeparator142
        '
        Me.ToolStripSeparator142.Name = "ToolStripSeparator142"
        Me.ToolStripSeparator142.Size = New System.Drawing.Size(232, 6)
        '
        'MenuGroupFrameSet
        '
        Me.MenuGroupFrameSet.Name = "MenuGroupFrameSet"
        Me.MenuGroupFrameSet.Size = New System.Drawing.Size(235, 22)
        Me.MenuGroupFrameSet.Text = "合成リージョンの設定(&S)"
        '
        'MenuGroupFrameClear
        '
        Me.MenuGroupFrameClear.Name = "MenuGroupFrameClear"
        Me.MenuGroupFrameClear.Size = New System.Drawing.Size(235, 22)
        Me.MenuGroupFrameClear.Text = "合成リージョンの解除(&R)"
        '
        'MenuPolyPolygon
        '
        Me.MenuPolyPolygon.Image = CType(resources.GetObject("MenuPolyPolygon.Image"), System.Drawing.Image)
        Me.MenuPolyPolygon.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPolyPolygon.Name = "MenuPolyPolygon"
        Me.MenuPolyPolygon.Size = New System.Drawing.Size(313, 22)
        Me.MenuPolyPolygon.Text = "ポリポリゴンのグループを作成(&P)"
        '
        'ToolStripSeparator129
        '
        Me.ToolStripSeparator129.Name = "ToolStripSeparator129"
        Me.ToolStripSeparator129.Size = New System.Drawing.Size(310, 6)
        '
        'MenuGroup_StretchLFix
        '
        Me.MenuGroup_StretchLFix.Name = "MenuGroup_StretchLFix"
        Me.MenuGroup_StretchLFix.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_StretchLFix.Text = "左端を基準にグループ内を横に伸縮(&W)..."
        '
        'MenuGroup_StretchRFix
        '
        Me.MenuGroup_StretchRFix.Name = "MenuGroup_StretchRFix"
        Me.MenuGroup_StretchRFix.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_StretchRFix.Text = "右端を基準にグループ内を横に伸縮(&X)..."
        '
        'MenuGroup_StretchTFix
        '
        Me.MenuGroup_StretchTFix.Name = "MenuGroup_StretchTFix"
        Me.MenuGroup_StretchTFix.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_StretchTFix.Text = "上端を基準にグループ内を縦に伸縮(&Y)..."
        '
        'MenuGroup_StretchBFix
        '
        Me.MenuGroup_StretchBFix.Name = "MenuGroup_StretchBFix"
        Me.MenuGroup_StretchBFix.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_StretchBFix.Text = "下端を基準にグループ内を縦に伸縮(&Z)..."
        '
        'MenuGroup_Move
        '
        Me.MenuGroup_Move.Name = "MenuGroup_Move"
        Me.MenuGroup_Move.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Move.Text = "グループ内を平行移動(&M)..."
        '
        'MenuGroup_Offset
        '
        Me.MenuGroup_Offset.Name = "MenuGroup_Offset"
        Me.MenuGroup_Offset.Size = New System.Drawing.Size(313, 22)
        Me.MenuGroup_Offset.Text = "グループ内を順にずらせる(&O)..."
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(211, 6)
        '
        'MenuConnectedObject
        '
        Me.MenuConnectedObject.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuConnectedObject_Prev, Me.MenuConnectedObject_Next, Me.MenuConnectedObject_All, Me.ToolStripSeparator55, Me.MenuConnectedObject_Unify})
        Me.MenuConnectedObject.Name = "MenuConnectedObject"
        Me.MenuConnectedObject.Size = New System.Drawing.Size(214, 22)
        Me.MenuConnectedObject.Text = "接続オブジェクト(&J)"
        '
        'MenuConnectedObject_Prev
        '
        Me.MenuConnectedObject_Prev.Name = "MenuConnectedObject_Prev"
        Me.MenuConnectedObject_Prev.ShortcutKeyDisplayString = ""
        Me.MenuConnectedObject_Prev.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me.MenuConnectedObject_Prev.Size = New System.Drawing.Size(184, 22)
        Me.MenuConnectedObject_Prev.Text = "前を選択(&J)"
        '
        'MenuConnectedObject_Next
        '
        Me.MenuConnectedObject_Next.Name = "MenuConnectedObject_Next"
        Me.MenuConnectedObject_Next.ShortcutKeyDisplayString = ""
        Me.MenuConnectedObject_Next.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.MenuConnectedObject_Next.Size = New System.Drawing.Size(184, 22)
        Me.MenuConnectedObject_Next.Text = "次を選択(&K)"
        '
        'MenuConnectedObject_All
        '
        Me.MenuConnectedObject_All.Name = "MenuConnectedObject_All"
        Me.MenuConnectedObject_All.ShortcutKeyDisplayString = ""
        Me.MenuConnectedObject_All.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.MenuConnectedObject_All.Size = New System.Drawing.Size(184, 22)
        Me.MenuConnectedObject_All.Text = "全体を選択(&T)"
        '
        'ToolStripSeparator55
        '
        Me.ToolStripSeparator55.Name = "ToolStripSeparator55"
        Me.ToolStripSeparator55.Size = New System.Drawing.Size(181, 6)
        '
        'MenuConnectedObject_Unify
        '
        Me.MenuConnectedObject_Unify.Name = "MenuConnectedObject_Unify"
        Me.MenuConnectedObject_Unify.Size = New System.Drawing.Size(184, 22)
        Me.MenuConnectedObject_Unify.Text = "単一化(&U)"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(211, 6)
        '
        'MenuConvertToLine
        '
        Me.MenuConvertToLine.Image = My.Resources.Resources.MENU_CONVLINE
        Me.MenuConvertToLine.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuConvertToLine.Name = "MenuConvertToLine"
        Me.MenuConvertToLine.Size = New System.Drawing.Size(214, 22)
        Me.MenuConvertToLine.Text = "直線オブジェクトに変換(&O)"
        '
        'MenuFundamentalConvert
        '
        Me.MenuFundamentalConvert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuStringAlone, Me.MenuSizeToPicture, Me.MenuConvFundType, Me.MenuFundUnify, Me.MenuFundLines, Me.MenuConvertToTable, Me.MenuCopyTextCR})
        Me.MenuFundamentalConvert.Name = "MenuFundamentalConvert"
        Me.MenuFundamentalConvert.Size = New System.Drawing.Size(214, 22)
        Me.MenuFundamentalConvert.Text = "基本図形の操作(&R)"
        '
        'MenuStringAlone
        '
        Me.MenuStringAlone.Name = "MenuStringAlone"
        Me.MenuStringAlone.Size = New System.Drawing.Size(248, 22)
        Me.MenuStringAlone.Text = "文字列のみの基本図形に変換(&S)"
        '
        'MenuSizeToPicture
        '
        Me.MenuSizeToPicture.Name = "MenuSizeToPicture"
        Me.MenuSizeToPicture.Size = New System.Drawing.Size(248, 22)
        Me.MenuSizeToPicture.Text = "縦横比をピクチャーに合わせる(&R)"
        '
        'MenuConvFundType
        '
        Me.MenuConvFundType.Name = "MenuConvFundType"
        Me.MenuConvFundType.Size = New System.Drawing.Size(248, 22)
        Me.MenuConvFundType.Text = "グループ内の図形の種類を変更(&G)"
        '
        'MenuFundUnify
        '
        Me.MenuFundUnify.Name = "MenuFundUnify"
        Me.MenuFundUnify.Size = New System.Drawing.Size(248, 22)
        Me.MenuFundUnify.Text = "行を結合して単一化(&U)"
        '
        'MenuFundLines
        '
        Me.MenuFundLines.Name = "MenuFundLines"
        Me.MenuFundLines.Size = New System.Drawing.Size(248, 22)
        Me.MenuFundLines.Text = "行を分離して個別化(&I)"
        '
        'MenuConvertToTable
        '
        Me.MenuConvertToTable.Name = "MenuConvertToTable"
        Me.MenuConvertToTable.Size = New System.Drawing.Size(248, 22)
        Me.MenuConvertToTable.Text = "テーブルオブジェクトに変換(&T)"
        '
        'MenuCopyTextCR
        '
        Me.MenuCopyTextCR.Name = "MenuCopyTextCR"
        Me.MenuCopyTextCR.Size = New System.Drawing.Size(248, 22)
        Me.MenuCopyTextCR.Text = "表示テキストを改行区切りでコピー(&C)"
        '
        'MenuGraphAxisConvert
        '
        Me.MenuGraphAxisConvert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuGAScale, Me.MenuGALimitX, Me.MenuGALimitY, Me.ToolStripSeparator141, Me.MenuUpdateAxis})
        Me.MenuGraphAxisConvert.Name = "MenuGraphAxisConvert"
        Me.MenuGraphAxisConvert.Size = New System.Drawing.Size(214, 22)
        Me.MenuGraphAxisConvert.Text = "座標軸の操作(&X)"
        '
        'MenuGAScale
        '
        Me.MenuGAScale.Name = "MenuGAScale"
        Me.MenuGAScale.Size = New System.Drawing.Size(195, 22)
        Me.MenuGAScale.Text = "座標軸をスケーリング(&S)..."
        '
        'MenuGALimitX
        '
        Me.MenuGALimitX.Name = "MenuGALimitX"
        Me.MenuGALimitX.Size = New System.Drawing.Size(195, 22)
        Me.MenuGALimitX.Text = "X軸の範囲を変更(&X)..."
        '
        'MenuGALimitY
        '
        Me.MenuGALimitY.Name = "MenuGALimitY"
        Me.MenuGALimitY.Size = New System.Drawing.Size(195, 22)
        Me.MenuGALimitY.Text = "Y軸の範囲を変更(&Y)..."
        '
        'ToolStripSeparator141
        '
        Me.ToolStripSeparator141.Name = "ToolStripSeparator141"
        Me.ToolStripSeparator141.Size = New System.Drawing.Size(192, 6)
        '
        'MenuUpdateAxis
        '
        Me.MenuUpdateAxis.Name = "MenuUpdateAxis"
        Me.MenuUpdateAxis.Size = New System.Drawing.Size(195, 22)
        Me.MenuUpdateAxis.Text = "軸の設定を反映させる(&R)"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(211, 6)
        '
        'MenuLock
        '
        Me.MenuLock.Image = CType(resources.GetObject("MenuLock.Image"), System.Drawing.Image)
        Me.MenuLock.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuLock.Name = "MenuLock"
        Me.MenuLock.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.MenuLock.Size = New System.Drawing.Size(214, 22)
        Me.MenuLock.Text = "図形をロック(&L)"
        '
        'MenuFigHide
        '
        Me.MenuFigHide.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFigInvisible, Me.MenuFigHatched})
        Me.MenuFigHide.Image = My.Resources.Resources.MENU_INVISIBLE
        Me.MenuFigHide.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFigHide.Name = "MenuFigHide"
        Me.MenuFigHide.Size = New System.Drawing.Size(214, 22)
        Me.MenuFigHide.Text = "図形の出力(&H)"
        '
        'MenuFigInvisible
        '
        Me.MenuFigInvisible.Name = "MenuFigInvisible"
        Me.MenuFigInvisible.Size = New System.Drawing.Size(222, 22)
        Me.MenuFigInvisible.Text = "図形を出力しない(&I)"
        '
        'MenuFigHatched
        '
        Me.MenuFigHatched.Name = "MenuFigHatched"
        Me.MenuFigHatched.Size = New System.Drawing.Size(222, 22)
        Me.MenuFigHatched.Text = "非表示図形を網掛けで示す(&S)"
        '
        'MenuHilight
        '
        Me.MenuHilight.Name = "MenuHilight"
        Me.MenuHilight.Size = New System.Drawing.Size(214, 22)
        Me.MenuHilight.Text = "境界線をハイライト表示(&U)..."
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(211, 6)
        '
        'MenuPointerSelect
        '
        Me.MenuPointerSelect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPointer_Front, Me.MenuPointer_NoGroup, Me.MenuPointer_Group, Me.MenuPointer_Special, Me.MenuPointer_LineAndCurve, Me.MenuPointer_Fundamental, Me.MenuPointer_Func})
        Me.MenuPointerSelect.Name = "MenuPointerSelect"
        Me.MenuPointerSelect.Size = New System.Drawing.Size(214, 22)
        Me.MenuPointerSelect.Text = "マウスポインタの設定(&P)"
        '
        'MenuPointer_Front
        '
        Me.MenuPointer_Front.Name = "MenuPointer_Front"
        Me.MenuPointer_Front.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_Front.Text = "より前面のオブジェクトを選択(&N)"
        '
        'MenuPointer_NoGroup
        '
        Me.MenuPointer_NoGroup.Name = "MenuPointer_NoGroup"
        Me.MenuPointer_NoGroup.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_NoGroup.Text = "グループ化されていないオブジェクトを優先(&O)"
        '
        'MenuPointer_Group
        '
        Me.MenuPointer_Group.Name = "MenuPointer_Group"
        Me.MenuPointer_Group.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_Group.Text = "グループ化されたオブジェクトを優先(&G)"
        '
        'MenuPointer_Special
        '
        Me.MenuPointer_Special.Name = "MenuPointer_Special"
        Me.MenuPointer_Special.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_Special.Text = "特殊グループ（座標軸等）を優先(&S)"
        '
        'MenuPointer_LineAndCurve
        '
        Me.MenuPointer_LineAndCurve.Name = "MenuPointer_LineAndCurve"
        Me.MenuPointer_LineAndCurve.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_LineAndCurve.Text = "直線・曲線オブジェクトを優先(&L)"
        '
        'MenuPointer_Fundamental
        '
        Me.MenuPointer_Fundamental.Name = "MenuPointer_Fundamental"
        Me.MenuPointer_Fundamental.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_Fundamental.Text = "基本図形オブジェクトを優先(&E)"
        '
        'MenuPointer_Func
        '
        Me.MenuPointer_Func.Name = "MenuPointer_Func"
        Me.MenuPointer_Func.Size = New System.Drawing.Size(280, 22)
        Me.MenuPointer_Func.Text = "関数オブジェクトを優先(&F)"
        '
        'MenuVertex
        '
        Me.MenuVertex.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTool_VertexBind, Me.MenuTool_VertexSeparate, Me.MenuTool_VertexAdd, Me.MenuTool_VertexDelete, Me.MenuDeleteByRange, Me.ToolStripSeparator23, Me.MenuVertexAlign, Me.MenuVertexRemove, Me.MenuVertexTrim, Me.MenuVertexDivide, Me.ToolStripSeparator24, Me.MenuVertexDivideByNum, Me.MenuVertexExtractByNum, Me.MenuVertexLeftShift, Me.MenuCopyVertexData, Me.ToolStripSeparator25, Me.MenuVertexStart, Me.MenuVertexEnd, Me.MenuVertexSwap, Me.MenuVertexBindStartEnd, Me.MenuVertexEdit, Me.ToolStripSeparator26, Me.MenuVertexExtend, Me.MenuVertexTrimByFigure, Me.ToolStripSeparator27, Me.MenuVertexMove_Free, Me.MenuVertexMove_Vertical, Me.MenuVertexMove_Horizontal})
        Me.MenuVertex.Name = "MenuVertex"
        Me.MenuVertex.Size = New System.Drawing.Size(58, 19)
        Me.MenuVertex.Text = "頂点(&V)"
        '
        'MenuTool_VertexBind
        '
        Me.MenuTool_VertexBind.Image = CType(resources.GetObject("MenuTool_VertexBind.Image"), System.Drawing.Image)
        Me.MenuTool_VertexBind.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTool_VertexBind.Name = "MenuTool_VertexBind"
        Me.MenuTool_VertexBind.Size = New System.Drawing.Size(272, 22)
        Me.MenuTool_VertexBind.Text = "接続ツール(&B)"
        '
        'MenuTool_VertexSeparate
        '
        Me.MenuTool_VertexSeparate.Image = CType(resources.GetObject("MenuTool_VertexSeparate.Image"), System.Drawing.Image)
        Me.MenuTool_VertexSeparate.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTool_VertexSeparate.Name = "MenuTool_VertexSeparate"
        Me.MenuTool_VertexSeparate.Size = New System.Drawing.Size(272, 22)
        Me.MenuTool_VertexSeparate.Text = "分離ツール(&S)"
        '
        'MenuTool_VertexAdd
        '
        Me.MenuTool_VertexAdd.Image = CType(resources.GetObject("MenuTool_VertexAdd.Image"), System.Drawing.Image)
        Me.MenuTool_VertexAdd.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTool_VertexAdd.Name = "MenuTool_VertexAdd"
        Me.MenuTool_VertexAdd.Size = New System.Drawing.Size(272, 22)
        Me.MenuTool_VertexAdd.Text = "追加ツール(&A)"
        '
        'MenuTool_VertexDelete
        '
        Me.MenuTool_VertexDelete.Image = CType(resources.GetObject("MenuTool_VertexDelete.Image"), System.Drawing.Image)
        Me.MenuTool_VertexDelete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTool_VertexDelete.Name = "MenuTool_VertexDelete"
        Me.MenuTool_VertexDelete.Size = New System.Drawing.Size(272, 22)
        Me.MenuTool_VertexDelete.Text = "削除ツール(&D)"
        '
        'MenuDeleteByRange
        '
        Me.MenuDeleteByRange.Name = "MenuDeleteByRange"
        Me.MenuDeleteByRange.Size = New System.Drawing.Size(272, 22)
        Me.MenuDeleteByRange.Text = "範囲を指定して削除(&L)"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(269, 6)
        '
        'MenuVertexAlign
        '
        Me.MenuVertexAlign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexAlign_Top, Me.MenuVertexAlign_Bottom, Me.MenuVertexAlign_Left, Me.MenuVertexAlign_Right})
        Me.MenuVertexAlign.Name = "MenuVertexAlign"
        Me.MenuVertexAlign.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexAlign.Text = "ガイド線を基準に整列(&N)"
        '
        'MenuVertexAlign_Top
        '
        Me.MenuVertexAlign_Top.Image = CType(resources.GetObject("MenuVertexAlign_Top.Image"), System.Drawing.Image)
        Me.MenuVertexAlign_Top.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexAlign_Top.Name = "MenuVertexAlign_Top"
        Me.MenuVertexAlign_Top.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexAlign_Top.Text = "上側の点を(&T)"
        '
        'MenuVertexAlign_Bottom
        '
        Me.MenuVertexAlign_Bottom.Image = CType(resources.GetObject("MenuVertexAlign_Bottom.Image"), System.Drawing.Image)
        Me.MenuVertexAlign_Bottom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexAlign_Bottom.Name = "MenuVertexAlign_Bottom"
        Me.MenuVertexAlign_Bottom.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexAlign_Bottom.Text = "下側の点を(&B)"
        '
        'MenuVertexAlign_Left
        '
        Me.MenuVertexAlign_Left.Image = CType(resources.GetObject("MenuVertexAlign_Left.Image"), System.Drawing.Image)
        Me.MenuVertexAlign_Left.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexAlign_Left.Name = "MenuVertexAlign_Left"
        Me.MenuVertexAlign_Left.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexAlign_Left.Text = "左側の点を(&L)"
        '
        'MenuVertexAlign_Right
        '
        Me.MenuVertexAlign_Right.Image = CType(resources.GetObject("MenuVertexAlign_Right.Image"), System.Drawing.Image)
        Me.MenuVertexAlign_Right.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexAlign_Right.Name = "MenuVertexAlign_Right"
        Me.MenuVertexAlign_Right.Size = New System.Drawing.Size(144, 22)
    End Sub

End Class
