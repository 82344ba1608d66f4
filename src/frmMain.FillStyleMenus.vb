' Applies the fill, polygon-fill, gradation, hatch pitch, hatch line width and text alignment
' commands from the popup menus to the figures on the current page, `MfCollection(MfPage)`. Each
' `Let*` routine follows the same order. It records an undo step when `pubUndoLevel` includes
' `UNDOLEVEL_PROP`, then walks the page and sets the property on the selected items. It collects
' the group figures whose drawing depends on that property into `MfPageObj` lists and rebuilds
' them through the `Update*` routines. Finally it copies the value into `MfTemplate`, sets
' `bEditFlag` and calls `Redraw(False)`. `GraphAxis` shows or bypasses the axis dialog,
' `FullSelection` flags whole `MfHead`/`MfNext` chains of selected items, and `FindMfItem` returns
' a figure's 1-based position.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports MetafileComposer.modMain
Imports System.Drawing.Text

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

#Region "塗りつぶしスタイルの設定"
	''' <summary>
	''' Warnings and the alpha dialog come first, so a cancelled dialog exits before any undo step
	''' is recorded or any figure is touched; the chosen style is then written to every selected
	''' item except page and rect areas.
	''' </summary>
	Private Sub LetFillStyle(ByVal fs As modMain.FillStyleConstants)
		' A Static local keeps its value between calls, so once `frmMsgBox.Checked()` returns True
		' after the gradation hint, that hint is not shown again while this form instance lives.
		Static SWMsgShown As Boolean
		' Stays 0 unless the alpha dialog returns a value; it is only written to figures when `fs`
		' is still `FSAlphaBlend` after the dialog.
		Dim NewAlpha As Integer

        ' Hatch styles are picked by enum range, so this depends on `FSHorizontal` through
        ' `FSDiagonalCross` being contiguous; for example FillWidth 6 with FillPitch -5 gives 6 >=
        ' 5 and warns, but the style is still applied afterwards.
        If pubSWFillStyle AndAlso fs >= FillStyleConstants.FSHorizontal AndAlso fs <= FillStyleConstants.FSDiagonalCross Then
            With MfTemplate
                If .FillWidth >= System.Math.Abs(.FillPitch) Then
                    GMsgBox("現在、塗りつぶしのピッチが、塗りつぶし線の太さ以下に設定されています。<BR>指定した塗りつぶしを有効にするには、塗りつぶしのピッチを広げるか、塗りつぶし線を細くするかしてください。<BR 2>塗りつぶしのピッチがマイナスのときは、その絶対値が塗りつぶし線の間隔になります。", _
                        MsgBoxStyle.Information, "", Nothing, 0)
                End If
            End With
        End If
        ' `Tag` is cleared before showing the dialog so a leftover "NA" from an earlier use is not
        ' mistaken for this session's answer; "NA" turns the request into a solid fill.
        If fs = FillStyleConstants.FSAlphaBlend Then
            CenterAlign(frmAlphaFill, DLG_VERTPOS.DVP_Center)
            With frmAlphaFill
                .Tag = Nothing
                If .ShowDialog() <> DialogResult.OK Then Exit Sub
                If CStr(.Tag) = "NA" Then
                    fs = FillStyleConstants.FSSolid
                Else
                    NewAlpha = .FillAlpha
                    ' The ends of the alpha range collapse to plain styles: 0 becomes transparent
                    ' and 255 becomes solid, while a value such as 128 keeps `FSAlphaBlend` with
                    ' `FillAlpha` 128.
                    Select Case NewAlpha
                        Case 0
                            fs = FillStyleConstants.FSTransparent
                        Case 255
                            fs = FillStyleConstants.FSSolid
                    End Select
                End If
            End With
        End If
        ' Every style ordered at or after `FSGradationRight` counts as extended here; the hint is
        ' informational only and the style is applied whether or not the option is on.
        If fs >= FillStyleConstants.FSGradationRight AndAlso Not pubSWFillStyle AndAlso Not SWMsgShown Then
            frmMsgBox.SetFeedback()
            GMsgBox("グラデーションまたは半透明の塗りつぶしを有効にするには[設定]メニューの[メタファイルのオプション]→[拡張スタイルで塗りつぶす]をチェックしてください。", MsgBoxStyle.Information, "", Nothing, 0)
            SWMsgShown = frmMsgBox.Checked()
        End If
		Dim bAloneString As Boolean
		Dim bMfTable As Boolean

		' Taken after the dialogs and before any property change, so the undo step captures the
		' old fill styles.
		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		Dim MfEnum As MfMake
        Dim mm As MfMake
		Dim mfThreeD As MfPageObj = Nothing
        Dim mfBunpu As MfPageObj = Nothing
        Dim mfGraph As MfPageObj = Nothing
        Dim mfDraw As MfPageObj = Nothing

		' Page and rect areas are skipped; each selected group kind goes to its own list, created
		' only when the first such item appears.
		For Each MfEnum In MfCollection(MfPage)
            With MfEnum
                If .GroupSelectedDontCare() AndAlso (.FundType <> "rectarea" And .FundType <> "pagearea") Then

                    .FillStyle = fs
                    '指定が透過のときはアルファも設定
                    If fs = FillStyleConstants.FSAlphaBlend Then .FillAlpha = NewAlpha
                    Select Case .FundType
                        Case "axis"
                            If mfGraph Is Nothing Then mfGraph = New MfPageObj
                            mfGraph.Add(MfEnum, Nothing, Nothing, Nothing)
                        Case "bunpu"
                            If mfBunpu Is Nothing Then mfBunpu = New MfPageObj
                            mfBunpu.Add(MfEnum, Nothing, Nothing, Nothing)
                        Case "threed"
                            If mfThreeD Is Nothing Then mfThreeD = New MfPageObj
                            mfThreeD.Add(MfEnum, Nothing, Nothing, Nothing)
                        Case "draw"
                            If mfDraw Is Nothing Then mfDraw = New MfPageObj
                            mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
                        ' Top-level strings and tables get the style but are not rebuilt; they
                        ' only raise one warning each after the loop.
                        Case "string"
                            'グループ化された文字は対象としない
                            If .MfParent Is Nothing Then bAloneString = True
                        Case "table"
                            If .MfParent Is Nothing Then bMfTable = True
                    End Select
                End If
            End With
		Next MfEnum

		' Rebuild order is 3D plots, graph axes, draw plots, then distribution graphs; each list
		' holds only items selected in the loop above.
		If Not mfThreeD Is Nothing Then
            For Each mm In mfThreeD
                UpdateThreeDPlot(mm)
            Next mm
		End If
		Call UpdateGraphAxes(mfGraph)
		Call UpdateDrawPlots(mfDraw)
		If Not mfBunpu Is Nothing Then
            For Each mm In mfBunpu
                UpdateBunpuGraph(mm, False, 0.0F, 0.0F)
            Next mm
		End If

		' Each alert is shown at most once per call, however many matching items were found.
		If bAloneString Then Call AlertStringAlone("塗りつぶしのスタイル")
		If bMfTable Then Call AlertTable2("塗りつぶしのスタイル")

		'実線のときはManLineToolでも設定しているため、
		'アルファブレンドのときは設定の取得に手間取るので、MfTemplateはmain_LostFocusに任せる
		If fs <> FillStyleConstants.FSAlphaBlend Then
			MfTemplate.FillStyle = fs
		End If

		' Set after every change made in this file, together with a redraw.
		bEditFlag = True

		Redraw(False)

	End Sub

	''' <summary>
	''' Each fill-style menu handler only forwards its constant to `LetFillStyle`.
	''' </summary>
	Private Sub PopupMenuFillSolid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillSolid.Click
        LetFillStyle(FillStyleConstants.FSSolid)
	End Sub

	Private Sub PopupMenuFillHorizontal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillHorizontal.Click
        LetFillStyle(FillStyleConstants.FSHorizontal)
	End Sub

	Private Sub PopupMenuFillVertical_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillVertical.Click
        LetFillStyle(FillStyleConstants.FSVertical)
	End Sub

	Private Sub PopupMenuFillRightDiagonal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillRightDiagonal.Click
        LetFillStyle(FillStyleConstants.FSRightDiagonal)
	End Sub

	Private Sub PopupMenuFillLeftDiagonal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillLeftDiagonal.Click
        LetFillStyle(FillStyleConstants.FSLeftDiagonal)
	End Sub

	Private Sub PopupMenuFillCross_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillCross.Click
        LetFillStyle(FillStyleConstants.FSCross)
	End Sub

	Private Sub PopupMenuFillDiagonalCross_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillDiagonalCross.Click
        LetFillStyle(FillStyleConstants.FSDiagonalCross)
	End Sub

	Private Sub PopupMenuFillGradationRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationRight.Click
        LetFillStyle(FillStyleConstants.FSGradationRight)
	End Sub

	Private Sub PopupMenuFillGradationLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationLeft.Click
        LetFillStyle(FillStyleConstants.FSGradationLeft)
	End Sub

	Private Sub PopupMenuFillGradationDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationDown.Click
        LetFillStyle(FillStyleConstants.FSGradationDown)
	End Sub

	Private Sub PopupMenuFillGradationUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationUp.Click
        LetFillStyle(FillStyleConstants.FSGradationUp)
	End Sub

	Private Sub PopupMenuFillGradationRightDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationRightDown.Click
        LetFillStyle(FillStyleConstants.FSGradationRightDown)
	End Sub

	Private Sub PopupMenuFillGradationRightUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationRightUp.Click
        LetFillStyle(FillStyleConstants.FSGradationRightUp)
	End Sub

	Private Sub PopupMenuFillGradationLeftDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationLeftDown.Click
        LetFillStyle(FillStyleConstants.FSGradationLeftDown)
	End Sub

	Private Sub PopupMenuFillGradationLeftUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationLeftUp.Click
        LetFillStyle(FillStyleConstants.FSGradationLeftUp)
	End Sub

	Private Sub PopupMenuFillGradationLeftRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationLeftRight.Click
        LetFillStyle(FillStyleConstants.FSGradationLeftRight)
	End Sub

	Private Sub PopupMenuFillGradationUpDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillGradationUpDown.Click
        LetFillStyle(FillStyleConstants.FSGradationUpDown)
	End Sub
