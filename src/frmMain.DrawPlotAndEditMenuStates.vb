' Edits a "draw" command plot in a frmDrawPlot dialog, and sets which main-form menu items are
' enabled or checked just before each menu opens. EditDraw fills a fresh dialog from the default
' frmDrawPlot instance and then from MfActive or defaults, shows it modally, and on OK writes the
' result both to MfActive and back to the default instance. The menu handlers read MfActive, the
' selected top-level items of MfCollection(MfPage) and the clipboard. MenuEdit_DropDownClosed
' re-enables the Edit items the opening handler switched off, and the popup handlers mark current
' grid, guide and zoom settings with CheckImage.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	'データ描画　コンバートモード
	Function EditDraw(ByVal ConvertMode As ConvertModeConstants, ByVal X As Single, ByVal Y As Single) As Boolean
		' Returns True after MfActive has been regrouped, and False when the dialog or the merge
		' prompt is cancelled. The prompt's cancel path exits without assigning a result, so it
		' returns the default False. X and Y are the far corner used with MoveX,MoveY when a new
		' object is created.
		Dim cls As frmDrawPlot
		Dim ms As MfMake
		Dim oldms As MfMake
		Dim Num As Integer
		Dim Command As String
		Dim AllCommand As String
		Dim oMfPageObj As MfPageObj
		Dim bAnswer As Boolean
		Dim Result As System.Windows.Forms.DialogResult
		
		' CONVERT_NODIALOG skips the dialog and only runs UpdateGroup on MfActive with its current
		' settings.
		If ConvertMode = ConvertModeConstants.CONVERT_NODIALOG Then
			EditDraw = True
		Else
			
			' A new dialog is built on each call, while the default frmDrawPlot instance keeps the
			' last accepted limits, log flags and cmdConv.Tag between calls.
			cls = New frmDrawPlot
			' rectDrawPlot is filled after an earlier dialog closes in Normal state, so a positive
			' width reuses that size and position.
			If Me.rectDrawPlot.Width > 0 Then
				cls.StartPosition = System.Windows.Forms.FormStartPosition.Manual
				cls.Bounds = Me.rectDrawPlot
				cls.Centered = True
			End If
			CenterAlign(cls, DLG_VERTPOS.DVP_Center)
			With cls
				.XSheet1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
				.XSheet1.Clear(100, 50, False)
				
				' Start from the values left in the default instance. SHOW_DIALOG overwrites them
				' from MfActive below.
				Call CopyXCombo(.txtLimX1, frmDrawPlot.txtLimX1)
				Call CopyXCombo(.txtLimY1, frmDrawPlot.txtLimY1)
				Call CopyXCombo(.txtLimX2, frmDrawPlot.txtLimX2)
				Call CopyXCombo(.txtLimY2, frmDrawPlot.txtLimY2)
				.chkLogX.Checked = frmDrawPlot.chkLogX.Checked
				.chkLogY.Checked = frmDrawPlot.chkLogY.Checked
				.cmdConv.Tag = frmDrawPlot.cmdConv.Tag
				
				' Looks for other top-level "draw" groups that match MfActive in position, all
				' four limit strings, both log flags, GVAlign, ExchangeXY and line style.
				If ConvertMode = ConvertModeConstants.CONVERT_SHOWDIALOG Then
					
					'複数あったらアナウンス
					oMfPageObj = New MfPageObj
					For	Each ms In MfCollection(MfPage)
						If (Not ms Is MfActive) Then
							If (ms.NoParent) Then
								If (ms.FigType = FigTypeConstants.FIG_GROUP) Then
									If (ms.FundType = "draw") Then
										With MfActive
											If (ms.PosSizeMatch(.MinX, .MinY, .MaxX, .MaxY, False)) Then
												If (ms.LimX1Str = .LimX1Str) Then
													If (ms.LimX2Str = .LimX2Str) Then
														If (ms.LogX = .LogX) Then
															If (ms.LimY1Str = .LimY1Str) Then
																If (ms.LimY2Str = .LimY2Str) Then
																	If (ms.LogY = .LogY) Then
																		If (ms.GVAlign = .GVAlign) Then
																			If (ms.ExchangeXY = .ExchangeXY) Then
																				If (.LineStyleMatch(ms)) Then
																					' The user is asked only at the first match. Choice
																					' 0 leaves the loop before anything is added, so no
																					' merge happens. Choice 1 collects this match and
																					' every later one. Any other choice disposes the
																					' dialog and returns False.
																					If (Not bAnswer) Then
																						Select Case ChooseBoxEx("", "同じ位置に複数のコマンドプロットがあります。", New Object() {"統合しないで編集(&E)*", "統合してから編集(&U)", "キャンセル#"})
																							Case 0
																								Exit For
																							Case 1
																							Case Else
																								cls.Dispose()
																								Exit Function
																						End Select
																						bAnswer = True
																					End If
																					oMfPageObj.Add(ms, Nothing, Nothing, Nothing)
																				End If
																			End If
																		End If
																	End If
																End If
															End If
														End If
													End If
												End If
											End If
										End With
									End If
								End If
							End If
						End If
					Next 
					' Merging makes one undo point and prepends every match's command text to
					' MfActive's. It then removes the matched objects from the page.
					If (oMfPageObj.Count > 0) Then
						oldms = Nothing
						Call SetUndo(oldms)
						
						' Counts MfActive as well, so two matches report 3 merged plots.
						Num = oMfPageObj.Count + 1
						For Each ms In oMfPageObj
							Command = ms.CommentStr
							' Removes all trailing "<BR>" so each command gets exactly one
							' separator: "A<BR><BR>" becomes "A", then joins as "A<BR>".
							Do While (VB.Right(Command, 4) = "<BR>")
								Command = VB.Left(Command, Len(Command) - 4)
							Loop 
							AllCommand = AllCommand & Command & "<BR>"
							Call RemoveMfItem(ms, True)
						Next 
						
						With MfActive
							' Collected commands come first, in collection order, followed by
							' MfActive's own text.
							.CommentStr = AllCommand & .CommentStr
							Call UpdateDrawPlot(MfActive, True)
							Redraw(False)
						End With
						
						GMsgBox(CStr(Num) & "個のコマンドプロットを統合しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
						
						' The merged objects are gone, so the recursive call rescans and opens the
						' dialog on the combined command. Its result becomes this call's result.
						cls.Dispose()
						EditDraw = EditDraw(ConvertModeConstants.CONVERT_SHOWDIALOG, X, Y)
						
						Exit Function
					End If
					
					' Load the dialog from the object being edited, replacing the values copied
					' from the default instance.
					.Command = MfActive.CommentStr
					.txtLimX1.Text = MfActive.LimX1Str
					.txtLimY1.Text = MfActive.LimY1Str
					.txtLimX2.Text = MfActive.LimX2Str
					.txtLimY2.Text = MfActive.LimY2Str
					.chkLogX.Checked = MfActive.LogX
					.chkLogY.Checked = MfActive.LogY
					.GVAlign = MfActive.GVAlign
					.ExchangeXY = MfActive.ExchangeXY
				ElseIf ConvertMode = ConvertModeConstants.CONVERT_NEW Then 
					' The sample command is used only when the dialog holds no command text.
					If Len(cls.Command) = 0 Then cls.Command = "LINE 10|10|90|90<BR>LTRB_BOX 20|20|80|80<BR>CIRCLE 60|60|30"
					cls.GVAlign = 0
					cls.ExchangeXY = False
				ElseIf ConvertMode = ConvertModeConstants.CONVERT_NEW_FROMAO Then 
					' NEW_FROMAO takes the limits and log flags of the current object. It then
					' deselects that object, and it stays deselected even if the dialog is
					' cancelled.
					cls.txtLimX1.Text = MfActive.LimX1Str
					cls.txtLimY1.Text = MfActive.LimY1Str
					cls.txtLimX2.Text = MfActive.LimX2Str
					cls.txtLimY2.Text = MfActive.LimY2Str
					cls.chkLogX.Checked = MfActive.LogX
					cls.chkLogY.Checked = MfActive.LogY
					If Len(cls.Command) = 0 Then cls.Command = "LINE 10|10|90|90<BR>LTRB_BOX 20|20|80|80<BR>CIRCLE 60|60|30"
					cls.GVAlign = 0
					cls.ExchangeXY = False
					MfActive.Selected = False
				End If
				
				' With guides shown, mCalcPos gets the active object's box, or MoveX,MoveY to X,Y
				' when there is no active object.
				If pubGuideShow Then
					cls.MenuAxisVisible(True)
					With cls.mCalcPos
						.ClearData()
						If MfActive Is Nothing Then
							.SetDiagonal(MoveX, MoveY, X, Y, False)
						Else
							.SetDiagonal(MfActive.MinX, MfActive.MinY, MfActive.MaxX, MfActive.MaxY, False)
						End If
					End With
				Else
					cls.MenuAxisVisible(False)
				End If
				
				' Bounds are saved only in Normal state, so a maximized or minimized size is never
				' reused on the next open.
				Result = .ShowDialog(Me)
				System.Windows.Forms.Application.DoEvents()
				If cls.WindowState = System.Windows.Forms.FormWindowState.Normal Then
					Me.rectDrawPlot = cls.Bounds
				End If
				If Result = System.Windows.Forms.DialogResult.OK Then
					
					' Store the accepted limits and log flags in the default instance so the next
					' dialog starts from them.
					Call CopyXCombo(frmDrawPlot.txtLimX1, cls.txtLimX1)
					Call CopyXCombo(frmDrawPlot.txtLimY1, cls.txtLimY1)
					Call CopyXCombo(frmDrawPlot.txtLimX2, cls.txtLimX2)
					Call CopyXCombo(frmDrawPlot.txtLimY2, cls.txtLimY2)
					frmDrawPlot.chkLogX.Checked = cls.chkLogX.Checked
					frmDrawPlot.chkLogY.Checked = cls.chkLogY.Checked
					
					' One undo point is made before either creating or changing MfActive.
					oldms = Nothing
					Call SetUndo(oldms)
					
					' Both NEW modes replace MfActive with a new "draw" group styled from
					' MfTemplate and spanning MoveX,MoveY to X,Y.
					If ConvertMode = ConvertModeConstants.CONVERT_NEW Or ConvertMode = ConvertModeConstants.CONVERT_NEW_FROMAO Then
						MfActive = New MfMake
						With MfActive
							.FigType = FigTypeConstants.FIG_GROUP
							.FundType = "draw"
							Call CopyStyle(MfActive, MfTemplate)
							.SetDiagonal(MoveX, MoveY, X, Y, False)
							Call .CalcPoints(False)
							.Selected = True
						End With
					End If
					
					MfActive.LimX1Str = cls.txtLimX1.Text
					MfActive.LimY1Str = cls.txtLimY1.Text
					MfActive.LimX2Str = cls.txtLimX2.Text
					MfActive.LimY2Str = cls.txtLimY2.Text
					
					MfActive.LogX = cls.chkLogX.Checked
					MfActive.LogY = cls.chkLogY.Checked
					MfActive.GVAlign = cls.GVAlign
					MfActive.ExchangeXY = cls.ExchangeXY
					MfActive.CommentStr = cls.Command
					frmDrawPlot.cmdConv.Tag = cls.cmdConv.Tag
				Else
					' On cancel MfActive is left unchanged and UpdateGroup is not run.
					EditDraw = False
					cls.Dispose()
					Exit Function
				End If
			End With
			cls.Dispose()
		End If
		
		'編集対象物更新
		Call UpdateGroup(MfActive)
		
		' Reached by the NODIALOG path and by every accepted dialog, after UpdateGroup.
		EditDraw = True
		bEditFlag = True
	End Function
	
	Private Sub MenuToolParenthesis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuToolParenthesis.Click
		' FundExtra is assigned before FigTypeTask is called for the fundamental tool.
		FundExtra = FundExtraConstants.FUND_EX_PARENTHESIS
		Call FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
	End Sub

	Private Sub MenuEdit_DropDownClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEdit.DropDownClosed
		Dim ms As System.Windows.Forms.ToolStripItem
		
		' Restores Enabled on every direct Edit item and the four selection items after the menu
		' closes. Items in the vertex and string submenus are not restored here.
		For	Each ms In MenuEdit.DropDownItems
			ms.Enabled = True
		Next 
		
		MenuSelectAll.Enabled = True
		MenuSelectReverse.Enabled = True
		MenuSelectPickup.Enabled = True
		MenuSelectSameKind.Enabled = True
	End Sub
	
	Private Sub MenuEdit_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuEdit.DropDownOpening
		Dim clip As Boolean
		Dim ms As MfMake
		Dim b As Boolean
		Dim bChild As Boolean
		Dim n As Integer
		Dim tip As System.Windows.Forms.ToolStripItem
		
		' The clipboard is read before any drawing is finished or the tool changes.
		clip = CanPasteFromClipboard
		' A drawing still in progress is completed through the canvas double-click handler, and
		' any non-pointer tool is switched back to the pointer. This happens before MfActive is
		' inspected.
		If bDrawFlag Then
			Call picCanvas_DoubleClick(Me.picCanvas, New System.EventArgs())
		End If
		If CurrentFigType Then Call FigTypeTask(FigTypeConstants.FIG_POINTER)
		
		b = (Not MfActive Is Nothing)
		MenuCut.Enabled = b
		MenuCopy.Enabled = b
		MenuCopyAppend.Enabled = b
		MenuDelete.Enabled = b
		MenuChangeCase.Enabled = b
		If (b) Then
			With MfActive
				' Clear echo is offered only when the active object has at least one echo.
				MenuEchoClear.Enabled = .MfHead.EchoNumEchos > 0
				
				MenuVertexFigure.Enabled = False
				' The vertex submenu starts fully disabled. Each item sits in its own Try so one
				' failure does not stop the rest.
				For	Each tip In MenuVertexFigure.DropDownItems
					Try
						tip.Enabled = False
					Catch ex As Exception
					End Try
				Next 
				' For a line or curve, cut, copy, delete and release need exactly one child, paste
				' depends only on the clipboard, and the wizard is always on.
				If (.FigType = FigTypeConstants.FIG_LINE Or .FigType = FigTypeConstants.FIG_CURVE) Then
					MenuVertexFigure.Enabled = True
					bChild = (.ChildrenCount = 1)
					MenuVertexFigure_Cut.Enabled = bChild
					MenuVertexFigure_Copy.Enabled = bChild
					MenuVertexFigure_Paste.Enabled = clip
					MenuVertexFigure_Delete.Enabled = bChild
					MenuVertexFigure_Wizard.Enabled = True
					MenuVertexFigure_Release.Enabled = bChild
				ElseIf (.FigType = FigTypeConstants.FIG_FUNC1) Then 
					' For FUNC1 the single child's own child count decides, and release is never
					' offered.
					If (.ChildrenCount = 1) Then
						MenuVertexFigure.Enabled = True
						bChild = (.Children.Item(1).ChildrenCount = 1)
						MenuVertexFigure_Cut.Enabled = bChild
						MenuVertexFigure_Copy.Enabled = bChild
						MenuVertexFigure_Paste.Enabled = clip
						MenuVertexFigure_Delete.Enabled = bChild
						MenuVertexFigure_Wizard.Enabled = True
						MenuVertexFigure_Release.Enabled = False
					End If
				ElseIf (.FigType = FigTypeConstants.FIG_GROUP) Then 
					' A plain group (empty FundType) whose single child is a line or curve is
					' treated like that child.
					If (.FundType = "") Then
						If (.ChildrenCount = 1) Then
							ms = .Children.Item(1)
							If (ms.FigType = FigTypeConstants.FIG_LINE Or ms.FigType = FigTypeConstants.FIG_CURVE) Then
								MenuVertexFigure.Enabled = True
								bChild = (ms.ChildrenCount = 1)
								MenuVertexFigure_Cut.Enabled = bChild
								MenuVertexFigure_Copy.Enabled = bChild
								MenuVertexFigure_Paste.Enabled = clip
								MenuVertexFigure_Delete.Enabled = bChild
								MenuVertexFigure_Wizard.Enabled = True
								MenuVertexFigure_Release.Enabled = bChild
							End If
						End If
					End If
				End If
				' The string submenu opens when the fundamental figure has children or the
				' clipboard can be pasted.
				If (.FigType = FigTypeConstants.FIG_FUNDAMENTAL) Then
					bChild = (.ChildrenCount > 0)
					MenuStringFigure_Cut.Enabled = bChild
					MenuStringFigure_Copy.Enabled = bChild
					MenuStringFigure_Paste.Enabled = clip
					MenuStringFigure_Delete.Enabled = bChild
					MenuStringFigure.Enabled = (bChild Or clip)
				Else
					MenuStringFigure.Enabled = False
					For	Each tip In MenuStringFigure.DropDownItems
						Try
							tip.Enabled = False
						Catch ex As Exception
						End Try
					Next 
				End If
			End With
		Else
			MenuEchoClear.Enabled = False
			MenuVertexFigure.Enabled = False
			For	Each tip In MenuVertexFigure.DropDownItems
				Try
					tip.Enabled = False
				Catch ex As Exception
				End Try
			Next 
			MenuStringFigure.Enabled = False
			For	Each tip In MenuStringFigure.DropDownItems
				Try
					tip.Enabled = False
				Catch ex As Exception
				End Try
			Next 
		End If
		
		' Counts selected top-level objects but stops at 2, because only "one or more" and "more
		' than one" are tested. Five selected gives n = 2.
		b = MfCollection(MfPage).Count > 0
		If (b) Then
			For	Each ms In MfCollection(MfPage)
				If (ms.NoParent) Then
					If (ms.Selected) Then
						n = n + 1
						If (n > 1) Then Exit For
					End If
				End If
			Next 
		End If
		MenuSelectAll.Enabled = b
		MenuSelectReverse.Enabled = b
		MenuSelectPickup.Enabled = (n > 1)
		MenuSelectSameKind.Enabled = (n > 1)
		
		MenuCopyMetafile.Enabled = b
		MenuCopyMetafile_Objects.Enabled = (Not MfActive Is Nothing)
		MenuCopyBitmap.Enabled = b
		MenuCopyBitmap_Objects.Enabled = (Not MfActive Is Nothing)
		MenuFind.Enabled = b
		MenuFind_Find.Enabled = b
		MenuFind_FindNext.Enabled = b
		MenuFind_Replace.Enabled = b
		MenuDeleteOutliers.Enabled = b
		MenuDeleteDuplicated.Enabled = b
		' Paste is on whenever the clipboard qualifies, and otherwise only if the active object
		' reports CanPaste.
		If (clip) Then
			MenuPaste.Enabled = True
		Else
			If (MfActive Is Nothing) Then
				MenuPaste.Enabled = False
			Else
				MenuPaste.Enabled = MfActive.CanPaste()
			End If
		End If
		MenuPasteGuideline.Enabled = clip
		MenuPasteStyle.Enabled = (clip And (Not MfActive Is Nothing))
		MenuPasteMetafile.Enabled = ClipboardGetFormatEMF(Me)
		' Converting to a bitmap needs at least one selected top-level object.
		MenuConvertToBitmap.Enabled = (n >= 1)
		MenuUndo.Enabled = UndoCount > 0
		MenuRedo.Enabled = RedoCount > 0
	End Sub

	Private Sub MenuGraphics_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuGraphics.DropDownOpening
		' An error in any statement moves on to the next one. An item whose check raises therefore
		' keeps the state set before it.
		On Error Resume Next
		Dim bActive As Boolean
		Dim FundType As FigTypeConstants
		Dim n As Integer
		Dim ms As MfMake
		Dim clip As Boolean
		Dim b As Boolean
		
		' Same capped count of selected top-level objects as in the Edit menu.
		For	Each ms In MfCollection(MfPage)
			If (ms.NoParent And ms.Selected) Then
				n = n + 1
				If (n > 1) Then Exit For
			End If
		Next 
		
		bActive = Not MfActive Is Nothing
		MenuZOrder.Enabled = bActive
		If (bActive) Then
			' Reverse and position need two or more selected objects, or an active plain group
			' (empty FundType).
			MenuOrder_Reverse.Enabled = (n > 1 Or (MfActive.FigType = FigTypeConstants.FIG_GROUP And MfActive.FundType = ""))
		Else
			MenuOrder_Reverse.Enabled = False
		End If
		MenuOrder_Position.Enabled = MenuOrder_Reverse.Enabled
		
		'データペースト
		clip = My.Computer.Clipboard.ContainsText
		' Text on the clipboard must also be non-empty for data paste.
		If (clip = True) Then
			clip = (Len(My.Computer.Clipboard.GetText()) > 0)
		End If
		MenuData_Paste.Enabled = clip
		
		'幾何図形選択
		MenuFundamentalConvert.Enabled = False
		' Every data and geometry item starts disabled and is switched on only by the checks
		' below.
		MenuGAScale.Enabled = False
		MenuGALimitX.Enabled = False
		MenuGALimitY.Enabled = False
		
		'コンヴェルタ
		MenuConvert.Enabled = False
		MenuConnectedObject.Enabled = False
		MenuConvertToLine.Enabled = False
		MenuData_Mapping.Enabled = False
		MenuData_SwapXY.Enabled = False
		MenuData_ConvX.Enabled = False
		MenuData_ConvY.Enabled = False
		MenuData_Restore.Enabled = False
		MenuData_CopyParam.Enabled = False
		MenuData_CopyComment.Enabled = False
		MenuData_FuncY.Enabled = False
		MenuData_FuncRsq.Enabled = False
		MenuData_SetRange.Enabled = False
		MenuData_ConfInt.Enabled = False
		MenuData_Save.Enabled = False
		MenuData_Copy.Enabled = False
		MenuData_Worksheet.Enabled = False
		
		If (bActive) Then
			MenuConvert.Enabled = True
			' A group with exactly one child is judged by that child's type.
			FundType = MfActive.FigType
			If (FundType = FigTypeConstants.FIG_GROUP) Then
				If (MfActive.ChildrenCount = 1) Then
					FundType = MfActive.Children.Item(1).FigType
				End If
			End If
			If (FundType = FigTypeConstants.FIG_LINE Or FundType = FigTypeConstants.FIG_CURVE Or FundType = FigTypeConstants.FIG_FUNC1 Or FundType = FigTypeConstants.FIG_FUNC2) Then
				MenuConnectedObject.Enabled = MfActive.IsConnected
				MenuData_FuncRsq.Enabled = True
			End If
			
			If (FundType = FigTypeConstants.FIG_FUNC1) Then
				MenuData_ConfInt.Enabled = True
			End If
			
			MenuConvertToLine.Enabled = MfActive.CanConvertToLine
			
			MenuData_Mapping.Enabled = MfActive.CanMap()
			MenuData_SwapXY.Enabled = MfActive.IsGroupLine()
			MenuData_ConvX.Enabled = MenuData_SwapXY.Enabled
			MenuData_ConvY.Enabled = MenuData_SwapXY.Enabled
			
			MenuData_Save.Enabled = MfActive.CanSave
			MenuData_Copy.Enabled = MenuData_Save.Enabled
			MenuData_Worksheet.Enabled = MenuData_Save.Enabled
			
			' Each item is set only while it is still off, so a selected axis group or FUNC1/FUNC2
			' object turns it on and later objects cannot turn it off again.
			For	Each ms In MfCollection(MfPage)
				If ms.Selected Then
					If (ms.NoParent) Then
						With ms
							FundType = .FigType
							If (FundType = FigTypeConstants.FIG_GROUP) Then
								If (.FundType = "axis") Then
									If (Not MenuGAScale.Enabled) Then
										MenuGAScale.Enabled = True
										MenuGALimitX.Enabled = True
										MenuGALimitY.Enabled = True
									End If
								End If
								If (ms.ChildrenCount = 1) Then
									FundType = ms.Children.Item(1).FigType
								End If
							End If
							If (FundType = FigTypeConstants.FIG_FUNC1 Or FundType = FigTypeConstants.FIG_FUNC2) Then
								If (Not MenuData_Restore.Enabled) Then MenuData_Restore.Enabled = .CanRetrieveDataSource
								If (Not MenuData_CopyParam.Enabled) Then MenuData_CopyParam.Enabled = .CanCopyParam()
								If (Not MenuData_CopyComment.Enabled) Then MenuData_CopyComment.Enabled = Len(.CommentStr) > 0
								If (Not MenuData_SetRange.Enabled) Then MenuData_SetRange.Enabled = True
								If (Not MenuData_FuncY.Enabled) Then MenuData_FuncY.Enabled = True
							End If
						End With
					End If
				End If
			Next 
		End If
		
		' These items only need some object on the current page, selected or not.
		b = MfCollection(MfPage).Count > 0
		
		MenuSetStyles.Enabled = b
		MenuConvertColors.Enabled = b
		MenuPolyPolygon.Enabled = b
		MenuHilight.Enabled = b
		
		MenuFundamentalConvert.Enabled = b
		MenuGraphAxisConvert.Enabled = b
		
		MenuGroup.Enabled = bActive
		
		MenuLock.Enabled = bActive
		MenuFigHide.Enabled = b
		MenuFigInvisible.Enabled = bActive
	End Sub
	
	Private Sub MenuMove_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMove.DropDownOpening
		On Error Resume Next
		Dim bActive As Boolean
		Dim ms As MfMake
		Dim bCenter As Single
		Dim bHCenter As Boolean
		Dim cx As Single
		Dim bVCenter As Boolean
		Dim cy As Single
		Dim vCenter As Single
		
		' Canvas centre, for example width 800 gives cx = 400.
		cx = CanvasWidth / 2
		cy = CanvasHeight / 2
		
		'条件
		bActive = (Not MfActive Is Nothing)
		
		'キャンバス中心
		For Each ms In MfCollection(MfPage)
			' Exact comparison of each selected top-level, NoNext object's box centre with the
			' canvas centre: MinX2 100 and MaxX2 600 give 350, which differs from 400, so
			' horizontal centring is offered.
			If ms.Selected And ms.NoParent And ms.NoNext Then
				bCenter = (ms.MinX2 + ms.MaxX2) / 2
				vCenter = (ms.MinY2 + ms.MaxY2) / 2
				If (bCenter <> cx) Then bHCenter = True
				If (vCenter <> cy) Then bVCenter = True
			End If
		Next 
		MenuMoveCenter.Enabled = (bHCenter Or bVCenter)
		MenuMoveHorzCenter.Enabled = (bHCenter)
		MenuMoveVertCenter.Enabled = (bVCenter)
		
		'座標に注目
		MenuMoveOnCanvas.Enabled = bActive
		MenuMoveOnAxis.Enabled = bActive
		MenuMoveObjectToGuide.Enabled = bActive
		
		'切り取り・コピー・ペースト
		MenuCopyPosSize.Enabled = bActive
		MenuSwapPos.Enabled = bActive
		' Pasting position or size also needs non-empty text in MenuCopyPosSize.Tag.
		bActive = bActive And (Len(MenuCopyPosSize.Tag) > 0)
		MenuPastePosSize.Enabled = bActive
		MenuPastePos.Enabled = bActive
		MenuPasteSize.Enabled = bActive
	End Sub
	
	Private Sub PopupMenuGrid_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles PopupMenuGrid.Opening
		' Grid colours 0, 1 and 2 are the presets, and any negative value checks the user-colour
		' item.
		PopupMenuGrid_Dark.Image = CheckImage(nGridColor = 0)
		PopupMenuGrid_Normal.Image = CheckImage(nGridColor = 1)
		PopupMenuGrid_Light.Image = CheckImage(nGridColor = 2)
		PopupMenuGrid_UserColor.Image = CheckImage(nGridColor < 0)
		
		PopupMenuGrid_Invisible.Image = CheckImage(nGridShow = 0)
		PopupMenuGrid_Line.Image = CheckImage(nGridShow = 1)
		PopupMenuGrid_Point.Image = CheckImage(nGridShow = 2)
		
		' The 20 item compares against SM_CYVSCROLL, and the user-unit item is checked when the
		' size matches none of the five compared values.
		PopupMenuGrid_5.Image = CheckImage(nGridSize = 5)
		PopupMenuGrid_10.Image = CheckImage(nGridSize = 10)
		PopupMenuGrid_20.Image = CheckImage(nGridSize = SM_CYVSCROLL)
		PopupMenuGrid_40.Image = CheckImage(nGridSize = 40)
		PopupMenuGrid_50.Image = CheckImage(nGridSize = 50)
		PopupMenuGrid_UserUnit.Image = CheckImage(nGridSize <> 5 And nGridSize <> 10 And nGridSize <> SM_CYVSCROLL And nGridSize <> 40 And nGridSize <> 50)
	End Sub
	
	Private Sub PopupMenuGuide_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles PopupMenuGuide.Opening
		' Colour checks appear only while guides are shown. A colour equal to none of the compared
		' values leaves no colour checked, and a hidden guide checks only Invisible.
		If (pubGuideShow) Then
			PopupMenuGuide_Black.Image = CheckImage(pubGuideColor = 0)
			PopupMenuGuide_Red.Image = CheckImage(pubGuideColor = 255)
			PopupMenuGuide_Blue.Image = CheckImage(pubGuideColor = 16711680)
			PopupMenuGuide_Green.Image = CheckImage(pubGuideColor = 65280)
			PopupMenuGuide_Invisible.Image = Nothing
		Else
			PopupMenuGuide_Black.Image = Nothing
			PopupMenuGuide_Red.Image = Nothing
			PopupMenuGuide_Blue.Image = Nothing
			PopupMenuGuide_Green.Image = Nothing
			PopupMenuGuide_Invisible.Image = CheckImage(True)
		End If
		
		Dim bActive As Boolean
		bActive = (Not MfActive Is Nothing)
		' Guides from the active object or from intersections need an active object, while axis
		' guides need any object on the page.
		PopupMenuGuide_Active.Enabled = bActive
		PopupMenuGuide_Intersect.Enabled = bActive
		
		bActive = MfCollection(MfPage).Count > 0
		PopupMenuGuide_Axis.Enabled = bActive
	End Sub
	
	Private Sub PopupMenuZoom_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles PopupMenuZoom.Opening
		' nZoomBak is checked against the listed percentages, 0 checks Window and any negative
		' value checks All.
		PopupMenuZoom_10.Image = CheckImage(nZoomBak = 10)
		PopupMenuZoom_25.Image = CheckImage(nZoomBak = 25)
		PopupMenuZoom_50.Image = CheckImage(nZoomBak = 50)
		PopupMenuZoom_75.Image = CheckImage(nZoomBak = 75)
		PopupMenuZoom_100.Image = CheckImage(nZoomBak = 100)
		PopupMenuZoom_125.Image = CheckImage(nZoomBak = 125)
		PopupMenuZoom_150.Image = CheckImage(nZoomBak = 150)
		PopupMenuZoom_200.Image = CheckImage(nZoomBak = 200)
		PopupMenuZoom_300.Image = CheckImage(nZoomBak = 300)
		PopupMenuZoom_400.Image = CheckImage(nZoomBak = 400)
		PopupMenuZoom_500.Image = CheckImage(nZoomBak = 500)
		PopupMenuZoom_600.Image = CheckImage(nZoomBak = 600)
		PopupMenuZoom_800.Image = CheckImage(nZoomBak = 800)
		PopupMenuZoom_Window.Image = CheckImage(nZoomBak = 0)
		PopupMenuZoom_All.Image = CheckImage(nZoomBak < 0)
	End Sub
	
	Private Sub PopupMenuZoom_Window_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuZoom_Window.Click
		' Passes 0, the value that the Window check in the zoom popup compares against.
		DoMenuZoom(0)
	End Sub
End Class
