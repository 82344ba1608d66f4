' Handles ungrouping of figure groups on the current page, builds filled closed shapes under or
' between polylines, routes the group and stacking-order menu commands, and mirrors selected
' figures left to right. DoMenuUngroup confirms with the user for special group kinds. It then
' hands off to DoUngroupActive, which frees only the active group, or DoUngroup, which frees every
' selected top-level group. Both fill procedures first queue the qualifying groups, ask for one
' color, and set a single undo point. They then insert a filled copy before each original and move
' the active figure to the copy. DoMenuLeftRight reads nDeformMode and bNoConfirmLRUD, which
' persist on the form between calls.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the mirror line in DoMenuLeftRight: the guide line when DEFORMMODE_GUIDE, otherwise
    ''' each figure's own MinX2/MaxX2 extent.
    ''' </summary>
    Private nDeformMode As modMain.DeformModeConstants
    ''' <summary>
    ''' Once True, guide-mode flips skip the confirmation; it takes the message box checkbox state
    ''' after the user accepts.
    ''' </summary>
    Private bNoConfirmLRUD As Boolean

    ''' <summary>
    ''' Works only on the active figure, and only if it is a group; each special FundType shows a
    ''' warning of what will be lost, and Cancel aborts before anything changes.
    ''' </summary>
    Private Sub DoMenuUngroup()
        Dim MfItem As MfMake
        Dim bImage As Boolean
        Dim bQuery As Boolean

        If MfActive Is Nothing Then Exit Sub
        If MfActive.FigType <> modMain.FigTypeConstants.FIG_GROUP Then Exit Sub

        ' DefaultButton2 makes Cancel the default answer, so pressing Enter keeps the group.
        Select Case MfActive.FundType
            Case "bargraph"
                If GMsgBox(UngroupMsg("棒グラフ"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "bunpu"
                If GMsgBox(UngroupMsg("分布グラフ"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "axis"
                If GMsgBox(UngroupMsg("座標軸"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "draw"
                If GMsgBox(UngroupMsg("コマンドプロット"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "parenthesis"
                If GMsgBox(UngroupMsg("括弧"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "threed"
                ' A 3D group whose first child is a data source gets a stronger warning that the
                ' loaded source data is lost too; bImage then skips the second, plain prompt
                ' below.
                If MfActive.ChildrenCount > 0 Then
                    If MfActive.Children.Item(1).FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then
                        bImage = True
                        If GMsgBox(UngroupMsg("3次元プロット") & "<BR>読み込んだ元データも失われます。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
                    End If
                End If
                If bImage Then Exit Select
                If GMsgBox(UngroupMsg("3次元プロット"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "polypolygon"
                If GMsgBox("このグループを解除すると、穴あき図形などポリポリゴンの描画効果がなくなります。", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "implicit"
                If GMsgBox(UngroupMsg("陰関数"), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then Exit Sub
            Case "linksd"
                ' Linked groups delegate the decision to UngroupLinked; a False result aborts the
                ' whole ungroup.
                If Not UngroupLinked(MfActive) Then Exit Sub
            Case ""
                ' A plain group with AutoRange set warns that clipping goes away with the group.
                If MfActive.AutoRange Then
                    If GMsgBox("このグループを解除すると、クリッピングも解除されます。", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
                End If
        End Select

        ' Only the first selected top-level group met in page order is examined (Exit For), and
        ' only its FundType decides which ungroup routine runs.
        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .Selected And .MfParent Is Nothing Then  'Selectedグループに対して
                    If .FigType = modMain.FigTypeConstants.FIG_GROUP Then 'グループの場合
                        If .FundType <> "" Then
                            bQuery = True
                        End If
                        Exit For
                    End If
                End If
            End With
        Next MfItem 'end processing selected and grouping

        ' A special group ungroups just the active group; plain groups ungroup every selected
        ' top-level group.
        If bQuery Then
            DoUngroupActive()
        Else
            DoUngroup()
        End If
    End Sub

    ''' <summary>
    ''' Each selected top-level plain group must have exactly one child; any such group with more
    ''' children aborts the whole command before the prompt or undo, so nothing is half-done. The
    ''' fill closes the line down to the group's MaxY level, e.g. a line from (0,10) to (100,30)
    ''' with MaxY 50 gains (100,50) and (0,50) before closing.
    ''' </summary>
    Private Sub FillPolylineUnder()
        '2004/3/25
        '折れ線ごと、
        Dim sStr As String
        Dim nColor As Integer
        Dim MfItem, MfNew As MfMake
        Dim mfq As New MfPageObj

        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .Selected And .NoParent Then
                    If .FigType = modMain.FigTypeConstants.FIG_GROUP And .FundType = "" Then
                        '単一折れ線
                        If .ChildrenCount() = 1 Then
                            mfq.Add(MfItem)
                        Else
                            frmMsgBox.SetHtmlHelp("filllinegraph")
                            GMsgBox("2つ以上の折れ線からなるグループに対して下側を塗りつぶすことはできません。<BR>グループを個別化してから実行してください。")
                            Exit Sub
                        End If
                    End If
                End If
            End With
        Next MfItem
        ' No qualifying group means the command ends silently without prompting.
        If mfq.Count = 0 Then Exit Sub

        ' The prompt is seeded with the template fill color, and ColButton1 is shown only while
        ' the prompt is open.
        nColor = MfTemplate.FillColor
        sStr = ToRGB(nColor)
        frmInput.ColButton1.Visible = True
        frmInput.ColButton1.Color = nColor
        sStr = Narrow(GInputBox(Nothing, "塗りつぶしの色を設定してください。", , sStr))
        frmInput.ColButton1.Visible = False
        ' An empty answer (cancel) returns before SetUndo, so a cancelled command leaves no undo
        ' entry.
        If Len(sStr) = 0 Then Exit Sub
        nColor = ToColor(sStr)

        ' One undo point covers the whole batch and is taken before any group is modified.
        SetUndo(Nothing)

        For Each MfItem In mfq
            ' Clears Selected on the original and its children before the copy is made from it.
            MfItem.GroupApply("Selected", False)
            MfNew = New MfMake
            MfItem.CopyGroup(MfNew)
            ' Children is 1-based; the single polyline of the copy is turned into the filled
            ' outline.
            With MfNew.Children.Item(1)
                .AddData(.TermX, MfNew.MaxY)
                .AddData(.StartX, MfNew.MaxY)
                .CloseData()
                .CalcPoints()
                .LineWidth = 1
                .LineStyle = modMain.LineStyleConstants.Invisible 'LINETP_NONE
                .FillStyle = modMain.FillStyleConstants.FSSolid 'FSSOLID
                .FillColor = nColor
            End With
            ' The copy goes before the original, which the closing message describes as behind the
            ' polyline.
            Call AddGroupBefore(MfNew, MfItem)

            If MfItem Is MfActive Then
                SetMfActive(MfNew)
            End If
        Next MfItem

        Call Redraw()
        bEditFlag = True
        frmMsgBox.SetHtmlHelp("filllinegraph")
        GMsgBox("折れ線の背面に、折れ線の下側を塗りつぶす閉鎖図形を作成しました。<BR>閉鎖図形の輪郭線は透明です。必要に応じて色を設定してください。")
    End Sub

    ''' <summary>
    ''' Accepts plain groups of exactly two lines, or of three or more lines that share identical X
    ''' data; a group of one line or mismatched X aborts the whole command before any change.
    ''' </summary>
    Private Sub FillPolylineBetween()
        '2004/3/24
        '折れ線と、
        Dim sStr As String
        Dim nColor As Integer
        Dim MfItem As MfMake
        Dim mfq As New MfPageObj
        Dim nCount As Integer
        Dim MfNew As MfMake
        Dim MfPoly As MfMake
        Dim MfTemp As MfMake
        Dim i, j As Integer
        Dim Xs As Single()
        Dim dY As Single
        Dim MinY() As Single
        Dim MaxY() As Single
        '2004/4/4 グラフからの折れ線にて対応
        Dim ndto1 As Integer

        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .Selected And .NoParent Then
                    If .FigType = modMain.FigTypeConstants.FIG_GROUP And .FundType = "" Then
                        nCount = .ChildrenCount()
                        '２つのグループ
                        If nCount = 2 Then
                            mfq.Add(MfItem)
                        ElseIf nCount > 2 Then
                            'X軸が同じ場合のみ設定可能。(同じでない場合エラーメッセージ)
                            .Children.Item(1).RetrieveDataX(Xs, ndto1)
                            For j = 2 To nCount
                                If Not MfItem.Children.Item(j).CompareDataX(Xs, ndto1) Then
                                    frmMsgBox.SetHtmlHelp("filllinegraph")
                                    GMsgBox("3つ以上の折れ線からなるグループで、X座標が異なるときは間を塗りつぶせません。")
                                    Exit Sub
                                End If
                            Next j
                            mfq.Add(MfItem)
                        Else
                            frmMsgBox.SetHtmlHelp("filllinegraph")
                            GMsgBox("折れ線の間を塗りつぶせません。")
                            Exit Sub
                        End If
                    End If
                End If
            End With
        Next MfItem
        If mfq.Count = 0 Then Exit Sub

        nColor = MfTemplate.FillColor
        sStr = ToRGB(nColor)
        frmInput.ColButton1.Visible = True
        frmInput.ColButton1.Color = nColor
        sStr = Narrow(GInputBox(Nothing, "塗りつぶしの色を設定してください。", , sStr))
        frmInput.ColButton1.Visible = False
        If Len(sStr) = 0 Then Exit Sub
        nColor = ToColor(sStr)

        SetUndo(Nothing)

        For Each MfItem In mfq
            MfItem.GroupApply("Selected", False)

            MfNew = New MfMake
            MfItem.CopyGroup(MfNew)
            nCount = MfNew.ChildrenCount()
            ' Two lines are merged into one outline: the first line's points, then the second's,
            ' ordered so the outline runs out along one line and back along the other.
            If nCount = 2 Then
                MfPoly = MfNew.Children.Item(1)
                MfTemp = MfNew.Children.Item(2)
                '2004/4/4 削除するたために崩れた
                Dim j1 As Integer
                j1 = MfTemp.DataCount()
                '2004/4/16 向きが反対の折れ線に対応するため修正
                '                        逆向きの場合、消えてしまう不具合
                With MfPoly
                    ' A positive product means both lines run in the same X direction, so the
                    ' second is appended backwards. E.g. 0→100 and 0→100 gives
                    ' (−100)(−100)=10000>0, reversed; if the second runs 100→0 the product is
                    ' negative and it is appended as stored. A zero product also appends forward.
                    If (.StartX - .TermX) * (MfTemp.StartX - MfTemp.TermX) > 0 Then
                        For i = j1 - 1 To 0 Step -1
                            .AddData(MfTemp(i), MfTemp.DataY(i))
                        Next i
                    Else
                        For i = 0 To j1 - 1
                            .AddData(MfTemp(i), MfTemp.DataY(i))
                        Next i
                    End If
                    .CloseData()
                    .CalcPoints(False)
                    .LineWidth = 1
                    .LineStyle = modMain.LineStyleConstants.Invisible 'LINETP_NONE
                    .FillStyle = modMain.FillStyleConstants.FSSolid 'FSSOLID
                    .FillColor = nColor
                End With
                ' After its points are merged, the second line is removed from the copy, leaving
                ' one filled child.
                Call MfNew.DeleteChild(MfTemp)
            Else
                '間を埋める最大最小の折れ線
                MfPoly = MfNew.Children.Item(1)
                '全てのY座標データを取り込む
                MfPoly.RetrieveDataX(Xs, ndto1)
                ReDim MinY(ndto1 - 1)
                ReDim MaxY(ndto1 - 1)

                ' Both bounds start from the first line's Y values.
                For i = 0 To ndto1 - 1
                    MinY(i) = MfPoly.DataY(i)
                    MaxY(i) = MinY(i)
                Next i

                ' Children are visited from last to second and each is deleted right after it is
                ' read, so the deletion never shifts the index of a child still to be visited.
                For j = nCount To 2 Step -1
                    MfTemp = MfNew.Children.Item(j)
                    For i = 0 To ndto1 - 1
                        ' Index i addresses the same X in every line only because the scan
                        ' required identical X data.
                        dY = MfTemp.DataY(i)
                        If MinY(i) > dY Then MinY(i) = dY
                        If MaxY(i) < dY Then MaxY(i) = dY
                    Next i
                    '2004/4/4 どうも削除後に情報が変わるみたいで・・・？
                    Call MfNew.DeleteChild(MfTemp)
                Next j

                With MfPoly
                    ' The first line's own points are discarded; the outline runs left to right
                    ' along MaxY, then back along MinY, and CloseData joins the ends.
                    .ClearData()
                    For i = 0 To ndto1 - 1
                        .AddData(Xs(i), MaxY(i))
                    Next i
                    For i = ndto1 - 1 To 0 Step -1
                        .AddData(Xs(i), MinY(i))
                    Next i
                    .CloseData()
                    .CalcPoints()
                    .LineWidth = 1
                    .LineStyle = modMain.LineStyleConstants.Invisible 'LINETP_NONE
                    .FillStyle = modMain.FillStyleConstants.FSSolid 'FSSOLID
                    .FillColor = nColor
                End With
            End If


            Call AddGroupBefore(MfNew, MfItem)
            If MfItem Is MfActive Then
                SetMfActive(MfNew)
            End If
        Next MfItem

        Call Redraw()
        bEditFlag = True
        frmMsgBox.SetHtmlHelp("filllinegraph")
        GMsgBox("折れ線の背面に、折れ線の間を塗りつぶす閉鎖図形を作成しました。<BR>閉鎖図形の輪郭線は透明です。必要に応じて色を設定してください。")
    End Sub

    ''' <summary>
    ''' Frees the children of every selected top-level group; On Error Resume Next lets a failing
    ''' step be skipped while the rest continue. A caller can pass bSkipUndo to suppress the undo
    ''' point.
    ''' </summary>
    Private Sub DoUngroup(Optional ByVal bSkipUndo As Boolean = False)
        On Error Resume Next
        Dim MfItem, MfChild, MfImage As MfMake
        Dim mfq1, mfq2 As New Collection
        Dim MfActiveNext As MfMake

        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .Selected And .NoParent Then  'grouping selected object, except children.
                    If .FigType = modMain.FigTypeConstants.FIG_GROUP Then
                        mfq1.Add(MfItem)
                    End If
                End If
            End With
        Next MfItem

        ' An empty selection returns before SetUndo, so no empty undo entry is recorded.
        If mfq1.Count = 0 Then Exit Sub '100213
        If bSkipUndo = False Then
            SetUndo(Nothing)
        End If

        For Each MfItem In mfq1
            ' If the active group is among those freed, its last child becomes the next active
            ' figure; otherwise MfActiveNext stays Nothing and the active figure is cleared.
            If MfItem Is MfActive Then
                If MfActive.ChildrenCount() > 0 Then
                    MfActiveNext = MfActive.Children.Item(MfActive.ChildrenCount())
                End If
            End If
            ' The group and any data-source children are queued, and removal is deferred until
            ' every group's children have been walked.
            mfq2.Add(MfItem)
            For Each MfChild In MfItem.Children
                With MfChild
                    ' Only plain groups are recorded as the child's MfOldParent; children of
                    ' special groups keep no link back.
                    If MfItem.FundType = "" Then
                        .MfOldParent = MfItem 'children's old parent
                    Else
                        .MfOldParent = Nothing
                    End If
                    .MfParent = Nothing
                    ' An error-bar child clears IsLineMarker on all its members through
                    ' GroupApply; other children clear only their own flag.
                    If .IsErrorBarGroup Then
                        .GroupApply("IsLineMarker", False)
                    Else
                        .IsLineMarker = False
                    End If
                    If .IsLinkedLine Then
                        .LinkRemove()
                    End If
                    .Selected = True
                    ' Freed children become selected and take the group's ClickCount.
                    .ClickCount = MfItem.ClickCount
                    If .FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then
                        mfq2.Add(MfChild)
                    End If
                    ' Grandchildren are deselected so that only the freed children show as
                    ' selected.
                    For Each MfImage In .Children
                        MfImage.Selected = False
                    Next MfImage
                End With
            Next MfChild
        Next MfItem

        For Each MfItem In mfq2
            Call RemoveMfItem(MfItem)
        Next MfItem

        Call SetMfActive(MfActiveNext)
        Call Redraw()
        bEditFlag = True
    End Sub

    ''' <summary>
    ''' Frees only the active group. A childless active group is just removed (if it is a group) and
    ''' the active figure cleared, without an undo point.
    ''' </summary>
    Private Sub DoUngroupActive()
        On Error Resume Next
        Dim MfItem, MfChild, MfImage As MfMake
        Dim mfq As Collection
        Dim MfActiveNext As MfMake
        Dim MfBank As MfMake
        Dim dLeft, dTop, dRight, dBottom As Single

        If MfActive Is Nothing Then Exit Sub
        If MfActive.ChildrenCount() = 0 Then
            If MfActive.FigType = modMain.FigTypeConstants.FIG_GROUP Then
                Call RemoveMfItem(MfActive)
            End If
            Call SetMfActive(Nothing)
        Else
            Call SetUndo(Nothing)
            mfq = New Collection
            ' The last child becomes the next active figure.
            MfActiveNext = MfActive.Children.Item(MfActive.ChildrenCount())

            mfq.Add(MfActive) 'active group to be discarded
            ' A "draw" group's children get a new plain group as MfOldParent, whose data is the
            ' old group's bounds traced (left,bottom), (right,bottom), (right,top), (left,top).
            If MfActive.FundType = "draw" Then
                MfActive.GetPosition(dLeft, dTop, dRight, dBottom)
                MfBank = New MfMake
                With MfBank
                    .FigType = modMain.FigTypeConstants.FIG_GROUP
                    .FundType = ""
                    .AddData(dLeft, dBottom)
                    .AddData(dRight, dBottom)
                    .AddData(dRight, dTop)
                    .AddData(dLeft, dTop)
                    .CalcPoints()
                End With
            End If
            For Each MfChild In MfActive.Children
                With MfChild
                    If MfActive.FundType = "" Then
                        .MfOldParent = MfActive 'children's old parent
                    ElseIf MfActive.FundType = "draw" Then
                        .MfOldParent = MfBank
                        MfBank.Children.Add(MfChild)
                    Else
                        .MfOldParent = Nothing
                    End If
                    .MfParent = Nothing
                    If .IsErrorBarGroup Then
                        .GroupApply("IsLineMarker", False)
                    Else
                        .IsLineMarker = False
                    End If
                    If .IsLinkedLine Then
                        .LinkRemove()
                    End If
                    .Selected = True
                    .ClickCount = MfActive.ClickCount
                    If .FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then
                        mfq.Add(MfChild)
                    End If
                    For Each MfImage In .Children
                        MfImage.Selected = False
                    Next MfImage
                End With
            Next MfChild

            ' The discarded group and any data-source children are removed after the loop, once
            ' every child has been detached.
            For Each MfChild In mfq
                Call RemoveMfItem(MfChild)
            Next MfChild

            Call SetMfActive(MfActiveNext)
            Call Redraw()
            bEditFlag = True
        End If
    End Sub

    ''' <summary>
    ''' A right mouse button or Shift alone (ModifierKeys must equal Shift exactly) runs Separate;
    ''' anything else runs Ungroup. The target item is enabled first so that PerformClick raises its
    ''' handler.
    ''' </summary>
    Private Sub btnUngroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnUngroup.Click

        If System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Or System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Shift Then
            MenuGroup_Separate.Enabled = True
            MenuGroup_Separate.PerformClick()
        Else
            MenuGroup_Ungroup.Enabled = True
            MenuGroup_Ungroup.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Like the other menu handlers here, it swallows exceptions from the action so EndMenu still
    ''' runs.
    ''' </summary>
    Private Sub MenuGroup_Group_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuGroup_Group.Click, PMenuGroup.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuGroup()
        Catch ex As Exception
        End Try
        Call EndMenu()
    End Sub

    Private Sub DoMenuGroup()
        Call MakeGroup(0.0#, 0.0#, 0.0#, 0.0#)
        bEditFlag = True
        Call Redraw()
    End Sub

    Private Sub MenuGroup_Boundary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuGroup_Border.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuGroupBorder()
        Catch ex As Exception

        End Try
        Call EndMenu()
    End Sub

    Private Sub MenuGroup_Ungroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuGroup_Ungroup.Click, PMenuUngroup.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuUngroup()
        Catch ex As Exception

        End Try
        Call EndMenu()
    End Sub

    Private Sub MenuOrder_FrontMost_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuOrder_FrontMost.Click, PMenuFrontMost.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuFrontMost()
        Catch ex As Exception

        End Try
        Call EndMenu()
    End Sub

    Private Sub MenuOrder_Front_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuOrder_Front.Click
        pubDialogTitle = GetMenuName(eventSender)
        ' On Error Resume Next has the same effect as the Try blocks: EndMenu runs even if the
        ' action fails.
        On Error Resume Next
        Call DoMenuFront()
        Call EndMenu()
    End Sub

    Private Sub MenuOrder_Back_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuOrder_Back.Click
        pubDialogTitle = GetMenuName(eventSender)
        On Error Resume Next
        Call DoMenuBack()
        Call EndMenu()
    End Sub

    Private Sub MenuOrder_BackMost_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuOrder_BackMost.Click, PMenuBackMost.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuBackMost()
        Catch ex As Exception

        End Try
        Call EndMenu()
    End Sub

    Private Sub btnBackMost_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBackMost.Click
        ' Shift moves one step back; a plain click sends the selection to the very back.
        If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Shift Then
            MenuOrder_Back.Enabled = True
            MenuOrder_Back.PerformClick()
        Else
            MenuOrder_BackMost.Enabled = True
            MenuOrder_BackMost.PerformClick()
        End If
    End Sub

    Private Sub MenuGroup_Regroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuGroup_Regroup.Click, PMenuRegroup.Click
        ' While bDrawFlag is set, this command scrolls with ScrollLeftRight(1) instead of
        ' regrouping, and EndMenu is not called.
        If bDrawFlag Then
            Call ScrollLeftRight(1)
        Else
            pubDialogTitle = GetMenuName(eventSender)
            Try
                DoMenuRegroup()
            Catch ex As Exception

            End Try
            Call EndMenu()
        End If
    End Sub

    ''' <summary>
    ''' In guide mode the guide must be visible. Unless suppressed, GuideYFlag is set to 1 and the
    ''' page redrawn while the user confirms, then it is reset to 0 on both answers.
    ''' </summary>
    Private Sub DoMenuLeftRight()
        Dim MfItem As MfMake
        Dim mfq As New MfPageObj
        Dim x As Single

        If nDeformMode = modMain.DeformModeConstants.DEFORMMODE_GUIDE Then
            If Not pubGuideShow Then
                MsgNoGuide(2)
                Exit Sub
            End If
            If Not bNoConfirmLRUD Then
                GuideYFlag = 1
                Call Redraw()
                frmMsgBox.SetFeedback()
                If GMsgBox("ガイド線を基準に左右を反転します。", MsgBoxStyle.OkCancel, , My.Resources.MSG_HORZFLIP) = MsgBoxResult.Cancel Then
                    GuideYFlag = 0
                    Call Redraw()
                    Exit Sub
                End If
                ' The checkbox state is kept, so later guide flips in this form skip the prompt.
                bNoConfirmLRUD = frmMsgBox.Checked()
                GuideYFlag = 0
            End If
        End If

        ' StartDeform and EndDeform bracket all the flips of one command.
        Call StartDeform()
        For Each MfItem In MfCollection(MfPage)
            With MfItem
                If .Selected And .NoParent Then 'selected object and independent objects
                    If nDeformMode = modMain.DeformModeConstants.DEFORMMODE_GUIDE Then
                        ' x is twice the mirror line's position: for a figure spanning X 10 to 30
                        ' it is 40, and with the guide at 25 it is 50.
                        x = 2 * pubGuideX
                    Else
                        x = .MinX2 + .MaxX2
                    End If
                    Call ClearOperation()
                    Call .LeftRight(x)
                    bEditFlag = True
                    ' Axis groups are collected so that UpdateGraphAxes can refresh them after all
                    ' flips are done.
                    If .FigType = modMain.FigTypeConstants.FIG_GROUP And .FundType = "axis" Then
                        mfq.Add(MfItem)
                    End If
                End If
            End With
        Next MfItem
        Call UpdateGraphAxes(mfq)
        Call EndDeform()
        Call Redraw()
    End Sub

End Class