#End Region

#Region "塗りつぶしモードの設定"
	''' <summary>
	''' Unlike the fill-style path, this uses `GroupSelected` rather than `GroupSelectedDontCare`,
	''' and only top-level group figures of kind "draw" are rebuilt; axes are not rebuilt for this
	''' property.
	''' </summary>
	Private Sub LetPolyFillMode(ByVal nMode As MfMake.PolyFillConstants)
		Dim MfEnum As MfMake
		Dim mfDraw As New MfPageObj

		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		For Each MfEnum In MfCollection(MfPage)
			If MfEnum.GroupSelected() Then
				MfEnum.PolyFillMode = nMode
				If MfEnum.NoParent Then
					If MfEnum.FigType = FigTypeConstants.FIG_GROUP Then
						If MfEnum.FundType = "draw" Then
							mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
						End If
					End If
				End If
			End If
		Next MfEnum

		' Called even when no draw group was collected, since `mfDraw` is created up front.
		Call UpdateDrawPlots(mfDraw)

		MfTemplate.PolyFillMode = nMode

		bEditFlag = True

		Redraw(False)
	End Sub

	''' <summary>
	''' Both polygon-fill menu items pass their constant straight to `LetPolyFillMode`.
	''' </summary>
	Private Sub PopupMenuPolyFillWinding_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuPolyFillWinding.Click
        LetPolyFillMode(MfMake.PolyFillConstants.PFM_WINDING)
	End Sub

	Private Sub PopupMenuPolyFillAlternate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuPolyFillAlternate.Click
        LetPolyFillMode(MfMake.PolyFillConstants.PFM_ALTERNATE)
	End Sub
