' Creates and edits bar-graph objects on the current page through the frmBarGraph dialog. BarGraph
' fills the dialog from MfActive when editing, or from the dragged rectangle between MoveX/MoveY
' and X/Y when creating. On OK it writes the dialog back into a new or existing MfMake, or, in
' paste mode, builds one bar or a group of spaced bars from a numeric clipboard block. SwapRowCol
' transposes that block, and the link to a source table is kept in LimZ1Str.
' MenuToolBargraph_Click sets FundExtra to the bar-graph mode and starts the fundamental-figure
' task, and AnySelection reports whether any top-level object on the page is selected.
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'return true: graph created.
	Private Function BarGraph(ByVal ConvertMode As ConvertModeConstants, ByVal X As Single, ByVal Y As Single) As Boolean
		' CONVERT_NODIALOG does nothing and returns False; every cancel below jumps to Wend2, so
		' the result is True only where it is set explicitly.
		If (ConvertMode <> ConvertModeConstants.CONVERT_NODIALOG) Then
			With frmBarGraph
				If (ConvertMode = ConvertModeConstants.CONVERT_SHOWDIALOG) Then
					' Static, so the value persists across calls; it is passed to ChooseBox2 each
					' time.
					Static nBarGraphChoice As Integer
					
					' A non-empty LimZ1Str marks a graph linked to a table, so the user first
					' picks: 0 edits the table data, 1 falls through to the style dialog, 2
					' unlinks, and any other value cancels.
					If (Len(MfActive.LimZ1Str) > 0) Then
						Dim ss As Integer
						ss = ChooseBox2(nBarGraphChoice, "棒グラフの設定", "データの編集(&D)", "軸とスタイルの設定(&S)", "リンクを解除(&L)", "キャンセル#")
						If (ss = 0) Then
							Dim ts As String
							ts = MfActive.LinkSource()
							Dim tp As Integer
							' The part before the first backslash is read as a page number and
							' compared with MfPage; the rest, trimmed and upper-cased, is matched
							' against table object names.
							tp = InStr(ts, "\")
							If (tp > 0) Then
								Dim t2 As Integer
								t2 = Val(ts.Substring(0, tp - 1))
								ts = Trim(UCase(Mid(ts, tp + 1)))
								If (t2 <> MfPage) Then
									If (GMsgBox("リンク元テーブルは別ページにあります。<BR>ページを移動しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) <> MsgBoxResult.Yes) Then GoTo Wend2
									PageTo(t2, False)
								End If
							End If
							
							Dim mfs As MfMake
							' Object names are compared upper-cased, so the match ignores case; if
							' no table matches, the method exits returning False.
							For Each mfs In MfCollection(MfPage)
								If (Not String.IsNullOrEmpty(mfs.ObjectName)) Then
									If (mfs.ObjectName.ToUpper() = ts) Then
										pubRange = New List(Of String)
										' The link range goes through pubRange, so EditTable can
										' change it; when it differs afterwards, the graph takes
										' the new range and is rebuilt.
										AddRange(MfActive.LimZ1Str)
										HilightTable(mfs)
										If (EditTable(mfs, ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0, 0)) Then
											If (MfActive.LimZ1Str <> pubRange.Item(0)) Then
												MfActive.LimZ1Str = pubRange.Item(0)
												UpdateBarGraph(MfActive)
											End If
											Redraw(False)
											BarGraph = True
										End If
										pubRange = Nothing
										GoTo Wend2
									End If
								End If
							Next mfs
							GoTo Wend2
						ElseIf (ss = 2) Then
							Dim nMf As MfMake = Nothing
							' An undo snapshot is taken before the link is removed.
							SetUndo(nMf)
							
							MfActive.LinkRemove()
							Redraw(False)
							bEditFlag = True
							GoTo Wend2
						ElseIf (ss <> 1) Then
							GoTo Wend2
						End If
					End If
					
					' While linked, the data text box is disabled, because the values come from
					' the table.
					.Linked = (Len(MfActive.LimZ1Str) > 0)
					.txtData.Enabled = (.Linked = False)
					
					.txtMin.Text = MfActive.BGMin
					.txtMax.Text = MfActive.BGMax
					.txtValue.Text = MfActive.BGValue
					.txtSD.Text = MfActive.BGStd
					.SetData(MfActive.LoopStr)
					.txtSDWidth.Text = MfActive.BGStdWidth
					.chkSwap.Checked = MfActive.ExchangeXY
					
					If (MfActive.AutoRange) Then
						Dim v As Single
						v = Eval(MfActive.BGMarkPos).Real
						' Truncates to three decimals by flooring, e.g. 1.23456 becomes 1.234 and
						' -1.2345 becomes -1.235.
						v = Int(1000 * v) / 1000
						.txtMarkPos.Text = v
					Else
						Dim st As String
						st = MfActive.BGMarkPos
						
						Dim hg As Single
						Using g As Graphics = picWork.CreateGraphics()
							Using f As Font = New Font(MfActive.FontName, MfActive.FontSize, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, MfActive.FontCharSet)
								hg = g.MeasureString("A", f).Height
								' The stored value is scaled by the height of an "A" in the
								' graph's font over the object's width and floored, e.g. height
								' 12, value 50, width 200 gives 3.
								.txtMarkPos.Text = CStr(Int(hg * Eval(st).Real / (MfActive.MaxX() - MfActive.MinX())))
							End Using
						End Using
					End If
					' BGStyle is a bit set: the low two bits pick the type option, 128 is
					' negative, 256 is circle and 512 is 3D; the 3D settings travel in cmd3D.Tag.
					.optType(MfActive.BGStyle And 3).Checked = True
					.chkNegative.Checked = ((MfActive.BGStyle And 128) <> 0)
					.chkCircle.Checked = ((MfActive.BGStyle And 256) <> 0)
					.Zukei = MfActive.BGZukei
					
					.txtMark.Text = MfActive.BGMark
					.KeepTextColor = ColorFromRGB(MfActive.TextColor)
					
					.chk3D.Checked = ((MfActive.BGStyle And 512) <> 0)
					If ((MfActive.BGStyle And 512) <> 0) Then
						.cmd3D.Tag = MfActive.CommentStr
					Else
						.cmd3D.Tag = Nothing
					End If
					
					.SizeX = MfActive.SizeX()
					.SizeY = MfActive.SizeY()
				Else
					.Linked = False
					
					Dim mfs As MfMake
					For Each mfs In MfCollection(MfPage)
						If (mfs.NoParent) Then
							If (mfs.FigType = FigTypeConstants.FIG_GROUP) Then
								If (mfs.FundType = "axis") Then
									' The product is zero or negative only when X lies between
									' MinX and MaxX inclusive, e.g. 10, 50 and X=30 gives
									' -20*20=-400.
									If ((mfs.MinX() - X) * (mfs.MaxX() - X) <= 0) Then
										' Y and MoveY must each equal the top or bottom edge of
										' the axis group; the first such axis supplies the Y
										' limits.
										If (mfs.MinY() = Y OrElse mfs.MaxY() = Y) Then
											If (mfs.MinY() = MoveY OrElse mfs.MaxY() = MoveY) Then
												.txtMin.Text = mfs.LimY1Str
												.txtMax.Text = mfs.LimY2Str
												Exit For
											End If
										End If
									End If
								End If
							End If
						End If
					Next mfs
					
					
					.SizeX = Math.Abs(MoveX - X)
					.SizeY = Math.Abs(MoveY - Y)
				End If
				.Tag = ""
				' Pasting is offered only when a new graph is being created.
				.chkPasteData.Enabled = (ConvertMode = ConvertModeConstants.CONVERT_NEW)
				If (.chkPasteData.Enabled = False) Then
					.chkPasteData.Checked = False
				End If
				CenterAlign(frmBarGraph, DLG_VERTPOS.DVP_Center)
				If (.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
					Application.DoEvents()
					
					Dim bLink As Boolean
					
					bLink = .Linked
					
					Dim nMf As MfMake = Nothing
					' The undo snapshot is taken before any change, even if the paste is cancelled
					' later.
					SetUndo(nMf)
					
					If (ConvertMode = ConvertModeConstants.CONVERT_NEW AndAlso .Tag = "PASTE") Then
						Dim bUseData As Boolean
						
						bUseData = .chkUseData.Checked
						
						Dim bSDSelector As Integer
						' The index of the last checked optSD button is kept.
						For i As Integer = 0 To UBound(.optSD)
							If (.optSD(i).Checked) Then
								bSDSelector = i
							End If
						Next i
						
						Dim nr, nc As Integer
						Dim ss(,) As String
						AnalyzeClipboard(nr, nc, ss)
						
						StartCheckNumeric()
						Dim bnan As Boolean
						
						' Empty cells are skipped; any non-empty cell that fails to evaluate sets
						' bnan, and Exit For leaves only the column loop.
						For i As Integer = 0 To nr - 1
							For k As Integer = 0 To nc - 1
								If (Len(ss(i, k)) > 0) Then
									Eval(ss(i, k))
									If (EvalError() <> 0) Then
										bnan = True
										Exit For
									End If
								End If
							Next k
						Next i
						EndCheckNumeric()
						
						If (bnan) Then
							GMsgBox("貼り付けるテキストに数値以外が含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							GoTo Wend2
						End If
						
						Dim CopyColor As Boolean
						Dim ts() As String
						Dim x1, y1, x2, y2 As Integer
						
						' pubCopySource is split on "|": page, table key, then the copied range
						' x1, y1, x2, y2.
						If (Len(pubCopySource) > 0) Then
							ts = Split(pubCopySource, "|")
							If (Val(ts(0)) = MfPage) Then
								Dim mfs As MfMake
								mfs = MfCollection(MfPage).Item(ts(1))
								If (mfs IsNot Nothing) Then
									
									Dim RefCols, RefRows As Integer
									
									frmSheet.xs.TableMode = True
									GetTableData(mfs, RefCols, RefRows, frmSheet.xs)
									
									x1 = CInt2(ts(2))
									y1 = CInt2(ts(3))
									x2 = CInt2(ts(4))
									y2 = CInt2(ts(5))
									CopyColor = True
									
									' The clipboard block must fit inside the copied range, e.g.
									' x1=2, x2=4 allows nc up to 3, since 2+3-1=4.
									If (x1 + nc - 1 > x2) Then
										CopyColor = False
									End If
									If (y1 + nr - 1 > y2) Then
										CopyColor = False
									End If
									If (CopyColor) Then
										With frmSheet.xs
											For p As Integer = 0 To nr - 1
												For k As Integer = 0 To nc - 1
													If (Len(ss(p, k)) > 0) Then
														'　既存のデータと異なるときは、クリップボードからの貼り付けとする。
														Dim v As String
														v = .CellTextEx(y1 + p, x1 + k, True)
														' Values are compared as Single; any differing cell
														' means the clipboard was not a plain copy of the
														' table, so no link is offered.
														If (CSng(Eval(ss(p, k)).Real) <> CSng(Eval(v).Real)) Then
															CopyColor = False
															Exit For
														End If
													End If
												Next k
												If (CopyColor = False) Then Exit For
											Next p
											.Clear(1, 1, False)
										End With
									End If
									If (CopyColor) Then
										Dim rep As Integer
										' 0 is link paste, 1 is normal paste and 2 is cancel.
										rep = ChooseBox("棒グラフの作成", "テーブルからリンク貼り付け(&L)*", "通常の貼り付け(&P)", "キャンセル#")
										If (rep = 2) Then GoTo Wend2
										If (rep = 0) Then
											' A link needs the table's object name; if none
											' exists, one is asked for, and cancelling that falls
											' back to a normal paste.
											If (Len(mfs.ObjectName) = 0) Then
												Dim Objname As String
												
												Objname = SetLinkObjname(ModifyObjname("TABLE", Nothing))
												If (Len(Objname) = 0) Then
													CopyColor = False
													ts(1) = ""
													
													GMsgBox("テーブルのオブジェクト名の設定がキャンセルされたので、通常の貼り付けを行います。", MsgBoxStyle.OkOnly, "", Nothing, 0)
												Else
													CopyColor = True
													mfs.ObjectName = Objname
													ts(1) = Objname
												End If
											Else
												CopyColor = True
												ts(1) = mfs.ObjectName
											End If
										ElseIf (rep = 1) Then
											CopyColor = False
										End If
									End If
								End If
							End If
						End If
						
						Dim bSwap As Boolean
						
						' A zero row count skips creation, leaving the result False.
						If (nr) Then
							Dim SHONE_DATA As String = "各列を1つの棒グラフのデータとする(&X)*"
							Dim MULTI_DATA As String = "各行を1つの棒グラフのデータとする(&Y)"
							
							' In raw-data mode each column becomes one bar's data; a single row is
							' transposed into one column, and a wider block lets the user pick
							' rows instead, by transposing.
							If (bUseData) Then
								If (nc = 1) Then
								ElseIf (nr = 1) Then
									SwapRowCol(nr, nc, ss)
								Else
									Dim sel As Integer
									sel = ChooseBox(Nothing, SHONE_DATA, MULTI_DATA, "キャンセル#")
									If (sel = 1) Then
										SwapRowCol(nr, nc, ss)
										bSwap = True
									ElseIf (sel) Then
										GoTo Wend2
									End If
								End If
							Else
								' In value mode the first row holds values and an optional second
								' row holds SDs; when nr is at most 2 and nc is greater than 2, no
								' prompt or swap occurs.
								If (nr <= 2 AndAlso nc <= 2) Then
									Dim sel As Integer
									sel = ChooseBox(Nothing, "1行目を平均値とする(&R)*", "1列目を平均値とする(&C)", "キャンセル#")
									If (sel = 1) Then
										SwapRowCol(nr, nc, ss)
										bSwap = True
									ElseIf (sel) Then
										GoTo Wend2
									End If
								ElseIf (nr > 2) Then
									' Tall blocks are transposed first: 5 rows by 2 columns become
									' 2 by 5, giving five bars with value and SD. If the
									' transposed block still has more than two rows, the user is
									' moved to raw-data mode and asked about orientation again.
									SwapRowCol(nr, nc, ss)
									bSwap = True
									If (nr > 2) Then
										If (GMsgBox("クリップボードから貼り付けで棒グラフを作成するとき、グラフの値と誤差から作成する方法と、元データから作成する方法があります。<BR>[元データからグラフの値を計算する]をチェックして続行します。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok) Then
											GoTo Wend2
										Else
											bUseData = True
											Dim sel As Integer
											sel = ChooseBox("", SHONE_DATA, MULTI_DATA, "キャンセル#")
											If (sel = 1) Then
												SwapRowCol(nr, nc, ss)
												bSwap = True
											ElseIf (sel) Then
												GoTo Wend2
											End If
										End If
									End If
								End If
							End If
							
							' A single column makes one bar in the dragged rectangle rather than a
							' group.
							If (nc = 1) Then
								nMf = New MfMake
								With nMf
									.FigType = FigTypeConstants.FIG_GROUP
									.FundType = "bargraph"
									CopyStyle(nMf, MfTemplate)
									CopyFontStyle(nMf, MfTemplate)
									.AddData(MoveX, MoveY)
									.AddData(X, MoveY)
									.AddData(X, Y)
									.AddData(MoveX, Y)
									.CalcPoints(False)
									
									.Selected = True
									
									.BGValue = ""
									.BGStd = ""
									If (bUseData) Then
										.BGValue = "0"
										.LoopStr = ConvLoopStr(ss, nr, 0, bSDSelector)
										
										If (CopyColor) Then
											' The link covers the whole copied range; in value
											' mode, below, it covers just the two cells for value
											' and SD, in a row if transposed or a column
											' otherwise.
											.LimZ1Str = ts(1) & "|" & CStr(x1) & "|" & CStr(y1) & "|" & CStr(x2) & "|" & CStr(y2)
										End If
									Else
										.BGValue = ss(0, 0)
										If (nr = 2) Then
											.BGStd = ss(1, 0)
										End If
										.LoopStr = ""
										
										If (CopyColor) Then
											If (bSwap) Then
												.LimZ1Str = ts(1) & "|" & CStr(x1) & "|" & CStr(y1) & "|" & CStr(x1 + 1) & "|" & CStr(y1)
											Else
												.LimZ1Str = ts(1) & "|" & CStr(x1) & "|" & CStr(y1) & "|" & CStr(x1) & "|" & CStr(y1 + 1)
											End If
										End If
									End If
								End With
								.GetDialogData(nMf)
								UpdateBarGraph(nMf)
								SetMfActive(nMf, False)
							Else
								Dim MESSAGE1_t As String = "現在の設定ではすべての棒グラフを描いたときに、画面の範囲外になってしまいます。<BR>指定した範囲に収まるように棒グラフの"
								
								' The gap between bars is a percentage of one bar's width.
								Dim offset As Single = 0.01 * Eval(.txtGraphDistance.Text).Real
								Dim par As MfMake = New MfMake
								If (.chkSwap.Checked = False) Then
									' The row spans nc widths plus nc-1 gaps, e.g. width 40, nc=5
									' and gap 0.1 give 40*5.4=216 beyond MoveX.
									If (MoveX + (nc + (nc - 1) * offset) * Math.Abs(X - MoveX) > CanvasWidth) Then
										Dim sel As MsgBoxResult
										sel = GMsgBox(MESSAGE1_t & "横幅を調整しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
										If (sel = MsgBoxResult.Cancel) Then GoTo Wend2
										If (sel = MsgBoxResult.Yes) Then
											If (bGridAlign AndAlso nGridSize > 0) Then
												Dim ds As Integer
												' With grid snapping, the shrunken width is floored
												' to whole grid steps, with at least one: 40/5.4/5
												' gives 1 step, so the width is 5.
												ds = CInt2(Int(Math.Abs(X - MoveX) / (nc + (nc - 1) * offset) / nGridSize))
												If (ds = 0) Then ds = 1
												
												X = MoveX + ds * nGridSize
												If (X = MoveX) Then
													X = X + nGridSize
												End If
											Else
												' Choosing Yes shrinks each bar so the whole row
												' fits the originally dragged width, e.g. 40/5.4 is
												' about 7.4.
												X = MoveX + Math.Abs(X - MoveX) / (nc + (nc - 1) * offset)
											End If
										End If
									End If
									' offset becomes the step from one bar to the next, e.g.
									' 7.4*1.1 is about 8.14.
									offset = (1 + offset) * Math.Abs(X - MoveX)
								Else
									If (MoveY + (nc + (nc - 1) * offset) * Math.Abs(Y - MoveY) > CanvasHeight) Then
										Dim sel As MsgBoxResult
										sel = GMsgBox(MESSAGE1_t & "高さを調整しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
										If (sel = MsgBoxResult.Cancel) Then GoTo Wend2
										If (sel = MsgBoxResult.Yes) Then
											If (bGridAlign AndAlso nGridSize > 0) Then
												Dim ds As Integer
												ds = CInt2(Int(Math.Abs(Y - MoveY) / (nc + (nc - 1) * offset) / nGridSize))
												If (ds = 0) Then ds = 1
												
												Y = MoveY + ds * nGridSize
											Else
												Y = MoveY + Math.Abs(Y - MoveY) / (nc + (nc - 1) * offset)
											End If
										End If
									End If
									offset = (1 + offset) * Math.Abs(Y - MoveY)
								End If
								
								For i As Integer = 0 To nc - 1
									Dim IsData As Boolean
									If (bUseData) Then
										IsData = False
										For k As Integer = 0 To nr - 1
											' In raw-data mode a column counts when any cell is
											' non-blank; otherwise its first-row value must be
											' non-blank.
											If (Len(Trim(ss(k, i))) > 0) Then
												IsData = True
												Exit For
											End If
										Next k
									Else
										IsData = (Len(Trim(ss(0, i))) > 0)
									End If
									
									If (IsData) Then
										nMf = New MfMake
										' Each bar becomes a child of par, which is grouped and
										' added once after the loop.
										par.Children.Add(nMf, Nothing, Nothing, Nothing)
										With nMf
											.FigType = FigTypeConstants.FIG_GROUP
											.FundType = "bargraph"
											CopyStyle(nMf, MfTemplate)
											CopyFontStyle(nMf, MfTemplate)
											.AddData(MoveX, MoveY)
											.AddData(X, MoveY)
											.AddData(X, Y)
											.AddData(MoveX, Y)
											.CalcPoints(False)
											
											.Selected = True
											
											.BGValue = ""
											.BGStd = ""
											If (bUseData) Then
												.LoopStr = ConvLoopStr(ss, nr, i, bSDSelector)
												.BGValue = MeanFromLoopStr(.LoopStr)
												.BGStd = StdFromLoopStr(.LoopStr)
												
												If (CopyColor) Then
													If (bSwap) Then
														' The link range is the bar's own row or column of
														' the copied block: the full copied span for raw
														' data, nr cells for values.
														.LimZ1Str = ts(1) & "|" & CStr(x1) & "|" & CStr(y1 + i) & "|" & CStr(x2) & "|" & CStr(y1 + i)
													Else
														.LimZ1Str = ts(1) & "|" & CStr(x1 + i) & "|" & CStr(y1) & "|" & CStr(x1 + i) & "|" & CStr(y2)
													End If
												End If
											Else
												.BGValue = ss(0, i)
												If (nr = 2) Then
													.BGStd = ss(1, i)
												End If
												.LoopStr = ""
												
												If (CopyColor) Then
													If (bSwap) Then
														.LimZ1Str = ts(1) & "|" & CStr(x1) & "|" & CStr(y1 + i) & "|" & CStr(x1 + nr - 1) & "|" & CStr(y1 + i)
													Else
														.LimZ1Str = ts(1) & "|" & CStr(x1 + i) & "|" & CStr(y1) & "|" & CStr(x1 + i) & "|" & CStr(y1 + nr - 1)
													End If
												End If
											End If
										End With
										.GetDialogData(nMf)
										UpdateBarGraph(nMf)
									End If
									
									' Both corners advance one step even for skipped columns,
									' leaving gaps; MoveX and MoveY are not local here, so the
									' shift outlives this call.
									If (.chkSwap.Checked) Then
										Y = Y + offset
										MoveY += offset
									Else
										X = X + offset
										MoveX += offset
									End If
								Next i
								par.GroupComplete(0, 0, 0, 0)
								
								AddMfItem(par)
								SetMfActive(par, False)
							End If
							
							BarGraph = True
							bEditFlag = True
						End If
					Else
						If (ConvertMode = ConvertModeConstants.CONVERT_NEW) Then
							nMf = New MfMake
							With nMf
								.FigType = FigTypeConstants.FIG_GROUP
								.FundType = "bargraph"
								CopyStyle(nMf, MfTemplate)
								CopyFontStyle(nMf, MfTemplate)
								.AddData(MoveX, MoveY)
								.AddData(X, MoveY)
								.AddData(X, Y)
								.AddData(MoveX, Y)
								.CalcPoints(False)
							End With
						Else
							nMf = MfActive
						End If
						' When unlinked, value, SD and mark come from the dialog and LimZ1Str is
						' cleared; the data string is always taken from the dialog.
						If Not bLink Then
							nMf.BGValue = .txtValue.Text
							nMf.BGStd = .txtSD.Text
							nMf.BGMark = .txtMark.Text
							nMf.LimZ1Str = ""
						End If
						nMf.LoopStr = .GetData()
						
						.GetDialogData(nMf)
						UpdateBarGraph(nMf)
						SetMfActive(nMf, False)
						BarGraph = True
						bEditFlag = True
					End If
				End If
			End With
		End If
' The single exit point for every cancel or no-op path.
Wend2:
	End Function
	
	Private Sub SwapRowCol(ByRef nr As Integer, ByRef nc As Integer, ByRef ss(,) As String)
		' A copy is needed because ReDim without Preserve discards ss.
		Dim bs(nr - 1, nc - 1) As String
		Dim i, k As Integer
		For i = 0 To nr - 1
			For k = 0 To nc - 1
				bs(i, k) = ss(i, k)
			Next k
		Next i
		
		' The array is transposed and the counts swapped through the ByRef parameters, e.g. 2 by 3
		' becomes 3 by 2 with ss(k, i) = old ss(i, k).
		ReDim ss(nc - 1, nr - 1)
		For i = 0 To nr - 1
			For k = 0 To nc - 1
				ss(k, i) = bs(i, k)
			Next k
		Next i
		i = nr
		nr = nc
		nc = i
	End Sub
	
	Private Sub MenuToolBargraph_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuToolBargraph.Click
		' Static, so the hint reappears on each click until frmMsgBox.Checked() returns True after
		' it is shown.
		Static Message1Shown As Boolean
		
		
		If (Message1Shown = False) Then
			frmMsgBox.SetFeedback()
			GMsgBox("棒グラフの要素１つぶんの範囲を指定してください。<br 2>表データをクリップボードにコピーしてから一括して棒グラフを描くときは、<BR><red>赤で示すように</col>左端の棒グラフの範囲を指定してください。", MsgBoxStyle.OkOnly, "", My.Resources.MSG_BARGRAPH, 0)
			Message1Shown = frmMsgBox.Checked()
		End If
		
		FundExtra = FundExtraConstants.FUND_EX_BARGRAPH
		FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
	End Sub
	
	Private Function AnySelection() As Boolean
		For Each MfTmp As MfMake In MfCollection(MfPage)
			' Only top-level objects count; the result stays False when nothing on the page is
			' selected.
			If (MfTmp.NoParent And MfTmp.Selected) Then
				AnySelection = True
				Exit For
			End If
		Next MfTmp
	End Function
End Class
