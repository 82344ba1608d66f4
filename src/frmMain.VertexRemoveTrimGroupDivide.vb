' Runs guide-line edits on the selected top-level figures of the current page: deleting vertices
' beyond a horizontal or vertical guide, trimming them so a new point sits on the guide, and
' splitting group figures that straddle a guide into two new groups. Each operation first gathers
' the selected figures with no parent from MfCollection(MfPage), then asks the user through
' frmMsgBox and an optional detail chooser, and calls SetUndo before any figure changes.
' Per-figure work is then handed to MfMake methods, after which bEditFlag is set and Redraw runs.
' The guide position comes from pubGuideX and pubGuideY, and Static locals keep each dialog's last
' choice between calls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Left/width and top/height pairs passed to the per-figure delete and trim methods instead of
    ''' the other guide coordinate when the detail menu returns option 3; horizontal-guide
    ''' operations pass left and width, vertical-guide operations pass top and height.
    ''' </summary>
    Dim vPosSizeLeft As Single
    Dim vPosSizeWidth As Single
    Dim vPosSizeTop As Single
    Dim vPosSizeHeight As Single

    ''' <summary>
    ''' Index 0 to 3 selects the region above, below, left of or right of the guide, with cases 0
    ''' and 1 comparing against pubGuideY and cases 2 and 3 against pubGuideX.
    ''' </summary>
    Private Sub DoMenuVertexRemove(ByVal Index As Short)
        Dim MfItemCol As New MfPageObj
        Dim Mf As MfMake
        Dim n As Integer

        ' With no visible guide there is no line to compare against, so NeedGuide prompts the user
        ' and nothing is changed.
        If Not pubGuideShow Then
            Call NeedGuide()
            Exit Sub
        End If

        ' No active figure means nothing is selected, so the routine leaves before building the
        ' work list.
        If MfActive Is Nothing Then Exit Sub

        'アクティブ図形のコレクションを作成
        For Each Mf In MfCollection(MfPage)
            ' Only selected figures without a parent are collected, so a child figure inside a
            ' group is never added to the list on its own.
            If Mf.Selected = True And Mf.NoParent = True Then
                MfItemCol.Add(Mf, Nothing, Nothing, Nothing)
            End If
        Next

        '選択された図形がない場合は終了
        If MfItemCol.Count() = 0 Then Exit Sub

        ' MsgDel1 completes the direction phrase in both the confirm box and the chooser.
        Dim MsgDel1 As String
        ' MsgH and MsgV are passed as the check-option text of the detail chooser, MsgH for the
        ' horizontal-guide cases and MsgV for the vertical ones.
        Dim MsgH As String
        Dim MsgV As String

        Dim COM01 As String
        Dim COM02 As String
        Dim COM03 As String
        Dim COM04 As String
        Dim COM05 As String
        Dim COM06 As String
        Dim COM07 As String
        Dim COM08 As String

        MsgDel1 = "にある頂点を削除します。 "
        MsgH = "削除した頂点を前後の点で補間する|頂点を削除してからそのX座標を元にY座標を前後の点で直線補間した頂点を作ります。"
        MsgV = "削除した頂点を前後の点で補間する|頂点を削除してからそのY座標を元にX座標を前後の点で直線補間した頂点を作ります。"

        ' SetVertexCommands fills the eight labels; COM01 to COM04 label the horizontal-guide
        ' choices and COM05 to COM08 the vertical-guide choices.
        Call SetVertexCommands(COM01, COM02, COM03, COM04, COM05, COM06, COM07, COM08)

        ' Static locals belong to this procedure alone, so these remembered choices are separate
        ' from the same-named ones in DoMenuVertexTrim; CapH serves cases 0 and 1, CapV cases 2
        ' and 3, and Fan all four.
        Static CapH As Integer
        Static CapV As Integer
        Static Fan As Integer
        ' If the user presses OK without opening the detail menu, Option1 stays 0 and bFan stays
        ' False, so the default run is option 0 with the check off.
        Dim bFan As Boolean
        Dim Option1 As Integer
        ' DelRes holds one figure's result; n keeps the last nonzero one so the failure message
        ' can be shown once after the loop.
        Dim DelRes As Integer

        Select Case Index
            Case 0
                With frmMsgBox
                    ' Yes is relabelled OK to run with the defaults, No opens the detail menu, and
                    ' Cancel aborts.
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    'ガイド線よりも上にある頂点を削除?
                    GMsgBox("水平ガイド線よりも上" & MsgDel1, MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXDELU, 0)
                    Call .CaptionRevert()
                    ' Cancel exits before SetUndo, so no undo step is recorded and no figure
                    ' changes.
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxExCheck2(CapH, "頂点の削除", "水平ガイド線よりも上" & MsgDel1, MsgH, Fan, COM01, COM02, COM03, COM04, "キャンセル#")
                        ' Only results 0 to 3 continue; anything else leaves before undo is set.
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                        ' The chooser writes the check state back into Fan, where 1 means checked.
                        bFan = (Fan = 1)
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより上の頂点を削除
                For Each Mf In MfItemCol
                    ' Option 3 passes the stored left and width as the last two arguments; every
                    ' other option passes the vertical guide X and zero.
                    If Option1 = 3 Then
                        DelRes = Mf.TopDeletePoints(pubGuideY, bFan, Option1, vPosSizeLeft, vPosSizeWidth)
                    Else
                        DelRes = Mf.TopDeletePoints(pubGuideY, bFan, Option1, pubGuideX, 0)
                    End If
                    ' With Option Strict Off, an Integer in an If counts as True when nonzero; for
                    ' results 0, 2, 0 over three figures n ends at 2 and the message appears, yet
                    ' the loop still processes every figure.
                    If DelRes Then
                        n = DelRes
                    End If
                Next Mf
            Case 1
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    'ガイド線よりも下にある頂点を削除?
                    GMsgBox("水平ガイド線よりも下" & MsgDel1, MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXDELD, 0)
                    Call .CaptionRevert()
                    ' Same flow as case 0, checking vertices below the horizontal guide.
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxExCheck2(CapH, "頂点の削除", "水平ガイド線よりも下" & MsgDel1, MsgH, Fan, COM01, COM02, COM03, COM04, "キャンセル#")
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                        bFan = (Fan = 1)
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより下の頂点を削除
                For Each Mf In MfItemCol
                    If Option1 = 3 Then
                        DelRes = Mf.BottomDeletePoints(pubGuideY, bFan, Option1, vPosSizeLeft, vPosSizeWidth)
                    Else
                        DelRes = Mf.BottomDeletePoints(pubGuideY, bFan, Option1, pubGuideX, 0)
                    End If
                    If DelRes Then
                        n = DelRes
                    End If
                Next Mf
            Case 2
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    '垂直ガイド線よりも左にある頂点を削除?
                    GMsgBox("垂直ガイド線よりも左" & MsgDel1, MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXDELL, 0)
                    Call .CaptionRevert()
                    ' Same flow against the vertical guide, using CapV, MsgV and the COM05 to
                    ' COM08 labels.
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxExCheck2(CapV, "頂点の削除", "垂直ガイド線よりも左" & MsgDel1, MsgV, Fan, COM05, COM06, COM07, COM08, "キャンセル#")
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                        bFan = (Fan = 1)
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより左の頂点を削除
                For Each Mf In MfItemCol
                    If Option1 = 3 Then
                        ' For vertical-guide cases option 3 passes top and height instead of left
                        ' and width, and other options pass pubGuideY.
                        DelRes = Mf.LeftDeletePoints(pubGuideX, bFan, Option1, vPosSizeTop, vPosSizeHeight)
                    Else
                        DelRes = Mf.LeftDeletePoints(pubGuideX, bFan, Option1, pubGuideY, 0)
                    End If
                    If DelRes Then
                        n = DelRes
                    End If
                Next Mf
            Case 3
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    '垂直ガイド線よりも右にある頂点を削除?
                    GMsgBox("垂直ガイド線よりも右" & MsgDel1, MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXDELR, 0)
                    Call .CaptionRevert()
                    ' Same flow as case 2, for vertices to the right of the vertical guide.
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxExCheck2(CapV, "頂点の削除", "垂直ガイド線よりも右" & MsgDel1, MsgV, Fan, COM05, COM06, COM07, COM08, "キャンセル#")
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                        bFan = (Fan = 1)
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより右の頂点を削除
                For Each Mf In MfItemCol
                    If Option1 = 3 Then
                        DelRes = Mf.RightDeletePoints(pubGuideX, bFan, Option1, vPosSizeTop, vPosSizeHeight)
                    Else
                        DelRes = Mf.RightDeletePoints(pubGuideX, bFan, Option1, pubGuideY, 0)
                    End If
                    If DelRes Then
                        n = DelRes
                    End If
                Next Mf
        End Select

        ' A horizontal-guide operation needs the vertices ordered by X and a vertical one by Y, so
        ' Index 0 or 1 names X in the message and 2 or 3 names Y.
        If n Then
            Dim XY As String
            If Index <= 1 Then
                XY = "X"
            Else
                XY = "Y"
            End If
            GMsgBox("頂点の" & XY & "座標が昇順または降順に並んでいないので、指定された操作を完了できませんでした。", MsgBoxStyle.OkOnly, "", My.Resources.Resources.MSG_FAIL, 0)
        End If
        '画面を再表示
        bEditFlag = True
        ' The edit flag and redraw run even after the failure message, because figures that
        ' succeeded earlier in the loop are already changed.
        Call Redraw(False)

    End Sub

    ''' <summary>
    ''' On Error Resume Next makes an error raised inside DoMenuVertexTrim resume here, so EndMenu
    ''' still runs.
    ''' </summary>
    Private Sub MenuVertexTrim_Top_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexTrim_Top.Click
        pubDialogTitle = "頂点のトリミング"
        On Error Resume Next
        DoMenuVertexTrim(0)
        Call EndMenu()
    End Sub
    ''' <summary>
    ''' Same as the top handler with Index 1, the region below the horizontal guide.
    ''' </summary>
    Private Sub MenuVertexTrim_Bottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexTrim_Bottom.Click
        pubDialogTitle = "頂点のトリミング"
        On Error Resume Next
        DoMenuVertexTrim(1)
        Call EndMenu()
    End Sub
    ''' <summary>
    ''' Same as the top handler with Index 2, the region left of the vertical guide.
    ''' </summary>
    Private Sub MenuVertexTrim_Left_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexTrim_Left.Click
        pubDialogTitle = "頂点のトリミング"
        On Error Resume Next
        DoMenuVertexTrim(2)
        Call EndMenu()
    End Sub
    ''' <summary>
    ''' Same as the top handler with Index 3, the region right of the vertical guide.
    ''' </summary>
    Private Sub MenuVertexTrim_Right_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexTrim_Right.Click
        pubDialogTitle = "頂点のトリミング"
        On Error Resume Next
        DoMenuVertexTrim(3)
        Call EndMenu()
    End Sub
    ''' <summary>
    ''' Same gathering, confirm and undo flow as DoMenuVertexRemove, but it uses ChooseBoxEx2 with
    ''' no check option and calls the Trim methods, which the prompts describe as deleting vertices
    ''' past the guide and adding a point where the figure meets it.
    ''' </summary>
    Private Sub DoMenuVertexTrim(ByVal Index As Short)
        Dim MfItemCol As New MfPageObj
        Dim Mf As MfMake
        Dim n As Integer

        If Not pubGuideShow Then
            Call NeedGuide()
            Exit Sub
        End If

        If MfActive Is Nothing Then Exit Sub

        'アクティブ図形のコレクションを作成
        For Each Mf In MfCollection(MfPage)
            If Mf.Selected = True And Mf.NoParent = True Then
                MfItemCol.Add(Mf, Nothing, Nothing, Nothing)
            End If
        Next

        '選択された図形がない場合は終了
        If MfItemCol.Count() = 0 Then Exit Sub

        Dim COM01 As String
        Dim COM02 As String
        Dim COM03 As String
        Dim COM04 As String
        Dim COM05 As String
        Dim COM06 As String
        Dim COM07 As String
        Dim COM08 As String

        Call SetVertexCommands(COM01, COM02, COM03, COM04, COM05, COM06, COM07, COM08)
        ' These Static choices are kept apart from the ones in DoMenuVertexRemove, so each command
        ' remembers its own last option.
        Static CapH As Integer
        Static CapV As Integer
        ' Option1 stays 0 when OK is pressed directly, so the default trim is option 0.
        Dim Option1 As Integer
        Dim TrimRes As Integer

        Select Case Index
            Case 0
                'ガイド線よりも上にある頂点を削除
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    GMsgBox("水平ガイド線よりも上にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXTRIMU, 0)
                    Call .CaptionRevert()
                    ' Cancelling leaves before SetUndo, so no undo entry is created.
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxEx2(CapH, "頂点のトリミング", "水平ガイド線よりも上にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", COM01, COM02, COM03, COM04, "キャンセル#")
                        ' Only results 0 to 3 go on to trimming.
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより上の頂点を削除
                For Each Mf In MfItemCol
                    ' Option 3 trims using the stored left and width; other options pass the
                    ' vertical guide X and zero.
                    If Option1 = 3 Then
                        TrimRes = Mf.TopTrimPoints(pubGuideY, Option1, vPosSizeLeft, vPosSizeWidth)
                    Else
                        TrimRes = Mf.TopTrimPoints(pubGuideY, Option1, pubGuideX, 0)
                    End If
                    ' A nonzero TrimRes marks a figure that could not be trimmed; the loop still
                    ' continues through the remaining figures.
                    If TrimRes Then
                        n = TrimRes
                    End If
                Next Mf
            Case 1
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    'ガイド線よりも下にある頂点を削除
                    GMsgBox("水平ガイド線よりも下にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXTRIMD, 0)
                    Call .CaptionRevert()
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxEx2(CapH, "頂点のトリミング", "水平ガイド線よりも下にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", COM01, COM02, COM03, COM04, "キャンセル#")
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより下の頂点を削除
                For Each Mf In MfItemCol
                    If Option1 = 3 Then
                        TrimRes = Mf.BottomTrimPoints(pubGuideY, Option1, vPosSizeLeft, vPosSizeWidth)
                    Else
                        TrimRes = Mf.BottomTrimPoints(pubGuideY, Option1, pubGuideX, 0)
                    End If
                    If TrimRes Then
                        n = TrimRes
                    End If
                Next Mf
            Case 2
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    '垂直ガイド線よりも左にある頂点を削除
                    GMsgBox("垂直ガイド線よりも左にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXTRIML, 0)
                    Call .CaptionRevert()
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxEx2(CapV, "頂点のトリミング", "垂直ガイド線よりも左にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", COM05, COM06, COM07, COM08, "キャンセル#")
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより左の頂点を削除
                For Each Mf In MfItemCol
                    If Option1 = 3 Then
                        ' Vertical-guide trims pass top and height for option 3 and pubGuideY
                        ' otherwise.
                        TrimRes = Mf.LeftTrimPoints(pubGuideX, Option1, vPosSizeTop, vPosSizeHeight)
                    Else
                        TrimRes = Mf.LeftTrimPoints(pubGuideX, Option1, pubGuideY, 0)
                    End If
                    If TrimRes Then
                        n = TrimRes
                    End If
                Next Mf
            Case 3
                With frmMsgBox
                    .cmdYes.Text = "OK"
                    .cmdNo.Text = "詳細メニュー"
                    '垂直ガイド線よりも右にある頂点を削除
                    GMsgBox("垂直ガイド線よりも右にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", MsgBoxStyle.YesNoCancel, "", My.Resources.Resources.MSG_VERTEXTRIMR, 0)
                    Call .CaptionRevert()
                    If .ReturnCancel = True Then Exit Sub
                    If .ReturnNo = True Then
                        Option1 = ChooseBoxEx2(CapV, "頂点のトリミング", "垂直ガイド線よりも右にある頂点を削除し、ガイド線との交点に新しい点を作ります。 ", COM05, COM06, COM07, COM08, "キャンセル#")
                        If Option1 < 0 Or Option1 > 3 Then Exit Sub
                    End If
                End With
                'Undoモードに設定
                Call SetUndo(Nothing)
                'ガイドより右の頂点を削除
                For Each Mf In MfItemCol
                    If Option1 = 3 Then
                        TrimRes = Mf.RightTrimPoints(pubGuideX, Option1, vPosSizeTop, vPosSizeHeight)
                    Else
                        TrimRes = Mf.RightTrimPoints(pubGuideX, Option1, pubGuideY, 0)
                    End If
                    If TrimRes Then
                        n = TrimRes
                    End If
                Next Mf
        End Select

        ' Index 0 or 1 names X and 2 or 3 names Y, matching the axis along which the vertices must
        ' be ordered.
        If n Then
            Dim XY As String
            If Index <= 1 Then
                XY = "X"
            Else
                XY = "Y"
            End If
            GMsgBox("頂点の" & XY & "座標が昇順または降順に並んでいないので、指定された操作を完了できませんでした。", MsgBoxStyle.OkOnly, "", My.Resources.Resources.MSG_FAIL, 0)
        End If
        '画面を再表示
        bEditFlag = True
        ' Redraws even after a failure so that figures already trimmed are shown.
        Call Redraw(False)
    End Sub

    ''' <summary>
    ''' Try with an empty Catch swallows any exception from DoMenuVertexDiv so EndMenu always runs;
    ''' Index 0 splits above and below, 1 left and right.
    ''' </summary>
    Private Sub MenuVertexDivide_UpDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexDivide_UpDown.Click
        pubDialogTitle = "頂点の分離"
        Try
            Call DoMenuVertexDiv(0)
        Catch ex As Exception
        End Try
        Call EndMenu()
    End Sub
    ''' <summary>
    ''' Same as the up/down handler with Index 1.
    ''' </summary>
    Private Sub MenuVertexDivide_LeftRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexDivide_LeftRight.Click
        pubDialogTitle = "頂点の分離"
        Try
            Call DoMenuVertexDiv(1)
        Catch ex As Exception
        End Try
        Call EndMenu()
    End Sub

    ''' <summary>
    ''' Index 0 splits at the horizontal guide and any other value at the vertical guide; each
    ''' straddling group is replaced by up to two new groups whose child lines are cut at the guide.
    ''' </summary>
    Private Sub DoMenuGroupDiv(ByVal Index As Integer)
        Dim GroupItemCol As New MfPageObj
        Dim MfItem As MfMake
        ' Static, so the chooser reopens on the last choice; both directions share it.
        Static n As Integer

        'アクティブ図形名を取得
        For Each MfItem In MfCollection(MfPage)
            If MfItem.Selected Then
                If MfItem.NoParent Then
                    If MfItem.IsGroupLine Then
                        If Index = 0 Then
                            ' The product is negative only when MinY and MaxY lie strictly on
                            ' opposite sides of the guide; with MinY 10, MaxY 50 and guide 30 it
                            ' is -20*20 = -400 and the group is taken, while a guide at 50 gives 0
                            ' and the group is skipped.
                            If (MfItem.MinY() - pubGuideY) * (MfItem.MaxY() - pubGuideY) < 0 Then
                                'オブジェクトをコレクションに追加
                                GroupItemCol.Add(MfItem, Nothing, Nothing, Nothing)
                            End If
                        Else
                            ' Same straddle test on X against the vertical guide.
                            If (MfItem.MinX() - pubGuideX) * (MfItem.MaxX() - pubGuideX) < 0 Then
                                'オブジェクトをコレクションに追加
                                GroupItemCol.Add(MfItem, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            End If
        Next MfItem

        ' If no selected group crosses the guide the routine leaves without showing the chooser or
        ' recording undo.
        If GroupItemCol.Count() = 0 Then Exit Sub

        Dim MfItem1 As MfMake
        Dim MfChild As MfMake
        Dim MfChild1 As MfMake
        Dim MfItemAdd0 As MfMake
        Dim MfItemAdd1 As MfMake
        Dim i As Integer
        Dim x As Single
        Dim xx As Single
        Dim xk As Single
        Dim y As Single
        Dim yy As Single
        Dim yk As Single
        Dim x0 As Single
        Dim y0 As Single
        Dim x1 As Single
        Dim y1 As Single

        Dim Option1 As Integer
        Select Case Index
            Case 0
                'ガイド線の上下でオブジェクトを分割
                GuideXFlag = 1
                ' Redraw runs with GuideXFlag set to 1 while the chooser is up; the flag is
                ' cleared as soon as the chooser returns.
                Call Redraw(False)
                Option1 = ChooseBoxEx2(n, "", "水平ガイド線の上下でオブジェクトを分割します。", "境界長方形を変更しないで二重化(&O)", "境界長方形を上下に分割(&D)", "キャンセル#")
                GuideXFlag = 0
                ' Only 0, keep the bounding rectangle in both halves, and 1, split it, continue;
                ' the redraw on exit runs with the flag already cleared.
                If Option1 < 0 Or Option1 > 1 Then
                    Call Redraw(False)
                    Exit Sub
                End If
                'Undoモードに設定
                Call SetUndo(Nothing)
                ' Each straddling group yields MfItemAdd0 for the side with smaller Y and
                ' MfItemAdd1 for the side with larger Y.
                For Each MfItem In GroupItemCol
                    MfItemAdd0 = New MfMake
                    MfItemAdd1 = New MfMake
                    With MfItem
                        ' The bounds are read from the original before any copy, because option 1
                        ' builds new rectangles from them.
                        x0 = .MinX()
                        y0 = .MinY()
                        x1 = .MaxX()
                        y1 = .MaxY()
                        ' Both halves start as copies of the original group; their children are
                        ' built separately below.
                        Call .CopyObject(MfItemAdd0, False, False)
                        Call .CopyObject(MfItemAdd1, False, False)
                        If Option1 = 1 Then
                            ' With x0 0, x1 100, y0 10, y1 50 and guide 30, this half becomes the
                            ' rectangle (0,30),(100,30),(100,10),(0,10), and the next becomes
                            ' (0,50),(100,50),(100,30),(0,30).
                            With MfItemAdd0
                                .ClearData()
                                .AddData(x0, pubGuideY)
                                .AddData(x1, pubGuideY)
                                .AddData(x1, y0)
                                .AddData(x0, y0)
                                .CalcPoints(False)
                            End With
                            With MfItemAdd1
                                .ClearData()
                                .AddData(x0, y1)
                                .AddData(x1, y1)
                                .AddData(x1, pubGuideY)
                                .AddData(x0, pubGuideY)
                                .CalcPoints(False)
                            End With
                        End If
                        ' Each child is walked vertex by vertex and cut into runs; MfChild gathers
                        ' the run on the smaller-Y side and MfChild1 the run on the larger-Y side.
                        For Each MfItem1 In MfItem.Children
                            MfChild = New MfMake
                            MfChild1 = New MfMake
                            ' CopyGroup gives each piece the child's attributes and ClearData then
                            ' empties it, so a piece starts with no vertices.
                            Call MfItem1.CopyGroup(MfChild)
                            Call MfChild.ClearData()
                            Call MfItem1.CopyGroup(MfChild1)
                            Call MfChild1.ClearData()
                            With MfItem1
                                For i = 0 To .DataCount() - 1
                                    x = .DataX(i)
                                    y = .DataY(i)
                                    ' The first vertex has no predecessor, and xk and yk may still
                                    ' hold the last vertex of the previous child, so the crossing
                                    ' test starts at the second vertex.
                                    If i > 0 Then
                                        ' When consecutive vertices lie strictly on opposite
                                        ' sides, the crossing is interpolated and added to both
                                        ' pieces so each run ends or begins on the guide; from
                                        ' (0,20) to (10,40) with guide 30, xx = 0 +
                                        ' 10*(30-20)/(40-20) = 5. The opposite signs ensure y
                                        ' differs from yk, so the division is never by zero.
                                        If (yk - pubGuideY) * (y - pubGuideY) < 0 Then
                                            yy = pubGuideY
                                            xx = xk + (x - xk) * (yy - yk) / (y - yk)
                                            Call MfChild.AddData(xx, yy)
                                            Call MfChild1.AddData(xx, yy)
                                        End If
                                    End If
                                    ' Vertices within 0.001 of the guide count as on it and go to
                                    ' both pieces.
                                    If y < pubGuideY - 0.001F Then
                                        ' Returning to the smaller-Y side closes the larger-Y run:
                                        ' with at least two points it is finished, parented to
                                        ' MfItemAdd1 and replaced by a fresh copy, while a
                                        ' one-point run is simply cleared.
                                        If MfChild1.DataCount() >= 2 Then
                                            Call MfChild1.CalcPoints(False)
                                            MfChild1.MfParent = MfItemAdd1
                                            Call MfItemAdd1.Children.Add(MfChild1, Nothing, Nothing, Nothing)
                                            MfChild1 = New MfMake
                                            Call MfItem1.CopyGroup(MfChild1)
                                        End If
                                        Call MfChild1.ClearData()
                                        Call MfChild.AddData(x, y)
                                    ElseIf y > pubGuideY + 0.001F Then
                                        ' Mirror of the branch above: reaching the larger-Y side
                                        ' closes the smaller-Y run into MfItemAdd0.
                                        If MfChild.DataCount() >= 2 Then
                                            Call MfChild.CalcPoints(False)
                                            MfChild.MfParent = MfItemAdd0
                                            Call MfItemAdd0.Children.Add(MfChild, Nothing, Nothing, Nothing)
                                            MfChild = New MfMake
                                            Call MfItem1.CopyGroup(MfChild)
                                        End If
                                        Call MfChild.ClearData()
                                        Call MfChild1.AddData(x, y)
                                    Else
                                        ' A point on the guide is shared, so both runs continue
                                        ' from it.
                                        Call MfChild.AddData(x, y)
                                        Call MfChild1.AddData(x, y)
                                    End If
                                    ' The previous vertex is kept for the next crossing test.
                                    xk = x
                                    yk = y
                                Next i
                            End With
                            ' After the last vertex any open run of two or more points is stored;
                            ' shorter leftovers are dropped.
                            If MfChild.DataCount() >= 2 Then
                                Call MfChild.CalcPoints(False)
                                MfChild.MfParent = MfItemAdd0
                                Call MfItemAdd0.Children.Add(MfChild, Nothing, Nothing, Nothing)
                            End If
                            If MfChild1.DataCount() >= 2 Then
                                Call MfChild1.CalcPoints(False)
                                MfChild1.MfParent = MfItemAdd1
                                Call MfItemAdd1.Children.Add(MfChild1, Nothing, Nothing, Nothing)
                            End If
                        Next MfItem1
                        ' A half is registered only if it received children, so a half with no
                        ' lines is never added; children go in through AddGroup before the group
                        ' itself through AddMfItem.
                        If MfItemAdd1.ChildrenCount() > 0 Then
                            For Each MfItem1 In MfItemAdd1.Children
                                Call AddGroup(MfItem1)
                            Next MfItem1
                            Call AddMfItem(MfItemAdd1)
                            ' When the original was the active figure, activity moves to the new
                            ' half; MfItemAdd0 is handled second, so it ends active when both
                            ' halves exist.
                            If MfItem Is MfActive Then
                                Call SetMfActive(MfItemAdd1, False)
                            End If
                        End If
                        If MfItemAdd0.ChildrenCount() > 0 Then
                            For Each MfItem1 In MfItemAdd0.Children
                                Call AddGroup(MfItem1)
                            Next MfItem1
                            Call AddMfItem(MfItemAdd0)
                            If MfItem Is MfActive Then
                                Call SetMfActive(MfItemAdd0, False)
                            End If
                        End If
                    End With
                Next MfItem

            ' Same algorithm on X: MfChild and MfItemAdd0 take the smaller-X (left) side, MfChild1
            ' and MfItemAdd1 the right.
            Case 1

                'ガイド線の左右でオブジェクトを分割
                GuideYFlag = 1
                Call Redraw(False)
                Option1 = ChooseBoxEx2(n, "", "垂直ガイド線の左右でオブジェクトを分割します。", "境界長方形を変更しないで二重化(&O)", "境界長方形を左右に分割(&D)", "キャンセル#")
                GuideYFlag = 0
                If Option1 < 0 Or Option1 > 1 Then
                    Call Redraw(False)
                    Exit Sub
                End If
                'Undoモードに設定
                Call SetUndo(Nothing)
                For Each MfItem In GroupItemCol
                    MfItemAdd0 = New MfMake
                    MfItemAdd1 = New MfMake
                    With MfItem
                        x0 = .MinX()
                        y0 = .MinY()
                        x1 = .MaxX()
                        y1 = .MaxY()
                        Call .CopyObject(MfItemAdd0, False, False)
                        Call .CopyObject(MfItemAdd1, False, False)
                        ' Option 1 gives MfItemAdd0 the rectangle from x0 to the guide and
                        ' MfItemAdd1 the one from the guide to x1, both spanning y0 to y1.
                        If Option1 = 1 Then
                            With MfItemAdd0
                                .ClearData()
                                .AddData(x0, y1)
                                .AddData(pubGuideX, y1)
                                .AddData(pubGuideX, y0)
                                .AddData(x0, y0)
                                .CalcPoints(False)
                            End With
                            With MfItemAdd1
                                .ClearData()
                                .AddData(pubGuideX, y1)
                                .AddData(x1, y1)
                                .AddData(x1, y0)
                                .AddData(pubGuideX, y0)
                                .CalcPoints(False)
                            End With
                        End If
                        For Each MfItem1 In MfItem.Children
                            MfChild = New MfMake
                            MfChild1 = New MfMake
                            Call MfItem1.CopyGroup(MfChild)
                            Call MfChild.ClearData()
                            Call MfItem1.CopyGroup(MfChild1)
                            Call MfChild1.ClearData()
                            With MfItem1
                                For i = 0 To .DataCount() - 1
                                    x = .DataX(i)
                                    y = .DataY(i)
                                    If i > 0 Then
                                        ' The crossing Y is interpolated along X; from (20,0) to
                                        ' (40,10) with guide 30, yy = 0 + 10*(30-20)/(40-20) = 5.
                                        If (xk - pubGuideX) * (x - pubGuideX) < 0 Then
                                            xx = pubGuideX
                                            yy = yk + (y - yk) * (xx - xk) / (x - xk)
                                            Call MfChild.AddData(xx, yy)
                                            Call MfChild1.AddData(xx, yy)
                                        End If
                                    End If
                                    If x < pubGuideX - 0.001F Then
                                        If MfChild1.DataCount() >= 2 Then
                                            Call MfChild1.CalcPoints(False)
                                            MfChild1.MfParent = MfItemAdd1
                                            Call MfItemAdd1.Children.Add(MfChild1, Nothing, Nothing, Nothing)
                                            MfChild1 = New MfMake
                                            Call MfItem1.CopyGroup(MfChild1)
                                        End If
                                        Call MfChild1.ClearData()
                                        Call MfChild.AddData(x, y)
                                    ElseIf x > pubGuideX + 0.001F Then
                                        If MfChild.DataCount() >= 2 Then
                                            ' Only in this branch is the piece's FigType set to
                                            ' FIG_LINE before it joins MfItemAdd0; other stored
                                            ' pieces keep the type copied by CopyGroup.
                                            MfChild.FigType = FigTypeConstants.FIG_LINE
                                            Call MfChild.CalcPoints(False)
                                            MfChild.MfParent = MfItemAdd0
                                            Call MfItemAdd0.Children.Add(MfChild, Nothing, Nothing, Nothing)
                                            MfChild = New MfMake
                                            Call MfItem1.CopyGroup(MfChild)
                                        End If
                                        Call MfChild.ClearData()
                                        Call MfChild1.AddData(x, y)
                                    Else
                                        Call MfChild.AddData(x, y)
                                        Call MfChild1.AddData(x, y)
                                    End If
                                    xk = x
                                    yk = y
                                Next i
                                ' The leftover runs are stored inside the With block here, with
                                ' the same two-point minimum as the horizontal case.
                                If MfChild.DataCount() >= 2 Then
                                    Call MfChild.CalcPoints(False)
                                    MfChild.MfParent = MfItemAdd0
                                    Call MfItemAdd0.Children.Add(MfChild, Nothing, Nothing, Nothing)
                                End If
                                If MfChild1.DataCount() >= 2 Then
                                    Call MfChild1.CalcPoints(False)
                                    MfChild1.MfParent = MfItemAdd1
                                    Call MfItemAdd1.Children.Add(MfChild1, Nothing, Nothing, Nothing)
                                End If
                            End With
                        Next MfItem1
                        If MfItemAdd1.ChildrenCount() > 0 Then
                            For Each MfItem1 In MfItemAdd1.Children
                                Call AddGroup(MfItem1)
                            Next MfItem1
                            Call AddMfItem(MfItemAdd1)
                            If MfItem Is MfActive Then
                                Call SetMfActive(MfItemAdd1, False)
                            End If
                        End If
                        If MfItemAdd0.ChildrenCount() > 0 Then
                            For Each MfItem1 In MfItemAdd0.Children
                                Call AddGroup(MfItem1)
                            Next MfItem1
                            Call AddMfItem(MfItemAdd0)
                            If MfItem Is MfActive Then
                                Call SetMfActive(MfItemAdd0, False)
                            End If
                        End If
                    End With
                Next MfItem
        End Select

        ' The original groups are removed only after every new half has been added, and only those
        ' that crossed the guide.
        For Each MfItem In GroupItemCol
            Call RemoveMfItem(MfItem, True)
        Next

        ' One redraw shows the new halves and the removals together.
        Call Redraw(False)
        bEditFlag = True

    End Sub

End Class
