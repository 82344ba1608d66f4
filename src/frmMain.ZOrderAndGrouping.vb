' Implements the editor's stacking-order commands (one step or all the way to the front or back),
' grouping, group-border dragging and regrouping for objects on the current page of MfCollection.
' Each command first calls FullSelection and gathers the SelectedRelatives objects in page order,
' where a later index is drawn nearer the front. It then takes an undo snapshot, removes those
' objects and re-inserts them as one block. A group's own item is appended after its children, so
' each group ends its block of children, and the step moves skip children to land on whole
' objects. Every command that changes the page ends with Redraw(False) and sets bEditFlag.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'最後のセーブ以降に変更されたときTRUE
	'現在編集中のテンプレート図形オブジェクト
    ''' <summary>
    ''' The group whose border rectangle is being set by dragging.
    ''' </summary>
    Private mmExtract As MfMake
	'マウスが移動中であればTRUE
	'キャンバスオブジェクトの再表示はAUTO_REDRAWモードであれば自動的に
	'行われる．長方形や直線をドラッグで作成・移動・拡大縮小する間，実際に
	'表示されている長方形や文字列を変更せずに，描画中の長方形・直線をこま
	'めに表示しなくてはならないときは，REDRAWメソッドを使用する．REDRAW
	'するためには一時的に自動描画モードをオフにする
	'マウスカーソル変形ハンドルの番号

	Private Sub DoMenuFront()
        ' Moves the selection one object forward: it goes just above the next top-level object
        ' beyond the frontmost selected item.
        Dim iCount As Integer
		Dim i As Integer
		Dim mf1 As MfMake
		Dim mf2 As MfMake
		
        Dim SelCollection As MfPageObj

		If MfActive Is Nothing Then Return
		
		'選択しているオブジェクトの総数
		SelCollection = New MfPageObj
		FullSelection()
        For Each mf2 In MfCollection(MfPage)
            If mf2.SelectedRelatives Then
                SelCollection.Add(mf2, Nothing, Nothing, Nothing)
            End If
        Next 
		
		'現ページの図形数が一つならば，前面に移動させる必要はない
        If SelCollection.Count = MfCollection(MfPage).Count Then Return
	
        ' FindMfItem gives the page index of the last, frontmost selected item.
        i = FindMfItem(SelCollection(SelCollection.Count))
		
        ' If the selection already ends the page, a one-step move is the same as moving to the
        ' very front.
        If i = MfCollection(MfPage).Count Then
            DoMenuFrontMost()
            Return
        End If
        i = i + 1
        ' Items that have a parent are skipped, because a group's children come before its group
        ' item, so the first NoParent item found is the end of the next whole object. Reaching the
        ' last index also counts as the front.
        While Not MfCollection(MfPage).Item(i).NoParent
            i = i + 1
            If i = MfCollection(MfPage).Count Then
                DoMenuFrontMost()
                Return
            End If
        End While
		
        mf1 = MfCollection(MfPage).Item(i)
		
        ' An undo point is taken only when the move bit is set in pubUndoLevel.
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE) > 0 Then
            SetUndo(Nothing)
        End If
		
		'選択している図形をすべて削除する
        For Each mf2 In SelCollection
            RemoveMfItem(mf2, False)
        Next 
		
		'図形を移動する
        For iCount = SelCollection.Count To 1 Step -1
            ' Each insert goes directly after mf1, so inserting in reverse keeps the selection's
            ' order: S1..S3 end up as mf1, S1, S2, S3.
            AddMfItemAfter(SelCollection(iCount), mf1)
        Next 
		
        Redraw(False)
		
        bEditFlag = True
    End Sub
	
	''' <summary>
	''' Brings the selection to the top of the page and clears its Backmost pins. If everything on
	''' the page is selected, nothing moves, and the page counts as edited only if a pin was
	''' cleared.
	''' </summary>
	Private Sub DoMenuFrontMost()
		
		Dim mf As MfMake
        Dim SelCollection As MfPageObj
		
		Dim flag As Boolean
		
        If MfActive Is Nothing Then Return
		
		SelCollection = New MfPageObj
		FullSelection()
        For Each mf In MfCollection(MfPage)
            If mf.SelectedRelatives Then
                If mf.Backmost Then
                    mf.Backmost = False
                    flag = True
                End If
                SelCollection.Add(mf, Nothing, Nothing, Nothing)
            End If
        Next 
		
		'現ページの図形数が一つならば，前面に移動させる必要はない
        If SelCollection.Count = MfCollection(MfPage).Count Then
            Redraw(False)
            If flag Then bEditFlag = True
            Return
        End If
		
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE) > 0 Then
            SetUndo(Nothing)
        End If
		
        For Each mf In SelCollection
            RemoveMfItem(mf, False)
        Next
        For Each mf In SelCollection
            ' AddMfItem appends, so re-adding in page order puts the block at the end, in front of
            ' everything, with its order kept.
            AddMfItem(mf)
        Next
		
        Redraw(False)
        bEditFlag = True
    End Sub
	
	''' <summary>
	''' Moves the selection one object backward: it is inserted just after the second top-level
	''' object below it, which places it under the object directly below.
	''' </summary>
	Private Sub DoMenuBack()
		
        Dim iCount As Integer
		Dim i As Integer
		Dim mf1 As MfMake
		Dim mf2 As MfMake
		
        Dim SelCollection As MfPageObj

        If MfActive Is Nothing Then Return
		
		'選択しているオブジェクトの総数
		SelCollection = New MfPageObj
		FullSelection()
        For Each mf2 In MfCollection(MfPage)
            If mf2.SelectedRelatives Then
                SelCollection.Add(mf2, Nothing, Nothing, Nothing)
            End If
        Next 
		
		'現ページの図形数が一つならば，背面に移動させる必要はない
        If SelCollection.Count = MfCollection(MfPage).Count Then Return
	
        ' Index of the first, backmost selected item.
        i = FindMfItem(SelCollection.Item(1))
		
        If i = 1 Then
            DoMenuBackMost()
            Return
        End If
        ' The first backward scan skips children to reach the top-level item of the object
        ' directly below the selection.
        i = i - 1
        While Not MfCollection(MfPage).Item(i).NoParent
            i = i - 1
            If i = 0 Then
                DoMenuBackMost()
                Return
            End If
        End While
        ' The second scan passes that object and its children to find the end of the object under
        ' it. Any scan that runs out of items falls back to the very back.
        i = i - 1
		
        If i <= 0 Then
            DoMenuBackMost()
            Return
        End If
        While Not MfCollection(MfPage).Item(i).NoParent
            i = i - 1
            If i = 0 Then
                DoMenuBackMost()
                Return
            End If
        End While
        If i <= 0 Then
            DoMenuBackMost()
            Return
        End If
		
        mf1 = MfCollection(MfPage).Item(i)
		
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE) > 0 Then
            SetUndo(Nothing)
        End If
		
		'検索を開始したものを含め選択している図形をすべて削除する
        For Each mf2 In SelCollection
            RemoveMfItem(mf2, False)
        Next 
		
		'図形を移動する
        For iCount = SelCollection.Count To 1 Step -1
            ' Reverse insertion after mf1 keeps the selection in its original order.
            AddMfItemAfter(SelCollection(iCount), mf1)
        Next
		
        Redraw(False)
		
        bEditFlag = True
    End Sub
	
	''' <summary>
	''' Sends the selection to the back but keeps it above items still pinned as Backmost. Selected
	''' items lose their own Backmost flag.
	''' </summary>
	Private Sub DoMenuBackMost()
		
        Dim iCount As Integer
		Dim iPage As Integer
		Dim mf As MfMake
        Dim SelCollection As MfPageObj
		
		Dim flag As Boolean
		
        If MfActive Is Nothing Then Return
		
		SelCollection = New MfPageObj
		FullSelection()
        For Each mf In MfCollection(MfPage)
            If mf.SelectedRelatives Then
                If mf.Backmost Then
                    flag = True
                    mf.Backmost = False
                End If
                SelCollection.Add(mf, Nothing, Nothing, Nothing)
            End If
        Next 
		
		'現ページの図形数が一つならば，背面に移動させる必要はない
        If SelCollection.Count = MfCollection(MfPage).Count Then
            Redraw(False)
            If flag Then bEditFlag = True
            Return
        End If
		
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_MOVE) > 0 Then
            SetUndo(Nothing)
        End If
		
		'選択している図形を削除する
        For Each mf In SelCollection
            RemoveMfItem(mf, False)
        Next
		
        iCount = MfCollection(MfPage).Count
		For iPage = 1 To iCount
			' Finds the first unpinned item after removal. If every remaining item is pinned, the
			' loop ends with iPage = Count + 1, which appends.
			If Not MfCollection(MfPage).Item(iPage).Backmost Then Exit For
		Next iPage
		
		'図形を移動する
		For iCount = SelCollection.Count To 1 Step -1
            ' Inserting at the same index in reverse keeps the order. For example, [B, X] with
            ' iPage = 2 gets S2 and then S1, giving [B, S1, S2, X].
            AddMfItemBeforeIndex(SelCollection(iCount), iPage)
        Next
		
        Redraw(False)
		
        bEditFlag = True
	End Sub
	
	''' <summary>
	''' A right button press or Shift alone (an exact match on ModifierKeys) picks border setting;
	''' anything else groups.
	''' </summary>
	Private Sub btnGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroup.Click
		'右ボタンまたはShiftキーのときは境界指定のメニュー項目を，
		'それ以外はグループ化のメニュー項目を選択し，クリックイベントを送ります
		
		If MouseButtons = Windows.Forms.MouseButtons.Right Or Control.ModifierKeys = Keys.Shift Then
			' The menu item is enabled first so that PerformClick is not ignored.
			MenuGroup_Border.Enabled = True
			MenuGroup_Border.PerformClick()
		Else
			MenuGroup_Group.Enabled = True
			MenuGroup_Group.PerformClick()
		End If
	End Sub
	
	
	'グループの子オブジェクトを暗黙のグループに移し，その後，MfActiveを
	'グループの子オブジェクトとして加え直す
	Private Sub GroupBorderSub2()
		
		' Wraps MfActive in a new group of its own whose border equals its bounds, then makes that
		' group mmExtract.
		SetUndo(Nothing)
		
		' Removing and re-adding the object moves it to the front, so the new group item appended
		' after it follows its only child.
		RemoveMfItem(MfActive, False)
		AddMfItem(MfActive)
		
		mmExtract = New MfMake
		CopyStyle(mmExtract, MfTemplate)
		With mmExtract
			.FigType = FigTypeConstants.FIG_GROUP
			.FundType = ""
			' Corners are added starting at MinX, MaxY and going clockwise through MaxX, MaxY and
			' MaxX, MinY.
			.AddData(MfActive.MinX, MfActive.MaxY)
			.AddData(MfActive.MaxX, MfActive.MaxY)
			.AddData(MfActive.MaxX, MfActive.MinY)
			.AddData(MfActive.MinX, MfActive.MinY)
			.CalcPoints(False)
			.Children.Add(MfActive, Nothing, Nothing, Nothing)
		End With
		
		' The child is linked to the group both ways: here through MfParent, above through
		' Children.
		MfActive.MfParent = mmExtract
		MfActive.Selected = False
		AddMfItem(mmExtract)
	End Sub
	
	''' <summary>
	''' Picks the group whose border the user will drag, then enters range-setting mode.
	''' </summary>
	Private Sub DoMenuGroupBorder()
		
		Dim mmChild As MfMake
		
		' Passing 1 for every bound makes lx1 equal ux1, so MakeGroup uses the children's bounding
		' box. Because lx1 is not 0, it also skips the axis question.
		If CanMakeGroup Then
			
			'選択されたオブジェクトの最小の境界長方形を計算し，
			'サイズを指定しグループを作成する
			mmChild = MakeGroup(1, 1, 1, 1)
			If mmChild Is Nothing Then Return
			
			Redraw(False)
			mmExtract = mmChild
			
		Else
			If MfActive Is Nothing Then Return
			' A plain fundamental, line or text object, or an implicit group, is wrapped in a new
			' group. Any other group is used as it is. Other types leave the command without
			' effect.
			Select Case MfActive.FigType
				
				Case FigTypeConstants.FIG_FUNDAMENTAL, FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_TEXT
					GroupBorderSub2()
				Case FigTypeConstants.FIG_GROUP
					If MfActive.FundType = "implicit" Then
						GroupBorderSub2()
					Else
						mmExtract = MfActive
					End If
				Case Else
					Return
			End Select
		End If

		' These mode values, together with mmExtract, tell the canvas that a drag sets a group
		' border.
		CurrentFigType = FigTypeConstants.FIG_FUNDAMENTAL
		FundExtra = FundExtraConstants.FUND_EX_MAKEGROUP
		StartSetRange()
		
		StatusBarHelp("左ボタンでドラッグしてグループの新しい境界長方形を指定")
	End Sub
	
	Private Sub StartSetRange()
		' Auto redraw is turned off so the rubber-band rectangle can be drawn through Redraw while
		' dragging.
		bMoveFlag = False
		CanvasAutoRedraw = False
		' The cursor is picked from curRange by nCursorMode.
		picCanvas.Cursor = curRange(nCursorMode)
	End Sub
	
	''' <summary>
	''' Builds a group from the selected top-level objects and returns it as the new active object,
	''' or returns Nothing on refusal or cancel. Unequal lx1 and ux1 give an explicit border.
	''' Otherwise the border is the children's bounds.
	''' </summary>
	Public Function MakeGroup(Optional ByRef lx1 As Single = 0, Optional ByRef ly1 As Single = 0, Optional ByRef ux1 As Single = 0, Optional ByRef uy1 As Single = 0, Optional ByRef bSetUndo As Boolean = True) As MfMake
		' A Static variable keeps the line-grouping choice box's state between calls.
		Static lineGroupBoxState As Integer
		
		Dim mmChild, mfParent As MfMake
		Dim mfAxis As MfMake
		Dim i As Integer
		Dim swType, button As Integer
		Dim MinX, MinY, MaxX, MaxY As Single
		Dim mf As MfMake
		Dim mf2 As MfMake
        Dim SelCollection As MfPageObj
		Dim All_Line As Boolean = True
		Dim line_groupExistsFlag As Boolean = False
		Dim res As Integer
		
		SelCollection = New MfPageObj
		FullSelection()
        For	Each mf In MfCollection(MfPage)
            With mf
                ' Only top-level selected objects are checked. Their children come along with
                ' them.
                If (.SelectedRelatives AndAlso .NoParent) Then
                    If (.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso .FundType = "pagearea") Then
                        GMsgBox("他ページを参照している基本図形オブジェクトはグループ化できません。",
                                MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "", Nothing, 0)
                        Return Nothing
                    ElseIf (.FigType = FigTypeConstants.FIG_GROUP And .FundType = "") Then
                        ' All_Line stays True only if every top-level item is a line or an unnamed
                        ' group of lines. line_groupExistsFlag notes at least one such group.
                        If (.IsChildrenLine()) Then
                            line_groupExistsFlag = True
                        Else
                            All_Line = False
                        End If
                    ElseIf (.FigType <> FigTypeConstants.FIG_LINE) Then
                        All_Line = False
                    End If
						
                    ' swType counts the top-level objects. button and mfParent keep the type and
                    ' object of the last one.
                    swType += 1
                    button = .FigType
                    mfParent = mf
                End If
            End With
        Next
		
		'選択されたオブジェクトの数
		If (swType = 0) Then Return Nothing
		
		'包囲する境界長方形を持つ暗黙のグループを作成しない
		If (swType = 1 And button >= 3) Then Return mfParent
		
		' The user chooses to keep the existing line groups (0) or dissolve them (1). Any other
		' result cancels before anything changes.
		If All_Line And line_groupExistsFlag Then
            res = ChooseBoxEx2(lineGroupBoxState,
                               "直線オブジェクトのグループ化",
                               "選択されたオブジェクトの中にグループ化された直線オブジェクトがあります。",
                               {"既存のグループを維持したままグループ化(&G)", "いったん既存のグループを解除してからグループ化(&L)", "キャンセル#"})
            'キャンセル
            If res < 0 Or 1 < res Then Return Nothing
        End If
		
		If bSetUndo Then SetUndo(Nothing)
		
		mmChild = New MfMake
		mmChild.FigType = FigTypeConstants.FIG_GROUP
		
		' These sentinels make the first object's bounds replace the initial values.
		MinX = 1.0E+33
		MaxX = -MinX
		MinY = 1.0E+33
		MaxY = -MinY
        For Each mf In MfCollection(MfPage)
            With mf
                If (.SelectedRelatives) Then
                    ' Only top-level objects are reparented and counted in the bounds, and line
                    ' markers are left out of the bounds. SelCollection also gathers their
                    ' descendants, for moving them later.
                    If (.NoParent) Then
                        .MfParent = mmChild
                        .MfOldParent = Nothing
                        mmChild.Children.Add(mf, Nothing, Nothing, Nothing)
                        If (Not .IsLineMarker) Then
                            If (.MinX < MinX) Then MinX = .MinX
                            If (.MaxX > MaxX) Then MaxX = .MaxX
                            If (.MinY < MinY) Then MinY = .MinY
                            If (.MaxY > MaxY) Then MaxY = .MaxY
                        End If
                    End If
                    SelCollection.Add(mf, Nothing, Nothing, Nothing)
                End If
            End With
        Next
		
		i = SelCollection.Count
        ' The group takes its style and font from the frontmost collected item.
        CopyStyle(mmChild, SelCollection(i))
        CopyFontStyle(mmChild, SelCollection(i))
		
		With mmChild
			If (lx1 <> ux1) Then
				.AddData(lx1, uy1)
				.AddData(ux1, uy1)
				.AddData(ux1, ly1)
				.AddData(lx1, ly1)
			Else
				If (All_Line) Then
					' With the default arguments only, the first unselected top-level axis group
					' that contains the bounds but differs from them is offered as the border. A
					' No answer still ends the search.
					If (lx1 = 0) Then
						For Each mfAxis In MfCollection(MfPage)
							With mfAxis
								If (.NoParent And Not .Selected) Then
									If (.FigType = FigTypeConstants.FIG_GROUP AndAlso .FundType = "axis") Then
										If (Not .PosSizeMatch(MinX, MinY, MaxX, MaxY, False) AndAlso .MinX <= MinX AndAlso MaxX <= .MaxX AndAlso .MinY <= MinY AndAlso MaxY <= .MaxY) Then
	                                        If (GMsgBox("グループ化するときに座標軸の範囲に合わせますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes) Then
	                                            .GetPosition(MinX, MinY, MaxX, MaxY)
	                                        End If
											Exit For
										End If
									End If
								End If
							End With
						Next
					End If
				Else
					' A zero width or height is widened by 5 on each side: a vertical object at x
					' = 10 gets x from 5 to 15. All-line groups are not widened.
					If (MinX = MaxX) Then
						MinX -= 5
						MaxX += 5
					End If
					If (MinY = MaxY) Then
						MinY -= 5
						MaxY += 5
					End If
				End If
				.AddData(MinX, MinY)
				.AddData(MaxX, MinY)
				.AddData(MaxX, MaxY)
				.AddData(MinX, MaxY)
			End If
		End With
		
        ' Re-appending the whole set and then the group brings the block to the front with the
        ' group item last.
        For Each mf In SelCollection
            RemoveMfItem(mf, False)
        Next
        For Each mf In SelCollection
            AddMfItem(mf)
        Next
		AddMfItem(mmChild)
		
		mmChild.CalcPoints(False)
		
        ' In the dissolve case, each inner group's children are lifted into the new group and the
        ' inner group item is removed. All_Line guarantees that any group found here is a line
        ' group.
        If All_Line And line_groupExistsFlag AndAlso res = 1 Then
            SelCollection = New MfPageObj
            For Each mf In mmChild.Children
                SelCollection.Add(mf, Nothing, Nothing, Nothing)
            Next
            mmChild.Children.Clear()
            For Each mf In SelCollection
                If mf.FigType = FigTypeConstants.FIG_GROUP Then
                    For Each mf2 In mf.Children
                        mf2.MfParent = mmChild
                        mf2.MfOldParent = Nothing
                        mmChild.Children.Add(mf2, Nothing, Nothing, Nothing)
                    Next
                    mf.Children.Clear()
                    RemoveMfItem(mf, False)
                Else
                    mf.MfParent = mmChild
                    mf.MfOldParent = Nothing
                    mmChild.Children.Add(mf, Nothing, Nothing, Nothing)
                End If
            Next
        End If
		
		' The previous active object's click count carries over to the new group.
		If (Not MfActive Is Nothing) Then
			mmChild.ClickCount = MfActive.ClickCount
		End If
		SetMfActive(mmChild, False)
		
		ActiveObjectSelection()
		
		Return mmChild
		
	End Function
	
	''' <summary>
	''' Rebuilds the group that MfActive was last ungrouped from, from its former children that are
	''' still parentless and on the page, plus the MfHead/MfNext chain. It then offers to restore
	''' the old stacking order and border.
	''' </summary>
	Private Sub DoMenuRegroup()
		' Static variables keep each choice box's state between calls.
		Static orderBoxState As Integer
		Static borderBoxState As Integer
		Static axisBoxState As Integer
		
		Dim mfParent, mmChild As MfMake
        Dim line_page As MfPageObj
		Dim oldOrderFlag As Boolean
		Dim serial, serial2, serial3 As Integer
		Dim button, ug As Integer
		Dim MinX, MinY, MaxX, MaxY As Single
		Dim axis As MfMake
		Dim title As String
        Dim SelCollection As MfPageObj
        Dim MfPage2 As MfPageObj
		
		If MfActive Is Nothing Then Return
		' MfOldParent marks an object that came out of an ungroup. Without it there is nothing to
		' regroup.
		If MfActive.MfOldParent Is Nothing Then Return
        SelCollection = New MfPageObj
        MinX = 1.0E+33
        MaxX = -MinX
        MinY = 1.0E+33
        MaxY = -MinY
		
        mfParent = MfActive.MfOldParent
        With MfCollection(MfPage)
            For Each mmChild In mfParent.Children
                If (.Exists(mmChild.Key) And mmChild.MfParent Is Nothing) Then SelCollection.Add(mmChild, Nothing, Nothing, Nothing)
            Next
        End With
        mmChild = MfActive.MfHead
        Do
            ' Chain members that are already collected or already parented are skipped, so nothing
            ' is added twice.
            If (Not SelCollection.Exists(mmChild) And mmChild.MfParent Is Nothing) Then
                SelCollection.Add(mmChild, Nothing, Nothing, Nothing)
            End If
            mmChild = mmChild.MfNext
        Loop Until (mmChild Is Nothing)
        If (SelCollection.Count() = 0) Then Return

        SetUndo(Nothing)

        button = 0
        serial = 0
        For Each mmChild In SelCollection
            With mmChild
                .MfParent = mfParent
                .MfOldParent = Nothing
                .Selected = False
                If (.MinX < MinX) Then MinX = .MinX
                If (.MaxX > MaxX) Then MaxX = .MaxX
                If (.MinY < MinY) Then MinY = .MinY
                If (.MaxY > MaxY) Then MaxY = .MaxY
                With MfCollection(MfPage)
                    ' button ends as the highest page index, the frontmost member. oldOrderFlag is
                    ' set if page indices ever fall while walking the old child order.
                    For serial2 = 1 To .Count
                        If .Item(serial2) Is mmChild Then
                            If (serial2 > button) Then button = serial2
                            If (serial > serial2) Then oldOrderFlag = True
                            serial = serial2
                            Exit For
                        End If
                    Next
                End With
            End With
        Next
        mfParent.Children = SelCollection

        MfPage2 = MfCollection(MfPage)
        ' The group item goes right after its frontmost child, so it follows all its children.
        AddMfItemAfter(mfParent, MfPage2(button))
        MfPage2 = Nothing

        line_page = New MfPageObj
        If oldOrderFlag Then
            ' Answer 0 keeps the current stacking and reorders the Children list by page index.
            ' Otherwise each child is moved to just before the group in the old order.
            If ChooseBoxEx2(orderBoxState, "", "オブジェクトの前後関係がグループ解除前と変わっています。", {"現在の前後関係を維持(&C)", "前後関係を元に戻す(&R)"}) = 0 Then
                With MfCollection(MfPage)
                    For serial2 = 1 To .Count
                        For Each mmChild In SelCollection
                            If .Item(serial2) Is mmChild Then
                                line_page.Add(mmChild, Nothing, Nothing, Nothing)
                                GoTo nextser_line
                            End If
                        Next
nextser_line:
                    Next
                End With
                mfParent.Children = line_page
            Else
                With MfCollection(MfPage)
                    For Each mmChild In SelCollection
                        For serial2 = 1 To .Count
                            If .Item(serial2) Is mmChild Then
                                .Remove(serial2)
                                Exit For
                            End If
                        Next
                        AddMfItemBefore(mmChild, mfParent)
                    Next
                End With
            End If
        End If
        ' An error-bar group directly followed by a line is marked as line markers when its child
        ' count equals the line's point count or twice it. For example, 10 bars beside a 5-point
        ' line qualify.
        For serial2 = 1 To mfParent.Children.Count - 1
            If mfParent.Children(serial2).IsErrorBarGroup Then
                If mfParent.Children(serial2 + 1).FigType = FigTypeConstants.FIG_LINE Then
                    serial = mfParent.Children(serial2).ChildrenCount
                    serial3 = mfParent.Children(serial2 + 1).DataCount
                    If serial = serial3 Or serial = 2 * serial3 Then
                        mfParent.Children(serial2).GroupApply("IsLineMarker", True)
                    End If
                End If
            End If
        Next
        For Each mmChild In MfCollection(MfPage)
            With mmChild
                If (.NoParent And .FigType = FigTypeConstants.FIG_GROUP And
                        .FundType = "axis") Then
                    With mmChild
                        ' The last top-level axis group that contains the children's bounds
                        ' becomes the candidate. It is dropped if it already matches the group's
                        ' border.
                        If (.MinX <= MinX And .MinY <= MinY And MaxX <= .MaxX And MaxY <= .MaxY) Then axis = mmChild
                    End With
                End If
            End With
        Next
		
        title = ""
        With mfParent
            If (Not axis Is Nothing) Then
                If (axis.PosSizeMatch(.MinX, .MinY, .MaxX, .MaxY, False)) Then axis = Nothing
            End If
            If (Not axis Is Nothing) Then title = "座標軸の範囲を使用(&A)"
            ' If the old border already equals the children's bounds, a question is asked only
            ' when an axis is available, and choosing it means ug = 8.
            If (.MinX = MinX And .MaxX = MaxX And .MinY = MinY And .MaxY = MaxY) Then
                If (Not axis Is Nothing) Then
                    If (ChooseBox2(axisBoxState, "", {"元の境界長方形を使用(&O)", title}) = 1) Then ug = 8
                End If
            Else
                ug = ChooseBoxEx2(borderBoxState, "", ("すべての子オブジェクトを包含する最小の境界長方形が、元のグループの境界長方形とは異なります。"), {"元の境界長方形を使用(&O)", "境界長方形を更新(&U)", "横範囲のみ更新(&X)", "縦範囲のみ更新(&Y)", "左端のみ更新(&L)", "右端のみ更新(&R)", "上端のみ更新(&T)", "下端のみ更新(&B)", title})
            End If
            ' Index 1 takes the children's bounds whole. Indices 2 to 7 put some of the old
            ' group's edges back; for example, 4 keeps the old Y range and MaxX, so only MinX
            ' changes. Index 8 uses the axis rectangle.
            Select Case ug
                Case 2
                    MinY = .MinY
                    MaxY = .MaxY
                Case 3
                    MinX = .MinX
                    MaxX = .MaxX
                Case 4
                    MinY = .MinY
                    MaxY = .MaxY
                    MaxX = .MaxX
                Case 5
                    MinY = .MinY
                    MaxY = .MaxY
                    MinX = .MinX
                Case 6
                    MinX = .MinX
                    MaxX = .MaxX
                    MaxY = .MaxY
                Case 7
                    MinX = .MinX
                    MaxX = .MaxX
                    MinY = .MinY
                Case 8
                    axis.GetPosition(MinX, MinY, MaxX, MaxY)
            End Select
            ' Index 0, or any value outside 1 to 8, leaves the old border unchanged.
            If (1 <= ug And ug <= 8) Then
                .ClearData()
                .AddData(MinX, MaxY)
                .AddData(MaxX, MaxY)
                .AddData(MaxX, MinY)
                .AddData(MinX, MinY)
                .CalcPoints(False)
            End If
        End With

        If (mfParent.ChildrenCount = 1) Then
            With mfParent
                mmChild = .Children.Item(1)
                ' A single non-line, non-curve child that exactly fills the border makes the group
                ' pointless, so the group is removed and the child becomes active.
                If (mmChild.MinX = .MinX And mmChild.MaxX = .MaxX And mmChild.MinY = .MinY And mmChild.MaxY = .MaxY And mmChild.FigType <> FigTypeConstants.FIG_LINE And mmChild.FigType <> FigTypeConstants.FIG_CURVE) Then
                    mmChild.MfParent = Nothing
                    mmChild.MfOldParent = Nothing
                    .Children.Remove(1)
                    RemoveMfItem(mfParent, False)
                    SetMfActive(mmChild, False)
                    Redraw(False)
                    bEditFlag = True
                    Return
                End If
            End With
        End If
		
		SetMfActive(mfParent, False)
		Redraw(False)
		bEditFlag = True
    End Sub
	
	''' <summary>
	''' The menu item is enabled so that PerformClick raises its handler.
	''' </summary>
	Private Sub btnRegroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegroup.Click
		MenuGroup_Regroup.Enabled = True
		MenuGroup_Regroup.PerformClick()
	End Sub
	
	''' <summary>
	''' Builds the warning that ungrouping stops the object from being edited as the kind named by
	''' t.
	''' </summary>
	Private Function UngroupMsg(ByVal t As String) As String
        Return String.Format("このグループを解除すると、{0}としては編集できなくなります。", t)
    End Function

End Class
