' Menu, popup-menu and canvas helpers for the main form: pasting lines from the clipboard,
' narrowing a selection to one kind of figure, launching a second window, and editing the vertex
' picked on the canvas. Most menu handlers share one pattern: they set pubDialogTitle from the
' clicked item, run the command inside a Try that discards exceptions, then call EndMenu.
' DoMovePoint works on the vertex numbered by nPointIndex and, for every action, clears
' nPointIndex and bPointFlag afterwards. ShowAlignment and ShowAlignment2 paint alignment guides
' straight onto picCanvas from the page's top-level figures.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms.Cursors
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Mirrors the Checked state of btnCtrlLock and is updated only by its Click handler.
	''' </summary>
	Dim bCtrlLock As Boolean

	''' <summary>
	''' With Shift held, DoMenuLineReadSub(0) runs without checking the clipboard. Otherwise it
	''' needs clipboard text of at least one character and runs mode 1; if there is none, it
	''' switches to the pointer tool and tells the user.
	''' </summary>
	Private Sub DoPasteLine(ByVal bShiftMasked As Boolean)
		Dim bText As Boolean
		If bShiftMasked Then
			DoMenuLineReadSub(0)
		Else
			If Clipboard.ContainsText Then
				If VB.Len(Clipboard.GetText) > 0 Then
					bText = True
				End If
			End If
			If bText Then
				DoMenuLineReadSub(1)
			Else
				FigTypeTask(FigTypeConstants.FIG_POINTER)
				GMsgBox("クリップボードにテキストデータがありません。", MsgBoxStyle.Information, "", Nothing, 0)
			End If
		End If
	End Sub

	Private Sub DoMenuSelectSameKind()
		Dim MTarget As MfMake
		If MfActive Is Nothing Then Return
		' Stops unless AnySelection2 reports 2. After that, selected top-level figures that differ
		' from MfActive in FigType or FundType are deselected.
		If AnySelection2() <> 2 Then
			Return
		End If
		For Each MTarget In MfCollection(MfPage)
			If MTarget.NoParent And MTarget.Selected Then
				If MTarget.FigType <> MfActive.FigType Or MTarget.FundType <> MfActive.FundType Then
					MTarget.Selected = False
				End If
			End If
		Next MTarget
		Redraw(False)
	End Sub

	Private Sub OpenNewComposer()
		If GMsgBox("新しくメタファイルコンポーザを起動します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
			Try
				' Starts the same executable with MOVE_POSITION and coordinates 30 units right of
				' and below this form. Any launch failure is discarded.
				Shell("""" & Application.ExecutablePath & """ MOVE_POSITION " & Me.Left + 30 & " " & Me.Top + 30, AppWinStyle.NormalFocus, False, -1)
			Catch ex As Exception
			End Try
		End If
	End Sub

	Private Sub SetDialogTitle(ByVal sender As Object)
		pubDialogTitle = GetMenuName(sender)
	End Sub

	Private Sub MenuMoveToGude_Sub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveToGuide_1.Click, MenuMoveToGuide_2.Click, MenuMoveToGuide_3.Click, MenuMoveToGuide_4.Click, MenuMoveToGuide_5.Click, MenuMoveToGuide_6.Click, MenuMoveToGuide_7.Click, MenuMoveToGuide_8.Click, MenuMoveToGuide_9.Click
		Dim n As Integer
		SetDialogTitle(sender)
		Try
			' The command number comes from the last character of the item's name. For example,
			' MenuMoveToGuide_3 gives 3, so DoMenuMoveObject receives 13. Renaming these items
			' changes which command runs.
			n = CInt2(Val(VB.Right(CType(sender, System.Windows.Forms.ToolStripMenuItem).Name, 1)))
			DoMenuMoveObject(10 + n)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	Private Sub MenuMoveToGuide_NextVertex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveToGuide_NextVertex.Click
		SetDialogTitle(sender)
		Try
			DoMenuMoveObject(3)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	Private Sub MenuMoveToGuide_PrevVertex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveToGuide_PrevVertex.Click
		SetDialogTitle(sender)
		Try
			DoMenuMoveObject(4)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

	Private Sub btnCtrlLock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCtrlLock.Click
		bCtrlLock = btnCtrlLock.Checked
	End Sub

	Private Function CancelOpening() As Boolean
		Dim x As Cursor
		' Saves the wait cursor so it can be put back if the user chooses to continue loading.
		x = Cursor.Current
		Me.Cursor = Cursors.Default
		' Returns True only on Yes, and also clears bEditFlag then. On No the function keeps its
		' default False and the saved cursor returns.
		If GMsgBox("ファイルの読み込みをキャンセルしますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Yes Then
			bEditFlag = False
			CancelOpening = True
		Else
			Me.Cursor = x
		End If
	End Function


	Private Sub MenuSelectSameKind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSelectSameKind.Click
		SetDialogTitle(eventSender)
		Try
			DoMenuSelectSameKind()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub


	''' <summary>
	''' Draws a guide line for each edge of an unselected top-level figure lying within 2 units of
	''' the pointer's x (vertical edges) or y (horizontal edges). Figures whose FundType is
	''' "rectarea" are skipped.
	''' </summary>
	Private Sub ShowAlignment(ByVal x As Single, ByVal y As Single)
		Dim CanvasGrid As Single
		Dim X1, X2, Y1, Y2 As Single
		Dim TargetX1, TargetY1, TargetX2, TargetY2 As Single
		Dim MTarget As MfMake
		Dim g As System.Drawing.Graphics
		Dim p As System.Drawing.Pen

		If bPlaceAlign = False Then Return
		' The grid step is scaled by 100 so that edges can be tested as whole hundredths. A step
		' below 1 is clamped to 1 to keep Mod from dividing by zero.
		CanvasGrid = 100 * nGridSize
		If CanvasGrid < 1 Then CanvasGrid = 1

		' With no active figure, the reference box spans the drag origin MoveX,MoveY and the
		' pointer, ordered so that the 1 values are the smaller ones. Otherwise the active
		' figure's bounds are used.
		If MfActive Is Nothing Then
			If x <= MoveX Then
				TargetX1 = x
				TargetX2 = MoveX
			Else
				TargetX1 = MoveX
				TargetX2 = x
			End If
			If y <= MoveY Then
				TargetY1 = y
				TargetY2 = MoveY
			Else
				TargetY1 = MoveY
				TargetY2 = y
			End If
		Else
			With MfActive
				TargetX1 = .MinX : TargetY1 = .MinY
				TargetX2 = .MaxX : TargetY2 = .MaxY
			End With
		End If

		g = picCanvas.CreateGraphics
		p = New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(pubGuideColor))
		For Each MTarget In MfCollection(MfPage)
			With MTarget
				If .NoParent And .Selected = False Then
					If .FundType <> "rectarea" Then
						' With grid alignment on, only edges on the grid qualify. For example,
						' nGridSize 0.5 gives 50, and MinX 2.5 gives Int(250) Mod 50 = 0, so it
						' qualifies, while MinX 2.3 leaves 30 and is skipped.
						If bGridAlign = False Or VB.Int(100 * .MinX) Mod CanvasGrid = 0 Then
							If Math.Abs(.MinX - x) < 2 Then
								X1 = .MinX
								' The vertical guide runs from the top of whichever box is higher
								' to the bottom of whichever is lower, so it spans both figures.
								Y1 = TargetY1
								If .MinY < Y1 Then Y1 = .MinY
								Y2 = TargetY2
								If .MaxY > Y2 Then Y2 = .MaxY
								' Canvas units are multiplied by ZoomCanvas to get pixel
								' positions.
								g.DrawLine(p, ZoomCanvas * X1, ZoomCanvas * Y1, ZoomCanvas * X1, ZoomCanvas * Y2)
							End If
						End If
						If bGridAlign = False Or VB.Int(100 * .MaxX) Mod CanvasGrid = 0 Then
							If Math.Abs(.MaxX - x) < 2 Then
								X1 = .MaxX
								Y1 = TargetY1
								If .MinY < Y1 Then Y1 = .MinY
								Y2 = TargetY2
								If .MaxY > Y2 Then Y2 = .MaxY
								g.DrawLine(p, ZoomCanvas * X1, ZoomCanvas * Y1, ZoomCanvas * X1, ZoomCanvas * Y2)
							End If
						End If
						If bGridAlign = False Or VB.Int(100 * .MinY) Mod CanvasGrid = 0 Then
							If Math.Abs(.MinY - y) < 2 Then
								Y1 = .MinY
								X1 = TargetX1
								If .MinX < X1 Then X1 = .MinX
								X2 = TargetX2
								If .MaxX > X2 Then X2 = .MaxX
								g.DrawLine(p, ZoomCanvas * X1, ZoomCanvas * Y1, ZoomCanvas * X2, ZoomCanvas * Y1)
							End If
						End If
						If bGridAlign = False Or VB.Int(100 * .MaxY) Mod CanvasGrid = 0 Then
							If Math.Abs(.MaxY - y) < 2 Then
								Y1 = .MaxY
								X1 = TargetX1
								If .MinX < X1 Then X1 = .MinX
								X2 = TargetX2
								If .MaxX > X2 Then X2 = .MaxX
								g.DrawLine(p, ZoomCanvas * X1, ZoomCanvas * Y1, ZoomCanvas * X2, ZoomCanvas * Y1)
							End If
						End If
					End If
				End If
			End With
		Next MTarget
		p.Dispose()
		g.Dispose()
	End Sub

	''' <summary>
	''' Shows guides for the active figure shifted by kx,ky. It compares the shifted box's left,
	''' right and centre x and top, bottom and centre y with each other figure's, within 2 units.
	''' </summary>
	Private Sub ShowAlignment2(ByVal kx As Single, ByVal ky As Single)
		Dim CanvasGrid As Single
		Dim X1, Y1, X2, Y2, X3, Y3 As Single
		Dim LineX1, LineY1, LineX2, LineY2 As Single
		Dim MTarget As MfMake
		Dim g As System.Drawing.Graphics
		Dim p As System.Drawing.Pen

		If bPlaceAlign = False Then Return
		If (MfActive Is Nothing) Then Return

		CanvasGrid = 100 * nGridSize
		If CanvasGrid < 1 Then CanvasGrid = 1

		With MfActive
			' These are the proposed bounds and centre after the offset, not the figure's stored
			' position.
			X1 = .MinX() + kx : Y1 = .MinY() + ky
			X2 = .MaxX() + kx : Y2 = .MaxY() + ky
			X3 = .CenterX() + kx : Y3 = .CenterY() + ky
		End With

		g = picCanvas.CreateGraphics()
		p = New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(pubGuideColor))
		For Each MTarget In MfCollection(MfPage)
			With MTarget
				' MfActive is also tested against its own unshifted bounds, and "rectarea" is
				' allowed for it, so a guide appears where it came from.
				If (.NoParent And .Selected = False) Or MTarget Is MfActive Then
					If .FundType <> "rectarea" Or MTarget Is MfActive Then
						' A figure is skipped when all four of its edges are within 2 units of the
						' shifted box. This is what stops the active figure from matching itself
						' before it has really moved.
						If (Math.Abs(X1 - .MinX()) >= 2 Or Math.Abs(Y1 - .MinY()) >= 2 Or Math.Abs(X2 - .MaxX()) >= 2 Or Math.Abs(Y2 - .MaxY()) >= 2) Then
							If bGridAlign = False Or VB.Int(100 * .MinX()) Mod CanvasGrid = 0 Then
								If Math.Abs(.MinX() - X1) < 2 Then
									'座標点の位置は移動していることが確定している。左辺同士を揃える。
									LineX1 = MTarget.MinX()
									LineY1 = Y1
									If .MinY < LineY1 Then LineY1 = .MinY
									LineY2 = Y2
									If .MaxY > LineY2 Then LineY2 = .MaxY
									g.DrawLine(p, ZoomCanvas * LineX1, ZoomCanvas * LineY1, ZoomCanvas * LineX1, ZoomCanvas * LineY2)
								End If
							End If
							If Math.Abs(.MaxX() - X2) < 2 Then
								' The right-edge test checks the grid at the left edge the active
								' figure would have if the right edges met. For example, MinX 10,
								' MaxX 30 and a target MaxX of 52.5 give 32.5, and 3250 Mod 50 =
								' 0. Unlike the left-edge test, this one does not check
								' bGridAlign.
								If VB.Int(100 * (MfActive.MinX - MfActive.MaxX + .MaxX())) Mod CanvasGrid = 0 Then
									'座標点の位置は移動していることが確定している。右辺同士を揃える。
									LineX1 = .MaxX()
									LineY1 = Y1
									If .MinY < LineY1 Then LineY1 = .MinY
									LineY2 = Y2
									If .MaxY > LineY2 Then LineY2 = .MaxY
									g.DrawLine(p, ZoomCanvas * LineX1, ZoomCanvas * LineY1, ZoomCanvas * LineX1, ZoomCanvas * LineY2)
								End If
							End If
							If Math.Abs(.CenterX() - X3) < 2 Then
								If VB.Int(100 * (MfActive.MinX() - MfActive.CenterX() + .CenterX())) Mod CanvasGrid = 0 Then
									' A centre guide is drawn only when the widths differ. Equal
									' widths would give the same result as edge alignment.
									If MfActive.SizeX <> .SizeX Then
										'座標点の位置は移動していることが確定している。左辺と右辺を揃える。
										LineX1 = .CenterX()
										LineY1 = Y1
										If .MinY < LineY1 Then LineY1 = .MinY
										LineY2 = Y2
										If .MaxY > LineY2 Then LineY2 = .MaxY
										g.DrawLine(p, ZoomCanvas * LineX1, ZoomCanvas * LineY1, ZoomCanvas * LineX1, ZoomCanvas * LineY2)
									End If
								End If
							End If
							If bGridAlign = False Or VB.Int(100 * .MinY()) Mod CanvasGrid = 0 Then
								If Math.Abs(.MinY() - Y1) < 2 Then
									'座標点の位置は移動していることが確定している。上辺同士を揃える。
									LineY1 = MTarget.MinY()
									LineX1 = X1
									If .MinX < LineX1 Then LineX1 = .MinX
									LineX2 = X2
									If .MaxX > LineX2 Then LineX2 = .MaxX
									g.DrawLine(p, ZoomCanvas * LineX1, ZoomCanvas * LineY1, ZoomCanvas * LineX2, ZoomCanvas * LineY1)
								End If
							End If
							If Math.Abs(.MaxY() - Y2) < 2 Then
								If VB.Int(100 * (MfActive.MinY - MfActive.MaxY + .MaxY())) Mod CanvasGrid = 0 Then
									'座標点の位置は移動していることが確定している。下辺同士を揃える。
									LineY1 = .MaxY()
									LineX1 = X1
									If .MinX < LineX1 Then LineX1 = .MinX
									LineX2 = X2
									If .MaxX > LineX2 Then LineX2 = .MaxX
									g.DrawLine(p, ZoomCanvas * LineX1, ZoomCanvas * LineY1, ZoomCanvas * LineX2, ZoomCanvas * LineY1)
								End If
							End If
							If Math.Abs(.CenterY() - Y3) < 2 Then
								' Same vertical counterpart of the centre test: it checks the grid
								' at the resulting top edge and draws only when the heights
								' differ.
								If VB.Int(100 * (MfActive.MinY() - MfActive.CenterY() + .CenterY())) Mod CanvasGrid = 0 Then
									If MfActive.SizeY <> .SizeY Then
										'座標点の位置は移動していることが確定している。上辺と下辺を揃える。
										LineY1 = .CenterY()
										LineX1 = X1
										If .MinX < LineX1 Then LineX1 = .MinX
										LineX2 = X2
										If .MaxX > LineX2 Then LineX2 = .MaxX
										g.DrawLine(p, ZoomCanvas * LineX1, ZoomCanvas * LineY1, ZoomCanvas * LineX2, ZoomCanvas * LineY1)
									End If
								End If
							End If
						End If
					End If
				End If
			End With
		Next MTarget
		p.Dispose()
		g.Dispose()
	End Sub

	''' <summary>
	''' Converts the canvas point my_x,my_y into values on the axis figure mAxis. With an empty
	''' msgtitle, the values are written back into my_x,my_y and True is returned. Otherwise an
	''' input box shows them, and the typed values are converted back into canvas coordinates.
	''' </summary>
	Function GetCoordinate(ByVal mAxis As MfMake, ByRef my_x As Single, ByRef my_y As Single, ByVal msgtitle As String, ByVal msg1 As String) As Boolean
		Dim xx1, yy1, xx2, yy2 As Single
		Dim LogX, LogY As Boolean
		Dim x1, y1, x2, y2, va, vx As Single
		Dim CoordStr, strx1, stry1 As String
		Dim minusflag As Integer
		Dim Swapped As Boolean
		With mAxis
			' va holds the axis angle here. It is reused later for the Y value and then for parsed
			' input.
			va = LimitAngle(.FontEscapement)
			' At 90 or 270 degrees, horizontal canvas position follows the axis's Y limits and log
			' flag, and vertical position follows its X ones.
			If va = 90 Or va = 270 Then
				Swapped = True
				x1 = .DataX(2)
				x2 = .DataX(0)
				' For "axis" figures, point 0 matches the low Y limit. For other kinds, the point
				' order is reversed.
				If .FundType = "axis" Then
					y1 = .DataY(2)
					y2 = .DataY(0)
				Else
					y1 = .DataY(0)
					y2 = .DataY(2)
				End If
				xx1 = Eval(.LimY1Str).Real
				xx2 = Eval(.LimY2Str).Real
				yy1 = Eval(.LimX1Str).Real
				yy2 = Eval(.LimX2Str).Real
				LogX = .LogY
				LogY = .LogX
			Else
				x1 = .DataX(0)
				x2 = .DataX(2)
				If .FundType = "axis" Then
					y1 = .DataY(0)
					y2 = .DataY(2)
				Else
					y1 = .DataY(2)
					y2 = .DataY(0)
				End If
				xx1 = Eval(.LimX1Str).Real
				xx2 = Eval(.LimX2Str).Real
				yy1 = Eval(.LimY1Str).Real
				yy2 = Eval(.LimY2Str).Real
				LogX = .LogX
				LogY = .LogY
			End If
			If LogX Then
				' This interpolates linearly, or in log space. For example, x1 100, x2 300, limits
				' 0 to 10 and my_x 150 give 2.5. With log limits 1 to 100 and my_x 200, the result
				' is exp(0.5·ln 100) = 10.
				vx = Math.Exp(Math.Log(xx1) + (my_x - x1) / (x2 - x1) * (Math.Log(xx2) - Math.Log(xx1)))
			Else
				vx = xx1 + (my_x - x1) / (x2 - x1) * (xx2 - xx1)
			End If
			If LogY Then
				' y1 maps to the upper limit yy2, so canvas y grows as the axis value falls.
				va = Math.Exp(Math.Log(yy2) + (my_y - y1) / (y2 - y1) * (Math.Log(yy1) - Math.Log(yy2)))
			Else
				va = yy2 + (my_y - y1) / (y2 - y1) * (yy1 - yy2)
			End If
			If Swapped Then FSwap(vx, va)
			If VB.Len(msgtitle) = 0 Then
				my_x = vx
				my_y = va
				GetCoordinate = True
			Else
				' The input box is prefilled with the current values. The help text accepts "x,y",
				' "x" alone, or ",y" alone.
				CoordStr = Narrow(GInputBox(Nothing, msg1 & "＜例＞<BR>10,20<TAB>X座標とY座標を指定<BR>10<TAB>X座標のみ指定<BR>,20<TAB>Y座標のみ指定", msgtitle, CStr(vx) & ", " & CStr(va), "", "", False))
				If VB.Len(CoordStr) = 0 Then
					GoTo RETOrG116
				End If
				' Despite its name, minusflag is the position of the comma. Text before the comma
				' is X and text after it is Y. With no comma, stry1 stays unset, its Len is 0, and
				' Y is left alone.
				minusflag = InStr(CoordStr, ",")
				If minusflag > 0 Then
					strx1 = Trim(VB.Left(CoordStr, minusflag - 1))
					stry1 = Trim(VB.Mid(CoordStr, minusflag + 1))
				Else
					strx1 = Trim(CoordStr)
				End If
				If Swapped Then
					SSwap(strx1, stry1)
				End If
				If VB.Len(strx1) > 0 Then
					va = Eval(strx1).Real
					If LogX Then
						If va <= 0 Then
							GMsgBox("X軸が対数目盛りなので、0以下の値は設定できません。<BR>Xの値を指定する必要がないときは、カンマから入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							GoTo RETOrG116
						End If
						' This is the inverse of the mapping above, from an axis value back to a
						' canvas coordinate. An empty part leaves that coordinate unchanged.
						my_x = x1 + (x2 - x1) * (Math.Log(va) - Math.Log(xx1)) / (Math.Log(xx2) - Math.Log(xx1))
					Else
						my_x = x1 + (x2 - x1) * (va - xx1) / (xx2 - xx1)
					End If
				End If
				If VB.Len(stry1) > 0 Then
					va = Eval(stry1).Real
					If LogY Then
						If va <= 0 Then
							GMsgBox("Y軸が対数目盛りなので、0以下の値は設定できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							' When Y is rejected here, my_x may already have been replaced even
							' though the function returns False.
							GoTo RETOrG116
						End If
						my_y = y1 + (y2 - y1) * (Math.Log(va) - Math.Log(yy2)) / (Math.Log(yy1) - Math.Log(yy2))
					Else
						my_y = y1 + (y2 - y1) * (va - yy2) / (yy1 - yy2)
					End If
				End If
				GetCoordinate = True
			End If
		End With
RETOrG116:
	End Function

	''' <summary>
	''' Index is the clicked item's position in PopupMenuPoint, so each Case is tied to menu order.
	''' Positions with no Case only reset the pick state. Mutating cases check NeedMovePoint first
	''' and call SetUndo just before changing anything, so an undo step exists only for real edits.
	''' </summary>
	Private Sub DoMovePoint(ByVal Index As Integer)
		Dim ptIndex As Integer
		Dim ArgString As String
		Dim x, y As Single

		' Errors from any step are ignored, and execution continues to the reset at the end.
		On Error Resume Next
		If MfActive Is Nothing Then Return
		If nPointIndex < 0 Or MfActive.DataCount <= nPointIndex Then Return
		ptIndex = nPointIndex
		Select Case Index
			Case 0
				' Cases 0, 1 and 2 move the vertex to the guide point, to the guide's X only, and
				' to the guide's Y only.
				If MfActive.NeedMovePoint(ptIndex, pubGuideX, pubGuideY) Then
					SetUndo(Nothing)
					MfActive.MovePoint(ptIndex, pubGuideX, pubGuideY, False)
				End If
			Case 1
				With MfActive
					y = .DataY(ptIndex)
					If .NeedMovePoint(ptIndex, pubGuideX, y) Then
						SetUndo(Nothing)
						.MovePoint(ptIndex, pubGuideX, y, False)
					End If
				End With
			Case 2
				With MfActive
					x = .DataX(ptIndex)
					If .NeedMovePoint(ptIndex, x, pubGuideY) Then
						SetUndo(Nothing)
						.MovePoint(ptIndex, x, pubGuideY, False)
					End If
				End With
			Case 3
				'TGで直接に指定
				With MfActive
					x = .DataX(ptIndex)
					y = .DataY(ptIndex)
					ArgString = Narrow(GInputBox(Nothing, "頂点の座標をカンマで区切って指定してください。", "", CStr(x) & ", " & CStr(y), "", "", False))
					' A cancelled or empty reply leaves the vertex where it is. Each coordinate
					' part is evaluated as an expression, and a missing part keeps the current
					' value.
					If Len(ArgString) = 0 Then
						Exit Select
					Else
						Dim minusflag As Integer
						Dim strx, stry As String
						minusflag = InStr(ArgString, ",")
						If minusflag > 0 Then
							strx = Trim(VB.Left(ArgString, minusflag - 1))
							stry = Trim(VB.Mid(ArgString, minusflag + 1))
						Else
							strx = Trim(ArgString)
						End If
						If Len(strx) > 0 Then
							x = Eval(strx).Real
						End If
						If Len(stry) > 0 Then
							y = Eval(stry).Real
						End If
						If .NeedMovePoint(ptIndex, x, y) Then
							SetUndo(Nothing)
							.MovePoint(ptIndex, x, y, False)
						End If
					End If
				End With

			Case 4
				'座標軸を選択させる。
				x = MfActive.DataX(ptIndex)
				y = MfActive.DataY(ptIndex)
				Dim B As MfMake
				Dim Axis As MfMake
				' Picks the top-level axis group nearest the vertex by comparing Distance. The
				' first axis found wins ties.
				For Each B In MfCollection(MfPage)
					With B
						If .NoParent Then
							If .FigType = FigTypeConstants.FIG_GROUP And .FundType = "axis" Then
								If Axis Is Nothing Then
									Axis = B
								ElseIf B.Distance(x, y) < Axis.Distance(x, y) Then
									Axis = B
								End If
							End If
						End If
					End With
				Next B
				If Axis Is Nothing Then
					GMsgBox("このコマンドは選択された頂点に最も近い座標軸を使って、頂点の位置を取得または設定します。<BR 2>キャンバスに座標軸オブジェクトを少なくとも1つ配置してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
					Exit Select
				End If
				If GetCoordinate(Axis, x, y, "頂点の移動", "座標軸における頂点の位置をテキストボックスに表示しています。<BR>頂点の位置を設定するときは、X座標とY座標をカンマで区切って入力してください。<BR 2>") Then
					If MfActive.NeedMovePoint(ptIndex, x, y) Then
						SetUndo(Nothing)
						MfActive.MovePoint(ptIndex, x, y, False)
					End If
				End If
			' Cases 6 to 8 copy the vertex's position, X only, or Y only into the guide and make
			' the guide visible.
			Case 6
				pubGuideX = MfActive.DataX(ptIndex)
				pubGuideY = MfActive.DataY(ptIndex)
				pubGuideShow = True
			Case 7
				pubGuideX = MfActive.DataX(ptIndex)
				pubGuideShow = True
			Case 8
				pubGuideY = MfActive.DataY(ptIndex)
				pubGuideShow = True
			' Cases 10 to 13 copy X or Y from the previous or next vertex. At the start, the
			' linked previous figure's second-to-last vertex is used, and at the end the linked
			' next figure's vertex 1. With no link, a message appears and the coordinate keeps its
			' own value.
			Case 10
				With MfActive
					x = .DataX(ptIndex)
					y = .DataY(ptIndex)
					If ptIndex > 0 Then
						x = .DataX(ptIndex - 1)
					Else
						If .HasPrev Then
							x = .MfPrev.DataX(.MfPrev.DataCount - 2)
						Else
							GMsgBox("始点よりも前の頂点はありません。", MsgBoxStyle.Information, "", Nothing, 0)
						End If
					End If
					If .NeedMovePoint(ptIndex, x, y) Then
						SetUndo(Nothing)
						.MovePoint(ptIndex, x, y, False)
					End If
				End With
			Case 11
				With MfActive
					x = .DataX(ptIndex)
					y = .DataY(ptIndex)
					If ptIndex < .DataCount - 1 Then
						x = .DataX(ptIndex + 1)
					Else
						If .HasNext Then
							x = .MfNext.DataX(1)
						Else
							GMsgBox("終点よりも後の頂点はありません。", MsgBoxStyle.Information, "", Nothing, 0)
						End If
					End If
					If .NeedMovePoint(ptIndex, x, y) Then
						SetUndo(Nothing)
						.MovePoint(ptIndex, x, y, False)
					End If
				End With
			Case 12
				With MfActive
					x = .DataX(ptIndex)
					y = .DataY(ptIndex)
					If ptIndex > 0 Then
						y = .DataY(ptIndex - 1)
					Else
						If .HasPrev Then
							y = .MfPrev.DataY(.MfPrev.DataCount - 2)
						Else
							GMsgBox("始点よりも前の頂点はありません。", MsgBoxStyle.Information, "", Nothing, 0)
						End If
					End If
					If .NeedMovePoint(ptIndex, x, y) Then
						SetUndo(Nothing)
						.MovePoint(ptIndex, x, y, False)
					End If
				End With
			Case 13
				With MfActive
					x = .DataX(ptIndex)
					y = .DataY(ptIndex)
					If ptIndex < .DataCount - 1 Then
						y = .DataY(ptIndex + 1)
					Else
						If .HasNext Then
							y = .MfNext.DataY(1)
						Else
							GMsgBox("終点よりも後の頂点はありません。", MsgBoxStyle.Information, "", Nothing, 0)
						End If
					End If
					If .NeedMovePoint(ptIndex, x, y) Then
						SetUndo(Nothing)
						.MovePoint(ptIndex, x, y, False)
					End If
				End With

			Case 15 '頂点を分離する。
				SeparateTask(MfActive.DataX(ptIndex), MfActive.DataY(ptIndex))
			Case 16
				If MfActive.CanDeleteData(ptIndex) Then
					SetUndo(Nothing)
					MfActive.DeleteData(ptIndex)
				End If
		End Select
		' This runs after every case and clears the picked vertex, so each popup command acts
		' once.
		bPointFlag = False
		nPointIndex = -1
		If picCanvas.Cursor <> Cursors.Default Then
			picCanvas.Cursor = Cursors.Default
		End If
	End Sub

	''' <summary>
	''' Finds which item raised the event by searching the popup's Items, and passes its position to
	''' DoMovePoint.
	''' </summary>
	Private Sub PMenuPointToGuideI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuPointToGuideI.Click, PMenuPointToGuideV.Click, PMenuPointToGuideH.Click, PMenuPointOnCanvas.Click, PMenuPointOnAxis.Click, PMenuPointGuideITo.Click, PMenuPointGuideVTo.Click, PMenuPointGuideHTo.Click, PMenuPointXToPrev.Click, PMenuPointXToNext.Click, PMenuPointYToPrev.Click, PMenuPointYToNext.Click, PMenuPointDivide.Click, PMenuPointDelete.Click
		Dim i As Integer
		With PopupMenuPoint
			For i = 0 To .Items.Count - 1
				If eventSender Is .Items.Item(i) Then
					DoMovePoint(i)
					Exit For
				End If
			Next i
		End With
		' A figure kept in the popup's Tag is removed after the command, and Tag is cleared so
		' that Closed does not remove it again.
		If PopupMenuPoint.Tag Is Nothing = False Then
			RemoveMfItem(CType(PopupMenuPoint.Tag, MfMake), False)
			PopupMenuPoint.Tag = Nothing
		End If
		Redraw(False)
	End Sub

	''' <summary>
	''' Removes the figure held in Tag when the menu closes, so it is also removed when no command
	''' was chosen.
	''' </summary>
	Private Sub PopupMenuPoint_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles PopupMenuPoint.Closed
		If PopupMenuPoint.Tag Is Nothing = False Then
			RemoveMfItem(CType(PopupMenuPoint.Tag, MfMake), False)
			PopupMenuPoint.Tag = Nothing
		End If
	End Sub

	Private Sub MenuSizeToPicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSizeToPicture.Click
		' This handler uses StartMenuNotF2 rather than SetDialogTitle to prepare the command. The
		' Try and EndMenu pattern is the same as in the other handlers.
		StartMenuNotF2(eventSender, "")
		Try
			DoMenuSizeToPicture()
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub

End Class
