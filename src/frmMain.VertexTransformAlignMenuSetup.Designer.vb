Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuVertexAlign_Right.Text = "右側の点を(&R)"
        Me.MenuVertexRemove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexRemove_Top, Me.MenuVertexRemove_Bottom, Me.MenuVertexRemove_Left, Me.MenuVertexRemove_Right})
        Me.MenuVertexRemove.Name = "MenuVertexRemove"
        Me.MenuVertexRemove.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexRemove.Text = "ガイド線を基準に削除(&R)"
        '
        'MenuVertexRemove_Top
        '
        Me.MenuVertexRemove_Top.Image = CType(resources.GetObject("MenuVertexRemove_Top.Image"), System.Drawing.Image)
        Me.MenuVertexRemove_Top.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexRemove_Top.Name = "MenuVertexRemove_Top"
        Me.MenuVertexRemove_Top.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexRemove_Top.Text = "上側の点を(&T)"
        '
        'MenuVertexRemove_Bottom
        '
        Me.MenuVertexRemove_Bottom.Image = CType(resources.GetObject("MenuVertexRemove_Bottom.Image"), System.Drawing.Image)
        Me.MenuVertexRemove_Bottom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexRemove_Bottom.Name = "MenuVertexRemove_Bottom"
        Me.MenuVertexRemove_Bottom.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexRemove_Bottom.Text = "下側の点を(&B)"
        '
        'MenuVertexRemove_Left
        '
        Me.MenuVertexRemove_Left.Image = CType(resources.GetObject("MenuVertexRemove_Left.Image"), System.Drawing.Image)
        Me.MenuVertexRemove_Left.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexRemove_Left.Name = "MenuVertexRemove_Left"
        Me.MenuVertexRemove_Left.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexRemove_Left.Text = "左側の点を(&L)"
        '
        'MenuVertexRemove_Right
        '
        Me.MenuVertexRemove_Right.Image = CType(resources.GetObject("MenuVertexRemove_Right.Image"), System.Drawing.Image)
        Me.MenuVertexRemove_Right.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexRemove_Right.Name = "MenuVertexRemove_Right"
        Me.MenuVertexRemove_Right.Size = New System.Drawing.Size(144, 22)
        Me.MenuVertexRemove_Right.Text = "右側の点を(&R)"
        '
        'MenuVertexTrim
        '
        Me.MenuVertexTrim.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexTrim_Top, Me.MenuVertexTrim_Bottom, Me.MenuVertexTrim_Left, Me.MenuVertexTrim_Right})
        Me.MenuVertexTrim.Name = "MenuVertexTrim"
        Me.MenuVertexTrim.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexTrim.Text = "ガイド線を基準にトリミング(&M)"
        '
        'MenuVertexTrim_Top
        '
        Me.MenuVertexTrim_Top.Image = CType(resources.GetObject("MenuVertexTrim_Top.Image"), System.Drawing.Image)
        Me.MenuVertexTrim_Top.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexTrim_Top.Name = "MenuVertexTrim_Top"
        Me.MenuVertexTrim_Top.Size = New System.Drawing.Size(122, 22)
        Me.MenuVertexTrim_Top.Text = "上側を(&T)"
        '
        'MenuVertexTrim_Bottom
        '
        Me.MenuVertexTrim_Bottom.Image = CType(resources.GetObject("MenuVertexTrim_Bottom.Image"), System.Drawing.Image)
        Me.MenuVertexTrim_Bottom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexTrim_Bottom.Name = "MenuVertexTrim_Bottom"
        Me.MenuVertexTrim_Bottom.Size = New System.Drawing.Size(122, 22)
        Me.MenuVertexTrim_Bottom.Text = "下側を(&B)"
        '
        'MenuVertexTrim_Left
        '
        Me.MenuVertexTrim_Left.Image = CType(resources.GetObject("MenuVertexTrim_Left.Image"), System.Drawing.Image)
        Me.MenuVertexTrim_Left.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexTrim_Left.Name = "MenuVertexTrim_Left"
        Me.MenuVertexTrim_Left.Size = New System.Drawing.Size(122, 22)
        Me.MenuVertexTrim_Left.Text = "左側を(&L)"
        '
        'MenuVertexTrim_Right
        '
        Me.MenuVertexTrim_Right.Image = CType(resources.GetObject("MenuVertexTrim_Right.Image"), System.Drawing.Image)
        Me.MenuVertexTrim_Right.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexTrim_Right.Name = "MenuVertexTrim_Right"
        Me.MenuVertexTrim_Right.Size = New System.Drawing.Size(122, 22)
        Me.MenuVertexTrim_Right.Text = "右側を(&R)"
        '
        'MenuVertexDivide
        '
        Me.MenuVertexDivide.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexDivide_UpDown, Me.MenuVertexDivide_LeftRight})
        Me.MenuVertexDivide.Name = "MenuVertexDivide"
        Me.MenuVertexDivide.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexDivide.Text = "ガイド線を基準に分離(&T)"
        '
        'MenuVertexDivide_UpDown
        '
        Me.MenuVertexDivide_UpDown.Image = CType(resources.GetObject("MenuVertexDivide_UpDown.Image"), System.Drawing.Image)
        Me.MenuVertexDivide_UpDown.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexDivide_UpDown.Name = "MenuVertexDivide_UpDown"
        Me.MenuVertexDivide_UpDown.Size = New System.Drawing.Size(124, 22)
        Me.MenuVertexDivide_UpDown.Text = "上下に(&V)"
        '
        'MenuVertexDivide_LeftRight
        '
        Me.MenuVertexDivide_LeftRight.Image = CType(resources.GetObject("MenuVertexDivide_LeftRight.Image"), System.Drawing.Image)
        Me.MenuVertexDivide_LeftRight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexDivide_LeftRight.Name = "MenuVertexDivide_LeftRight"
        Me.MenuVertexDivide_LeftRight.Size = New System.Drawing.Size(124, 22)
        Me.MenuVertexDivide_LeftRight.Text = "左右に(&H)"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(269, 6)
        '
        'MenuVertexDivideByNum
        '
        Me.MenuVertexDivideByNum.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexDivideByNum_Start, Me.MenuVertexDivideByNum_End})
        Me.MenuVertexDivideByNum.Name = "MenuVertexDivideByNum"
        Me.MenuVertexDivideByNum.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexDivideByNum.Text = "頂点の数を指定して分離(&C)"
        '
        'MenuVertexDivideByNum_Start
        '
        Me.MenuVertexDivideByNum_Start.Image = CType(resources.GetObject("MenuVertexDivideByNum_Start.Image"), System.Drawing.Image)
        Me.MenuVertexDivideByNum_Start.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexDivideByNum_Start.Name = "MenuVertexDivideByNum_Start"
        Me.MenuVertexDivideByNum_Start.Size = New System.Drawing.Size(140, 22)
        Me.MenuVertexDivideByNum_Start.Text = "始点から(&S)..."
        '
        'MenuVertexDivideByNum_End
        '
        Me.MenuVertexDivideByNum_End.Image = CType(resources.GetObject("MenuVertexDivideByNum_End.Image"), System.Drawing.Image)
        Me.MenuVertexDivideByNum_End.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexDivideByNum_End.Name = "MenuVertexDivideByNum_End"
        Me.MenuVertexDivideByNum_End.Size = New System.Drawing.Size(140, 22)
        Me.MenuVertexDivideByNum_End.Text = "終点から(&E)..."
        '
        'MenuVertexExtractByNum
        '
        Me.MenuVertexExtractByNum.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexExtractByNum_Start, Me.MenuVertexExtractByNum_End, Me.MenuVertexExtractByNum_Middle})
        Me.MenuVertexExtractByNum.Name = "MenuVertexExtractByNum"
        Me.MenuVertexExtractByNum.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexExtractByNum.Text = "頂点の数を指定して切り出し(&K)"
        '
        'MenuVertexExtractByNum_Start
        '
        Me.MenuVertexExtractByNum_Start.Image = My.Resources.Resources.MENU_CUTSTART
        Me.MenuVertexExtractByNum_Start.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexExtractByNum_Start.Name = "MenuVertexExtractByNum_Start"
        Me.MenuVertexExtractByNum_Start.Size = New System.Drawing.Size(145, 22)
        Me.MenuVertexExtractByNum_Start.Text = "始点から(&S)..."
        '
        'MenuVertexExtractByNum_End
        '
        Me.MenuVertexExtractByNum_End.Image = My.Resources.Resources.MENU_CUTEND
        Me.MenuVertexExtractByNum_End.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexExtractByNum_End.Name = "MenuVertexExtractByNum_End"
        Me.MenuVertexExtractByNum_End.Size = New System.Drawing.Size(145, 22)
        Me.MenuVertexExtractByNum_End.Text = "終点から(&E)..."
        '
        'MenuVertexExtractByNum_Middle
        '
        Me.MenuVertexExtractByNum_Middle.Image = My.Resources.Resources.MENU_CUTMID
        Me.MenuVertexExtractByNum_Middle.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexExtractByNum_Middle.Name = "MenuVertexExtractByNum_Middle"
        Me.MenuVertexExtractByNum_Middle.Size = New System.Drawing.Size(145, 22)
        Me.MenuVertexExtractByNum_Middle.Text = "途中から(&M)..."
        '
        'MenuVertexLeftShift
        '
        Me.MenuVertexLeftShift.Name = "MenuVertexLeftShift"
        Me.MenuVertexLeftShift.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexLeftShift.Text = "頂点の数を指定してX方向に左シフト(&X)..."
        '
        'MenuCopyVertexData
        '
        Me.MenuCopyVertexData.Name = "MenuCopyVertexData"
        Me.MenuCopyVertexData.Size = New System.Drawing.Size(272, 22)
        Me.MenuCopyVertexData.Text = "頂点の数を指定してY値のコピー(&Y)..."
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(269, 6)
        '
        'MenuVertexStart
        '
        Me.MenuVertexStart.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexStart_Delete, Me.ToolStripSeparator56, Me.MenuVertexStart_Guide, Me.MenuVertexStart_GuideX, Me.MenuVertexStart_GuideY, Me.ToolStripSeparator107, Me.MenuVertexStart_ToEndX, Me.MenuVertexStart_ToEndY, Me.ToolStripSeparator133, Me.MenuAddNewStart})
        Me.MenuVertexStart.Image = My.Resources.Resources.menu_start
        Me.MenuVertexStart.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexStart.Name = "MenuVertexStart"
        Me.MenuVertexStart.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexStart.Text = "始点(&P)"
        '
        'MenuVertexStart_Delete
        '
        Me.MenuVertexStart_Delete.Image = CType(resources.GetObject("MenuVertexStart_Delete.Image"), System.Drawing.Image)
        Me.MenuVertexStart_Delete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexStart_Delete.Name = "MenuVertexStart_Delete"
        Me.MenuVertexStart_Delete.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.MenuVertexStart_Delete.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexStart_Delete.Text = "削除(&L)"
        '
        'ToolStripSeparator56
        '
        Me.ToolStripSeparator56.Name = "ToolStripSeparator56"
        Me.ToolStripSeparator56.Size = New System.Drawing.Size(252, 6)
        '
        'MenuVertexStart_Guide
        '
        Me.MenuVertexStart_Guide.Image = CType(resources.GetObject("MenuVertexStart_Guide.Image"), System.Drawing.Image)
        Me.MenuVertexStart_Guide.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexStart_Guide.Name = "MenuVertexStart_Guide"
        Me.MenuVertexStart_Guide.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexStart_Guide.Text = "ガイド線の交点に移動(&G)"
        '
        'MenuVertexStart_GuideX
        '
        Me.MenuVertexStart_GuideX.Image = CType(resources.GetObject("MenuVertexStart_GuideX.Image"), System.Drawing.Image)
        Me.MenuVertexStart_GuideX.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexStart_GuideX.Name = "MenuVertexStart_GuideX"
        Me.MenuVertexStart_GuideX.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexStart_GuideX.Text = "X座標をガイド線まで移動(&X)"
        '
        'MenuVertexStart_GuideY
        '
        Me.MenuVertexStart_GuideY.Image = CType(resources.GetObject("MenuVertexStart_GuideY.Image"), System.Drawing.Image)
        Me.MenuVertexStart_GuideY.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexStart_GuideY.Name = "MenuVertexStart_GuideY"
        Me.MenuVertexStart_GuideY.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexStart_GuideY.Text = "Y座標をガイド線まで移動(&Y)"
        '
        'ToolStripSeparator107
        '
        Me.ToolStripSeparator107.Name = "ToolStripSeparator107"
        Me.ToolStripSeparator107.Size = New System.Drawing.Size(252, 6)
        '
        'MenuVertexStart_ToEndX
        '
        Me.MenuVertexStart_ToEndX.Name = "MenuVertexStart_ToEndX"
        Me.MenuVertexStart_ToEndX.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexStart_ToEndX.Text = "X座標を終点のX座標に合わせる(&V)"
        '
        'MenuVertexStart_ToEndY
        '
        Me.MenuVertexStart_ToEndY.Name = "MenuVertexStart_ToEndY"
        Me.MenuVertexStart_ToEndY.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexStart_ToEndY.Text = "Y座標を終点のY座標に合わせる(&H)"
        '
        'ToolStripSeparator133
        '
        Me.ToolStripSeparator133.Name = "ToolStripSeparator133"
        Me.ToolStripSeparator133.Size = New System.Drawing.Size(252, 6)
        '
        'MenuAddNewStart
        '
        Me.MenuAddNewStart.Image = My.Resources.Resources.MENU_ADDG1
        Me.MenuAddNewStart.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAddNewStart.Name = "MenuAddNewStart"
        Me.MenuAddNewStart.Size = New System.Drawing.Size(255, 22)
        Me.MenuAddNewStart.Text = "ガイド線の交点に新しく始点を追加(&A)"
        '
        'MenuVertexEnd
        '
        Me.MenuVertexEnd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexEnd_Delete, Me.ToolStripSeparator57, Me.MenuVertexEnd_Guide, Me.MenuVertexEnd_GuideX, Me.MenuVertexEnd_GuideY, Me.ToolStripSeparator108, Me.MenuVertexEnd_ToStartX, Me.Y座標を始点のY座標に合わせるHToolStripMenuItem, Me.ToolStripSeparator134, Me.MenuAddNewTerm})
        Me.MenuVertexEnd.Image = My.Resources.Resources.menu_end
        Me.MenuVertexEnd.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexEnd.Name = "MenuVertexEnd"
        Me.MenuVertexEnd.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexEnd.Text = "終点(&Q)"
        '
        'MenuVertexEnd_Delete
        '
        Me.MenuVertexEnd_Delete.Image = CType(resources.GetObject("MenuVertexEnd_Delete.Image"), System.Drawing.Image)
        Me.MenuVertexEnd_Delete.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexEnd_Delete.Name = "MenuVertexEnd_Delete"
        Me.MenuVertexEnd_Delete.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.MenuVertexEnd_Delete.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexEnd_Delete.Text = "削除(&L)"
        '
        'ToolStripSeparator57
        '
        Me.ToolStripSeparator57.Name = "ToolStripSeparator57"
        Me.ToolStripSeparator57.Size = New System.Drawing.Size(252, 6)
        '
        'MenuVertexEnd_Guide
        '
        Me.MenuVertexEnd_Guide.Image = CType(resources.GetObject("MenuVertexEnd_Guide.Image"), System.Drawing.Image)
        Me.MenuVertexEnd_Guide.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexEnd_Guide.Name = "MenuVertexEnd_Guide"
        Me.MenuVertexEnd_Guide.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexEnd_Guide.Text = "ガイド線の交点に移動(&G)"
        '
        'MenuVertexEnd_GuideX
        '
        Me.MenuVertexEnd_GuideX.Image = CType(resources.GetObject("MenuVertexEnd_GuideX.Image"), System.Drawing.Image)
        Me.MenuVertexEnd_GuideX.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexEnd_GuideX.Name = "MenuVertexEnd_GuideX"
        Me.MenuVertexEnd_GuideX.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexEnd_GuideX.Text = "X座標をガイド線まで移動(&X)"
        '
        'MenuVertexEnd_GuideY
        '
        Me.MenuVertexEnd_GuideY.Image = CType(resources.GetObject("MenuVertexEnd_GuideY.Image"), System.Drawing.Image)
        Me.MenuVertexEnd_GuideY.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexEnd_GuideY.Name = "MenuVertexEnd_GuideY"
        Me.MenuVertexEnd_GuideY.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexEnd_GuideY.Text = "Y座標をガイド線まで移動(&Y)"
        '
        'ToolStripSeparator108
        '
        Me.ToolStripSeparator108.Name = "ToolStripSeparator108"
        Me.ToolStripSeparator108.Size = New System.Drawing.Size(252, 6)
        '
        'MenuVertexEnd_ToStartX
        '
        Me.MenuVertexEnd_ToStartX.Name = "MenuVertexEnd_ToStartX"
        Me.MenuVertexEnd_ToStartX.Size = New System.Drawing.Size(255, 22)
        Me.MenuVertexEnd_ToStartX.Text = "X座標を始点のX座標に合わせる(&V)"
        '
        'Y座標を始点のY座標に合わせるHToolStripMenuItem
        '
        Me.Y座標を始点のY座標に合わせるHToolStripMenuItem.Name = "Y座標を始点のY座標に合わせるHToolStripMenuItem"
        Me.Y座標を始点のY座標に合わせるHToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.Y座標を始点のY座標に合わせるHToolStripMenuItem.Text = "Y座標を始点のY座標に合わせる(&H)"
        '
        'ToolStripSeparator134
        '
        Me.ToolStripSeparator134.Name = "ToolStripSeparator134"
        Me.ToolStripSeparator134.Size = New System.Drawing.Size(252, 6)
        '
        'MenuAddNewTerm
        '
        Me.MenuAddNewTerm.Image = My.Resources.Resources.MENU_ADDG2
        Me.MenuAddNewTerm.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAddNewTerm.Name = "MenuAddNewTerm"
        Me.MenuAddNewTerm.Size = New System.Drawing.Size(255, 22)
        Me.MenuAddNewTerm.Text = "ガイド線の交点に新しく終点を追加(&A)"
        '
        'MenuVertexSwap
        '
        Me.MenuVertexSwap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexSwapNormal, Me.MenuVertexSwapLeft, Me.MenuVertexSwapRight, Me.MenuVertexSwapTop, Me.MenuVertexSwapBottom})
        Me.MenuVertexSwap.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexSwap.Name = "MenuVertexSwap"
        Me.MenuVertexSwap.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexSwap.Text = "始点と終点の交換(&W)"
        '
        'MenuVertexSwapNormal
        '
        Me.MenuVertexSwapNormal.Image = CType(resources.GetObject("MenuVertexSwapNormal.Image"), System.Drawing.Image)
        Me.MenuVertexSwapNormal.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexSwapNormal.Name = "MenuVertexSwapNormal"
        Me.MenuVertexSwapNormal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.MenuVertexSwapNormal.Size = New System.Drawing.Size(234, 22)
        Me.MenuVertexSwapNormal.Text = "始点と終点の交換(&S)"
        '
        'MenuVertexSwapLeft
        '
        Me.MenuVertexSwapLeft.Image = My.Resources.Resources.MENU_VSWAP1
        Me.MenuVertexSwapLeft.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexSwapLeft.Name = "MenuVertexSwapLeft"
        Me.MenuVertexSwapLeft.Size = New System.Drawing.Size(234, 22)
        Me.MenuVertexSwapLeft.Text = "X座標の小さい側を始点とする(&L)"
        '
        'MenuVertexSwapRight
        '
        Me.MenuVertexSwapRight.Image = My.Resources.Resources.MENU_VSWAP2
        Me.MenuVertexSwapRight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexSwapRight.Name = "MenuVertexSwapRight"
        Me.MenuVertexSwapRight.Size = New System.Drawing.Size(234, 22)
        Me.MenuVertexSwapRight.Text = "X座標の大きい側を始点とする(&R)"
        '
        'MenuVertexSwapTop
        '
        Me.MenuVertexSwapTop.Image = My.Resources.Resources.MENU_VSWAP3
        Me.MenuVertexSwapTop.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexSwapTop.Name = "MenuVertexSwapTop"
        Me.MenuVertexSwapTop.Size = New System.Drawing.Size(234, 22)
        Me.MenuVertexSwapTop.Text = "Y座標の小さい側を始点とする(&T)"
        '
        'MenuVertexSwapBottom
        '
        Me.MenuVertexSwapBottom.Image = My.Resources.Resources.MENU_VSWAP4
        Me.MenuVertexSwapBottom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexSwapBottom.Name = "MenuVertexSwapBottom"
        Me.MenuVertexSwapBottom.Size = New System.Drawing.Size(234, 22)
        Me.MenuVertexSwapBottom.Text = "Y座標の大きい側を始点とする(&B)"
        '
        'MenuVertexBindStartEnd
        '
        Me.MenuVertexBindStartEnd.Image = My.Resources.Resources.MENU_CONNECT
        Me.MenuVertexBindStartEnd.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexBindStartEnd.Name = "MenuVertexBindStartEnd"
        Me.MenuVertexBindStartEnd.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.MenuVertexBindStartEnd.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexBindStartEnd.Text = "終点と始点を結ぶ(&U)..."
        '
        'MenuVertexEdit
        '
        Me.MenuVertexEdit.Name = "MenuVertexEdit"
        Me.MenuVertexEdit.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexEdit.Text = "ガイド線の交点にある頂点を編集(&O)..."
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(269, 6)
        '
        'MenuVertexExtend
        '
        Me.MenuVertexExtend.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuVertexExtend_Horz, Me.MenuVertexExtend_Vert, Me.MenuVertexExtend_Figure, Me.ToolStripSeparator14, Me.MenuVertexExtend_ByLength, Me.MenuVertexExtend_ByScale})
        Me.MenuVertexExtend.Name = "MenuVertexExtend"
        Me.MenuVertexExtend.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexExtend.Text = "直線の延長(&E)"
        '
        'MenuVertexExtend_Horz
        '
        Me.MenuVertexExtend_Horz.Image = CType(resources.GetObject("MenuVertexExtend_Horz.Image"), System.Drawing.Image)
        Me.MenuVertexExtend_Horz.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexExtend_Horz.Name = "MenuVertexExtend_Horz"
        Me.MenuVertexExtend_Horz.Size = New System.Drawing.Size(225, 22)
        Me.MenuVertexExtend_Horz.Text = "水平ガイド線まで延長(&H)"
        '
        'MenuVertexExtend_Vert
        '
        Me.MenuVertexExtend_Vert.Image = CType(resources.GetObject("MenuVertexExtend_Vert.Image"), System.Drawing.Image)
        Me.MenuVertexExtend_Vert.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexExtend_Vert.Name = "MenuVertexExtend_Vert"
        Me.MenuVertexExtend_Vert.Size = New System.Drawing.Size(225, 22)
        Me.MenuVertexExtend_Vert.Text = "垂直ガイド線まで延長(&V)"
        '
        'MenuVertexExtend_Figure
        '
        Me.MenuVertexExtend_Figure.Image = CType(resources.GetObject("MenuVertexExtend_Figure.Image"), System.Drawing.Image)
        Me.MenuVertexExtend_Figure.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexExtend_Figure.Name = "MenuVertexExtend_Figure"
        Me.MenuVertexExtend_Figure.Size = New System.Drawing.Size(225, 22)
        Me.MenuVertexExtend_Figure.Text = "閉鎖図形の境界線まで延長(&E)"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(222, 6)
        '
        'MenuVertexExtend_ByLength
        '
        Me.MenuVertexExtend_ByLength.Name = "MenuVertexExtend_ByLength"
        Me.MenuVertexExtend_ByLength.Size = New System.Drawing.Size(225, 22)
        Me.MenuVertexExtend_ByLength.Text = "長さを指定(&L)..."
        '
        'MenuVertexExtend_ByScale
        '
        Me.MenuVertexExtend_ByScale.Name = "MenuVertexExtend_ByScale"
        Me.MenuVertexExtend_ByScale.Size = New System.Drawing.Size(225, 22)
        Me.MenuVertexExtend_ByScale.Text = "倍率を指定(&S)..."
        '
        'MenuVertexTrimByFigure
        '
        Me.MenuVertexTrimByFigure.Image = CType(resources.GetObject("MenuVertexTrimByFigure.Image"), System.Drawing.Image)
        Me.MenuVertexTrimByFigure.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuVertexTrimByFigure.Name = "MenuVertexTrimByFigure"
        Me.MenuVertexTrimByFigure.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexTrimByFigure.Text = "閉鎖図形でトリミング(&G)"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(269, 6)
        '
        'MenuVertexMove_Free
        '
        Me.MenuVertexMove_Free.Name = "MenuVertexMove_Free"
        Me.MenuVertexMove_Free.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexMove_Free.Text = "自由に移動(&F)"
        '
        'MenuVertexMove_Vertical
        '
        Me.MenuVertexMove_Vertical.Name = "MenuVertexMove_Vertical"
        Me.MenuVertexMove_Vertical.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexMove_Vertical.Text = "垂直方向にのみ移動(&V)"
        '
        'MenuVertexMove_Horizontal
        '
        Me.MenuVertexMove_Horizontal.Name = "MenuVertexMove_Horizontal"
        Me.MenuVertexMove_Horizontal.Size = New System.Drawing.Size(272, 22)
        Me.MenuVertexMove_Horizontal.Text = "水平方向にのみ移動(&H)"
        '
        'MenuTransform
        '
        Me.MenuTransform.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFlip_LeftRight, Me.MenuFlip_UpDown, Me.ToolStripSeparator28, Me.MenuRotate, Me.MenuSlant, Me.MenuTrapezoid, Me.MenuScale, Me.MenuSetSize, Me.ToolStripSeparator123, Me.MenuFreeTransform, Me.MenuFreeTransform4, Me.MenuSymmetric, Me.ToolStripSeparator29, Me.MenuDeformMode_Center, Me.MenuDeformMode_LeftTop, Me.MenuDeformMode_Guide})
        Me.MenuTransform.Name = "MenuTransform"
        Me.MenuTransform.Size = New System.Drawing.Size(57, 19)
        Me.MenuTransform.Text = "変形(&T)"
        '
        'MenuFlip_LeftRight
        '
        Me.MenuFlip_LeftRight.Image = CType(resources.GetObject("MenuFlip_LeftRight.Image"), System.Drawing.Image)
        Me.MenuFlip_LeftRight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFlip_LeftRight.Name = "MenuFlip_LeftRight"
        Me.MenuFlip_LeftRight.Size = New System.Drawing.Size(230, 22)
        Me.MenuFlip_LeftRight.Text = "左右反転(&M)"
        '
        'MenuFlip_UpDown
        '
        Me.MenuFlip_UpDown.Image = CType(resources.GetObject("MenuFlip_UpDown.Image"), System.Drawing.Image)
        Me.MenuFlip_UpDown.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFlip_UpDown.Name = "MenuFlip_UpDown"
        Me.MenuFlip_UpDown.Size = New System.Drawing.Size(230, 22)
        Me.MenuFlip_UpDown.Text = "上下反転(&U)"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(227, 6)
        '
        'MenuRotate
        '
        Me.MenuRotate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuRotate_Left, Me.MenuRotate_Right, Me.MenuRotate_180, Me.MenuRotate_Degree, Me.ToolStripSeparator58, Me.MenuRotate_Mouse})
        Me.MenuRotate.Name = "MenuRotate"
        Me.MenuRotate.Size = New System.Drawing.Size(230, 22)
        Me.MenuRotate.Text = "回転(&R)"
        '
        'MenuRotate_Left
        '
        Me.MenuRotate_Left.Image = CType(resources.GetObject("MenuRotate_Left.Image"), System.Drawing.Image)
        Me.MenuRotate_Left.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuRotate_Left.Name = "MenuRotate_Left"
        Me.MenuRotate_Left.Size = New System.Drawing.Size(154, 22)
        Me.MenuRotate_Left.Text = "左90°回転(&L)"
        '
        'MenuRotate_Right
        '
        Me.MenuRotate_Right.Image = CType(resources.GetObject("MenuRotate_Right.Image"), System.Drawing.Image)
        Me.MenuRotate_Right.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuRotate_Right.Name = "MenuRotate_Right"
        Me.MenuRotate_Right.Size = New System.Drawing.Size(154, 22)
        Me.MenuRotate_Right.Text = "右90°回転(&R)"
        '
        'MenuRotate_180
        '
        Me.MenuRotate_180.Name = "MenuRotate_180"
        Me.MenuRotate_180.Size = New System.Drawing.Size(154, 22)
        Me.MenuRotate_180.Text = "180°回転(&O)"
        '
        'MenuRotate_Degree
        '
        Me.MenuRotate_Degree.Name = "MenuRotate_Degree"
        Me.MenuRotate_Degree.Size = New System.Drawing.Size(154, 22)
        Me.MenuRotate_Degree.Text = "角度指定(&D)..."
        '
        'ToolStripSeparator58
        '
        Me.ToolStripSeparator58.Name = "ToolStripSeparator58"
        Me.ToolStripSeparator58.Size = New System.Drawing.Size(151, 6)
        '
        'MenuRotate_Mouse
        '
        Me.MenuRotate_Mouse.Image = CType(resources.GetObject("MenuRotate_Mouse.Image"), System.Drawing.Image)
        Me.MenuRotate_Mouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuRotate_Mouse.Name = "MenuRotate_Mouse"
        Me.MenuRotate_Mouse.Size = New System.Drawing.Size(154, 22)
        Me.MenuRotate_Mouse.Text = "マウスで回転(&M)"
        '
        'MenuSlant
        '
        Me.MenuSlant.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSlant_Horz, Me.MenuSlant_Vert, Me.ToolStripSeparator59, Me.MenuSlant_HorzMouse, Me.MenuSlant_VertMouse})
        Me.MenuSlant.Name = "MenuSlant"
        Me.MenuSlant.Size = New System.Drawing.Size(230, 22)
        Me.MenuSlant.Text = "傾斜(&P)"
        '
        'MenuSlant_Horz
        '
        Me.MenuSlant_Horz.Image = CType(resources.GetObject("MenuSlant_Horz.Image"), System.Drawing.Image)
        Me.MenuSlant_Horz.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSlant_Horz.Name = "MenuSlant_Horz"
        Me.MenuSlant_Horz.Size = New System.Drawing.Size(196, 22)
        Me.MenuSlant_Horz.Text = "水平傾斜角度指定(&H)..."
        '
        'MenuSlant_Vert
        '
        Me.MenuSlant_Vert.Image = CType(resources.GetObject("MenuSlant_Vert.Image"), System.Drawing.Image)
        Me.MenuSlant_Vert.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSlant_Vert.Name = "MenuSlant_Vert"
        Me.MenuSlant_Vert.Size = New System.Drawing.Size(196, 22)
        Me.MenuSlant_Vert.Text = "垂直傾斜角度指定(&V)..."
        '
        'ToolStripSeparator59
        '
        Me.ToolStripSeparator59.Name = "ToolStripSeparator59"
        Me.ToolStripSeparator59.Size = New System.Drawing.Size(193, 6)
        '
        'MenuSlant_HorzMouse
        '
        Me.MenuSlant_HorzMouse.Image = CType(resources.GetObject("MenuSlant_HorzMouse.Image"), System.Drawing.Image)
        Me.MenuSlant_HorzMouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSlant_HorzMouse.Name = "MenuSlant_HorzMouse"
        Me.MenuSlant_HorzMouse.Size = New System.Drawing.Size(196, 22)
        Me.MenuSlant_HorzMouse.Text = "マウスで水平傾斜(&M)"
        '
        'MenuSlant_VertMouse
        '
        Me.MenuSlant_VertMouse.Image = CType(resources.GetObject("MenuSlant_VertMouse.Image"), System.Drawing.Image)
        Me.MenuSlant_VertMouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSlant_VertMouse.Name = "MenuSlant_VertMouse"
        Me.MenuSlant_VertMouse.Size = New System.Drawing.Size(196, 22)
        Me.MenuSlant_VertMouse.Text = "マウスで垂直傾斜(&N)"
        '
        'MenuTrapezoid
        '
        Me.MenuTrapezoid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTrapezoid_Top, Me.MenuTrapezoid_Bottom, Me.MenuTrapezoid_Left, Me.MenuTrapezoid_Right, Me.ToolStripSeparator60, Me.MenuTrapezoid_TopMouse, Me.MenuTrapezoid_BottomMouse, Me.MenuTrapezoid_LeftMouse, Me.MenuTrapezoid_RightMouse})
        Me.MenuTrapezoid.Name = "MenuTrapezoid"
        Me.MenuTrapezoid.Size = New System.Drawing.Size(230, 22)
        Me.MenuTrapezoid.Text = "台形(&T)"
        '
        'MenuTrapezoid_Top
        '
        Me.MenuTrapezoid_Top.Image = CType(resources.GetObject("MenuTrapezoid_Top.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_Top.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_Top.Name = "MenuTrapezoid_Top"
        Me.MenuTrapezoid_Top.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_Top.Text = "上側の辺を伸縮(&T)..."
        '
        'MenuTrapezoid_Bottom
        '
        Me.MenuTrapezoid_Bottom.Image = CType(resources.GetObject("MenuTrapezoid_Bottom.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_Bottom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_Bottom.Name = "MenuTrapezoid_Bottom"
        Me.MenuTrapezoid_Bottom.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_Bottom.Text = "下側の辺を伸縮(&B)..."
        '
        'MenuTrapezoid_Left
        '
        Me.MenuTrapezoid_Left.Image = CType(resources.GetObject("MenuTrapezoid_Left.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_Left.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_Left.Name = "MenuTrapezoid_Left"
        Me.MenuTrapezoid_Left.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_Left.Text = "左側の辺を伸縮(&L)..."
        '
        'MenuTrapezoid_Right
        '
        Me.MenuTrapezoid_Right.Image = CType(resources.GetObject("MenuTrapezoid_Right.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_Right.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_Right.Name = "MenuTrapezoid_Right"
        Me.MenuTrapezoid_Right.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_Right.Text = "右側の辺を伸縮(&R)..."
        '
        'ToolStripSeparator60
        '
        Me.ToolStripSeparator60.Name = "ToolStripSeparator60"
        Me.ToolStripSeparator60.Size = New System.Drawing.Size(206, 6)
        '
        'MenuTrapezoid_TopMouse
        '
        Me.MenuTrapezoid_TopMouse.Image = CType(resources.GetObject("MenuTrapezoid_TopMouse.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_TopMouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_TopMouse.Name = "MenuTrapezoid_TopMouse"
        Me.MenuTrapezoid_TopMouse.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_TopMouse.Text = "マウスで上側の辺を伸縮(&M)"
        '
        'MenuTrapezoid_BottomMouse
        '
        Me.MenuTrapezoid_BottomMouse.Image = CType(resources.GetObject("MenuTrapezoid_BottomMouse.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_BottomMouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_BottomMouse.Name = "MenuTrapezoid_BottomMouse"
        Me.MenuTrapezoid_BottomMouse.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_BottomMouse.Text = "マウスで下側の辺を伸縮(&N)"
        '
        'MenuTrapezoid_LeftMouse
        '
        Me.MenuTrapezoid_LeftMouse.Image = CType(resources.GetObject("MenuTrapezoid_LeftMouse.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_LeftMouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_LeftMouse.Name = "MenuTrapezoid_LeftMouse"
        Me.MenuTrapezoid_LeftMouse.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_LeftMouse.Text = "マウスで左側の辺を伸縮(&O)"
        '
        'MenuTrapezoid_RightMouse
        '
        Me.MenuTrapezoid_RightMouse.Image = CType(resources.GetObject("MenuTrapezoid_RightMouse.Image"), System.Drawing.Image)
        Me.MenuTrapezoid_RightMouse.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTrapezoid_RightMouse.Name = "MenuTrapezoid_RightMouse"
        Me.MenuTrapezoid_RightMouse.Size = New System.Drawing.Size(209, 22)
        Me.MenuTrapezoid_RightMouse.Text = "マウスで右側の辺を伸縮(&P)"
        '
        'MenuScale
        '
        Me.MenuScale.Image = CType(resources.GetObject("MenuScale.Image"), System.Drawing.Image)
        Me.MenuScale.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuScale.Name = "MenuScale"
        Me.MenuScale.Size = New System.Drawing.Size(230, 22)
        Me.MenuScale.Text = "拡大／縮小(&Z)..."
        '
        'MenuSetSize
        '
        Me.MenuSetSize.Image = CType(resources.GetObject("MenuSetSize.Image"), System.Drawing.Image)
        Me.MenuSetSize.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSetSize.Name = "MenuSetSize"
        Me.MenuSetSize.Size = New System.Drawing.Size(230, 22)
        Me.MenuSetSize.Text = "サイズ設定(&S)..."
        '
        'ToolStripSeparator123
        '
        Me.ToolStripSeparator123.Name = "ToolStripSeparator123"
        Me.ToolStripSeparator123.Size = New System.Drawing.Size(227, 6)
        '
        'MenuFreeTransform
        '
        Me.MenuFreeTransform.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFreeTransform.Name = "MenuFreeTransform"
        Me.MenuFreeTransform.Size = New System.Drawing.Size(230, 22)
        Me.MenuFreeTransform.Text = "自由変形3頂点(&F)"
        '
        'MenuFreeTransform4
        '
        Me.MenuFreeTransform4.Name = "MenuFreeTransform4"
        Me.MenuFreeTransform4.Size = New System.Drawing.Size(230, 22)
        Me.MenuFreeTransform4.Text = "自由変形4頂点(&E)"
        '
        'MenuSymmetric
        '
        Me.MenuSymmetric.Image = CType(resources.GetObject("MenuSymmetric.Image"), System.Drawing.Image)
        Me.MenuSymmetric.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSymmetric.Name = "MenuSymmetric"
        Me.MenuSymmetric.Size = New System.Drawing.Size(230, 22)
        Me.MenuSymmetric.Text = "線対称(&L)"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(227, 6)
        '
        'MenuDeformMode_Center
        '
        Me.MenuDeformMode_Center.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDeformMode_Center.Name = "MenuDeformMode_Center"
        Me.MenuDeformMode_Center.Size = New System.Drawing.Size(230, 22)
        Me.MenuDeformMode_Center.Text = "オブジェクトの中心を基準に(&C)"
        '
        'MenuDeformMode_LeftTop
        '
        Me.MenuDeformMode_LeftTop.Name = "MenuDeformMode_LeftTop"
        Me.MenuDeformMode_LeftTop.Size = New System.Drawing.Size(230, 22)
        Me.MenuDeformMode_LeftTop.Text = "オブジェクトの左上端を基準に(&O)"
        '
        'MenuDeformMode_Guide
        '
        Me.MenuDeformMode_Guide.Name = "MenuDeformMode_Guide"
        Me.MenuDeformMode_Guide.Size = New System.Drawing.Size(230, 22)
        Me.MenuDeformMode_Guide.Text = "ガイド線を基準に(&G)"
        '
        'MenuAlign
        '
        Me.MenuAlign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuAlignLeft, Me.MenuAlignHorzCenter, Me.MenuAlignRight, Me.ToolStripSeparator30, Me.MenuAlignTop, Me.MenuAlignVertCenter, Me.MenuAlignBottom, Me.ToolStripSeparator31, Me.MenuAlignWidth, Me.MenuAlignHeight, Me.MenuAlignWidthAndHeight, Me.ToolStripSeparator32, Me.MenuAlignHorzEqual, Me.MenuAlignVertEqual, Me.ToolStripSeparator33, Me.MenuAdjustCoord, Me.ToolStripSeparator112, Me.MenuAlignMode_Select, Me.MenuAlignMode_Active, Me.MenuAlignMode_Guide})
        Me.MenuAlign.Name = "MenuAlign"
        Me.MenuAlign.Size = New System.Drawing.Size(59, 19)
        Me.MenuAlign.Text = "整列(&A)"
        '
        'MenuAlignLeft
        '
        Me.MenuAlignLeft.Image = CType(resources.GetObject("MenuAlignLeft.Image"), System.Drawing.Image)
        Me.MenuAlignLeft.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignLeft.Name = "MenuAlignLeft"
        Me.MenuAlignLeft.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignLeft.Text = "左揃え(&L)"
        '
        'MenuAlignHorzCenter
        '
        Me.MenuAlignHorzCenter.Image = CType(resources.GetObject("MenuAlignHorzCenter.Image"), System.Drawing.Image)
        Me.MenuAlignHorzCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignHorzCenter.Name = "MenuAlignHorzCenter"
        Me.MenuAlignHorzCenter.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignHorzCenter.Text = "左右中央揃え(&C)"
        '
        'MenuAlignRight
        '
        Me.MenuAlignRight.Image = CType(resources.GetObject("MenuAlignRight.Image"), System.Drawing.Image)
        Me.MenuAlignRight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignRight.Name = "MenuAlignRight"
        Me.MenuAlignRight.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignRight.Text = "右揃え(&R)"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(229, 6)
        '
        'MenuAlignTop
        '
        Me.MenuAlignTop.Image = CType(resources.GetObject("MenuAlignTop.Image"), System.Drawing.Image)
        Me.MenuAlignTop.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignTop.Name = "MenuAlignTop"
        Me.MenuAlignTop.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignTop.Text = "上揃え(&T)"
        '
        'MenuAlignVertCenter
        '
        Me.MenuAlignVertCenter.Image = CType(resources.GetObject("MenuAlignVertCenter.Image"), System.Drawing.Image)
        Me.MenuAlignVertCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignVertCenter.Name = "MenuAlignVertCenter"
        Me.MenuAlignVertCenter.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignVertCenter.Text = "上下中央揃え(&M)"
        '
        'MenuAlignBottom
        '
        Me.MenuAlignBottom.Image = CType(resources.GetObject("MenuAlignBottom.Image"), System.Drawing.Image)
        Me.MenuAlignBottom.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignBottom.Name = "MenuAlignBottom"
        Me.MenuAlignBottom.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignBottom.Text = "下揃え(&B)"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(229, 6)
        '
        'MenuAlignWidth
        '
        Me.MenuAlignWidth.Image = CType(resources.GetObject("MenuAlignWidth.Image"), System.Drawing.Image)
        Me.MenuAlignWidth.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignWidth.Name = "MenuAlignWidth"
        Me.MenuAlignWidth.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignWidth.Text = "横幅を揃える(&W)"
        '
        'MenuAlignHeight
        '
        Me.MenuAlignHeight.Image = CType(resources.GetObject("MenuAlignHeight.Image"), System.Drawing.Image)
        Me.MenuAlignHeight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignHeight.Name = "MenuAlignHeight"
        Me.MenuAlignHeight.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignHeight.Text = "高さを揃える(&H)"
        '
        'MenuAlignWidthAndHeight
        '
        Me.MenuAlignWidthAndHeight.Image = CType(resources.GetObject("MenuAlignWidthAndHeight.Image"), System.Drawing.Image)
        Me.MenuAlignWidthAndHeight.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignWidthAndHeight.Name = "MenuAlignWidthAndHeight"
        Me.MenuAlignWidthAndHeight.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignWidthAndHeight.Text = "横幅と高さを揃える(&S)"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(229, 6)
        '
        'MenuAlignHorzEqual
        '
        Me.MenuAlignHorzEqual.Image = CType(resources.GetObject("MenuAlignHorzEqual.Image"), System.Drawing.Image)
        Me.MenuAlignHorzEqual.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignHorzEqual.Name = "MenuAlignHorzEqual"
        Me.MenuAlignHorzEqual.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignHorzEqual.Text = "横を等間隔に整列(&E)"
        '
        'MenuAlignVertEqual
        '
        Me.MenuAlignVertEqual.Image = CType(resources.GetObject("MenuAlignVertEqual.Image"), System.Drawing.Image)
        Me.MenuAlignVertEqual.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAlignVertEqual.Name = "MenuAlignVertEqual"
        Me.MenuAlignVertEqual.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignVertEqual.Text = "縦を等間隔に整列(&F)"
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(229, 6)
        '
        'MenuAdjustCoord
        '
        Me.MenuAdjustCoord.Name = "MenuAdjustCoord"
        Me.MenuAdjustCoord.Size = New System.Drawing.Size(232, 22)
        Me.MenuAdjustCoord.Text = "座標の調整(&D)..."
        '
        'ToolStripSeparator112
        '
        Me.ToolStripSeparator112.Name = "ToolStripSeparator112"
        Me.ToolStripSeparator112.Size = New System.Drawing.Size(229, 6)
        '
        'MenuAlignMode_Select
        '
        Me.MenuAlignMode_Select.Name = "MenuAlignMode_Select"
        Me.MenuAlignMode_Select.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignMode_Select.Text = "選択オブジェクト全体を基準に(&O)"
        '
        'MenuAlignMode_Active
        '
        Me.MenuAlignMode_Active.Name = "MenuAlignMode_Active"
        Me.MenuAlignMode_Active.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignMode_Active.Text = "アクティブオブジェクトを基準に(&A)"
        '
        'MenuAlignMode_Guide
        '
        Me.MenuAlignMode_Guide.Name = "MenuAlignMode_Guide"
        Me.MenuAlignMode_Guide.Size = New System.Drawing.Size(232, 22)
        Me.MenuAlignMode_Guide.Text = "ガイド線を基準に(&G)"
        '
        'MenuMove
        '
        Me.MenuMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMoveCenter, Me.MenuMoveHorzCenter, Me.MenuMoveVertCenter, Me.ToolStripSeparator34, Me.MenuMoveOnCanvas, Me.MenuMoveOnAxis, Me.ToolStripSeparator35, Me.MenuMoveObjectToGuide, Me.ToolStripSeparator36, Me.MenuCopyPosSize, Me.MenuPastePosSize, Me.MenuPastePos, Me.MenuPasteSize, Me.ToolStripSeparator37, Me.MenuSwapPos})
        Me.MenuMove.Name = "MenuMove"
        Me.MenuMove.Size = New System.Drawing.Size(62, 19)
        Me.MenuMove.Text = "移動(&M)"
        '
        'MenuMoveCenter
        '
        Me.MenuMoveCenter.Image = CType(resources.GetObject("MenuMoveCenter.Image"), System.Drawing.Image)
        Me.MenuMoveCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveCenter.Name = "MenuMoveCenter"
        Me.MenuMoveCenter.Size = New System.Drawing.Size(275, 22)
        Me.MenuMoveCenter.Text = "キャンバスの中央に(&C)"
        '
        'MenuMoveHorzCenter
        '
        Me.MenuMoveHorzCenter.Image = CType(resources.GetObject("MenuMoveHorzCenter.Image"), System.Drawing.Image)
        Me.MenuMoveHorzCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveHorzCenter.Name = "MenuMoveHorzCenter"
        Me.MenuMoveHorzCenter.Size = New System.Drawing.Size(275, 22)
        Me.MenuMoveHorzCenter.Text = "キャンバスの横中央に(&H)"
        '
        'MenuMoveVertCenter
        '
        Me.MenuMoveVertCenter.Image = CType(resources.GetObject("MenuMoveVertCenter.Image"), System.Drawing.Image)
        Me.MenuMoveVertCenter.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveVertCenter.Name = "MenuMoveVertCenter"
        Me.MenuMoveVertCenter.Size = New System.Drawing.Size(275, 22)
        Me.MenuMoveVertCenter.Text = "キャンバスの縦中央に(&V)"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(272, 6)
        '
        'MenuMoveOnCanvas
        '
        Me.MenuMoveOnCanvas.Image = CType(resources.GetObject("MenuMoveOnCanvas.Image"), System.Drawing.Image)
        Me.MenuMoveOnCanvas.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveOnCanvas.Name = "MenuMoveOnCanvas"
        Me.MenuMoveOnCanvas.Size = New System.Drawing.Size(275, 22)
        Me.MenuMoveOnCanvas.Text = "キャンバス上で位置を指定(&O)..."
        '
        'MenuMoveOnAxis
        '
        Me.MenuMoveOnAxis.Image = CType(resources.GetObject("MenuMoveOnAxis.Image"), System.Drawing.Image)
        Me.MenuMoveOnAxis.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveOnAxis.Name = "MenuMoveOnAxis"
        Me.MenuMoveOnAxis.Size = New System.Drawing.Size(275, 22)
        Me.MenuMoveOnAxis.Text = "座標軸上で位置を指定(&A)..."
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(272, 6)
        '
        'MenuMoveObjectToGuide
        '
        Me.MenuMoveObjectToGuide.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMoveToGuide_1, Me.MenuMoveToGuide_2, Me.MenuMoveToGuide_3, Me.MenuMoveToGuide_4, Me.MenuMoveToGuide_5, Me.MenuMoveToGuide_6, Me.MenuMoveToGuide_7, Me.MenuMoveToGuide_8, Me.MenuMoveToGuide_9, Me.ToolStripSeparator119, Me.MenuMoveToGuide_NextVertex, Me.MenuMoveToGuide_PrevVertex})
        Me.MenuMoveObjectToGuide.Name = "MenuMoveObjectToGuide"
        Me.MenuMoveObjectToGuide.Size = New System.Drawing.Size(275, 22)
        Me.MenuMoveObjectToGuide.Text = "ガイド線に合わせて移動(&G)"
        '
        'MenuMoveToGuide_1
        '
        Me.MenuMoveToGuide_1.Image = My.Resources.Resources.menu_aln1
        Me.MenuMoveToGuide_1.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_1.Name = "MenuMoveToGuide_1"
        Me.MenuMoveToGuide_1.ShortcutKeyDisplayString = "Ctrl+Num1"
        Me.MenuMoveToGuide_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad1), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_1.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_1.Text = "左下隅を交点に(&1)"
        '
        'MenuMoveToGuide_2
        '
        Me.MenuMoveToGuide_2.Image = My.Resources.Resources.menu_aln2
        Me.MenuMoveToGuide_2.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_2.Name = "MenuMoveToGuide_2"
        Me.MenuMoveToGuide_2.ShortcutKeyDisplayString = "Ctrl+Num2"
        Me.MenuMoveToGuide_2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad2), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_2.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_2.Text = "下端を水平ガイド線に(&2)"
        '
        'MenuMoveToGuide_3
        '
        Me.MenuMoveToGuide_3.Image = My.Resources.Resources.menu_aln3
        Me.MenuMoveToGuide_3.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_3.Name = "MenuMoveToGuide_3"
        Me.MenuMoveToGuide_3.ShortcutKeyDisplayString = "Ctrl+Num3"
        Me.MenuMoveToGuide_3.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad3), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_3.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_3.Text = "右下隅/終点を交点に(&3)"
        '
        'MenuMoveToGuide_4
        '
        Me.MenuMoveToGuide_4.Image = My.Resources.Resources.menu_aln4
        Me.MenuMoveToGuide_4.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_4.Name = "MenuMoveToGuide_4"
        Me.MenuMoveToGuide_4.ShortcutKeyDisplayString = "Ctrl+Num4"
        Me.MenuMoveToGuide_4.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad4), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_4.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_4.Text = "左端を垂直ガイド線に(&4)"
        '
        'MenuMoveToGuide_5
        '
        Me.MenuMoveToGuide_5.Image = My.Resources.Resources.menu_aln5
        Me.MenuMoveToGuide_5.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_5.Name = "MenuMoveToGuide_5"
        Me.MenuMoveToGuide_5.ShortcutKeyDisplayString = "Ctrl+Num5"
        Me.MenuMoveToGuide_5.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad5), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_5.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_5.Text = "中心を交点に(&5)"
        '
        'MenuMoveToGuide_6
        '
        Me.MenuMoveToGuide_6.Image = My.Resources.Resources.menu_aln6
        Me.MenuMoveToGuide_6.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_6.Name = "MenuMoveToGuide_6"
        Me.MenuMoveToGuide_6.ShortcutKeyDisplayString = "Ctrl+Num6"
        Me.MenuMoveToGuide_6.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad6), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_6.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_6.Text = "右端を垂直ガイド線に(&6)"
        '
        'MenuMoveToGuide_7
        '
        Me.MenuMoveToGuide_7.Image = My.Resources.Resources.menu_aln7
        Me.MenuMoveToGuide_7.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_7.Name = "MenuMoveToGuide_7"
        Me.MenuMoveToGuide_7.ShortcutKeyDisplayString = "Ctrl+Num7"
        Me.MenuMoveToGuide_7.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad7), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_7.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_7.Text = "左上隅/始点を交点に(&7)"
        '
        'MenuMoveToGuide_8
        '
        Me.MenuMoveToGuide_8.Image = My.Resources.Resources.menu_aln8
        Me.MenuMoveToGuide_8.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_8.Name = "MenuMoveToGuide_8"
        Me.MenuMoveToGuide_8.ShortcutKeyDisplayString = "Ctrl+Num8"
        Me.MenuMoveToGuide_8.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad8), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_8.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_8.Text = "上端を水平ガイド線に(&8)"
        '
        'MenuMoveToGuide_9
        '
        Me.MenuMoveToGuide_9.Image = My.Resources.Resources.menu_aln9
        Me.MenuMoveToGuide_9.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuMoveToGuide_9.Name = "MenuMoveToGuide_9"
        Me.MenuMoveToGuide_9.ShortcutKeyDisplayString = "Ctrl+Num9"
        Me.MenuMoveToGuide_9.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad9), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_9.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_9.Text = "右上隅を交点に(&9)"
        '
        'ToolStripSeparator119
        '
        Me.ToolStripSeparator119.Name = "ToolStripSeparator119"
        Me.ToolStripSeparator119.Size = New System.Drawing.Size(257, 6)
        '
        'MenuMoveToGuide_NextVertex
        '
        Me.MenuMoveToGuide_NextVertex.Name = "MenuMoveToGuide_NextVertex"
        Me.MenuMoveToGuide_NextVertex.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.MenuMoveToGuide_NextVertex.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_NextVertex.Text = "次の頂点を交点に(&N)"
        '
        'MenuMoveToGuide_PrevVertex
        '
        Me.MenuMoveToGuide_PrevVertex.Name = "MenuMoveToGuide_PrevVertex"
        Me.MenuMoveToGuide_PrevVertex.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.MenuMoveToGuide_PrevVertex.Size = New System.Drawing.Size(260, 22)
        Me.MenuMoveToGuide_PrevVertex.Text = "前の頂点を交点に(&P)"
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(272, 6)
        '
        'MenuCopyPosSize
        '
        Me.MenuCopyPosSize.Image = My.Resources.Resources.MENU_REC
        Me.MenuCopyPosSize.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuCopyPosSize.Name = "MenuCopyPosSize"
        Me.MenuCopyPosSize.ShortcutKeyDisplayString = ""
        Me.MenuCopyPosSize.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.MenuCopyPosSize.Size = New System.Drawing.Size(275, 22)
        Me.MenuCopyPosSize.Text = "位置とサイズの記録(&D)"
        '
        'MenuPastePosSize
        '
        Me.MenuPastePosSize.Image = My.Resources.Resources.MENU_PLAY
        Me.MenuPastePosSize.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPastePosSize.Name = "MenuPastePosSize"
        Me.MenuPastePosSize.ShortcutKeyDisplayString = ""
        Me.MenuPastePosSize.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F6), System.Windows.Forms.Keys)
        Me.MenuPastePosSize.Size = New System.Drawing.Size(275, 22)
        Me.MenuPastePosSize.Text = "記録した位置とサイズの適用(&E)"
        '
        'MenuPastePos
        '
        Me.MenuPastePos.Image = My.Resources.Resources.MENU_PLAYPOS
        Me.MenuPastePos.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPastePos.Name = "MenuPastePos"
        Me.MenuPastePos.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F6), System.Windows.Forms.Keys)
        Me.MenuPastePos.Size = New System.Drawing.Size(275, 22)
        Me.MenuPastePos.Text = "記録した位置の適用(&T)"
        '
        'MenuPasteSize
        '
        Me.MenuPasteSize.Image = My.Resources.Resources.MENU_PLAYSIZE
        Me.MenuPasteSize.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPasteSize.Name = "MenuPasteSize"
        Me.MenuPasteSize.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.F6), System.Windows.Forms.Keys)
        Me.MenuPasteSize.Size = New System.Drawing.Size(275, 22)
        Me.MenuPasteSize.Text = "記録したサイズの適用(&S)"
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        Me.ToolStripSeparator37.Size = New System.Drawing.Size(272, 6)
        '
        'MenuSwapPos
        '
        Me.MenuSwapPos.Name = "MenuSwapPos"
        Me.MenuSwapPos.Size = New System.Drawing.Size(275, 22)
        Me.MenuSwapPos.Text = "複数オブジェクトの位置の交換(&F)"
        '
        'MenuPresentation
        '
        Me.MenuPresentation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFullScreen, Me.MenuFullScreenTimer, Me.MenuFullScreenPointer, Me.MenuFullScreenMode, Me.ToolStripSeparator38, Me.MenuShowCount, Me.MenuHideCount, Me.MenuSetObjectName, Me.MenuFindObjectName, Me.ToolStripSeparator39, Me.MenuSlideShow, Me.MenuFlipEffectToAll})
        Me.MenuPresentation.Name = "MenuPresentation"
        Me.MenuPresentation.Size = New System.Drawing.Size(71, 19)
        Me.MenuPresentation.Text = "プレゼン(&R)"
        '
        'MenuFullScreen
        '
        Me.MenuFullScreen.Image = CType(resources.GetObject("MenuFullScreen.Image"), System.Drawing.Image)
        Me.MenuFullScreen.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFullScreen.Name = "MenuFullScreen"
        Me.MenuFullScreen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.MenuFullScreen.Size = New System.Drawing.Size(250, 22)
        Me.MenuFullScreen.Text = "全画面表示(&M) ESCで戻る"
        '
        'MenuFullScreenTimer
        '
        Me.MenuFullScreenTimer.Image = CType(resources.GetObject("MenuFullScreenTimer.Image"), System.Drawing.Image)
        Me.MenuFullScreenTimer.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFullScreenTimer.Name = "MenuFullScreenTimer"
        Me.MenuFullScreenTimer.Size = New System.Drawing.Size(250, 22)
        Me.MenuFullScreenTimer.Text = "全画面表示の計時(&T)"
        '
        'MenuFullScreenPointer
        '
        Me.MenuFullScreenPointer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFullScreenPointer_Mouse, Me.MenuFullScreenPointer_Laser, Me.MenuFullScreenPointer_Finger})
        Me.MenuFullScreenPointer.Image = CType(resources.GetObject("MenuFullScreenPointer.Image"), System.Drawing.Image)
        Me.MenuFullScreenPointer.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFullScreenPointer.Name = "MenuFullScreenPointer"
        Me.MenuFullScreenPointer.Size = New System.Drawing.Size(250, 22)
        Me.MenuFullScreenPointer.Text = "全画面表示のポインタ(&G)"
        '
        'MenuFullScreenPointer_Mouse
        '
        Me.MenuFullScreenPointer_Mouse.Name = "MenuFullScreenPointer_Mouse"
        Me.MenuFullScreenPointer_Mouse.Size = New System.Drawing.Size(171, 22)
        Me.MenuFullScreenPointer_Mouse.Text = "デフォルトポインタ(&N)"
        '
        'MenuFullScreenPointer_Laser
        '
        Me.MenuFullScreenPointer_Laser.Name = "MenuFullScreenPointer_Laser"
        Me.MenuFullScreenPointer_Laser.Size = New System.Drawing.Size(171, 22)
        Me.MenuFullScreenPointer_Laser.Text = "レッドポインタ(&R)"
        '
        'MenuFullScreenPointer_Finger
        '
        Me.MenuFullScreenPointer_Finger.Name = "MenuFullScreenPointer_Finger"
        Me.MenuFullScreenPointer_Finger.Size = New System.Drawing.Size(171, 22)
        Me.MenuFullScreenPointer_Finger.Text = "指ポインタ(&F)"
        '
        'MenuFullScreenMode
        '
        Me.MenuFullScreenMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFitMode_KeepRatio, Me.MenuFitMode_PanelFit, Me.ToolStripSeparator111, Me.MenuSetFontWidth, Me.MenuNoScaleDPI})
        Me.MenuFullScreenMode.Image = CType(resources.GetObject("MenuFullScreenMode.Image"), System.Drawing.Image)
        Me.MenuFullScreenMode.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuFullScreenMode.Name = "MenuFullScreenMode"
        Me.MenuFullScreenMode.Size = New System.Drawing.Size(250, 22)
        Me.MenuFullScreenMode.Text = "全画面表示のモード(&O)"
        '
        'MenuFitMode_KeepRatio
        '
        Me.MenuFitMode_KeepRatio.Name = "MenuFitMode_KeepRatio"
        Me.MenuFitMode_KeepRatio.Size = New System.Drawing.Size(287, 22)
        Me.MenuFitMode_KeepRatio.Text = "縦横比を保つ(&A)"
        '
        'MenuFitMode_PanelFit
        '
        Me.MenuFitMode_PanelFit.Name = "MenuFitMode_PanelFit"
        Me.MenuFitMode_PanelFit.Size = New System.Drawing.Size(287, 22)
        Me.MenuFitMode_PanelFit.Text = "画面フィット(&F)"
        '
        'ToolStripSeparator111
        '
        Me.ToolStripSeparator111.Name = "ToolStripSeparator111"
        Me.ToolStripSeparator111.Size = New System.Drawing.Size(284, 6)
        '
        'MenuSetFontWidth
        '
        Me.MenuSetFontWidth.Name = "MenuSetFontWidth"
        Me.MenuSetFontWidth.Size = New System.Drawing.Size(287, 22)
        Me.MenuSetFontWidth.Text = "フォント幅を適用する(&W)"
        '
        'MenuNoScaleDPI
        '
        Me.MenuNoScaleDPI.Name = "MenuNoScaleDPI"
        Me.MenuNoScaleDPI.Size = New System.Drawing.Size(287, 22)
        Me.MenuNoScaleDPI.Text = "文字位置をスクリーンの解像度で計算する(&S)"
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(247, 6)
        '
        'MenuShowCount
        '
        Me.MenuShowCount.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuShowCount_0})
        Me.MenuShowCount.Name = "MenuShowCount"
        Me.MenuShowCount.Size = New System.Drawing.Size(250, 22)
        Me.MenuShowCount.Text = "表示までのキー押下回数(&S)"
        '
        'MenuShowCount_0
        '
        Me.MenuShowCount_0.Name = "MenuShowCount_0"
        Me.MenuShowCount_0.Size = New System.Drawing.Size(158, 22)
        Me.MenuShowCount_0.Text = "最初から表示(&N)"
        '
        'MenuHideCount
        '
        Me.MenuHideCount.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuHideCount_0})
        Me.MenuHideCount.Name = "MenuHideCount"
        Me.MenuHideCount.Size = New System.Drawing.Size(250, 22)
        Me.MenuHideCount.Text = "消去までのキー押下回数(&H)"
        '
        'MenuHideCount_0
        '
        Me.MenuHideCount_0.Name = "MenuHideCount_0"
        Me.MenuHideCount_0.Size = New System.Drawing.Size(143, 22)
        Me.MenuHideCount_0.Text = "消去しない(&N)"
        '
        'MenuSetObjectName
        '
        Me.MenuSetObjectName.Name = "MenuSetObjectName"
        Me.MenuSetObjectName.Size = New System.Drawing.Size(250, 22)
        Me.MenuSetObjectName.Text = "オブジェクト名の設定(&N)..."
        '
        'MenuFindObjectName
        '
        Me.MenuFindObjectName.Name = "MenuFindObjectName"
        Me.MenuFindObjectName.Size = New System.Drawing.Size(250, 22)
        Me.MenuFindObjectName.Text = "オブジェクト名の検索(&L)..."
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(247, 6)
        '
        'MenuSlideShow
        '
        Me.MenuSlideShow.DropDown = Me.PMenuFlipEffectParent
        Me.MenuSlideShow.Name = "MenuSlideShow"
        Me.MenuSlideShow.Size = New System.Drawing.Size(250, 22)
        Me.MenuSlideShow.Text = "スライド切り替え効果(&F)"
        '
        'PMenuFlipEffectParent
        '
        Me.PMenuFlipEffectParent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuFlipEffect_None, Me.PMenuFlipEffect_SlideIn, Me.PMenuFlipEffect_Push, Me.PMenuFlipEffect_RightWipe, Me.PMenuFlipEffect_LeftWipe, Me.PMenuFlipEffect_HorzWipe, Me.PMenuFlipEffect_VertWipe, Me.PMenuFlipEffect_BoxWipe, Me.PMenuFlipEffect_CircleWipe, Me.PMenuFlipEffect_HorzSplit, Me.PMenuFlipEffect_VertSplit, Me.PMenuFlipEffect_VertStripe, Me.PMenuFlipEffect_HorzStripe, Me.PMenuFlipEffect_Cube, Me.PMenuFlipEffect_FallDown, Me.PMenuFlipEffect_BlackTurn, Me.PMenuFlipEffect_WhiteTurn, Me.PMenuFlipEffect_ZoomBlend, Me.PMenuFlipEffect_ZoomBlur, Me.PMenuFlipEffect_SlideBlend, Me.PMenuFlipEffect_SlideBlur, Me.PMenuFlipEffect_AlphaBlend})
        Me.PMenuFlipEffectParent.Name = "PMenuFlipEffectParent"
        Me.PMenuFlipEffectParent.OwnerItem = Me.PMenuFlipEffect
        Me.PMenuFlipEffectParent.Size = New System.Drawing.Size(160, 488)
        '
        'PMenuFlipEffect_None
        '
        Me.PMenuFlipEffect_None.Name = "PMenuFlipEffect_None"
        Me.PMenuFlipEffect_None.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_None.Text = "なし(&N)"
        '
        'PMenuFlipEffect_SlideIn
        '
        Me.PMenuFlipEffect_SlideIn.Name = "PMenuFlipEffect_SlideIn"
        Me.PMenuFlipEffect_SlideIn.Size = New System.Drawing.Size(159, 22)
        Me.PMenuFlipEffect_SlideIn.Text = "スライドイン(&S)"
        '
        'PMenuFlipEffect_Push
        '
        Me.PMenuFlipEffect_Push.Name = "PMenuFlipEffect_Push"
    End Sub

End Class
