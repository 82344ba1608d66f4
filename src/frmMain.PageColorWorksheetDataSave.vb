' Handles three groups of main-form menu commands: setting page background colors and gradations,
' opening a single reusable worksheet window, and exporting or remapping the vertex data of the
' active object. Most routines read and write the current page MfCollection(MfPage) and the active
' object MfActive, then finish with Redraw. The data commands run SkipMenuData first, and stop if
' it returns True, before calling DoMenuLineSaveSub with 0 (file), 1 (clipboard) or 2 (worksheet).
' Export paths pass a "|"-joined pixel rectangle and axis limits to the object's extract methods.
' Each click handler ends with EndMenu even when the work inside fails.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
#Region "印刷・サムネイル・背景色設定"
	''' <summary>
	''' Last export path chosen in the save dialog; it is offered again as the default name and
	''' passed to ExtractToFile.
	''' </summary>
	Private ExtractFile As String
	''' <summary>
	''' Filter index last used in the save dialog (1 gives tab-separated .txt, 2 gives
	''' comma-separated .csv). It starts at 0 until the first save and is passed to ExtractToFile
	''' along with the path.
	''' </summary>
	Private ExtractIndex As Integer
	''' <summary>
	''' Fills frmGradation from the current page, then applies the chosen colors either to the
	''' current page only or to a page list or all pages, re-rendering thumbnails where they are
	''' shown.
	''' </summary>
	Private Sub DoMenuBGColor()
		Dim x As frmGradation
		Dim BackColor, BackColor2, GradCond As Integer
		Dim bPageListChanged As Boolean
		Dim GradIndex, GradType As Integer
		Dim sRtn As String
		
		x = frmGradation
		x.txtPageList.Text = sGetPageList
		x.colGrad1.Color = MfCollection(MfPage).BackColor
		' Gradation packs two values: the ones digit is the chosen option (1 to 4) and the tens
		' digit is the cmbType index, with 0 meaning no gradation. For example, 23 checks
		' optGrad(2) and selects type index 2.
		GradCond = MfCollection(MfPage).Gradation
		If GradCond Then
			x.chkUseGradation.Checked = True
			x.optGrad(GradCond Mod 10 - 1).Checked = True
			x.colGrad2.Color = MfCollection(MfPage).BackColor2
			x.cmbType.SelectedIndex = (GradCond \ 10)
		Else
			x.chkUseGradation.Checked = False
			' Without a gradation, the second color starts as black.
			x.colGrad2.Color = &H0
		End If
		
		' Cancel returns before anything is stored, including the page list text.
		If x.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
		
		' The page list text is kept so that the next dialog shows it again.
		sGetPageList = x.txtPageList.Text
		BackColor = x.colGrad1.Color
		' When gradation is unchecked, GradType and BackColor2 stay 0, so the pages receive
		' Gradation 0.
		If x.chkUseGradation.Checked Then
			For GradIndex = 0 To 3
				With x.optGrad(GradIndex)
					If .Checked Then
						GradType = GradIndex + 1
						Exit For
					End If
				End With
			Next 
			' This builds the same encoding that the dialog decoded. For example, the third option
			' (index 2) with type index 1 gives 3 + 10 = 13.
			GradType = GradType + (10 * x.cmbType.SelectedIndex)
			BackColor2 = x.colGrad2.Color
		End If
		' The current-page path writes the values unconditionally and refreshes only that page's
		' thumbnail.
		If x.optPageThis.Checked Then
			With MfCollection(MfPage)
				.BackColor = BackColor
				.Gradation = GradType
				.BackColor2 = BackColor2
				If nShowThumbnail > 0 Then
					ThumbnailRender(MfPage)
					ThumbnailFocus(MfPage)
				End If
				bEditFlag = True
			End With
		Else
			' A page is chosen when its 1-based number appears as ",n," in the string returned by
			' AnalyzePage.
			sRtn = AnalyzePage(sGetPageList)
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			' The range 0 to MfPageMax is inclusive, and the index is 0-based. Page index 4 is
			' matched by ",5," in the line below.
			For GradIndex = 0 To MfPageMax
				' Choosing all pages ignores the list entirely.
				If (x.optPageAll.Checked) Or (VB.InStr(sRtn, "," & (GradIndex + 1) & ",") > 0) Then
					' The flag is reset for each page, so only pages whose values actually differ
					' are rewritten and have their thumbnails rebuilt.
					bPageListChanged = False
					With MfCollection(GradIndex)
						If .BackColor <> BackColor Then bPageListChanged = True
						If .Gradation <> GradType Then bPageListChanged = True
						' The second color counts as a change only when a gradation is in use.
						If (GradType > 0) And (.BackColor2 <> BackColor2) Then bPageListChanged = True
						If bPageListChanged = True Then
							.BackColor = BackColor
							.Gradation = GradType
							.BackColor2 = BackColor2
							If nShowThumbnail > 0 Then
								ThumbnailRender(GradIndex)
								StatusBarHelp("サムネイル作成中... " & GradIndex + 1 & "ページ")
								' DoEvents lets the status text and the form repaint during a long
								' run of thumbnail renders.
								System.Windows.Forms.Application.DoEvents()
							End If
						End If
					End With
				End If
			Next 
			Me.Cursor = System.Windows.Forms.Cursors.Default
			If nShowThumbnail > 0 Then
				StatusBarHelp("")
			End If
			' Thumbnails are refreshed and the edit flag is set even when no page differed.
			ShowThumbnails()
			bEditFlag = True
			
		End If
		x = Nothing
		Redraw(False)
	End Sub
	''' <summary>
	''' Because of On Error Resume Next, an error raised inside DoMenuBGColor resumes at EndMenu, so
	''' the menu is always closed.
	''' </summary>
	Private Sub MenuPageBkgColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPageBkgColor.Click
		pubDialogTitle = "背景色の設定"
		ErrStack = "MenuPageBkgColor-1"
		
		On Error Resume Next
		DoMenuBGColor()
		EndMenu()
	End Sub
#End Region
#Region "ワークシート"
	Private Sub MenuWorkSheet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuWorkSheet.Click
		pubDialogTitle = "ワークシート"
		DoMenuWorkSheet()
		' The dialog title is cleared once the worksheet command returns.
		pubDialogTitle = ""
	End Sub
	
	''' <summary>
	''' Holds the single worksheet window, which later invocations reuse instead of opening another.
	''' </summary>
	Private frmDataSheet As frmSheet
	Private Sub DoMenuWorkSheet()
		
        Dim ex As Exception
        Try
            ' Any exception while reusing the existing window is swallowed, and control then falls
            ' through to creating a new one.
            If (frmDataSheet IsNot Nothing) Then
                frmDataSheet.BringToFront()
                ' Visible is a Boolean compared with 0 under Option Strict Off, so this is true
                ' when the form is hidden.
                If frmDataSheet.Visible = 0 Then
                    frmDataSheet.Show()
                End If
                Exit Sub
            End If
        Catch ex
        End Try

        ' The new sheet hides its copy-to-worksheet items, shows the cell-edit hint panel, and
        ' starts empty through NewSheet(100, 10).
        frmDataSheet = New frmSheet
        CenterAlign(frmDataSheet, DLG_VERTPOS.DVP_CENTER)
        With frmDataSheet
            .SepCopyToWorksheet.Visible = False
            .MenuCopyToWorksheet.Visible = False
            .MenuModeNW.Visible = True
            .pnlCellEdit.Text = "F2-セルの編集"
            .pnlCellEdit.Visible = True
            .NewSheet(100, 10)
            .BringToFront()
            .Show()
        End With

	End Sub
	
#End Region
    ''' <summary>
    ''' Restores the current page from a snapshot taken before a group and its axis were rotated. It
    ''' is a no-op when the snapshot is Nothing.
    ''' </summary>
    Private Sub RevertBy(ByVal RevertPageObj As MfPageObj)
        'ワークシートに依るデータ変換前の原状を復帰する
        If RevertPageObj Is Nothing = False Then
            ' The objects on the page are terminated before the slot is overwritten with the
            ' snapshot.
            MfCollection(MfPage).TerminateObjects()
            MfCollection(MfPage) = RevertPageObj
            Dim kSelect As MfMake
            ' The active object is looked up by key inside the snapshot, so the active selection
            ' points into the restored collection rather than the discarded one.
            kSelect = RevertPageObj.Item(RevertPageObj.ActiveObjectKey)
            SetMfActive(kSelect, False)
        End If
    End Sub
    ''' <summary>
    ''' Exports the active object's vertex data to a file (0), the clipboard (1) or a worksheet (2).
    ''' Groups use canvas pixels, chosen axis limits or their own axis. Function figures use their
    ''' own or axis ranges. Any other case falls back to a confirmed pixel export.
    ''' </summary>
    Private Sub DoMenuLineSaveSub(ByVal Index As Integer)
        Dim FileSave As String
        Dim iPos As Integer
        'Index: 0-FileSave 1-CopyToCB 2-ToWorksheet
        Dim Xmin, Ymin, Xmax, Ymax As Single
        Dim RevertPageObj As MfPageObj
        Dim LimitX1, LimitX2, LimitY1, LimitY2 As String
        Dim LogX, LogY As Boolean
        If bNoMouseMove = True Then Exit Sub
        If MfActive Is Nothing Then Exit Sub
        ' For file export the file name is settled first, so cancelling the dialog ends the
        ' command before any data is produced.
        If Index = 0 Then
            With SaveFileDialog1
                .FilterIndex = ExtractIndex
                .Filter = "タブ区切り(*.txt)|*.txt|カンマ区切り(*.csv)|*.csv" '区切り記号の選択
                .FileName = ExtractFile
                If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                FileSave = .FileName
                ' iPos is 0 when there is no separator, so the whole name is examined. For
                ' example, "C:\data\run.1\out" has no dot after its last separator and gets an
                ' extension, while "run.1" elsewhere in the path does not count.
                iPos = VB.InStrRev(FileSave, IO.Path.DirectorySeparatorChar)
                ' An extension is added only when the name after the last path separator has no dot.
                ' Filter 1 gives .txt; any other filter gives .csv.
                If VB.InStr(VB.Right(FileSave, Len(FileSave) - iPos), ".") = 0 Then
                    If .FilterIndex = 1 Then
                        FileSave = FileSave & ".txt"
                    Else
                        FileSave = FileSave & ".csv"
                    End If
                End If
                ' The final name and filter are remembered for the next dialog and used by the
                ' ExtractToFile calls below.
                ExtractFile = FileSave
                ExtractIndex = .FilterIndex
            End With
        ElseIf Index = 1 Then
            ' For the clipboard, more than one line in total across the selection copies all of
            ' them through CopyLineObjects. This applies only when every selected top-level object
            ' is a line or a line group. Otherwise only the active object is exported.
            Dim bCopyAx As Boolean
            Dim mm As MfMake
            Dim LineCount As Integer
            bCopyAx = True
            LineCount = 0
            For Each mm In MfCollection(MfPage)
                If mm.Selected = False Then GoTo NextMember10
                ' Child objects are skipped, so only top-level selections are counted.
                If mm.NoParent = False Then GoTo NextMember10
                If mm.FigType = FigTypeConstants.FIG_GROUP Then
                    If mm.IsGroupLine Then
                        ' A line group counts each of its children. For example, a 3-line group
                        ' plus one separate line gives LineCount 4 and copies all four.
                        LineCount = LineCount + mm.ChildrenCount
                    Else
                        bCopyAx = False
                    End If
                ElseIf mm.FigType = FigTypeConstants.FIG_LINE Then
                    LineCount = LineCount + 1
                Else
                    bCopyAx = False
                End If
NextMember10:
            Next
            If bCopyAx = True Then
                ' A single line falls through to the ordinary active-object export below.
                If LineCount > 1 Then
                    CopyLineObjects()
                    Exit Sub
                End If
            End If
        End If

        ' For a group, its bounding rectangle gives the pixel corners that the output limits map
        ' onto.
        If (MfActive.FigType = FigTypeConstants.FIG_GROUP) Then
            Dim ActWay As Integer
            MfActive.GetPosition(Xmin, Ymin, Xmax, Ymax)
            Dim ax, ay, bx, by As Single
            ax = Xmin
            ay = Ymin
            bx = Xmax
            by = Ymax
            Dim msb As MfMake
            ' An axis found for the group takes priority. Without one, the user picks canvas
            ' pixels or typed limits, and the third button (2) cancels.
            msb = FindAxis(MfActive)
            If msb Is Nothing Then
                ActWay = ChooseBox("", _
                    "キャンバスの座標(ピクセル単位)で出力(&C)*", _
                    "グループに対して出力座標軸を指定(&G)", _
                    "キャンセル#")
                If ActWay = 2 Then Exit Sub
            Else
                '座標軸の指定を優先する
                ActWay = 2
            End If
            Select Case ActWay
                ' An empty range string with both log flags False exports raw canvas pixel
                ' coordinates.
                Case 0
                    '出力座標軸をキャンバスとする
                    Select Case Index
                        Case 0 'FileSave
                            MfActive.ExtractToFile(ExtractFile, ExtractIndex, "", False, False)
                        Case 1 'Copy to clipboard
                            MfActive.ExtractToCB("", False, False)
                        Case 2 'To worksheet
                            ' The canvas is redrawn only when ShowDataSheet returns True.
                            If MfActive.ShowDataSheet("", False, False, Nothing) Then Redraw(False)
                    End Select
                Case 1
                    '出力座標軸を指定する
                    CenterAlign(frmSetAxis, DLG_VERTPOS.DVP_CENTER)
                    ' The Finally block clears the flag even when the dialog is cancelled through
                    ' Exit Sub inside the Try.
                    bNoMouseMove = True
                    Try
                        With frmSetAxis
                            If .ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                            ' Under Option Strict Off, the evaluated Real values are stored in
                            ' String variables.
                            LimitX1 = Eval(.txtLimX1.Text).Real
                            LimitX2 = Eval(.txtLimX2.Text).Real
                            LimitY1 = Eval(.txtLimY1.Text).Real
                            LimitY2 = Eval(.txtLimY2.Text).Real
                            LogX = .chkLogX.Checked
                            LogY = .chkLogY.Checked
                        End With
                    Finally
                        bNoMouseMove = False
                    End Try
                    Select Case Index
                        Case 0 'FileSave
                            ' The range string order is ax, bx, by, ay followed by the X and Y
                            ' limits. For example, corners (10,20)-(210,160) with limits 0-100 and
                            ' 0-50 give "10|210|160|20|0|100|0|50".
                            MfActive.ExtractToFile(ExtractFile, ExtractIndex, _
                            VB.Join(New Object() {ax, bx, by, ay, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), _
                            LogX, LogY)
                        Case 1
                            MfActive.ExtractToCB( _
                            VB.Join(New Object() {ax, bx, by, ay, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), _
                            LogX, LogY)
                        Case 2
                            If MfActive.ShowDataSheet(VB.Join(New Object() {ax, bx, by, ay, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), LogX, LogY, Nothing) Then
                                Redraw()
                            End If
                    End Select
                Case 2
                    '座標軸を出力座標系とする
                    Dim AxisAngle As Single
                    With msb
                        ' Only axes at 90 or 270 degrees are rotated; any other angle is read as
                        ' it stands.
                        AxisAngle = LimitAngle(.FontEscapement)
                        If AxisAngle = 90 Then
                            '目視に合わせる
                            RevertPageObj = CopyMfCollection(MfCollection(MfPage), MfActive)
                            ClearOperation()
                            ' The group and its axis are rotated together so that the axis points
                            ' are read upright.
                            MfActive.RotateRight(Xmin, Ymin, Ymax)
                            .RotateRight(Xmin, Ymin, Ymax)
                        ElseIf AxisAngle = 270 Then
                            '目視に合わせる
                            RevertPageObj = CopyMfCollection(MfCollection(MfPage), MfActive)
                            ClearOperation()
                            MfActive.RotateLeft(Xmin, Ymin, Xmax)
                            .RotateLeft(Xmin, Ymin, Xmax)
                        End If
                        ' Points 0 and 2 of the axis, read after any rotation, replace the group's
                        ' bounding corners as the pixel range.
                        ax = msb(0)
                        ay = .DataY(0)
                        bx = msb(2)
                        by = .DataY(2)
                        LimitX1 = Eval(.LimX1Str).Real
                        LimitY1 = Eval(.LimY1Str).Real
                        LimitX2 = Eval(.LimX2Str).Real
                        LimitY2 = Eval(.LimY2Str).Real
                        LogX = .LogX
                        LogY = .LogY
                        ' The axis is turned back at once using the original extents. For example,
                        ' with Xmin 100, Ymin 50 and Ymax 250 the third argument is 300. The group
                        ' stays rotated until its export is done.
                        If AxisAngle = 90 Then
                            ClearOperation()
                            .RotateLeft(Xmin, Ymin, Xmin + Ymax - Ymin)
                        ElseIf AxisAngle = 270 Then
                            ClearOperation()
                            .RotateRight(Xmin, Ymin, Ymin + Xmax - Xmin)
                        End If
                    End With

                    Select Case Index
                        Case 0 'FileSave
                            MfActive.ExtractToFile(ExtractFile, ExtractIndex, _
                            VB.Join(New Object() {ax, bx, by, ay, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), _
                            LogX, LogY)
                            ' After a file or clipboard export, the rotated group is undone by
                            ' restoring the snapshot.
                            If (AxisAngle = 90) Or (AxisAngle = 270) Then
                                RevertBy(RevertPageObj)
                            End If
                        Case 1
                            MfActive.ExtractToCB( _
                            VB.Join(New Object() {ax, bx, by, ay, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), _
                            LogX, LogY)
                            If (AxisAngle = 90) Or (AxisAngle = 270) Then
                                RevertBy(RevertPageObj)
                            End If
                        Case 2
                            ' The worksheet receives the snapshot. On True the group is rotated
                            ' back in place; on False the whole page is restored.
                            If MfActive.ShowDataSheet(VB.Join(New Object() {ax, bx, by, ay, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), LogX, LogY, RevertPageObj) Then
                                If AxisAngle = 90 Then
                                    ClearOperation()
                                    MfActive.RotateLeft(Xmin, Ymin, Xmin + Ymax - Ymin)
                                ElseIf AxisAngle = 270 Then
                                    ClearOperation()
                                    MfActive.RotateRight(Xmin, Ymin, Ymin + Xmax - Xmin)
                                End If
                                Redraw()
                            Else
                                RevertBy(RevertPageObj)
                            End If
                    End Select
            End Select
            ' The group path always ends here and never reaches the pixel-export prompt.
            Exit Sub
        ElseIf MfActive.FigType = FigTypeConstants.FIG_FUNC1 Or _
        MfActive.FigType = FigTypeConstants.FIG_FUNC2 Then
            Dim mf As MfMake
            mf = MfActive
            ' With AutoRange, the limits come from a found axis; if no axis exists they stay
            ' empty, and the code falls through to pixel export.
            If mf.AutoRange = True Then
                Dim msb As MfMake
                msb = FindAxis(MfActive)
                If msb Is Nothing = False Then
                    With msb
                        LimitX1 = Eval(.LimX1Str).Real
                        LimitX2 = Eval(.LimX2Str).Real
                        LimitY1 = Eval(.LimY1Str).Real
                        LimitY2 = Eval(.LimY2Str).Real
                        LogX = .LogX
                        LogY = .LogY
                    End With
                End If
            Else
                ' BeforeLoop is passed to Eval before the four limit expressions are evaluated.
                Eval(mf.BeforeLoop)
                LimitX1 = Eval(mf.LimX1Str).Real
                LimitX2 = Eval(mf.LimX2Str).Real
                LimitY1 = Eval(mf.LimY1Str).Real
                LimitY2 = Eval(mf.LimY2Str).Real
                LogX = mf.LogX
                LogY = mf.LogY
            End If
            ' An empty first X limit skips the range export and leads to the pixel-coordinate
            ' prompt.
            If Len(Trim(LimitX1)) > 0 Then
                Select Case Index
                    Case 0 'FileSave
                        ' The function's own extents fill the pixel part of the range string, in
                        ' the same order as for groups.
                        mf.ExtractToFile(ExtractFile, ExtractIndex, _
                        VB.Join(New Object() {mf.MinX, mf.MaxX, mf.MaxY, mf.MinY, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), _
                        LogX, LogY)
                    Case 1
                        mf.ExtractToCB( _
                        VB.Join(New Object() {mf.MinX, mf.MaxX, mf.MaxY, mf.MinY, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), _
                        LogX, LogY)
                    Case 2
                        mf.ShowDataSheet(VB.Join(New Object() {mf.MinX, mf.MaxX, mf.MaxY, mf.MinY, LimitX1, LimitX2, LimitY1, LimitY2}, "|"), LogX, LogY, Nothing)
                End Select
                Exit Sub
            End If
        End If
        ' Fallback path: the user confirms export in canvas pixel coordinates, and Cancel ends
        ' without output.
        If GMsgBox("キャンバスの座標(ピクセル単位)で頂点データを出力します。", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        Select Case Index
            Case 0 'FileSave
                MfActive.ExtractToFile(ExtractFile, ExtractIndex, "", False, False)
            Case 1 'Copy to clipboard
                MfActive.ExtractToCB("", False, False)
            Case 2 'To worksheet
                ' The canvas is redrawn only when the worksheet reports True.
                If Not MfActive.ShowDataSheet("", False, False, Nothing) Then Exit Sub
                Redraw(False)
        End Select
    End Sub
    ''' <summary>
    ''' Looks on the current page for an axis group whose bounds match X1..Y2 within 0.0001. After a
    ''' yes, it copies that axis's limits and log flags into the given controls. Returns True only
    ''' when the values were copied.
    ''' </summary>
    Private Function CopyAxis(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByRef tx1 As TextBox, ByRef tx2 As TextBox, ByRef ty1 As TextBox, ByRef ty2 As TextBox, ByRef chx As System.Windows.Forms.CheckBox, ByRef chy As System.Windows.Forms.CheckBox) As Boolean
        '座標確認後の座標軸から範囲を取り込む
        Dim mc As MfMake
        For Each mc In MfCollection(MfPage)
            ' Within each parenthesis, And evaluates both comparisons; AndAlso joins the three
            ' groups, so later groups are skipped once one fails.
            If (Math.Abs(mc.MinX - X1) < 0.0001 And Math.Abs(mc.MaxX - X2) < 0.0001) _
                AndAlso (Math.Abs(mc.MinY - Y1) < 0.0001 And Math.Abs(mc.MaxY - Y2) < 0.0001) _
                AndAlso (mc.FigType = FigTypeConstants.FIG_GROUP And mc.FundType = "axis") Then
                ' Declining ends the search, so later matching axes are never offered.
                If GMsgBox("座標軸の目盛りを取り込みますか。", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit For
                End If
                With mc
                    tx1.Text = .LimX1Str
                    tx2.Text = .LimX2Str
                    chx.Checked = .LogX
                    ty1.Text = .LimY1Str
                    ty2.Text = .LimY2Str
                    chy.Checked = .LogY
                End With
                CopyAxis = True
                Exit For
            End If
        Next mc
    End Function
    ''' <summary>
    ''' Same matching and copying as the TextBox overload, writing into XCombo controls.
    ''' </summary>
    Private Function CopyAxis(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByRef tx1 As XCombo, ByRef tx2 As XCombo, ByRef ty1 As XCombo, ByRef ty2 As XCombo, ByRef chx As System.Windows.Forms.CheckBox, ByRef chy As System.Windows.Forms.CheckBox) As Boolean
        '座標確認後の座標軸から範囲を取り込む
        Dim mc As MfMake
        For Each mc In MfCollection(MfPage)
            If (Math.Abs(mc.MinX - X1) < 0.0001 And Math.Abs(mc.MaxX - X2) < 0.0001) _
                AndAlso (Math.Abs(mc.MinY - Y1) < 0.0001 And Math.Abs(mc.MaxY - Y2) < 0.0001) _
                AndAlso (mc.FigType = FigTypeConstants.FIG_GROUP And mc.FundType = "axis") Then
                If GMsgBox("座標軸の目盛りを取り込みますか。", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit For
                End If
                With mc
                    tx1.Text = .LimX1Str
                    tx2.Text = .LimX2Str
                    chx.Checked = .LogX
                    ty1.Text = .LimY1Str
                    ty2.Text = .LimY2Str
                    chy.Checked = .LogY
                End With
                CopyAxis = True
                Exit For
            End If
        Next mc
    End Function
    ''' <summary>
    ''' Same matching and copying as the TextBox overload, writing into XText controls.
    ''' </summary>
    Private Function CopyAxis(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByRef tx1 As XText, ByRef tx2 As XText, ByRef ty1 As XText, ByRef ty2 As XText, ByRef chx As System.Windows.Forms.CheckBox, ByRef chy As System.Windows.Forms.CheckBox) As Boolean
        '座標確認後の座標軸から範囲を取り込む
        Dim mc As MfMake
        For Each mc In MfCollection(MfPage)
            If (Math.Abs(mc.MinX - X1) < 0.0001 And Math.Abs(mc.MaxX - X2) < 0.0001) _
                AndAlso (Math.Abs(mc.MinY - Y1) < 0.0001 And Math.Abs(mc.MaxY - Y2) < 0.0001) _
                AndAlso (mc.FigType = FigTypeConstants.FIG_GROUP And mc.FundType = "axis") Then
                If GMsgBox("座標軸の目盛りを取り込みますか。", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit For
                End If
                With mc
                    tx1.Text = .LimX1Str
                    tx2.Text = .LimX2Str
                    chx.Checked = .LogX
                    ty1.Text = .LimY1Str
                    ty2.Text = .LimY2Str
                    chy.Checked = .LogY
                End With
                CopyAxis = True
                Exit For
            End If
        Next mc
    End Function
    ''' <summary>
    ''' Returns True when the caller should stop, either because there is no active object or
    ''' because the worksheet case was handled by ConvertData. The static flags keep each "don't
    ''' show again" choice for the rest of the session.
    ''' </summary>
    Private Function SkipMenuData(ByVal Index As Integer) As Boolean
        Static bSkipFileNotice As Boolean
        Static bSkipSheetNotice As Boolean
        If MfActive Is Nothing Then
            SkipMenuData = True
            Exit Function
        End If
        Dim SelCount As Integer
        Dim mc As MfMake
        ' Only selected top-level objects are counted toward the multiple-selection notice.
        For Each mc In MfCollection(MfPage)
            If (mc.Selected = True) And (mc.NoParent = True) Then SelCount = SelCount + 1
        Next mc
        Dim msgstr As String
        msgstr = "複数のオブジェクトを選択したときは、アクティブオブジェクトの頂点データだけが"
        If Index = 0 Then 'Save to file
            If SelCount > 1 Then
                If bSkipFileNotice = False Then
                    ' frmMsgBox.Checked, read after the message, decides whether this notice
                    ' appears again.
                    frmMsgBox.SetFeedback()
                    GMsgBox(msgstr & "ファイルに出力されます。")
                    bSkipFileNotice = frmMsgBox.Checked
                End If
            End If
        ElseIf Index = 2 Then
            If SelCount > 1 Then
                If bSkipSheetNotice = False Then
                    frmMsgBox.SetFeedback()
                    GMsgBox(msgstr & "ワークシートに出力されます。")
                    bSkipSheetNotice = frmMsgBox.Checked
                End If
            End If
            ' A line group sent to the worksheet goes through ConvertData, and the ordinary export
            ' is skipped.
            If MfActive.IsGroupLine Then
                ConvertData(MfActive)
                SkipMenuData = True
                Exit Function
            End If
        End If
    End Function
    Private Sub MenuData_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuData_Save.Click
        pubDialogTitle = GetMenuName(sender)
        ' Exceptions are swallowed so that EndMenu still runs.
        Try
            If SkipMenuData(0) Then Exit Sub
            DoMenuLineSaveSub(0)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    Private Sub MenuData_Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuData_Copy.Click
        pubDialogTitle = GetMenuName(sender)
        ' Copy skips SkipMenuData and needs CanSave; EndMenu is called only when that check
        ' passes.
        If MfActive Is Nothing = False AndAlso MfActive.CanSave Then
            Try
                DoMenuLineSaveSub(1)
            Catch ex As Exception
            End Try
            EndMenu()
        End If
    End Sub
    Private Sub MenuData_Worksheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuData_Worksheet.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            If SkipMenuData(2) Then Exit Sub
            DoMenuLineSaveSub(2)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Remaps the active object's data points relative to a bounding rectangle. A line group can
    ''' use its own bounds through frmMapData; otherwise the user drags a rectangle with the mouse.
    ''' </summary>
    Private Sub DoMenuMapPoints()
        ' nMapChoice remembers 1 (group bounds) or 2 (mouse) once the user suppresses the
        ' question; 0 means ask each time.
        Static nMapChoice As Integer
        Static bSkipMapNotice As Boolean
        Dim X1, Y1, X2, Y2 As Single
        Dim ExtractInto As Long
        If MfActive Is Nothing = False Then
            If MfActive.IsGroupLine Then
                '境界長方形指定
                If nMapChoice Then
                    ExtractInto = nMapChoice
                Else
                    ' If nMapChoice is nonzero after the dialog, it is overwritten with the chosen
                    ' mode, so later calls skip the question.
                    Select Case ChooseBoxExCheck(Nothing, _
                    "指定した境界四角形を座標軸としてデータ点を再マッピングします。", _
                    "この確認を表示しない|再起動するまで同じ設定を使います。", _
                    nMapChoice, _
                    "グループの境界四角形を使用(&G)*", _
                    "マウス操作で新しく境界四角形を指定(&M)", _
                    "キャンセル#")
                        Case 0
                            ExtractInto = 1
                            If nMapChoice Then nMapChoice = 1
                        Case 1
                            ExtractInto = 2
                            If nMapChoice Then nMapChoice = 2
                        Case Else
                            Exit Sub
                    End Select
                End If

                ' Mode 2 skips this block and reaches the mouse-drag setup at the end.
                If ExtractInto = 1 Then
                    With MfActive
                        X1 = .MinX
                        Y1 = .MinY
                        X2 = .MaxX
                        Y2 = .MaxY
                    End With
                    With frmMapData
                        ' The limit fields are pre-filled from a matching axis when the user
                        ' agrees; the return value is not used.
                        CopyAxis(X1, Y1, X2, Y2, .txtLimX1, .txtLimX2, .txtLimY1, .txtLimY2, .chkLogX1, .chkLogY1)
                        If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            ' SetUndo runs before MapData2, so the remapping can be undone.
                            SetUndo(MfActive)
                            ' MapData2 takes the rectangle, the first limits and log flags, then
                            ' the second set read from the A-suffixed fields, then False.
                            MfActive.MapData2(X1, Y1, X2, Y2, _
                                Eval(.txtLimX1.Text).Real, _
                                Eval(.txtLimY1.Text).Real, _
                                Eval(.txtLimX2.Text).Real, _
                                Eval(.txtLimY2.Text).Real, _
                                .chkLogX1.Checked, _
                                .chkLogY1.Checked, _
                                Eval(.txtLimX1A.Text).Real, _
                                Eval(.txtLimY1A.Text).Real, _
                                Eval(.txtLimX2A.Text).Real, _
                                Eval(.txtLimY2A.Text).Real, _
                                .chkLogX2.Checked, _
                                .chkLogY2.Checked, _
                                False)
                            bEditFlag = True
                        End If
                    End With
                    ' The canvas is redrawn whether the dialog was accepted or cancelled.
                    Redraw()
                    Exit Sub
                End If
            Else
                ' Non-group objects always take the mouse path; the notice shows until suppressed,
                ' and Cancel aborts.
                If bSkipMapNotice = False Then
                    frmMsgBox.SetFeedback()
                    GMsgBox("指定した境界四角形を座標軸としてデータ点を再マッピングします。<br>" & _
                        "マウス操作で境界四角形を指定してください。", _
                        MsgBoxStyle.OkCancel + MsgBoxStyle.Information)
                    If frmMsgBox.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                    bSkipMapNotice = frmMsgBox.Checked
                End If
            End If
            ' Setting the drawing mode and mmExtract makes the drag started by StartSetRange
            ' target the active object.
            CurrentFigType = FigTypeConstants.FIG_FUNDAMENTAL
            FundExtra = FundExtraConstants.FUND_EX_MAPDATA
            mmExtract = MfActive
            StartSetRange()
            StatusBarHelp("左ボタンでドラッグして座標軸を示す境界長方形を指定")
        End If
    End Sub
    Private Sub MenuData_Mapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuData_Mapping.Click
        pubDialogTitle = GetMenuName(sender)

        ' On Error Resume Next lets EndMenu run even if the mapping raises an error.
        On Error Resume Next
        DoMenuMapPoints()
        EndMenu()
    End Sub


End Class
