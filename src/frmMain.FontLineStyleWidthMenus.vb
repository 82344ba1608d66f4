' Menu and popup handlers on the main form that apply font, line style, dash pitch, pitch mode,
' arrow size, geometric pen and line width to the current page's selected figures, plus a
' page-picker list. Most property setters follow one sequence: record undo if property-level undo
' is on, walk MfCollection(MfPage) changing each selected figure and calling CalcPoints, then
' refresh the affected composite groups (axes, draw plots, bunpu, 3-D, bar graphs). Each setter
' then writes the value into MfTemplate as well, sets bEditFlag and calls Redraw. Two one-time
' notices use static flags that stay set once the user ticks the message box check.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Combined pen state: the shape bits under GPEN_MASK and the GPEN_GDI bit, which
    ''' DoMenuGeometricPen splits apart and compares against.
    ''' </summary>
    Private nGeometricPen As GeometricPenConstants
    ''' <summary>
    ''' Arrow length that UpdateArrow copies onto selected figures when bit 1 of its flag is set.
    ''' </summary>
    Private pArrowLength As Single
    ''' <summary>
    ''' Arrow angle that UpdateArrow copies onto selected figures when bit 2 of its flag is set.
    ''' </summary>
    Private pArrowAngle As Single

	''' <summary>
	''' Each font menu item forwards a face name and a numeric second argument to LetFont; the four
	''' Japanese faces pass 128, the Latin faces pass 0 and Symbol passes 2.
	''' </summary>
	Private Sub PopupMenuFont_Gothic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Gothic.Click
		LetFont("ＭＳ ゴシック", 128)
	End Sub
	
	Private Sub PopupMenuFont_PMincho_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuFont_PMincho.Click
		LetFont("ＭＳ Ｐ明朝", 128)
	End Sub
	
	Private Sub PopupMenuFont_PGothic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_PGothic.Click
		LetFont("ＭＳ Ｐゴシック", 128)
	End Sub
	
	Private Sub PopupMenuFont_Meiryo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Meiryo.Click
		LetFont("メイリオ", 128)
	End Sub
	
	Private Sub PopupMenuFont_Times_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Times.Click
		LetFont("Times New Roman", 0)
	End Sub
	
	Private Sub PopupMenuFont_Arial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Arial.Click
		LetFont("Arial", 0)
	End Sub
	
	Private Sub PopupMenuFont_Courier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Courier.Click
		LetFont("Courier New", 0)
	End Sub
	
	Private Sub PopupMenuFont_Tahoma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Tahoma.Click
		LetFont("Tahoma", 0)
	End Sub
	
	Private Sub PopupMenuFont_Symbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_Symbol.Click
		LetFont("Symbol", 2)
	End Sub
	
	Private Sub PopupMenuFont_User_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_User.Click
		LetFont("", 0)
	End Sub
	
	''' <summary>
	''' Owner-drawn arrow items: each shape uses one bitmap for both menus, and the third argument
	''' is False for end-arrow items and True for start-arrow items.
	''' </summary>
	Private Sub PopupMenuArrowEnd_Line_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_LINE, e, False, False)
	End Sub
	
	Private Sub PopupMenuArrowEnd_Triangle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_TRIANGLE, e, False, False)
	End Sub
	
	Private Sub PopupMenuArrowEnd_Sharp_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_SHARP, e, False, False)
	End Sub
	
	Private Sub PopupMenuArrowEnd_Circle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_SMCIRCLE, e, False, False)
	End Sub
	
	Private Sub PopupMenuArrowEnd_SmallCircle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_CIRCLE, e, False, False)
	End Sub
	
	Private Sub PopupMenuArrowEnd_Stop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_STOP, e, False, False)
	End Sub
	
	Private Sub PopupMenuArrowStart_Line_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_LINE, e, True, False)
	End Sub
	
	Private Sub PopupMenuArrowStart_Triangle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_TRIANGLE, e, True, False)
	End Sub
	
	Private Sub PopupMenuArrowStart_Sharp_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_SHARP, e, True, False)
	End Sub
	
	Private Sub PopupMenuArrowStart_Circle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_SMCIRCLE, e, True, False)
	End Sub
	
	Private Sub PopupMenuArrowStart_SmallCircle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_CIRCLE, e, True, False)
	End Sub
	
	Private Sub PopupMenuArrowStart_Stop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawBitmapMenu(My.Resources.AR_STOP, e, True, False)
	End Sub
	
	''' <summary>
	''' Geometric pen items paint their cap and join bitmap with both flags False.
	''' </summary>
	Private Sub PopupMenuGeometricPen_Round_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PopupMenuGeometricPen_Round.Paint
		DrawBitmapMenu(My.Resources.GP_ROUND, e, False, False)
	End Sub
	
	Private Sub PopupMenuGeometricPen_Box_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PopupMenuGeometricPen_Box.Paint
		DrawBitmapMenu(My.Resources.GP_BOX, e, False, False)
	End Sub
	
	Private Sub PopupMenuGeometricPen_Flat_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PopupMenuGeometricPen_Flat.Paint
		DrawBitmapMenu(My.Resources.GP_FLAT, e, False, False)
	End Sub

    ''' <summary>
    ''' Sets the line style on every selected figure, or on any figure with a selected part,
    ''' skipping stand-alone strings and tables and warning about them afterwards.
    ''' </summary>
    Private Sub LetLineStyle(ByVal ls As LineStyleConstants)
        ' Any runtime error inside the loop or the group updates skips that statement and
        ' continues, so a partly applied style is possible.
        On Error Resume Next

        Dim Fig As MfMake
        Dim GrpAxis As MfPageObj
        Dim GrpBunpu As MfPageObj
        Dim GrpThreeD As MfPageObj
        Dim GrpDraw As MfPageObj
        Dim bAloneString, bTable As Boolean

        ' The group collections are created only on first use; a Nothing collection means no
        ' selected group of that kind.
        GrpAxis = Nothing
        GrpBunpu = Nothing
        GrpThreeD = Nothing
        GrpDraw = Nothing
        ' With the dotted-line switch off, styles 1 to 4 (the dash family, the same range
        ' LetLineWidth checks) combined with an active figure wider than 1 raise AlertLineStyle
        ' first; the style is still applied afterwards.
        If Not pubSWDottedLine Then
            If ls >= 1 And ls <= 4 Then
                If Not MfActive Is Nothing Then
                    If MfActive.LineWidth > 1 Then
                        AlertLineStyle()
                    End If
                End If
            End If
        End If
        ' Undo is recorded before any figure changes so one undo step restores every figure
        ' touched by the loop.
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then SetUndoIfGroupSelected()
        For Each Fig In MfCollection(MfPage)
            If Fig.GroupSelected Or Fig.SelectedAnyPart Then
                Select Case Fig.FigType
                    Case FigTypeConstants.FIG_FUNDAMENTAL
                        Select Case Fig.FundType
                            Case "string"
                                ' Only strings and tables that have no parent are flagged;
                                ' children of a group are skipped silently because the group
                                ' itself gets the style.
                                If Fig.MfParent Is Nothing Then bAloneString = True
                            Case "table"
                                If Fig.MfParent Is Nothing Then bTable = True
                            Case Else
                                Fig.LineStyle = ls : Fig.CalcPoints()
                        End Select
                    Case FigTypeConstants.FIG_GROUP
                        ' Groups receive the style and then go into a per-kind collection, because
                        ' their members have to be rebuilt by the matching updater after the loop.
                        Fig.LineStyle = ls : Fig.CalcPoints()
                        Select Case Fig.FundType
                            Case "axis"
                                If GrpAxis Is Nothing Then GrpAxis = New MfPageObj
                                GrpAxis.Add(Fig)
                            Case "bunpu"
                                If GrpBunpu Is Nothing Then GrpBunpu = New MfPageObj
                                GrpBunpu.Add(Fig)
                            Case "threed"
                                If GrpThreeD Is Nothing Then GrpThreeD = New MfPageObj
                                GrpThreeD.Add(Fig)
                            Case "draw"
                                If GrpDraw Is Nothing Then GrpDraw = New MfPageObj
                                GrpDraw.Add(Fig)
                        End Select
                    Case Else
                        Fig.LineStyle = ls : Fig.CalcPoints()
                End Select
            End If
        Next Fig
        ' Axis and draw collections are passed on even when Nothing; bunpu and 3-D collections are
        ' iterated here, so they are guarded.
        UpdateGraphAxes(GrpAxis)
        UpdateDrawPlots(GrpDraw)
        If Not GrpBunpu Is Nothing Then
            For Each Fig In GrpBunpu
                UpdateBunpuGraph(Fig, False)
            Next Fig
        End If
        If Not GrpThreeD Is Nothing Then
            For Each Fig In GrpThreeD
                UpdateThreeDPlot(Fig)
            Next Fig
        End If
        If bAloneString Then AlertStringAlone("線のスタイル")
        If bTable Then AlertTable("線のスタイル")
        ' The template also takes the style, so it changes even when nothing was selected.
        MfTemplate.LineStyle = ls
        bEditFlag = True : Redraw()
    End Sub

	Private Sub PopupMenuLineSolid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineSolid.Click
		LetLineStyle(LineStyleConstants.Solid)
	End Sub
	
	Private Sub PopupMenuLineDash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineDash.Click
		LetLineStyle(LineStyleConstants.Dash)
	End Sub
	
	Private Sub PopupMenuLineDot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineDot.Click
		LetLineStyle(LineStyleConstants.Dot)
	End Sub
	
	Private Sub PopupMenuLineDashDot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineDashDot.Click
		LetLineStyle(LineStyleConstants.DashDot)
	End Sub
	
	Private Sub PopupMenuLineDashDotDot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineDashDotDot.Click
		LetLineStyle(LineStyleConstants.DashDotDot)
	End Sub
	
	Private Sub PopupMenuLineInsideSolid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineInsideSolid.Click
		LetLineStyle(LineStyleConstants.InsideSolid)
	End Sub
	
	Private Sub PopupMenuLineCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineCircle.Click
		LetLineStyle(LineStyleConstants.Circle)
	End Sub
	
	Private Sub PopupMenuLineBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineBox.Click
		LetLineStyle(LineStyleConstants.Box)
	End Sub
	
	Private Sub PopupMenuLineTriangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineTriangle.Click
		LetLineStyle(LineStyleConstants.Triangle)
	End Sub
	
	Private Sub PopupMenuLineRhombus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineRhombus.Click
		LetLineStyle(LineStyleConstants.Rhombus)
	End Sub
	
	Private Sub PopupMenuLineCross_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineCross.Click
		LetLineStyle(LineStyleConstants.Cross)
	End Sub
	
	Private Sub PopupMenuLinePlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePlus.Click
		LetLineStyle(LineStyleConstants.Plus)
    End Sub

    ''' <summary>
    ''' Sets the dash pitch on every selected figure, including tables, then rebuilds selected draw
    ''' groups; the menus pass 3, 2 and 1 for wide, normal and narrow.
    ''' </summary>
    Private Sub LetLinePicth(ByVal lp As Single)

        Dim Fig As MfMake
        Dim bTable, bZeroDraw As Boolean
        ' Created up front, so UpdateDrawPlots always receives a collection, possibly empty.
        Dim GrpDraw As New MfPageObj

        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then SetUndoIfGroupSelected()
        For Each Fig In MfCollection(MfPage)
            With Fig
                If .GroupSelected Or .SelectedAnyPart Then
                    ' A figure with line width 0 still gets the pitch, but AlertPitch runs after
                    ' the loop.
                    If .LineWidth = 0 Then bZeroDraw = True
                    .LinePitch = lp : .CalcPoints()
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        ' Unlike the style and width setters, a table here is not skipped and its
                        ' parent is not checked; it gets the pitch and the table alert is shown.
                        If .FundType = "table" Then bTable = True
                    ElseIf .FigType = FigTypeConstants.FIG_GROUP Then
                        If .FundType = "draw" Then GrpDraw.Add(Fig)
                    End If
                End If
            End With
        Next Fig
        UpdateDrawPlots(GrpDraw)
        If bTable Then AlertTable("点線のピッチ")
        If bZeroDraw Then AlertPitch()
        MfTemplate.LinePitch = lp
        bEditFlag = True : Redraw()
    End Sub

    Private Sub PopupMenuLinePitch_Wide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Wide.Click
        LetLinePicth(3)
    End Sub

    Private Sub PopupMenuLinePitch_Normal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Normal.Click
        LetLinePicth(2)
    End Sub

    Private Sub PopupMenuLinePitch_Narrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Narrow.Click
        LetLinePicth(1)
    End Sub

    ''' <summary>
    ''' Sets the pitch mode, 0 from the Position item and 1 from the Interval item, on selected
    ''' figures, following the same loop, draw-group update and table alert as LetLinePicth.
    ''' </summary>
    Private Sub LetPitchMode(ByVal nMode As Integer)
        ' Static, so it survives between calls for the life of the form; the notice keeps
        ' appearing until the user ticks the message box check.
        Static bPitchNoticeShown As Boolean

        Dim Fig As MfMake
        Dim bTable As Boolean
        Dim GrpDraw As New MfPageObj

        If Not bPitchNoticeShown Then
            frmMsgBox.SetFeedback()
            GMsgBox("直線オブジェクトを点線で描くときに、<BR>" _
            + "[位置優先]なら点線の間隔がずれることを許して、頂点座標を通るように点線を描きます。<BR>" _
            + "[間隔優先]なら点線が頂点座標からずれることを許して、できるだけ正確な間隔で点線を描きます。", vbInformation)
            ' Stores the check state, so leaving the box unticked shows the notice again next
            ' time.
            bPitchNoticeShown = frmMsgBox.Checked()
        End If
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then SetUndoIfGroupSelected()
        For Each Fig In MfCollection(MfPage)
            With Fig
                If .GroupSelected Or .SelectedAnyPart Then
                    .PitchMode = nMode : .CalcPoints()
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If .FundType = "table" Then bTable = True
                    ElseIf .FigType = FigTypeConstants.FIG_GROUP Then
                        If .FundType = "draw" Then GrpDraw.Add(Fig)
                    End If
                End If
            End With
        Next Fig
        UpdateDrawPlots(GrpDraw)
        If bTable Then AlertTable("点線のピッチ")
        MfTemplate.PitchMode = nMode
        bEditFlag = True : Redraw()
    End Sub

    Private Sub PopupMenuLinePitch_Position_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Position.Click
        LetPitchMode(0)
    End Sub

    Private Sub PopupMenuLinePitch_Interval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLinePitch_Interval.Click
        LetPitchMode(1)
    End Sub

    ''' <summary>
    ''' Copies the form's arrow length and/or angle onto group-selected lines, curves and both
    ''' function types; bit 1 of nFlag selects length and bit 2 selects angle, so 3 sets both and 2
    ''' sets only the angle.
    ''' </summary>
    Private Sub UpdateArrow(ByVal nFlag As Integer)

        Dim Fig As MfMake

        ' Undo is recorded once, and only if at least one eligible figure is selected; Exit For
        ' stops after the first match so SetUndo is not called repeatedly.
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then
            For Each Fig In MfCollection(MfPage)
                If Fig.GroupSelected Then
                    If Fig.FigType = FigTypeConstants.FIG_LINE Or Fig.FigType = FigTypeConstants.FIG_CURVE Or Fig.FigType = FigTypeConstants.FIG_FUNC1 Or Fig.FigType = FigTypeConstants.FIG_FUNC2 Then
                        SetUndo(Nothing) 'Just for set the Grp undo flag
                        Exit For
                    End If
                End If
            Next Fig
        End If
        For Each Fig In MfCollection(MfPage)
            With Fig
                ' Only GroupSelected counts here; figures with just a part selected are left
                ' unchanged, and the template is not updated.
                If .GroupSelected Then
                    If .FigType = FigTypeConstants.FIG_LINE Or .FigType = FigTypeConstants.FIG_CURVE Or .FigType = FigTypeConstants.FIG_FUNC1 Or .FigType = FigTypeConstants.FIG_FUNC2 Then
                        If (nFlag And 1) > 0 Then .ArrowLength = pArrowLength
                        If (nFlag And 2) > 0 Then .ArrowAngle = pArrowAngle
                        .CalcPoints()
                    End If
                End If
            End With
        Next Fig
        bEditFlag = True : Redraw()
    End Sub

    ''' <summary>
    ''' Applies a geometric pen choice: 0 clears shape and GDI bit, 1 to 3 use the index as the
    ''' shape, 4 takes the shape from frmGeometric, 6 toggles the GDI bit by prompt, and any other
    ''' index keeps the current shape and GDI bit.
    ''' </summary>
    Private Sub DoMenuGeometricPen(ByVal nIndex As Integer)

        Dim Pen As GeometricPenConstants
        Dim GDIPen As GeometricPenConstants
        Dim bGDIDot As Boolean
        Dim Fig As MfMake
        Dim intResult As MsgBoxResult
        Dim GrpDraw As MfPageObj
        Dim GrpBar As MfPageObj
        Dim bMarkerOn As Boolean

        ' Starts from the current state split into shape and GDI bit so that cases which change
        ' one half keep the other.
        Pen = nGeometricPen And GeometricPenConstants.GPEN_MASK
        GDIPen = nGeometricPen And GeometricPenConstants.GPEN_GDI
        Select Case nIndex
            Case 0
                Pen = GeometricPenConstants.GPEN_NONE
                GDIPen = GeometricPenConstants.GPEN_NONE
            Case 1 To 3
                ConfirmGeometric()
                Pen = nIndex
            Case 4
                ConfirmGeometric()
                CenterAlign(frmGeometric, DLG_VERTPOS.DVP_Center)
                With frmGeometric
                    .GeometricPen = Pen
                    ' Cancelling the dialog leaves every figure and the template untouched, before
                    ' the wait cursor is set.
                    If .ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                    Pen = .GeometricPen
                End With
            Case 6
                ConfirmGeometric()
                frmMsgBox.YesNo_CheckUnCheck()
                intResult = GMsgBox("このチェックボックスをオンにすると、GDIの機能を使って点線を描きます。<BR>" _
                + "点線のピッチの設定は無視されます。<BR>" _
                + "なお、描画時の線幅が1より小さくなるときは通常の点線を描きます。", vbYesNoCancel)
                frmMsgBox.CaptionRevert()
                Select Case intResult
                    Case MsgBoxResult.Yes
                        GDIPen = GeometricPenConstants.GPEN_GDI
                        ' Turning GDI drawing on with no shape chosen falls back to the round pen
                        ' so the combined value always has a shape.
                        If Pen = GeometricPenConstants.GPEN_NONE Then Pen = GeometricPenConstants.GPEN_ROUND
                        bGDIDot = True
                    Case MsgBoxResult.No
                        GDIPen = GeometricPenConstants.GPEN_NONE
                    Case Else
                        ' Cancel in the Yes/No/Cancel prompt also exits without changes.
                        Exit Sub
                End Select
        End Select
        ' Lets the closed dialog repaint before the wait cursor and the long loop begin.
        System.Windows.Forms.Application.DoEvents()
        UseWaitCursor = True
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then SetUndoIfGroupSelected()
        GrpDraw = New MfPageObj
        GrpBar = New MfPageObj
        ' Bar-graph and draw groups are gathered from group-selected figures only, before any pen
        ' changes, for the rebuild at the end.
        For Each Fig In MfCollection(MfPage)
            If Fig.GroupSelected Then
                If Fig.FigType = FigTypeConstants.FIG_GROUP Then
                    If Fig.FundType = "bargraph" Then GrpBar.Add(Fig)
                    If Fig.FundType = "draw" Then GrpDraw.Add(Fig)
                End If
            End If
        Next Fig
        ' Scans for at least one selected line marker to decide whether the
        ' apply-to-vertex-figures question is needed at all.
        For Each Fig In MfCollection(MfPage)
            If Fig.GroupSelectedDontCare Then
                If Fig.IsLineMarker Then
                    bMarkerOn = True : Exit For
                End If
            End If
        Next Fig
        If bMarkerOn Then
            intResult = GMsgBox("ジオメトリックペンの設定を頂点図形にも適用しますか。", vbYesNoCancel Or vbDefaultButton2)
            ' Cancel must clear the wait cursor itself because it leaves before the normal reset
            ' at the end.
            If intResult = MsgBoxResult.Cancel Then
                UseWaitCursor = False
                Exit Sub
            End If
            If intResult = MsgBoxResult.No Then bMarkerOn = False
        End If
        For Each Fig In MfCollection(MfPage)
            With Fig
                If .GroupSelectedDontCare Or .SelectedAnyPart Then
                    ' A marker figure is changed only if the user answered Yes, or if it has at
                    ' most two data points.
                    If Not .IsLineMarker Or bMarkerOn Or .DataCount <= 2 Then
                        .GeometricPen = Pen Or GDIPen
                        ' CalcPoints runs only when the GDI bit differs from nGeometricPen's; e.g.
                        ' with the bit currently off and Yes chosen, each figure is recalculated
                        ' and Solid becomes Dot, while a pure shape change from 1 to 3 skips
                        ' recalculation.
                        If GDIPen <> (nGeometricPen And GeometricPenConstants.GPEN_GDI) Then
                            If bGDIDot Then
                                If .LineStyle = LineStyleConstants.Solid Then .LineStyle = LineStyleConstants.Dot
                            End If
                            .CalcPoints()
                        End If
                    End If
                End If
            End With
        Next Fig
        UpdateDrawPlots(GrpDraw)
        For Each Fig In GrpBar
            UpdateBarGraph(Fig)
        Next Fig
        MfTemplate.GeometricPen = Pen Or GDIPen
        bEditFlag = True : Redraw()
        UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Shows the geometric pen notice when EMF output is off and the user has not yet ticked the
    ''' box; case 0 in DoMenuGeometricPen never calls it.
    ''' </summary>
    Private Sub ConfirmGeometric()
        Static bGeometricNoticeShown As Boolean

        If Not pubOutEMF Then
            If Not bGeometricNoticeShown Then
                With frmMsgBox
                    .SetFeedback()
                    GMsgBox("ジオメトリックペンを使うと、線の端点と接合部の形状を指定して線を描きます。", vbInformation)
                    bGeometricNoticeShown = .Checked()
                End With
            End If
        End If
    End Sub

    Private Sub PopupMenuGeometricPen_None_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGeometricPen_None.Click
        DoMenuGeometricPen(0)
    End Sub

    Private Sub PopupMenuGeometricPen_Round_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGeometricPen_Round.Click
        DoMenuGeometricPen(1)
    End Sub

    Private Sub PopupMenuGeometricPen_Box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGeometricPen_Box.Click
        DoMenuGeometricPen(2)
    End Sub

    Private Sub PopupMenuGeometricPen_Flat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGeometricPen_Flat.Click
        DoMenuGeometricPen(3)
    End Sub

    Private Sub PopupMenuGeometricPen_Complex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGeometricPen_Complex.Click
        DoMenuGeometricPen(4)
    End Sub

    ''' <summary>
    ''' Sets the line width with the same skipping rules, group collection and updates as
    ''' LetLineStyle, and also refreshes the width button tooltip.
    ''' </summary>
    Private Sub LetLineWidth(ByVal lw As Single)

        Dim Fig As MfMake
        Dim GrpAxis As MfPageObj
        Dim GrpBunpu As MfPageObj
        Dim GrpThreeD As MfPageObj
        Dim GrpDraw As MfPageObj
        Dim bAloneString, bTable As Boolean

        ' Mirror of the check in LetLineStyle: a width above 1 on an active figure already styled
        ' Dash through DashDotDot raises AlertLineStyle when the dotted-line switch is off.
        If Not pubSWDottedLine Then
            If lw > 1 Then
                If Not MfActive Is Nothing Then
                    If MfActive.LineStyle >= LineStyleConstants.Dash And MfActive.LineStyle <= LineStyleConstants.DashDotDot Then
                        AlertLineStyle()
                    End If
                End If
            End If
        End If
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then SetUndoIfGroupSelected()
        ' The tooltip is updated before the loop, so it shows the new width even when nothing is
        ' selected.
        btnLineWidth.ToolTipText = "線の幅:" + CStr(lw)

        GrpAxis = Nothing
        GrpBunpu = Nothing
        GrpThreeD = Nothing
        GrpDraw = Nothing
        For Each Fig In MfCollection(MfPage)
            With Fig
                If .GroupSelected Or .SelectedAnyPart Then
                    Select Case Fig.FigType
                        Case FigTypeConstants.FIG_FUNDAMENTAL
                            Select Case Fig.FundType
                                Case "string"
                                    If Fig.MfParent Is Nothing Then bAloneString = True
                                Case "table"
                                    If Fig.MfParent Is Nothing Then bTable = True
                                Case Else
                                    Fig.LineWidth = lw : Fig.CalcPoints()
                            End Select
                        Case FigTypeConstants.FIG_GROUP
                            Fig.LineWidth = lw : Fig.CalcPoints()
                            Select Case Fig.FundType
                                Case "axis"
                                    If GrpAxis Is Nothing Then GrpAxis = New MfPageObj
                                    GrpAxis.Add(Fig)
                                Case "bunpu"
                                    If GrpBunpu Is Nothing Then GrpBunpu = New MfPageObj
                                    GrpBunpu.Add(Fig)
                                Case "threed"
                                    If GrpThreeD Is Nothing Then GrpThreeD = New MfPageObj
                                    GrpThreeD.Add(Fig)
                                Case "draw"
                                    If GrpDraw Is Nothing Then GrpDraw = New MfPageObj
                                    GrpDraw.Add(Fig)
                            End Select
                        Case Else
                            Fig.LineWidth = lw : Fig.CalcPoints()
                    End Select
                End If
            End With
        Next Fig
        UpdateGraphAxes(GrpAxis)
        UpdateDrawPlots(GrpDraw)
        If Not GrpBunpu Is Nothing Then
            For Each Fig In GrpBunpu
                UpdateBunpuGraph(Fig, False)
            Next Fig
        End If
        If Not GrpThreeD Is Nothing Then
            For Each Fig In GrpThreeD
                UpdateThreeDPlot(Fig)
            Next Fig
        End If
        If bAloneString Then AlertStringAlone("線の幅")
        ' Tables get a different alert label from strings here, while LetLineStyle uses one label
        ' for both.
        If bTable Then AlertTable("罫線の幅")
        MfTemplate.LineWidth = lw
        bEditFlag = True : Redraw()
    End Sub

    ''' <summary>
    ''' One handler serves all fixed widths: Val reads the leading number of the item's text, so an
    ''' item labelled 2.5 applies 2.5.
    ''' </summary>
    Private Sub PopupMenuLineWidth_05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineWidth_05.Click, _
            PopupMenuLineWidth_1.Click, PopupMenuLineWidth_15.Click, PopupMenuLineWidth_2.Click, PopupMenuLineWidth_25.Click, PopupMenuLineWidth_3.Click, _
            PopupMenuLineWidth_4.Click, PopupMenuLineWidth_5.Click, PopupMenuLineWidth_6.Click, PopupMenuLineWidth_7.Click, PopupMenuLineWidth_8.Click
        LetLineWidth(Val(CType(sender, System.Windows.Forms.ToolStripMenuItem).Text))
    End Sub

    Private Sub PopupMenuLineWidth_User_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuLineWidth_User.Click
        Dim strOld As String
        Dim LW As Single
        ' The current attribute width becomes the default text in the input box.
        strOld = MfAttr.LineWidth
        strOld = Narrow(GInputBox(Nothing, "線の太さを0～100の範囲で入力してください。<BR>線幅が0のときは、描画可能な最も細い線を描きます。",
                    , strOld))
        ' Cancel is read from frmInput after the box closes; a cancelled entry changes nothing.
        If frmInput.ReturnCancel Then Exit Sub
        ' The text is evaluated as an expression and its real part is used; a negative result is
        ' ignored and no width is applied.
        LW = Eval(strOld).Real
        If LW >= 0 Then LetLineWidth(LW)
    End Sub

    ''' <summary>
    ''' Builds the page list only when there is more than one page, since pages run from 0 to
    ''' MfPageMax; with MfPageMax 2 it lists three entries numbered 1 to 3.
    ''' </summary>
    Private Sub pnlPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlPage.Click
        Dim i As Integer
        If MfPageMax > 0 Then
            With lbPage
                ' BeginUpdate and EndUpdate keep the list from repainting once per added item.
                .BeginUpdate()
                .Items.Clear()
                For i = 0 To MfPageMax
                    .Items.Add(CStr(i + 1) + "ページ")
                Next
                .EndUpdate()
                ' Preselects the current page; list indexes are zero-based like MfPage, so no
                ' offset is needed.
                .SelectedIndex = MfPage
                ' Places the list at the panel's left edge with its bottom on the status strip's
                ' top.
                .Location = New System.Drawing.Point(pnlPage.Bounds.Left, StatusStrip1.Top - lbPage.Height)
                .BringToFront()
                .Show()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Hides the list before switching pages; a click that selects nothing leaves it open.
    ''' </summary>
    Private Sub lbPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbPage.Click
        With lbPage
            If .SelectedIndex >= 0 Then
                .Hide()
                PageTo(.SelectedIndex)
            End If
        End With
    End Sub

    Private Sub lbPage_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbPage.KeyDown
        ' Return selects the same way as a click, and Escape closes the list without changing the
        ' page.
        If e.KeyCode = Keys.Return Then
            With lbPage
                If .SelectedIndex >= 0 Then
                    .Hide()
                    PageTo(.SelectedIndex)
                End If
            End With
        ElseIf e.KeyCode = Keys.Escape Then
            lbPage.Hide()
        End If
    End Sub

End Class
