' Gathers the program-wide shared state and native bindings used by the rest of the application,
' as one part of a partial module. It holds math and shape-name constants, Public settings fields,
' and Declare and DllImport signatures for Win32 drawing, window, memory, clipboard, shell and
' touch APIs, plus an external expression evaluator. Other code reads and writes these fields
' directly, so they are mutable state shared by all callers for the life of the process. Window
' and GDI handles are typed as 32-bit Integer throughout, and every Declare and DllImport
' signature here matches that width. Option Strict Off permits late-bound members such as the
' Object-typed slide field, and lets the untyped constants take the type of their literal.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text

Partial Module modMain

#Region "本体のグローバル変数定義"
#Region "定数定義"

   ''' <summary>
   ''' Stored to 15 significant digits, so it can differ from Math.Sqrt(3) in the last bits of a
   ''' Double; results that mix the two may not compare exactly equal.
   ''' </summary>
   Public Const C_SQR3 = 1.73205080756888       '√3 = 1.7320508075688772935274463415059
   Public Const C_SQR2 = 1.4142135623731        '√2 = 1.4142135623730950488016887242097
   ''' <summary>
   ''' Equal to Math.PI / 2 at full Double precision, so C_05PI * 2 reproduces Math.PI.
   ''' </summary>
   Public Const C_05PI = 1.5707963267948966     '0.5π   = 1.5707963267948966192313216916398
   ''' <summary>
   ''' Equal to 2 * Math.PI; one full turn in radians, useful for wrapping angles into the range 0
   ''' to C_PI2.
   ''' </summary>
   Public Const C_PI2 = 6.283185307179586      'PI * 2 = 6.283185307179586476925286766559
   ''' <summary>
   ''' The value is pi / 180. For example, 90 * C_DEG2RAD = 1.5707963267948966, which is the same as
   ''' C_05PI.
   ''' </summary>
   Public Const C_DEG2RAD = 0.017453292519943295        '角度 * C_DEG2RAD → ラジアン単位
   ''' <summary>
   ''' The value is 180 / pi, the inverse of C_DEG2RAD, so multiplying an angle by one and then the
   ''' other returns the original value up to rounding.
   ''' </summary>
   Public Const C_RAD2DEG = 57.29577951308232           'ラジアン単位 * C_RAD2DEG →角度
   ''' <summary>
   ''' Divides a natural log to give a base-10 log: Log(1000) = 6.907755 and 6.907755 / 2.302585 =
   ''' 3.
   ''' </summary>
   Public Const C_LOG10 = 2.30258509299405      '10の自然対数 log(10) = 2.30258509299405
   ''' <summary>
   ''' The value is the fraction of the radius at which the two control points sit along the
   ''' tangents. For a radius of 100, each control point lies 55.23 units from its arc endpoint,
   ''' which keeps the curve close to a true quarter circle.
   ''' </summary>
   Public Const C_KAPPA = 0.5522847498          '1/4円をベジェ曲線で描画する時の制御点位置
   ''' <summary>
   ''' Multiplying by this maps an 8-bit channel value from 0..255 onto 0..1. For example, 128 *
   ''' C_INV255 is about 0.50196, and this avoids a division for every channel.
   ''' </summary>
   Public Const C_INV255 = 0.00392156862745098  '1/255 = 0.0039215686274509803921568627451
   Public Const C_INSERTLIMIT = 1E-04

   Public Const C_NMAXSER As Integer = 100  '1連の関数プロットの最大数

   ''' <summary>
   ''' Equals 99. VB array declarations take the upper index, so Dim a(C_UMAXSER) gives exactly
   ''' C_NMAXSER slots, numbered 0 to 99.
   ''' </summary>
   Public Const C_UMAXSER As Integer = C_NMAXSER - 1  '1連の関数プロットの最大数-1

