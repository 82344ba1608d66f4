' Flips and rotates the selected objects, and moves the guide point (pubGuideX, pubGuideY) onto
' features of the active object. Menu clicks set pubDialogTitle, run the worker inside a Try that
' discards any exception, and then call EndMenu. Toolbar buttons enable the matching menu item and
' call PerformClick, so both routes run the same handler. The guide commands read MfActive, write
' pubGuideX/pubGuideY and redraw. Pressing the same command again steps to the next candidate
' point, because the guide's current position is compared with the candidates on each call.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	Friend WithEvents MenuRotate_Left As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuRotate_Right As System.Windows.Forms.ToolStripMenuItem
	
	'オブジェクト編集フラグ
	
	'グリッド間隔
	'グリッドにスナップするか？
	
	Private bUndoSetRotate As Boolean
	
	'上下反転
	Private Sub DoMenuUpDown()
		Dim nY As Single
        Dim mfg As MfMake
		Dim mftmp As New MfPageObj
		' Guide mode needs a visible guide. Unless the user has turned confirmation off, the guide
		' is drawn highlighted (GuideXFlag=1) while the OK/Cancel box is shown. GuideXFlag is
		' cleared on both exits so the highlight never stays behind.
		If nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE Then
			If Not pubGuideShow Then
				MsgNoGuide(2)
				Return
			End If
			If Not bNoConfirmLRUD Then
				GuideXFlag = 1
				Redraw()
				My.Forms.frmMsgBox.SetFeedback()
                If GMsgBox("ガイド線を基準に上下を反転します。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_VERTFLIP) = MsgBoxResult.Cancel Then
					GuideXFlag = 0
					Redraw()
					Exit Sub
				End If
				' The message box checkbox is stored here, so later flips skip the confirmation.
				bNoConfirmLRUD = My.Forms.frmMsgBox.Checked()
				GuideXFlag = 0
			End If
		End If
		
		' StartDeform and EndDeform bracket the whole loop, so all flipped objects form one
		' deformation.
		StartDeform()
		For Each mfg In MfCollection(MfPage)
			With mfg
				' Only selected objects with no parent are flipped. Axis groups are collected so
				' that UpdateGraphAxes can refresh them after every flip is done.
				If .Selected And .NoParent Then
					If nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE Then
						nY = 2 * pubGuideY
					Else
						nY = .MinY2() + .MaxY2()
					End If
					ClearOperation()
					.UpDown(nY)
					bEditFlag = True
					If .FigType = FigTypeConstants.FIG_GROUP And .FundType = "axis" Then
						mftmp.Add(mfg)
					End If
				End If
			End With
		Next mfg
		
		UpdateGraphAxes(mftmp)
		
		EndDeform()
		Redraw()
	End Sub
	
	''' <summary>
	''' Runs after each flip or rotate worker, including when it threw. It resets the dialog title,
	''' the error flag and the wait cursor.
	''' </summary>
	Private Sub EndMenu()
		pubDialogTitle = ""
		pubErrorOccurred = False
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' An explicit title wins. An empty string falls back to the menu item's own name.
	''' </summary>
	Private Sub StartMenuNotF2(ByVal sender As Object, Optional sDialogTitle As string = "")
		If Len(sDialogTitle) > 0 Then
			pubDialogTitle = sDialogTitle
		Else
			pubDialogTitle = GetMenuName(sender)
		End If
	End Sub
	
	''' <summary>
	''' Same as StartMenuNotF2, but it also remembers the sender in mF2Menu.
	''' </summary>
	Private Sub StartMenuF2(ByVal sender As Object, Optional sDialogTitle As string = "")
		mF2Menu = sender
		If Len(sDialogTitle) > 0 Then
			pubDialogTitle = sDialogTitle
		Else
			pubDialogTitle = GetMenuName(sender)
		End If
	End Sub
	
	Private Sub MenuFlip_LeftRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFlip_LeftRight.Click, PMenuFlipLR.Click
		pubDialogTitle = GetMenuName(sender)
		
		' Any exception from the worker is discarded here, so EndMenu still runs.
		Try 
			DoMenuLeftRight()
		Catch ex As Exception
        End Try

		EndMenu()
	End Sub
	
	Private Sub MenuFlip_UpDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFlip_UpDown.Click, PMenuFlipUD.Click
		pubDialogTitle = GetMenuName(sender)
		
		Try 
			DoMenuUpDown()
		Catch ex As Exception
        End Try

		EndMenu()
	End Sub
	
	Private Sub MenuRotate_Left_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRotate_Left.Click, PMenuRotateL.Click
		pubDialogTitle = GetMenuName(sender)
		
		Try 
			bUndoSetRotate = False
			' The rotate argument is 0 here, 1 for the right handler and 2 for the 180-degree
			' handler.
			DoMenuRotate90(0)
		Catch ex As Exception
        End Try

		EndMenu()
	End Sub
	
	Private Sub MenuRotate_Right_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRotate_Right.Click, PMenuRotateR.Click
		pubDialogTitle = GetMenuName(sender)
		
		Try 
			bUndoSetRotate = False
			DoMenuRotate90(1)
		Catch ex As Exception
        End Try

		EndMenu()
	End Sub
	
	Private Sub MenuRotate_180_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRotate_180.Click
		pubDialogTitle = GetMenuName(sender)
		
		Try 
			bUndoSetRotate = False
			DoMenuRotate90(2)
		Catch ex As Exception
        End Try

		EndMenu()
	End Sub
	
	Private Sub btnFlipLR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFlipLR.Click
		' PerformClick raises Click only on an enabled item, so the item is enabled first.
		MenuFlip_LeftRight.Enabled = True
		MenuFlip_LeftRight.PerformClick()
	End Sub
	
	Private Sub btnFlipUD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFlipUD.Click
		MenuFlip_UpDown.Enabled = True
		MenuFlip_UpDown.PerformClick()
	End Sub
	
	Private Sub btnRotateR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotateR.Click
		MenuRotate_Right.Enabled = True
		MenuRotate_Right.PerformClick()
	End Sub
	
	Private Sub btnRotateL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotateL.Click
		MenuRotate_Left.Enabled = True
		MenuRotate_Left.PerformClick()
	End Sub
	
	''' <summary>
	''' Finds the data points with the smallest Y (nYTop) and the largest Y (nYBottom) and their X
	''' values. Strict comparisons keep the first point found on ties. With no data points, the
	''' guide takes the ±1E+33 sentinels.
	''' </summary>
	Private Sub DoGuideToYMinMax()
		Dim mfg, mfc As MfMake
		Dim nYTop, nYBottom As Single
		Dim nXTop, nXCandidate As Single
		If MfActive Is Nothing Then Exit Sub
		nYTop = 1.0E+33F
		nYBottom = -1.0E+33F
		
		If MfActive.FullSelected Then
			mfg = MfActive.MfHead
			Do While Not mfg Is Nothing
				' Function objects are copied, set to a solid line and converted to lines on the
				' copy. Their points are then measured without changing the original.
				If (mfg.FigType = FigTypeConstants.FIG_FUNC1) Or (mfg.FigType = FigTypeConstants.FIG_FUNC2) Then
					mfc = New MfMake
					mfg.CopyObject(mfc)
					mfc.LineStyle = LineStyleConstants.Solid
					mfc.ConvertToLine(False)
				Else
					mfc = mfg
				End If
				For ic As Integer = 0 To mfc.DataCount() - 1
					If mfc.DataY(ic) < nYTop Then
						nYTop = mfc.DataY(ic)
						nXTop = mfc.DataX(ic)
					End If
					If mfc.DataY(ic) > nYBottom Then
						nYBottom = mfc.DataY(ic)
						nXCandidate = mfc.DataX(ic)
					End If
				Next 
				mfg = mfg.MfNext
			Loop
		Else
			If (MfActive.FigType = FigTypeConstants.FIG_FUNC1) Or (MfActive.FigType = FigTypeConstants.FIG_FUNC2) Then
				mfc = New MfMake
				MfActive.CopyObject(mfc)
				mfc.LineStyle = LineStyleConstants.Solid
				mfc.ConvertToLine(False)
			Else
				mfc = MfActive
			End If
			For ic As Integer = 0 To mfc.DataCount() - 1
				If mfc.DataY(ic) < nYTop Then
					nYTop = mfc.DataY(ic)
					nXTop = mfc.DataX(ic)
				End If
				If mfc.DataY(ic) > nYBottom Then
					nYBottom = mfc.DataY(ic)
					nXCandidate = mfc.DataX(ic)
				End If
			Next 
		End If
		
		' Cycle on repeated calls. If the guide is exactly at the top point, it jumps to the
		' bottom point. If it is on the top Y but at another X, only X moves to the top point. The
		' bottom case mirrors this. Any other position goes to the top point.
		If pubGuideY = nYTop Then
			If pubGuideX = nXTop Then
				pubGuideY = nYBottom
				pubGuideX = nXCandidate
			Else
				pubGuideX = nXTop
			End If
		ElseIf pubGuideY = nYBottom Then 
			If pubGuideX = nXCandidate Then
				pubGuideY = nYTop
				pubGuideX = nXTop
			Else
				pubGuideX = nXCandidate
			End If
		Else
			pubGuideX = nXTop
			pubGuideY = nYTop
		End If
	End Sub
	
	''' <summary>
	''' Index selects the target: 0/1 min/max X, 2/3 min/max Y, 4 centre, 6–9 corners, 10 start or
	''' end, 12/13 vertex next/prev, 14/15 midpoint next/prev, 16 vertex-at, 18–21 intersections.
	''' Indices with no case only show the guide and redraw.
	''' </summary>
	Private Sub MoveGuideOnActiveObject(ByVal Index As Integer)
		Dim nX, nY As Single
		
		Dim mfa As MfMake
		If MfActive Is Nothing Then Exit Sub
		mfa = MfActive
		' A fully selected object uses the *2 bounds. Otherwise the plain bounds are used, and a
		' second press refines the position.
		If mfa.FullSelected Then
			Select Case Index
				Case 0
					pubGuideX = mfa.MinX2()
				Case 1
					pubGuideX = mfa.MaxX2()
				Case 2
					pubGuideY = mfa.MinY2()
				Case 3
					pubGuideY = mfa.MaxY2()
				Case 4
					' The centre is the midpoint of the bounds. For example, X from 10 to 30 gives
					' 20.
					pubGuideX = (mfa.MinX2() + mfa.MaxX2()) / 2
					pubGuideY = (mfa.MinY2() + mfa.MaxY2()) / 2
					
				Case 6
					pubGuideX = mfa.MinX2()
					pubGuideY = mfa.MinY2()
				Case 7
					pubGuideX = mfa.MaxX2()
					pubGuideY = mfa.MinY2()
				Case 8
					pubGuideX = mfa.MinX2()
					pubGuideY = mfa.MaxY2()
				Case 9
					pubGuideX = mfa.MaxX2()
					pubGuideY = mfa.MaxY2()
					
				Case 10
					mfa.GuideToStartOrEnd(True)
				Case 12
					DoGuideToVertex(0)
				Case 13
					DoGuideToVertex(1)
				Case 14
					DoGuideToMid(0)
				Case 15
					DoGuideToMid(1)
				Case 16
					DoGuideToVertexAt()
				Case 18
					DoGuideToHorzIntersect(0)
				Case 19
					DoGuideToHorzIntersect(1)
				Case 20
					DoGuideToVertIntersect(0)
				Case 21
					DoGuideToVertIntersect(1)
			End Select
		Else
			Select Case Index
				Case 0
					' The first press snaps X to the bounding edge. If X is already on it, the
					' guide moves to the extreme point itself, taking that point's Y too. For a
					' group this happens only when it has exactly one child.
					If pubGuideX <> mfa.MinX Then
						pubGuideX = mfa.MinX
					ElseIf mfa.FigType = FigTypeConstants.FIG_GROUP Then 
						If mfa.ChildrenCount() = 1 Then
							pubGuideX = mfa.Children(1).MinZX()
							pubGuideY = mfa.Children(1).MinZX_Y()
						End If
					Else
						pubGuideX = mfa.MinZX()
						pubGuideY = mfa.MinZX_Y()
					End If
				Case 1
					If pubGuideX <> mfa.MaxX Then
						pubGuideX = mfa.MaxX
					ElseIf mfa.FigType = FigTypeConstants.FIG_GROUP Then 
						If mfa.ChildrenCount() = 1 Then
							pubGuideX = mfa.Children(1).MaxZX()
							pubGuideY = mfa.Children(1).MaxZX_Y()
						End If
					Else
						pubGuideX = mfa.MaxZX()
						pubGuideY = mfa.MaxZX_Y()
					End If
				Case 2
					If pubGuideY <> mfa.MinY Then
						pubGuideY = mfa.MinY
					ElseIf mfa.FigType = FigTypeConstants.FIG_GROUP Then 
						If mfa.ChildrenCount() = 1 Then
							pubGuideY = mfa.Children(1).MinZY()
							pubGuideX = mfa.Children(1).MinZY_X()
						End If
					Else
						pubGuideY = mfa.MinZY()
						pubGuideX = mfa.MinZY_X()
					End If
				Case 3
					If pubGuideY <> mfa.MaxY Then
						pubGuideY = mfa.MaxY
					ElseIf mfa.FigType = FigTypeConstants.FIG_GROUP Then 
						If mfa.ChildrenCount() = 1 Then
							pubGuideY = mfa.Children(1).MaxZY()
							pubGuideX = mfa.Children(1).MaxZY_X()
						End If
					Else
						pubGuideY = mfa.MaxZY()
						pubGuideX = mfa.MaxZY_X()
					End If
					
				Case 4
					nX = (mfa.MinX + mfa.MaxX) / 2
					nY = (mfa.MinY + mfa.MaxY) / 2
					' If the guide is not yet at the box centre, it moves there. Otherwise it
					' moves to the centre computed from the *Z* extremes, of the only child in the
					' case of a group.
					If pubGuideX <> nX Or pubGuideY <> nY Then
						pubGuideX = nX
						pubGuideY = nY
					ElseIf mfa.FigType = FigTypeConstants.FIG_GROUP Then 
						If mfa.ChildrenCount() = 1 Then
							With mfa.Children(1)
								pubGuideX = (.MinZX() + .MaxZX()) / 2
								pubGuideY = (.MinZY() + .MaxZY()) / 2
							End With
						End If
					Else
						pubGuideX = (mfa.MinZX() + mfa.MaxZX()) / 2
						pubGuideY = (mfa.MinZY() + mfa.MaxZY()) / 2
					End If
					
				Case 6
					pubGuideX = mfa.MinX
					pubGuideY = mfa.MinY
				Case 7
					pubGuideX = mfa.MaxX
					pubGuideY = mfa.MinY
				Case 8
					pubGuideX = mfa.MinX
					pubGuideY = mfa.MaxY
				Case 9
					pubGuideX = mfa.MaxX
					pubGuideY = mfa.MaxY
					
				Case 10
					mfa.GuideToStartOrEnd(False)
				Case 12
					DoGuideToVertex(0)
				Case 13
					DoGuideToVertex(1)
				Case 14
					DoGuideToMid(0)
				Case 15
					DoGuideToMid(1)
				Case 16
					DoGuideToVertexAt()
				Case 18
					DoGuideToHorzIntersect(0)
				Case 19
					DoGuideToHorzIntersect(1)
				Case 20
					DoGuideToVertIntersect(0)
				Case 21
					DoGuideToVertIntersect(1)
			End Select
		End If
		mfa = Nothing
		
		' The guide is shown after any index, so a hidden guide becomes visible.
		pubGuideShow = True
		Redraw()
	End Sub
	
	''' <summary>
	''' Steps the guide between segment midpoints, indexed 0 to DataCount-2. nDirection 1 steps
	''' backward and any other value steps forward. A group of connected lines is handled through
	''' its first child. A count of 1 selected child keeps the stepping within one line. Other
	''' counts walk across the chained objects.
	''' </summary>
	Private Sub DoGuideToMid(ByVal nDirection As Integer)
		Dim nPointCount As Integer
		Dim nPointIndex As Integer
		Dim mfa, mfg As MfMake
		
		If MfActive Is Nothing Then Exit Sub
		If MfActive.IsGroupAllConnectedLines() Then
			mfa = MfActive.Children(1)
			nPointCount = 2
		Else
			mfa = MfActive
			mfg = mfa.MfHead
			Do 
				If mfg.Selected Then nPointCount = nPointCount + 1
				mfg = mfg.MfNext
			Loop Until mfg Is Nothing
		End If
		' Only line objects have midpoints, so anything else shows a message and stops.
		If mfa.FigType <> FigTypeConstants.FIG_LINE Then
			GMsgBox("このコマンドは直線オブジェクトに対してのみ機能します。", MsgBoxStyle.Information, "")
			Exit Sub
		End If
		If nPointCount = 0 Then
			mfg = mfa.MfHead
			Do 
				If mfg.Selected Then nPointCount = nPointCount + 1
				mfg = mfg.MfNext
			Loop Until mfg Is Nothing
		End If
		If nPointCount = 1 Then
			With mfa
				Dim nC As Integer = .DataCount() - 1
				If nDirection = 1 Then
					nPointIndex = nC - 1
					Do While nPointIndex >= 0
						If .DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY Then Exit Do
						nPointIndex = nPointIndex - 1
					Loop 
					' The guide is not on a midpoint. If it sits on vertex k, the backward step
					' takes midpoint k-1. If no vertex matches, the index ends at -1 and wraps to
					' the last midpoint, nC-1.
					If nPointIndex < 0 Then
						nPointIndex = nC
						Do While nPointIndex >= 1
							If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then Exit Do
							nPointIndex = nPointIndex - 1
						Loop 
						nPointIndex = nPointIndex - 1
						If nPointIndex < 0 Then nPointIndex = nC - 1
					Else
						' Steps back with wraparound and skips midpoints that coincide with the
						' guide. With nC=3, index 0 gives (0+3-1) Mod 3 = 2.
						For ic As Integer = 1 To nC
							nPointIndex = ((nPointIndex + nC) - 1) Mod nC
							If .DataMidX(nPointIndex) <> pubGuideX Or .DataMidY(nPointIndex) <> pubGuideY Then Exit For
						Next ic
					End If
				Else
					nPointIndex = 0
					Do While nPointIndex <= nC - 1
						If .DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY Then Exit Do
						nPointIndex = nPointIndex + 1
					Loop 
					' The guide is not on a midpoint. A vertex k with k at most nC-1 maps forward
					' to midpoint k. If none matches, the index falls back to 0.
					If nPointIndex = nC Then
						nPointIndex = 0
						Do While nPointIndex <= nC - 1
							If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then Exit Do
							nPointIndex = nPointIndex + 1
						Loop 
						If nPointIndex = nC Then nPointIndex = 0
					Else
						' With 4 points (nC=3), midpoint 2 advances to (2+1) Mod 3 = 0, the first
						' midpoint.
						For ic As Integer = 1 To nC
							nPointIndex = (nPointIndex + 1) Mod nC
							If .DataMidX(nPointIndex) <> pubGuideX Or .DataMidY(nPointIndex) <> pubGuideY Then Exit For
						Next ic
					End If
				End If
				pubGuideX = .DataMidX(nPointIndex)
				pubGuideY = .DataMidY(nPointIndex)
			End With
		Else
			Dim bMeet As Boolean
			' Walks objects from the tail back to the one containing the guide's midpoint. When
			' that object's midpoints run out, control jumps to Label1 to enter the previous
			' object. Before MfHead it wraps to the tail's last midpoint.
			If nDirection = 1 Then
				mfa = mfa.MfTail
				Do 
					If Not bMeet Then
						With mfa
							Dim nC As Integer = .DataCount() - 1
							nPointIndex = nC - 1
							Do While nPointIndex >= 0
								If .DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY Then
									bMeet = True
									Exit Do
								End If
								nPointIndex = nPointIndex - 1
							Loop 
						End With
					End If
					If bMeet Then
						With mfa
							Do 
								nPointIndex = nPointIndex - 1
							Loop While nPointIndex >= 0 AndAlso (.DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY)
						End With
						If nPointIndex < 0 Then GoTo Label1
						Exit Do
					End If
					With mfa
						Dim nC As Integer = .DataCount() - 1
                        nPointIndex = nC
						Do While nPointIndex >= 1
							If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then Exit Do
							nPointIndex = nPointIndex - 1
						Loop 
						nPointIndex = nPointIndex - 1
						If nPointIndex >= 0 Then Exit Do
					End With
Label1: 
					If mfa.MfPrev Is Nothing Then
						mfa = mfa.MfTail
						nPointIndex = mfa.DataCount() - 2
						Exit Do
					End If
					mfa = mfa.MfPrev
					' bMeet is already True, so the next pass decrements from DataCount-1 and
					' lands on DataCount-2, the new object's last midpoint.
					nPointIndex = mfa.DataCount() - 1
				Loop 
			Else
				mfa = mfa.MfHead
				Do 
					If Not bMeet Then
						With mfa
							Dim nC As Integer = .DataCount() - 1
							nPointIndex = 0
							Do While nPointIndex <= nC - 1
								If .DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY Then
									bMeet = True
									Exit Do
								End If
								nPointIndex = nPointIndex + 1
							Loop 
						End With
					End If
					If bMeet Then
						With mfa
							Dim nC As Integer = .DataCount() - 1
							Do 
								nPointIndex = nPointIndex + 1
							Loop While nPointIndex < nC AndAlso (.DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY)
							' Past the last midpoint of this object, control jumps to Label2 to
							' enter the next object. After the last object it wraps to the head's
							' first midpoint.
							If nPointIndex >= nC Then GoTo Label2
						End With
						Exit Do
					End If
					With mfa
						Dim nC As Integer = .DataCount() - 2
						nPointIndex = 0
						Do While nPointIndex <= nC
							If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then Exit Do
							nPointIndex = nPointIndex + 1
						Loop 
                        If nPointIndex <= nC Then Exit Do
                    End With
Label2: 
					If mfa.MfNext Is Nothing Then
						mfa = mfa.MfHead
						nPointIndex = 0
						Exit Do
					End If
					mfa = mfa.MfNext
					' Set to -1 so that the increment on the next pass gives midpoint 0 of the
					' next object.
					nPointIndex = -1
				Loop 
			End If
			pubGuideX = mfa.DataMidX(nPointIndex)
			pubGuideY = mfa.DataMidY(nPointIndex)
		End If
		Redraw()
	End Sub
	
	''' <summary>
	''' Edits, in axis coordinates, the first vertex of the active line group that lies exactly on
	''' the guide. It needs an axis from FindAxis and a group of lines.
	''' </summary>
	Private Sub DoGuideVertexEdit()
		Dim mfg, mfa As MfMake
		Dim nX, nY As Single
		Dim bShownMsg, bEdited As Boolean
		
		If MfActive Is Nothing Then Exit Sub
		mfg = FindAxis(MfActive)
		If mfg Is Nothing Or (Not MfActive.IsGroupLine()) Then
			GMsgBox("このコマンドは座標軸上に配置した直線オブジェクトの頂点座標を編集します。", MsgBoxStyle.OkOnly, "")
			Exit Sub
		End If
		
		For Each mfa In MfActive.Children
			With mfa
				For ic As Integer = 0 To .DataCount() - 1
					If .DataX(ic) = pubGuideX AndAlso .DataY(ic) = pubGuideY Then
						nX = .DataX(ic)
						nY = .DataY(ic)
						' Values in nX and nY after the prompt are compared with the stored
						' vertex. Only a real change writes back and recalculates the points.
						If GetCoordinate(mfg, nX, nY, "頂点座標の設定", "X座標とY座標をカンマで区切って入力してください。<BR 2>") Then
							If nX <> .DataX(ic) Or nY <> .DataY(ic) Then
								' The undo snapshot is taken once, before the first change.
								If Not bEdited Then
									SetUndo()
									bEdited = True
								End If
								.DataX(ic) = nX
								.DataY(ic) = nY
								.CalcPoints()
								bEditFlag = True
							End If
						End If
						' Marks that a vertex was found, whether or not the user accepted the
						' prompt. This also stops the outer loop.
						bShownMsg = True
						Exit For
					End If
				Next ic
			End With
			If bShownMsg Then Exit For
		Next mfa
		If bEditFlag Then Redraw()
		
		If Not bShownMsg Then GMsgBox("ガイド線の位置に頂点がありません。<BR>F9キーでガイド線を頂点座標に合わせることができます。", MsgBoxStyle.OkOnly, "")
	End Sub
	
	'頂点を検索し頂点にスナップ
	Private Sub DoGuideToVertex(ByVal Shift As Integer)
		Dim mfa, mfg As MfMake
		Dim nPointCount, nPointIndex, nPointFlag As Integer
		Dim nPointX, nPointY As Single
		Dim bNoIgnore As Boolean
		
		If MfActive Is Nothing Then Exit Sub
		If MfActive.IsGroupAllConnected() Then
			mfa = MfActive.Children(1)
			nPointCount = 2
		Else
			mfa = MfActive
			mfg = mfa.MfHead
			Do 
				If mfg.Selected Then nPointCount = nPointCount + 1
				mfg = mfg.MfNext
			Loop Until mfg Is Nothing
		End If
		
		' Starts from the guide itself, so an object with no data leaves the guide where it is.
		nPointX = pubGuideX
		nPointY = pubGuideY
		
		If nPointCount = 1 Then
			With mfa
				Dim nC As Integer = .DataCount() - 1
				If Shift = 1 Then
					For nPointIndex = nC To 0 Step -1
						bNoIgnore = True
						' A guide on a vertex, or on the adjacent midpoint, marks the match and is
						' skipped. Forward with 3 points and the guide on midpoint 0: at index 0
						' the midpoint matches, and index 1 is taken.
						If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then
							nPointFlag = 2
							bNoIgnore = False
						ElseIf nPointIndex > 0 Then 
							If .DataMidX(nPointIndex - 1) = pubGuideX And .DataMidY(nPointIndex - 1) = pubGuideY Then
								nPointFlag = 2
								bNoIgnore = False
							End If
						End If
						
						' If the match was the last vertex scanned, the loop ends with the
						' fallback, so the guide wraps to the first vertex in scan order.
						If bNoIgnore Then
							If nPointFlag = 2 Then
								nPointX = .DataX(nPointIndex)
								nPointY = .DataY(nPointIndex)
								Exit For
							ElseIf nPointFlag = 0 Then 
								nPointX = .DataX(nPointIndex)
								nPointY = .DataY(nPointIndex)
								nPointFlag = 1
							End If
						End If
					Next nPointIndex
				Else
					For nPointIndex = 0 To nC
						bNoIgnore = True
						If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then
							nPointFlag = 2
							bNoIgnore = False
						ElseIf nPointIndex < nC Then 
							If .DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY Then
								nPointFlag = 2
								bNoIgnore = False
							End If
						End If
						
						If bNoIgnore Then
							If nPointFlag = 2 Then
								nPointX = .DataX(nPointIndex)
								nPointY = .DataY(nPointIndex)
								Exit For
							ElseIf nPointFlag = 0 Then 
								nPointX = .DataX(nPointIndex)
								nPointY = .DataY(nPointIndex)
								nPointFlag = 1
							End If
						End If
					Next nPointIndex
				End If
			End With
		Else
			If Shift = 1 Then
				mfa = mfa.MfTail
				Do 
					With mfa
						Dim nC As Integer = .DataCount() - 1
						For nPointIndex = nC To 0 Step -1
							bNoIgnore = True
							If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then
								nPointFlag = 2
								bNoIgnore = False
							ElseIf nPointIndex > 0 Then 
								If .DataMidX(nPointIndex - 1) = pubGuideX And .DataMidY(nPointIndex - 1) = pubGuideY Then
									nPointFlag = 2
									bNoIgnore = False
								End If
							End If
							
							If bNoIgnore Then
								If nPointFlag = 2 Then
									nPointX = .DataX(nPointIndex)
									nPointY = .DataY(nPointIndex)
									' Flag 2 carries into the next object. A match at the end of
									' one object therefore selects the first vertex scanned in the
									' neighbouring object.
									nPointFlag = 3
									Exit For
								ElseIf nPointFlag = 0 Then 
									nPointX = .DataX(nPointIndex)
									nPointY = .DataY(nPointIndex)
									nPointFlag = 1
								End If
							End If
						Next nPointIndex
					End With
					' Stops the object walk once a target is chosen. Otherwise the walk ends with
					' the fallback, which is the first vertex of the first object scanned.
					If nPointFlag = 3 Then Exit Do
					mfa = mfa.MfPrev
				Loop Until mfa Is Nothing
				
			Else
				mfa = mfa.MfHead
				Do 
					With mfa
						Dim nC As Integer = .DataCount() - 1
						For nPointIndex = 0 To nC
							bNoIgnore = True
							If .DataX(nPointIndex) = pubGuideX And .DataY(nPointIndex) = pubGuideY Then
								nPointFlag = 2
								bNoIgnore = False
							ElseIf nPointIndex < nC Then 
								If .DataMidX(nPointIndex) = pubGuideX And .DataMidY(nPointIndex) = pubGuideY Then
									nPointFlag = 2
									bNoIgnore = False
								End If
							End If
							
							If bNoIgnore Then
								If nPointFlag = 2 Then
									nPointX = .DataX(nPointIndex)
									nPointY = .DataY(nPointIndex)
									nPointFlag = 3
									Exit For
								ElseIf nPointFlag = 0 Then 
									nPointX = .DataX(nPointIndex)
									nPointY = .DataY(nPointIndex)
									nPointFlag = 1
								End If
							End If
						Next nPointIndex
					End With
					If nPointFlag = 3 Then Exit Do
					mfa = mfa.MfNext
				Loop Until mfa Is Nothing
			End If
		End If
		
		pubGuideX = nPointX
		pubGuideY = nPointY
		Redraw()
	End Sub
	
	Private Sub PopupMenuGuideActive_Top_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_Top.Click
		MoveGuideOnActiveObject(2)
	End Sub
	
	Private Sub PopupMenuGuideActive_Bottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_Bottom.Click
		MoveGuideOnActiveObject(3)
	End Sub
	
	Private Sub PopupMenuGuideActive_Left_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_Left.Click
		MoveGuideOnActiveObject(0)
	End Sub
	
	Private Sub PopupMenuGuideActive_Right_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_Right.Click
		MoveGuideOnActiveObject(1)
	End Sub
	
	Private Sub PopupMenuGuideActive_UL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_UL.Click
		MoveGuideOnActiveObject(6)
	End Sub
	
	Private Sub PopupMenuGuideActive_LR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_LR.Click
		MoveGuideOnActiveObject(9)
	End Sub
	
	Private Sub PopupMenuGuideActive_NextVertex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_NextVertex.Click
		' The title is set only while the command runs, so any message box it shows carries this
		' caption.
		pubDialogTitle = "次の頂点に移動"
		MoveGuideOnActiveObject(12)
		pubDialogTitle = ""
	End Sub
	
	Private Sub PopupMenuGuideActive_PrevVertex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_PrevVertex.Click
		pubDialogTitle = "前の頂点に移動"
		MoveGuideOnActiveObject(13)
		pubDialogTitle = ""
	End Sub
	
	Private Sub PopupMenuGuideActive_NextMid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_NextMid.Click
		pubDialogTitle = "次の中点に移動"
		MoveGuideOnActiveObject(14)
		pubDialogTitle = ""
	End Sub
	
	Private Sub PopupMenuGuideActive_PrevMid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_PrevMid.Click
		pubDialogTitle = "前の中点に移動"
		MoveGuideOnActiveObject(15)
		pubDialogTitle = ""
	End Sub
	
	Private Sub PopupMenuGuideActive_Center_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_Center.Click
		MoveGuideOnActiveObject(4)
	End Sub
	
	
	Private Sub MenuGridAlign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuGridAlign.Click
		' The menu check and the toolbar button are kept in step, and the keyboard move step is
		' recomputed.
		bGridAlign = Not bGridAlign
		MenuGridAlign.Checked = bGridAlign
		btnGridAlign.Checked = bGridAlign
		UpdateMoveStep()
	End Sub
	
	''' <summary>
	''' With grid snapping and a grid above 5, the step is half the grid by integer division (12
	''' gives 6, 11 gives 5). Otherwise a zoom above 1 gives 1/zoom (zoom 4 gives 0.25). Otherwise
	''' the step is 1.
	''' </summary>
	Private Sub UpdateMoveStep()
		If bGridAlign AndAlso nGridSize > 5 Then
			MoveStep = nGridSize \ 2
		ElseIf ZoomCanvas > 1 Then 
			MoveStep = 1 / ZoomCanvas
		Else
			MoveStep = 1
		End If
	End Sub
	
	Private Sub btnGridAlign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridAlign.Click
		' Delegates to the menu item, so the toggle logic lives in one place.
		MenuGridAlign.PerformClick()
	End Sub
End Class