#End Region

#Region "グラデーションモードの設定"
	''' <summary>
	''' The warning checks only the active figure: a mode at or after `Asymmetric1` in enum order
	''' with a style other than left-right or up-down gradation raises the hint, but the mode is
	''' still applied to all selected items.
	''' </summary>
	Private Sub LetGradationMode(ByVal nMode As modMain.GradationConstants)

		If Not MfActive Is Nothing AndAlso nMode >= GradationConstants.Asymmetric1 AndAlso Not (MfActive.FillStyle = FillStyleConstants.FSGradationLeftRight Or MfActive.FillStyle = FillStyleConstants.FSGradationUpDown) Then
			frmMsgBox.SetHtmlHelp("fillstyle#gradationmode")
			GMsgBox("非対象グラデーションは「左右グラデーション」または「上下グラデーション」の塗りつぶしスタイルを選択したときのみ効果が現れます。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
		End If

		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		Dim MfEnum As MfMake
		Dim mfGraph As New MfPageObj
		Dim mfDraw As New MfPageObj

		For Each MfEnum In MfCollection(MfPage)
			With MfEnum
				If .GroupSelectedDontCare() Then
					.GradationMode = nMode
					If .FigType = FigTypeConstants.FIG_GROUP Then
						Select Case .FundType
							Case "axis"
								mfGraph.Add(MfEnum, Nothing, Nothing, Nothing)
							Case "draw"
								mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
						End Select
					End If
				End If
			End With
		Next MfEnum

		Call UpdateGraphAxes(mfGraph)
		Call UpdateDrawPlots(mfDraw)
		' Besides the batch rebuild, the active figure is rebuilt again through `GraphAxis`
		' without a dialog when it is an axis group; the null check comes first because that path
		' reads `MfActive`.
		If Not MfActive Is Nothing AndAlso (MfActive.FigType = FigTypeConstants.FIG_GROUP And MfActive.FundType = "axis") Then
			GraphAxis(ConvertModeConstants.CONVERT_NODIALOG, 0.0F, 0.0F)
		End If

		MfTemplate.GradationMode = nMode

		bEditFlag = True
		Redraw(False)
	End Sub

	''' <summary>
	''' Three paths, chosen by `ConvertMode`. `CONVERT_NODIALOG` skips the dialog and only rebuilds
	''' `MfActive`. `CONVERT_BEFORECALLSUB` opens a blank dialog and, on OK, creates a new axis
	''' figure. Any other mode loads `MfActive` into the dialog for editing. The function returns
	''' False only on cancel.
	''' </summary>
	Private Function GraphAxis(ByVal ConvertMode As ConvertModeConstants, Optional ByVal X As Single = 0, Optional ByVal Y As Single = 0) As Boolean
        'グラフ軸を描く、および変更する

        If ConvertMode <> ConvertModeConstants.CONVERT_NODIALOG Then
            With frmAxis
                .PerformLayout()
                If ConvertMode = ConvertModeConstants.CONVERT_BEFORECALLSUB Then
                    ' For a new axis the option button is hidden and the 3D box is cleared, so the
                    ' dialog starts from defaults rather than from an existing figure.
                    .cmdOption.Visible = False
                    .chk3DAxis.Checked = False
                Else
                    .cmdOption.Visible = True
                    .SetData(MfActive) 'MfTemplateでなく
                End If
                .OptionMode = 0
                CenterAlign(frmAxis, DLG_VERTPOS.DVP_Center)
                If .ShowDialog(Me) <> DialogResult.OK Then Return False
                Application.DoEvents()
                ' The undo step is recorded only after OK, so cancelling leaves no empty undo
                ' entry.
                Call SetUndo(Nothing)

                If ConvertMode = ConvertModeConstants.CONVERT_BEFORECALLSUB Then
                    '最初のクリックのとき（MoveMode == CLICK_MEANSMOVE）以外のときは何もしない
                    MfActive = New MfMake
                    ' The new figure starts from the template's line and font styles, and then the
                    ' next lines override its fill, line style and pen for the axis frame.
                    CopyStyle(MfActive, MfTemplate)
                    CopyFontStyle(MfActive, MfTemplate)
                    With MfActive
                        .FigType = FigTypeConstants.FIG_GROUP
                        .FundType = "axis"
                        .FillStyle = FillStyleConstants.FSTransparent
                        .LineStyle = LineStyleConstants.Dot
                        .LinePitch = 0.0#
                        .GeometricPen = GeometricPenConstants.GPEN_RECT
                        ' Corners go (MoveX,MoveY), (X,MoveY), (X,Y), (MoveX,Y); with MoveX=10,
                        ' MoveY=20, X=110, Y=80 that is (10,20), (110,20), (110,80), (10,80).
                        .AddData(MoveX, MoveY)
                        .AddData(X, MoveY)
                        .AddData(X, Y)
                        .AddData(MoveX, Y)
                        .CalcPoints(False)
                        .Selected = True
                    End With
                End If
                ' Copies the dialog's settings into `MfActive`, either the new figure or the
                ' edited one.
                Call .GetData(MfActive)
            End With
        End If

        ' The no-dialog path reaches here directly, so `MfActive` must already be set;
        ' `LetGradationMode` checks this before calling.
        UpdateGraphAxis(MfActive, False)

        GraphAxis = True

        bEditFlag = True
    End Function

	''' <summary>
	''' The gradation-mode menu handlers each forward one `GradationConstants` value.
	''' </summary>
	Private Sub PopupMenuGradationMode_Linear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_Linear.Click
        LetGradationMode(GradationConstants.Linear)
	End Sub

	Private Sub PopupMenuGradationMode_NonLinear1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_NonLinear1.Click
        LetGradationMode(GradationConstants.NonLinear1)
    End Sub

    Private Sub PopupMenuGradationMode_NonLinear2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_NonLinear2.Click
        LetGradationMode(GradationConstants.NonLinear2)
    End Sub

    Private Sub PopupMenuGradationMode_Asymmetric1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_Asymmetric1.Click
        LetGradationMode(GradationConstants.Asymmetric1)
    End Sub

    Private Sub PopupMenuGradationMode_Asymmetric2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_Asymmetric2.Click
        LetGradationMode(GradationConstants.Asymmetric2)
    End Sub

    Private Sub PopupMenuGradationMode_Asymmetric3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_Asymmetric3.Click
        LetGradationMode(GradationConstants.Asymmetric3)
    End Sub

    Private Sub PopupMenuGradationMode_Asymmetric4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuGradationMode_Asymmetric4.Click
        LetGradationMode(GradationConstants.Asymmetric4)
    End Sub

