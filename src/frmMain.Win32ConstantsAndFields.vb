Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Win32"
    ' modMain と MfPicture の同名の宣言は Private なので、frmMain で使うものをここで宣言する
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndAfter As Integer, ByVal xLeft As Integer, ByVal yTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nFlag As Integer) As Integer
    ''' <summary>
    ''' The rectangle is passed as a reference to its first Integer, so the argument must be the
    ''' first of four consecutive Integers (left, top, right, bottom) that the call fills in.
    ''' </summary>
    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef rc As Integer) As Integer
    ''' <summary>
    ''' All three rectangles follow the same four-Integer layout, and the result is nonzero only
    ''' when the two source rectangles overlap.
    ''' </summary>
    Private Declare Function IntersectRect Lib "user32" (ByRef lpDest As Integer, ByRef lpSrc1 As Integer, ByRef lpSrc2 As Integer) As Integer
    Private Declare Function ClipCursor Lib "user32" (ByRef lpRect As Integer) As Integer
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' The bounding rectangle uses the same four-Integer layout as GetWindowRect, and the enhanced
    ''' metafile is stretched to fit it.
    ''' </summary>
    Private Declare Function PlayEnhMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hemf As Integer, ByRef lpRect As Integer) As Integer
    Private Declare Function PlayMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hMF As Integer) As Integer
    Private Declare Function SetMapMode Lib "gdi32" (ByVal hdc As Integer, ByVal nMapMode As Integer) As Integer
    ''' <summary>
    ''' Passing 0 as the last argument means the previous extent is not returned; SetViewportOrgEx
    ''' below takes 0 the same way for the previous origin.
    ''' </summary>
    Private Declare Function SetViewportExtEx Lib "gdi32" (ByVal hdc As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal lpReturnSize As Integer) As Integer
    Private Declare Function SetViewportOrgEx Lib "gdi32" (ByVal hdc As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal lpReturnPoint As Integer) As Integer

    ''' <summary>
    ''' Passing HWND_TOP with SWP_NOSIZE Or SWP_NOMOVE (&amp;H1 Or &amp;H2 = &amp;H3) makes
    ''' SetWindowPos keep the window's position and size and change only its z-order.
    ''' </summary>
    Private Const HWND_TOP As Integer = 0
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const VK_LBUTTON As Integer = &H1
    Private Const BS_SOLID As Integer = 0
    Private Const COLOR_BLACK As Integer = 0
    ''' <summary>
    ''' Aliasing the framework style lets the help button be combined with other MsgBoxStyle values
    ''' by Or.
    ''' </summary>
    Private Const vbMsgBoxHelpButton As Integer = MsgBoxStyle.MsgBoxHelp

    Private Enum PENSTYLE
        PS_SOLID = 0
        PS_DASH = 1
        PS_DOT = 2
        PS_DASHDOT = 3
        PS_DASHDOTDOT = 4
        ''' <summary>
        ''' PS_NULL draws nothing, so a pen of this style hides an outline without changing the
        ''' shape.
        ''' </summary>
        PS_NULL = 5
    End Enum
#End Region

