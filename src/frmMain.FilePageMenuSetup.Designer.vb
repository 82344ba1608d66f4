Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        PopupMenuGuideMove = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideColor_Blue = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideColor_Green = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideColor_Invisible = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideMove_Canvas = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideMove_Window = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideMove_Intersect = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideMove_Position = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGuideMove_OnAxis = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuThumbnail = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PMenuNewPage = New System.Windows.Forms.ToolStripMenuItem
        PMenuAddPageCopy = New System.Windows.Forms.ToolStripMenuItem
        PMenuDeletePage = New System.Windows.Forms.ToolStripMenuItem
        PMenuMovePage_Top = New System.Windows.Forms.ToolStripMenuItem
        PMenuMovePage_Last = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator87 = New System.Windows.Forms.ToolStripSeparator
        PMenuCopyPage = New System.Windows.Forms.ToolStripMenuItem
        PMenuPastePage = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator88 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuClearPageList = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuAddPageList = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuDelPageList = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator135 = New System.Windows.Forms.ToolStripSeparator
        PMenuThumbnail = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator130 = New System.Windows.Forms.ToolStripSeparator
        PMenuFlipEffectToAll = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbnails_0 = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbnails_1 = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbnails_2 = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbnails_3 = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator95 = New System.Windows.Forms.ToolStripSeparator
        PMenuThumbCols_0 = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbCols_1 = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbCols_2 = New System.Windows.Forms.ToolStripMenuItem
        PMenuThumbCols_3 = New System.Windows.Forms.ToolStripMenuItem
        ToolStrip1 = New System.Windows.Forms.ToolStrip
        btnNew = New System.Windows.Forms.ToolStripButton
        btnOpen = New System.Windows.Forms.ToolStripButton
        btnSave = New System.Windows.Forms.ToolStripButton
        btnPrint = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator67 = New System.Windows.Forms.ToolStripSeparator
        btnCut = New System.Windows.Forms.ToolStripButton
        btnCopy = New System.Windows.Forms.ToolStripButton
        btnPaste = New System.Windows.Forms.ToolStripButton
        btnDelete = New System.Windows.Forms.ToolStripButton
        btnCtrlLock = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator68 = New System.Windows.Forms.ToolStripSeparator
        btnUndo = New System.Windows.Forms.ToolStripButton
        btnRedo = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator69 = New System.Windows.Forms.ToolStripSeparator
        btnPointer = New System.Windows.Forms.ToolStripButton
        btnLine = New System.Windows.Forms.ToolStripButton
        btnCurve = New System.Windows.Forms.ToolStripButton
        btnFundamental = New System.Windows.Forms.ToolStripButton
        btnFunc1 = New System.Windows.Forms.ToolStripButton
        btnFunc2 = New System.Windows.Forms.ToolStripButton
        btnPasteData = New System.Windows.Forms.ToolStripButton
        btnToolEdit = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator70 = New System.Windows.Forms.ToolStripSeparator
        btnMoveLeft = New System.Windows.Forms.ToolStripButton
        btnMoveRight = New System.Windows.Forms.ToolStripButton
        btnMoveUp = New System.Windows.Forms.ToolStripButton
        btnMoveDown = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator71 = New System.Windows.Forms.ToolStripSeparator
        btnVertexBind = New System.Windows.Forms.ToolStripButton
        btnVertexDivide = New System.Windows.Forms.ToolStripButton
        btnVertexAdd = New System.Windows.Forms.ToolStripButton
        btnVertexRemove = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator72 = New System.Windows.Forms.ToolStripSeparator
        btnPageTop = New System.Windows.Forms.ToolStripButton
        btnPagePrev = New System.Windows.Forms.ToolStripButton
        btnPageNext = New System.Windows.Forms.ToolStripButton
        btnPageLast = New System.Windows.Forms.ToolStripButton
        StatusStrip1 = New System.Windows.Forms.StatusStrip
        pnlPage = New System.Windows.Forms.ToolStripStatusLabel
        pnlPrint = New System.Windows.Forms.ToolStripStatusLabel
        pnlMaster = New System.Windows.Forms.ToolStripStatusLabel
        pnlActive = New System.Windows.Forms.ToolStripStatusLabel
        pnlPos = New System.Windows.Forms.ToolStripStatusLabel
        pnlSize = New System.Windows.Forms.ToolStripStatusLabel
        pnlArea = New System.Windows.Forms.ToolStripStatusLabel
        pnlGuide = New System.Windows.Forms.ToolStripStatusLabel
        pnlCanvas = New System.Windows.Forms.ToolStripStatusLabel
        pnlHint = New System.Windows.Forms.ToolStripStatusLabel
        ToolStrip2 = New System.Windows.Forms.ToolStrip
        btnLineStyle = New System.Windows.Forms.ToolStripDropDownButton
        btnArrow = New System.Windows.Forms.ToolStripButton
        btnLineColor = New System.Windows.Forms.ToolStripButton
        btnLineWidth = New System.Windows.Forms.ToolStripDropDownButton
        ToolStripSeparator73 = New System.Windows.Forms.ToolStripSeparator
        btnFillStyle = New System.Windows.Forms.ToolStripDropDownButton
        btnFillColor = New System.Windows.Forms.ToolStripButton
        btnBackColor = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator74 = New System.Windows.Forms.ToolStripSeparator
        btnFontName = New System.Windows.Forms.ToolStripDropDownButton
        btnFontSize = New System.Windows.Forms.ToolStripDropDownButton
        btnBold = New System.Windows.Forms.ToolStripButton
        btnItalic = New System.Windows.Forms.ToolStripButton
        btnTextColor = New System.Windows.Forms.ToolStripButton
        btnTextAlign = New System.Windows.Forms.ToolStripDropDownButton
        ToolStripSeparator75 = New System.Windows.Forms.ToolStripSeparator
        btnSelectAlternate = New System.Windows.Forms.ToolStripButton
        btnFrontMost = New System.Windows.Forms.ToolStripButton
        btnBackMost = New System.Windows.Forms.ToolStripButton
        btnGroup = New System.Windows.Forms.ToolStripButton
        btnUngroup = New System.Windows.Forms.ToolStripButton
        btnRegroup = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator76 = New System.Windows.Forms.ToolStripSeparator
        btnFlipLR = New System.Windows.Forms.ToolStripButton
        btnFlipUD = New System.Windows.Forms.ToolStripButton
        btnRotateL = New System.Windows.Forms.ToolStripButton
        btnRotateR = New System.Windows.Forms.ToolStripButton
        ToolStripSeparator77 = New System.Windows.Forms.ToolStripSeparator
        btnGridAlign = New System.Windows.Forms.ToolStripButton
        btnStartEnd = New System.Windows.Forms.ToolStripButton
        PopupMenuLineStyle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PopupMenuGeometricPen = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator61 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuLinePitch = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator63 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuLineSolid = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineDash = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineDot = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineDashDot = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineDashDotDot = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineInsideSolid = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator64 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuLineCircle = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineBox = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineTriangle = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineRhombus = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineCross = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePlus = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGeometricPen_None = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGeometricPen_Round = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGeometricPen_Box = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGeometricPen_Flat = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGeometricPen_Complex = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator126 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuGeometric_GDIdotted = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator128 = New System.Windows.Forms.ToolStripSeparator
        MenuLineAlpha = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePitch_Wide = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePitch_Normal = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePitch_Narrow15 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePitch_Narrow = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePitch_Narrow05 = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator82 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuLinePitch_Position = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLinePitch_Interval = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_05 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_1 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_15 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_2 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_25 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_3 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_4 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_5 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_6 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_7 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_8 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuLineWidth_User = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillStyle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PopupMenuGradationMode = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator83 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuFillSolid = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillHorizontal = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillVertical = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillRightDiagonal = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLeftDiagonal = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillCross = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillDiagonalCross = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationRight = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationLeft = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationDown = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationUp = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationRightDown = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationRightUp = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationLeftDown = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationLeftUp = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationLeftRight = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationUpDown = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillAlpha = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationRect = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillGradationEllipse = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator84 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuPolyFillWinding = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuPolyFillAlternate = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_Linear = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_NonLinear1 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_NonLinear2 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_Asymmetric1 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_Asymmetric2 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_Asymmetric3 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuGradationMode_Asymmetric4 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch_2 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch_4 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch_6 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch_8 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch_10 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillPitch_User = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth_1 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth_2 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth_3 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth_4 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth_5 = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFillLineWidth_User = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Mincho = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Gothic = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_PMincho = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_PGothic = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Meiryo = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Times = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Arial = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Courier = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Tahoma = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_Symbol = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuFont_User = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextEdit = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextPaste = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator85 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuTextAlign_Top = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextAlign_VCenter = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextAlign_Bottom = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator86 = New System.Windows.Forms.ToolStripSeparator
        PopupMenuTextAlign_Left = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextAlign_HCenter = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextAlign_Right = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuTextAlign_Both = New System.Windows.Forms.ToolStripMenuItem
        picHome = New System.Windows.Forms.Panel
        picCanvas2 = New System.Windows.Forms.PictureBox
        picName = New System.Windows.Forms.PictureBox
        picCanvas = New System.Windows.Forms.PictureBox
        PopupMenuBackColor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PopupMenuSetBackColor = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuBackColor_Default = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuBackColor_User = New System.Windows.Forms.ToolStripMenuItem
        OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Timer1 = New System.Windows.Forms.Timer(Me.components)
        timResize = New System.Windows.Forms.Timer(Me.components)
        timReduceZoom = New System.Windows.Forms.Timer(Me.components)
        timFolderView = New System.Windows.Forms.Timer(Me.components)
        FontDialog1 = New System.Windows.Forms.FontDialog
        ToolTipColor = New System.Windows.Forms.ToolTip(Me.components)
        imgLineStyle = New System.Windows.Forms.ImageList(Me.components)
        lbPage = New System.Windows.Forms.ListBox
        lbFontSize = New System.Windows.Forms.ListBox
        txtLink = New System.Windows.Forms.TextBox
        picThumbnail = New System.Windows.Forms.Panel
        PrintDialog1 = New System.Windows.Forms.PrintDialog
        PrintDocument1 = New System.Drawing.Printing.PrintDocument
        PopupMenuMouse = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PMenuCut = New System.Windows.Forms.ToolStripMenuItem
        PMenuCopy = New System.Windows.Forms.ToolStripMenuItem
        PMenuCopyAppend = New System.Windows.Forms.ToolStripMenuItem
        PMenuPaste = New System.Windows.Forms.ToolStripMenuItem
        PMenuPasteStyle = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator96 = New System.Windows.Forms.ToolStripSeparator
        PMenuConvert = New System.Windows.Forms.ToolStripMenuItem
        PMenuLineColor = New System.Windows.Forms.ToolStripMenuItem
        PMenuFillColor = New System.Windows.Forms.ToolStripMenuItem
        PMenuObjectName = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator97 = New System.Windows.Forms.ToolStripSeparator
        PMenuFrontMost = New System.Windows.Forms.ToolStripMenuItem
        PMenuBackMost = New System.Windows.Forms.ToolStripMenuItem
        PMenuGroup = New System.Windows.Forms.ToolStripMenuItem
        PMenuUngroup = New System.Windows.Forms.ToolStripMenuItem
        PMenuRegroup = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator98 = New System.Windows.Forms.ToolStripSeparator
        PMenuTransform = New System.Windows.Forms.ToolStripMenuItem
        PMenuMove = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Bar = New System.Windows.Forms.ToolStripSeparator
        PMenuTextAlign = New System.Windows.Forms.ToolStripMenuItem
        PMenuFlipLR = New System.Windows.Forms.ToolStripMenuItem
        PMenuFlipUD = New System.Windows.Forms.ToolStripMenuItem
        PMenuRotateL = New System.Windows.Forms.ToolStripMenuItem
        PMenuRotateR = New System.Windows.Forms.ToolStripMenuItem
        PMenuMoveCenter = New System.Windows.Forms.ToolStripMenuItem
        PMenuMoveHorzCenter = New System.Windows.Forms.ToolStripMenuItem
        PMenuMoveVertCenter = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator99 = New System.Windows.Forms.ToolStripSeparator
        PMenuMoveOnCanvas = New System.Windows.Forms.ToolStripMenuItem
        PMenuMoveOnAxis = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator100 = New System.Windows.Forms.ToolStripSeparator
        PMenuMoveToGuideCenter = New System.Windows.Forms.ToolStripMenuItem
        PMenuMoveToGuideStart = New System.Windows.Forms.ToolStripMenuItem
        PMenuMoveToGuideEnd = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Top = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Middle = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Bottom = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Separator = New System.Windows.Forms.ToolStripSeparator
        PMenuTextAlign_Left = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Center = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Right = New System.Windows.Forms.ToolStripMenuItem
        PMenuTextAlign_Both = New System.Windows.Forms.ToolStripMenuItem
        PopupMenuPage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PMenuPasteHere = New System.Windows.Forms.ToolStripMenuItem
        PMenuGuideHere = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator101 = New System.Windows.Forms.ToolStripSeparator
        PMenuPageBkgColor = New System.Windows.Forms.ToolStripMenuItem
        PMenuPrintableSetting = New System.Windows.Forms.ToolStripMenuItem
        PMenuMasterSetting = New System.Windows.Forms.ToolStripMenuItem
        PMenuPrintable = New System.Windows.Forms.ToolStripMenuItem
        PMenuMaster = New System.Windows.Forms.ToolStripMenuItem
        imgPat = New System.Windows.Forms.PictureBox
        picWork = New System.Windows.Forms.PictureBox
        picColor = New System.Windows.Forms.Panel
        btnColor_55 = New System.Windows.Forms.Button
        btnColor_54 = New System.Windows.Forms.Button
        btnColor_53 = New System.Windows.Forms.Button
        btnColor_52 = New System.Windows.Forms.Button
        btnColor_51 = New System.Windows.Forms.Button
        btnColor_50 = New System.Windows.Forms.Button
        btnColor_49 = New System.Windows.Forms.Button
        btnColor_48 = New System.Windows.Forms.Button
        btnColorUser_Create = New System.Windows.Forms.Button
        btnColorUser_15 = New System.Windows.Forms.Button
        btnColorUser_7 = New System.Windows.Forms.Button
        btnColorUser_14 = New System.Windows.Forms.Button
        btnColorUser_6 = New System.Windows.Forms.Button
        btnColorUser_13 = New System.Windows.Forms.Button
        btnColorUser_5 = New System.Windows.Forms.Button
        btnColorUser_12 = New System.Windows.Forms.Button
        btnColorUser_4 = New System.Windows.Forms.Button
        btnColorUser_11 = New System.Windows.Forms.Button
        btnColorUser_3 = New System.Windows.Forms.Button
        btnColorUser_10 = New System.Windows.Forms.Button
        btnColorUser_2 = New System.Windows.Forms.Button
        btnColorUser_9 = New System.Windows.Forms.Button
        btnColorUser_1 = New System.Windows.Forms.Button
        btnColorUser_8 = New System.Windows.Forms.Button
        btnColorUser_0 = New System.Windows.Forms.Button
        btnTransparentColor = New System.Windows.Forms.Button
        btnColor_47 = New System.Windows.Forms.Button
        btnColor_39 = New System.Windows.Forms.Button
        btnColor_31 = New System.Windows.Forms.Button
        btnColor_23 = New System.Windows.Forms.Button
        btnColor_15 = New System.Windows.Forms.Button
        btnColor_7 = New System.Windows.Forms.Button
        btnColor_46 = New System.Windows.Forms.Button
        btnColor_38 = New System.Windows.Forms.Button
        btnColor_30 = New System.Windows.Forms.Button
        btnColor_22 = New System.Windows.Forms.Button
        btnColor_14 = New System.Windows.Forms.Button
        btnColor_6 = New System.Windows.Forms.Button
        btnColor_45 = New System.Windows.Forms.Button
        btnColor_37 = New System.Windows.Forms.Button
        btnColor_29 = New System.Windows.Forms.Button
        btnColor_21 = New System.Windows.Forms.Button
        btnColor_13 = New System.Windows.Forms.Button
        btnColor_5 = New System.Windows.Forms.Button
        btnColor_44 = New System.Windows.Forms.Button
        btnColor_36 = New System.Windows.Forms.Button
        btnColor_28 = New System.Windows.Forms.Button
        btnColor_20 = New System.Windows.Forms.Button
        btnColor_12 = New System.Windows.Forms.Button
        btnColor_4 = New System.Windows.Forms.Button
        btnColor_43 = New System.Windows.Forms.Button
        btnColor_35 = New System.Windows.Forms.Button
        btnColor_27 = New System.Windows.Forms.Button
        btnColor_19 = New System.Windows.Forms.Button
        btnColor_11 = New System.Windows.Forms.Button
        btnColor_3 = New System.Windows.Forms.Button
        btnColor_42 = New System.Windows.Forms.Button
        btnColor_34 = New System.Windows.Forms.Button
        btnColor_26 = New System.Windows.Forms.Button
        btnColor_18 = New System.Windows.Forms.Button
        btnColor_10 = New System.Windows.Forms.Button
        btnColor_2 = New System.Windows.Forms.Button
        btnColor_41 = New System.Windows.Forms.Button
        btnColor_33 = New System.Windows.Forms.Button
        btnColor_25 = New System.Windows.Forms.Button
        btnColor_17 = New System.Windows.Forms.Button
        btnColor_9 = New System.Windows.Forms.Button
        btnColor_1 = New System.Windows.Forms.Button
        btnColor_40 = New System.Windows.Forms.Button
        btnColor_32 = New System.Windows.Forms.Button
        btnColor_24 = New System.Windows.Forms.Button
        btnColor_16 = New System.Windows.Forms.Button
        btnColor_8 = New System.Windows.Forms.Button
        btnColor_0 = New System.Windows.Forms.Button
        lblCanvas = New System.Windows.Forms.Label
        PopupMenuPoint = New System.Windows.Forms.ContextMenuStrip(Me.components)
        PMenuPointToGuideI = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointToGuideV = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointToGuideH = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointOnCanvas = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointOnAxis = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator120 = New System.Windows.Forms.ToolStripSeparator
        PMenuPointGuideITo = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointGuideVTo = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointGuideHTo = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator121 = New System.Windows.Forms.ToolStripSeparator
        PMenuPointXToPrev = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointXToNext = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointYToPrev = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointYToNext = New System.Windows.Forms.ToolStripMenuItem
        ToolStripSeparator122 = New System.Windows.Forms.ToolStripSeparator
        PMenuPointDivide = New System.Windows.Forms.ToolStripMenuItem
        PMenuPointDelete = New System.Windows.Forms.ToolStripMenuItem
        timWaitCursor = New System.Windows.Forms.Timer(Me.components)
        timPageView = New System.Windows.Forms.Timer(Me.components)
        PopupMenuColor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        MenuRGBCopy = New System.Windows.Forms.ToolStripMenuItem
        MenuRGBPaste = New System.Windows.Forms.ToolStripMenuItem
        MenuRGBFromAO = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1.SuspendLayout()
        Me.PMenuFlipEffectParent.SuspendLayout()
        Me.PopupMenuZoom.SuspendLayout()
        Me.PopupMenuGuide.SuspendLayout()
        Me.PopupMenuGuideActive.SuspendLayout()
        Me.PopupMenuGrid.SuspendLayout()
        Me.PopupMenuGuideB.SuspendLayout()
        Me.PopupMenuThumbnail.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.PopupMenuLineStyle.SuspendLayout()
        Me.PopupMenuFillStyle.SuspendLayout()
        Me.picHome.SuspendLayout()
        CType(Me.picCanvas2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PopupMenuBackColor.SuspendLayout()
        Me.PopupMenuMouse.SuspendLayout()
        Me.PopupMenuPage.SuspendLayout()
        CType(Me.imgPat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWork, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picColor.SuspendLayout()
        Me.PopupMenuPoint.SuspendLayout()
        Me.PopupMenuColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuPage, Me.MenuEdit, Me.MenuGraphics, Me.MenuVertex, Me.MenuTransform, Me.MenuAlign, Me.MenuMove, Me.MenuPresentation, Me.MenuSettings, Me.MenuOthers, Me.MenuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(862, 23)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuFile
        '
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuNew, Me.MenuOpen, Me.MenuPreviewOpen, Me.MenuAppend, Me.MenuSave, Me.MenuSaveAs, Me.MenuCombineFiles, Me.ToolStripSeparator1, Me.MenuSaveMetafile, Me.MenuSaveBitmap, Me.MenuSaveEPS, Me.MenuBkgPicture, Me.ToolStripSeparator2, Me.MenuLoadMetafile, Me.MenuLoadDXF, Me.ToolStripSeparator3, Me.MenuPrint, Me.MenuDeviceAndPrinter, Me.MenuHeader, Me.ToolStripSeparator115, Me.MenuProperty, Me.MenuFileBar, Me.MenuFileList_1, Me.MenuFileList_2, Me.MenuFileList_3, Me.MenuFileList_4, Me.MenuFileList_5, Me.ToolStripSeparator4, Me.MenuExit})
        Me.MenuFile.Name = "MenuFile"
        Me.MenuFile.Size = New System.Drawing.Size(67, 19)
        Me.MenuFile.Text = "ファイル(&F)"
        '
        'MenuNew
        '
        Me.MenuNew.Image = CType(resources.GetObject("MenuNew.Image"), System.Drawing.Image)
        Me.MenuNew.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuNew.Name = "MenuNew"
        Me.MenuNew.ShortcutKeyDisplayString = "Ctrl+N"
        Me.MenuNew.Size = New System.Drawing.Size(262, 22)
        Me.MenuNew.Text = "新規作成(&N)"
        '
        'MenuOpen
        '
        Me.MenuOpen.Image = CType(resources.GetObject("MenuOpen.Image"), System.Drawing.Image)
        Me.MenuOpen.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuOpen.Name = "MenuOpen"
        Me.MenuOpen.ShortcutKeyDisplayString = "Ctrl+O"
        Me.MenuOpen.Size = New System.Drawing.Size(262, 22)
        Me.MenuOpen.Text = "開く(&O)..."
        '
        'MenuPreviewOpen
        '
        Me.MenuPreviewOpen.Name = "MenuPreviewOpen"
        Me.MenuPreviewOpen.Size = New System.Drawing.Size(262, 22)
        Me.MenuPreviewOpen.Text = "プレビューを見ながら開く(&V)..."
        '
        'MenuAppend
        '
        Me.MenuAppend.Name = "MenuAppend"
        Me.MenuAppend.Size = New System.Drawing.Size(262, 22)
        Me.MenuAppend.Text = "ファイルを追加して読み込む(&D)..."
        '
        'MenuSave
        '
        Me.MenuSave.Image = CType(resources.GetObject("MenuSave.Image"), System.Drawing.Image)
        Me.MenuSave.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuSave.Name = "MenuSave"
        Me.MenuSave.ShortcutKeyDisplayString = "Ctrl+S"
        Me.MenuSave.Size = New System.Drawing.Size(262, 22)
        Me.MenuSave.Text = "上書き保存(&S)"
        '
        'MenuSaveAs
        '
        Me.MenuSaveAs.Name = "MenuSaveAs"
        Me.MenuSaveAs.ShortcutKeyDisplayString = "Ctrl+Shift+S"
        Me.MenuSaveAs.Size = New System.Drawing.Size(262, 22)
        Me.MenuSaveAs.Text = "名前を付けて保存(&A)..."
        '
        'MenuCombineFiles
        '
        Me.MenuCombineFiles.Name = "MenuCombineFiles"
        Me.MenuCombineFiles.Size = New System.Drawing.Size(262, 22)
        Me.MenuCombineFiles.Text = "ファイルの合成(&C)..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(259, 6)
        '
        'MenuSaveMetafile
        '
        Me.MenuSaveMetafile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSaveMetafile_Canvas, Me.MenuSaveMetafile_Objects, Me.MenuSaveMetafile_Rectarea, Me.ToolStripSeparator117, Me.MenuSaveMetafile_Pages, Me.MenuSaveMetafile_PowerPoint})
        Me.MenuSaveMetafile.Name = "MenuSaveMetafile"
        Me.MenuSaveMetafile.Size = New System.Drawing.Size(262, 22)
        Me.MenuSaveMetafile.Text = "メタファイルに保存(&M)"
        '
        'MenuSaveMetafile_Canvas
        '
        Me.MenuSaveMetafile_Canvas.Name = "MenuSaveMetafile_Canvas"
        Me.MenuSaveMetafile_Canvas.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveMetafile_Canvas.Text = "キャンバス全体を(&C)..."
        '
        'MenuSaveMetafile_Objects
        '
        Me.MenuSaveMetafile_Objects.Name = "MenuSaveMetafile_Objects"
        Me.MenuSaveMetafile_Objects.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveMetafile_Objects.Text = "選択オブジェクトを(&O)..."
        '
        'MenuSaveMetafile_Rectarea
        '
        Me.MenuSaveMetafile_Rectarea.Name = "MenuSaveMetafile_Rectarea"
        Me.MenuSaveMetafile_Rectarea.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveMetafile_Rectarea.Text = "指定領域内を(&R)..."
        '
        'ToolStripSeparator117
        '
        Me.ToolStripSeparator117.Name = "ToolStripSeparator117"
        Me.ToolStripSeparator117.Size = New System.Drawing.Size(223, 6)
        '
        'MenuSaveMetafile_Pages
        '
        Me.MenuSaveMetafile_Pages.Name = "MenuSaveMetafile_Pages"
        Me.MenuSaveMetafile_Pages.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveMetafile_Pages.Text = "全ページを(&A)..."
        '
        'MenuSaveMetafile_PowerPoint
        '
        Me.MenuSaveMetafile_PowerPoint.Name = "MenuSaveMetafile_PowerPoint"
        Me.MenuSaveMetafile_PowerPoint.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveMetafile_PowerPoint.Text = "PowerPointのスライドサイズで(&P)..."
        '
        'MenuSaveBitmap
        '
        Me.MenuSaveBitmap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSaveBitmap_Canvas, Me.MenuSaveBitmap_Objects, Me.MenuSaveBitmap_Rectarea, Me.ToolStripSeparator118, Me.MenuSaveBitmap_Pages, Me.MenuSaveBitmap_PowerPoint})
        Me.MenuSaveBitmap.Name = "MenuSaveBitmap"
        Me.MenuSaveBitmap.Size = New System.Drawing.Size(262, 22)
        Me.MenuSaveBitmap.Text = "ビットマップに保存(&B)"
        '
        'MenuSaveBitmap_Canvas
        '
        Me.MenuSaveBitmap_Canvas.Name = "MenuSaveBitmap_Canvas"
        Me.MenuSaveBitmap_Canvas.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveBitmap_Canvas.Text = "キャンバス全体を(&C)..."
        '
        'MenuSaveBitmap_Objects
        '
        Me.MenuSaveBitmap_Objects.Name = "MenuSaveBitmap_Objects"
        Me.MenuSaveBitmap_Objects.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveBitmap_Objects.Text = "選択オブジェクトを(&O)..."
        '
        'MenuSaveBitmap_Rectarea
        '
        Me.MenuSaveBitmap_Rectarea.Name = "MenuSaveBitmap_Rectarea"
        Me.MenuSaveBitmap_Rectarea.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveBitmap_Rectarea.Text = "指定領域内を(&R)..."
        '
        'ToolStripSeparator118
        '
        Me.ToolStripSeparator118.Name = "ToolStripSeparator118"
        Me.ToolStripSeparator118.Size = New System.Drawing.Size(223, 6)
        '
        'MenuSaveBitmap_Pages
        '
        Me.MenuSaveBitmap_Pages.Name = "MenuSaveBitmap_Pages"
        Me.MenuSaveBitmap_Pages.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveBitmap_Pages.Text = "全ページを(&A)..."
        '
        'MenuSaveBitmap_PowerPoint
        '
        Me.MenuSaveBitmap_PowerPoint.Name = "MenuSaveBitmap_PowerPoint"
        Me.MenuSaveBitmap_PowerPoint.Size = New System.Drawing.Size(226, 22)
        Me.MenuSaveBitmap_PowerPoint.Text = "PowerPointのスライドサイズで(&P)..."
        '
        'MenuSaveEPS
        '
        Me.MenuSaveEPS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSaveEPS_Canvas, Me.MenuSaveEPS_Objects, Me.MenuSaveEPS_Rectarea, Me.ToolStripSeparator47, Me.MenuSaveEPS_FontSet})
        Me.MenuSaveEPS.Name = "MenuSaveEPS"
        Me.MenuSaveEPS.Size = New System.Drawing.Size(262, 22)
        Me.MenuSaveEPS.Text = "EPSファイルに保存(&E)"
        '
        'MenuSaveEPS_Canvas
        '
        Me.MenuSaveEPS_Canvas.Name = "MenuSaveEPS_Canvas"
        Me.MenuSaveEPS_Canvas.Size = New System.Drawing.Size(196, 22)
        Me.MenuSaveEPS_Canvas.Text = "キャンバス全体を(&C)..."
        '
        'MenuSaveEPS_Objects
        '
        Me.MenuSaveEPS_Objects.Name = "MenuSaveEPS_Objects"
        Me.MenuSaveEPS_Objects.Size = New System.Drawing.Size(196, 22)
        Me.MenuSaveEPS_Objects.Text = "選択オブジェクトを(&O)..."
        '
        'MenuSaveEPS_Rectarea
        '
        Me.MenuSaveEPS_Rectarea.Name = "MenuSaveEPS_Rectarea"
        Me.MenuSaveEPS_Rectarea.Size = New System.Drawing.Size(196, 22)
        Me.MenuSaveEPS_Rectarea.Text = "指定領域内を(&R)..."
        '
        'ToolStripSeparator47
        '
        Me.ToolStripSeparator47.Name = "ToolStripSeparator47"
        Me.ToolStripSeparator47.Size = New System.Drawing.Size(193, 6)
        '
        'MenuSaveEPS_FontSet
        '
        Me.MenuSaveEPS_FontSet.Name = "MenuSaveEPS_FontSet"
        Me.MenuSaveEPS_FontSet.Size = New System.Drawing.Size(196, 22)
        Me.MenuSaveEPS_FontSet.Text = "フォントセットの設定(&F)..."
        '
        'MenuBkgPicture
        '
        Me.MenuBkgPicture.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuBkgPicture_Load, Me.MenuBkgPicture_Paste, Me.MenuBkgPicture_PosSize, Me.MenuBkgPicture_Clear, Me.MenuBkgPicture_Invisible})
        Me.MenuBkgPicture.Name = "MenuBkgPicture"
        Me.MenuBkgPicture.Size = New System.Drawing.Size(262, 22)
        Me.MenuBkgPicture.Text = "背景ピクチャー(&K)"
        '
        'MenuBkgPicture_Load
        '
        Me.MenuBkgPicture_Load.Name = "MenuBkgPicture_Load"
        Me.MenuBkgPicture_Load.Size = New System.Drawing.Size(160, 22)
        Me.MenuBkgPicture_Load.Text = "読み込み(&L)..."
        '
        'MenuBkgPicture_Paste
        '
        Me.MenuBkgPicture_Paste.Name = "MenuBkgPicture_Paste"
        Me.MenuBkgPicture_Paste.Size = New System.Drawing.Size(160, 22)
        Me.MenuBkgPicture_Paste.Text = "貼り付け(&P)"
        '
        'MenuBkgPicture_PosSize
        '
        Me.MenuBkgPicture_PosSize.Name = "MenuBkgPicture_PosSize"
        Me.MenuBkgPicture_PosSize.Size = New System.Drawing.Size(160, 22)
        Me.MenuBkgPicture_PosSize.Text = "位置とサイズ(&S)..."
        '
        'MenuBkgPicture_Clear
        '
        Me.MenuBkgPicture_Clear.Name = "MenuBkgPicture_Clear"
        Me.MenuBkgPicture_Clear.Size = New System.Drawing.Size(160, 22)
        Me.MenuBkgPicture_Clear.Text = "クリア(&C)"
        '
        'MenuBkgPicture_Invisible
        '
        Me.MenuBkgPicture_Invisible.Name = "MenuBkgPicture_Invisible"
        Me.MenuBkgPicture_Invisible.Size = New System.Drawing.Size(160, 22)
        Me.MenuBkgPicture_Invisible.Text = "非表示(&V)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(259, 6)
        '
        'MenuLoadMetafile
        '
        Me.MenuLoadMetafile.Name = "MenuLoadMetafile"
        Me.MenuLoadMetafile.Size = New System.Drawing.Size(262, 22)
        Me.MenuLoadMetafile.Text = "メタファイルの読み込み(&I)..."
        '
        'MenuLoadDXF
        '
        Me.MenuLoadDXF.Name = "MenuLoadDXF"
        Me.MenuLoadDXF.Size = New System.Drawing.Size(262, 22)
        Me.MenuLoadDXF.Text = "DXFファイルの読み込み(&J)..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(259, 6)
        '
        'MenuPrint
        '
        Me.MenuPrint.Image = CType(resources.GetObject("MenuPrint.Image"), System.Drawing.Image)
        Me.MenuPrint.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPrint.Name = "MenuPrint"
        Me.MenuPrint.Size = New System.Drawing.Size(262, 22)
        Me.MenuPrint.Text = "印刷(&P)..."
        '
        'MenuDeviceAndPrinter
        '
        Me.MenuDeviceAndPrinter.Name = "MenuDeviceAndPrinter"
        Me.MenuDeviceAndPrinter.Size = New System.Drawing.Size(262, 22)
        Me.MenuDeviceAndPrinter.Text = "デバイスとプリンター(&W)..."
        '
        'MenuHeader
        '
        Me.MenuHeader.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEditHeader})
        Me.MenuHeader.Name = "MenuHeader"
        Me.MenuHeader.Size = New System.Drawing.Size(262, 22)
        Me.MenuHeader.Text = "ヘッダー／フッター(&H)"
        '
        'MenuEditHeader
        '
        Me.MenuEditHeader.Name = "MenuEditHeader"
        Me.MenuEditHeader.Size = New System.Drawing.Size(152, 22)
        Me.MenuEditHeader.Text = "新規追加(&N)..."
        '
        'ToolStripSeparator115
        '
        Me.ToolStripSeparator115.Name = "ToolStripSeparator115"
        Me.ToolStripSeparator115.Size = New System.Drawing.Size(259, 6)
        '
        'MenuProperty
        '
        Me.MenuProperty.Name = "MenuProperty"
        Me.MenuProperty.Size = New System.Drawing.Size(262, 22)
        Me.MenuProperty.Text = "プロパティ(&R)..."
        '
        'MenuFileBar
        '
        Me.MenuFileBar.Name = "MenuFileBar"
        Me.MenuFileBar.Size = New System.Drawing.Size(259, 6)
        Me.MenuFileBar.Visible = False
        '
        'MenuFileList_1
        '
        Me.MenuFileList_1.Name = "MenuFileList_1"
        Me.MenuFileList_1.Size = New System.Drawing.Size(262, 22)
        Me.MenuFileList_1.Visible = False
        '
        'MenuFileList_2
        '
        Me.MenuFileList_2.Name = "MenuFileList_2"
        Me.MenuFileList_2.Size = New System.Drawing.Size(262, 22)
        Me.MenuFileList_2.Visible = False
        '
        'MenuFileList_3
        '
        Me.MenuFileList_3.Name = "MenuFileList_3"
        Me.MenuFileList_3.Size = New System.Drawing.Size(262, 22)
        Me.MenuFileList_3.Visible = False
        '
        'MenuFileList_4
        '
        Me.MenuFileList_4.Name = "MenuFileList_4"
        Me.MenuFileList_4.Size = New System.Drawing.Size(262, 22)
        Me.MenuFileList_4.Visible = False
        '
        'MenuFileList_5
        '
        Me.MenuFileList_5.Name = "MenuFileList_5"
        Me.MenuFileList_5.Size = New System.Drawing.Size(262, 22)
        Me.MenuFileList_5.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(259, 6)
        '
        'MenuExit
        '
        Me.MenuExit.Name = "MenuExit"
        Me.MenuExit.Size = New System.Drawing.Size(262, 22)
        Me.MenuExit.Text = "終了(&X)"
        '
        'MenuPage
        '
        Me.MenuPage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTopPage, Me.MenuPrevPage, Me.MenuNextPage, Me.MenuLastPage, Me.ToolStripSeparator5, Me.MenuNewPage, Me.MenuAddPageCopy, Me.MenuDeletePage, Me.MenuMovePage, Me.ToolStripSeparator66, Me.MenuCopyPage, Me.MenuPastePage, Me.ToolStripSeparator6, Me.MenuMultiPageEdit, Me.MenuCombinePages, Me.MenuMultiCopy, Me.ToolStripSeparator7, Me.MenuPageListClear, Me.MenuPageListAdd, Me.MenuPageListDelete, Me.ToolStripSeparator136, Me.MenuPageBkgColor, Me.MenuPageName, Me.MenuPagePrintable, Me.MenuPageMaster, Me.ToolStripSeparator8, Me.MenuThumbnail, Me.MenuPageView})
        Me.MenuPage.Name = "MenuPage"
        Me.MenuPage.Size = New System.Drawing.Size(61, 19)
        Me.MenuPage.Text = "ページ(&P)"
        '
        'MenuTopPage
        '
        Me.MenuTopPage.Image = My.Resources.Resources.TBR_TOP
        Me.MenuTopPage.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuTopPage.Name = "MenuTopPage"
        Me.MenuTopPage.ShortcutKeyDisplayString = "Home"
        Me.MenuTopPage.Size = New System.Drawing.Size(253, 22)
        Me.MenuTopPage.Text = "先頭ページ(&T)"
        '
        'MenuPrevPage
        '
        Me.MenuPrevPage.Image = My.Resources.Resources.TBR_PREV
        Me.MenuPrevPage.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuPrevPage.Name = "MenuPrevPage"
        Me.MenuPrevPage.ShortcutKeyDisplayString = "PageUp"
        Me.MenuPrevPage.Size = New System.Drawing.Size(253, 22)
        Me.MenuPrevPage.Text = "前ページ(&P)"
        '
        'MenuNextPage
        '
        Me.MenuNextPage.Image = My.Resources.Resources.TBR_NEXT
        Me.MenuNextPage.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuNextPage.Name = "MenuNextPage"
        Me.MenuNextPage.ShortcutKeyDisplayString = "PageDown"
        Me.MenuNextPage.Size = New System.Drawing.Size(253, 22)
        Me.MenuNextPage.Text = "次ページ(&N)"
        '
        'MenuLastPage
        '
        Me.MenuLastPage.Image = My.Resources.Resources.TBR_LAST
        Me.MenuLastPage.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuLastPage.Name = "MenuLastPage"
        Me.MenuLastPage.ShortcutKeyDisplayString = "End"
        Me.MenuLastPage.Size = New System.Drawing.Size(253, 22)
        Me.MenuLastPage.Text = "最終ページ(&L)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(250, 6)
        '
        'MenuNewPage
        '
        Me.MenuNewPage.Image = CType(resources.GetObject("MenuNewPage.Image"), System.Drawing.Image)
        Me.MenuNewPage.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuNewPage.Name = "MenuNewPage"
        Me.MenuNewPage.Size = New System.Drawing.Size(253, 22)
        Me.MenuNewPage.Text = "新しいページを追加(&A)"
        '
        'MenuAddPageCopy
        '
        Me.MenuAddPageCopy.Image = CType(resources.GetObject("MenuAddPageCopy.Image"), System.Drawing.Image)
        Me.MenuAddPageCopy.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuAddPageCopy.Name = "MenuAddPageCopy"
        Me.MenuAddPageCopy.Size = New System.Drawing.Size(253, 22)
        Me.MenuAddPageCopy.Text = "このページのコピーを追加(&C)"
        Me.MenuAddPageCopy.ToolTipText = "このページのコピーを新しいページとして追加します。"
        '
        'MenuDeletePage
        '
        Me.MenuDeletePage.Image = CType(resources.GetObject("MenuDeletePage.Image"), System.Drawing.Image)
        Me.MenuDeletePage.ImageTransparentColor = System.Drawing.Color.Lime
        Me.MenuDeletePage.Name = "MenuDeletePage"
        Me.MenuDeletePage.Size = New System.Drawing.Size(253, 22)
        Me.MenuDeletePage.Text = "このページを削除(&D)"
        '
        'MenuMovePage
        '
        Me.MenuMovePage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuMovePage_Top, Me.MenuMovePage_Prev, Me.MenuMovePage_Next, Me.MenuMovePage_Last, Me.MenuMovePage_Separator, Me.MenuMovePage_To})
        Me.MenuMovePage.Name = "MenuMovePage"
        Me.MenuMovePage.Size = New System.Drawing.Size(253, 22)
        Me.MenuMovePage.Text = "このページを移動(&M)"
        '
        'MenuMovePage_Top
        '
        Me.MenuMovePage_Top.Name = "MenuMovePage_Top"
        Me.MenuMovePage_Top.Size = New System.Drawing.Size(180, 22)
        Me.MenuMovePage_Top.Text = "先頭に移動(&T)"
        '
        'MenuMovePage_Prev
        '
        Me.MenuMovePage_Prev.Name = "MenuMovePage_Prev"
        Me.MenuMovePage_Prev.Size = New System.Drawing.Size(180, 22)
        Me.MenuMovePage_Prev.Text = "1つ前に移動(&P)"
        '
        'MenuMovePage_Next
        '
        Me.MenuMovePage_Next.Name = "MenuMovePage_Next"
        Me.MenuMovePage_Next.Size = New System.Drawing.Size(180, 22)
        Me.MenuMovePage_Next.Text = "1つ次に移動(&N)"
        '
        'MenuMovePage_Last
        '
        Me.MenuMovePage_Last.Name = "MenuMovePage_Last"
        Me.MenuMovePage_Last.Size = New System.Drawing.Size(180, 22)
        Me.MenuMovePage_Last.Text = "末尾に移動(&L)"
        '
        'MenuMovePage_Separator
        '
        Me.MenuMovePage_Separator.Name = "MenuMovePage_Separator"
        Me.MenuMovePage_Separator.Size = New System.Drawing.Size(177, 6)
        '
        'MenuMovePage_To
        '
        Me.MenuMovePage_To.Name = "MenuMovePage_To"
        Me.MenuMovePage_To.Size = New System.Drawing.Size(180, 22)
        Me.MenuMovePage_To.Text = "指定した位置に移動(&S)..."
        '
        'ToolStripSeparator66
        '
        Me.ToolStripSeparator66.Name = "ToolStripSeparator66"
        Me.ToolStripSeparator66.Size = New System.Drawing.Size(250, 6)
        '
        'MenuCopyPage
        '
        Me.MenuCopyPage.Name = "MenuCopyPage"
        Me.MenuCopyPage.Size = New System.Drawing.Size(253, 22)
        Me.MenuCopyPage.Text = "このページをコピー(&Y)"
        Me.MenuCopyPage.ToolTipText = "このページをクリップボードにコピーします。"
        '
        'MenuPastePage
        '
        Me.MenuPastePage.Name = "MenuPastePage"
        Me.MenuPastePage.Size = New System.Drawing.Size(253, 22)
        Me.MenuPastePage.Text = "ページを貼り付け(&E)"
        Me.MenuPastePage.ToolTipText = "クリップボードからページを貼り付けます。"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(250, 6)
        '
        'MenuMultiPageEdit
        '
        Me.MenuMultiPageEdit.Name = "MenuMultiPageEdit"
        Me.MenuMultiPageEdit.Size = New System.Drawing.Size(253, 22)
        Me.MenuMultiPageEdit.Text = "複数ページの編集(&U)..."
        '
        'MenuCombinePages
        '
        Me.MenuCombinePages.Name = "MenuCombinePages"
        Me.MenuCombinePages.Size = New System.Drawing.Size(253, 22)
        Me.MenuCombinePages.Text = "ページの合成(&G)..."
        '
        'MenuMultiCopy
        '
        Me.MenuMultiCopy.Name = "MenuMultiCopy"
        Me.MenuMultiCopy.Size = New System.Drawing.Size(253, 22)
        Me.MenuMultiCopy.Text = "複数ページから同じオブジェクトをコピー(&O)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(250, 6)
        '
        'MenuPageListClear
        '
        Me.MenuPageListClear.Name = "MenuPageListClear"
        Me.MenuPageListClear.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageListClear.Text = "ページリストをクリア(&I)"
        '
        'MenuPageListAdd
        '
        Me.MenuPageListAdd.Name = "MenuPageListAdd"
        Me.MenuPageListAdd.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageListAdd.Text = "このページをリストに追加(&J)"
        '
        'MenuPageListDelete
        '
        Me.MenuPageListDelete.Name = "MenuPageListDelete"
        Me.MenuPageListDelete.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageListDelete.Text = "このページをリストから削除(&K)"
        '
        'ToolStripSeparator136
        '
        Me.ToolStripSeparator136.Name = "ToolStripSeparator136"
        Me.ToolStripSeparator136.Size = New System.Drawing.Size(250, 6)
        '
        'MenuPageBkgColor
        '
        Me.MenuPageBkgColor.Name = "MenuPageBkgColor"
        Me.MenuPageBkgColor.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageBkgColor.Text = "背景色の設定(&B)..."
        '
        'MenuPageName
        '
        Me.MenuPageName.Name = "MenuPageName"
        Me.MenuPageName.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageName.Text = "ページ名の設定(&H)..."
        '
        'MenuPagePrintable
        '
        Me.MenuPagePrintable.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuThisPagePrintable, Me.ToolStripSeparator110, Me.MenuAllPagePrintable})
        Me.MenuPagePrintable.Name = "MenuPagePrintable"
        Me.MenuPagePrintable.Size = New System.Drawing.Size(253, 22)
        Me.MenuPagePrintable.Text = "印刷設定(&R)"
        '
        'MenuThisPagePrintable
        '
        Me.MenuThisPagePrintable.Name = "MenuThisPagePrintable"
        Me.MenuThisPagePrintable.Size = New System.Drawing.Size(262, 22)
        Me.MenuThisPagePrintable.Text = "このページを印刷可能とする(&P)"
        '
        'ToolStripSeparator110
        '
        Me.ToolStripSeparator110.Name = "ToolStripSeparator110"
        Me.ToolStripSeparator110.Size = New System.Drawing.Size(259, 6)
        '
        'MenuAllPagePrintable
        '
        Me.MenuAllPagePrintable.Name = "MenuAllPagePrintable"
        Me.MenuAllPagePrintable.Size = New System.Drawing.Size(262, 22)
        Me.MenuAllPagePrintable.Text = "すべてのページを印刷可能とする(&A)..."
        '
        'MenuPageMaster
        '
        Me.MenuPageMaster.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuThisPageMaster, Me.ToolStripSeparator139, Me.MenuGotoMaster})
        Me.MenuPageMaster.Name = "MenuPageMaster"
        Me.MenuPageMaster.Size = New System.Drawing.Size(253, 22)
        Me.MenuPageMaster.Text = "マスター設定(&S)"
        '
        'MenuThisPageMaster
        '
        Me.MenuThisPageMaster.Name = "MenuThisPageMaster"
        Me.MenuThisPageMaster.Size = New System.Drawing.Size(236, 22)
        Me.MenuThisPageMaster.Text = "このページをマスターページにする(&M)"
        '
        'ToolStripSeparator139
        '
        Me.ToolStripSeparator139.Name = "ToolStripSeparator139"
        Me.ToolStripSeparator139.Size = New System.Drawing.Size(233, 6)
        '
        'MenuGotoMaster
        '
        Me.MenuGotoMaster.Name = "MenuGotoMaster"
        Me.MenuGotoMaster.Size = New System.Drawing.Size(236, 22)
        Me.MenuGotoMaster.Text = "マスターページを表示(&G)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(250, 6)
        '
        'MenuThumbnail
        '
        Me.MenuThumbnail.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUpdateThumbnail, Me.ToolStripSeparator93, Me.MenuThumbnails_0, Me.MenuThumbnails_1, Me.MenuThumbnails_2, Me.MenuThumbnails_3, Me.ToolStripSeparator94, Me.MenuThumbCols_0, Me.MenuThumbCols_1, Me.MenuThumbCols_2, Me.MenuThumbCols_3})
        Me.MenuThumbnail.Name = "MenuThumbnail"
        Me.MenuThumbnail.Size = New System.Drawing.Size(253, 22)
        Me.MenuThumbnail.Text = "サムネイル(&V)"
        '
        'MenuUpdateThumbnail
        '
        Me.MenuUpdateThumbnail.Name = "MenuUpdateThumbnail"
        Me.MenuUpdateThumbnail.Size = New System.Drawing.Size(137, 22)
        Me.MenuUpdateThumbnail.Text = "サムネイルの更新(&U)"
        '
        'ToolStripSeparator93
        '
        Me.ToolStripSeparator93.Name = "ToolStripSeparator93"
        Me.ToolStripSeparator93.Size = New System.Drawing.Size(134, 6)
        '
        'MenuThumbnails_0
        '
        Me.MenuThumbnails_0.Name = "MenuThumbnails_0"
        Me.MenuThumbnails_0.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbnails_0.Text = "表示しない(&I)"
        '
        'MenuThumbnails_1
        '
        Me.MenuThumbnails_1.Name = "MenuThumbnails_1"
        Me.MenuThumbnails_1.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbnails_1.Text = "小(&S)"
        '
        'MenuThumbnails_2
        '
        Me.MenuThumbnails_2.Name = "MenuThumbnails_2"
        Me.MenuThumbnails_2.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbnails_2.Text = "中(&M)"
        '
        'MenuThumbnails_3
        '
        Me.MenuThumbnails_3.Name = "MenuThumbnails_3"
        Me.MenuThumbnails_3.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbnails_3.Text = "大(&L)"
        '
        'ToolStripSeparator94
        '
        Me.ToolStripSeparator94.Name = "ToolStripSeparator94"
        Me.ToolStripSeparator94.Size = New System.Drawing.Size(134, 6)
        '
        'MenuThumbCols_0
        '
        Me.MenuThumbCols_0.Name = "MenuThumbCols_0"
        Me.MenuThumbCols_0.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbCols_0.Text = "&1列"
        '
        'MenuThumbCols_1
        '
        Me.MenuThumbCols_1.Name = "MenuThumbCols_1"
        Me.MenuThumbCols_1.Size = New System.Drawing.Size(137, 22)
        Me.MenuThumbCols_1.Text = "&2列"
        '
        'MenuThumbCols_2
        '
    End Sub

End Class
