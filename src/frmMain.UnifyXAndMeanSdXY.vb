' Two editing commands for line objects on the current page. The first aligns the X coordinates of
' corresponding vertices across several lines. It can copy them from one chosen line or set them
' to their mean. The second averages the XY coordinates of selected lines and can add error bars.
' It builds a new group that holds the mean polyline, its marker and optional error-bar lines. The
' menu handlers wrap the work between StartMenuF2 and EndMenu. The page collection, the active
' object, bEditFlag and the remembered confirmation answer are shared state that these routines
' read and update.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Lines are gathered from selected top-level objects, and a selected line group contributes
	''' each of its children. The command needs at least two lines with equal vertex counts.
	''' </summary>
	Private Sub DoMenuUnifyXAxis()
		
		Dim i, j, k As Integer
		Dim MfM As MfMake
		Dim MfL As MfPageObj
		MfL = New MfPageObj
		
		For Each MfM In MfCollection(MfPage)
			With MfM
				If .Selected And .NoParent Then
					If .FigType = FigTypeConstants.FIG_LINE Then
						MfL.Add(MfM, Nothing, Nothing, Nothing)
					ElseIf .IsGroupLine Then 
						For Each MfDm As MfMake In .Children
							MfL.Add(MfDm, Nothing, Nothing, Nothing)
						Next MfDm
					End If
				End If
			End With
		Next MfM
		
		i = MfL.Count
		
		If i < 2 Then
			GMsgBox("このコマンドは複数の直線オブジェクトの対応するデータ点のX座標を揃えます。<BR>複数の直線オブジェクトまたはグループ化された直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		MfM = MfL.Item(1)
		k = MfM.DataCount
		
		' k starts as the first line's vertex count, and any mismatch resets it to 0 as a flag. A
		' first line with no vertices also ends here with k = 0.
		For j = 2 To i
			If k <> MfL.Item(j).DataCount Then
				k = 0
				Exit For
			End If
		Next 
		
		If k = 0 Then
			GMsgBox("選択された直線オブジェクトの頂点数が異なります。<BR>X座標を統一するには、頂点数が同じでなければなりません。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		Dim f() As Single
		
		MfM.RetrieveDataX(f, k)
		
		Dim bSameX, bCheckGCP, bConfirmed As Boolean
		
		' bSameX becomes True as soon as one line's X values differ from the first line's X values
		' in f, compared with zero tolerance. It stays False only when nothing would change.
		For Each MfM2 As MfMake In MfL
			If Not MfM2.CompareDataX(f, k, 0) Then
				bSameX = True
				Exit For
			End If
		Next MfM2
		
		If Not bSameX Then
			GMsgBox("選択されたオブジェクトの対応するデータ点のX座標はすべて同じです。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		
		' The active-object option is offered only when the active object is itself a single line.
		If Not MfActive Is Nothing Then bCheckGCP = MfActive.FigType = FigTypeConstants.FIG_LINE
		
		Dim strTypeName As String
		strTypeName = "オブジェクトのX座標に揃える"
		
		Dim nChoice As Integer
		If bCheckGCP Then
			nChoice = ChooseBox("X座標の統一", "アクティブ" & strTypeName & "(&A)*", "最も背面の直線" & strTypeName & "(&B)", "最も前面の直線" & strTypeName & "(&F)", "選択された直線オブジェクトのX座標の平均値に揃える(&M)", "キャンセル#")
			If nChoice < 0 Or nChoice > 3 Then Exit Sub
		Else
			nChoice = ChooseBox("X座標の統一", "最も背面の直線" & strTypeName & "(&B)*", "最も前面の直線" & strTypeName & "(&F)", "選択された直線オブジェクトのX座標の平均値に揃える(&M)", "キャンセル#")
			' Without the active option the dialog indexes start one lower, so they are shifted to
			' match Cases 1 to 3. For example, picking the mean option returns 2, which becomes 3.
			If nChoice < 0 Or nChoice > 2 Then Exit Sub
			nChoice += 1
		End If
		
		Dim l As Integer
		Select Case nChoice
			Case 0
				MfActive.RetrieveDataX(f, k)
			Case 1
				' Choice 1 takes the first collected line and choice 2 takes the last one,
				' matching the backmost and frontmost wording.
				MfL.Item(1).RetrieveDataX(f, k)
			Case 2
				MfL.Item(i).RetrieveDataX(f, k)
			Case 3
				' f is cleared to k zeros and receives the accumulated X values, which are then
				' divided by l. If l is still 0, nothing was accumulated and the command stops
				' before dividing.
				ReDim f(k - 1)
				For Each MfM In MfL
					MfM.CumulateDataX(f, k, l)
				Next MfM
				If l = 0 Then Exit Sub
				For j = 0 To k - 1
					f(j) /= l
				Next j
		End Select
		
		Dim m, n As Single
		
		' n starts at 0 and keeps the largest displacement of any line from f. A displacement of
		' 0.25, for example, is at least 0.1 and triggers the confirmation prompt.
		For Each MfM In MfL
			m = MfM.MaxDisplacementX(f, k)
			If m > n Then n = m
		Next MfM
		
		If n >= 0.1 Then
			If GMsgBox("X座標の最大のずれは" & n & "です。<BR>X座標の統一を続行します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
			' After the user has confirmed the shift, the closing "done" message is suppressed.
			bConfirmed = True
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' The undo point is taken before ReplaceX so that undo restores the original X values.
		SetUndo(Nothing)
		
		For Each MfM In MfL
			MfM.ReplaceX(f, k)
		Next MfM
		
		Redraw(False)
		
		bEditFlag = True
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Not bConfirmed Then GMsgBox("X座標を統一しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
	End Sub
	
	Private Sub MenuMeanSDXY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMeanSDXY.Click
		StartMenuF2(sender, "")
		
		' Errors are ignored from here so that EndMenu still runs after a failure inside the
		' command.
		On Error Resume Next
		
		DoMenuMeanData()
		
		EndMenu()
	End Sub
	
	''' <summary>
	''' With exactly one selected object that is the active line group, the averaging is run once
	''' through the dialog. Other top-level groups with the same child count can then receive the
	''' same settings. In every other case the command runs once on the selection.
	''' </summary>
	Private Sub DoMenuMeanData()
		
		Dim i As Integer
		Dim MfM As MfMake
		Dim MfL As MfPageObj
		MfL = New MfPageObj
		Dim bIsActive As Boolean
		Dim c As Integer
		
		For Each MfM In MfCollection(MfPage)
			With MfM
				If .Selected AndAlso .NoParent Then
					i = i + 1
					If MfM Is MfActive Then bIsActive = True
				End If
			End With
		Next MfM
		
		If bIsActive AndAlso i = 1 AndAlso MfActive.IsGroupLine Then
			Dim srtTarget As String
			srtTarget = MfActive.Key
			c = MfActive.ChildrenCount
			If DoMenuMeanDataSub(False) = True Then
				' Similar groups are searched only when the group has more than three children. A
				' candidate must be a different group whose children's X values are not all the
				' same within 0.1 and whose children have equal vertex counts.
				If c > 3 Then
					For Each MfM In MfCollection(MfPage)
						If MfM.NoParent Then
							If MfM.IsGroupLine Then
								If MfM.ChildrenCount = c Then
									If MfM.Key <> srtTarget Then
										If MfM.IsChildrenXSame(0.1) = False Then
											If MfM.IsChildrenDataCountSame Then
												MfL.Add(MfM, Nothing, Nothing, Nothing)
											End If
										End If
									End If
								End If
							End If
						End If
					Next MfM
				End If
				
				If MfL.Count > 0 Then
					' nResult_MeanSD and bNoConfirm_MeanSD persist between calls. Once the
					' checkbox is ticked, the earlier answer is reused without asking again.
					If Not bNoConfirm_MeanSD Then
						frmMsgBox.SetFeedback()
						nResult_MeanSD = GMsgBox("同じ数の直線オブジェクトからなるグループに同じ処理を適用しますか", MsgBoxStyle.YesNo, "", Nothing, 0)
						bNoConfirm_MeanSD = frmMsgBox.Checked
					End If
					
					If nResult_MeanSD = MsgBoxResult.Yes Then
						For Each MfM In MfL
							' Each group is made the only selection and the active object, because
							' DoMenuMeanDataSub works from the selection. DoEvents lets the wait
							' cursor appear, and the loop stops at the first group that fails.
							ClearSelection()
							SetMfActive(MfM, True)
							System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
							System.Windows.Forms.Application.DoEvents()
							' Passing True skips the dialog and reuses the settings left in
							' frmMeanSDXY by the first run.
							If Not DoMenuMeanDataSub(True) Then
								Exit For
							End If
						Next MfM
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
						Exit Sub
					End If
				End If
			End If
		Else
			DoMenuMeanDataSub(False)
		End If
		
	End Sub
	
	''' <summary>
	''' Returns True only when the result objects were created. Every cancel or validation failure
	''' returns the default False.
	''' </summary>
	Private Function DoMenuMeanDataSub(Optional ByVal bSkipDialog As Boolean = False) As Boolean
		
		Dim i, j, k, l, n As Integer
		Dim bNotLine As Boolean
		Dim MfL As MfPageObj
		MfL = New MfPageObj
		Dim MfM As MfMake
		Dim MfM1 As MfMake
		Dim x(), y() As Single
		Dim m As Integer
		Dim XGr As MfMake
		
		For Each MfM In MfCollection(MfPage)
			With MfM
				If .Selected And .NoParent Then
					If Not .IsLineOrLineGroup Then
						bNotLine = True
						Exit For
					End If
				End If
			End With
		Next MfM
		
		Dim nChoice As Integer
		If bNotLine Then
			frmMsgBox.SetHtmlHelp("meansdxy")
			nChoice = GMsgBox("選択オブジェクトには直線オブジェクト及びグループ化された直線以外のオブジェクトが含まれています。<BR>直線オブジェクト及びグループ化された直線だけを対象にコマンドを実行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
			If nChoice <> MsgBoxResult.Yes Then Exit Function
		End If
		
		' Selected objects that are not top-level lines or line groups are deselected. The
		' remaining selection then equals the working list MfL.
		For Each MfM In MfCollection(MfPage)
			With MfM
				If .Selected Then
					If .NoParent And .IsLineOrLineGroup Then
						MfL.Add(MfM, Nothing, Nothing, Nothing)
					Else
						.Selected = False
					End If
				End If
			End With
		Next MfM
		
		If MfL.Count > 0 Then
			' k and l are seeded with the first item's vertex count and passed to RangeDataCount
			' for every item. The message below treats k as the smallest count and l as the
			' largest, and a False result clears k.
			MfL.Item(1).RetrieveDataX(x, k)
			l = k
			
			For Each MfM In MfL
				If Not MfM.RangeDataCount(k, l) Then
					k = 0
					Exit For
				End If
			Next MfM
		End If
		
		If k > 0 Then
			If k <> l Then
				nChoice = GMsgBox("選択された直線オブジェクトの頂点数が異なります(" & k & "～" & l & ")。<BR>始点側から最も少ない頂点数に合わせて処理を続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
				If nChoice <> MsgBoxResult.Yes Then Exit Function
			End If
			
			' The arrays are sized to the smallest count k, so only the first k vertices from the
			' start side are averaged. Afterwards m is used as the number of accumulated lines.
			ReDim x(k - 1)
			ReDim y(k - 1)
			
			For Each MfM In MfL
				If Not MfM.CumulateDataXY(x, y, k, m) Then
					k = 0
					Exit For
				End If
			Next MfM
		End If
		
		If k = 0 Then
			frmMsgBox.SetHtmlHelp("meansdxy")
			GMsgBox("XY座標の平均値と誤差を求めるには、頂点数が同じである複数の直線オブジェクトまたは直線のグループを選択してからコマンドを実行してください。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
			Exit Function
		End If
		
		Dim h As DialogResult
		
		Dim bMakeOrgClone As Boolean
		Dim MkrPosE, MkrPosV As Integer
		Dim ErrLen, MkrSize As Single
		
		CenterAlign(frmMeanSDXY, DLG_VERTPOS.DVP_Center)
		
		With frmMeanSDXY
			If bSkipDialog Then
				h = DialogResult.OK
			Else
				h = .ShowDialog(Me)
			End If
			If h <> DialogResult.OK Then Exit Function
			
			' j ends as the index of the checked mode button, and 0 means means only, with no
			' error bars.
			For i = 0 To UBound(.optMode)
				If .optMode(i).Checked Then j = i
			Next i
			
			bMakeOrgClone = .chkOrgObject.Checked
			
			MkrPosE = .cmbErrorBar.SelectedIndex
			MkrPosV = .cmbErrorBarX.SelectedIndex
			ErrLen = Eval(.cmbErrorLen.Text).Real
			MkrSize = Eval(.cmbMarkerSize.Text).Real
		End With
		
		If Not bSkipDialog Then
			' The chosen settings are copied to frmMeanSD so that its dialog opens with the same
			' values.
			With frmMeanSD
				.optMode(j).Checked = True
				.cmbErrorLen.Text = ErrLen
				.cmbMarkerSize.Text = MkrSize
				.chkOrgObject.Checked = bMakeOrgClone
			End With
		End If
		
		' When only one line was accumulated, the result is built by SingleMeanSD instead of the
		' multi-line path below.
		If m = 1 Then
			If Not bSkipDialog Then SetUndo(Nothing)
			SingleMeanSD(j, MkrPosV, MkrPosE, ErrLen, MkrSize, x, y, k)
			If bMakeOrgClone Then
				For Each MfM1 In MfL
					MfM1.Selected = False
				Next MfM1
			Else
				For Each MfM1 In MfL
					RemoveMfItem(MfM1, True)
				Next MfM1
			End If
			bEditFlag = True
			Redraw(False)
			DoMenuMeanDataSub = True
		Else
			Dim MfLpg As MfPageObj
			MfLpg = New MfPageObj
			
			' Groups are flattened into their child lines so that every pair of lines can be
			' checked for identical data before averaging.
			For Each MfM In MfL
				If MfM.FigType = FigTypeConstants.FIG_GROUP Then
					For Each MfDm As MfMake In MfM.Children
						MfLpg.Add(MfDm, Nothing, Nothing, Nothing)
					Next MfDm
				Else
					MfLpg.Add(MfM, Nothing, Nothing, Nothing)
				End If
			Next MfM
			
			Dim bSamePos As Boolean
			
			For n = 1 To MfLpg.Count - 1
				MfM1 = MfLpg.Item(n)
				For i = n + 1 To MfLpg.Count
					If MfM1.IsDataSameAs(MfLpg.Item(i)) Then
						bSamePos = True
						Exit For
					End If
				Next i
				
				If bSamePos Then Exit For
			Next n
			
			If bSamePos Then
				If GMsgBox("データ点が同じ折れ線が含まれている可能性があります。<BR>処理を続行しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) <> MsgBoxResult.Yes Then Exit Function
			End If
			
			' XGr is kept only when the sole item is a group, or when every item is a group with
			' the same MinX, MaxX, MinY and MaxY. Its extent is then passed to the new group's
			' GroupComplete.
			If MfL.Count = 1 Then
				If MfL.Item(1).FigType = FigTypeConstants.FIG_GROUP Then XGr = MfL.Item(1)
			ElseIf MfL.Count > 1 Then 
				If MfL.Item(1).FigType = FigTypeConstants.FIG_GROUP Then
					XGr = MfL.Item(1)
					For Each MfM In MfL
						With MfM
							If .FigType <> FigTypeConstants.FIG_GROUP Then
								XGr = Nothing
								Exit For
							ElseIf .MinX <> XGr.MinX OrElse .MaxX <> XGr.MaxX Then 
								XGr = Nothing
								Exit For
							ElseIf .MinY <> XGr.MinY OrElse .MaxY <> XGr.MaxY Then 
								XGr = Nothing
								Exit For
							End If
						End With
					Next MfM
				End If
			End If
			
			Dim strMsg As String
			
			If Not bSkipDialog Then
				strMsg = ""
				If j <> 0 Then strMsg = "と誤差"
				If GMsgBox(m & "個の直線のXY座標の平均値" & strMsg & "を計算します。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then Exit Function
			End If
			
			Dim MfMkr, MfOrgMkr As MfMake
			Dim PenColor, AxisColor As Integer
			
			' Colours come from the first item. The error-bar colour uses the marker's line colour
			' when a marker exists and the pen colour otherwise.
			MfOrgMkr = GetLineMarker(MfL.Item(1))
			PenColor = GetLineColor(MfL.Item(1))
			
			If MfOrgMkr Is Nothing Then
				AxisColor = PenColor
			Else
				AxisColor = MfOrgMkr.LineColor
			End If
			
			If Not bSkipDialog Then SetUndo(Nothing)
			
			' The per-vertex sums become means. For example, X sums of 6 over m = 3 lines give 2.
			For i = 0 To k - 1
				x(i) /= m
				y(i) /= m
			Next i
			
			Dim dX1(), dY1() As Single
			
			ReDim dX1(k - 1)
			ReDim dY1(k - 1)
			
			' dX1 and dY1 receive per-vertex sums that the Select Case below divides and
			' square-roots, so they are treated as sums of squared deviations from the means.
			For Each MfM In MfL
				If Not MfM.VarianceDataXY(dX1, x, dY1, y, k) Then
					Exit For
				End If
			Next MfM
			
			' With a sum of 12 over m = 4 lines, mode 1 gives sqrt(12/3) = 2 and mode 2 gives
			' sqrt(12/4) ≈ 1.73. Mode 3 gives 2/sqrt(4) = 1, and mode 4 multiplies that by the
			' value Eval returns for inv_t with 3 degrees of freedom.
			Select Case j
				Case 1
					For i = 0 To k - 1
						dX1(i) = Sqrt(dX1(i) / (m - 1))
						dY1(i) = Sqrt(dY1(i) / (m - 1))
					Next i
				Case 2
					For i = 0 To k - 1
						dX1(i) = Sqrt(dX1(i) / m)
						dY1(i) = Sqrt(dY1(i) / m)
					Next i
				Case 3
					For i = 0 To k - 1
						dX1(i) = Sqrt(dX1(i) / (m - 1)) / Sqrt(m)
						dY1(i) = Sqrt(dY1(i) / (m - 1)) / Sqrt(m)
					Next i
				Case 4
					For i = 0 To k - 1
						dX1(i) = Sqrt(dX1(i) / (m - 1)) / Sqrt(m) * Eval("inv_t(0.025," & (m - 1) & ")").Real
						dY1(i) = Sqrt(dY1(i) / (m - 1)) / Sqrt(m) * Eval("inv_t(0.025," & (m - 1) & ")").Real
					Next i
			End Select
			
			Dim MfGrp As MfMake
			
			MfGrp = New MfMake
			MfGrp.FigType = FigTypeConstants.FIG_GROUP
			
			CopyStyle(MfGrp, MfTemplate)
			
			If j <> 0 Then
				Dim GrSub As MfMake
				
				GrSub = New MfMake
				GrSub.FigType = FigTypeConstants.FIG_GROUP
				CopyStyle(GrSub, MfTemplate)
				
				' Each vertex gets two lines. The first is a Y bar that runs down (0), up (1) or
				' both ways (2) per MkrPosE. The second is an X bar that runs right (0), left (1)
				' or both ways (2) per MkrPosV. Each line is registered on the page and also added
				' to GrSub.
				For i = 0 To k - 1
					MfM1 = New MfMake
					CopyStyle(MfM1, MfTemplate)
					With MfM1
						.FigType = FigTypeConstants.FIG_LINE
						.GeometricPen = GeometricPenConstants.GPEN_RECT
						.LineStyle = LineStyleConstants.Solid
						.LineColor = AxisColor
						.PointStr = frmLine.txtPoints.Text
						.DistanceStr = frmLine.txtDistance.Text
						.PointMode = InterpolateConstants.INTP_BYPOINTS
						Select Case MkrPosE
							Case 0
								.AddData(x(i), y(i))
								.ForceAddData(x(i), y(i) - dY1(i))
								.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
							Case 1
								.AddData(x(i), y(i))
								.ForceAddData(x(i), y(i) + dY1(i))
								.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
							Case 2
								.AddData(x(i), y(i) - dY1(i))
								.ForceAddData(x(i), y(i) + dY1(i))
								.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
						End Select
						.CalcPoints(False)
						.ArrowLength = ErrLen
						.IsLineMarker = True
					End With
					AddMfItem(MfM1)
					GrSub.Children.Add(MfM1, Nothing, Nothing, Nothing)
					
					MfM1 = New MfMake
					CopyStyle(MfM1, MfTemplate)
					With MfM1
						.FigType = FigTypeConstants.FIG_LINE
						.GeometricPen = GeometricPenConstants.GPEN_RECT
						.LineStyle = LineStyleConstants.Solid
						.LineColor = AxisColor
						.PointStr = frmLine.txtPoints.Text
						.DistanceStr = frmLine.txtDistance.Text
						.PointMode = InterpolateConstants.INTP_BYPOINTS
						Select Case MkrPosV
							Case 0
								.AddData(x(i), y(i))
								.ForceAddData(x(i) + dX1(i), y(i))
								.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
							Case 1
								.AddData(x(i), y(i))
								.ForceAddData(x(i) - dX1(i), y(i))
								.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
							Case 2
								.AddData(x(i) - dX1(i), y(i))
								.ForceAddData(x(i) + dX1(i), y(i))
								.ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
						End Select
						.CalcPoints(False)
						.ArrowLength = ErrLen
						.IsLineMarker = True
					End With
					AddMfItem(MfM1)
					GrSub.Children.Add(MfM1, Nothing, Nothing, Nothing)
				Next i
				
				GrSub.GroupComplete(0, 0, 0, 0)
				AddMfItem(GrSub)
				MfGrp.Children.Add(GrSub, Nothing, Nothing, Nothing)
			End If
			
			' The marker copies the first item's marker shape and fill, or defaults to a filled
			' ellipse in the pen colour. A size of 0 becomes 10.
			MfMkr = New MfMake
			With MfMkr
				.FigType = FigTypeConstants.FIG_FUNDAMENTAL
				.IsLineMarker = True
				If MfOrgMkr Is Nothing Then
					.FundType = "ellipse"
					.Isotropic = True
					.LineColor = PenColor
					.LineWidth = 1
					.LineStyle = LineStyleConstants.Solid
					.FillColor = PenColor
					.FillStyle = FillStyleConstants.FSSolid
				Else
					.FundType = MfOrgMkr.FundType
					.Isotropic = MfOrgMkr.Isotropic
					.LineColor = MfOrgMkr.LineColor
					.LineWidth = MfOrgMkr.LineWidth
					.LineStyle = LineStyleConstants.Solid
					.FillColor = MfOrgMkr.FillColor
					.FillStyle = MfOrgMkr.FillStyle
				End If
				If MkrSize = 0 Then MkrSize = 10
				.SetDiagonal(0, MkrSize, MkrSize, 0, False)
				.CalcPoints(False)
			End With
			
			MfM1 = New MfMake
			CopyStyle(MfM1, MfTemplate)
			With MfM1
				.FigType = FigTypeConstants.FIG_LINE
				.LineColor = PenColor
				For i = 0 To k - 1
					.AddData(x(i), y(i))
				Next i
				.CalcPoints(False)
			End With
			
			' The marker becomes a child of the mean line with MfParent set, which attaches it to
			' that line.
			MfM1.Children.Add(MfMkr, Nothing, Nothing, Nothing)
			MfMkr.MfParent = MfM1
			
			AddMfItem(MfMkr)
			AddMfItem(MfM1)
			
			MfGrp.Children.Add(MfM1, Nothing, Nothing, Nothing)
			
			Dim rf As MfMake
			
			If XGr Is Nothing Then
				MfGrp.GroupComplete(0, 0, 0, 0)
			Else
				rf = XGr
				With rf
					MfGrp.GroupComplete(.MinX, .MinY, .MaxX, .MaxY)
				End With
			End If
			
			' The new group becomes the selected, active object. The source objects are then
			' either deselected and kept, or removed, depending on the checkbox.
			MfGrp.Selected = True
			
			AddMfItem(MfGrp)
			SetMfActive(MfGrp, True)
			
			If bMakeOrgClone Then
				For Each MfM1 In MfL
					MfM1.Selected = False
				Next MfM1
			Else
				For Each MfM1 In MfL
					RemoveMfItem(MfM1, True)
				Next MfM1
			End If
			
			bEditFlag = True
			Redraw(False)
			DoMenuMeanDataSub = True
		End If
		
	End Function
	
	Private Sub MenuHVCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHVCorrect.Click
		StartMenuF2(sender, "")
		
		' The same wrapper pattern applies here: errors are ignored so that EndMenu runs after
		' DoMenuAlignHV.
		On Error Resume Next
		
		DoMenuAlignHV()
		
		EndMenu()
	End Sub
	
End Class