#End Region

#Region "塗りつぶしのピッチの設定"
	''' <summary>
	''' Same walk as `LetFillWidth`: every item under a selected group gets the pitch, and axis and
	''' draw groups are rebuilt with it.
	''' </summary>
	Private Sub LetFillPitch(ByVal fp As Single)
		Dim MfEnum As MfMake
		Dim mfGraph As New MfPageObj
		Dim mfDraw As New MfPageObj

		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		For Each MfEnum In MfCollection(MfPage)
			With MfEnum
				If .GroupSelectedDontCare() Then
					.FillPitch = fp
					If .FigType = FigTypeConstants.FIG_GROUP Then
						Select Case .FundType
							Case "axis"
								mfGraph.Add(MfEnum, Nothing, Nothing, Nothing)
							Case "draw"
								mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
						End Select
					End If
				End If
			End With
		Next MfEnum

		Call UpdateGraphAxes(mfGraph)
		Call UpdateDrawPlots(mfDraw)

		MfTemplate.FillPitch = fp

		bEditFlag = True

		Redraw(False)
	End Sub

	''' <summary>
	''' The prompt starts from the active figure's pitch, or "12" when nothing is active; the reply
	''' is evaluated as an expression and its real part is used.
	''' </summary>
	Private Sub PopupMenuFillPitch_User_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillPitch_User.Click
		Dim ss As String

		If MfActive Is Nothing Then
			ss = "12"
		Else
			ss = CStr(MfActive.FillPitch)
		End If
		ss = Narrow(GInputBox(Nothing, "塗りつぶしの線の間隔をピクセル単位で入力してください。", "", ss, "", "", False))

		' Cancel is detected through `frmInput.ReturnCancel`, not through an empty reply.
		If frmInput.ReturnCancel Then Exit Sub

		Dim fp As Single
		fp = CSng(Eval(ss).Real)
		' Only zero is rejected; a negative entry such as "-8" is accepted, matching the rule that
		' the absolute value gives the spacing.
		If fp = 0.0# Then
			GMsgBox("塗りつぶしの間隔は正または負の値で指定してください。", vbExclamation, "", Nothing, 0)
			Exit Sub
		End If

		LetFillPitch(fp)
	End Sub