#Region "Constants"
    ' 座標軸の種類（GAStyle の下位 7 ビット、frmAxis の optType_n の番号）：
    ' X 軸だけのもの（4, 5）と Y 軸だけのもの（6, 7, 10, 11）
    Private Enum GraphStyleXYConstants
        ''' <summary>
        ''' A style value has to be masked with &amp;H7F before it is compared with these members;
        ''' for example 10 Or &amp;H80 = 138 masks back to 10, which is LogareBGraph.
        ''' </summary>
        TripleGraph = 4
        LinearConstGraph = 5
        BarGraph = 6
        LinearBGraph = 7
        LogareBGraph = 10
        Log2BGraph = 11
    End Enum

    ' マウス・キーイベントの Shift 引数のビット
    Private Enum VbShiftConstants
        ''' <summary>
        ''' These are separate bits, so one Shift argument can hold several keys; Shift+Ctrl arrives
        ''' as 3 and each key is tested with And.
        ''' </summary>
        vbShiftMask = 1
        vbCtrlMask = 2
        vbAltMask = 4
    End Enum

    ' frmFund.PicLoad の引数（0: ビットマップ, 1: メタファイル）
    Private Enum FrmFundPictypeConstants
        PICTYPE_BITMAP = 0
        PICTYPE_METAFILE = 1
    End Enum

    ' MfMake.GradationMode（0 はグラデーションの角度 0°）
    Private Enum GradationMode
        angle0 = 0
    End Enum

    ' UpdateBunpuGraph などの戻り値
    Private Enum ReturnValue
        ''' <summary>
        ''' Because the members take their values from ErrorOccurred, a result can be compared with
        ''' either enum.
        ''' </summary>
        RET_SUCCESS = ErrorOccurred.ERROR_NONE
        RET_ERROR = ErrorOccurred.ERROR_OCCURRED
    End Enum

    ' DoMenuPaste の貼り付け位置（1: ガイド線の位置）
    Private Const GUIDELINE As Integer = 1
    ' 文字列を中央・中段にそろえる
    Private Const TA_MIDDLECENTER As Integer = TextAlignConstants.TA_HCENTER Or TextAlignConstants.TA_VCENTER
    ' 1 インチあたりの図形の単位（96 dpi の画素）。印刷するヘッダーの位置を
    ' プリンタの画素から図形の単位に直す
    Private Const MENU_LINESTYLE_WIDTH As Integer = 96
    ' 線種メニューの画像の左余白
    Private Const MENU_LINESTYLE_LEFT As Integer = 4
#End Region

