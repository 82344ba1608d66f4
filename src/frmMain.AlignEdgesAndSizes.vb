' Implements the main form's alignment commands, which line up edges or centres, or match widths
' and heights, for the objects being edited. A reference value comes from the selection, from
' MfActive, or from the guide lines, depending on nAlignMode. Each click handler wraps a DoMenu
' routine between StartMenuF2 and EndMenu. Each routine first computes its reference, then edits
' every object in MfCollection(mfPage) that is both Selected and NoParent, sets bEditFlag and
' calls Redraw(False). Edge moves are preceded by SetUndo(Nothing) and ClearOperation, while size
' changes are bracketed by StartDeform(False) and EndDeform. SortHorz and SortVert order a page
' object list by centre coordinate.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Chooses where the reference comes from; if it matches none of the three cases, the Select
	''' does nothing and an edge alignment then uses the Single default of 0 as its reference.
	''' </summary>
	Private nAlignMode As AlignModeConstants
    ''' <summary>
    ''' Once a confirmed guide dialog reports frmMsgBox.Checked() as True, this stays True and skips
    ''' the dialog for every guide-mode command in this file; nothing here resets it.
    ''' </summary>
    Private bNoConfirmAlign As Boolean
	''' <summary>
	''' In selection mode the reference is the largest MaxX2 among targets; for example, right edges
	''' at 10, 25 and 18 give tx = 25, and every target is passed to RightAlign(25).
	''' </summary>
	Private Sub DoMenuRightAlign()
		Dim MyMf As MfMake
		Dim tx As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				' The low sentinel lets the first target always win; with no targets tx keeps this
				' value, but the final loop then moves nothing.
				tx = - 1.0E+33
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						If MyMf.MaxX2 > tx Then tx = MyMf.MaxX2
					End If
				Next MyMf
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				' Exits before SetUndo and ClearOperation run, so a missing active object leaves
				' the document untouched.
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				tx = MfActive.MaxX2
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					' The flag is set to 1 only while the dialog is open, with a redraw, and is
					' put back to 0 on both the Cancel and OK paths.
					GuideYFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("垂直ガイド線を基準にオブジェクトを右揃えします。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_RIGHTALIGN, 0) = MsgBoxResult.Cancel Then
						GuideYFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideYFlag = 0
					' Read only after OK, because Cancel has already left the routine.
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				tx = pubGuideX
				
		End Select
		
		' Runs once per command, after the reference is known and before the first object is
		' moved.
		SetUndo(Nothing)
		
		ClearOperation()
		
		For	Each MyMf In MfCollection(mfPage)
			If MyMf.Selected And MyMf.NoParent Then
				MyMf.RightAlign(tx)
				bEditFlag = True
			End If
		Next MyMf
		Redraw((False))
	End Sub
	
	Private Sub MenuAlignTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignTop.Click
		
		StartMenuF2(sender, "")
		
		On Error Resume Next
		
		'ALIGN TO TOP
		
		DoMenuTopAlign()
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' Selection mode uses the smallest MinY2 among targets, starting from a high sentinel so any
	''' real value replaces it.
	''' </summary>
	Private Sub DoMenuTopAlign()
		Dim MyMf As MfMake
		Dim ty As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				ty = 1.0E+33
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						If MyMf.MinY2 < ty Then ty = MyMf.MinY2
					End If
				Next MyMf
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				ty = MfActive.MinY2()
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					GuideXFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("水平ガイド線を基準にオブジェクトを上揃えします。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_TOPALIGN, 0) = MsgBoxResult.Cancel Then
						GuideXFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideXFlag = 0
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				ty = pubGuideY
				
		End Select
		
		SetUndo(Nothing)
		
		ClearOperation()
		
		For	Each MyMf In MfCollection(mfPage)
			If MyMf.Selected And MyMf.NoParent Then
				MyMf.TopAlign(ty)
				bEditFlag = True
			End If
		Next MyMf
		Redraw((False))
	End Sub
	
	Private Sub MenuAlignVertCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignVertCenter.Click
		
		StartMenuF2(sender, "")
		
		On Error Resume Next
		
		'VERTICAL ALIGN TO CENTER
		
		DoMenuMiddleAlign()
		
		EndMenu()
	End Sub
	
	Private Sub DoMenuMiddleAlign()
		Dim MyMf As MfMake
		' In selection mode ty tracks the smallest MinY2 and ty1 the largest MaxY2 over all
		' targets.
		Dim ty, ty1 As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				ty = 1.0E+33
				ty1 = - 1.0E+33
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						If MyMf.MinY2 < ty Then ty = MyMf.MinY2
						If MyMf.MaxY2 > ty1 Then ty1 = MyMf.MaxY2
					End If
				Next MyMf
				' Midpoint of the combined vertical extent; for example, targets spanning 10–20
				' and 30–50 give (10 + 50) / 2 = 30 for every MiddleAlign call.
				ty = (ty + ty1) / 2
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				ty = MfActive.MinY2()
				ty1 = MfActive.MaxY2()
				' In active mode the centre is that of MfActive alone.
				ty = (ty + ty1) / 2
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					GuideXFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("水平ガイド線を基準にオブジェクトを中央揃えします。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_VERTALIGN, 0) = MsgBoxResult.Cancel Then
						GuideXFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideXFlag = 0
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				ty = pubGuideY
				
		End Select
		
		SetUndo(Nothing)
		
		ClearOperation()
		
		For	Each MyMf In MfCollection(mfPage)
			If MyMf.Selected And MyMf.NoParent Then
				MyMf.MiddleAlign(ty)
				bEditFlag = True
			End If
		Next MyMf
		Redraw((False))
	End Sub
	
	Private Sub MenuAlignBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignBottom.Click
		
		StartMenuF2(sender, "")
		
		On Error Resume Next
		
		'ALIGN TO BOTTOM
		
		DoMenuBottomAlign()
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' Selection mode uses the largest MaxY2, mirroring the top alignment.
	''' </summary>
	Private Sub DoMenuBottomAlign()
		Dim MyMf As MfMake
		Dim ty As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				ty = - 1.0E+33
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						If MyMf.MaxY2 > ty Then ty = MyMf.MaxY2
					End If
				Next MyMf
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				ty = MfActive.MaxY2()
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					GuideXFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("水平ガイド線を基準にオブジェクトを下揃えします。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_BOTTOMALIGN, 0) = MsgBoxResult.Cancel Then
						GuideXFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideXFlag = 0
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				ty = pubGuideY
				
		End Select
		
		SetUndo(Nothing)
		
		ClearOperation()
		
		For	Each MyMf In MfCollection(mfPage)
			If MyMf.Selected And MyMf.NoParent Then
				MyMf.BottomAlign(ty)
				bEditFlag = True
			End If
		Next MyMf
		Redraw((False))
	End Sub
	
	Private Sub MenuAlignWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignWidth.Click
		StartMenuF2(sender, "")
		On Error Resume Next
		
		DoMenuWidthAlign()
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' In selection mode wx0 becomes the largest target width; for example, widths 40, 65 and 30
	''' give 65. Because wx0 starts at 0, having no targets or only zero widths skips StartDeform
	''' entirely.
	''' </summary>
	Private Sub DoMenuWidthAlign()
		Dim MyMf As MfMake
		Dim wx, wx0 As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				wx0 = 0
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						wx = MyMf.MaxX2 - MyMf.MinX2
						If wx > wx0 Then wx0 = wx
					End If
				Next MyMf
				If wx0 > 0 Then
					StartDeform((False))
					ClearOperation()
					For	Each MyMf In MfCollection(mfPage)
						If MyMf.Selected And MyMf.NoParent Then
							MyMf.AlignWidth(wx0)
							bEditFlag = True
						End If
					Next MyMf
					EndDeform()
				End If
				
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				' The active object's own width; a zero width likewise skips the edit.
				wx0 = MfActive.MaxX2 - MfActive.MinX2
				
				If wx0 > 0 Then
					StartDeform((False))
					ClearOperation()
					For	Each MyMf In MfCollection(mfPage)
						If MyMf.Selected And MyMf.NoParent Then
							MyMf.AlignWidth(wx0)
							bEditFlag = True
						End If
					Next MyMf
					EndDeform()
				End If
				
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					GuideYFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("オブジェクトのガイド線に近い側を垂直ガイド線に合わせます。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_WIDTHALIGN, 0) = MsgBoxResult.Cancel Then
						GuideYFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideYFlag = 0
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				' Guide mode starts the deform without any positive-size check.
				StartDeform((False))
				ClearOperation()
				
				For	Each MyMf In MfCollection(mfPage)
					With MyMf
						If .Selected And .NoParent Then
							' The edge nearer the guide is the one that moves, and ties go to the
							' right edge. With MinX2 = 10, MaxX2 = 30 and guide 50: 20 <= 40, so
							' AlignWidth(40), the span from the left edge. With guide 0: 30 > 10,
							' so AlignWidthRight(30), the span from the right edge.
							If System.Math.Abs(.MaxX2 - pubGuideX) <= System.Math.Abs(.MinX2 - pubGuideX) Then
								.AlignWidth(System.Math.Abs(pubGuideX - .MinX2))
							Else
								.AlignWidthRight(System.Math.Abs(pubGuideX - .MaxX2))
							End If
							bEditFlag = True
						End If
					End With
				Next MyMf
				
				EndDeform()
				
		End Select
		
		Redraw((False))
		
	End Sub
	
	Private Sub MenuAlignHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignHeight.Click
		StartMenuF2(sender, "")
		On Error Resume Next
		
		DoMenuHeightAlign()
		
		EndMenu()
	End Sub
	
	Private Sub DoMenuHeightAlign()
		Dim MyMf As MfMake
		Dim wx, wy As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				wy = 0
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						' Here wx holds each target's height and wy the largest height so far.
						wx = MyMf.MaxY2 - MyMf.MinY2
						If wx > wy Then wy = wx
					End If
				Next MyMf
				If wy > 0 Then
					StartDeform((False))
					ClearOperation()
					For	Each MyMf In MfCollection(mfPage)
						If MyMf.Selected And MyMf.NoParent Then
							MyMf.AlignHeight(wy)
							bEditFlag = True
						End If
					Next MyMf
					EndDeform()
				End If
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				wy = MfActive.MaxY2 - MfActive.MinY2
				
				If wy > 0 Then
					StartDeform((False))
					ClearOperation()
					For	Each MyMf In MfCollection(mfPage)
						If MyMf.Selected And MyMf.NoParent Then
							MyMf.AlignHeight(wy)
							bEditFlag = True
						End If
					Next MyMf
					EndDeform()
				End If
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					GuideXFlag = 1
					Redraw((False))
					frmMsgBox.SetFeedback()
					If GMsgBox("オブジェクトのガイド線に近い側を水平ガイド線に合わせます。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_HEIGHTALIGN, 0) = MsgBoxResult.Cancel Then
						GuideXFlag = 0
						Redraw((False))
						Exit Sub
					End If
					GuideXFlag = 0
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				StartDeform((False))
				ClearOperation()
				
				For	Each MyMf In MfCollection(mfPage)
					With MyMf
						If .Selected And .NoParent Then
							' Same nearest-edge rule as for widths, but vertical: when MaxY2 is at
							' least as close, AlignHeight gets the span from MinY2 to the guide;
							' otherwise AlignHeightBottom gets the span from MaxY2.
							If System.Math.Abs(.MaxY2 - pubGuideY) <= System.Math.Abs(.MinY2 - pubGuideY) Then
								.AlignHeight(System.Math.Abs(pubGuideY - .MinY2))
							Else
								.AlignHeightBottom(System.Math.Abs(pubGuideY - .MaxY2))
							End If
							bEditFlag = True
						End If
					End With
				Next MyMf
				
				EndDeform()
				
		End Select
		Redraw((False))
	End Sub
	
	Private Sub MenuAlignWidthAndHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignWidthAndHeight.Click
		StartMenuF2(sender, "")
		On Error Resume Next
		
		DoMenuSizeAlign()
		
		EndMenu()
	End Sub
	
	Private Sub DoMenuSizeAlign()
		Dim MyMf As MfMake
		Dim wx, wy, wx0, wy0 As Single
		
		Select Case nAlignMode
			Case AlignModeConstants.ALIGNMODE_SELECT 
				wx0 = 0
				wy0 = 0
				For	Each MyMf In MfCollection(mfPage)
					If MyMf.Selected And MyMf.NoParent Then
						wx = MyMf.MaxX2 - MyMf.MinX2
						If wx > wx0 Then wx0 = wx
						wy = MyMf.MaxY2 - MyMf.MinY2
						If wy > wy0 Then wy0 = wy
					End If
				Next MyMf
				' Both the largest width and the largest height must be positive; if either is 0,
				' no object is resized.
				If (wx0 > 0) And (wy0 > 0) Then
					StartDeform((False))
					ClearOperation()
					For	Each MyMf In MfCollection(mfPage)
						If MyMf.Selected And MyMf.NoParent Then
							MyMf.AlignSize(wx0, wy0)
							bEditFlag = True
						End If
					Next MyMf
					EndDeform()
				End If
				
			Case AlignModeConstants.ALIGNMODE_ACTIVE 
				If MfActive Is Nothing Then
					MsgNoActiveObject(1)
					Exit Sub
				End If
				
				With MfActive
					wx0 = .MaxX2 - .MinX2
					wy0 = .MaxY2 - .MinY2
				End With
				If (wx0 > 0) And (wy0 > 0) Then
					StartDeform((False))
					ClearOperation()
					For	Each MyMf In MfCollection(mfPage)
						If MyMf.Selected And MyMf.NoParent Then
							MyMf.AlignSize(wx0, wy0)
							bEditFlag = True
						End If
					Next MyMf
					EndDeform()
				End If
				
			Case AlignModeConstants.ALIGNMODE_GUIDE 
				If pubGuideShow = False Then
					MsgNoGuide(CStr(1))
					Exit Sub
				End If
				
				If bNoConfirmAlign = False Then
					' This dialog sets no guide flag and triggers no redraw while it is shown.
					frmMsgBox.SetFeedback()
					If GMsgBox("オブジェクトのガイド線に近い側を水平及び垂直ガイド線に合わせます。", MsgBoxStyle.OkCancel, "", My.Resources.MSG_SIZEALIGN, 0) = MsgBoxResult.Cancel Then Exit Sub
					bNoConfirmAlign = frmMsgBox.Checked()
				End If
				
				StartDeform((False))
				ClearOperation()
				
				For	Each MyMf In MfCollection(mfPage)
					With MyMf
						If .Selected And .NoParent Then
							' Picks one of four calls by applying the nearest-edge test separately
							' on each axis. For example, with MinX2 = 10, MaxX2 = 30, MinY2 = 5,
							' MaxY2 = 15 and the guides at (0, 40): on X, 30 > 10 takes the right
							' branch; on Y, 25 <= 35. The result is AlignSizeRight(30, 35).
							If System.Math.Abs(.MaxX2 - pubGuideX) <= System.Math.Abs(.MinX2 - pubGuideX) Then
								If System.Math.Abs(.MaxY2 - pubGuideY) <= System.Math.Abs(.MinY2 - pubGuideY) Then
									.AlignSize(System.Math.Abs(pubGuideX - .MinX2), System.Math.Abs(pubGuideY - .MinY2))
								Else
									.AlignSizeBottom(System.Math.Abs(pubGuideX - .MinX2), System.Math.Abs(pubGuideY - .MaxY2))
								End If
							Else
								If System.Math.Abs(.MaxY2 - pubGuideY) <= System.Math.Abs(.MinY2 - pubGuideY) Then
									.AlignSizeRight(System.Math.Abs(pubGuideX - .MaxX2), System.Math.Abs(pubGuideY - .MinY2))
								Else
									.AlignSizeRightBottom(System.Math.Abs(pubGuideX - .MaxX2), System.Math.Abs(pubGuideY - .MaxY2))
								End If
							End If
							bEditFlag = True
						End If
					End With
				Next MyMf
				
				EndDeform()
				
		End Select
		Redraw((False))
	End Sub
	
	Private Sub MenuAlignHorzEqual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignHorzEqual.Click
		StartMenuF2(sender, "")
		' Any exception from DoMenuEven is discarded so that EndMenu still runs. The other
		' handlers get the same effect from On Error Resume Next placed after StartMenuF2.
		Try 
			' Passes 0 for the horizontal command and 1 for the vertical one.
			DoMenuEven(0)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	
	Private Sub MenuAlignVertEqual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlignVertEqual.Click
		StartMenuF2(sender, "")
		Try 
			DoMenuEven(1)
		Catch ex As Exception
		End Try
		EndMenu()
	End Sub
	
	''' <summary>
	''' Copies items 1 to Count of cIn into cSorted from index 1 up, so cSorted must have an upper
	''' bound of at least Count. Backward bubble passes repeat until a pass makes no swap, giving
	''' ascending CenterX2. Equal centres are never swapped, so they keep their input order. For
	''' example, centres 30, 10, 20 become 10, 30, 20 on the first pass, 10, 20, 30 on the second,
	''' and the third pass stops.
	''' </summary>
	Private Sub SortHorz(ByRef cIn As MfPageObj, ByRef cSorted() As MfMake)
		Dim c As MfMake
		Dim i, j As Integer
		Dim bReSort As Boolean
		
		j = cIn.Count
		For i = 1 To j
			cSorted(i) = cIn.Item(i)
		Next 
		Do 
			bReSort = False
			For i = j - 1 To 1 Step -1
				' The strict comparison is what keeps equal centres in place; with a Count of 0 or
				' 1 this loop never runs.
				If cSorted(i).CenterX2 > cSorted(i + 1).CenterX2 Then
					c = cSorted(i)
					cSorted(i) = cSorted(i + 1)
					cSorted(i + 1) = c
					bReSort = True
				End If
			Next 
		Loop While bReSort
	End Sub
	
	''' <summary>
	''' Same copy and bubble sort as SortHorz, ordering by CenterY2 instead.
	''' </summary>
	Private Sub SortVert(ByRef cIn As MfPageObj, ByRef cSorted() As MfMake)
		Dim c As MfMake
		Dim i, j As Integer
		Dim bReSort As Boolean
		
		j = cIn.Count
		For i = 1 To j
			cSorted(i) = cIn.Item(i)
		Next 
		Do 
			bReSort = False
			For i = j - 1 To 1 Step -1
				If cSorted(i).CenterY2 > cSorted(i + 1).CenterY2 Then
					c = cSorted(i)
					cSorted(i) = cSorted(i + 1)
					cSorted(i + 1) = c
					bReSort = True
				End If
			Next 
		Loop While bReSort
	End Sub
End Class
