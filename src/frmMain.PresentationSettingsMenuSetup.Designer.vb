Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.PMenuFlipEffect_Push.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_Push.Text = "プッシュ(&P)"
        '
        'PMenuFlipEffect_RightWipe
        '
        Me.PMenuFlipEffect_RightWipe.Name = "PMenuFlipEffect_RightWipe"
        Me.PMenuFlipEffect_RightWipe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_RightWipe.Text = "右ワイプ(&R)"
        '
        'PMenuFlipEffect_LeftWipe
        '
        Me.PMenuFlipEffect_LeftWipe.Name = "PMenuFlipEffect_LeftWipe"
        Me.PMenuFlipEffect_LeftWipe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_LeftWipe.Text = "左ワイプ(&L)"
        '
        'PMenuFlipEffect_HorzWipe
        '
        Me.PMenuFlipEffect_HorzWipe.Name = "PMenuFlipEffect_HorzWipe"
        Me.PMenuFlipEffect_HorzWipe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_HorzWipe.Text = "左右ワイプ(&W)"
        '
        'PMenuFlipEffect_VertWipe
        '
        Me.PMenuFlipEffect_VertWipe.Name = "PMenuFlipEffect_VertWipe"
        Me.PMenuFlipEffect_VertWipe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_VertWipe.Text = "上下ワイプ(&V)"
        '
        'PMenuFlipEffect_BoxWipe
        '
        Me.PMenuFlipEffect_BoxWipe.Name = "PMenuFlipEffect_BoxWipe"
        Me.PMenuFlipEffect_BoxWipe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_BoxWipe.Text = "ボックスワイプ(&B)"
        '
        'PMenuFlipEffect_CircleWipe
        '
        Me.PMenuFlipEffect_CircleWipe.Name = "PMenuFlipEffect_CircleWipe"
        Me.PMenuFlipEffect_CircleWipe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_CircleWipe.Text = "サークルワイプ(&C)"
        '
        'PMenuFlipEffect_HorzSplit
        '
        Me.PMenuFlipEffect_HorzSplit.Name = "PMenuFlipEffect_HorzSplit"
        Me.PMenuFlipEffect_HorzSplit.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_HorzSplit.Text = "左右スプリット(&X)"
        '
        'PMenuFlipEffect_VertSplit
        '
        Me.PMenuFlipEffect_VertSplit.Name = "PMenuFlipEffect_VertSplit"
        Me.PMenuFlipEffect_VertSplit.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_VertSplit.Text = "上下スプリット(&Y)"
        '
        'PMenuFlipEffect_VertStripe
        '
        Me.PMenuFlipEffect_VertStripe.Name = "PMenuFlipEffect_VertStripe"
        Me.PMenuFlipEffect_VertStripe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_VertStripe.Text = "縦ストライプ(&I)"
        '
        'PMenuFlipEffect_HorzStripe
        '
        Me.PMenuFlipEffect_HorzStripe.Name = "PMenuFlipEffect_HorzStripe"
        Me.PMenuFlipEffect_HorzStripe.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_HorzStripe.Text = "横ストライプ(&J)"
        '
        'PMenuFlipEffect_Cube
        '
        Me.PMenuFlipEffect_Cube.Name = "PMenuFlipEffect_Cube"
        Me.PMenuFlipEffect_Cube.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_Cube.Text = "キューブ(&U)"
        '
        'PMenuFlipEffect_FallDown
        '
        Me.PMenuFlipEffect_FallDown.Name = "PMenuFlipEffect_FallDown"
        Me.PMenuFlipEffect_FallDown.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_FallDown.Text = "フォールダウン(&F)"
        '
        'PMenuFlipEffect_BlackTurn
        '
        Me.PMenuFlipEffect_BlackTurn.Name = "PMenuFlipEffect_BlackTurn"
        Me.PMenuFlipEffect_BlackTurn.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_BlackTurn.Text = "ブラックターン(&K)"
        '
        'PMenuFlipEffect_WhiteTurn
        '
        Me.PMenuFlipEffect_WhiteTurn.Name = "PMenuFlipEffect_WhiteTurn"
        Me.PMenuFlipEffect_WhiteTurn.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_WhiteTurn.Text = "ホワイトターン(&T)"
        '
        'PMenuFlipEffect_ZoomBlend
        '
        Me.PMenuFlipEffect_ZoomBlend.Name = "PMenuFlipEffect_ZoomBlend"
        Me.PMenuFlipEffect_ZoomBlend.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_ZoomBlend.Text = "ズームブレンド(&Z)"
        '
        'PMenuFlipEffect_ZoomBlur
        '
        Me.PMenuFlipEffect_ZoomBlur.Name = "PMenuFlipEffect_ZoomBlur"
        Me.PMenuFlipEffect_ZoomBlur.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_ZoomBlur.Text = "ズームブラー(&M)"
        '
        'PMenuFlipEffect_SlideBlend
        '
        Me.PMenuFlipEffect_SlideBlend.Name = "PMenuFlipEffect_SlideBlend"
        Me.PMenuFlipEffect_SlideBlend.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_SlideBlend.Text = "スライドブレンド(&D)"
        '
        'PMenuFlipEffect_SlideBlur
        '
        Me.PMenuFlipEffect_SlideBlur.Name = "PMenuFlipEffect_SlideBlur"
        Me.PMenuFlipEffect_SlideBlur.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_SlideBlur.Text = "スライドブラー(&E)"
        '
        'PMenuFlipEffect_AlphaBlend
        '
        Me.PMenuFlipEffect_AlphaBlend.Name = "PMenuFlipEffect_AlphaBlend"
        Me.PMenuFlipEffect_AlphaBlend.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_AlphaBlend.Text = "アルファブレンド(&A)"
        '
        'MenuFlipEffectToAll
        '
        Me.MenuFlipEffectToAll.Name = "MenuFlipEffectToAll"
        Me.MenuFlipEffectToAll.Size = New System.Drawing.Size(250, 22)
        Me.MenuFlipEffectToAll.Text = "このページの効果を全体に適用(&X)"
        '
        'MenuSettings
        '
        Me.MenuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCanvasSize, Me.MenuCanvasTrim, Me.MenuZoom, Me.ToolStripSeparator40, Me.MenuGuide, Me.MenuGrid, Me.MenuGridAlign, Me.ToolStripSeparator41, Me.MenuOptions, Me.MenuMetafileOption, Me.ToolStripSeparator62, Me.MenuResolution, Me.MenuDecimal, Me.MenuTransparency, Me.MenuUColors, Me.ToolStripSeparator42, Me.MenuWorkDir, Me.MenuFileAssociate})
        Me.MenuSettings.Name = "MenuSettings"
        Me.MenuSettings.Size = New System.Drawing.Size(57, 19)
        Me.MenuSettings.Text = "設定(&S)"
        '
        'MenuCanvasSize
        '
        Me.MenuCanvasSize.Image = CType(resources.GetObject("MenuCanvasSize.Image"), System.Drawing.Image)
        Me.MenuCanvasSize.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCanvasSize.Name = "MenuCanvasSize"
        Me.MenuCanvasSize.Size = New System.Drawing.Size(233, 22)
        Me.MenuCanvasSize.Text = "キャンバスのサイズ(&S)..."
        '
        'MenuCanvasTrim
        '
        Me.MenuCanvasTrim.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCanvasTrim1, Me.MenuCanvasTrim2, Me.MenuCanvasTrim3, Me.MenuCanvasTrim4, Me.MenuCanvasTrim5, Me.MenuCanvasTrim6, Me.MenuCanvasTrim7, Me.MenuCanvasTrim8, Me.ToolStripSeparator81, Me.MenuCanvasTrim9})
        Me.MenuCanvasTrim.Name = "MenuCanvasTrim"
        Me.MenuCanvasTrim.Size = New System.Drawing.Size(233, 22)
        Me.MenuCanvasTrim.Text = "キャンバスのトリミング(&T)"
        '
        'MenuCanvasTrim1
        '
        Me.MenuCanvasTrim1.Name = "MenuCanvasTrim1"
        Me.MenuCanvasTrim1.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim1.Text = "キャンバスの新しい範囲をマウスで指定(&M)"
        '
        'MenuCanvasTrim2
        '
        Me.MenuCanvasTrim2.Name = "MenuCanvasTrim2"
        Me.MenuCanvasTrim2.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim2.Text = "ガイド線より左上をトリミング(&S)"
        '
        'MenuCanvasTrim3
        '
        Me.MenuCanvasTrim3.Name = "MenuCanvasTrim3"
        Me.MenuCanvasTrim3.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim3.Text = "ガイド線より右下をトリミング(&D)"
        '
        'MenuCanvasTrim4
        '
        Me.MenuCanvasTrim4.Name = "MenuCanvasTrim4"
        Me.MenuCanvasTrim4.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim4.Text = "ガイド線より上をトリミング(&T)"
        '
        'MenuCanvasTrim5
        '
        Me.MenuCanvasTrim5.Name = "MenuCanvasTrim5"
        Me.MenuCanvasTrim5.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim5.Text = "ガイド線より下をトリミング(&B)"
        '
        'MenuCanvasTrim6
        '
        Me.MenuCanvasTrim6.Name = "MenuCanvasTrim6"
        Me.MenuCanvasTrim6.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim6.Text = "ガイド線より左をトリミング(&L)"
        '
        'MenuCanvasTrim7
        '
        Me.MenuCanvasTrim7.Name = "MenuCanvasTrim7"
        Me.MenuCanvasTrim7.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim7.Text = "ガイド線より右をトリミング(&R)"
        '
        'MenuCanvasTrim8
        '
        Me.MenuCanvasTrim8.Name = "MenuCanvasTrim8"
        Me.MenuCanvasTrim8.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim8.Text = "キャンバスの周囲に余白を追加(&C)..."
        '
        'ToolStripSeparator81
        '
        Me.ToolStripSeparator81.Name = "ToolStripSeparator81"
        Me.ToolStripSeparator81.Size = New System.Drawing.Size(269, 6)
        '
        'MenuCanvasTrim9
        '
        Me.MenuCanvasTrim9.Name = "MenuCanvasTrim9"
        Me.MenuCanvasTrim9.Size = New System.Drawing.Size(272, 22)
        Me.MenuCanvasTrim9.Text = "直前のトリミングを元に戻す(&U)"
        '
        'MenuZoom
        '
        Me.MenuZoom.DropDown = Me.PopupMenuZoom
        Me.MenuZoom.Image = CType(resources.GetObject("MenuZoom.Image"), System.Drawing.Image)
        Me.MenuZoom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuZoom.Name = "MenuZoom"
        Me.MenuZoom.Size = New System.Drawing.Size(233, 22)
        Me.MenuZoom.Text = "表示倍率(&Z)"
        '
        'PopupMenuZoom
        '
        Me.PopupMenuZoom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuZoom_10, Me.PopupMenuZoom_25, Me.PopupMenuZoom_50, Me.PopupMenuZoom_75, Me.PopupMenuZoom_100, Me.PopupMenuZoom_125, Me.PopupMenuZoom_150, Me.PopupMenuZoom_200, Me.PopupMenuZoom_300, Me.PopupMenuZoom_400, Me.PopupMenuZoom_500, Me.PopupMenuZoom_600, Me.PopupMenuZoom_800, Me.PopupMenuZoom_Window, Me.PopupMenuZoom_All})
        Me.PopupMenuZoom.Name = "PopupMenuZoom"
        Me.PopupMenuZoom.OwnerItem = Me.btnZoom
        Me.PopupMenuZoom.Size = New System.Drawing.Size(168, 334)
        '
        'PopupMenuZoom_10
        '
        Me.PopupMenuZoom_10.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_10.Name = "PopupMenuZoom_10"
        Me.PopupMenuZoom_10.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_10.Text = "10%"
        '
        'PopupMenuZoom_25
        '
        Me.PopupMenuZoom_25.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_25.Name = "PopupMenuZoom_25"
        Me.PopupMenuZoom_25.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_25.Text = "25%"
        '
        'PopupMenuZoom_50
        '
        Me.PopupMenuZoom_50.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_50.Name = "PopupMenuZoom_50"
        Me.PopupMenuZoom_50.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_50.Text = "50%"
        '
        'PopupMenuZoom_75
        '
        Me.PopupMenuZoom_75.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_75.Name = "PopupMenuZoom_75"
        Me.PopupMenuZoom_75.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_75.Text = "75%"
        '
        'PopupMenuZoom_100
        '
        Me.PopupMenuZoom_100.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_100.Name = "PopupMenuZoom_100"
        Me.PopupMenuZoom_100.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_100.Text = "100%"
        '
        'PopupMenuZoom_125
        '
        Me.PopupMenuZoom_125.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_125.Name = "PopupMenuZoom_125"
        Me.PopupMenuZoom_125.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_125.Text = "125%"
        '
        'PopupMenuZoom_150
        '
        Me.PopupMenuZoom_150.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_150.Name = "PopupMenuZoom_150"
        Me.PopupMenuZoom_150.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_150.Text = "150%"
        '
        'PopupMenuZoom_200
        '
        Me.PopupMenuZoom_200.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_200.Name = "PopupMenuZoom_200"
        Me.PopupMenuZoom_200.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_200.Text = "200%"
        '
        'PopupMenuZoom_300
        '
        Me.PopupMenuZoom_300.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_300.Name = "PopupMenuZoom_300"
        Me.PopupMenuZoom_300.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_300.Text = "300%"
        '
        'PopupMenuZoom_400
        '
        Me.PopupMenuZoom_400.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_400.Name = "PopupMenuZoom_400"
        Me.PopupMenuZoom_400.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_400.Text = "400%"
        '
        'PopupMenuZoom_500
        '
        Me.PopupMenuZoom_500.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_500.Name = "PopupMenuZoom_500"
        Me.PopupMenuZoom_500.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_500.Text = "500%"
        '
        'PopupMenuZoom_600
        '
        Me.PopupMenuZoom_600.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_600.Name = "PopupMenuZoom_600"
        Me.PopupMenuZoom_600.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_600.Text = "600%"
        '
        'PopupMenuZoom_800
        '
        Me.PopupMenuZoom_800.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_800.Name = "PopupMenuZoom_800"
        Me.PopupMenuZoom_800.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_800.Text = "800%"
        '
        'PopupMenuZoom_Window
        '
        Me.PopupMenuZoom_Window.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_Window.Name = "PopupMenuZoom_Window"
        Me.PopupMenuZoom_Window.ShortcutKeyDisplayString = ""
        Me.PopupMenuZoom_Window.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_Window.Text = "横幅に合わせる(&W)"
        '
        'PopupMenuZoom_All
        '
        Me.PopupMenuZoom_All.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuZoom_All.Name = "PopupMenuZoom_All"
        Me.PopupMenuZoom_All.Size = New System.Drawing.Size(167, 22)
        Me.PopupMenuZoom_All.Text = "全体表示(&A)"
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(230, 6)
        '
        'MenuGuide
        '
        Me.MenuGuide.DropDown = Me.PopupMenuGuide
        Me.MenuGuide.Image = CType(resources.GetObject("MenuGuide.Image"), System.Drawing.Image)
        Me.MenuGuide.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuGuide.Name = "MenuGuide"
        Me.MenuGuide.Size = New System.Drawing.Size(233, 22)
        Me.MenuGuide.Text = "ガイド線の設定(&G)"
        '
        'PopupMenuGuide
        '
        Me.PopupMenuGuide.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuGuide_Black, Me.PopupMenuGuide_Red, Me.PopupMenuGuide_Blue, Me.PopupMenuGuide_Green, Me.PopupMenuGuide_Invisible, Me.ToolStripSeparator65, Me.PopupMenuGuide_Canvas, Me.PopupMenuGuide_Window, Me.PopupMenuGuide_Active, Me.PopupMenuGuide_Intersect, Me.PopupMenuGuide_Position, Me.PopupMenuGuide_Axis})
        Me.PopupMenuGuide.Name = "PopupMenuGuide"
        Me.PopupMenuGuide.OwnerItem = Me.btnGuide
        Me.PopupMenuGuide.Size = New System.Drawing.Size(261, 252)
        '
        'PopupMenuGuide_Black
        '
        Me.PopupMenuGuide_Black.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGuide_Black.Name = "PopupMenuGuide_Black"
        Me.PopupMenuGuide_Black.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Black.Text = "黒(&B)"
        '
        'PopupMenuGuide_Red
        '
        Me.PopupMenuGuide_Red.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGuide_Red.Name = "PopupMenuGuide_Red"
        Me.PopupMenuGuide_Red.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Red.Text = "赤(&R)"
        '
        'PopupMenuGuide_Blue
        '
        Me.PopupMenuGuide_Blue.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGuide_Blue.Name = "PopupMenuGuide_Blue"
        Me.PopupMenuGuide_Blue.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Blue.Text = "青(&L)"
        '
        'PopupMenuGuide_Green
        '
        Me.PopupMenuGuide_Green.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGuide_Green.Name = "PopupMenuGuide_Green"
        Me.PopupMenuGuide_Green.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Green.Text = "緑(&G)"
        '
        'PopupMenuGuide_Invisible
        '
        Me.PopupMenuGuide_Invisible.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGuide_Invisible.Name = "PopupMenuGuide_Invisible"
        Me.PopupMenuGuide_Invisible.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Invisible.Text = "非表示(&I)"
        '
        'ToolStripSeparator65
        '
        Me.ToolStripSeparator65.Name = "ToolStripSeparator65"
        Me.ToolStripSeparator65.Size = New System.Drawing.Size(257, 6)
        '
        'PopupMenuGuide_Canvas
        '
        Me.PopupMenuGuide_Canvas.Name = "PopupMenuGuide_Canvas"
        Me.PopupMenuGuide_Canvas.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Canvas.Text = "キャンバスの中央に移動(&C)"
        '
        'PopupMenuGuide_Window
        '
        Me.PopupMenuGuide_Window.Name = "PopupMenuGuide_Window"
        Me.PopupMenuGuide_Window.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Window.Text = "ウィンドウの中央に移動(&W)"
        '
        'PopupMenuGuide_Active
        '
        Me.PopupMenuGuide_Active.DropDown = Me.PopupMenuGuideActive
        Me.PopupMenuGuide_Active.Name = "PopupMenuGuide_Active"
        Me.PopupMenuGuide_Active.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Active.Text = "アクティブオブジェクト上で(&A)"
        '
        'PopupMenuGuideActive
        '
        Me.PopupMenuGuideActive.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuGuideActive_Top, Me.PopupMenuGuideActive_Bottom, Me.PopupMenuGuideActive_Left, Me.PopupMenuGuideActive_Right, Me.PopupMenuGuideActive_Center, Me.ToolStripSeparator113, Me.PopupMenuGuideActive_UL, Me.PopupMenuGuideActive_UR, Me.PopupMenuGuideActive_LL, Me.PopupMenuGuideActive_LR, Me.PopupMenuGuideActive_StartEnd, Me.ToolStripSeparator114, Me.PopupMenuGuideActive_NextVertex, Me.PopupMenuGuideActive_PrevVertex, Me.PopupMenuGuideActive_NextMid, Me.PopupMenuGuideActive_PrevMid, Me.PopupMenuGuideActive_At, Me.ToolStripSeparator116, Me.PopupMenuGuideActive_MoveX_Next, Me.PopupMenuGuideActive_MoveX_Prev, Me.PopupMenuGuideActive_MoveY_Next, Me.PopupMenuGuideActive_MoveY_Prev})
        Me.PopupMenuGuideActive.Name = "PopupMenuGuideActive"
        Me.PopupMenuGuideActive.OwnerItem = Me.PopupMenuGuideMove_Active
        Me.PopupMenuGuideActive.Size = New System.Drawing.Size(324, 440)
        '
        'PopupMenuGuideActive_Top
        '
        Me.PopupMenuGuideActive_Top.Name = "PopupMenuGuideActive_Top"
        Me.PopupMenuGuideActive_Top.ShortcutKeyDisplayString = "Num8"
        Me.PopupMenuGuideActive_Top.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_Top.Text = "上端に移動(&T)"
        '
        'PopupMenuGuideActive_Bottom
        '
        Me.PopupMenuGuideActive_Bottom.Name = "PopupMenuGuideActive_Bottom"
        Me.PopupMenuGuideActive_Bottom.ShortcutKeyDisplayString = "Num2"
        Me.PopupMenuGuideActive_Bottom.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_Bottom.Text = "下端に移動(&B)"
        '
        'PopupMenuGuideActive_Left
        '
        Me.PopupMenuGuideActive_Left.Name = "PopupMenuGuideActive_Left"
        Me.PopupMenuGuideActive_Left.ShortcutKeyDisplayString = "Num4"
        Me.PopupMenuGuideActive_Left.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_Left.Text = "左端に移動(&L)"
        '
        'PopupMenuGuideActive_Right
        '
        Me.PopupMenuGuideActive_Right.Name = "PopupMenuGuideActive_Right"
        Me.PopupMenuGuideActive_Right.ShortcutKeyDisplayString = "Num6"
        Me.PopupMenuGuideActive_Right.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_Right.Text = "右端に移動(&R)"
        '
        'PopupMenuGuideActive_Center
        '
        Me.PopupMenuGuideActive_Center.Name = "PopupMenuGuideActive_Center"
        Me.PopupMenuGuideActive_Center.ShortcutKeyDisplayString = "Num5"
        Me.PopupMenuGuideActive_Center.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_Center.Text = "中央に移動(&C)"
        '
        'ToolStripSeparator113
        '
        Me.ToolStripSeparator113.Name = "ToolStripSeparator113"
        Me.ToolStripSeparator113.Size = New System.Drawing.Size(320, 6)
        '
        'PopupMenuGuideActive_UL
        '
        Me.PopupMenuGuideActive_UL.Name = "PopupMenuGuideActive_UL"
        Me.PopupMenuGuideActive_UL.ShortcutKeyDisplayString = "Num7"
        Me.PopupMenuGuideActive_UL.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_UL.Text = "左上隅に移動(&E)"
        '
        'PopupMenuGuideActive_UR
        '
        Me.PopupMenuGuideActive_UR.Name = "PopupMenuGuideActive_UR"
        Me.PopupMenuGuideActive_UR.ShortcutKeyDisplayString = "Num9"
        Me.PopupMenuGuideActive_UR.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_UR.Text = "右上隅に移動(&F)"
        '
        'PopupMenuGuideActive_LL
        '
        Me.PopupMenuGuideActive_LL.Name = "PopupMenuGuideActive_LL"
        Me.PopupMenuGuideActive_LL.ShortcutKeyDisplayString = "Num1"
        Me.PopupMenuGuideActive_LL.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_LL.Text = "左下隅に移動(&G)"
        '
        'PopupMenuGuideActive_LR
        '
        Me.PopupMenuGuideActive_LR.Name = "PopupMenuGuideActive_LR"
        Me.PopupMenuGuideActive_LR.ShortcutKeyDisplayString = "Num3"
        Me.PopupMenuGuideActive_LR.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_LR.Text = "右下隅に移動(&H)"
        '
        'PopupMenuGuideActive_StartEnd
        '
        Me.PopupMenuGuideActive_StartEnd.Name = "PopupMenuGuideActive_StartEnd"
        Me.PopupMenuGuideActive_StartEnd.ShortcutKeyDisplayString = "@"
        Me.PopupMenuGuideActive_StartEnd.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_StartEnd.Text = "始点と終点を交互に移動(&S)"
        '
        'ToolStripSeparator114
        '
        Me.ToolStripSeparator114.Name = "ToolStripSeparator114"
        Me.ToolStripSeparator114.Size = New System.Drawing.Size(320, 6)
        '
        'PopupMenuGuideActive_NextVertex
        '
        Me.PopupMenuGuideActive_NextVertex.Name = "PopupMenuGuideActive_NextVertex"
        Me.PopupMenuGuideActive_NextVertex.ShortcutKeyDisplayString = "F9"
        Me.PopupMenuGuideActive_NextVertex.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_NextVertex.Text = "次の頂点に移動(&N)"
        '
        'PopupMenuGuideActive_PrevVertex
        '
        Me.PopupMenuGuideActive_PrevVertex.Name = "PopupMenuGuideActive_PrevVertex"
        Me.PopupMenuGuideActive_PrevVertex.ShortcutKeyDisplayString = "Shift+F9"
        Me.PopupMenuGuideActive_PrevVertex.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_PrevVertex.Text = "前の頂点に移動(&P)"
        '
        'PopupMenuGuideActive_NextMid
        '
        Me.PopupMenuGuideActive_NextMid.Name = "PopupMenuGuideActive_NextMid"
        Me.PopupMenuGuideActive_NextMid.ShortcutKeyDisplayString = "Ctrl+F9"
        Me.PopupMenuGuideActive_NextMid.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_NextMid.Text = "次の中点に移動(&V)"
        '
        'PopupMenuGuideActive_PrevMid
        '
        Me.PopupMenuGuideActive_PrevMid.Name = "PopupMenuGuideActive_PrevMid"
        Me.PopupMenuGuideActive_PrevMid.ShortcutKeyDisplayString = "Ctrl+Shift+F9"
        Me.PopupMenuGuideActive_PrevMid.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_PrevMid.Text = "前の中点に移動(&W)"
        '
        'PopupMenuGuideActive_At
        '
        Me.PopupMenuGuideActive_At.Name = "PopupMenuGuideActive_At"
        Me.PopupMenuGuideActive_At.ShortcutKeyDisplayString = "Shift+@"
        Me.PopupMenuGuideActive_At.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_At.Text = "インデックスで指定した頂点に移動(&A)"
        '
        'ToolStripSeparator116
        '
        Me.ToolStripSeparator116.Name = "ToolStripSeparator116"
        Me.ToolStripSeparator116.Size = New System.Drawing.Size(320, 6)
        '
        'PopupMenuGuideActive_MoveX_Next
        '
        Me.PopupMenuGuideActive_MoveX_Next.Name = "PopupMenuGuideActive_MoveX_Next"
        Me.PopupMenuGuideActive_MoveX_Next.ShortcutKeyDisplayString = "F7"
        Me.PopupMenuGuideActive_MoveX_Next.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_MoveX_Next.Text = "水平ガイド線との次の交点に移動(&X)"
        Me.PopupMenuGuideActive_MoveX_Next.ToolTipText = "アクティブオブジェクトと水平ガイド線の交点にガイド線のX座標を移動します。"
        '
        'PopupMenuGuideActive_MoveX_Prev
        '
        Me.PopupMenuGuideActive_MoveX_Prev.Name = "PopupMenuGuideActive_MoveX_Prev"
        Me.PopupMenuGuideActive_MoveX_Prev.ShortcutKeyDisplayString = "Shift+F7"
        Me.PopupMenuGuideActive_MoveX_Prev.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_MoveX_Prev.Text = "水平ガイド線との前の交点に移動(&I)"
        Me.PopupMenuGuideActive_MoveX_Prev.ToolTipText = "アクティブオブジェクトと水平ガイド線の交点にガイド線のX座標を移動します。"
        '
        'PopupMenuGuideActive_MoveY_Next
        '
        Me.PopupMenuGuideActive_MoveY_Next.Name = "PopupMenuGuideActive_MoveY_Next"
        Me.PopupMenuGuideActive_MoveY_Next.ShortcutKeyDisplayString = "Ctrl+F7"
        Me.PopupMenuGuideActive_MoveY_Next.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_MoveY_Next.Text = "垂直ガイド線との次の交点に移動(&Y)"
        Me.PopupMenuGuideActive_MoveY_Next.ToolTipText = "アクティブオブジェクトと垂直ガイド線の交点にガイド線のY座標を移動します。"
        '
        'PopupMenuGuideActive_MoveY_Prev
        '
        Me.PopupMenuGuideActive_MoveY_Prev.Name = "PopupMenuGuideActive_MoveY_Prev"
        Me.PopupMenuGuideActive_MoveY_Prev.ShortcutKeyDisplayString = "Ctrl+Shift+F7"
        Me.PopupMenuGuideActive_MoveY_Prev.Size = New System.Drawing.Size(323, 22)
        Me.PopupMenuGuideActive_MoveY_Prev.Text = "垂直ガイド線との前の交点に移動(&J)"
        Me.PopupMenuGuideActive_MoveY_Prev.ToolTipText = "アクティブオブジェクトと垂直ガイド線の交点にガイド線のY座標を移動します。"
        '
        'PopupMenuGuide_Intersect
        '
        Me.PopupMenuGuide_Intersect.Name = "PopupMenuGuide_Intersect"
        Me.PopupMenuGuide_Intersect.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Intersect.Text = "2直線の交点に移動(&T)"
        '
        'PopupMenuGuide_Position
        '
        Me.PopupMenuGuide_Position.Name = "PopupMenuGuide_Position"
        Me.PopupMenuGuide_Position.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Position.Text = "キャンバス上で位置を取得 / 設定(&L)..."
        '
        'PopupMenuGuide_Axis
        '
        Me.PopupMenuGuide_Axis.Name = "PopupMenuGuide_Axis"
        Me.PopupMenuGuide_Axis.ShortcutKeyDisplayString = "*"
        Me.PopupMenuGuide_Axis.Size = New System.Drawing.Size(260, 22)
        Me.PopupMenuGuide_Axis.Text = "座標軸上で位置を取得 / 設定(&P)..."
        '
        'MenuGrid
        '
        Me.MenuGrid.DropDown = Me.PopupMenuGrid
        Me.MenuGrid.Image = CType(resources.GetObject("MenuGrid.Image"), System.Drawing.Image)
        Me.MenuGrid.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuGrid.Name = "MenuGrid"
        Me.MenuGrid.Size = New System.Drawing.Size(233, 22)
        Me.MenuGrid.Text = "グリッドの設定(&D)"
        '
        'PopupMenuGrid
        '
        Me.PopupMenuGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuGrid_Line, Me.PopupMenuGrid_Point, Me.PopupMenuGrid_Invisible, Me.ToolStripSeparator78, Me.PopupMenuGrid_Dark, Me.PopupMenuGrid_Normal, Me.PopupMenuGrid_Light, Me.PopupMenuGrid_UserColor, Me.ToolStripSeparator79, Me.PopupMenuGrid_5, Me.PopupMenuGrid_10, Me.PopupMenuGrid_20, Me.PopupMenuGrid_40, Me.PopupMenuGrid_50, Me.PopupMenuGrid_UserUnit})
        Me.PopupMenuGrid.Name = "PopupMenuGrid"
        Me.PopupMenuGrid.OwnerItem = Me.btnGrid
        Me.PopupMenuGrid.Size = New System.Drawing.Size(126, 302)
        '
        'PopupMenuGrid_Line
        '
        Me.PopupMenuGrid_Line.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_Line.Name = "PopupMenuGrid_Line"
        Me.PopupMenuGrid_Line.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_Line.Text = "格子線(&L)"
        '
        'PopupMenuGrid_Point
        '
        Me.PopupMenuGrid_Point.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_Point.Name = "PopupMenuGrid_Point"
        Me.PopupMenuGrid_Point.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_Point.Text = "格子点(&P)"
        '
        'PopupMenuGrid_Invisible
        '
        Me.PopupMenuGrid_Invisible.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_Invisible.Name = "PopupMenuGrid_Invisible"
        Me.PopupMenuGrid_Invisible.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_Invisible.Text = "非表示(&I)"
        '
        'ToolStripSeparator78
        '
        Me.ToolStripSeparator78.Name = "ToolStripSeparator78"
        Me.ToolStripSeparator78.Size = New System.Drawing.Size(122, 6)
        '
        'PopupMenuGrid_Dark
        '
        Me.PopupMenuGrid_Dark.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_Dark.Name = "PopupMenuGrid_Dark"
        Me.PopupMenuGrid_Dark.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_Dark.Text = "濃(&B)"
        '
        'PopupMenuGrid_Normal
        '
        Me.PopupMenuGrid_Normal.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_Normal.Name = "PopupMenuGrid_Normal"
        Me.PopupMenuGrid_Normal.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_Normal.Text = "標準(&N)"
        '
        'PopupMenuGrid_Light
        '
        Me.PopupMenuGrid_Light.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_Light.Name = "PopupMenuGrid_Light"
        Me.PopupMenuGrid_Light.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_Light.Text = "淡(&W)"
        '
        'PopupMenuGrid_UserColor
        '
        Me.PopupMenuGrid_UserColor.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_UserColor.Name = "PopupMenuGrid_UserColor"
        Me.PopupMenuGrid_UserColor.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_UserColor.Text = "指定(&C)..."
        '
        'ToolStripSeparator79
        '
        Me.ToolStripSeparator79.Name = "ToolStripSeparator79"
        Me.ToolStripSeparator79.Size = New System.Drawing.Size(122, 6)
        '
        'PopupMenuGrid_5
        '
        Me.PopupMenuGrid_5.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_5.Name = "PopupMenuGrid_5"
        Me.PopupMenuGrid_5.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_5.Text = "5単位(&F)"
        '
        'PopupMenuGrid_10
        '
        Me.PopupMenuGrid_10.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_10.Name = "PopupMenuGrid_10"
        Me.PopupMenuGrid_10.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_10.Text = "10単位(&1)"
        '
        'PopupMenuGrid_20
        '
        Me.PopupMenuGrid_20.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_20.Name = "PopupMenuGrid_20"
        Me.PopupMenuGrid_20.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_20.Text = "20単位(&2)"
        '
        'PopupMenuGrid_40
        '
        Me.PopupMenuGrid_40.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_40.Name = "PopupMenuGrid_40"
        Me.PopupMenuGrid_40.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_40.Text = "40単位(&4)"
        '
        'PopupMenuGrid_50
        '
        Me.PopupMenuGrid_50.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_50.Name = "PopupMenuGrid_50"
        Me.PopupMenuGrid_50.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_50.Text = "50単位(&5)"
        '
        'PopupMenuGrid_UserUnit
        '
        Me.PopupMenuGrid_UserUnit.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PopupMenuGrid_UserUnit.Name = "PopupMenuGrid_UserUnit"
        Me.PopupMenuGrid_UserUnit.Size = New System.Drawing.Size(125, 22)
        Me.PopupMenuGrid_UserUnit.Text = "指定(&U)..."
        '
        'MenuGridAlign
        '
        Me.MenuGridAlign.Image = CType(resources.GetObject("MenuGridAlign.Image"), System.Drawing.Image)
        Me.MenuGridAlign.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuGridAlign.Name = "MenuGridAlign"
        Me.MenuGridAlign.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.MenuGridAlign.Size = New System.Drawing.Size(233, 22)
        Me.MenuGridAlign.Text = "グリッドに合わせる(&A)"
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        Me.ToolStripSeparator41.Size = New System.Drawing.Size(230, 6)
        '
        'MenuOptions
        '
        Me.MenuOptions.Image = CType(resources.GetObject("MenuOptions.Image"), System.Drawing.Image)
        Me.MenuOptions.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuOptions.Name = "MenuOptions"
        Me.MenuOptions.Size = New System.Drawing.Size(233, 22)
        Me.MenuOptions.Text = "機能のオプション(&O)..."
        '
        'MenuMetafileOption
        '
        Me.MenuMetafileOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMetafile_SWDottedLine, Me.MenuMetafile_SWFill, Me.MenuMetafile_Enhanced})
        Me.MenuMetafileOption.Image = CType(resources.GetObject("MenuMetafileOption.Image"), System.Drawing.Image)
        Me.MenuMetafileOption.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMetafileOption.Name = "MenuMetafileOption"
        Me.MenuMetafileOption.Size = New System.Drawing.Size(233, 22)
        Me.MenuMetafileOption.Text = "メタファイルのオプション(&M)"
        '
        'MenuMetafile_SWDottedLine
        '
        Me.MenuMetafile_SWDottedLine.Name = "MenuMetafile_SWDottedLine"
        Me.MenuMetafile_SWDottedLine.Size = New System.Drawing.Size(240, 22)
        Me.MenuMetafile_SWDottedLine.Text = "拡張スタイルで点線を描く(&L)"
        '
        'MenuMetafile_SWFill
        '
        Me.MenuMetafile_SWFill.Name = "MenuMetafile_SWFill"
        Me.MenuMetafile_SWFill.Size = New System.Drawing.Size(240, 22)
        Me.MenuMetafile_SWFill.Text = "拡張スタイルで塗りつぶす(&F)"
        '
        'MenuMetafile_Enhanced
        '
        Me.MenuMetafile_Enhanced.Name = "MenuMetafile_Enhanced"
        Me.MenuMetafile_Enhanced.Size = New System.Drawing.Size(240, 22)
        Me.MenuMetafile_Enhanced.Text = "拡張メタファイル形式で出力する(&E)"
        '
        'ToolStripSeparator62
        '
        Me.ToolStripSeparator62.Name = "ToolStripSeparator62"
        Me.ToolStripSeparator62.Size = New System.Drawing.Size(230, 6)
        '
        'MenuResolution
        '
        Me.MenuResolution.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuResolution_Screen, Me.MenuResolution_300, Me.MenuResolution_600, Me.MenuResolution_1200})
        Me.MenuResolution.Name = "MenuResolution"
        Me.MenuResolution.Size = New System.Drawing.Size(233, 22)
        Me.MenuResolution.Text = "文字位置の解像度(&R)"
        '
        'MenuResolution_Screen
        '
        Me.MenuResolution_Screen.Name = "MenuResolution_Screen"
        Me.MenuResolution_Screen.Size = New System.Drawing.Size(131, 22)
        Me.MenuResolution_Screen.Text = "スクリーン(&S)"
        '
        'MenuResolution_300
        '
        Me.MenuResolution_300.Name = "MenuResolution_300"
        Me.MenuResolution_300.Size = New System.Drawing.Size(131, 22)
        Me.MenuResolution_300.Text = "&300 dpi"
        '
        'MenuResolution_600
        '
        Me.MenuResolution_600.Name = "MenuResolution_600"
        Me.MenuResolution_600.Size = New System.Drawing.Size(131, 22)
        Me.MenuResolution_600.Text = "600 dpi"
        '
        'MenuResolution_1200
        '
        Me.MenuResolution_1200.Name = "MenuResolution_1200"
        Me.MenuResolution_1200.Size = New System.Drawing.Size(131, 22)
        Me.MenuResolution_1200.Text = "&1200 dpi"
        '
        'MenuDecimal
        '
        Me.MenuDecimal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDecimal_0, Me.MenuDecimal_1, Me.MenuDecimal_2, Me.MenuDecimal_3})
        Me.MenuDecimal.Name = "MenuDecimal"
        Me.MenuDecimal.Size = New System.Drawing.Size(233, 22)
        Me.MenuDecimal.Text = "座標の表示桁数(&C)"
        '
        'MenuDecimal_0
        '
        Me.MenuDecimal_0.Name = "MenuDecimal_0"
        Me.MenuDecimal_0.Size = New System.Drawing.Size(168, 22)
        Me.MenuDecimal_0.Text = "小数点以下無し(&0)"
        '
        'MenuDecimal_1
        '
        Me.MenuDecimal_1.Name = "MenuDecimal_1"
        Me.MenuDecimal_1.Size = New System.Drawing.Size(168, 22)
        Me.MenuDecimal_1.Text = "小数点以下&1桁"
        '
        'MenuDecimal_2
        '
        Me.MenuDecimal_2.Name = "MenuDecimal_2"
        Me.MenuDecimal_2.Size = New System.Drawing.Size(168, 22)
        Me.MenuDecimal_2.Text = "小数点以下&2桁"
        '
        'MenuDecimal_3
        '
        Me.MenuDecimal_3.Name = "MenuDecimal_3"
        Me.MenuDecimal_3.Size = New System.Drawing.Size(168, 22)
        Me.MenuDecimal_3.Text = "小数点以下&3桁"
        '
        'MenuTransparency
        '
        Me.MenuTransparency.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTransparency_Opaque, Me.MenuTransparency_Transparent, Me.MenuTransparency_UltraTransparent})
        Me.MenuTransparency.Name = "MenuTransparency"
        Me.MenuTransparency.Size = New System.Drawing.Size(233, 22)
        Me.MenuTransparency.Text = "ダイアログボックスの透過度(&Y)"
        '
        'MenuTransparency_Opaque
        '
        Me.MenuTransparency_Opaque.Name = "MenuTransparency_Opaque"
        Me.MenuTransparency_Opaque.Size = New System.Drawing.Size(127, 22)
        Me.MenuTransparency_Opaque.Text = "不透明(&O)"
        '
        'MenuTransparency_Transparent
        '
        Me.MenuTransparency_Transparent.Name = "MenuTransparency_Transparent"
        Me.MenuTransparency_Transparent.Size = New System.Drawing.Size(127, 22)
        Me.MenuTransparency_Transparent.Text = "半透明(&T)"
        '
        'MenuTransparency_UltraTransparent
        '
        Me.MenuTransparency_UltraTransparent.Name = "MenuTransparency_UltraTransparent"
        Me.MenuTransparency_UltraTransparent.Size = New System.Drawing.Size(127, 22)
        Me.MenuTransparency_UltraTransparent.Text = "超透明(&U)"
        '
        'MenuUColors
        '
        Me.MenuUColors.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUColorExport, Me.MenuUColorImport})
        Me.MenuUColors.Name = "MenuUColors"
        Me.MenuUColors.Size = New System.Drawing.Size(233, 22)
        Me.MenuUColors.Text = "ユーザー定義色(&U)"
        '
        'MenuUColorExport
        '
        Me.MenuUColorExport.Name = "MenuUColorExport"
        Me.MenuUColorExport.Size = New System.Drawing.Size(150, 22)
        Me.MenuUColorExport.Text = "エクスポート(&E)..."
        '
        'MenuUColorImport
        '
        Me.MenuUColorImport.Name = "MenuUColorImport"
        Me.MenuUColorImport.Size = New System.Drawing.Size(150, 22)
        Me.MenuUColorImport.Text = "インポート(&I)..."
        '
        'ToolStripSeparator42
        '
        Me.ToolStripSeparator42.Name = "ToolStripSeparator42"
        Me.ToolStripSeparator42.Size = New System.Drawing.Size(230, 6)
        '
        'MenuWorkDir
        '
        Me.MenuWorkDir.Name = "MenuWorkDir"
        Me.MenuWorkDir.Size = New System.Drawing.Size(233, 22)
        Me.MenuWorkDir.Text = "作業ディレクトリの設定(&W)..."
        '
        'MenuFileAssociate
        '
        Me.MenuFileAssociate.Name = "MenuFileAssociate"
        Me.MenuFileAssociate.Size = New System.Drawing.Size(233, 22)
        Me.MenuFileAssociate.Text = "mfx拡張子の関連付けの更新(&F)"
        '
        'MenuOthers
        '
        Me.MenuOthers.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCalculator, Me.MenuWorkSheet, Me.MenuAnova, Me.ToolStripSeparator43, Me.MenuLineEdit, Me.MenuPlaceFigure, Me.MenuCutBitmap, Me.MenuEcho, Me.MenuDropShadow, Me.ToolStripSeparator44, Me.MenuConvertFont, Me.MenuFindText, Me.MenuExportToPowerPoint, Me.MenuSpellCheck, Me.MenuRead, Me.MenuWindowList_0, Me.MenuWindowList_1, Me.MenuWindowList_2, Me.MenuWindowList_3, Me.MenuWindowList_4, Me.MenuWindowList_5})
        Me.MenuOthers.Name = "MenuOthers"
        Me.MenuOthers.Size = New System.Drawing.Size(67, 19)
        Me.MenuOthers.Text = "その他(&O)"
        '
        'MenuCalculator
        '
        Me.MenuCalculator.Image = CType(resources.GetObject("MenuCalculator.Image"), System.Drawing.Image)
        Me.MenuCalculator.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCalculator.Name = "MenuCalculator"
        Me.MenuCalculator.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.MenuCalculator.Size = New System.Drawing.Size(318, 22)
        Me.MenuCalculator.Text = "簡易電卓(&C)"
        '
        'MenuWorkSheet
        '
        Me.MenuWorkSheet.Image = My.Resources.Resources.MENU_SHEET
        Me.MenuWorkSheet.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuWorkSheet.Name = "MenuWorkSheet"
        Me.MenuWorkSheet.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.MenuWorkSheet.Size = New System.Drawing.Size(318, 22)
        Me.MenuWorkSheet.Text = "ワークシート(&W)"
        '
        'MenuAnova
        '
        Me.MenuAnova.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuAnova1, Me.MenuAnova1Repeat, Me.MenuAnova2, Me.ToolStripSeparator132, Me.MenuAnova2Repeat, Me.MenuAnova2Within1, Me.MenuAnova2Within2, Me.ToolStripMenuItem1, Me.MenuLevene})
        Me.MenuAnova.Image = My.Resources.Resources.MENU_ANOVA
        Me.MenuAnova.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAnova.Name = "MenuAnova"
        Me.MenuAnova.Size = New System.Drawing.Size(318, 22)
        Me.MenuAnova.Text = "分析(&A)"
        '
        'MenuAnova1
        '
        Me.MenuAnova1.Name = "MenuAnova1"
        Me.MenuAnova1.Size = New System.Drawing.Size(309, 22)
        Me.MenuAnova1.Text = "一元配置分散分析(&O)"
        '
        'MenuAnova1Repeat
        '
        Me.MenuAnova1Repeat.Name = "MenuAnova1Repeat"
        Me.MenuAnova1Repeat.Size = New System.Drawing.Size(309, 22)
        Me.MenuAnova1Repeat.Text = "一元配置分散分析:個体内反復測定(&R)"
        '
        'MenuAnova2
        '
        Me.MenuAnova2.Name = "MenuAnova2"
        Me.MenuAnova2.Size = New System.Drawing.Size(309, 22)
        Me.MenuAnova2.Text = "二元配置分散分析:セル内複数測定なし(&T)"
        '
        'ToolStripSeparator132
        '
        Me.ToolStripSeparator132.Name = "ToolStripSeparator132"
        Me.ToolStripSeparator132.Size = New System.Drawing.Size(306, 6)
        '
        'MenuAnova2Repeat
        '
        Me.MenuAnova2Repeat.Name = "MenuAnova2Repeat"
        Me.MenuAnova2Repeat.Size = New System.Drawing.Size(309, 22)
        Me.MenuAnova2Repeat.Text = "二元配置分散分析:セル内複数測定あり(&U)"
        '
        'MenuAnova2Within1
        '
        Me.MenuAnova2Within1.Name = "MenuAnova2Within1"
        Me.MenuAnova2Within1.Size = New System.Drawing.Size(309, 22)
        Me.MenuAnova2Within1.Text = "二元配置分散分析:一要因個体内反復測定(&G)"
        '
        'MenuAnova2Within2
        '
        Me.MenuAnova2Within2.Name = "MenuAnova2Within2"
        Me.MenuAnova2Within2.Size = New System.Drawing.Size(309, 22)
        Me.MenuAnova2Within2.Text = "二元配置分散分析:二要因個体内反復測定(&P)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(306, 6)
        '
        'MenuLevene
        '
        Me.MenuLevene.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuLevene_0, Me.MenuLevene_1})
        Me.MenuLevene.Name = "MenuLevene"
        Me.MenuLevene.Size = New System.Drawing.Size(309, 22)
        Me.MenuLevene.Text = "等分散性の検定(Levene's test)(&L)"
        '
        'MenuLevene_0
        '
        Me.MenuLevene_0.Name = "MenuLevene_0"
        Me.MenuLevene_0.Size = New System.Drawing.Size(180, 22)
        Me.MenuLevene_0.Text = "中央値による検定(&M)"
        '
        'MenuLevene_1
        '
        Me.MenuLevene_1.Name = "MenuLevene_1"
        Me.MenuLevene_1.Size = New System.Drawing.Size(180, 22)
        Me.MenuLevene_1.Text = "平均値による検定(&N)"
        '
        'ToolStripSeparator43
        '
        Me.ToolStripSeparator43.Name = "ToolStripSeparator43"
        Me.ToolStripSeparator43.Size = New System.Drawing.Size(315, 6)
        '
        'MenuLineEdit
        '
        Me.MenuLineEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTraceCanvas, Me.MenuConnectLines, Me.MenuConnectCenters, Me.ToolStripSeparator89, Me.MenuSmoothing, Me.MenuResampling, Me.MenuOutlier, Me.MenuEqualAxisX, Me.MenuDecimatePoints, Me.MenuVertexInterpolate, Me.MenuFourier, Me.MenuPeriodic, Me.MenuPeriodicDivide, Me.ToolStripSeparator90, Me.MenuUnifyX, Me.MenuMeanSDY, Me.MenuMeanSDXY, Me.ToolStripSeparator91, Me.MenuHVCorrect, Me.MenuTCorrect, Me.MenuAlignToGrid, Me.ToolStripSeparator92, Me.MenuParallels, Me.MenuTangent, Me.MenuTangentBetween, Me.MenuBisector, Me.DoMenuRoundEdge, Me.MenuPerpendicular, Me.MenuPerpendicularLine})
        Me.MenuLineEdit.Name = "MenuLineEdit"
        Me.MenuLineEdit.Size = New System.Drawing.Size(318, 22)
        Me.MenuLineEdit.Text = "折れ線の編集(&L)"
        '
        'MenuTraceCanvas
        '
        Me.MenuTraceCanvas.Name = "MenuTraceCanvas"
        Me.MenuTraceCanvas.Size = New System.Drawing.Size(280, 22)
        Me.MenuTraceCanvas.Text = "キャンバスからトレースして作成(&T)..."
        '
        'MenuConnectLines
        '
        Me.MenuConnectLines.Name = "MenuConnectLines"
        Me.MenuConnectLines.Size = New System.Drawing.Size(280, 22)
        Me.MenuConnectLines.Text = "選択した直線オブジェクトを結んで作成(&L)..."
        '
        'MenuConnectCenters
        '
        Me.MenuConnectCenters.Name = "MenuConnectCenters"
        Me.MenuConnectCenters.Size = New System.Drawing.Size(280, 22)
        Me.MenuConnectCenters.Text = "選択したオブジェクトの中心を結んで作成(&C)"
        '
        'ToolStripSeparator89
        '
        Me.ToolStripSeparator89.Name = "ToolStripSeparator89"
        Me.ToolStripSeparator89.Size = New System.Drawing.Size(277, 6)
        '
        'MenuSmoothing
        '
        Me.MenuSmoothing.Name = "MenuSmoothing"
        Me.MenuSmoothing.Size = New System.Drawing.Size(280, 22)
        Me.MenuSmoothing.Text = "スムージング(&S)..."
        '
        'MenuResampling
        '
        Me.MenuResampling.Name = "MenuResampling"
        Me.MenuResampling.Size = New System.Drawing.Size(280, 22)
        Me.MenuResampling.Text = "リサンプリング(&R)..."
        '
        'MenuOutlier
        '
        Me.MenuOutlier.Name = "MenuOutlier"
        Me.MenuOutlier.Size = New System.Drawing.Size(280, 22)
        Me.MenuOutlier.Text = "外れ値の除去(&M)..."
        '
        'MenuEqualAxisX
        '
        Me.MenuEqualAxisX.Name = "MenuEqualAxisX"
        Me.MenuEqualAxisX.Size = New System.Drawing.Size(280, 22)
        Me.MenuEqualAxisX.Text = "X座標の等間隔化(&X)..."
        '
        'MenuDecimatePoints
        '
        Me.MenuDecimatePoints.Name = "MenuDecimatePoints"
        Me.MenuDecimatePoints.Size = New System.Drawing.Size(280, 22)
        Me.MenuDecimatePoints.Text = "頂点の節約(&D)..."
        '
        'MenuVertexInterpolate
        '
        Me.MenuVertexInterpolate.Name = "MenuVertexInterpolate"
        Me.MenuVertexInterpolate.Size = New System.Drawing.Size(280, 22)
        Me.MenuVertexInterpolate.Text = "頂点の補間(&I)..."
        '
        'MenuFourier
        '
        Me.MenuFourier.Name = "MenuFourier"
        Me.MenuFourier.Size = New System.Drawing.Size(280, 22)
        Me.MenuFourier.Text = "フーリエ級数展開(&F)..."
        '
        'MenuPeriodic
        '
        Me.MenuPeriodic.Name = "MenuPeriodic"
        Me.MenuPeriodic.Size = New System.Drawing.Size(280, 22)
        Me.MenuPeriodic.Text = "指定した周期で平均(&O)..."
        '
        'MenuPeriodicDivide
        '
        Me.MenuPeriodicDivide.Name = "MenuPeriodicDivide"
        Me.MenuPeriodicDivide.Size = New System.Drawing.Size(280, 22)
        Me.MenuPeriodicDivide.Text = "指定した周期で分割(&Q)..."
        '
        'ToolStripSeparator90
        '
        Me.ToolStripSeparator90.Name = "ToolStripSeparator90"
        Me.ToolStripSeparator90.Size = New System.Drawing.Size(277, 6)
        '
        'MenuUnifyX
        '
        Me.MenuUnifyX.Name = "MenuUnifyX"
        Me.MenuUnifyX.Size = New System.Drawing.Size(280, 22)
        Me.MenuUnifyX.Text = "X座標の統一(&U)..."
        '
        'MenuMeanSDY
        '
        Me.MenuMeanSDY.Name = "MenuMeanSDY"
        Me.MenuMeanSDY.Size = New System.Drawing.Size(280, 22)
        Me.MenuMeanSDY.Text = "Y座標の平均値と誤差(&Y)..."
        '
        'MenuMeanSDXY
        '
        Me.MenuMeanSDXY.Name = "MenuMeanSDXY"
        Me.MenuMeanSDXY.Size = New System.Drawing.Size(280, 22)
        Me.MenuMeanSDXY.Text = "XY座標の平均値と誤差(&W)..."
        '
        'ToolStripSeparator91
        '
        Me.ToolStripSeparator91.Name = "ToolStripSeparator91"
        Me.ToolStripSeparator91.Size = New System.Drawing.Size(277, 6)
        '
        'MenuHVCorrect
        '
        Me.MenuHVCorrect.Name = "MenuHVCorrect"
        Me.MenuHVCorrect.Size = New System.Drawing.Size(280, 22)
        Me.MenuHVCorrect.Text = "水平及び垂直補正(&A)..."
        '
        'MenuTCorrect
        '
        Me.MenuTCorrect.Name = "MenuTCorrect"
        Me.MenuTCorrect.Size = New System.Drawing.Size(280, 22)
        Me.MenuTCorrect.Text = "T字補正(&E)..."
        '
        'MenuAlignToGrid
        '
        Me.MenuAlignToGrid.Name = "MenuAlignToGrid"
        Me.MenuAlignToGrid.Size = New System.Drawing.Size(280, 22)
        Me.MenuAlignToGrid.Text = "頂点をグリッドに合わせる(&N)"
        '
        'ToolStripSeparator92
        '
        Me.ToolStripSeparator92.Name = "ToolStripSeparator92"
        Me.ToolStripSeparator92.Size = New System.Drawing.Size(277, 6)
        '
        'MenuParallels
        '
        Me.MenuParallels.Name = "MenuParallels"
        Me.MenuParallels.Size = New System.Drawing.Size(280, 22)
        Me.MenuParallels.Text = "平行な直線を作成(&P)..."
        '
        'MenuTangent
        '
        Me.MenuTangent.Name = "MenuTangent"
        Me.MenuTangent.Size = New System.Drawing.Size(280, 22)
        Me.MenuTangent.Text = "接線を引く(&G)..."
        '
        'MenuTangentBetween
        '
        Me.MenuTangentBetween.Name = "MenuTangentBetween"
        Me.MenuTangentBetween.Size = New System.Drawing.Size(280, 22)
        Me.MenuTangentBetween.Text = "2つの閉鎖図形に接線を引く(&H)"
        '
        'MenuBisector
        '
        Me.MenuBisector.Name = "MenuBisector"
        Me.MenuBisector.Size = New System.Drawing.Size(280, 22)
        Me.MenuBisector.Text = "二等分線の描画(&B)"
        '
        'DoMenuRoundEdge
        '
        Me.DoMenuRoundEdge.Name = "DoMenuRoundEdge"
        Me.DoMenuRoundEdge.Size = New System.Drawing.Size(280, 22)
        Me.DoMenuRoundEdge.Text = "ベジェ曲線で角を丸める(&J)"
        '
        'MenuPerpendicular
        '
        Me.MenuPerpendicular.Name = "MenuPerpendicular"
        Me.MenuPerpendicular.Size = New System.Drawing.Size(280, 22)
        Me.MenuPerpendicular.Text = "各頂点からガイド線に垂線を引く(&K)"
        '
        'MenuPerpendicularLine
        '
        Me.MenuPerpendicularLine.Name = "MenuPerpendicularLine"
        Me.MenuPerpendicularLine.Size = New System.Drawing.Size(280, 22)
        Me.MenuPerpendicularLine.Text = "ガイド線の交点から直線に垂線を描く(&V)"
        '
        'MenuPlaceFigure
        '
        Me.MenuPlaceFigure.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPutOnAxis, Me.MenuLineOnAxis, Me.ToolStripSeparator102, Me.MenuDrawCircleFromRadius, Me.MenuDrawCircleFromDiameter, Me.MenuDrawCircleGuide, Me.MenuDrawCircleTangent, Me.ToolStripSeparator103, Me.MenuDrawHemicircle, Me.MenuDrawHemicircleArc, Me.ToolStripSeparator104, Me.MenuDrawEllipseHorzGuide, Me.MenuDrawEllipseVertGuide, Me.ToolStripSeparator105, Me.MenuDrawTriangleRelated})
        Me.MenuPlaceFigure.Name = "MenuPlaceFigure"
        Me.MenuPlaceFigure.Size = New System.Drawing.Size(318, 22)
        Me.MenuPlaceFigure.Text = "図形の配置(&P)"
        '
        'MenuPutOnAxis
        '
        Me.MenuPutOnAxis.Name = "MenuPutOnAxis"
        Me.MenuPutOnAxis.Size = New System.Drawing.Size(319, 22)
        Me.MenuPutOnAxis.Text = "座標軸上に円を配置(&A)..."
        '
        'MenuLineOnAxis
        '
        Me.MenuLineOnAxis.Name = "MenuLineOnAxis"
        Me.MenuLineOnAxis.Size = New System.Drawing.Size(319, 22)
        Me.MenuLineOnAxis.Text = "座標軸上に直線/長方形を配置(&L)..."
        '
        'ToolStripSeparator102
        '
        Me.ToolStripSeparator102.Name = "ToolStripSeparator102"
        Me.ToolStripSeparator102.Size = New System.Drawing.Size(316, 6)
        '
        'MenuDrawCircleFromRadius
        '
        Me.MenuDrawCircleFromRadius.Name = "MenuDrawCircleFromRadius"
        Me.MenuDrawCircleFromRadius.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawCircleFromRadius.Text = "線分を半径とする円を描画(&R)"
        '
        'MenuDrawCircleFromDiameter
        '
        Me.MenuDrawCircleFromDiameter.Name = "MenuDrawCircleFromDiameter"
        Me.MenuDrawCircleFromDiameter.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawCircleFromDiameter.Text = "線分を直径とする円を描画(&D)"
        '
        'MenuDrawCircleGuide
        '
        Me.MenuDrawCircleGuide.Name = "MenuDrawCircleGuide"
        Me.MenuDrawCircleGuide.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawCircleGuide.Text = "線分の両端とガイド線の交点を通る円を描画(&G)"
        '
        'MenuDrawCircleTangent
        '
        Me.MenuDrawCircleTangent.Name = "MenuDrawCircleTangent"
        Me.MenuDrawCircleTangent.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawCircleTangent.Text = "ガイド線の交点を中心に線分に接する円を描画(&T)"
        '
        'ToolStripSeparator103
        '
        Me.ToolStripSeparator103.Name = "ToolStripSeparator103"
        Me.ToolStripSeparator103.Size = New System.Drawing.Size(316, 6)
        '
        'MenuDrawHemicircle
        '
        Me.MenuDrawHemicircle.Name = "MenuDrawHemicircle"
        Me.MenuDrawHemicircle.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawHemicircle.Text = "線分を直径とする半円を描画(&H)"
        '
        'MenuDrawHemicircleArc
        '
        Me.MenuDrawHemicircleArc.Name = "MenuDrawHemicircleArc"
        Me.MenuDrawHemicircleArc.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawHemicircleArc.Text = "線分を直径とする半円弧を描画(&C)"
        '
        'ToolStripSeparator104
        '
        Me.ToolStripSeparator104.Name = "ToolStripSeparator104"
        Me.ToolStripSeparator104.Size = New System.Drawing.Size(316, 6)
        '
        'MenuDrawEllipseHorzGuide
        '
        Me.MenuDrawEllipseHorzGuide.Name = "MenuDrawEllipseHorzGuide"
        Me.MenuDrawEllipseHorzGuide.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawEllipseHorzGuide.Text = "線分を軸として水平ガイド線に接する楕円を描画(&E)"
        '
        'MenuDrawEllipseVertGuide
        '
        Me.MenuDrawEllipseVertGuide.Name = "MenuDrawEllipseVertGuide"
        Me.MenuDrawEllipseVertGuide.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawEllipseVertGuide.Text = "線分を軸として垂直ガイド線に接する楕円を描画(&V)"
        '
        'ToolStripSeparator105
        '
        Me.ToolStripSeparator105.Name = "ToolStripSeparator105"
        Me.ToolStripSeparator105.Size = New System.Drawing.Size(316, 6)
        '
        'MenuDrawTriangleRelated
        '
        Me.MenuDrawTriangleRelated.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDrawInnerCircle, Me.MenuDrawOuterCircle, Me.MenuDrawSideCircle, Me.MenuDrawInnerCenter, Me.MenuDrawOuterCenter, Me.MenuDrawPerpendicularCenter, Me.MenuDrawGravitationalCenter, Me.MenuDrawSideCenter, Me.MenuDrawNinePoints})
        Me.MenuDrawTriangleRelated.Name = "MenuDrawTriangleRelated"
        Me.MenuDrawTriangleRelated.Size = New System.Drawing.Size(319, 22)
        Me.MenuDrawTriangleRelated.Text = "三角形に関連した図形(&I)"
        '
        'MenuDrawInnerCircle
        '
        Me.MenuDrawInnerCircle.Name = "MenuDrawInnerCircle"
        Me.MenuDrawInnerCircle.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawInnerCircle.Text = "内接円を描画(&I)"
        '
        'MenuDrawOuterCircle
        '
        Me.MenuDrawOuterCircle.Name = "MenuDrawOuterCircle"
        Me.MenuDrawOuterCircle.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawOuterCircle.Text = "外接円を描画(&O)"
        '
        'MenuDrawSideCircle
        '
        Me.MenuDrawSideCircle.Name = "MenuDrawSideCircle"
        Me.MenuDrawSideCircle.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawSideCircle.Text = "傍接円を描画(&E)"
        '
        'MenuDrawInnerCenter
        '
        Me.MenuDrawInnerCenter.Name = "MenuDrawInnerCenter"
        Me.MenuDrawInnerCenter.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawInnerCenter.Text = "内心(内角の二等分線の交点)を描画(&B)"
        '
        'MenuDrawOuterCenter
        '
        Me.MenuDrawOuterCenter.Name = "MenuDrawOuterCenter"
        Me.MenuDrawOuterCenter.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawOuterCenter.Text = "外心(辺の垂直二等分線の交点)を描画(&R)"
        '
        'MenuDrawPerpendicularCenter
        '
        Me.MenuDrawPerpendicularCenter.Name = "MenuDrawPerpendicularCenter"
        Me.MenuDrawPerpendicularCenter.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawPerpendicularCenter.Text = "垂心(頂点から辺への垂線の交点)を描画(&O)"
        '
        'MenuDrawGravitationalCenter
        '
        Me.MenuDrawGravitationalCenter.Name = "MenuDrawGravitationalCenter"
        Me.MenuDrawGravitationalCenter.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawGravitationalCenter.Text = "重心(頂点から辺への中線の交点)を描画(&G)"
        '
        'MenuDrawSideCenter
        '
        Me.MenuDrawSideCenter.Name = "MenuDrawSideCenter"
        Me.MenuDrawSideCenter.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawSideCenter.Text = "傍心(内角と外角の二等分線の交点)を描画(&S)"
        '
        'MenuDrawNinePoints
        '
        Me.MenuDrawNinePoints.Name = "MenuDrawNinePoints"
        Me.MenuDrawNinePoints.Size = New System.Drawing.Size(302, 22)
        Me.MenuDrawNinePoints.Text = "九点円を描画(&N)"
        '
        'MenuCutBitmap
        '
        Me.MenuCutBitmap.Name = "MenuCutBitmap"
        Me.MenuCutBitmap.Size = New System.Drawing.Size(318, 22)
        Me.MenuCutBitmap.Text = "ビットマップの切り取り(&B)"
        '
        'MenuEcho
        '
        Me.MenuEcho.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEchoSettings, Me.MenuEchoClear})
        Me.MenuEcho.Image = CType(resources.GetObject("MenuEcho.Image"), System.Drawing.Image)
        Me.MenuEcho.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuEcho.Name = "MenuEcho"
        Me.MenuEcho.Size = New System.Drawing.Size(318, 22)
        Me.MenuEcho.Text = "エコー(&O)"
        '
        'MenuEchoSettings
        '
        Me.MenuEchoSettings.Name = "MenuEchoSettings"
        Me.MenuEchoSettings.Size = New System.Drawing.Size(121, 22)
        Me.MenuEchoSettings.Text = "設定(&S)..."
        '
        'MenuEchoClear
        '
        Me.MenuEchoClear.Name = "MenuEchoClear"
        Me.MenuEchoClear.Size = New System.Drawing.Size(121, 22)
        Me.MenuEchoClear.Text = "解除(&R)"
        '
        'MenuDropShadow
        '
        Me.MenuDropShadow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDropShadowSettings, Me.MenuDropShadowClear})
        Me.MenuDropShadow.Image = CType(resources.GetObject("MenuDropShadow.Image"), System.Drawing.Image)
        Me.MenuDropShadow.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDropShadow.Name = "MenuDropShadow"
        Me.MenuDropShadow.Size = New System.Drawing.Size(318, 22)
        Me.MenuDropShadow.Text = "ドロップシャドウ(&D)"
        '
        'MenuDropShadowSettings
        '
        Me.MenuDropShadowSettings.Name = "MenuDropShadowSettings"
        Me.MenuDropShadowSettings.Size = New System.Drawing.Size(121, 22)
        Me.MenuDropShadowSettings.Text = "設定(&S)..."
        '
        'MenuDropShadowClear
        '
        Me.MenuDropShadowClear.Name = "MenuDropShadowClear"
        Me.MenuDropShadowClear.Size = New System.Drawing.Size(121, 22)
        Me.MenuDropShadowClear.Text = "解除(&R)"
        '
        'ToolStripSeparator44
        '
        Me.ToolStripSeparator44.Name = "ToolStripSeparator44"
        Me.ToolStripSeparator44.Size = New System.Drawing.Size(315, 6)
        '
        'MenuConvertFont
        '
        Me.MenuConvertFont.Name = "MenuConvertFont"
        Me.MenuConvertFont.Size = New System.Drawing.Size(318, 22)
        Me.MenuConvertFont.Text = "フォントの置換(&F)..."
        '
        'MenuFindText
        '
        Me.MenuFindText.Name = "MenuFindText"
        Me.MenuFindText.Size = New System.Drawing.Size(318, 22)
        Me.MenuFindText.Text = "mfxファイルのテキスト検索(&M)..."
        '
        'MenuExportToPowerPoint
        '
        Me.MenuExportToPowerPoint.Name = "MenuExportToPowerPoint"
        Me.MenuExportToPowerPoint.Size = New System.Drawing.Size(318, 22)
        Me.MenuExportToPowerPoint.Text = "このページをPowerPointオブジェクトでエクスポート(&T)"
        '
        'MenuSpellCheck
        '
        Me.MenuSpellCheck.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSpellCheck_ThisPage, Me.MenuSpellCheck_AllPages, Me.ToolStripSeparator109, Me.MenuSpellCheck_UserDictionary, Me.MenuSpellCheck_EditDictionary})
        Me.MenuSpellCheck.Name = "MenuSpellCheck"
        Me.MenuSpellCheck.Size = New System.Drawing.Size(318, 22)
        Me.MenuSpellCheck.Text = "スペルチェック(&S)"
        '
        'MenuSpellCheck_ThisPage
        '
        Me.MenuSpellCheck_ThisPage.Name = "MenuSpellCheck_ThisPage"
        Me.MenuSpellCheck_ThisPage.Size = New System.Drawing.Size(191, 22)
        Me.MenuSpellCheck_ThisPage.Text = "このページを(&P)"
        '
        'MenuSpellCheck_AllPages
        '
        Me.MenuSpellCheck_AllPages.Name = "MenuSpellCheck_AllPages"
        Me.MenuSpellCheck_AllPages.Size = New System.Drawing.Size(191, 22)
        Me.MenuSpellCheck_AllPages.Text = "すべてのページを(&A)"
        '
        'ToolStripSeparator109
        '
        Me.ToolStripSeparator109.Name = "ToolStripSeparator109"
        Me.ToolStripSeparator109.Size = New System.Drawing.Size(188, 6)
        '
        'MenuSpellCheck_UserDictionary
        '
        Me.MenuSpellCheck_UserDictionary.Name = "MenuSpellCheck_UserDictionary"
        Me.MenuSpellCheck_UserDictionary.Size = New System.Drawing.Size(191, 22)
        Me.MenuSpellCheck_UserDictionary.Text = "ユーザー辞書の設定(&S)..."
        '
        'MenuSpellCheck_EditDictionary
        '
        Me.MenuSpellCheck_EditDictionary.Name = "MenuSpellCheck_EditDictionary"
        Me.MenuSpellCheck_EditDictionary.Size = New System.Drawing.Size(191, 22)
        Me.MenuSpellCheck_EditDictionary.Text = "ユーザー辞書の編集(&E)..."
        '
        'MenuRead
        '
        Me.MenuRead.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuRead_0, Me.MenuRead_1, Me.ToolStripSeparator124, Me.MenuRead_3, Me.ToolStripSeparator125, Me.MenuRead_5, Me.MenuRead_6})
        Me.MenuRead.Name = "MenuRead"
        Me.MenuRead.Size = New System.Drawing.Size(318, 22)
        Me.MenuRead.Text = "読み上げ(&R)"
        '
        'MenuRead_0
        '
        Me.MenuRead_0.Name = "MenuRead_0"
        Me.MenuRead_0.Size = New System.Drawing.Size(202, 22)
        Me.MenuRead_0.Text = "開始(&S)"
        '
        'MenuRead_1
        '
        Me.MenuRead_1.Name = "MenuRead_1"
        Me.MenuRead_1.Size = New System.Drawing.Size(202, 22)
        Me.MenuRead_1.Text = "停止(&T)"
        '
        'ToolStripSeparator124
        '
        Me.ToolStripSeparator124.Name = "ToolStripSeparator124"
        Me.ToolStripSeparator124.Size = New System.Drawing.Size(199, 6)
        '
        'MenuRead_3
        '
        Me.MenuRead_3.Name = "MenuRead_3"
        Me.MenuRead_3.Size = New System.Drawing.Size(202, 22)
        Me.MenuRead_3.Text = "読み上げ変換テーブル(&R)..."
        '
        'ToolStripSeparator125
        '
        Me.ToolStripSeparator125.Name = "ToolStripSeparator125"
        Me.ToolStripSeparator125.Size = New System.Drawing.Size(199, 6)
        '
        'MenuRead_5
        '
        Me.MenuRead_5.Name = "MenuRead_5"
        Me.MenuRead_5.Size = New System.Drawing.Size(202, 22)
        Me.MenuRead_5.Text = "( )内を読み飛ばす(&P)"
        '
        'MenuRead_6
        '
        Me.MenuRead_6.Name = "MenuRead_6"
        Me.MenuRead_6.Size = New System.Drawing.Size(202, 22)
        Me.MenuRead_6.Text = "[ ]内を読み飛ばす(&B)"
        '
        'MenuWindowList_0
        '
        Me.MenuWindowList_0.Name = "MenuWindowList_0"
        Me.MenuWindowList_0.Size = New System.Drawing.Size(315, 6)
        Me.MenuWindowList_0.Visible = False
        '
        'MenuWindowList_1
        '
        Me.MenuWindowList_1.Name = "MenuWindowList_1"
        Me.MenuWindowList_1.Size = New System.Drawing.Size(318, 22)
        Me.MenuWindowList_1.Text = "リスト1"
        Me.MenuWindowList_1.Visible = False
        '
        'MenuWindowList_2
        '
        Me.MenuWindowList_2.Name = "MenuWindowList_2"
        Me.MenuWindowList_2.Size = New System.Drawing.Size(318, 22)
        Me.MenuWindowList_2.Text = "リスト2"
        Me.MenuWindowList_2.Visible = False
        '
        'MenuWindowList_3
        '
        Me.MenuWindowList_3.Name = "MenuWindowList_3"
        Me.MenuWindowList_3.Size = New System.Drawing.Size(318, 22)
        Me.MenuWindowList_3.Text = "リスト3"
        Me.MenuWindowList_3.Visible = False
        '
        'MenuWindowList_4
        '
        Me.MenuWindowList_4.Name = "MenuWindowList_4"
        Me.MenuWindowList_4.Size = New System.Drawing.Size(318, 22)
        Me.MenuWindowList_4.Text = "リスト4"
        Me.MenuWindowList_4.Visible = False
        '
        'MenuWindowList_5
        '
        Me.MenuWindowList_5.Name = "MenuWindowList_5"
        Me.MenuWindowList_5.Size = New System.Drawing.Size(318, 22)
        Me.MenuWindowList_5.Text = "リスト5"
        Me.MenuWindowList_5.Visible = False
        '
        'MenuHelp
        '
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOpenHelp, Me.MenuShortCutKeys, Me.ToolStripSeparator45, Me.MenuAbout, Me.ToolStripSeparator46, Me.MenuNewComposer, Me.MenuAppDir, Me.ToolStripSeparator127, Me.MenuEraseComposer})
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(65, 19)
        Me.MenuHelp.Text = "ヘルプ(&H)"
        '
        'MenuOpenHelp
        '
        Me.MenuOpenHelp.Name = "MenuOpenHelp"
        Me.MenuOpenHelp.ShortcutKeyDisplayString = "F1"
        Me.MenuOpenHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.MenuOpenHelp.Size = New System.Drawing.Size(315, 22)
        Me.MenuOpenHelp.Text = "ヘルプを開く(&E)"
        '
        'MenuShortCutKeys
        '
        Me.MenuShortCutKeys.Name = "MenuShortCutKeys"
        Me.MenuShortCutKeys.Size = New System.Drawing.Size(315, 22)
        Me.MenuShortCutKeys.Text = "ショートカットキーの一覧(&K)"
        '
        'ToolStripSeparator45
        '
        Me.ToolStripSeparator45.Name = "ToolStripSeparator45"
        Me.ToolStripSeparator45.Size = New System.Drawing.Size(312, 6)
        '
        'MenuAbout
        '
        Me.MenuAbout.Name = "MenuAbout"
        Me.MenuAbout.Size = New System.Drawing.Size(315, 22)
        Me.MenuAbout.Text = "バージョン情報(&A)"
        '
        'ToolStripSeparator46
        '
        Me.ToolStripSeparator46.Name = "ToolStripSeparator46"
        Me.ToolStripSeparator46.Size = New System.Drawing.Size(312, 6)
        '
        'MenuNewComposer
        '
        Me.MenuNewComposer.Name = "MenuNewComposer"
        Me.MenuNewComposer.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.MenuNewComposer.Size = New System.Drawing.Size(315, 22)
        Me.MenuNewComposer.Text = "メタファイルコンポーザを別に起動(&N)"
        '
        'MenuAppDir
        '
        Me.MenuAppDir.Name = "MenuAppDir"
    End Sub

End Class