#End Region
#End Region
#Region "本体で使用される全てのグローバル変数宣言"

   Public pubDebugOn As Boolean

   Public pubRenderScaling As Single             '座標値⇔画面単位の換算係数
   Public pubRenderMetafile As Boolean
   Public pubRenderTarget As RenderTarget        '再生・描画先
   Public pubNoClipping As Boolean               'Extract中クリップせず
   Public pubPrintEscaped As Integer             '&, $, %, _, #の印刷用エスケープを実行する
   Public pubPrintAdobe As Integer
   Public pubBunpuSizing As Boolean
   Public pubSetUndoConvertData As Boolean
   Public pubSheetTopMost As Boolean
   Public StatRange As String
   Public sCmdPlot As String
   Public pubSGFilter As String                  'Savgolフィルターのタイプ。
   Public pubBWFilter As String                  'バタワースフィルターのタイプ。
   Public pubCellsHilight As Boolean
   Public pubLinkedCellsHilight As Boolean
   Public pubCopySource As String
   Public pubCopySourcePending As Boolean
   ''' <summary>
   ''' A reference-type field that holds Nothing until some code creates the list, so it must be
   ''' assigned before Add or Count is used.
   ''' </summary>
   Public pubRange As List(Of String)
   Public pubNumResampling As Integer            '指定データ数へのリサンプリング点数
   ''' <summary>
   ''' An odd count lets the window be centered on one point with equal neighbours on each side. For
   ''' example, 5 takes the point itself plus 2 points before it and 2 after it.
   ''' </summary>
   Public pubNumSmoothing As Integer             'スムージングの処理点数(必ず奇数)
   Public pubCondStyle As String
   Public bCopyFaceText As Boolean
   Public sCopyFaceText As String
   Public sTFFitRecall As String
   Public pubReturnInvalid As Boolean
   Public pubSepEquParam As Boolean
   ''' <summary>
   ''' Both paste-origin coordinates are kept as strings, not numbers, so any arithmetic on them
   ''' needs a conversion first.
   ''' </summary>
   Public pubPasteFromCol As String              '貼付け元セルの開始座標(列)
   Public pubPasteFromRow As String              '貼付け元セルの開始座標(行)
   Public pubDelThousands As Boolean
   Public pubVStrips As Boolean
   ''' <summary>
   ''' The three base-time backups are held as strings, so an empty or non-numeric value survives
   ''' here unchanged until it is converted.
   ''' </summary>
   Public pubStackPlot_t0 As String              'StackPlot基準時間のバックアップ
   Public pubCirclePlot_t0 As String             'CirclePlot基準時間のバックアップ
   Public pubCircle2Plot_t0 As String            'Circle2Plot基準時間のバックアップ
   ''' <summary>
   ''' A GDI+ object that starts as Nothing and owns unmanaged resources once it is created.
   ''' </summary>
   Public pubBitmap1x1 As Bitmap
   Public pub_chkXYStatus As Boolean
   Public FindPropCollection As MfPageObj

#End Region

   ''' <summary>
   ''' Holds a reference to whichever TextBox opened the popup menu, so the menu handlers can act on
   ''' that control; it stays set until it is overwritten.
   ''' </summary>
   Public txtPopupTarget As TextBox   'ポップアップしたメニューがコントロールをターゲットできるように

   ''' <summary>
   ''' Matches the Win32 R2_COPYPEN raster-operation code, in which the pen color replaces the
   ''' destination pixel.
   ''' </summary>
   Public Const vbCopyPen As Integer = 13

   ''' <summary>
   ''' The button constants are distinct bits, so several can be combined with Or and tested with
   ''' And. For example, left and right pressed together give &amp;H3, and (state And vbRightButton)
   ''' &lt;&gt; 0 detects the right button.
   ''' </summary>
   Public Const vbLeftButton As Integer = &H1    'Left mouse button is pressed.
   Public Const vbRightButton As Integer = &H2   'Right mouse button is pressed.
   Public Const vbMiddleButton As Integer = &H4  'Middle mouse button is pressed.

   ''' <summary>
   ''' The key masks are bits in the same way: Shift plus Ctrl gives 3, and Alt adds 4.
   ''' </summary>
   Public Const vbShiftMask As Integer = &H1
   Public Const vbCtrlMask As Integer = &H2
   Public Const vbAltMask As Integer = &H4

   ''' <summary>
   ''' IMAGE_BITMAP selects the bitmap image type and LR_COPYFROMSOURCE is a flag for the CopyImage
   ''' declaration further down.
   ''' </summary>
   Public Const IMAGE_BITMAP As Integer = 0
   Public Const LR_COPYFROMSOURCE As Integer = &H4000

   ''' <summary>
   ''' SB_HORZ and SB_VERT choose which scroll bar GetScrollInfo and SetScrollInfo address.
   ''' </summary>
   Public Const SB_HORZ As Short = 0
   Public Const SB_VERT As Short = 1
   ''' <summary>
   ''' The SIF values are bits for the fMask field of SCROLLINFO and are combined with Or. For
   ''' example, SIF_RANGE Or SIF_PAGE Or SIF_POS = 7 and adding SIF_TRACKPOS gives 23; the Short and
   ''' Integer types widen together in that expression.
   ''' </summary>
   Public Const SIF_RANGE As Short = 1
   Public Const SIF_PAGE As Short = 2
   Public Const SIF_POS As Short = 4
   Public Const SIF_DISABLENOSCROLL As Short = 8
   Public Const SIF_TRACKPOS As Integer = 16

   ''' <summary>
   ''' These are consecutive request codes from 0 to 8, not bits, so they are compared as whole
   ''' values and never combined.
   ''' </summary>
   Public Const SB_DEC As Short = 0
   Public Const SB_INC As Short = 1
   Public Const SB_PAGEDEC As Short = 2
   Public Const SB_PAGEINC As Short = 3
   Public Const SB_THUMBPOSITION As Short = 4
   Public Const SB_THUMBTRACK As Short = 5
   Public Const SB_MINIMUM As Short = 6
   Public Const SB_MAXIMUM As Short = 7
   Public Const SB_ENDSCROLL As Short = 8

   ''' <summary>
   ''' These are system-metric indices for scroll-bar thickness and arrow sizes, not sizes
   ''' themselves.
   ''' </summary>
   Public Const SM_CXVSCROLL As Short = 2
   Public Const SM_CYHSCROLL As Short = 3
   Public Const SM_CYVSCROLL As Short = 20
   Public Const SM_CXHSCROLL As Short = 21

   ''' <summary>
   ''' Passed as the show command to ShowWindow or ShellExecute to display a window at its normal
   ''' size and position.
   ''' </summary>
   Public Const SW_SHOWNORMAL As Integer = 1

   ''' <summary>
   ''' A window handle stored as a 32-bit Integer, to match the Declare signatures in this module.
   ''' </summary>
   Private hWndNotepadEdit As Integer

   ''' <summary>
   ''' Setting the layered style means reading GWL_EXSTYLE with GetWindowLongA, adding WS_EX_LAYERED
   ''' with Or, and writing it back with SetWindowLongA. SetLayeredWindowAttributes only takes
   ''' effect after that. LWA_ALPHA then uses bAlpha from 0 (invisible) to 255 (opaque), and
   ''' LWA_COLORKEY makes crKey pixels transparent.
   ''' </summary>
   Public Const GWL_EXSTYLE As Short = -20
   Public Const WS_EX_LAYERED As Integer = &H80000   '透過ON
   Public Const LWA_COLORKEY As Short = 1
   Public Const LWA_ALPHA As Short = 2

   ''' <summary>
   ''' An extended window style bit that is added with Or to the GWL_EXSTYLE value, in the same way
   ''' as WS_EX_LAYERED.
   ''' </summary>
   Private Const WS_EX_TRANSPARENT As Integer = &H20 'Window Styles

   Public pubEvalVersion As Double

   ''' <summary>
   ''' These are command codes for the GetWindow declaration: the owner, the first window at the
   ''' same level, the next one, and the first child.
   ''' </summary>
   Public Const GW_OWNER As Short = 4
   Public Const GW_HWNDFIRST As Integer = 0
   Public Const GW_HWNDNEXT As Integer = 2
   Public Const GW_CHILD As Integer = 5

   ''' <summary>
   ''' Index for GetStockObject. Stock objects belong to the system and are not passed to
   ''' DeleteObject.
   ''' </summary>
   Private Const BLACK_BRUSH As Short = 4  '黒い論理ブラシ

   ''' <summary>
   ''' CombineRgn mode that stores the union of the two source regions in the destination region.
   ''' </summary>
   Private Const RGN_OR As Short = 2

   ''' <summary>
   ''' Sent with the SendMessageString overloads. For WM_GETTEXT, wparam is the buffer size in
   ''' characters including the terminator, and the StringBuilder capacity must be at least that
   ''' size.
   ''' </summary>
   Public Const WM_SETTEXT As Integer = &HC&
   Public Const WM_GETTEXT As Integer = &HD&

   Public picCanvasHwnd As Integer
   Public picHomeHwnd As Integer
   Public picThumbnailHwnd As Integer
   Public pubItemIndex As Integer

   ''' <summary>
   ''' The value that SetWindowLongA returns for GWL_WNDPROC is the previous window procedure. It is
   ''' what CallWindowProcA expects as lpPrevWndFunc for unhandled messages, and it is written back
   ''' with SetWindowLongA to undo the subclass; each field here serves one window.
   ''' </summary>
   Private lpMainFormProc As Integer      'メインフォームのウィンドウプロシージャへの関数ポインタ
   Private lpPicture1Proc As Integer      'Picture1のウィンドウプロシージャへの関数ポインタ
   Private lpPicture2Proc As Integer      'Picture2のウィンドウプロシージャへの関数ポインタ
   Private lpPicture3Proc As Integer      'Picture3のウィンドウプロシージャへの関数ポインタ
   Private lpThumbnailProc As Integer
   Private lpPageViewProc As Integer
   Private lpTextBoxProc1 As Integer
   Private lpTextBoxProc2 As Integer
   Private lpTextBoxProc3 As Integer
   Private lpTextBoxProc4 As Integer
   Private lpTextBoxProc5 As Integer

   Public Const PAGE_MAX As Integer = 500   '複数ページの上限

   ''' <summary>
   ''' MfActive is the active document object, and MfPage is a zero-based index, so valid pages run
   ''' from 0 to MfPageMax.
   ''' </summary>
   Public MfActive As MfMake
   Public MfPage As Integer        '現在アクティブなマルチページの番号(0～)
   Public MfPageMax As Integer     'マルチページの上限

   Public pubClipPageCount As Integer
   ''' <summary>
   ''' The array is Nothing until it is ReDim'ed, and pubClipPageCount carries how many entries are
   ''' in use.
   ''' </summary>
   Public ClipPageCollection() As MfPageObj

   Public CopyFromNowhere As Boolean   '外部から取り込んだ時に設定されるフラグ
   Public LinkInfo As String

   Public pubRegistered As Boolean           'シリアルコードが登録されている
   Public pubStillTrial As Boolean           '試用中
   Public pubPassword As String  'パスワード
   Public pubCount As Integer                'カウンタ
   Public pubBlink As Boolean
   Public pubPointer As Integer
   Public pubTimeKeeper As Integer
   Public pubTimeKeeperPos As Integer
   Public pubTimeKeeperDir As Integer
   Public pubTimeKeeperStr As String
   Public pubTimeKeeperBkColor As Integer
   Public pubTimeKeeperStrCol1 As Integer
   Public pubTimeKeeperStrCol2 As Integer
   Public pubTimeKeeperStrCol3 As Integer
   Public pubPanelFit As Integer
   Public pubMemoryControl As Integer
   Public pubThemed As Boolean

   ''' <summary>
   ''' Comment states 1 means a menu item was chosen; an Integer is used rather than a Boolean.
   ''' </summary>
   Public pubMenuChosen As Integer    'メニュー選択時「1」

   Public pubBezierAsymmetric As Boolean

   Public nTimerStart As Integer

   Public pubSpellCheckDic As String

   Public pubPreviewMfd As String
   Public pubPreviewPicture As Boolean
   Public pubPrintPage As Integer '印刷するページ番号

   Public pubDialogTitle As String    'APSTR(APTTL)+"「"+ファイル名+"」"
   Public pubErrorOccurred As Boolean 'エラー発生
   Public pubWorkDir As String

   Public ShowToolHint As Boolean

   ''' <summary>
   ''' Canvas size is in canvas coordinates; ZoomCanvas and FineScaling scale those coordinates to
   ''' screen pixels.
   ''' </summary>
   Public CanvasWidth As Integer    'Pic(0)のキャンバス座標上での幅
   Public CanvasHeight As Integer   'Pic(0)のキャンバス座標上での高さ
   Public ZoomCanvas As Single      '画像の拡大係数
   Public FineScaling As Single
   Public pubPageLineScaling As Single    'キャンバス座標上での罫線の線幅スケール
   Public pubPageMarkerScaling As Single  'キャンバス座標上での打点の半径スケール
   Public pubPageDrawing As Boolean
   Public pubActiveHandleColor As Integer 'アクティブハンドルの色
   Public pubNonActiveHandleColor As Integer '非アクティブハンドルの色