#Region "Fields"
    ' 一度チェックボックスをオンにしたら表示しないメッセージのフラグ、前回の入力値
    Private sTrapezoidRatio As String ' 台形変形の割合
    Private sPlgHorzAngle As String ' 水平傾斜角度
    Private sPlgVertAngle As String ' 垂直傾斜角度
    Private bNoConfRotateAtGuide As Boolean ' ガイドを基準に回転の確認
    Private bNoConfGridSize5 As Boolean ' グリッドサイズ 5 の説明
    Private bInMouseWheel As Boolean ' マウスホイールの再入防止
    Private bInZoomUp As Boolean ' ZoomUp の再入防止
    Private bInZoomDown As Boolean ' ZoomDown の再入防止
    Private bNoConfFitSource As Boolean ' 関数近似の元データの説明
    Private nDivGuideChoice As Integer ' ガイド線で分離するときの選択
    Private rectLastFormBounds As Rectangle ' 前回の Resize のときのフォームの位置とサイズ
    Private bNoConfImageRect As Boolean ' 切り取り範囲の説明
    Private sInterpolateDivisions As String ' 頂点間の分割数
    Private bNoConfFuncPaste As Boolean ' 関数へのクリップボードの貼り付けの説明
    Private bNoConfManyPoints As Boolean ' 10 万点以上のデータの確認
    Private bNoConfDuplicatePoints As Boolean ' データ点の重複の確認
    Private ansDuplicatePoints As MsgBoxResult ' データ点の重複の確認の答え
    Private rectDrawPlot As Rectangle ' 前回の frmDrawPlot の位置とサイズ

    ' フォントボタンに表示するフォント名とサイズ、その色
    Private sButtonFontName As String
    Private vButtonFontSize As Single
    Private cButtonFontNameColor As Color = Color.Black
    Private cButtonFontSizeColor As Color = Color.Black

    ' テーブルのセルのコピー先
    Private nCellColIndex As Integer
    Private nCellRowIndex As Integer

    ' ステータスバーの印刷・マスターパネルの状態
    Private bPanelPrintChecked As Boolean
    Private bPanelMasterChecked As Boolean

    ''' <summary>
    ''' The tag is the line break inside message text passed to GMsgBox, as in NeedGuide.
    ''' </summary>
    Private ReadOnly gNewLine As String = "<BR>"

    ' ページメニューの「ここに貼り付け」の位置
    Private ClipPasteX As Single
    Private ClipPasteY As Single
    ' クリップボードのテキストの長さ（長いときは確認を間引く）
    Private nClipTextLength As Integer
    Private nClipCheckSkip As Integer
    Private bTimerBusy As Boolean

    ' ワークシートの統計表示
    Private bStatusSum As Boolean
    Private bStatusMean As Boolean
    Private bStatusMin As Boolean
    Private bStatusMax As Boolean
    Private rectSheet As Rectangle
    Private bNoConfGroup As Boolean

    ' データ貼り付けの方向の選択（bNoConfPasteDirection がオンなら前回の選択を使う）
    Private nPasteDirection, nPasteDirection2, nPasteDirection3, nPasteDirection4, nPasteDirection5 As Integer
    Private bNoConfPasteDirection, bNoConfPasteDirection2, bNoConfPasteDirection3, bNoConfPasteDirection4, bNoConfPasteDirection5 As Boolean

    ' マウスカーソル
    Private curTrash As Cursor
    Private curPointMove() As Cursor
    Private curPointMoveNS() As Cursor
    Private curPointMoveEW() As Cursor
    Private curPointMoveLocked() As Cursor
    Private curPointMoveRow() As Cursor
    Private curPointMoveCol() As Cursor
    Private curBindPt() As Cursor
    Private curAddPt() As Cursor
    Private curSepPt() As Cursor
    ''' <summary>
    ''' Starts as the default arrow rather than Nothing, so it can be assigned to a Cursor property
    ''' before anything changes it.
    ''' </summary>
    Private myWaitCursor As Cursor = Cursors.Default

    ' 頂点移動中の位置
    Private bWhenMove As Boolean
    Private XWhenMove As Single
    Private YWhenMove As Single

    ' フォームの幅によるツールボタンの表示の閾値
    Private nWindowWidth1, nWindowWidth2, nWindowWidth3, nWindowWidth4 As Integer

    Private bAlphaHide As Boolean
    Private bF2MenuByKey As Boolean
    Private ToolButton As ToolStripButton
    Private ToolButtonPoint As Point
    ''' <summary>
    ''' Starts empty rather than Nothing, so Len and string comparisons work before an animation
    ''' object is named.
    ''' </summary>
    Private AnimObjName As String = ""
    Private ProcName As String
    Private ErrStack As String
    ' 基本図形のデータ読み込み元（0: ファイル, 1: クリップボード）
    Private nReadFromFlag As Integer

    ' 印刷
    Private PrintPageList As String
    Private PrintDivision As Integer
    Private nPrintTarget As Integer
    Private PrintingPage As Integer
    Private CurrentPage As Integer
    Private prt_AllPresen As Integer
    Private prt_Background As Integer
#End Region

    ' VB の Format（2 引数）。1 引数の Format(Single) は座標の書式
    Private Function Format(ByVal Expression As Object, ByVal Style As String) As String
        ' Delegating to Strings.Format gives VB-style format strings such as "0.00" for any
        ' two-argument Format call made inside this class.
        Return Strings.Format(Expression, Style)
    End Function

    ' 現在のページで選択されているオブジェクトの数
    Private ReadOnly Property SelectedNum() As Integer
        Get
            Dim n As Integer = 0
            ' Only top-level objects on the current page are counted: a selected object with a
            ' parent is skipped, so members of a group do not add to the count.
            For Each m As MfMake In MfCollection(MfPage)
                If m.NoParent AndAlso m.Selected Then n += 1
            Next m
            Return n
        End Get
    End Property

    ' エラーの内容を表示する
    Private Sub ErrMsgBox(ByVal sProc As String)
        ' Err.Description is read before Err.Clear, and clearing it afterwards keeps a later check
        ' of Err.Number from seeing the error that was just reported.
        Call GMsgBox(sProc & "<BR 2>" & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        Err.Clear()
    End Sub

    ' アクティブオブジェクトがないときのメッセージ
    Private Sub MsgNoActiveObject(ByVal nKind As Integer)
        ' Only 1 selects the message that mentions a reference object; 0 or any other value gets
        ' the general message.
        Select Case nKind
            Case 1
                Call GMsgBox("基準となるアクティブオブジェクトがありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Case Else
                Call GMsgBox("アクティブオブジェクトがありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Select
    End Sub

    ' ガイド線が必要なコマンドでガイド線が非表示のとき
    Private Sub NeedGuide()
        Call GMsgBox("このコマンドはガイド線を基準にします。<BR>ガイド線を表示してから実行してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ' 印刷ダイアログの値を変更があったときだけ設定する
    Private Sub LetIntegerEdit(ByRef nTarget As Integer, ByVal nValue As Integer)
        ' bEditFlag is only ever set to True here, never reset; for example a target of 3 given 3
        ' leaves both the target and the flag as they were. The other three Let methods follow the
        ' same rule.
        If nTarget <> nValue Then nTarget = nValue : bEditFlag = True
    End Sub

    Private Sub LetStringEdit(ByRef sTarget As String, ByVal sValue As String)
        If sTarget <> sValue Then sTarget = sValue : bEditFlag = True
    End Sub

    Private Sub LetBooleanEdit(ByRef bTarget As Boolean, ByVal bValue As Boolean)
        If bTarget <> bValue Then bTarget = bValue : bEditFlag = True
    End Sub

    Private Sub LetSingleEdit(ByRef vTarget As Single, ByVal vValue As Single)
        If vTarget <> vValue Then vTarget = vValue : bEditFlag = True
    End Sub

    ' テーブルを編集中の範囲の一覧（pubRange）に加える
    Private Sub AddRange(ByVal s As String)
        ' Nothing is recorded while the range list has not been created.
        If pubRange Is Nothing Then Exit Sub
        ' Empty strings are ignored, and Contains compares whole strings exactly, so the same
        ' range is never listed twice.
        If Len(s) > 0 AndAlso Not pubRange.Contains(s) Then pubRange.Add(s)
    End Sub

    ' キャンバスで使うマウスカーソル（各 2 つ：通常と反転表示）
    Private Sub InitCursors()
        ' Each call builds a two-element array in which both entries are new Cursor objects on the
        ' same system cursor handle, so the two states start out looking identical.
        Dim mk = Function(c As Cursor) As Cursor()
                     Return New Cursor() {New Cursor(c.Handle), New Cursor(c.Handle)}
                 End Function
        curLine = mk(Cursors.Cross) : curLineX = mk(Cursors.Cross)
        curPointMove = mk(Cursors.SizeAll) : curPointMoveNS = mk(Cursors.SizeNS) : curPointMoveEW = mk(Cursors.SizeWE)
        curPointMoveLocked = mk(Cursors.No) : curPointMoveRow = mk(Cursors.HSplit) : curPointMoveCol = mk(Cursors.VSplit)
        curPointTblCopy = mk(Cursors.UpArrow) : curMove = mk(Cursors.SizeAll) : curMoveLocked = mk(Cursors.No)
        curRange = mk(Cursors.Cross) : curBindPt = mk(Cursors.Hand) : curAddPt = mk(Cursors.Cross)
        curDelPt = mk(Cursors.Cross) : curDelPtX = mk(Cursors.Cross) : curSepPt = mk(Cursors.Cross)
        curAffine = mk(Cursors.SizeAll) : curRotate = mk(Cursors.SizeAll) : curPlgHorz = mk(Cursors.SizeWE)
        curPlgVert = mk(Cursors.SizeNS) : curSpuit = mk(Cursors.Cross) : curCopy = mk(Cursors.UpArrow)
        ' The trash cursor is a single Cursor rather than an array, so it has only one state.
        curTrash = New Cursor(Cursors.No.Handle)
    End Sub
End Class
