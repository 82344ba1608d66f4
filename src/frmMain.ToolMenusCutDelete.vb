' Handles the drawing-tool commands, the function and fit dialog, form start-up, graph-axis
' conversion, and cut, copy and delete of the figures selected on the current page. Each toolbar
' button forwards to its menu item, and each menu handler stores the item caption in
' pubDialogTitle, passes a FigTypeConstants value to FigTypeTask and then calls EndMenu.
' GetFunctionData fills the default frmFunc2 instance from the active figure or from defaults,
' shows it modally, and writes the values back into an existing or new MfMake, keeping at most one
' data-source child under it. Cut runs CopyMfItem and then DoMenuDelete; both scan
' MfCollection(MfPage), and the ClipCollection that CopyMfItem builds is what txtLink_TextChanged
' saves on request. ConvertGraphAxis changes the active axis first and then applies the same
' change to every other selected top-level axis group.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Devices
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a new frmPicShow, centres it and captions it with s, then gives it the current page
    ''' and the active figure's bounds, each rounded with CInt2. MfActive must be set, because its
    ''' MinX/MaxX/MinY/MaxY are read. The timer is enabled as the last step, after the page and all
    ''' four range values are assigned. The form is not shown here.
    ''' </summary>
    Private Sub DoGroupPicture(ByVal s As String)
        ' 図形表示フォームを設定する
        Dim Name As New frmPicShow
        ' 図形表示フォームを中央に配置する
        CenterAlign(Name, DLG_VERTPOS.DVP_Center)
        Name.Text = s
        Name.Page = MfPage
        Name.RangeMinX = CInt2(MfActive.MinX)
        Name.RangeMaxX = CInt2(MfActive.MaxX)
        Name.RangeMinY = CInt2(MfActive.MinY)
        Name.RangeMaxY = CInt2(MfActive.MaxY)
        Name.Timer1.Enabled = True
    End Sub
    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（直線）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuToolLine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolLine.Click
        ' The caption of the item that fired the event goes into pubDialogTitle before the tool
        ' changes. The line tool is then selected through FigTypeTask, and EndMenu runs last.
        pubDialogTitle = GetMenuName(eventSender)
        FigTypeTask(FigTypeConstants.FIG_LINE)
        EndMenu()
    End Sub

    '----------------------------------------------------------------------
    ' 図形操作コマンドツール（ポインタツール）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuToolPointer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolPointer.Click
        ' Same sequence as the line tool, but it selects FIG_POINTER. DoMenuDelete also selects
        ' FIG_POINTER when it finishes or is cancelled.
        pubDialogTitle = GetMenuName(eventSender)
        FigTypeTask(FigTypeConstants.FIG_POINTER)
        EndMenu()
    End Sub
    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（フリーハンド）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuToolCurve_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolCurve.Click
        ' Freehand tool. It keeps the same order of steps: set the title, select the tool, end the
        ' menu.
        pubDialogTitle = GetMenuName(eventSender)
        FigTypeTask(FigTypeConstants.FIG_CURVE)
        EndMenu()
    End Sub
    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（基本図形（四角形・楕円）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuToolFundamental_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolFundamental.Click
        ' Rectangle/ellipse tool. MenuToolAxis_Click selects this same FIG_FUNDAMENTAL type, but
        ' it sets FundExtra first and skips the title and EndMenu steps.
        pubDialogTitle = GetMenuName(eventSender)
        FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
        EndMenu()
    End Sub
    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（関数）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuToolFunc1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolFunc1.Click
        ' FIG_FUNC1 is the type that later makes GetFunctionData call DialogUpdate(True).
        pubDialogTitle = GetMenuName(eventSender)
        FigTypeTask(FigTypeConstants.FIG_FUNC1)
        EndMenu()
    End Sub
    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（関数近似）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuToolFunc2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolFunc2.Click
        ' FIG_FUNC2 makes GetFunctionData call DialogUpdate(False).
        pubDialogTitle = GetMenuName(eventSender)
        FigTypeTask(FigTypeConstants.FIG_FUNC2)
        EndMenu()
    End Sub

    '----------------------------------------------------------------------
    ' 図形操作コマンドツール（ポインタ）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub btnPointer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPointer.Click
        ' PerformClick raises the menu item's own Click event with the menu item as sender. Button
        ' and menu therefore share one handler, and pubDialogTitle takes the menu item's caption,
        ' not the button's.
        MenuToolPointer.PerformClick()
    End Sub

    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（直線）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub btnLine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLine.Click
        ' Forwards to the line menu item, so this button has no logic of its own to keep in step.
        MenuToolLine.PerformClick()
    End Sub

    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（フリーハンド）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub btnCurve_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCurve.Click
        ' Forwards to the freehand menu item.
        MenuToolCurve.PerformClick()
    End Sub

    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（基本図形（四角形・楕円））の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub btnFundamental_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFundamental.Click
        ' Forwards to the rectangle/ellipse menu item.
        MenuToolFundamental.PerformClick()
    End Sub

    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（関数）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub btnFunc1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc1.Click

        ' Forwards to the function menu item.
        MenuToolFunc1.PerformClick()


    End Sub
    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（関数近似）の実行
    '  入  力：sender - 起動したメニュー/ツールボタン
    '          e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub btnFunc2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc2.Click
        ' Forwards to the function-fit menu item.
        MenuToolFunc2.PerformClick()
    End Sub
    '----------------------------------------------------------------------
    ' ダイアログボックス（関数作成）あるいは関数近似 (frmFunc2)から
    ' のデータ転送
    '  入  力：frmFunc2 - 関数の定義データ
    ' MfActiveの定義データが必要
    ' frmFunc2の定義データに基づき再作図
    ' 出  力：True - 設定された, False - キャンセルされた
    '----------------------------------------------------------------------
    Private Function GetFunctionData(ByVal ft As FigTypeConstants, Optional ByRef bConvert As Boolean = False) As Boolean
        ' MfObj is the figure the dialog edits. When the active figure is a group, it is the
        ' group's first child (index 1 of Children); otherwise it is the active figure itself.
        Dim MfObj As MfMake
        Dim MfData As MfMake
        Dim ResponseMsg As String
        ' フォームを取得
        Dim fFunc2 As frmFunc2 = frmFunc2
        Dim i As Integer
        Dim Resp$
        ' 設定するデータの取得
        If MfActive IsNot Nothing Then
            If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                MfObj = MfActive.Children.Item(1)
            Else
                MfObj = MfActive
            End If
        End If
        ' ダイアログボックスに表示
        With fFunc2
            ' The convert path reads every field from MfObj, so it needs MfActive to be set. The
            ' new-function path never reads MfObj before it replaces it.
            If bConvert Then
                ' 属性を図形から取得し、関数作成ダイアログボックスへ転送
                .txtLimX1.Text = MfObj.LimX1Str      '			ylimX1
                .txtLimX2.Text = MfObj.LimX2Str      '			ylimX2
                .txtLimY1.Text = MfObj.LimY1Str      '			ylimY1
                .txtLimY2.Text = MfObj.LimY2Str      '			ylimY2
                .KeepLimit = MfObj.KeepLimit '			KeepLimit
                .txtLoop.Text = MfObj.LoopStr    '			Random
                .txtComment.Text = MfObj.CommentStr  '			ExpComment
                .chkClosed.Checked = MfObj.Closed                   'ExpClosed
                .chkExchange.Checked = MfObj.ExchangeXY             'ExpExchangeXY
                ' The "user axis" box is the inverse of AutoRange, and the write-back converts it
                ' back with Not.
                .chkUserAxis.Checked = Not MfObj.AutoRange
                .txtPoints.Text = MfObj.PointStr '			ExpPoints
                .txtMin.Text = MfObj.MinStr          '			ExpMin
                .txtMax.Text = MfObj.MaxStr          '			ExpMax
                .txtXFunc.Text = MfObj.XFuncStr      '			ExpXFunc
                .txtYFunc.Text = MfObj.YFuncStr      '			ExpYFunc
                .chkLogX.Checked = MfObj.LogX
                .chkLogY.Checked = MfObj.LogY
                .cmdString.Tag = MfObj.Caption '			ExpCaption
                .ExtraSpacing = MfObj.TextCharacterExtra
                ' Only the first child is checked. If it is a FIG_DATASOURCE, its points are
                ' copied into the dialog's arrays at indices 0 to DataCount-1. In every other case
                ' OrgDataCount is 0, which the write-back treats as "no fit source".
                If MfObj.ChildrenCount > 0 Then
                    MfData = MfObj.Children.Item(1)
                    If MfData.FigType = FigTypeConstants.FIG_DATASOURCE Then
                        'グラフソースを取り込む
                        .OrgDataCount = MfData.DataCount
                        For i = 0 To MfData.DataCount - 1
                            .orgDataX(i) = MfData.DataX(i)
                            .OrgDataY(i) = MfData.DataY(i)
                        Next i
                    Else
                        .OrgDataCount = 0
                    End If
                Else
                    .OrgDataCount = 0
                End If
            Else
                ' 属性を初期化
                .txtMin.Clear() '			ExpMin
                .txtMax.Clear()              '			ExpMax
                .txtXFunc.Clear()            '			ExpXFunc
                .txtYFunc.Clear()            '			ExpYFunc
                .txtLoop.Clear() '			Random
                .txtComment.Clear()          '			ExpComment
                .chkClosed.Checked = False   '			ExpClosed
                .chkExchange.Checked = False '			ExpExchangeXY
                .txtPoints.Text = "200" '			ExpPoints
                .cmdString.Tag = ""          '			ExpCaption
                .ExtraSpacing = 0
                .KeepLimit = 0               '			KeepLimit
                .OrgDataCount = 0
                ' When no axis has been copied into the dialog, the limits reset to X 0–100 and Y
                ' 0–100 with linear scales. When one has, the limit text already in the boxes is
                ' kept and the user-axis box is ticked.
                If .AxisCopied = False Then
                    .txtLimX1.Text = "0" '			ylimX1
                    .txtLimX2.Text = "100"       '			ylimX2
                    .txtLimY1.Text = "0" '			ylimY1
                    .txtLimY2.Text = "100"       '			ylimY2
                    .txtLoop.Clear() '			Random
                    .chkLogX.Checked = False
                    .chkLogY.Checked = False
                    .chkUserAxis.Checked = False
                Else
                    .chkUserAxis.Checked = True
                End If

            End If
            ' Passes True only for FIG_FUNC1, so the dialog is set up differently for a function
            ' and for a function fit.
            .DialogUpdate((ft = FigTypeConstants.FIG_FUNC1))
            ' ダイアログボックスを中央に表示
            CenterAlign(frmFunc2, DLG_VERTPOS.DVP_Center)

            ' 関数の定義ダイアログボックスの表示
            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                GetFunctionData = False
                Exit Function
            End If
            ' An existing figure gets an undo point before it is overwritten. A new figure is made
            ' active and given MfTemplate's style through CopyStyle before the dialog values below
            ' are assigned, so those values override anything the style step set.
            If bConvert Then
                SetUndo(Nothing)
            Else
                MfObj = New MfMake
                SetMfActive(MfObj, False)
                CopyStyle(MfObj, MfTemplate)
            End If
            With MfObj
                .FigType = ft
                ' IsLooped is reset on every accepted edit, whatever it held before.
                .IsLooped = False
                .LoopStr = fFunc2.txtLoop.Text
                .MinStr = fFunc2.txtMin.Text
                .MaxStr = fFunc2.txtMax.Text
                .PointStr = fFunc2.txtPoints.Text
                .XFuncStr = fFunc2.txtXFunc.Text
                .YFuncStr = fFunc2.txtYFunc.Text
                .LimX1Str = fFunc2.txtLimX1.Text
                .LimX2Str = fFunc2.txtLimX2.Text
                .LimY1Str = fFunc2.txtLimY1.Text
                .LimY2Str = fFunc2.txtLimY2.Text
                .KeepLimit = fFunc2.KeepLimit
                .CommentStr = fFunc2.txtComment.Text
                .Closed = fFunc2.chkClosed.Checked
                .ExchangeXY = fFunc2.chkExchange.Checked
                .AutoRange = Not (fFunc2.chkUserAxis.Checked)
                .LogX = fFunc2.chkLogX.Checked
                .LogY = fFunc2.chkLogY.Checked
                .Caption = CStr(fFunc2.cmdString.Tag)
                .TextCharacterExtra = fFunc2.ExtraSpacing
                ' With fit data present, the figure ends up with a FIG_DATASOURCE child as its
                ' first child. An existing source child is reused; any other first child causes
                ' all children to be deleted and a new source to be added.
                If fFunc2.OrgDataCount > 0 Then
                    ' The hint shows only when a data-source child is first created and the user
                    ' has not ticked the box that suppresses it. bNoConfFitSource records that box.
                    If .ChildrenCount = 0 And bNoConfFitSource = False Then
                        frmMsgBox.SetFeedback()
                        GMsgBox("関数近似の元データを表示するには、[編集]メニューの[頂点の図形]→[編集]コマンドを利用してください。", vbInformation, "", Nothing, 0) : bNoConfFitSource = frmMsgBox.Checked
                    End If
                    ' A new source child is linked in both directions (MfParent and Children) and
                    ' registered in the page list through AddMfItemBefore relative to its parent.
                    If .ChildrenCount = 0 Then
                        MfData = New MfMake
                        MfData.FigType = FigTypeConstants.FIG_DATASOURCE
                        MfData.MfParent = MfObj
                        MfObj.Children.Add(MfData, Nothing, Nothing, Nothing)
                        AddMfItemBefore(MfData, MfObj)
                    Else
                        MfData = .Children.Item(1)
                        If MfData.FigType <> FigTypeConstants.FIG_DATASOURCE Then
                            .DeleteChildren(False)
                            MfData = New MfMake
                            MfData.FigType = FigTypeConstants.FIG_DATASOURCE
                            MfData.MfParent = MfObj
                            MfObj.Children.Add(MfData, Nothing, Nothing, Nothing)
                            AddMfItemBefore(MfData, MfObj)
                        End If
                    End If
                    ' The source is cleared before reloading, so its contents match the dialog
                    ' exactly. For example, 5 dialog points replace 12 older ones instead of being
                    ' appended to them. Each value is converted to Single.
                    MfData.ClearData()
                    For i = 0 To fFunc2.OrgDataCount - 1
                        MfData.AddData(CSng(fFunc2.orgDataX(i)), CSng(fFunc2.OrgDataY(i)))
                    Next i
                Else
                    ' Without fit data, any children are removed, so a function that loses its
                    ' source keeps no stale data child.
                    If .ChildrenCount > 0 Then
                        .DeleteChildren(False)
                    End If
                End If
            End With
            ' Only the local reference is cleared; the default frmFunc2 instance itself remains.
            fFunc2 = Nothing
            ' An invisible line would draw nothing, so the user is asked for a colour, with
            ' "0,0,0" offered as the default. An empty reply (Cancel) leaves the line invisible.
            ' Any other reply sets a solid line in the colour ToColor derives from it.
            If MfObj.LineStyle = LineStyleConstants.Invisible Then
                With frmInput
                    .ColButton1.Visible = True
                    .ColButton1.Color = 0
                    ResponseMsg = "線の色が透明に設定されています。線の色を指定してください。<BR 2><Blue>[キャンセル]</Col>を選択すると、そのまま透明の関数オブジェクトを作ります。"
                    Resp = Narrow(GInputBox(Nothing, ResponseMsg, "", "0,0,0", "", "", False))
                    If Len(Resp) > 0 Then
                        MfObj.LineStyle = LineStyleConstants.Solid
                        MfObj.LineColor = ToColor(Resp)
                    End If
                End With
            End If
            ' Once the dialog is accepted the result is always True, whether or not a colour was
            ' entered.
            bEditFlag = True
            Return True
        End With
    End Function

    '----------------------------------------------------------------------
    ' フォームの初期化
    '----------------------------------------------------------------------
    Public Sub New()
        ' PrtHeader, UndoCollection and MenuHeaderFooters all get an upper bound of SM_CXHSCROLL -
        ' 1, so the three arrays have the same number of elements.
        PrtHeader = New HeaderFooter(SM_CXHSCROLL - 1) {}
        ProcName = ""
        bPanelPrintChecked = True
        bPanelMasterChecked = False
        MfTemplate = New MfMake
        mmExtract = Nothing
        mmRange = Nothing
        MfDrawing = Nothing
        ' Each transform array has four elements, indices 0 to 3.
        XTransformX = New Single(3) {}
        XTransformY = New Single(3) {}
        btnColorSelected = Nothing
        UndoCollection = New MfPageObj(SM_CXHSCROLL - 1) {}
        ' Each cursor array has two slots, indices 0 and 1.
        curLine = New System.Windows.Forms.Cursor(1) {}
        curLineX = New System.Windows.Forms.Cursor(1) {}
        curPointMove = New System.Windows.Forms.Cursor(1) {}
        curPointMoveNS = New System.Windows.Forms.Cursor(1) {}
        curPointMoveEW = New System.Windows.Forms.Cursor(1) {}
        curPointMoveLocked = New System.Windows.Forms.Cursor(1) {}
        curPointMoveRow = New System.Windows.Forms.Cursor(1) {}
        curPointMoveCol = New System.Windows.Forms.Cursor(1) {}
        curPointTblCopy = New System.Windows.Forms.Cursor(1) {}
        curMove = New System.Windows.Forms.Cursor(1) {}
        curMoveLocked = New System.Windows.Forms.Cursor(1) {}
        curRange = New System.Windows.Forms.Cursor(1) {}
        curBindPt = New System.Windows.Forms.Cursor(1) {}
        curAddPt = New System.Windows.Forms.Cursor(1) {}
        curDelPt = New System.Windows.Forms.Cursor(1) {}
        curDelPtX = New System.Windows.Forms.Cursor(1) {}
        curSepPt = New System.Windows.Forms.Cursor(1) {}
        curAffine = New System.Windows.Forms.Cursor(1) {}
        curRotate = New System.Windows.Forms.Cursor(1) {}
        curPlgHorz = New System.Windows.Forms.Cursor(1) {}
        curPlgVert = New System.Windows.Forms.Cursor(1) {}
        curSpuit = New System.Windows.Forms.Cursor(1) {}
        curCopy = New System.Windows.Forms.Cursor(1) {}
        MenuHeaderFooters = New System.Windows.Forms.ToolStripMenuItem(SM_CXHSCROLL - 1) {}
        InitializeComponent()
        ' From here on, errors are ignored and execution continues with the next statement. A
        ' failure in the directory change, OS detection or width arithmetic therefore never stops
        ' the form from being built.
        On Error Resume Next
        ' Sets the current drive and folder to the application folder, so relative paths used
        ' later resolve against it.
        ChDrive(My.Application.Info.DirectoryPath)
        ChDir(My.Application.Info.DirectoryPath)
        GetOSVersion()
        pubThemed = True
        ' The width is the button's left edge plus one and a half button widths. For example, Left
        ' 300 and Width 24 give 336; with a 24-wide btnVertexAdd and a 6-wide separator,
        ' nWindowWidth2 is then 336 - 96 - 6 = 234. nWindowWidth3 and nWindowWidth4 follow the
        ' same pattern with btnZoom and btnRotateL.
        nWindowWidth1 = CInt2(btnPageLast.Bounds.Left + 1.5 * btnPageLast.Bounds.Width)
        nWindowWidth2 = nWindowWidth1 - 4 * btnVertexAdd.Width - ToolStripSeparator71.Width
        nWindowWidth3 = CInt2(btnZoom.Bounds.Left + 1.5 * btnZoom.Bounds.Width)
        nWindowWidth4 = nWindowWidth3 - 4 * btnRotateL.Width - ToolStripSeparator77.Width
    End Sub

    '----------------------------------------------------------------------
    ' 図形作成コマンドツール（座標軸）の実行
    '----------------------------------------------------------------------
    Private Sub MenuToolAxis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolAxis.Click
        ' FundExtra must be set before FigTypeTask, so the fundamental tool starts in its axis
        ' variant. Unlike the other tool handlers, this one sets no pubDialogTitle and calls no
        ' EndMenu.
        FundExtra = FundExtraConstants.FUND_EX_AXIS
        FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)

    End Sub
    '----------------------------------------------------------------------
    ' 座標軸の変換とマップ
    '  入　力：nGiven - 0: ダイアログで指定, 1: X軸を指定, 2: Y軸を指定
    '          given* - 指定する座標軸の範囲・対数・目盛
    '----------------------------------------------------------------------

    Private Sub ConvertGraphAxis(Optional ByVal nGiven As Integer = 0, Optional ByVal givenX1New As String = "", Optional ByVal givenY1New As String = "",
                                Optional ByVal givenX2New As String = "", Optional ByVal givenY2New As String = "", Optional ByVal givenLogX As Boolean = False,
                                Optional ByVal givenLogY As Boolean = False, Optional ByVal givenGAX As String = "", Optional ByVal givenGAY As String = "")
        ' nGiven is used as bit flags: 1 changes the X axis, 2 changes the Y axis, 3 changes both.
        ' 0 takes every value from the GraphAxis dialog instead.
        Dim eX1New As String
        Dim eY1New As String
        Dim eX2New As String
        Dim eY2New As String
        Dim bLogXNew As Boolean
        Dim bLogYNew As Boolean
        Dim oX1 As String
        Dim oY1 As String
        Dim oX2 As String
        Dim oY2 As String
        Dim bLogX As Boolean
        Dim bLogY As Boolean
        Dim sGAData As String
        Dim sX1 As MsgBoxResult
        Dim sY1 As MsgBoxResult
        Dim sX2 As MsgBoxResult
        Dim sY2 As MsgBoxResult
        Dim rX1 As MsgBoxResult
        Dim rY1 As MsgBoxResult
        Dim bLessMsg As Boolean
        Dim MfAct As MfMake
        '座標系の確認
        MfAct = MfActive
        oX1 = MfAct.LimX1Str
        oY1 = MfAct.LimY1Str
        oX2 = MfAct.LimX2Str
        oY2 = MfAct.LimY2Str
        bLogX = MfAct.LogX
        bLogY = MfAct.LogY
        If nGiven > 0 Then
            eX1New = givenX1New
            eY1New = givenY1New
            eX2New = givenX2New
            eY2New = givenY2New
            bLogXNew = givenLogX
            bLogYNew = givenLogY
            With MfActive
                ' 関数のときグラフ軸情報は関数作成時に設定されている点に注意
                If (nGiven And 1) = 1 Then
                    .LimX1Str = givenX1New
                    .LimX2Str = givenX2New
                    .LogX = givenLogX
                    sGAData = .GAXData
                    ' Only tick origin, tick and sub-tick are taken from givenGAX. The rest of the
                    ' existing GAXData string is kept as it is.
                    SetGATickOrg(sGAData, GetGATickOrg(givenGAX))
                    SetGATick(sGAData, GetGATick(givenGAX))
                    SetGASubTick(sGAData, GetGASubTick(givenGAX))
                    .GAXData = sGAData
                End If
                If (nGiven And 2) = 2 Then
                    .LimY1Str = givenY1New
                    .LimY2Str = givenY2New
                    .LogY = givenLogY
                    sGAData = .GAYData
                    SetGATickOrg(sGAData, GetGATickOrg(givenGAY))
                    SetGATick(sGAData, GetGATick(givenGAY))
                    SetGASubTick(sGAData, GetGASubTick(givenGAY))
                    .GAYData = sGAData
                End If

            End With
            UpdateGraphAxis(MfActive, False)
        Else
            '座標系を指定
            If GraphAxis(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0) = False Then Exit Sub
            With MfActive
                eX1New = .LimX1Str
                eY1New = .LimY1Str
                eX2New = .LimX2Str
                eY2New = .LimY2Str
                bLogXNew = .LogX
                bLogYNew = .LogY
            End With
        End If
        'すべての図形の変換
        Redraw(False)
        With MfActive
            GraphAxisMapping(MfActive, sX1, sY1, sX2, sY2, rX1, rY1, oX1, oY1, oX2, oY2, bLogX, bLogY,
                                      .LimX1Str, .LimY1Str, .LimX2Str, .LimY2Str, .LogX, .LogY, False, 0)
        End With
        ' Lets pending window messages run before the loop over the other axes starts.
        System.Windows.Forms.Application.DoEvents()
        ' The first other axis that qualifies switches to the wait cursor and records a single
        ' undo point, so one undo step covers every axis changed in this loop. bLessMsg still
        ' being True at the end means no other axis was touched.
        bLessMsg = True
        Dim i As MfMake
        For Each i In MfCollection(MfPage)
            ' Targets are selected, top-level groups whose FundType is "axis". The active axis is
            ' skipped because it was already converted above.
            If (i.Selected And i.NoParent) AndAlso (i.FigType = FigTypeConstants.FIG_GROUP And i.FundType = "axis") Then
                If i Is MfActive Then
                Else
                    If bLessMsg Then
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        SetUndo(Nothing)
                        bLessMsg = False
                    End If
                    With i '親関数を指定
                        ' Each axis's own old limits are saved before they are overwritten, so its
                        ' mapping starts from its own system, not the active one.
                        oX1 = .LimX1Str
                        oY1 = .LimY1Str
                        oX2 = .LimX2Str
                        oY2 = .LimY2Str
                        bLogX = .LogX
                        bLogY = .LogY

                        ' With nGiven = 0, both axes are replaced, along with line width, grid
                        ' width and colour, style, and the full tick data from the active axis.
                        ' With nGiven > 0, only the flagged axis changes, and only its three tick
                        ' fields.
                        If nGiven = 0 Or (nGiven And 1) = 1 Then
                            .LimX1Str = eX1New
                            .LimX2Str = eX2New
                            .LogX = bLogXNew
                        End If
                        If nGiven = 0 Or (nGiven And 2) = 2 Then
                            .LimY1Str = eY1New
                            .LimY2Str = eY2New
                            .LogY = bLogYNew
                        End If
                        If nGiven = 0 Then
                            .LineWidth = MfActive.LineWidth
                            .GAGridWidth = MfActive.GAGridWidth
                            .GAGridColor = MfActive.GAGridColor
                            .GAStyle = MfActive.GAStyle
                            .GAXData = MfActive.GAXData
                            .GAYData = MfActive.GAYData
                        Else
                            If (nGiven And 1) = 1 Then
                                sGAData = .GAXData
                                SetGATickOrg(sGAData, GetGATickOrg(givenGAX))
                                SetGATick(sGAData, GetGATick(givenGAX))
                                SetGASubTick(sGAData, GetGASubTick(givenGAX))
                                .GAXData = sGAData
                            End If
                            If (nGiven And 2) = 2 Then
                                sGAData = .GAYData
                                SetGATickOrg(sGAData, GetGATickOrg(givenGAY))
                                SetGATick(sGAData, GetGATick(givenGAY))
                                SetGASubTick(sGAData, GetGASubTick(givenGAY))
                                .GAYData = sGAData
                            End If
                        End If
                        UpdateGraphAxis(i, False)
                        GraphAxisMapping(i, sX1, sY1, sX2, sY2, rX1, rY1, oX1, oY1, oX2, oY2, bLogX, bLogY,
                                         .LimX1Str, .LimY1Str, .LimX2Str, .LimY2Str, .LogX, .LogY, False, 0)
                    End With
                End If
            End If
        Next i
        ' Redraws only if at least one other axis changed. The cursor is then reset to the default
        ' in every case.
        If bLessMsg = False Then Redraw(False)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    '----------------------------------------------------------------------
    ' 選択された全てのオブジェクトを「切り取り」する
    '  入力：sender - 起動したメニュー
    '        e      - イベント引数
    '----------------------------------------------------------------------
    Private Sub MenuCut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCut.Click, PMenuCut.Click
        ' Any exception raised inside DoMenuCut is caught and discarded here, so EndMenu still
        ' runs.
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuCut()
        Catch ex As Exception

        End Try
        EndMenu()

    End Sub
    '----------------------------------------------------------------------
    ' 選択された全てのオブジェクトを「切り取り」する
    '  入力：なし
    '  出力：なし
    '----------------------------------------------------------------------
    Private Sub DoMenuCut()

        ' Cut does nothing while a non-default cursor is showing or when nothing is selected.
        ' DoMenuDelete repeats both checks.
        If System.Windows.Forms.Cursor.Current <> System.Windows.Forms.Cursors.Default Then Exit Sub
        If AnySelection() = False Then Exit Sub
        ' Stored clipboard pages are erased before the new cut is recorded. nCopyPage remembers
        ' the source page, and nPastePage is reset to -1.
        If pubClipPageCount > 0 Then EraseClipPageCollection()
        nCopyPage = MfPage
        nPastePage = -1
        '選択された全てのオブジェクトを「コピー」する
        CopyMfItem(1, False)
        '　選択された全てのオブジェクトの「削除」を展開中のページで実行する
        DoMenuDelete()
        ' The link is refreshed only when the copy actually produced objects.
        If ClipCollection.Count > 0 Then
            ClipboardSetLink(Me, LinkInfo)
            CopyFromNowhere = False
        End If
    End Sub
    '----------------------------------------------------------------------
    ' メフィリストの選択されている図形をコピーする
    '  入  力：Mode - 1 : オフセットあり, 0 : オフセットなし
    '----------------------------------------------------------------------
    Private Sub CopyMfItem(ByVal Mode As Integer, Optional ByVal bNoActiveAllowed As Boolean = False)
        ' A non-zero Mode shifts each copied head by (-10, -10). With no active figure the method
        ' returns at once unless bNoActiveAllowed is True. Under On Error Resume Next, a failing
        ' statement is skipped and the copy continues.
        Dim MfObj As MfMake
        Dim Fig As MfMake
        Dim newMfObj As MfMake
        Dim Key As String
        Dim i As MfMake

        On Error Resume Next
        If MfActive Is Nothing Then
            If bNoActiveAllowed = False Then Exit Sub
        End If
        ' Each copy starts a fresh ClipCollection, which replaces the previous clip contents.
        ClipCollection = New MfPageObj
        FullSelection()
        ' IDKey is cleared on every figure of the page, so after the first pass only copied
        ' originals hold a key. That key is the key of their copy in ClipCollection.
        For Each MfObj In MfCollection(MfPage)
            MfObj.IDKey = ""
        Next
        '---------- クリップボードコピー処理開始 -------------------
        '----------- コピーを選択された図形から作る -------------------
        For Each MfObj In MfCollection(MfPage)
            If MfObj.SelectedRelatives Then
                If MfObj.IsHead Then
                    Do
                        newMfObj = New MfMake
                        MfObj.CopyObject(newMfObj, False, False)
                        newMfObj.Selected = MfObj.Selected
                        ' The copy of the active figure is flagged so the active state travels
                        ' with the clip.
                        newMfObj.Activate = (MfObj Is MfActive)
                        ClipCollection.Add(newMfObj, newMfObj.Key, Nothing, Nothing)
                        MfObj.IDKey = newMfObj.Key
                        MfObj = MfObj.MfNext
                    Loop Until MfObj Is Nothing
                End If
            End If
        Next MfObj
        '----------- コピーされたリストの関連を調節する -------------------
        For Each MfObj In MfCollection(MfPage)
            With MfObj
                Key = .IDKey
                If Len(Key) > 0 Then
                    If .HasPrev = True Then
                        ClipCollection.Item(Key).MfPrev = ClipCollection.Item(.MfPrev.IDKey)
                    End If
                    If .HasNext = True Then
                        ClipCollection.Item(Key).MfNext = ClipCollection.Item(.MfNext.IDKey)
                    End If
                    If .HasParent = True Then
                        ClipCollection.Item(Key).MfParent = ClipCollection.Item(.MfParent.IDKey)
                    End If
                    For Each Fig In .Children
                        ClipCollection.Item(Key).Children.Add(ClipCollection.Item(Fig.IDKey), Nothing, Nothing, Nothing)
                    Next Fig
                End If
            End With
        Next
        ' The offset is applied only to head copies.
        If Mode Then
            For Each i In ClipCollection
                If i.IsHead Then
                    i.OffsetData(-10, -10)
                End If
            Next
        End If
        ' The Paste button is enabled exactly when the clip holds at least one object.
        If ClipCollection.Count > 0 Then
            btnPaste.Enabled = True
            ClipboardSetLink(Me, LinkInfo)
        Else
            btnPaste.Enabled = False
        End If

    End Sub
    '----------------------------------------------------------------------
    ' 選択された全てのオブジェクトの「削除」を展開中のページで実行する
    '  入力：なし
    '  出力：なし
    '----------------------------------------------------------------------
    Private Sub DoMenuDelete()
        ' PosRangeLocked is set when any selected top-level figure has both its position and its
        ' vertices locked. VertexRangeLocked is set when any such figure lacks either lock.
        Dim PosRangeLocked As Boolean
        Dim VertexRangeLocked As Boolean
        Dim MfObj As MfMake
        Dim KeepSelection As Boolean
        Dim OldCursor As System.Windows.Forms.Cursor


        If System.Windows.Forms.Cursor.Current <> System.Windows.Forms.Cursors.Default Then Exit Sub
        If AnySelection() = False Then Exit Sub
        OldCursor = Me.Cursor

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try


            '-----------------------------------------------------------------------------------
            ' 選択された図形にロックされたオブジェクトが含まれるかを調べる
            '-----------------------------------------------------------------------------------
            For Each MfObj In MfCollection(MfPage)
                With MfObj
                    If .NoParent And .Selected Then
                        If .PosLocked AndAlso .VertexLocked Then
                            PosRangeLocked = True
                        Else
                            VertexRangeLocked = True
                        End If
                    End If
                End With
            Next
            ' A mix of locked and unlocked figures gives a three-way choice: 0 deletes only
            ' unlocked figures, 1 deletes all, and anything else cancels. A selection that is all
            ' locked gets OK/Cancel, where OK deletes all. With no locked figures, everything is
            ' deleted without asking. KeepSelection True means "delete everything selected".
            If PosRangeLocked Then
                If VertexRangeLocked Then
                    Select Case ChooseBoxEx("オブジェクトの削除", "位置と形状がロックされた図形が含まれています。",
                                "ロックされていない図形だけを削除(&N)*", "すべて削除(&A)", "キャンセル#")
                        Case 0
                            KeepSelection = False
                        Case 1
                            KeepSelection = True
                        Case Else
                            ' Cancelling restores the cursor and switches to the pointer tool, the
                            ' same way the normal exit at the end does.
                            Me.Cursor = OldCursor
                            FigTypeTask(FigTypeConstants.FIG_POINTER)
                            Exit Sub
                    End Select
                Else
                    If GMsgBox("位置と形状がロックされたオブジェクトを削除します。",
                                            MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.OkCancel, "", My.Resources.CUR_TRASH, 0) = MsgBoxResult.Cancel Then
                        Me.Cursor = OldCursor
                        FigTypeTask(FigTypeConstants.FIG_POINTER)
                        Exit Sub
                    End If
                    KeepSelection = True
                End If
            Else
                KeepSelection = True
            End If
            ' The undo point is taken before any removal, so a single undo restores everything
            ' this delete removes.
            SetUndo(Nothing)
            FullSelection()
            If KeepSelection Then
                '------------------------------------------------------------
                ' 選択された親図形を削除する
                '------------------------------------------------------------
                For Each MfObj In MfCollection(MfPage)
                    If MfObj.NoParent And MfObj.SelectedRelatives Then
                        RemoveMfItem(MfObj, True)
                    End If
                Next
                '------------------------------------------------------------
                ' 選択された図形を削除する
                '------------------------------------------------------------
                For Each MfObj In MfCollection(MfPage)
                    If MfObj.SelectedRelatives Then
                        RemoveMfItem(MfObj, True)
                    End If
                Next

            Else
                '------------------------------------------------------------
                ' ロックされていない親図形を削除する
                '------------------------------------------------------------
                For Each MfObj In MfCollection(MfPage)
                    If MfObj.NoParent And MfObj.SelectedRelatives Then
                        ' Only figures locked in both position and vertices are kept. A figure
                        ' with just one of the two locks is still deleted.
                        If MfObj.PosLocked And MfObj.VertexLocked Then

                        Else
                            RemoveMfItem(MfObj, True)
                        End If
                    End If
                Next
                '------------------------------------------------------------
                ' ロックされていない図形を削除する
                '------------------------------------------------------------
                For Each MfObj In MfCollection(MfPage)
                    If MfObj.SelectedRelatives Then
                        If MfObj.PosLocked And MfObj.VertexLocked Then

                        Else
                            RemoveMfItem(MfObj, True)
                        End If
                    End If
                Next
            End If                 'KeepSelection
            ' No figure stays active after a delete. The edit flag is set and the page is redrawn.
            SetMfActive(Nothing, False)
            bEditFlag = True
            Redraw(False)
        Catch ex As Exception
        End Try
        ' The cursor is restored and the pointer tool selected even when an exception was
        ' swallowed above.
        Me.Cursor = OldCursor

        FigTypeTask(FigTypeConstants.FIG_POINTER)
    End Sub

    '----------------------------------------------------------------------
    ' SaveLink
    ' 　説明：リンク要求の時にデータ転送を行う
    '----------------------------------------------------------------------
    Private Sub txtLink_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLink.TextChanged
        ' Text handshake on txtLink. When the text becomes "CLIPREQ", the reply is written back
        ' into the same box: "CLIPNODATA" for an empty clip, "CLIPOK" when SaveClipCollection
        ' returns 0, and "CLIPERR" when it throws. A non-zero return leaves "CLIPREQ" in place.
        ' Writing a reply raises TextChanged again, but the new text is not "CLIPREQ", so the
        ' handler does not loop.
        Dim h As Integer

        If txtLink.Text = "CLIPREQ" Then
            If ClipCollection.Count = 0 Then
                txtLink.Text = "CLIPNODATA"
            Else
                Try
                    h = SaveClipCollection()
                    If h = 0 Then
                        txtLink.Text = "CLIPOK"
                    End If
                Catch
                    ' 例外処理
                    txtLink.Text = "CLIPERR"
                End Try
            End If
        End If
    End Sub

End Class