#Region "WMFHeader再現用設定情報"
   ''' <summary>
   ''' Bitmap dimensions and mode kept so that a WMF header can be rebuilt with the same values.
   ''' </summary>
   Public BitmapWidth As Integer
   Public BitmapHeight As Integer
   Public BitmapMode As Short

#End Region

   Public bBindConfirm As Boolean
   Public DelConfirm As Boolean   'Del押下時に確認する

#Region "再生時の『現在の描画属性』バッファー(0.47以降)"
   ''' <summary>
   ''' Holds the current drawing attributes during playback, one field per attribute: fill mode,
   ''' background mode and color, then the pen's style, width, color and geometric setting.
   ''' </summary>
   Public dev_PolyFillMode As Short
   Public dev_BkMode As Short
   Public dev_BkColor As Integer

   Public dev_PenStyle As Integer
   Public dev_PenWidth As Single
   Public dev_PenColor As Integer
   Public dev_PenGeometric As Integer

#End Region

   Public MoveStep As Single        '移動増分

   Public pubGuideColor As Integer          'ガイド目盛・グリッド線の色
   Public pubSWDottedLine As Boolean        '点線表示=TRUE,実線=FALSE
   Public pubSWFillStyle As Boolean
   Public pubOutEMF As Boolean
   Public pubInConvertToLine As Boolean
   Public bOpenFirstPage As Boolean
   Public pubCopying As Boolean
   Public pubForceVisible As Boolean
   Public pubGuideShow As Boolean ' 目盛・グリッドの表示非表示

   Public MF_TEMPD As String      'ドキュメント用フォルダー名(0.47以降)
   Public MF_TEMPX As String
   Public MF_TEMPB As String
   Public MF_TEMPL As String

   ''' <summary>
   ''' LOGPIXELSY from GetDeviceCaps gives pixels per logical inch, 96 at 100 percent scaling. With
   ''' 1440 twips per inch, one pixel is then 15 twips, which is the kind of factor pubTwipX and
   ''' pubTwipY hold.
   ''' </summary>
   Public pubScaleDPI As Integer
   Public pubLogPixelsY As Integer

   Public bEnglish As Boolean       '英語圏の書式ならTrue

#Region "EPSアウトプット用ファイル＃・ヘッダーパラメータ"
   ''' <summary>
   ''' File numbers for the EPS and DXF outputs, in the VB file-number style used with FileOpen and
   ''' FreeFile.
   ''' </summary>
   Public fidEPS As Integer
   Public pubEPSPicture As Integer
#End Region
#Region "DXFアウトプット用ファイル＃"
   Public fidDXF As Integer

#End Region
   Public outPPT As Integer
   Public outPPT2 As Integer
   ''' <summary>
   ''' Typed as Object, so member calls on it are late-bound and only resolved at run time; this
   ''' relies on Option Strict Off.
   ''' </summary>
   Public outPPTSlide As Object

   ''' <summary>
   ''' Scale and offset values kept for the EPS output, alongside the pen geometric setting.
   ''' </summary>
   Public ymaxEPS As Single
   Public xminEPS As Single
   Public ppEPS As Single
   Public geometricEPS As Integer

   Public pubNoUpdateY As Boolean
   Public pubShowVector As Boolean
   Public pubMoveQuality As Boolean
   ''' <summary>
   ''' The opacity value for dialogs, in the 0..255 range that SetLayeredWindowAttributes takes with
   ''' LWA_ALPHA.
   ''' </summary>
   Public pubDialogAlpha As Integer        'ダイアログボックスの透明度

   Public pubUndoLevel As UndoLevelConstants
   Public pubDialogBoxPos As DLG_VERTPOS '入力ダイアログの位置

   Public pubConversion As String
   Public pubConversionCandidate As String
   Public pubRangeCandidate As String
   Public pubSheetResampling As String       '等間隔にリサンプリングする時の点数
   Public pubSheetCulling As String
   Public pubSheetSelData As String
   Public pubSheetHistogram As String       'ヒストグラム処理
   Public pubSheetCheckDelimTab As Boolean
   Public ReturnMsgBox As MsgBoxResult        'ボタン押下時に返される数値(0.49以降)
   Public pubSheetMenuExtract As String

   Public pubOSVersion As Integer           '動作環境のWindowsバージョン
   Public pubHandleScaleDPI As Boolean      '高DPI環境でスケールの問題を処理する
   ''' <summary>
   ''' The spin settings are read together: pubSpinValue changes by pubSpinDelta within
   ''' pubSpinMin..pubSpinMax, pubSpinWait holds a delay, and pubSpinHWnd holds the target window.
   ''' </summary>
   Public pubSpinValue As Single
   Public pubSpinDelta As Single
   Public pubSpinMax As Single              '最大値
   Public pubSpinMin As Single              '最小値
   Public pubSpinWait As Integer            'ウェイト(0.61以降)
   Public pubSpinHWnd As Integer            'Hwnd

   Public pubFormLoaded As Boolean
   Public pubSetFontWidth As Boolean

   Public pubMultiPageEdit As Boolean

   ''' <summary>
   ''' Twips per pixel along each axis; at 96 DPI both are 15.
   ''' </summary>
   Public pubTwipX As Single
   Public pubTwipY As Single

   Public pubHideRectArea As Boolean

   Public pubTransparentIfFilled As Boolean
   Public pubHitLineMode As Integer

   Public pubUseGradientFillApi As Boolean

   '実験用パラメータ
   Public pubTableFormatSingle As Boolean
   Public pubAskDontAskAgain As Boolean
   Public pubAskFirstTime As Boolean
   Public pubFontCalcRotation As Boolean
   Public pubFindCell As String
   Public pubBmHeightOverride As Boolean
   Public pubXSheetNarrow As Boolean
   Public pubTriangleMarker As Boolean
   Public pubSkipPicture As Boolean        'Pictureオブジェクトの再生を抑止する
   Public pubSaveBitmapGDIP As Boolean     'SaveBitmapにGDI+を使う
   Public pubCheckGraphAxis As Boolean
   Public pubClipCell As Boolean
   Public pubAOStyle As Integer
   Public pubFillCommand As Boolean
   Public pubTraceActive As MfMake
   Public pubTraceBackup As MfPageObj

   Public pubDrawPlotCandidates As String  'DrawPlotへの入力範囲候補(0.91以降)

   Public pub3DAxisCandidate As String
   Public pub3DAxisDefault As String