#End Region

#Region "塗りつぶし線の太さを設定する"
	''' <summary>
	''' Sets the hatch line width on every item under a selected group and rebuilds the affected
	''' axis and draw groups.
	''' </summary>
	Private Sub LetFillWidth(ByVal fw As Single)
		Dim MfEnum As MfMake
		Dim mfGraph As New MfPageObj
		Dim mfDraw As New MfPageObj

		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		For Each MfEnum In MfCollection(MfPage)
			With MfEnum
				If .GroupSelectedDontCare() Then
					.FillWidth = fw
					If .FigType = FigTypeConstants.FIG_GROUP Then
						Select Case .FundType
							Case "axis"
								mfGraph.Add(MfEnum, Nothing, Nothing, Nothing)
							Case "draw"
								mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
						End Select
					End If
				End If
			End With
		Next MfEnum

		Call UpdateGraphAxes(mfGraph)
		Call UpdateDrawPlots(mfDraw)

		MfTemplate.FillWidth = fw

		bEditFlag = True

		Redraw(False)
	End Sub

	''' <summary>
	''' The prompt starts from the active figure's width, or "6" when nothing is active.
	''' </summary>
	Private Sub PopupMenuFillLineWidth_User_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuFillLineWidth_User.Click
		Dim ss As String

		If MfActive Is Nothing Then
			ss = "6"
		Else
			ss = CStr(MfActive.FillWidth)
		End If
		ss = Narrow(GInputBox(Nothing, "塗りつぶし線の太さを入力してください。", "", ss, "", "", False))

		' An empty reply is treated as cancel here, unlike the pitch prompt, which checks
		' `ReturnCancel`.
		If Len(ss) = 0 Then Exit Sub

		Dim fw As Single
		fw = CSng(Eval(ss).Real)
		' Zero is allowed and negatives are rejected, so "0" passes and "-1" shows the message.
		If fw < 0.0F Then
			GMsgBox("塗りつぶし線の太さは0以上の値で指定してください。", vbExclamation, "", Nothing, 0)
			Exit Sub
		End If

		LetFillWidth(fw)
	End Sub
#End Region

#Region "文字列の位置合わせの設定"
	''' <summary>
	''' Targets top-level selected items and children whose parent is selected. Tables are re-edited
	''' without a dialog, using code 1 for left, 3 for right and 2 for anything else. Other items
	''' keep their vertical bits and take the new horizontal ones.
	''' </summary>
	Private Sub LetTextHorzAlign(ByVal ta As modMain.TextAlignConstants)
		Dim MfEnum As MfMake

		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		Dim mfDraw As New MfPageObj

		For Each MfEnum In MfCollection(MfPage)
			With MfEnum
				If .MfParent Is Nothing Then

					If .Selected Then
						If .FundType = "table" Then
							Select Case ta
								Case TextAlignConstants.TA_LEFT
                                    EditTable(MfEnum, ConvertModeConstants.CONVERT_NODIALOG, 1, 0.0F, 0.0F)
								Case TextAlignConstants.TA_RIGHT
                                    EditTable(MfEnum, ConvertModeConstants.CONVERT_NODIALOG, 3, 0.0F, 0.0F)
								Case Else
                                    EditTable(MfEnum, ConvertModeConstants.CONVERT_NODIALOG, 2, 0.0F, 0.0F)
							End Select
						Else
							' ORing `ta` with the current value masked by `TA_VERT_MASK` replaces
							' only the horizontal part, so a top-aligned item stays top-aligned.
							.TextAlign = (ta Or (.TextAlign And TextAlignConstants.TA_VERT_MASK))
						End If
					End If
				Else
					If .MfParent.Selected Then
						If .FundType = "table" Then
							Select Case ta
								Case TextAlignConstants.TA_LEFT
                                    EditTable(MfEnum, ConvertModeConstants.CONVERT_NODIALOG, 1, 0.0F, 0.0F)
								Case TextAlignConstants.TA_RIGHT
                                    EditTable(MfEnum, ConvertModeConstants.CONVERT_NODIALOG, 3, 0.0F, 0.0F)
								Case Else
                                    EditTable(MfEnum, ConvertModeConstants.CONVERT_NODIALOG, 2, 0.0F, 0.0F)
							End Select
						ElseIf Not (.IsLineMarker Or .FundType = "axis") Then
							.TextAlign = (ta Or (.TextAlign And TextAlignConstants.TA_VERT_MASK))
						End If
					End If
				End If
				'----- 描画関数の設定は後で行う -----
				If .GroupSelected Then
					If .FundType = "draw" Then
						mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
					End If
				End If
			End With
		Next MfEnum

		Call UpdateDrawPlots(mfDraw)

		MfTemplate.TextAlign = (ta Or (MfTemplate.TextAlign And TextAlignConstants.TA_VERT_MASK))

		bEditFlag = True

		Redraw(False)
	End Sub

	''' <summary>
	''' Vertical counterpart of `LetTextHorzAlign`: horizontal bits are kept through `TA_HORZ_MASK`,
	''' and tables are not changed but trigger one alert.
	''' </summary>
	Private Sub LetTextVertAlign(ByVal ta As modMain.TextAlignConstants)

		If pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP Then SetUndoIfGroupSelected()

		Dim bMfTable As Boolean
		Dim MfEnum As MfMake
		Dim mfDraw As New MfPageObj
		' The outer With targets `MfTemplate`; the inner With on each item shadows it inside the
		' loop, so `.TextAlign` after the loop refers to the template again.
		With MfTemplate
			For Each MfEnum In MfCollection(MfPage)
				With MfEnum
					If .MfParent Is Nothing Then
						If .Selected Then
							If .FundType = "table" Then
								bMfTable = True
							Else
								.TextAlign = (ta Or (.TextAlign And TextAlignConstants.TA_HORZ_MASK))
							End If
						End If
					Else
						If .MfParent.Selected Then
							If .FundType = "table" Then
								bMfTable = True
							ElseIf Not (.IsLineMarker Or .FundType = "axis") Then
								.TextAlign = (ta Or (.TextAlign And TextAlignConstants.TA_HORZ_MASK))
							End If
						End If
					End If
					'----- 描画関数の設定は後で行う -----
					If .GroupSelected Then
						If .FundType = "draw" Then mfDraw.Add(MfEnum, Nothing, Nothing, Nothing)
					End If
				End With
            Next MfEnum
			Call UpdateDrawPlots(mfDraw)
			.TextAlign = (ta Or (.TextAlign And TextAlignConstants.TA_HORZ_MASK))
			If bMfTable Then AlertTable2("上下の位置合わせ")
		End With

		bEditFlag = True

		Redraw(False)
	End Sub

	'----- モードの選択(メニュー)･･･････････････････････････････
	Private Sub PopupMenuTextAlign_Left_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuTextAlign_Left.Click
        LetTextHorzAlign(TextAlignConstants.TA_LEFT)
	End Sub

	Private Sub PopupMenuTextAlign_HCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuTextAlign_HCenter.Click
        LetTextHorzAlign(TextAlignConstants.TA_VCENTER)
	End Sub

	Private Sub PopupMenuTextAlign_Right_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuTextAlign_Right.Click
        LetTextHorzAlign(TextAlignConstants.TA_RIGHT)
    End Sub

    Private Sub PopupMenuTextAlign_Top_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuTextAlign_Top.Click
        LetTextVertAlign(TextAlignConstants.TA_TOP)
    End Sub

    Private Sub PopupMenuTextAlign_VCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuTextAlign_VCenter.Click
        LetTextVertAlign(TextAlignConstants.TA_VCENTER)
    End Sub

    Private Sub PopupMenuTextAlign_Bottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuTextAlign_Bottom.Click
        LetTextVertAlign(TextAlignConstants.TA_BOTTOM)
    End Sub

	''' <summary>
	''' Refreshes the check marks from `MfAttr()` each time the menu opens; the centre entries are
	''' checked when the masked bits are 0.
	''' </summary>
	Private Sub btnTextAlign_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTextAlign.DropDownOpening
		With MfAttr()
			PopupMenuTextAlign_Left.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_LEFT
			PopupMenuTextAlign_HCenter.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = 0
			PopupMenuTextAlign_Right.Checked = (.TextAlign And TextAlignConstants.TA_HORZ_MASK) = TextAlignConstants.TA_RIGHT
			PopupMenuTextAlign_Both.Checked = (.TextAlign And TextAlignConstants.TA_BOTH) = TextAlignConstants.TA_BOTH
			PopupMenuTextAlign_Top.Checked = (.TextAlign And TextAlignConstants.TA_VERT_MASK) = TextAlignConstants.TA_TOP
			PopupMenuTextAlign_VCenter.Checked = (.TextAlign And TextAlignConstants.TA_VERT_MASK) = 0
			PopupMenuTextAlign_Bottom.Checked = (.TextAlign And TextAlignConstants.TA_VERT_MASK) = TextAlignConstants.TA_BOTTOM
		End With
		If MfActive Is Nothing Then
			PopupMenuTextEdit.Enabled = False
			PopupMenuTextPaste.Enabled = False
		Else
			' Text editing is offered only for a fundamental figure, and pasting only when the
			' active figure reports it can take text.
			PopupMenuTextEdit.Enabled = (MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL)
			PopupMenuTextPaste.Enabled = MfActive.CanPasteText()
		End If
	End Sub
