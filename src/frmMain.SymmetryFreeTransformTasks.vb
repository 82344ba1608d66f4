' Carries out a set of the main form's menu and toolbar commands: presentation menu state, marker
' toggle, printing, text data paste, mirroring across a line, free transform setup, drag previews,
' color picking, timer settings and DXF loading. Mirroring and free transform act on the selected
' objects of the current page, MfCollection(MfPage); mirroring wraps its changes in StartDeform
' and EndDeform and then redraws. Each TaskMove routine takes a pointer position, repaints the
' canvas, calls ClearOperation and draws a preview of every selected object through a GDI device
' context. It then draws a guide line from the anchor MoveX, MoveY with GDI+, plus an angle label
' or an outline. Free transform leaves nXTransform and nXTransformMax set as state for the point
' clicks that follow.
Option Strict Off
Option Explicit On

Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	' MetaFile Composer (Ver.12)
	' フォームレベル宣言
	
	Private bUndoSymmetry As Boolean
	''' <summary>
	''' bUndoSetXTransform is passed to DisagreeWithConvert2Line before a free transform;
	''' bUndoSymmetry does the same for an oblique mirror and is also handed to StartDeform.
	''' </summary>
	Private bUndoSetXTransform As Boolean '"未選択点から描く"Undo が指定されているとき
	
	'Lineオプション/サブクラス化関連
	
	'右ボタンのとき左ボタントランスフォーム用
	
	'アフィン変換機能
	Private curAffine() As Cursor
	
	''' <summary>
	''' Items are enabled only when there is an active object. The submenu item whose position
	''' equals the active object's ClickCount or HideCount gets the radio check, so ClickCount 2
	''' checks the third item, and a count past the last item checks none.
	''' </summary>
	Private Sub MenuPresentation_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresentation.DropDownOpening
		Dim bEnabled As Boolean
		Dim i As Integer
		Dim nTmp As Integer
		
		bEnabled = (MfActive IsNot Nothing)
		MenuShowCount.Enabled = bEnabled
		MenuHideCount.Enabled = bEnabled
		MenuSetObjectName.Enabled = bEnabled
		If bEnabled Then
			nTmp = MfActive.ClickCount
			For i = 0 To MenuShowCount.DropDownItems.Count - 1
				MenuRadioCheck(MenuShowCount.DropDownItems.Item(i), i = nTmp)
			Next 
			nTmp = MfActive.HideCount
			For i = 0 To MenuHideCount.DropDownItems.Count - 1
				MenuRadioCheck(MenuHideCount.DropDownItems.Item(i), i = nTmp)
			Next 
		End If
	End Sub
	
	Private Sub btnStartEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartEnd.Click
		' bOffMarker takes the pre-click check state and the button is then inverted, so after
		' each click the button shows the opposite of bOffMarker.
		bOffMarker = btnStartEnd.Checked
		btnStartEnd.Checked = Not bOffMarker
		Redraw()
	End Sub
	
	Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
		Dim i As Integer
		Dim bPrintFlag As Boolean
		
		' Pages 0 through MfPageMax inclusive are scanned, stopping at the first page that holds
		' any object.
		For i = 0 To MfPageMax
			If (MfCollection(i).Count > 0) Then
				bPrintFlag = True
				Exit For
			End If
		Next 
		If Not bPrintFlag Then
			GMsgBox("現在編集中のファイルには印刷対象のページがありません。", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		' The menu item is enabled first so that PerformClick raises its Click handler; the same
		' pattern is used for the data and save menus below.
		MenuPrint.Enabled = True
		MenuPrint.PerformClick()
	End Sub
	
	Private Sub btnPasteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteData.Click
		DoButtonPasteData(ShiftKeyDown())
	End Sub
	
	Private Sub DoButtonPasteData(ByVal bShiftOrRButton As Boolean)
		' Shift or the right button loads data through MenuData_Load; otherwise clipboard text is
		' pasted. Of the two refusal cases, only empty text also switches back to the pointer
		' tool.
		If (bShiftOrRButton) Then
			MenuData_Load.Enabled = True
			MenuData_Load.PerformClick()
		Else
			If Not System.Windows.Forms.Clipboard.ContainsText Then
				GMsgBox("クリップボードにテキストデータがありません。", MsgBoxStyle.Information)
				Exit Sub
			End If
			If Len(Clipboard.GetText) = 0 Then
				GMsgBox("クリップボードにテキストデータがありません。", MsgBoxStyle.Information)
				FigTypeTask(FigTypeConstants.FIG_POINTER)
				Exit Sub
			End If
			MenuData_Paste.Enabled = True
			MenuData_Paste.PerformClick()
		End If
	End Sub
	
	Private Sub MenuSymmetric_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSymmetric.Click
		StartMenuF2(sender, "")
		' On Error Resume Next comes after StartMenuF2, so an error inside the command still lets
		' EndMenu run.
		On Error Resume Next
		DoMenuSymmetry()
		EndMenu()
	End Sub
	
	Private Sub DoMenuSymmetry()
		Dim uCur As MfMake
		Dim uAxisLine As MfMake
		Dim nMfAxisLineCount As Integer
		Dim nMfLineCount As Integer
		Dim A As Single
		Dim B As Single
		
		'対称の軸となる直線を求める
		For Each uCur In MfCollection(MfPage)
			' Among selected top-level objects, two-point lines are counted as axis candidates and
			' everything else as objects to mirror.
			If uCur.NoParent And uCur.Selected Then
				If (uCur.FigType = FigTypeConstants.FIG_LINE And uCur.DataCount = 2) Then
					nMfAxisLineCount = nMfAxisLineCount + 1
					uAxisLine = uCur
				Else
					nMfLineCount = nMfLineCount + 1
				End If
			End If
		Next uCur
		' With several axis candidates, an active two-point line becomes the axis and the rest are
		' moved to the mirror count. For example, three selected two-point lines with one active
		' give axis count 1 and add 2 to the mirror count.
		If nMfAxisLineCount > 1 Then
			If Not MfActive Is Nothing Then
				If (MfActive.FigType = FigTypeConstants.FIG_LINE And MfActive.DataCount = 2) Then
					nMfLineCount = nMfLineCount + (nMfAxisLineCount - 1)
					nMfAxisLineCount = 1
					uAxisLine = MfActive
				End If
			End If
		End If
		
		'エラー処理
		Dim dlgError As String
		Dim dlgClose As String
		dlgError = "このコマンドは始点と終点のみからなる直線オブジェクトを対称の軸として、選択されたオブジェクトに線対称の変形を行います。<BR>"
		dlgClose = "<BR><BR>このコマンドでは変形の基準に関係なく同じ変形を行います。"
		' The command stops when more than one axis candidate remains, when there is no axis, or
		' when there is nothing to mirror.
		If nMfAxisLineCount > 1 Then
			frmMsgBox.SetHtmlHelp("symmetric")
			GMsgBox(dlgError & "始点と終点のみからなる直線オブジェクトが複数選択されています。<BR>" & _
					"対称の軸となる直線オブジェクトを最後に選択してアクティブオブジェクトとしてから実行してください。" & dlgClose, MsgBoxStyle.Information)
			Exit Sub
		ElseIf (nMfAxisLineCount = 0) Or (nMfLineCount = 0) Then 
			frmMsgBox.SetHtmlHelp("symmetric")
			GMsgBox(dlgError & "対称の軸となる直線オブジェクトと対称移動するオブジェクトを選択してから実行してください。" & dlgClose, MsgBoxStyle.Information)
			Exit Sub
		End If
		With uAxisLine
			' For a vertical axis, LeftRight receives 2 times MinX, the sum of any x and its
			' mirror image. An axis at x = 50 gives 100, so a point at 30 pairs with 70.
			If .MinX = .MaxX Then
				'垂直直線
				A = 2 * .MinX
				StartDeform()
				For Each uCur In MfCollection(MfPage)
					With uCur
						If (.Selected And .NoParent) Then
							' The axis line itself is never mirrored, and bEditFlag marks the
							' document as modified.
							If Not (uCur Is uAxisLine) Then
								ClearOperation()
								.LeftRight(A)
								bEditFlag = True
							End If
						End If
					End With
				Next uCur
				EndDeform()
				Redraw()
			ElseIf .MinY = .MaxY Then 
				'水平直線
				Dim C As Single
				' For a horizontal axis, UpDown gets 2 times MinY, for the same reason as the
				' vertical case.
				C = 2 * .MinY
				StartDeform()
				For Each uCur In MfCollection(MfPage)
					With uCur
						If (.Selected And .NoParent) Then
							If Not (uCur Is uAxisLine) Then
								ClearOperation()
								.UpDown(C)
								bEditFlag = True
							End If
						End If
					End With
				Next uCur
				EndDeform()
				Redraw()
			Else
				' Only the oblique case asks DisagreeWithConvert2Line, and it returns early if
				' that call says to stop.
				If DisagreeWithConvert2Line(bUndoSymmetry) Then Exit Sub
				' Lowercase a and b are the same variables as A and B declared above, because VB
				' names ignore case. They hold the slope and intercept of y = a*x + b through the
				' two points; (0,10) and (10,30) give a = 2 and b = 10.
				a = (.DataY(1) - .DataY(0)) / (.DataX(1) - .DataX(0))
				b = .DataY(0) - a * .DataX(0)
				
				StartDeform(bUndoSymmetry)
				For Each uCur In MfCollection(MfPage)
					With uCur
						If (.Selected And .NoParent) Then
							If Not (uCur Is uAxisLine) Then
								ClearOperation()
								.Symmetry(a, b)
								bEditFlag = True
							End If
						End If
					End With
				Next uCur
				EndDeform()
				Redraw()
			End If
		End With
		
	End Sub
	
	Private Sub MenuFreeTransform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFreeTransform.Click
		StartMenuF2(sender, "")
		On Error Resume Next
		DoMenuFreeTransform(1)
		EndMenu()
	End Sub
	
	''' <summary>
	''' An Index of 1 selects three target points; any other value selects four. The static flags
	''' keep each mode's "don't show again" check between calls.
	''' </summary>
	Private Sub DoMenuFreeTransform(ByVal Index As Integer)
		Static bMsgBoxHelpOff8 As Boolean
		Static bMsgBoxHelpOff9 As Boolean
		If MfActive Is Nothing Then Exit Sub
		Dim g As Graphics
		Dim pMyPen As Pen
		Dim uLine As New MfMake
		
		' The temporary polyline follows the bounding box corners top-left, bottom-left and
		' bottom-right, matching the order in the prompt. Four-point mode adds top-right.
		With uLine
			.FigType = FigTypeConstants.FIG_LINE
			.LineColor = DrawForeColor
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = 1
			.AddData(MfActive.MinX2, MfActive.MinY2)
			.AddData(MfActive.MinX2, MfActive.MaxY2)
			.AddData(MfActive.MaxX2, MfActive.MaxY2)
		End With
		
		If (Index = 1) Then
			
			nXTransformMax = 3
			If (Not bMsgBoxHelpOff8) Then
				frmMsgBox.SetHtmlHelp("freetransform")
				frmMsgBox.SetFeedback()
				' Cancel here returns before anything is drawn or the pointer tool is set.
				If (GMsgBox("元の図形の左上、左下、右下に対応する変形先の3つの座標をマウスで指定してください。 ", MsgBoxStyle.OKCancel + MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel) Then Exit Sub
				bMsgBoxHelpOff8 = frmMsgBox.Checked
			End If
		Else
			'フリートランスフォーム4
			
			uLine.AddData(MfActive.MaxX2, MfActive.MinY2)
			nXTransformMax = 4
			If (Not bMsgBoxHelpOff9) Then
				frmMsgBox.SetHtmlHelp("freetransform4")
				frmMsgBox.SetFeedback()
				If (GMsgBox("元の図形の左上、左下、右下、右上に対応する変形先の4つの座標をマウスで指定してください。 ", MsgBoxStyle.OKCancel + MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel) Then Exit Sub
				bMsgBoxHelpOff9 = frmMsgBox.Checked
			End If
		End If
		uLine.CalcPoints()
		If DisagreeWithConvert2Line(bUndoSetXTransform, True) Then Exit Sub
		' The polyline is added, painted once by Redraw and then removed, so it is shown without
		' staying in the document.
		AddMfItem(uLine)
		Redraw()
		RemoveMfItem(uLine)
		
		FigTypeTask(FigTypeConstants.FIG_POINTER)
		' The counter starts at 1, matching the status bar prompt for the top-left target.
		nXTransform = 1
		' DoEvents processes pending messages so the guide lines drawn next land on top of the
		' finished repaint.
		System.Windows.Forms.Application.DoEvents()
		g = picCanvas.CreateGraphics
		pMyPen = New Pen(ColorFromRGB(DrawForeColor))
		With MfActive
			' Document coordinates are scaled by ZoomCanvas to get canvas pixels.
			g.DrawLine(pMyPen, ZoomCanvas * .MinX2, ZoomCanvas * .MinY2, ZoomCanvas * .MinX2, ZoomCanvas * .MaxY2)
			g.DrawLine(pMyPen, ZoomCanvas * .MinX2, ZoomCanvas * .MaxY2, ZoomCanvas * .MaxX2, ZoomCanvas * .MaxY2)
			If nXTransformMax = 4 Then
				g.DrawLine(pMyPen, ZoomCanvas * .MaxX2, ZoomCanvas * .MaxY2, ZoomCanvas * .MaxX2, ZoomCanvas * .MinY2)
			End If
		End With
		pMyPen.Dispose()
		g.Dispose()
		
		StatusBarHelp("左上に対応する座標をクリック")
		picCanvas.Cursor = curAffine(nCursorMode)
	End Sub
	
	''' <summary>
	''' The raw pointer position is kept in mx, my to place the label, while X, Y are snapped to the
	''' grid for the geometry.
	''' </summary>
	Private Sub RotateTaskMove(ByVal X As Single, ByVal Y As Single)
		Dim fSin As Single
		Dim fCos As Single
		Dim theta As Single
		
		'マウスの保存
		Dim mx, my As Single
		mx = X
		my = Y
		
		AdjustToGrid(X, Y)
		
		'形状再描画
		picCanvas.Refresh()
		
		'クリアする
		ClearOperation()
		
		' The label shows minus theta in degrees because canvas Y grows downward. A pointer
		' straight above the anchor gives Atan2(-d, 0) = -π/2 and shows 90.0.
		theta = Atan2(Y - MoveY, X - MoveX)
		fCos = Cos(theta)
		fSin = Sin(theta)
		
		Dim g As Graphics
		g = picCanvas.CreateGraphics
		Dim hDC, hPen, hPenOld As Integer
		Dim hBrush, hBrushOld As Integer
		
		' Each GDI pen and brush is selected into the DC. At cleanup, SelectObject restores the
		' old object and returns ours for DeleteObject. ReleaseHdc must come before g is used
		' again for GDI+ drawing.
		hDC = g.GetHdc().ToInt32()
		
		'ペン
		hPen = CreatePen(PENSTYLE.PS_SOLID, 1, DrawForeColor)
		hPenOld = SelectObject(hDC, hPen)
		
		hBrush = CreateSolidBrush(pubActiveHandleColor)
		hBrushOld = SelectObject(hDC, hBrush)
		
		For Each uCur As MfMake In MfCollection(MfPage)
			With uCur
				If .Selected Then
					.ShowRotate(hDC, fCos, fSin, nDeformMode)
				End If
			End With
		Next uCur
		
		DeleteObject(SelectObject(hDC, hPenOld))
		DeleteObject(SelectObject(hDC, hBrushOld))
		
		g.ReleaseHdc()
		
		Dim pMyPen As Pen
		' ColorTranslator.FromOle reads DrawForeColor as the same RGB value that CreatePen
		' received.
		pMyPen = New Pen(ColorTranslator.FromOle(DrawForeColor))
		Dim pMyBrush As SolidBrush
		pMyBrush = New SolidBrush(ColorTranslator.FromOle(DrawForeColor))
		
		Dim sngWidth As Single = g.MeasureString("A", Font).Height
		g.DrawLine(pMyPen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * X, ZoomCanvas * Y)
		
		g.DrawString(Format(-theta * 180 / PI, "0.0#"), Font, pMyBrush, ZoomCanvas * mx + sngWidth, ZoomCanvas * my - sngWidth / 2)
		pMyBrush.Dispose()
		pMyPen.Dispose()
		g.Dispose()
		g = Nothing
	End Sub
	
	Private Sub PlgHorzTaskMove(ByVal X As Single, ByVal Y As Single)
		Dim theta As Single
		
		'マウスの保存
		Dim mx, my As Single
		mx = X
		my = Y
		
		AdjustToGrid(X, Y)
		
		'形状再描画
		picCanvas.Refresh()
		
		'クリアする
		ClearOperation()
		
		' Atan2(dx, dy) measures the drag from the vertical. The shear factor dx/dy is computed
		' only when Y differs from MoveY, so that it never divides by zero; dx = 10 and dy = 20
		' give 0.5 and a label of 26.57.
		theta = Atan2(X - MoveX, Y - MoveY)
		
		Dim g As Graphics
		g = picCanvas.CreateGraphics()
		If (Y <> MoveY) Then
			Dim hDC, hPen, hPenOld As Integer
			Dim hBrush, hBrushOld As Integer
			
			hDC = g.GetHdc().ToInt32()
			
			'ペン
			hPen = CreatePen(PENSTYLE.PS_SOLID, 1, DrawForeColor)
			hPenOld = SelectObject(hDC, hPen)
			
			hBrush = CreateSolidBrush(pubActiveHandleColor)
			hBrushOld = SelectObject(hDC, hBrush)
			
			For Each uCur As MfMake In MfCollection(MfPage)
				With uCur
					If .Selected Then
						.ShowPlgHorz(hDC, (X - MoveX) / (Y - MoveY), nDeformMode)
					End If
				End With
			Next uCur
			
			DeleteObject(SelectObject(hDC, hPenOld))
			DeleteObject(SelectObject(hDC, hBrushOld))
			
			g.ReleaseHdc()
		End If
		
		Dim pMyPen As Pen
		pMyPen = New Pen(ColorTranslator.FromOle(DrawForeColor))
		Dim pMyBrush As SolidBrush
		pMyBrush = New SolidBrush(ColorTranslator.FromOle(DrawForeColor))
		
		g.DrawLine(pMyPen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * X, ZoomCanvas * Y)
		
		Dim sngWidth As Single = g.MeasureString("A", Font).Height
		g.DrawString(Format(theta * 180 / PI, "0.0#"), Font, pMyBrush, ZoomCanvas * mx + sngWidth, ZoomCanvas * my - sngWidth / 2)
		
		pMyBrush.Dispose()
		pMyPen.Dispose()
		g.Dispose()
		g = Nothing
	End Sub
	
	Private Sub PlgVertTaskMove(ByVal X As Single, ByVal Y As Single)
		Dim theta As Single
		
		'マウスの保存
		Dim mx, my As Single
		mx = X
		my = Y
		
		AdjustToGrid(X, Y)
		
		'形状再描画
		picCanvas.Refresh()
		
		'クリアする
		ClearOperation()
		
		' The factor is dy/dx and is skipped when X equals MoveX. dx = 20 and dy = -10 give -0.5,
		' and the negated angle shows 26.57. Unlike the horizontal case, the pen and brush are
		' selected even when no preview is drawn.
		theta = -Atan2(Y - MoveY, X - MoveX)
		
		Dim g As Graphics
		g = picCanvas.CreateGraphics()
		Dim hDC, hPen, hPenOld As Integer
		Dim hBrush, hBrushOld As Integer
		
		hDC = g.GetHdc.ToInt32()
		
		'ペン
		hPen = CreatePen(PENSTYLE.PS_SOLID, 1, DrawForeColor)
		hPenOld = SelectObject(hDC, hPen)
		
		hBrush = CreateSolidBrush(pubActiveHandleColor)
		hBrushOld = SelectObject(hDC, hBrush)
		
		If X <> MoveX Then
			For Each uCur As MfMake In MfCollection(MfPage)
				With uCur
					If .Selected Then
						.ShowPlgVert(hDC, (Y - MoveY) / (X - MoveX), nDeformMode)
					End If
				End With
			Next uCur
		End If
		
		DeleteObject(SelectObject(hDC, hPenOld))
		DeleteObject(SelectObject(hDC, hBrushOld))
		
		g.ReleaseHdc()
		
		Dim pMyPen As Pen
		pMyPen = New Pen(ColorTranslator.FromOle(DrawForeColor))
		Dim pMyBrush As SolidBrush
		pMyBrush = New SolidBrush(ColorTranslator.FromOle(DrawForeColor))
		
		g.DrawLine(pMyPen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * X, ZoomCanvas * Y)
		
		Dim sngWidth As Single = g.MeasureString("A", Font).Height
		g.DrawString(Format(theta * 180 / PI, "0.0#"), Font, pMyBrush, ZoomCanvas * mx + sngWidth, ZoomCanvas * my - sngWidth / 2)
		
		pMyBrush.Dispose()
		pMyPen.Dispose()
		g.Dispose()
		g = Nothing
	End Sub
	
	Private Sub TrpUDTaskMove(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single)
		Dim ratio As Single
		
		' Returns before any drawing when the anchor and TrpzX share an x value, since the ratio
		' would divide by zero.
		If TrpzX = MoveX Then Exit Sub
		
		AdjustToGrid(X, Y)
		
		'形状再描画
		picCanvas.Refresh()
		
		'クリアする
		ClearOperation()
		
		' With MoveX 100, TrpzX 200 and a snapped X of 150, the ratio is 0.5.
		ratio = (X - MoveX) / (TrpzX - MoveX)
		
		Dim g As Graphics
		g = picCanvas.CreateGraphics()
		Dim hDC As Integer
		Dim hPen, hPenOld As Integer
		Dim hBrush, hBrushOld As Integer
		Dim buf As IntPtr = g.GetHdc()
		hDC = buf.ToInt32()
		
		'ペン
		hPen = CreatePen(PENSTYLE.PS_SOLID, 1, DrawForeColor)
		hPenOld = SelectObject(hDC, hPen)
		
		hBrush = CreateSolidBrush(pubActiveHandleColor)
		hBrushOld = SelectObject(hDC, hBrush)
		
		For Each uCur As MfMake In MfCollection(MfPage)
			With uCur
				If .Selected Then
					.ShowTrpUD(hDC, nIndex, nTrapezoidFlag, ratio)
				End If
			End With
		Next uCur
		
		DeleteObject(SelectObject(hDC, hPenOld))
		DeleteObject(SelectObject(hDC, hBrushOld))
		
		g.ReleaseHdc()
		
		Dim pMyPen As Pen
		pMyPen = New Pen(ColorTranslator.FromOle(DrawForeColor))
		
		' Flag 2 draws an outline symmetric about x = MoveX: the edge at MoveY runs from 2*MoveX -
		' X to X, and the edge at TrpzY mirrors TrpzX. Otherwise the side at MoveX stays fixed.
		If nTrapezoidFlag = 2 Then
			g.DrawLines(pMyPen, {New PointF(ZoomCanvas * (2 * MoveX - X), ZoomCanvas * MoveY), New PointF(ZoomCanvas * X, ZoomCanvas * MoveY), New PointF(ZoomCanvas * TrpzX, ZoomCanvas * TrpzY), New PointF(ZoomCanvas * (2 * MoveX - TrpzX), ZoomCanvas * TrpzY), New PointF(ZoomCanvas * (2 * MoveX - X), ZoomCanvas * MoveY)})
		Else
			g.DrawLines(pMyPen, {New PointF(ZoomCanvas * MoveX, ZoomCanvas * MoveY), New PointF(ZoomCanvas * X, ZoomCanvas * MoveY), New PointF(ZoomCanvas * TrpzX, ZoomCanvas * TrpzY), New PointF(ZoomCanvas * MoveX, ZoomCanvas * TrpzY), New PointF(ZoomCanvas * MoveX, ZoomCanvas * MoveY)})
		End If
		pMyPen.Dispose()
		g.Dispose()
		g = Nothing
		
	End Sub
	
	Private Sub TrpLRTaskMove(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single)
		Dim ratio As Single
		
		' The vertical counterpart of TrpUDTaskMove: the ratio is taken along Y, and an equal
		' TrpzY and MoveY returns early. MoveY 50, TrpzY 150 and Y 100 give 0.5.
		If TrpzY = MoveY Then Exit Sub
		
		AdjustToGrid(X, Y)
		
		'形状再描画
		picCanvas.Refresh()
		
		'クリアする
		ClearOperation()
		
		ratio = (Y - MoveY) / (TrpzY - MoveY)
		
		Dim g As Graphics
		g = picCanvas.CreateGraphics()
		Dim hDC As Integer
		Dim hPen, hPenOld As Integer
		Dim hBrush, hBrushOld As Integer
		Dim buf As IntPtr = g.GetHdc
		hDC = buf.ToInt32()
		
		'ペン
		hPen = CreatePen(PENSTYLE.PS_SOLID, 1, DrawForeColor)
		hPenOld = SelectObject(hDC, hPen)
		
		hBrush = CreateSolidBrush(pubActiveHandleColor)
		hBrushOld = SelectObject(hDC, hBrush)
		
		For Each uCur As MfMake In MfCollection(MfPage)
			With uCur
				If .Selected Then
					.ShowTrpLR(hDC, nIndex, nTrapezoidFlag, ratio)
				End If
			End With
		Next uCur
		
		DeleteObject(SelectObject(hDC, hPenOld))
		DeleteObject(SelectObject(hDC, hBrushOld))
		
		g.ReleaseHdc()
		' MoveX,MoveY,TrpzX,TrpzY
		
		Dim pMyPen As Pen
		pMyPen = New Pen(ColorTranslator.FromOle(DrawForeColor))
		' Flag 2 mirrors the outline about y = MoveY; otherwise the edge at MoveY stays fixed.
		If nTrapezoidFlag = 2 Then
			g.DrawLines(pMyPen, {New PointF(ZoomCanvas * MoveX, ZoomCanvas * Y), New PointF(ZoomCanvas * TrpzX, ZoomCanvas * TrpzY), New PointF(ZoomCanvas * TrpzX, ZoomCanvas * (2 * MoveY - TrpzY)), New PointF(ZoomCanvas * MoveX, ZoomCanvas * (2 * MoveY - Y)), New PointF(ZoomCanvas * MoveX, ZoomCanvas * Y)})
		Else
			g.DrawLines(pMyPen, {New PointF(ZoomCanvas * MoveX, ZoomCanvas * MoveY), New PointF(ZoomCanvas * MoveX, ZoomCanvas * Y), New PointF(ZoomCanvas * TrpzX, ZoomCanvas * TrpzY), New PointF(ZoomCanvas * TrpzX, ZoomCanvas * MoveY), New PointF(ZoomCanvas * MoveX, ZoomCanvas * MoveY)})
		End If
		pMyPen.Dispose()
		g.Dispose()
		g = Nothing
		
	End Sub
	
	Private Sub MenuToolSpuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuToolSpuit.Click
		' pubDialogTitle holds the menu name only during the FigTypeTask call and is cleared
		' afterwards; bGetColor stays set.
		pubDialogTitle = GetMenuName(sender)
		bGetColor = True
		FigTypeTask(FigTypeConstants.FIG_POINTER)
		pubDialogTitle = ""
		
	End Sub
	
	Private ReadOnly Property btnColorUser(ByVal Index As Integer) As Button
		Get
			' The button is found by name, so index 3 looks up "btnColorUser_3". A missing name
			' makes the control collection return Nothing.
			btnColorUser = picColor.Controls("btnColorUser_" & CStr(Index))
		End Get
	End Property
	
	Private ReadOnly Property btnColor(ByVal Index As Integer) As Button
		Get
			btnColor = picColor.Controls("btnColor_" & CStr(Index))
		End Get
	End Property
	
	Private Sub MenuFullScreenTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFullScreenTimer.Click
		Try
			Dim i As Integer
			
			With frmTimeKeeper
				.txtTime.Text = CStr(pubTimeKeeper)
				.optPos(pubTimeKeeperPos).Checked = True
				' The marker character is located by its position in the five-symbol string. An
				' unknown character makes InStr return 0, and the index falls back to 0.
				i = InStr("■●◆★▼", pubTimeKeeperStr) - 1
				If i < 0 Then i = 0
				.optStr(i).Checked = True
				.chkDir.Checked = (pubTimeKeeperDir <> 0)
				.colBack.Color2 = pubTimeKeeperBkColor
				.colStr1.Color2 = pubTimeKeeperStrCol1
				.colStr2.Color2 = pubTimeKeeperStrCol2
				.colStr3.Color2 = pubTimeKeeperStrCol3
				CenterAlign(frmTimeKeeper, DLG_VERTPOS.DVP_Center)
				' Cancel leaves every setting unchanged.
				If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
				Application.DoEvents()
				' Val reads the leading number of the text, so text with no number gives 0.
				pubTimeKeeper = CInt2(Val(.txtTime.Text))
				' The first checked option wins; if none is checked, the stored value stays as it
				' was.
				For i = 0 To 3
					If .optPos(i).Checked Then
						pubTimeKeeperPos = i
						Exit For
					End If
				Next 
				For i = 0 To 4
					If .optStr(i).Checked Then
						pubTimeKeeperStr = Mid("■●◆★▼", i + 1, 1)
						Exit For
					End If
				Next 
				If .chkDir.Checked Then
					pubTimeKeeperDir = 1
				Else
					pubTimeKeeperDir = 0
				End If
				pubTimeKeeperBkColor = .colBack.Color2
				pubTimeKeeperStrCol1 = .colStr1.Color2
				pubTimeKeeperStrCol2 = .colStr2.Color2
				pubTimeKeeperStrCol3 = .colStr3.Color2
			End With
			
			' Declining the save still sets bEditFlag, so the new settings count as an unsaved
			' change. Any exception in the routine is swallowed.
			If GMsgBox("計時の設定をファイルに残すときは、ファイルを保存する必要があります。<BR>上書き保存しますか。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				MenuSave.Enabled = True
				MenuSave.PerformClick()
			Else
				bEditFlag = True
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	Private Sub MenuLoadDXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLoadDXF.Click
		pubDialogTitle = GetMenuName(sender)
		' Errors from DXFOpenFile are ignored, so EndMenu still runs.
		On Error Resume Next
		DXFOpenFile()
		EndMenu()
	End Sub
End Class