#Region "列情報設定と保存"
   ''' <summary>
   ''' A VB Collection, so its indexes start at 1, not 0, and it is Nothing until it is created.
   ''' </summary>
   Public ColumnInfoSetting As Collection
#End Region

   ''' <summary>
   ''' Comment states it guards against re-entry around HtmlHelp calls.
   ''' </summary>
   Private dwHtmlHelp As Integer '再入チェック

   Private pGuideX As Single
   Private pGuideY As Single

   Public Const FUND_NONE As String = ""
   ''' <summary>
   ''' These lowercase literals are the values that shape-type comparisons match against. Changing
   ''' the text of one breaks every comparison, and any stored data, that uses the old text.
   ''' </summary>
   Public Const FUND_RECT As String = "rect"                '長方形
   Public Const FUND_ELLIPSE As String = "ellipse"
   Public Const FUND_OELLIPSE As String = "oellipse"
   Public Const FUND_ROUNDRECT As String = "rrect"
   Public Const FUND_TRIANGLEUP As String = "triup"
   Public Const FUND_TRIANGLEDOWN As String = "tridown"
   Public Const FUND_TRIANGLELEFT As String = "trileft"
   Public Const FUND_TRIANGLERIGHT As String = "triright"
   Public Const FUND_RHOMBUS As String = "rhombus"
   Public Const FUND_PRODUCT As String = "product"
   Public Const FUND_CROSS As String = "cross"
   Public Const FUND_PIE As String = "pie"
   Public Const FUND_ARC As String = "arc"
   Public Const FUND_PICTURE As String = "picture"
   Public Const FUND_STRINGALONE As String = "string"
   Public Const FUND_RECTAREA As String = "rectarea"
   ''' <summary>
   ''' Compound shape names join a base outline with an inner mark, for example an ellipse with a
   ''' cross or a rectangle with a rhombus.
   ''' </summary>
   Public Const FUND_DBL_ELLIPSE As String = "dbl_ellipse"
   Public Const FUND_ELLIPSE_CROSS As String = "ellipse_cross"
   Public Const FUND_ELLIPSE_PRODUCT As String = "ellipse_product"
   Public Const FUND_DBL_RECT As String = "dbl_rect"
   Public Const FUND_RECT_CROSS As String = "rect_cross"
   Public Const FUND_RECT_PRODUCT As String = "rect_product"
   Public Const FUND_RECT_RHOMBUS As String = "rect_rhombus"
   Public Const FUND_TABLE As String = "table"
   Public Const FUND_PAGEAREA As String = "pagearea"
   Public Const FUND_AXISAREA As String = "axisarea"

   ''' <summary>
   ''' The FUNC_ names are pentagons pointing up, down, left or right, and hexagons in vertical or
   ''' horizontal orientation.
   ''' </summary>
   Public Const FUNC_UPENTA As String = "upenta"            '上5角
   Public Const FUNC_DPENTA As String = "dpenta"
   Public Const FUNC_LPENTA As String = "lpenta"
   Public Const FUNC_RPENTA As String = "rpenta"
   Public Const FUNC_VHEXA As String = "vhexa"
   Public Const FUNC_HHEXA As String = "hhexa"

   Public Const GROUP_POLYPOLYGON As String = "polypolygon"        '複数多角形

#Region "続く描画関数のCurve種別指定"
   Public Const CURVE_BEZIER As String = "bezier"       'Bezier
   Public Const CURVE_SPLINE As String = ""