#End Region

    ''' <summary>
    ''' Only Shift alone selects the one-step move, since `ModifierKeys` must equal `Keys.Shift`
    ''' exactly. The menu item is enabled first because a disabled `ToolStripItem` ignores
    ''' `PerformClick`.
    ''' </summary>
    Private Sub btnFrontMost_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFrontMost.Click
        If Control.ModifierKeys = Keys.Shift Then
            MenuOrder_Front.Enabled = True
            MenuOrder_Front.PerformClick()
        Else
            MenuOrder_FrontMost.Enabled = True
            MenuOrder_FrontMost.PerformClick()
        End If
    End Sub

    'グループの選択
    Private Sub FullSelection()
        ' Resets the two flags on every item in parallel; each iteration writes only to its own
        ' item.
        Parallel.ForEach(MfCollection(MfPage).Cast(Of MfMake)(),
                         Sub(mf As MfMake)
                             mf.Operated = False
                             mf.SelectedHeadOrTail = False
                         End Sub)

        Dim MfEnum As MfMake
        Dim mfHead As MfMake

        ' For each selected item, the walk starts at its chain head. `Operated` on the head
        ' ensures a chain is walked once even when several of its members are selected. For
        ' example, in chain A→B→C with only B selected, A, B and C all get `SelectedHeadOrTail`.
        For Each MfEnum In MfCollection(MfPage)
            With MfEnum
                If .Selected Then
                    mfHead = .MfHead
                    If mfHead.Operated = False Then
                        mfHead.Operated = True
                        Do While Not mfHead Is Nothing
                            mfHead.SelectedHeadOrTail = True
                            mfHead = mfHead.MfNext
                        Loop
                    End If
                End If
            End With
        Next MfEnum
    End Sub

    ''' <summary>
    ''' Linear search by reference over the 1-based collection; when nothing matches, the loop
    ''' finishes with the counter at `Count + 1`, so a 5-item page returns 6 and an empty page
    ''' returns 1.
    ''' </summary>
    Private Function FindMfItem(ByVal MfFind As MfMake) As Integer
        Dim MfItem As Integer
        Dim MfItemMax As Integer

        With MfCollection(MfPage)
            MfItemMax = .Count
            For MfItem = 1 To MfItemMax
                If .Item(MfItem) Is MfFind Then Exit For
            Next MfItem
        End With

        FindMfItem = MfItem
    End Function

End Class
