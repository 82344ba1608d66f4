' Commands that act on graph axis objects of the current page: scaling an axis's limits and ticks,
' setting X or Y limits from comma-separated input, checking that bar and distribution graphs
' agree with their axis, and scrolling the canvas so an object is visible. Menu handlers wrap Do
' routines in Try blocks, most bracketed by StartMenuF2 and EndMenu. Each editing routine gathers
' the selected top-level axis groups into an MfPageObj, prompts and validates, and calls SetUndo
' once before any change. It then rewrites each axis, calls UpdateGraphAxis and GraphAxisMapping
' with the old and new limits, and finally sets bEditFlag and redraws once.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Scans one page for bar or distribution graph groups whose BGMin and BGMax do not match the Y
	''' limits of the axis found by FindAxisY, and asks the user about each. Yes or Cancel ends the
	''' scan at once and is returned. Each No continues the scan and leaves No as the result. With
	''' no mismatch the function is never assigned and returns the default zero value.
	''' </summary>
	Private Function CheckGraphAxis(ByVal iPage As Integer) As MsgBoxResult
		Dim m As MfMake
		Dim m2 As MfMake
		Dim bDiff As Boolean
		
		' Resets every Operated flag so that only marks made during this scan suppress later
		' prompts.
		For	Each m In MfCollection(iPage)
			m.Operated = False
		Next m
		
		For	Each m In MfCollection(iPage)
			' Objects already marked Operated through GroupOperated below are skipped.
			If m.FigType = FigTypeConstants.FIG_GROUP And m.Operated = False Then
				If m.FundType = "bargraph" Or m.FundType = "bunpu" Then
					m2 = FindAxisY(m, iPage)
					If Not (m2 Is Nothing) Then
						bDiff = False
						' Each graph bound must equal one of the two axis limits, in either order,
						' since an axis may run high to low. Example: limits 0 and 100 with BGMin
						' 0 and BGMax 50 fails the second test and counts as a mismatch.
						If Eval(m.BGMin).Real <> Eval(m2.LimY1Str).Real And Eval(m.BGMin).Real <> Eval(m2.LimY2Str).Real Then
							bDiff = True
						ElseIf Eval(m.BGMax).Real <> Eval(m2.LimY1Str).Real And Eval(m.BGMax).Real <> Eval(m2.LimY2Str).Real Then 
							bDiff = True
						End If
						
						If bDiff = True Then
							' Message
							MfPage = iPage
							ClearSelection()
							SetMfActive(m.MfTopParent, False)
							EnsureVisible(m.MfTopParent)
							Redraw(False)
							
							' The shared message box gets custom button captions; CaptionRevert
							' restores them right after, before the form is used again.
							My.Forms.frmMsgBox.cmdYes.Text = "修正(&C)"
							My.Forms.frmMsgBox.cmdNo.Text = "無視(&I)"
							My.Forms.frmMsgBox.cmdCancel.Text = "すべて無視(&A)"
							CheckGraphAxis = GMsgBox("座標軸とグラフの軸が一致しません。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
							My.Forms.frmMsgBox.CaptionRevert()
							
							' Only No, meaning ignore this one, continues the loop.
							If CheckGraphAxis <> MsgBoxResult.No Then Exit Function
							
							' Passing the parent group with True to GroupOperated lets the
							' Operated test above skip objects that are marked this way.
							If m.HasParent() Then
								If m.MfParent.FigType = FigTypeConstants.FIG_GROUP Then
									GroupOperated(m.MfParent, True)
								End If
							End If
						End If
					End If
				End If
			End If
		Next m
	End Function
	
	''' <summary>
	''' Scrolls picHome in steps of 10 canvas units times ZoomCanvas until the object's bounds fall
	''' inside the view. Edges are handled in the order right, left, bottom, top, so for an object
	''' larger than the view the left and top edges win. Each loop also stops when the scroll
	''' position stops changing, or after 1000 steps.
	''' </summary>
	Private Sub EnsureVisible(ByVal m As MfMake)
		Dim n1, nSave As Long
		
		If bCanHScroll Then
			n1 = 0
			' Canvas coordinates are screen pixels divided by ZoomCanvas.
			Do While m.MaxX > (picCanvas.Left + picHome.ClientSize.Width) / ZoomCanvas
				With iHScroll
					' cbSize must hold the structure size before the Win32 scroll-info calls will
					' accept it.
					.cbSize = Len(iHScroll)
					.fMask = 22
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					nSave = .nPos
					.nPos = .nPos + CInt2(10 * ZoomCanvas)
					SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
					' The position is read back because SetScrollInfo clamps it to the scroll
					' range; an unchanged position means the bar is at its end.
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					' The canvas is moved opposite to the scroll position to show the scrolled
					' region.
					picCanvas.Left = -.nPos
					If nSave = .nPos Then Exit Do
				End With
				n1 = n1 + 1
				If n1 > 1000 Then Exit Do
			Loop 
			n1 = 0
			' The left edge of the view in canvas units is the scroll offset divided by the zoom.
			' Example: Left -200 at zoom 2 gives 100.
			Do While m.MinX < -picCanvas.Left / ZoomCanvas
				With iHScroll
					.cbSize = Len(iHScroll)
					.fMask = 22
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					nSave = .nPos
					.nPos = .nPos - CInt2(10 * ZoomCanvas)
					SetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll, 1)
					GetScrollInfo(picHomeHwnd, SB_HORZ, iHScroll)
					picCanvas.Left = -.nPos
					If nSave = .nPos Then Exit Do
				End With
				n1 = n1 + 1
				If n1 > 1000 Then Exit Do
			Loop 
		End If
		
		If bCanVScroll Then
			n1 = 0
			Do While m.MaxY > (picCanvas.Top + picHome.ClientSize.Height) / ZoomCanvas
				With iVScroll
					.cbSize = Len(iVScroll)
					.fMask = 22
					GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
					nSave = .nPos
					.nPos = .nPos + CInt2(10 * ZoomCanvas)
					SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
					GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
					picCanvas.Top = -.nPos
					If nSave = .nPos Then Exit Do
				End With
				n1 = n1 + 1
				If n1 > 1000 Then Exit Do
			Loop 
			n1 = 0
			Do While m.MinY < -picCanvas.Top / ZoomCanvas
				With iVScroll
					.cbSize = Len(iVScroll)
					.fMask = 22
					GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
					nSave = .nPos
					.nPos = .nPos - CInt2(10 * ZoomCanvas)
					SetScrollInfo(picHomeHwnd, SB_VERT, iVScroll, 1)
					GetScrollInfo(picHomeHwnd, SB_VERT, iVScroll)
					picCanvas.Top = -.nPos
					If nSave = .nPos Then Exit Do
				End With
				n1 = n1 + 1
				If n1 > 1000 Then Exit Do
			Loop 
		End If
	End Sub
	
	''' <summary>
	''' Any exception from the export is swallowed.
	''' </summary>
	Private Sub MenuUColorExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUColorExport.Click
		Try
			DoColorExport()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
	End Sub
	
	Private Sub MenuUColorImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUColorImport.Click
		Try
			DoColorImport()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
	End Sub
	
	''' <summary>
	''' StartMenuF2 and EndMenu bracket the command, and EndMenu runs even when DoGAScale throws.
	''' </summary>
	Private Sub MenuGAScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGAScale.Click
		StartMenuF2(sender, "")
		
		Try
			DoGAScale()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' Multiplies the limits of each selected top-level axis by an X and a Y factor. With a
	''' trailing ",T" it also scales the tick origin, tick and sub-tick intervals. Static AxisScale1
	''' keeps the last accepted input as the next default.
	''' </summary>
	Private Sub DoGAScale()
		Static AxisScale1 As String
		Static AxisScaleHistory As String
		Dim m As MfMake
		Dim pObj As New MfPageObj
		Dim AxisScale As String
		Dim bScaleT As Boolean
		Dim Scale_X, Scale_Y As Single
		Dim iPostfix As Integer
		Dim MsgResult1, MsgResult2, MsgResult3, MsgResult4, MsgResult5, MsgResult6 As MsgBoxResult
		Dim LimX1Str, LimX2Str As String
		Dim LimY1Str, LimY2Str As String
		Dim LogX, LogY As Boolean
		
		Dim LimX1StrNew, LimX2StrNew As String
		Dim LimY1StrNew, LimY2StrNew As String
		Dim LogXNew, LogYNew As Boolean
		
		For	Each m In MfCollection(MfPage)
			If m.Selected Then
				' Only axis groups with no parent are collected; axes nested in other groups are
				' left alone.
				If m.NoParent Then
					If m.FigType = FigTypeConstants.FIG_GROUP Then
						If m.FundType = "axis" Then
							pObj.Add(m, Nothing, Nothing, Nothing)
						End If
					End If
				End If
			End If
		Next m
		
		' A nonzero count is treated as True.
		If pObj.Count() Then
			My.Forms.frmInput.SetHtmlHelp("setgraphaxis")
			AxisScale = Narrow(GInputBox(Nothing, "座標軸のスケーリングを入力してください。"  & "<BR>" & "座標軸を2倍にスケーリングすると、グラフは1/2に縮小表示されます。" & "<BR>" & "座標軸を「1/3」にスケーリングすると、グラフは3倍に拡大表示されます。" & "<BR>" & "X軸とY軸のスケーリングを個別に指定するには、X軸とY軸のスケーリングをカンマで区切って入力してください。" & "<BR>" & "目盛り原点と間隔もスケーリングするときは、最後に「,T」を指定してください。" & "<BR>" & "「1,k,T」と入力すると、Y軸のみをk倍にスケーリングします。", "", AxisScale1, "2,T", AxisScaleHistory, True))
			If My.Forms.frmInput.ReturnCancel Then Exit Sub
			' A blank entry, like Cancel, leaves everything unchanged.
			If Len(Trim(AxisScale)) = 0 Then Exit Sub
			' 目盛りもスケーリング
			Dim st = UCase(Replace(AxisScale, " ", ""))
			' Example: "1/3,2,T" sets bScaleT and leaves "1/3,2", giving Scale_Y 2 and Scale_X
			' from Eval("1/3").
			If VB.Right(st, 2) = ",T" Then
				bScaleT = True
				st = VB.Left(st, Len(st) - 2)
			End If
			iPostfix = InStr(st, ",")
			If iPostfix = 0 Then
				Scale_X = Eval(st).Real
				Scale_Y = Scale_X
			Else
				Scale_Y = Eval(Mid(st, iPostfix + 1)).Real
				st = Trim(VB.Left(st, iPostfix - 1))
				' An input such as ",2" leaves nothing before the comma, so X keeps factor 1 and
				' only Y is scaled.
				If Len(st) = 0 Then
					Scale_X = 1
				Else
					Scale_X = Eval(st).Real
				End If
			End If
			' Zero or negative factors are rejected before undo is recorded or anything is
			' changed.
			If Scale_X <= 0 OrElse Scale_Y <= 0 Then
				GMsgBox("スケーリングに0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
				Exit Sub
			End If
			' The input is remembered only once it has passed validation.
			AxisScale1 = AxisScale
			
			SetUndo(Nothing)
			For	Each m In pObj
				With m
					' The old limits and log flags are captured for GraphAxisMapping before they
					' are overwritten.
					LimX1Str = .LimX1Str : LimX2Str = .LimX2Str : LogX = .LogX
					LimY1Str = .LimY1Str : LimY2Str = .LimY2Str : LogY = .LogY
					' New limits are the evaluated old limits times the factor, passed through
					' Single and stored back as text. Expressions therefore become plain numbers.
					' Example: limits "0" and "10" with factor 2 become "0" and "20". Log flags
					' are kept.
					LimX1StrNew = CStr(CSng(Scale_X * Eval(LimX1Str).Real))
					LimX2StrNew = CStr(CSng(Scale_X * Eval(LimX2Str).Real))
					LogXNew = LogX
					LimY1StrNew = CStr(CSng(Scale_Y * Eval(LimY1Str).Real))
					LimY2StrNew = CStr(CSng(Scale_Y * Eval(LimY2Str).Real))
					LogYNew = LogY
					.LimX1Str = LimX1StrNew : .LimY1Str = LimY1StrNew
					.LimX2Str = LimX2StrNew : .LimY2Str = LimY2StrNew
					'目盛りもスケーリングするとき
					If bScaleT Then
						' The tick data is taken into a local, changed through the setters, and
						' assigned back to GAXData; the changes are stored only by that
						' assignment.
						Dim axis = .GAXData
						Dim d As Single = Scale_X * Eval(GetGATickOrg(axis)).Real
						SetGATickOrg(axis, CStr(d))
						d = Scale_X * Eval(GetGATick(axis)).Real
						SetGATick(axis, CStr(d))
						d = Scale_X * Eval(GetGASubTick(axis)).Real
						SetGASubTick(axis, CStr(d))
						.GAXData = axis
						
						axis = .GAYData
						d = Scale_Y * Eval(GetGATickOrg(axis)).Real
						SetGATickOrg(axis, CStr(d))
						d = Scale_Y * Eval(GetGATick(axis)).Real
						SetGATick(axis, CStr(d))
						d = Scale_Y * Eval(GetGASubTick(axis)).Real
						SetGASubTick(axis, CStr(d))
						.GAYData = axis
					End If
				End With
				' The final argument 0 marks this mapping as a scaling; the limit commands pass 1
				' for X and 2 for Y.
				UpdateGraphAxis(m, True)
				GraphAxisMapping(m, MsgResult1, MsgResult2, MsgResult3, MsgResult4, MsgResult5, MsgResult6, LimX1Str, LimY1Str, LimX2Str, LimY2Str, LogX, LogY, LimX1StrNew, LimY1StrNew, LimX2StrNew, LimY2StrNew, LogXNew, LogYNew, True, 0)
			Next 
			bEditFlag = True
			Redraw(False)
		End If
	End Sub
	
	''' <summary>
	''' Returns 1 when the caller must abort: on error 1 after the notice, or on error 2 unless the
	''' user answers Yes. For 0 or any other code it returns the default 0.
	''' </summary>
	Private Function TickError(ByVal nTickErr As Integer) As Integer
		Select Case nTickErr
			Case 1
				GMsgBox("目盛り間隔に0以下の値は設定できません。" & "<BR>" & "最小値が最大値よりも大きい場合でも、目盛り間隔は正の値で指定してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
				TickError = 1
			Case 2
				If GMsgBox("指定された設定では目盛りの数が100を越えます。" & "<BR>" & "続行しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) <> MsgBoxResult.Yes Then
					TickError = 1
				End If
		End Select
	End Function
	
	Private Sub ShowAxisError1()
		GMsgBox("少なくとも軸の最小値と最大値を入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
	End Sub
	
	Private Sub ShowAxisError2()
		GMsgBox("軸の最小値と最大値を同じにすることはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
	End Sub
	
	''' <summary>
	''' Sets the X limits, and optionally the tick origin, tick and sub-tick intervals, of every
	''' selected top-level axis from one comma-separated entry. The default text comes from the
	''' active object if it is an axis group, otherwise from the first selected axis. Example:
	''' "0,10,0,2,1" gives min 0, max 10, origin 0, tick 2 and sub-tick 1.
	''' </summary>
	Private Sub DoGALimitX()
		Static AxisLimX1 As String
		Dim m As MfMake
		Dim pObj As New MfPageObj
		Dim sTemp, AxisOrg As String
		Dim c As Boolean
		Dim AxisEval() As String
		Dim nAxis, n As Integer
		Dim Axis() As Double
		Dim nTickErr As Integer
		Dim MsgResult1, MsgResult2, MsgResult3, MsgResult4, MsgResult5, MsgResult6 As MsgBoxResult
		Dim LimX1Str, LimX2Str As String
		Dim LimY1Str, LimY2Str As String
		Dim LogX, LogY As Boolean
		
		Dim LimX1StrNew, LimX2StrNew As String
		Dim LimY1StrNew, LimY2StrNew As String
		Dim LogXNew, LogYNew As Boolean
		
		If MfActive Is Nothing = False Then
			With MfActive
				If .FigType = FigTypeConstants.FIG_GROUP Then
					If .FundType = "axis" Then
						AxisOrg = .LimX1Str & "," & .LimX2Str
					End If
				End If
			End With
		End If
		
		For	Each m In MfCollection(MfPage)
			If m.Selected Then
				If m.NoParent Then
					If m.FigType = FigTypeConstants.FIG_GROUP Then
						If m.FundType = "axis" Then
							If Len(AxisOrg) = 0 Then
								AxisOrg = m.LimX1Str & "," & m.LimX2Str
							Else
								' c records that the selected axes currently differ, which adds a
								' red warning that all of them will be set alike.
								If AxisOrg <> (m.LimX1Str & "," & m.LimX2Str) Then c = True
							End If
							pObj.Add(m, Nothing, Nothing, Nothing)
						End If
					End If
				End If
			End If
		Next m
		
		If pObj.Count() Then
			sTemp = "X軸の最小値、最大値をカンマで区切って入力してください。" & "<BR>" & "最小値、最大値に続けて、目盛り原点、目盛り間隔、補助目盛り間隔を設定することができます。"
			If c Then
				sTemp = sTemp & "<BR 2>" & "<Red>" & "実行後には、選択された座標軸のX軸の最小値と最大値はすべて同じになります。"
			End If
			My.Forms.frmInput.SetHtmlHelp("setgraphaxis")
			AxisOrg = Narrow(GInputBox(Nothing, sTemp, "", AxisOrg, "", AxisLimX1, True))
			If My.Forms.frmInput.ReturnCancel Then Exit Sub
			If Len(Trim(AxisOrg)) = 0 Then Exit Sub
			AxisEval = Split(AxisOrg, ",")
			' UBound is the field count minus one, so at least two fields are required.
			nAxis = UBound(AxisEval)
			If nAxis < 1 Then
				ShowAxisError1()
				Exit Sub
			End If
			ReDim Axis(nAxis)
			For n = 0 To nAxis
				AxisEval(n) = Trim(AxisEval(n))
				Axis(n) = Eval(AxisEval(n)).Real
			Next 
			If Axis(0) = Axis(1) Then
				ShowAxisError2()
				Exit Sub
			End If
			' A tick that yields 100 or more intervals needs confirmation. Example: "0,10,,0.1"
			' gives 10/0.1 = 100, which is error code 2.
			If nAxis >= 3 Then
				If Len(AxisEval(3)) > 0 Then
					If Axis(3) <= 0# Then
						nTickErr = 1
					ElseIf Math.Abs(Axis(0) - Axis(1)) / Axis(3) >= 100# Then 
						nTickErr = 2
					End If
				End If
			End If
			' The sub-tick check runs after the tick check, so when it finds a problem its code
			' replaces the tick's.
			If nAxis >= 4 Then
				If Len(AxisEval(4)) > 0 Then
					If Axis(4) <= 0# Then
						nTickErr = 1
					ElseIf Math.Abs(Axis(0) - Axis(1)) / Axis(4) >= 100# Then 
						nTickErr = 2
					End If
				End If
			End If
			If TickError(nTickErr) = 1 Then Exit Sub
			
			SetUndo(Nothing)
			For	Each m In pObj
				With m
					LimX1Str = .LimX1Str : LimX2Str = .LimX2Str : LogX = .LogX
					LimY1Str = .LimY1Str : LimY2Str = .LimY2Str : LogY = .LogY
					' The new values start as copies of the old, so the Y side passes through
					' GraphAxisMapping unchanged.
					LimX1StrNew = LimX1Str : LimX2StrNew = LimX2Str : LogXNew = LogX
					LimY1StrNew = LimY1Str : LimY2StrNew = LimY2Str : LogYNew = LogY
					If nAxis >= 0 Then
						' An empty field keeps the axis's existing value. Example: ",20" keeps the
						' minimum and sets only the maximum.
						If Len(AxisEval(0)) > 0 Then LimX1StrNew = AxisEval(0)
						.LimX1Str = LimX1StrNew
					End If
					If nAxis >= 1 Then
						If Len(AxisEval(1)) > 0 Then LimX2StrNew = AxisEval(1)
						.LimX2Str = LimX2StrNew
					End If
					' Tick settings are edited on a local copy and assigned back to GAXData below.
					Dim AxisData = .GAXData
					If nAxis >= 2 Then
						If Len(AxisEval(2)) > 0 Then
							SetGATickOrg(AxisData, AxisEval(2))
						End If
					End If
					If nAxis >= 3 Then
						If Len(AxisEval(3)) > 0 Then
							SetGATick(AxisData, AxisEval(3))
						End If
					End If
					If nAxis >= 4 Then
						If Len(AxisEval(4)) > 0 Then
							SetGASubTick(AxisData, AxisEval(4))
						End If
					End If
					.GAXData = AxisData
				End With
				UpdateGraphAxis(m, True)
				' Mode 1 tells GraphAxisMapping that only the X limits were changed.
				GraphAxisMapping(m, MsgResult1, MsgResult2, MsgResult3, MsgResult4, MsgResult5, MsgResult6, LimX1Str, LimY1Str, LimX2Str, LimY2Str, LogX, LogY, LimX1StrNew, LimY1StrNew, LimX2StrNew, LimY2StrNew, LogXNew, LogYNew, True, 1)
			Next 
			bEditFlag = True
			Redraw(False)
		End If
	End Sub
	
	''' <summary>
	''' Same steps as the X-limit command, applied to the Y limits and to GAYData, with its own
	''' static default.
	''' </summary>
	Private Sub DoGALimitY()
		Static AxisLimY1 As String
		Dim m As MfMake
		Dim pObj As New MfPageObj
		Dim sTemp, AxisOrg As String
		Dim c As Boolean
		Dim AxisEval() As String
		Dim nAxis, n As Integer
		Dim Axis() As Double
		Dim nTickErr As Integer
		Dim MsgResult1, MsgResult2, MsgResult3, MsgResult4, MsgResult5, MsgResult6 As MsgBoxResult
		Dim LimX1Str, LimX2Str As String
		Dim LimY1Str, LimY2Str As String
		Dim LogX, LogY As Boolean
		
		Dim LimX1StrNew, LimX2StrNew As String
		Dim LimY1StrNew, LimY2StrNew As String
		Dim LogXNew, LogYNew As Boolean
		
		If MfActive Is Nothing = False Then
			With MfActive
				If .FigType = FigTypeConstants.FIG_GROUP Then
					If .FundType = "axis" Then
						AxisOrg = .LimY1Str & "," & .LimY2Str
					End If
				End If
			End With
		End If
		
		For	Each m In MfCollection(MfPage)
			If m.Selected Then
				If m.NoParent Then
					If m.FigType = FigTypeConstants.FIG_GROUP Then
						If m.FundType = "axis" Then
							If Len(AxisOrg) = 0 Then
								AxisOrg = m.LimY1Str & "," & m.LimY2Str
							Else
								' Selected axes with differing Y limits trigger the warning that
								' all will be set alike.
								If AxisOrg <> (m.LimY1Str & "," & m.LimY2Str) Then c = True
							End If
							pObj.Add(m, Nothing, Nothing, Nothing)
						End If
					End If
				End If
			End If
		Next m
		
		If pObj.Count() Then
			sTemp = "Y軸の最小値、最大値をカンマで区切って入力してください。" & "<BR>" & "最小値、最大値に続けて、目盛り原点、目盛り間隔、補助目盛り間隔を設定することができます。"
			If c Then
				sTemp = sTemp & "<BR 2>" & "<Red>" & "実行後には、選択された座標軸のY軸の最小値と最大値はすべて同じになります。"
			End If
			My.Forms.frmInput.SetHtmlHelp("setgraphaxis")
			AxisOrg = Narrow(GInputBox(Nothing, sTemp, "", AxisOrg, "", AxisLimY1, True))
			If My.Forms.frmInput.ReturnCancel Then Exit Sub
			If Len(Trim(AxisOrg)) = 0 Then Exit Sub
			AxisEval = Split(AxisOrg, ",")
			nAxis = UBound(AxisEval)
			If nAxis < 1 Then
				ShowAxisError1()
				Exit Sub
			End If
			ReDim Axis(nAxis)
			For n = 0 To nAxis
				AxisEval(n) = Trim(AxisEval(n))
				Axis(n) = Eval(AxisEval(n)).Real
			Next 
			If Axis(0) = Axis(1) Then
				ShowAxisError2()
				Exit Sub
			End If
			If nAxis >= 3 Then
				If Len(AxisEval(3)) > 0 Then
					If Axis(3) <= 0# Then
						nTickErr = 1
					ElseIf Math.Abs(Axis(0) - Axis(1)) / Axis(3) >= 100# Then 
						nTickErr = 2
					End If
				End If
			End If
			If nAxis >= 4 Then
				If Len(AxisEval(4)) > 0 Then
					If Axis(4) <= 0# Then
						nTickErr = 1
					ElseIf Math.Abs(Axis(0) - Axis(1)) / Axis(4) >= 100# Then 
						nTickErr = 2
					End If
				End If
			End If
			If TickError(nTickErr) = 1 Then Exit Sub
			
			SetUndo(Nothing)
			For	Each m In pObj
				With m
					LimX1Str = .LimX1Str : LimX2Str = .LimX2Str : LogX = .LogX
					LimY1Str = .LimY1Str : LimY2Str = .LimY2Str : LogY = .LogY
					' The X side is copied unchanged so that only the Y limits differ in the
					' mapping call.
					LimX1StrNew = LimX1Str : LimX2StrNew = LimX2Str : LogXNew = LogX
					LimY1StrNew = LimY1Str : LimY2StrNew = LimY2Str : LogYNew = LogY
					If nAxis >= 0 Then
						If Len(AxisEval(0)) > 0 Then LimY1StrNew = AxisEval(0)
						.LimY1Str = LimY1StrNew
					End If
					If nAxis >= 1 Then
						If Len(AxisEval(1)) > 0 Then LimY2StrNew = AxisEval(1)
						.LimY2Str = LimY2StrNew
					End If
					' Tick settings go through a local copy of GAYData that is assigned back after
					' editing.
					Dim AxisData = .GAYData
					If nAxis >= 2 Then
						If Len(AxisEval(2)) > 0 Then
							SetGATickOrg(AxisData, AxisEval(2))
						End If
					End If
					If nAxis >= 3 Then
						If Len(AxisEval(3)) > 0 Then
							SetGATick(AxisData, AxisEval(3))
						End If
					End If
					If nAxis >= 4 Then
						If Len(AxisEval(4)) > 0 Then
							SetGASubTick(AxisData, AxisEval(4))
						End If
					End If
					.GAYData = AxisData
				End With
				UpdateGraphAxis(m, True)
				' Mode 2 tells GraphAxisMapping that only the Y limits were changed.
				GraphAxisMapping(m, MsgResult1, MsgResult2, MsgResult3, MsgResult4, MsgResult5, MsgResult6, LimX1Str, LimY1Str, LimX2Str, LimY2Str, LogX, LogY, LimX1StrNew, LimY1StrNew, LimX2StrNew, LimY2StrNew, LogXNew, LogYNew, True, 2)
			Next 
			bEditFlag = True
			Redraw(False)
		End If
	End Sub
	
	''' <summary>
	''' Exceptions from DoGALimitX are swallowed, and EndMenu still runs.
	''' </summary>
	Private Sub MenuGALimitX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGALimitX.Click
		StartMenuF2(sender, "")
		
		Try
			DoGALimitX()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
		EndMenu()
	End Sub
	
	Private Sub MenuGALimitY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGALimitY.Click
		StartMenuF2(sender, "")
		
		Try
			DoGALimitY()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
		EndMenu()
	End Sub
	
	Private Sub MenuCombineFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCombineFiles.Click
		' Sets the title used by dialogs shown during the combine. Exceptions are swallowed and
		' EndMenu runs afterwards.
		pubDialogTitle = "ファイルの合成"
		
		Try
			DoCombineFiles()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
		EndMenu()
	End Sub
	
	''' <summary>
	''' Each guide popup item passes its own fixed code to MoveGuideOnActiveObject.
	''' </summary>
	Private Sub PopupMenuGuideActive_StartEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_StartEnd.Click
		MoveGuideOnActiveObject(10)
	End Sub
	
	Private Sub PopupMenuGuideActive_UR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_UR.Click
		MoveGuideOnActiveObject(7)
	End Sub
	
	Private Sub PopupMenuGuideActive_LL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_LL.Click
		MoveGuideOnActiveObject(8)
	End Sub
	
	''' <summary>
	''' Applies setting n to every distribution graph group on the current page, selected or not,
	''' and rebuilds each one. One SetUndo covers all the changes.
	''' </summary>
	Public Sub DoQTL(ByVal n As Integer)
		Dim m As MfMake
		
		SetUndo(Nothing)
		For	Each m In MfCollection(MfPage)
			If m.FigType = FigTypeConstants.FIG_GROUP Then
				If m.FundType = "bunpu" Then
					m.SetBunpuQTL(n)
					UpdateBunpuGraph(m, False, 0, 0)
				End If
			End If
		Next m
		bEditFlag = True
		Redraw(False)
	End Sub
	
	Private Sub MenuGroupFrameSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuGroupFrameSet.Click
		Try
			DoGroupFrameSet()
		Catch excp As System.Exception
			'** ErrorHandler **
		End Try
	End Sub
End Class