#End Region

   ''' <summary>
   ''' Group-type names that mark how a set of drawing objects was produced, such as a bar graph, an
   ''' axis or a 3D figure.
   ''' </summary>
   Public Const GROUP_NORMAL As String = ""
   Public Const GROUP_BARGRAPH As String = "bargraph"
   Public Const GROUP_BUNPU As String = "bunpu"
   Public Const GROUP_AXIS As String = "axis"
   Public Const GROUP_THREED As String = "threed"
   Public Const GROUP_PARENTHESIS As String = "parenthesis"
   Public Const GROUP_IMPLICIT As String = "implicit"
   Public Const GROUP_DRAW As String = "draw"
   Public Const GROUP_LINKSD As String = "linksd"

   ''' <summary>
   ''' The trailing # keeps this text distinct from a plain cancel label.
   ''' </summary>
   Public Const S_CANCEL As String = "キャンセル#"
   ''' <summary>
   ''' One billion fits inside Integer, whose maximum is 2,147,483,647, so it can serve as a large
   ''' sentinel without overflow.
   ''' </summary>
   Public Const C_INTMAX As Integer = 1000000000
   Public Const DEFAULT_LINEPITCH As Short = 2
   Public Const DEFAULT_FILLPITCH As Short = 4
   Public Const DEFAULT_FILLWIDTH As Short = 1
   Public Const FigPoint As Integer = &HC00000
   Public Const APTTL As String = "メタファイル コンポーザ"
   Public Const FORMSET As String = "FormSettings"
   Public Const PassNumber As Short = 1375
   Public Const IMGCTLDLL As String = "<blue> ミドリ氏著作の imgctl.dll </col>"
   ''' <summary>
   ''' VB string literals have no escape sequences, so both markers begin with two real backslash
   ''' characters.
   ''' </summary>
   Public Const PLAYTEXT_END As String = "\\pltx\end\"
   Public Const PLAYTEXT_DUMMY As String = "\\pltx\dmy\"
   Public Const FORM_SHRINK As Short = 1500

   Public Frac_LineWidth As Single
   Public Frac_XMargin As Single
   Public Frac_YMargin As Single
   ''' <summary>
   ''' Both arrays are Nothing until they are ReDim'ed. ReDim Preserve can only change the last
   ''' dimension of these two-dimensional arrays.
   ''' </summary>
   Public ptsTemp(,) As Single
   Public pteTemp(,) As Short
   Private sCommonFileName As String
   Private DDAFlip As Short
   Private DDAX As Integer
   Private DDAY As Integer
   Private bfFolder As String

#Region "DDAのイメージ端切片交差点"
   ''' <summary>
   ''' Module fields start at 0, so the -1 starting value named in the comment has to be assigned
   ''' before the first intersection is checked.
   ''' </summary>
   Public DDAIntersect As Integer  '初期値-1
   Public DDAIntersectX As Integer
   Public DDAIntersectY As Integer
#End Region

#Region "再生ルール識別ワード受け取り用Global"
   ''' <summary>
   ''' Entries are read in index order, and pub_ndef gives how many are valid, so the array may be
   ''' larger than the count.
   ''' </summary>
   Public pub_sdef() As String  '順に解釈し、再生する
   Public pub_ndef As Integer   '再生ルール識別ワード総数
#End Region

   Public pubScrollMsg As Integer
   Public pubScrollCode As Integer

#Region "分離軸判定テストをすり抜けた多角形の交差判定"
   Public pubForPolyPolygon As Boolean

   ''' <summary>
   ''' The vertices of several polygons are stored one after another, with nptPolyPolygon giving
   ''' each polygon's vertex count. For example, a triangle then a quadrilateral give numPolyPolygon
   ''' = 2, nptPolyPolygon = {3, 4} and ntpPolyPolygon = 7. The counts for polygons 0 to
   ''' numPolyPolygon - 1 add up to ntpPolyPolygon.
   ''' </summary>
   Public ptsPolyPolygon(,) As Single      '複数の多角形を集約した頂点保有バッファー
   Public nptPolyPolygon() As Integer
   Public ntpPolyPolygon As Integer       '格納済み頂点
   Public numPolyPolygon As Integer       '格納した多角形の数
#End Region

   ''' <summary>
   ''' Message numbers from WM_USER upward are free for a window's own private messages.
   ''' </summary>
   Private Const WM_USER As Integer = &H400

   ''' <summary>
   ''' Index used with GetWindowLongA and SetWindowLongA to read or replace a window procedure.
   ''' </summary>
   Private Const GWL_WNDPROC As Short = (-4)

   Private Const WM_MOVE As Integer = &H3
   Private Const WM_SIZE As Integer = &H5
   Private Const WM_ACTIVATE As Integer = &H6

   Private drawPX As Double
   Private drawPY As Double

   ''' <summary>
   ''' A touch or gesture handle taken from a window message is read with GetTouchInputInfo or
   ''' GetGestureInfo and then released with the matching Close call. For GetTouchInputInfo, cbSize
   ''' must equal the size of one input record and lpInputs is a raw buffer address.
   ''' </summary>
   Public Declare Ansi Function RegisterTouchWindow Lib "user32" (ByVal hWnd As Integer, ByVal uFlags As Integer) As Integer
   Public Declare Ansi Function UnregisterTouchWindow Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Ansi Function GetTouchInputInfo Lib "user32" (ByVal hTouchInput As Integer, ByVal cInputs As Integer, ByVal lpInputs As Integer, ByVal cbSize As Integer) As Integer
   Public Declare Ansi Function CloseTouchInputHandle Lib "user32" (ByVal hTouchInput As Integer) As Integer
   Public Declare Ansi Function RegisterGestureHandlerWindow Lib "user32" (ByVal hWnd As Integer, ByVal ulFlags As Integer) As Integer
   Public Declare Ansi Function UnregisterGestureHandlerWindow Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Ansi Function GetGestureInfo Lib "user32" (ByVal hGestureInfo As Integer, ByRef pGestureInfo As GESTUREINFOTYPE) As Integer
   Public Declare Ansi Function CloseGestureInfoHandle Lib "user32" (ByVal hGestureInfo As Integer) As Integer
   Private Declare Ansi Sub ExtFloodFill Lib "gdi32" (ByVal hDC As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal nColor As Integer, ByVal nType As Integer)
   Private Declare Ansi Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwInfoPt As Integer)
   ''' <summary>
   ''' The RMM names are all aliases of RtlMoveMemory with different parameter types. A ByRef
   ''' argument passes an address, so passing arr(0) copies to or from contiguous array memory. For
   ''' example, RMMIntFromByte(n, b(0), 4) with bytes 1,0,0,0 yields n = 1 (little-endian). nBytes
   ''' must not exceed either buffer.
   ''' </summary>
   Public Declare Ansi Sub RMMSingleFromSingle Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Single, ByRef Src As Single, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMShortFromShort Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Short, ByRef Src As Short, ByVal nBytes As Integer)
   ''' <summary>
   ''' The FromPtr and ToPtr variants take the raw address as a ByVal Integer instead of a managed
   ''' variable.
   ''' </summary>
   Public Declare Ansi Sub RMMIntFromPtr Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Integer, ByVal lpSrc As Integer, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMIntFromByte Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Integer, ByRef Src As Byte, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMShortFromPtr Lib "kernel32" Alias "RtlMoveMemory" (<MarshalAs(UnmanagedType.I2)> ByRef Dest As Short, ByVal lpSrc As Integer, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMByteFromPtr Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Byte, ByVal lpSrc As Integer, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMShortFromByte Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Short, ByRef Src As Byte, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMByteFromInt Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Byte, ByRef Src As Integer, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMByteFromByte Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Byte, ByRef Src As Byte, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMPtrFromByte Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByRef Src As Byte, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMPtrFromShort Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByRef Src As Short, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMPtrFromInt Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByRef Src As Integer, ByVal nBytes As Integer)
   ''' <summary>
   ''' Ansi marshalling converts the string to a byte buffer first, so nBytes counts bytes, not
   ''' characters. Double-byte text can need more bytes than Len returns, and lstrlen gives the byte
   ''' length.
   ''' </summary>
   Public Declare Ansi Sub RMMPtrFromStr Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal Src As String, ByVal nBytes As Integer)
   Public Declare Ansi Sub RMMStrFromPtr Lib "kernel32" Alias "RtlMoveMemory" (<MarshalAs(UnmanagedType.LPStr)> ByVal Dest As String, ByVal lpSrc As Integer, ByVal nBytes As Integer)
   ''' <summary>
   ''' Suspends the calling thread, so calling it on the UI thread freezes the window for that time.
   ''' </summary>
   Private Declare Ansi Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
   Private Declare Ansi Function GetClipboardOwner Lib "user32" () As Integer
   Public Declare Ansi Function GetObjectW Lib "gdi32" (ByVal hObject As IntPtr, ByVal nCount As Integer, ByRef lpObject As tagDIBSECTION) As Integer
   ''' <summary>
   ''' The ByRef Integer parameters pass the first element of a caller buffer that must be large
   ''' enough for the whole native structure.
   ''' </summary>
   Public Declare Ansi Function CreateFontIndirectA Lib "gdi32" (ByRef lpLogFont As Integer) As Integer
   Public Declare Ansi Function GetTextMetricsA Lib "gdi32" (ByVal hdc As Integer, ByRef lpMetrics As Integer) As Integer
   ''' <summary>
   ''' TextOutA counts bytes of the ANSI string, while TextOutW counts UTF-16 code units. On a
   ''' double-byte code page, a kana followed by a Latin letter is 3 bytes for the A call but 2
   ''' units for the W call.
   ''' </summary>
   Private Declare Ansi Function apiTextOutA Lib "gdi32" Alias "TextOutA" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, ByVal nCount As Integer) As Integer
   Public Declare Ansi Function lstrlen Lib "kernel32" Alias "lstrlenA" (<MarshalAs(UnmanagedType.LPStr)> ByVal s As String) As Integer
   Public Declare Ansi Sub lstrcpyA Lib "kernel32" (ByVal lpDest As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpSrc As String)
   Private Declare Ansi Function apiTextOutANum Lib "gdi32" Alias "TextOutA" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef buf As Byte, ByVal nCount As Integer) As Integer
   Private Declare Ansi Function apiTextOutW Lib "gdi32" Alias "TextOutW" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal wChar As String, ByVal nCount As Integer) As Integer
   ''' <summary>
   ''' SaveDC returns a positive saved-state number. RestoreDC takes that number, or -1 for the most
   ''' recent save, and restoring discards the states saved after it.
   ''' </summary>
   Public Declare Ansi Function RestoreDC Lib "gdi32" (ByVal hdc As Integer, ByVal nSavedDC As Integer) As Integer
   Public Declare Ansi Function SaveDC Lib "gdi32" (ByVal hdc As Integer) As Integer

   ''' <summary>
   ''' A returned value greater than 32 means the launch succeeded; smaller values are error codes.
   ''' </summary>
   <DllImport("shell32.dll", EntryPoint:="ShellExecuteW", CharSet:=CharSet.Unicode, SetLastError:=True)>
   Private Function ShellExecuteW(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr
   End Function

   ''' <summary>
   ''' The returned bitmap is a new handle that its holder must release with DeleteObject.
   ''' </summary>
   Public Declare Ansi Function CopyImage Lib "user32" (ByVal hSrc As Integer, ByVal nType As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nFlag As Integer) As Integer
   ''' <summary>
   ''' pvariant points to a VARIANT, and the formatted text comes back as a BSTR that is marshalled
   ''' into sb.
   ''' </summary>
   Public Declare Unicode Function VarFormat Lib "oleaut32" (ByVal pvariant As IntPtr, ByVal sFmt As String, ByVal dow As Integer, ByVal woy As Integer, ByVal dwFlags As Integer, <MarshalAs(UnmanagedType.BStr)> ByRef sb As String) As Integer
   ''' <summary>
   ''' The cbSize member of SCROLLINFO must hold the structure size, and fMask selects which members
   ''' are read or written.
   ''' </summary>
   Public Declare Ansi Function GetScrollInfo Lib "user32" (ByVal hWnd As Integer, ByVal n As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef lpScrollInfo As SCROLLINFO) As Integer
   Public Declare Ansi Function SetScrollInfo Lib "user32" (ByVal hWnd As Integer, ByVal n As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef lpScrollInfo As SCROLLINFO, ByVal bRedraw As Integer) As Integer
   Private Declare Ansi Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpOutID As Integer) As Integer
   Private Declare Ansi Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef rc As Integer) As Integer
   Public Declare Ansi Function IsWindow Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Ansi Function IsIconic Lib "user32" (ByVal hWnd As Integer) As Integer
   Private Declare Ansi Function DestroyWindow Lib "user32" (ByVal hWnd As Integer) As Integer
   Private Declare Ansi Function IsWindowVisible Lib "user32" (ByVal hWnd As Integer) As Integer
   ''' <summary>
   ''' lpClassName is an Integer here, so passing 0 matches windows of any class and the search goes
   ''' by title alone.
   ''' </summary>
   Public Declare Ansi Function FindWindowA Lib "user32" (ByVal lpClassName As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
   Public Declare Ansi Function FindWindowExA Lib "user32" (ByVal hWndParent As Integer, ByVal hWndAfter As Integer, ByVal lpClassName As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
   Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Ansi Function GetForegroundWindow Lib "user32" () As Integer
   Private Declare Ansi Function GetAncestor Lib "user32" (ByVal hWnd As Integer, ByVal gaFlags As Integer) As Integer
   ''' <summary>
   ''' Global atoms are counted by reference, so each add is matched by one delete.
   ''' </summary>
   Private Declare Ansi Function GlobalAddAtomA Lib "kernel32" (<MarshalAs(UnmanagedType.LPStr)> ByVal s As String) As Integer
   Private Declare Ansi Function GlobalDeleteAtom Lib "kernel32" (ByVal hAtom As Integer) As Integer
   Private Declare Ansi Function GlobalGetAtomNameA Lib "kernel32" (ByVal hAtom As Integer, ByVal lpText As StringBuilder, ByVal nSize As Integer) As Integer
   ''' <summary>
   ''' A window property should be removed with RemovePropA before its window is destroyed.
   ''' </summary>
   Private Declare Ansi Function SetPropA Lib "user32" (ByVal hWnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal sProp As String, ByVal hData As Integer) As Integer
   Private Declare Ansi Function GetPropA Lib "user32" (ByVal hWnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal sProp As String) As Integer
   Private Declare Ansi Function RemovePropA Lib "user32" (ByVal hWnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal sProp As String) As Integer
   Public Declare Ansi Function ShowWindow Lib "user32" (ByVal hWnd As Integer, ByVal nCmd As Integer) As Integer
   ''' <summary>
   ''' SHBrowseForFolder returns a PIDL. SHGetPathFromIDList turns it into a path in a StringBuilder
   ''' with room for at least 260 characters, and the PIDL is then freed with CoTaskMemFree.
   ''' </summary>
   Private Declare Auto Function SHBrowseForFolder Lib "shell32" (<MarshalAs(UnmanagedType.Struct)> ByRef lpBI As BrowseInfo) As Integer
   Private Declare Auto Function SHGetPathFromIDList Lib "shell32" (ByVal lpidl As Integer, ByVal szPath As StringBuilder) As Integer
   Private Declare Ansi Sub CoTaskMemFree Lib "ole32" (ByVal lpBlock As Integer)
   ''' <summary>
   ''' Two overloads share one entry point: the String form sends text (WM_SETTEXT), and the
   ''' StringBuilder form receives text (WM_GETTEXT).
   ''' </summary>
   Public Declare Ansi Function SendMessageString Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal uMsg As Integer, ByVal wparam As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lparam As String) As Integer
   Public Declare Ansi Function SendMessageString Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal uMsg As Integer, ByVal wparam As Integer, ByVal lpText As StringBuilder) As Integer
   Public Declare Ansi Function SendMessageA Lib "user32" (ByVal hWnd As Integer, ByVal uMsg As Integer, ByVal wparam As Integer, ByVal lparam As Integer) As Integer
   ''' <summary>
   ''' nLen goes in as the buffer size and comes back as the number of characters written.
   ''' </summary>
   Private Declare Ansi Function QueryFullProcessImageNameA Lib "kernel32" (ByVal hProcess As Integer, ByVal iFlag As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal sName As String, ByRef nLen As Integer) As Integer
   Private Declare Ansi Function SendMessagePtr Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal uMsg As Integer, ByRef wParam As Integer, ByRef lParam As Integer) As Integer
   Private Declare Ansi Function GetClassNameA Lib "user32" (ByVal hWnd As Integer, ByVal sName As StringBuilder, ByVal nLen As Integer) As Integer
   ''' <summary>
   ''' The callback delegate only has to stay referenced for the length of this call, because
   ''' enumeration finishes before the function returns.
   ''' </summary>
   Private Declare Ansi Function EnumChildWindows Lib "user32" (ByVal hWnd As Integer, ByVal lpCallBack As EnumChildCallback, ByVal lpParam As Integer) As Integer
   Private Declare Ansi Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndAfter As Integer, ByVal xLeft As Integer, ByVal yTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nFlag As Integer) As Integer
   Public Declare Ansi Function GetWindowLongA Lib "user32" (ByVal hWnd As Integer, ByVal gwl As Integer) As Integer
   Public Declare Ansi Function SetWindowLongA Lib "user32" (ByVal hWnd As Integer, ByVal gwl As Integer, ByVal nNewValue As Integer) As Integer
   Public Declare Ansi Function SetLayeredWindowAttributes Lib "user32" (ByVal hWnd As Integer, ByVal crKey As Integer, ByVal bAlpha As Integer, ByVal dwFlag As Integer) As Integer
   Public Declare Ansi Function StretchBlt Lib "gdi32" (ByVal hDC1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal h1 As Integer, ByVal hDC2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal w2 As Integer, ByVal h2 As Integer, ByVal rop As Integer) As Integer
   Public Declare Ansi Function SetStretchBltMode Lib "gdi32" (ByVal hdc As Integer, ByVal nStretchMode As Integer) As Integer
   Public Declare Ansi Function GetStretchBltMode Lib "gdi32" (ByVal hdc As Integer) As Integer
   ''' <summary>
   ''' rc is the first of four contiguous Integers (left, top, right, bottom).
   ''' </summary>
   Public Declare Ansi Sub SetRect Lib "user32" (ByRef rc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
   Private Declare Ansi Function lstrcpynA Lib "kernel32" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpString1 As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString2 As String, ByVal iMaxLength As Integer) As Integer
   Private Declare Ansi Function lstrlenA Lib "kernel32" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String) As Integer
   ''' <summary>
   ''' Eval returns its result as a Complex structure, and EvalError and EvalErrorText report on the
   ''' last evaluation.
   ''' </summary>
   Public Declare Ansi Sub EvalReg Lib "VbEval.dll" (ByVal Reg As Integer)
   Public Declare Ansi Function Eval Lib "VbEval.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal s As String) As <MarshalAs(UnmanagedType.Struct)> Complex

   ''' <summary>
   ''' The Sub and Function bodies are empty because DllImport binds each one to the DLL export
   ''' named by EntryPoint. Strings are passed as ANSI, and the result of each call depends entirely
   ''' on VbEval.dll.
   ''' </summary>
   <DllImport("VbEval.dll", EntryPoint:="NumSet")>
   Public Sub NumSet(<MarshalAs(UnmanagedType.LPStr)> ByVal NumStr As String, ByVal number As Double)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="CmpSet")>
   Public Sub CmpSet(<MarshalAs(UnmanagedType.LPStr)> ByVal NumStr As String, ByVal re As Double, ByVal im As Double)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="NumShared")>
   Public Sub NumShared(<MarshalAs(UnmanagedType.LPStr)> ByVal NumStr As String, <MarshalAs(UnmanagedType.R8)> ByRef number As Double)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="CmpShared")>
   Public Sub CmpShared(<MarshalAs(UnmanagedType.LPStr)> ByVal NumStr As String, <MarshalAs(UnmanagedType.Struct)> ByRef number As Complex)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="IsVarUsed")>
   Public Function IsVarUsed(<MarshalAs(UnmanagedType.LPStr)> ByVal VarName As String) As Integer
   End Function

   <DllImport("VbEval.dll", EntryPoint:="NumGet")>
   Public Function NumGet(<MarshalAs(UnmanagedType.LPStr)> ByVal VarName As String) As Double
   End Function

   <DllImport("VbEval.dll", EntryPoint:="CmpGet")>
   Public Function CmpGet(<MarshalAs(UnmanagedType.LPStr)> ByVal VarName As String) As <MarshalAs(UnmanagedType.Struct)> Complex
   End Function

   <DllImport("VbEval.dll", EntryPoint:="EvalError")>
   Public Function EvalError() As Integer
   End Function

   <DllImport("VbEval.dll", EntryPoint:="VarClear")>
   Public Sub VarClear()
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="SetEvalErrorMode")>
   Public Sub SetEvalErrorMode(ByVal ErrorMode As EvalErrorMode)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="GetEvalErrorMode")>
   Public Function GetEvalErrorMode() As EvalErrorMode
   End Function

   <DllImport("VbEval.dll", EntryPoint:="SetAllowUndefined")>
   Public Sub SetAllowUndefined(ByVal AllowModeMode As AllowUndefinedMode)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="EvalErrorText")>
   Public Function EvalErrorText() As String
   End Function

   ''' <summary>
   ''' Both overloads reach the same export. A delegate handed to native code that keeps it must
   ''' stay referenced from managed code, or the garbage collector may reclaim it while native code
   ''' still calls it. The Integer form lets a raw pointer such as 0 be passed.
   ''' </summary>
   <DllImport("VbEval.dll", EntryPoint:="EvalCallback")>
   Public Sub EvalCallback(ByVal lpCallback As EvalCallbackDelegate)
   End Sub

   <DllImport("VbEval.dll", EntryPoint:="EvalCallback")>
   Public Sub EvalCallback(ByVal lpCallback As Integer)
   End Sub

   Public Declare Ansi Function GetDesktopWindow Lib "user32" () As Integer
   Public Declare Ansi Function GetWindow Lib "user32" (ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
   Public Declare Ansi Function MoveWindow Lib "user32" (ByVal hWnd As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
   Public Declare Ansi Function SetPixel Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal Color As Integer) As Integer
   Public Declare Ansi Function SetPixelV Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal Color As Integer) As Integer
   Public Declare Ansi Function GetPixel Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
   ''' <summary>
   ''' The high bit of the returned Short is set while the key is down, so a negative result means
   ''' pressed.
   ''' </summary>
   Public Declare Ansi Function GetAsyncKeyState Lib "user32" (ByVal KeyCode As Integer) As Short
   ''' <summary>
   ''' lpRect receives four Integers, and the left and top of a client rectangle are 0.
   ''' </summary>
   Public Declare Ansi Sub GetClientRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As Integer)
   ''' <summary>
   ''' lpPoint is the first of two Integers (x, y), converted in place from client to screen
   ''' coordinates.
   ''' </summary>
   Public Declare Ansi Sub ClientToScreen Lib "user32" (ByVal hWnd As Integer, ByRef lpPoint As Integer)
   Private Declare Ansi Function CallWindowProcA Lib "user32" (ByVal lpPrevWndFunc As Integer, ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wparam As Integer, ByVal lparam As Integer) As Integer
   Private Declare Ansi Function GetParent Lib "user32" (ByVal hWnd As Integer) As Integer
   Private Declare Ansi Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer
   ''' <summary>
   ''' The first Integer of the buffer must hold the structure size before the call.
   ''' </summary>
   Private Declare Ansi Sub GetVersionExA Lib "kernel32" (ByRef lpOVI As Integer)
   Public Declare Ansi Function GetSysColorBrush Lib "user32" (ByVal nIndex As Integer) As Integer
   Public Declare Ansi Function GetSysColor Lib "user32" (ByVal nIndex As Integer) As Integer
   ''' <summary>
   ''' These overloads share one export, and the argument types decide which one the compiler picks.
   ''' </summary>
   Private Declare Ansi Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Integer, ByRef lpSrc As Integer, ByVal nBytes As Integer)
   Private Declare Ansi Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Double, ByRef lpSrc As Double, ByVal nBytes As Integer)
   Private Declare Ansi Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Integer, ByVal nBytes As Integer)
   Private Declare Ansi Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Short, ByVal nBytes As Integer)
   Private Declare Ansi Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Integer, ByRef lpSrc As Byte, ByVal nBytes As Integer)
   Private Declare Ansi Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Integer, ByRef lpSrc As modImgExtn.tagBGRA, ByVal nBytes As Integer)
   Private Declare Ansi Function CreateDIBitmap Lib "gdi32" (ByVal hdc As Integer, ByRef bmih As Integer, ByVal bInit As Integer, ByRef lpInit As Integer, ByRef bmi As Integer, ByVal fUsage As Integer) As Integer
   ''' <summary>
   ''' A region is a GDI object that must be released with DeleteObject. CombineRgn writes into a
   ''' destination region that must already exist.
   ''' </summary>
   Private Declare Ansi Function CreateRectRgn Lib "gdi32" (ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
   Public Declare Ansi Function PtInRegion Lib "gdi32" (ByVal hrgn As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
   Public Declare Ansi Function GetRgnBox Lib "gdi32" (ByVal hrgn As Integer, ByRef lpRect As Integer) As Integer
   Public Declare Ansi Function DeleteObject Lib "gdi32" (ByVal hObj As Integer) As Integer
   Public Declare Ansi Function GetObjectA Lib "gdi32" (ByVal hObj As Integer, ByVal nSize As Integer, ByRef lpData As Integer) As Integer
   Public Declare Ansi Function GetObject_Font Lib "gdi32" Alias "GetObjectA" (ByVal hObj As Integer, ByVal nSize As Integer, ByRef lpData As LOGFONT) As Integer
   Public Declare Ansi Function GetObjectASize Lib "gdi32" Alias "GetObjectA" (ByVal hObj As Integer, ByVal nSize As Integer, ByVal lpData As Integer) As Integer
   Private Declare Ansi Function CombineRgn Lib "gdi32" (ByVal hDestRgn As Integer, ByVal hSrcRgn1 As Integer, ByVal hSrcRgn2 As Integer, ByVal nMode As Integer) As Integer
   Private Declare Ansi Function OffsetRgn Lib "gdi32" (ByVal hrgn As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
   Private Declare Ansi Function OffsetClipRgn Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
   ''' <summary>
   ''' SelectClipRgn copies the region, so the caller can delete its own handle afterwards, and
   ''' passing 0 removes clipping.
   ''' </summary>
   Private Declare Ansi Function SelectClipRgn Lib "gdi32" (ByVal hdc As Integer, ByVal hrgn As Integer) As Integer
   ''' <summary>
   ''' The overloads differ only in buffer types. With a zero lpBits and biBitCount 0, GetDIBits
   ''' fills in only the header. A positive biHeight means rows are stored bottom-up and a negative
   ''' one means top-down.
   ''' </summary>
   Public Declare Ansi Function GetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByRef lpBits As Integer, ByRef bmInfo As Integer, ByVal uUsage As Integer) As Integer
   Public Declare Ansi Function GetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByVal lpBits As Integer, ByRef bmInfo As tagBITMAPINFOHEADER, ByVal uUsage As Integer) As Integer
   Public Declare Ansi Function GetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByRef lpBits As Byte, ByRef bmInfo As imgctl.BITMAPINFO, ByVal uUsage As Integer) As Integer
   Public Declare Ansi Function GetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByRef lpBits As modImgExtn.tagBGRA, ByRef bmInfo As tagBITMAPINFOHEADER, ByVal uUsage As Integer) As Integer
   Private Declare Ansi Function SetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByRef lpBits As Integer, ByRef bmInfo As Integer, ByVal uUsage As Integer) As Integer
   Private Declare Ansi Function SetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByRef lpBits As Byte, ByRef bmInfo As tagBITMAPINFOHEADER, ByVal uUsage As Integer) As Integer
   Public Declare Ansi Function SetDIBits Lib "gdi32" (ByVal hdc As Integer, ByVal hBmp As Integer, ByVal uStart As Integer, ByVal nLines As Integer, ByRef lpBits As modImgExtn.tagBGRA, ByRef bmInfo As tagBITMAPINFOHEADER, ByVal uUsage As Integer) As Integer
   Private Declare Ansi Function GetStockObject Lib "gdi32" (ByVal nIndex As Integer) As Integer
   ''' <summary>
   ''' After SelectObject, the returned previous object must be selected back into the memory DC
   ''' before DeleteDC, and the bitmap then deleted separately.
   ''' </summary>
   Private Declare Ansi Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
   Public Declare Ansi Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As Integer) As Integer
   Public Declare Ansi Function DeleteDC Lib "gdi32" (ByVal hdc As Integer) As Integer
   Private Declare Ansi Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Ansi Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
   Private Declare Ansi Function CreateBitmap Lib "gdi32" (ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nPlanes As Integer, ByVal nBitCount As Integer, ByRef lpBits As Integer) As Integer
   Private Declare Ansi Function SetTextColor Lib "gdi32" (ByVal hdc As Integer, ByVal crColor As Integer) As Integer
   Private Declare Ansi Function SetBkColor Lib "gdi32" (ByVal hdc As Integer, ByVal crColor As Integer) As Integer
   Public Declare Ansi Function BitBlt Lib "gdi32" (ByVal hDC1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal h1 As Integer, ByVal hDC2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal rop As Integer) As Integer
   Public Declare Ansi Function PatBlt Lib "gdi32" (ByVal hDC1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal h1 As Integer, ByVal rop As Integer) As Integer
   Public Declare Ansi Function CreateSolidBrush Lib "gdi32" (ByVal Color As Integer) As Integer
   Public Declare Ansi Function CreateBrushIndirect Lib "gdi32" (ByRef BrushInfo As Integer) As Integer
   Public Declare Ansi Function CreatePen Lib "gdi32" (ByVal nPenStyle As Integer, ByVal nPenWidth As Integer, ByVal nPenColor As Integer) As Integer
   Public Declare Ansi Function FillRect Lib "user32" (ByVal hdc As Integer, ByRef rc As Integer, ByVal hBrush As Integer) As Integer
   Private Declare Ansi Function MoveToEx Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal lpZero As Integer) As Integer
   Private Declare Ansi Function LineTo Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
   Private Declare Ansi Function ExtCreatePen Lib "gdi32" (ByVal ps As Integer, ByVal w As Integer, ByRef lpBrush As Integer, ByVal nstyle As Integer, ByRef lpStyle As Integer) As Integer
   Private Declare Ansi Function PolyPolyline Lib "gdi32" (ByVal hdc As Integer, ByRef lppt As Integer, ByRef lpnt As Integer, ByVal n As Integer) As Integer
   ''' <summary>
   ''' pvBits receives a pointer to pixel memory owned by the section; it stays valid until the
   ''' bitmap is deleted.
   ''' </summary>
   Public Declare Ansi Function CreateDIBSection Lib "gdi32" (ByVal hdc As Integer, ByRef bmi As tagBITMAPINFOHEADER, ByVal iUsage As Integer, ByRef pvBits As Integer, ByVal hSection As Integer, ByVal dwOffset As Integer) As Integer
   Private Declare Ansi Function WindowFromPoint Lib "user32" (ByVal X As Integer, ByVal Y As Integer) As Integer
   ''' <summary>
   ''' nBlend packs the BLENDFUNCTION bytes into one Integer. Constant alpha sits in bits 16-23 and
   ''' the source-alpha flag in bits 24-31. For example, half opacity without per-pixel alpha is 128
   ''' * &amp;H10000 = &amp;H800000, and adding per-pixel alpha adds &amp;H1000000.
   ''' </summary>
   Public Declare Ansi Function AlphaBlendAPI Lib "msimg32" Alias "AlphaBlend" (ByVal hDCDest As Integer, ByVal nDestX As Integer, ByVal nDestY As Integer, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByVal hdcSrc As Integer, ByVal nSrcX As Integer, ByVal nSrcY As Integer, ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal nBlend As Integer) As Integer
   Public Declare Ansi Function TransparentBltAPI Lib "msimg32" Alias "TransparentBlt" (ByVal hDCDest As Integer, ByVal nXOriginDest As Integer, ByVal nYOriginDest As Integer, ByVal nWidthDest As Integer, ByVal hHeightDest As Integer, ByVal hdcSrc As Integer, ByVal nXOriginSrc As Integer, ByVal nYOriginSrc As Integer, ByVal nWidthSrc As Integer, ByVal nHeightSrc As Integer, ByVal crTransparent As Integer) As Integer
   ''' <summary>
   ''' The two overloads take rectangle or triangle meshes. Vertex colors are 16 bits per channel,
   ''' so the 8-bit value 255 is written as &amp;HFF00.
   ''' </summary>
   Public Declare Ansi Function GradientFill Lib "msimg32" (ByVal hdc As Integer, ByRef pVert As GRADIENTVERTEX, ByVal nVert As Integer, ByRef pPoint As GRADIENT_RECT, ByVal nPoint As Integer, ByVal nMode As Integer) As Integer
   Public Declare Ansi Function GradientFill Lib "msimg32" (ByVal hdc As Integer, ByRef pVert As GRADIENTVERTEX, ByVal nVert As Integer, ByRef pPoint As GRADIENT_TRIANGLE, ByVal nPoint As Integer, ByVal nMode As Integer) As Integer
   Public Declare Ansi Function SetWindowTextA Lib "user32" (ByVal hWnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpText As String) As Integer
   Public Declare Ansi Function GetWindowTextA Lib "user32" (ByVal hWnd As Integer, ByVal lpText As StringBuilder, ByVal nSize As Integer) As Integer
   ''' <summary>
   ''' The returned length leaves out the terminator, so a buffer for GetWindowTextA needs that
   ''' length plus 1.
   ''' </summary>
   Public Declare Ansi Function GetWindowTextLengthA Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Auto Function SendMessageText Lib "user32" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal nMsg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As Integer
   ''' <summary>
   ''' OpenClipboard must succeed before the other clipboard calls, and CloseClipboard must follow.
   ''' After SetClipboardData the system owns hmem. EnumClipboardFormats starts from 0 and returns 0
   ''' when no formats are left.
   ''' </summary>
   Public Declare Ansi Function OpenClipboard Lib "user32" (ByVal hWnd As Integer) As Integer
   Public Declare Ansi Function EnumClipboardFormats Lib "user32" (ByVal nIndex As Integer) As Integer
   Public Declare Ansi Function CloseClipboard Lib "user32" () As Integer
   Public Declare Ansi Function EmptyClipboard Lib "user32" () As Integer
   Public Declare Ansi Function SetClipboardData Lib "user32" (ByVal wFormat As Integer, ByVal hmem As Integer) As Integer
   Public Declare Ansi Function GetClipboardData Lib "user32" (ByVal wFormat As Integer) As Integer
   Public Declare Auto Function RegisterClipboardFormat Lib "user32" (ByVal FormatName As String) As Integer
   Private Declare Ansi Function HtmlHelpA Lib "hhctrl.ocx" (ByVal hWnd As Integer, ByVal file As String, ByVal nCommand As Integer, ByVal dwData As Integer) As Integer
   Private Declare Ansi Function HtmlHelpA_Ret Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As Integer, ByVal file As Integer, ByVal nCommand As Integer, ByRef dwData As Integer) As Integer
   Private Declare Ansi Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpfile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
   ''' <summary>
   ''' The Byte argument is the start of a buffer whose first 4 bytes must hold the structure size
   ''' before the call.
   ''' </summary>
   Private Declare Ansi Function GetMonitorInfoA Lib "user32" (ByVal hMonitor As Integer, ByRef lpMInfo_cbSize As Byte) As Integer
   Private Declare Ansi Function EnumDisplaySettingsA Lib "user32" (ByRef lpMInfo_szName As Byte, ByVal nMode As Integer, ByRef lpDM_DeviceName As Byte) As Integer
   Private Declare Ansi Function MonitorFromWindow Lib "user32" (ByVal hWnd As Integer, ByVal nFlag As Integer) As Integer
   ''' <summary>
   ''' Returns a new icon handle built from the ICONINFO bitmaps.
   ''' </summary>
   Private Declare Ansi Function CreateIconIndirect Lib "user32" (ByRef iconinfo As tagICONINFO) As Integer

End Module
