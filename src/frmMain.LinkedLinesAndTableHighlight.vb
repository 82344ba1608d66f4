' Builds linked line plots on the selected axis from a cell range copied out of a table object,
' and marks linked table cells on the canvas. DoMenuLinkedLine reads the page|table|C1|R1|C2|R2
' text left in pubCopySource and checks it against the current page and the active axis. It asks
' for a table name through SetLinkObjname when the table has none, then fills a group with line
' objects, or an error-bar set, whose link strings name that table and range. ShowHilight works
' the other way: it parses such a link string, finds the named table and inverts the rectangle
' covering the linked cells, using the table's column widths, row heights and rotation.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

#Region "　メインメニュークリック時の処理"
	   
    ''' <summary>
    ''' The steps run in a fixed order: validate the copy source, ensure the table has a name, show
    ''' frmLinkedLine, record undo, then build a group sized to the active axis with one line per Y
    ''' series. Each failure before the dialog returns with a message and leaves the document
    ''' unchanged.
    ''' </summary>
    Private Sub DoMenuLinkedLine()
        Dim bLinkError As Boolean 'Link update reported an error
        Dim fUseSeries As Boolean 'Use Graph settings
        Dim fXYPlot As Boolean 'XY plot option
        Dim noaxis As Boolean 'No axis object is selected
        Dim optsError As String
        Dim t As MfMake, k As Integer, m As Integer
        Dim g As MfMake 'Group container
        Dim n As MfMake 'new item
        Dim mkr As MfMake 'marker template
        ' Step for the XY loops: 1 normally, or the whole span so that only the last column or row
        ' is paired with the first; its sign flips when the ends are swapped.
        Dim np As Integer 'Loop step
        optsError = "リンク貼り付けはテーブルオブジェクトで2列または2行以上の範囲をコピーした後、描画先となる座標軸オブジェクトを選択してから実行してください。"

        ' pubCopySource is empty when no table range has been copied.
        If String.IsNullOrEmpty(pubCopySource) Then
            frmMsgBox.SetHtmlHelp("linkpaste")
            GMsgBox(optsError & "<BR>リンク貼り付けは同じページ内でのみ有効です。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "", Nothing, 0)
            Return
        End If
        ' Fields are page number, table key in the page collection, then C1, R1, C2, R2 as
        ' zero-based cell indices.
        Dim element As String() = Split(pubCopySource, "|")

        ' Links find tables on the current page only, so a range copied on another page is
        ' refused.
        If Val(element(0)) <> MfPage Then
            frmMsgBox.SetHtmlHelp("linkpaste")
            GMsgBox("リンク貼り付けは同じページ内でのみ有効です。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "", Nothing, 0)
            Return
        End If
        ' The table may have been removed since the copy; the source is cleared so that the range
        ' must be copied again.
        If MfCollection(MfPage)(element(1)) Is Nothing Then
            GMsgBox("予期しないエラーが発生しました。<BR>範囲のコピーからやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "", Nothing, 0)
            pubCopySource = ""
            Exit Sub
        End If


        Dim pubCopyC1, pubCopyR1, pubCopyC2, pubCopyR2 As Integer
        pubCopyC1 = CInt2(element(2)) : pubCopyR1 = CInt2(element(3))
        pubCopyC2 = CInt2(element(4)) : pubCopyR2 = CInt2(element(5))

        ' A single cell gives no series, so at least two columns or two rows are required.
        If pubCopyC1 = pubCopyC2 AndAlso pubCopyR1 = pubCopyR2 Then
            frmMsgBox.SetHtmlHelp("linkpaste")
            GMsgBox(optsError, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "", Nothing, 0)
            Return
        End If

        ' The active object must be an axis, because its bounds, limits and log scales are handed
        ' to the new group.
        If MfActive Is Nothing Then
            noaxis = True
        ElseIf MfActive.FundType <> "axis" Then
            noaxis = True
        End If
        If noaxis Then
            frmMsgBox.SetHtmlHelp("linkpaste")
            GMsgBox(optsError, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        t = MfCollection(MfPage)(element(1))

        ' Link strings refer to the table by ObjectName, so an unnamed table is named first and an
        ' empty name aborts. element(1) then holds the name rather than the collection key.
        If Len(t.ObjectName) = 0 Then
            Dim objname As String
            objname = SetLinkObjname(ModifyObjname("TABLE", Nothing))
            If Len(objname) = 0 Then Exit Sub
            t.ObjectName = objname : element(1) = objname
        Else
            element(1) = t.ObjectName
        End If
        t = Nothing


        CenterAlign(frmLinkedLine, DLG_VERTPOS.DVP_Center)
        With frmLinkedLine
            .lblLinkInfo.Text = "リンク元: " & element(1)
            ' Shown one-based: C1=0, R1=2, C2=3, R2=10 displays R3C1:R11C4.
            .lblRange.Text = "範囲: R" & pubCopyR1 + 1 & "C" & pubCopyC1 + 1 & ":R" & pubCopyR2 + 1 & "C" & pubCopyC2 + 1
            ' XY pairing needs more than one column and more than one row; for a single column or
            ' row the direction option is forced to match and locked.
            .chkXYPlot.Enabled = pubCopyC1 <> pubCopyC2 AndAlso pubCopyR1 <> pubCopyR2
            If Not .chkXYPlot.Enabled Then
                .chkXYPlot.Checked = False
                .optColRow_0.Checked = (pubCopyC1 = pubCopyC2)
                .optColRow_1.Checked = (pubCopyR1 = pubCopyR2)
                .optColRow_0.Enabled = False : .optColRow_1.Enabled = False
            Else
                .optColRow_0.Enabled = True : .optColRow_1.Enabled = True
            End If
            ' Cancelling returns before SetUndo and Redraw, so no undo step is recorded.
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            SetUndo(Nothing)
            If .chkUseSettings.Checked Then
                fUseSeries = True
                ' Series colours, styles, widths and markers are taken below by index m, which
                ' wraps after ten.
                frmSeries.LoadRegistry()
            End If
            ' The group covers the active axis rectangle; every created line or error-bar set
            ' becomes its child.
            g = New MfMake
            g.FigType = FigTypeConstants.FIG_GROUP
            With MfActive
                Call g.SetDiagonal(.MinX, .MinY, .MaxX, .MaxY, False)
            End With
            g.CalcPoints(False)
            ' Uppercased to match SetLinkObjname, and because ShowHilight compares the link's
            ' table field with uppercased names.
            element(1) = UCase(element(1))
            optsError = "リンク元テーブルの指定された範囲に有効なXYデータがありません。"
            ' Error-bar mode passes the whole range in XFuncStr, the XY flag and frmErrorBar
            ' settings in YFuncStr, and the row direction in LoopStr to LinkSDCreate. The group is
            ' kept only if that call gave it children.
            If .chkErrBars.Checked Then
                fXYPlot = .chkXYPlot.Checked 'Using XY plot option
                g.FundType = "linksd"
                g.XFuncStr = element(1) & "|" & pubCopyC1 & "|" & pubCopyR1 & "|" & pubCopyC2 & "|" & pubCopyR2
                With frmErrorBar
                    g.YFuncStr = CCheck(fXYPlot) & "|" & CCheck(.chkErrAft.Checked) & "|" & .txtLength.Text & "|" & .nErrBarX & "|" & .nErrBarY & "|" & .nXYOrder
                End With
                g.LoopStr = CCheck(.optColRow_1.Checked)
                g.LinkSDCreate(MfPage, MfActive, Nothing)
                If g.ChildrenCount > 0 Then
                    MfActive.Selected = False
                    AddMfItem(g)
                    SetMfActive(g, False)
                    bEditFlag = True
                Else
                    GMsgBox(optsError, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "", Nothing, 0)
                End If
            Else
                With g
                    .LimX1Str = MfActive.LimX1Str
                    .LimX2Str = MfActive.LimX2Str
                    .LimY1Str = MfActive.LimY1Str
                    .LimY2Str = MfActive.LimY2Str
                    .LogX = MfActive.LogX
                    .LogY = MfActive.LogY
                End With
                ' optColRow_0 makes each column a series; the Else branch mirrors this with rows.
                If .optColRow_0.Checked Then
                    If .chkXYPlot.Checked Then
                        If .chkLast.Checked Then
                            ' With C1=0 and C2=3, np=1 plots columns 1, 2 and 3 against column 0.
                            ' With chkLast, np=3 plots only column 3.
                            np = pubCopyC2 - pubCopyC1
                        Else : np = 1
                        End If
                        ' Swapping makes the last column X and walks backwards: C1=0, C2=3 become
                        ' 3 and 0 with np=-1, plotting columns 2, 1 and 0 against column 3.
                        If .chkSwapXandY.Checked Then LSwap(pubCopyC1, pubCopyC2) : np = -np
                        For k = pubCopyC1 + np To pubCopyC2 Step np
                            n = New MfMake
                            With n
                                .FigType = FigTypeConstants.FIG_LINE
                                Call CopyStyle(n, MfTemplate)
                                ' An invisible template line would hide the plot, so it is forced
                                ' to solid.
                                If n.LineStyle = LineStyleConstants.Invisible Then n.LineStyle = LineStyleConstants.Solid
                                mkr = Nothing
                                If fUseSeries Then
                                    .LineColor = frmSeries.SeriesColor(m)
                                    .LineStyle = frmSeries.SeriesStyle(m)
                                    .LinePitch = frmSeries.SeriesPitch(m)
                                    .LineWidth = CSng(Eval(frmSeries.SeriesWidth(m)).Real)
                                    mkr = frmSeries.CreateMarker(m, False)
                                    m = (m + 1) Mod 10
                                End If
                                ' X is the first column of the range (after any swap) over the
                                ' same rows as Y column k.
                                .XFuncStr = element(1) & "|" & pubCopyC1 & "|" & pubCopyR1 & "|" & pubCopyC1 & "|" & pubCopyR2
                                .YFuncStr = element(1) & "|" & k & "|" & pubCopyR1 & "|" & k & "|" & pubCopyR2
                                ' A True result marks a failed link; the loop stops, and the group
                                ' is not inserted below.
                                If .LinkUpdate(MfPage, MfActive, Nothing) Then bLinkError = True : Exit For
                                ' A series with fewer than two points cannot form a line and is
                                ' dropped, though m has already advanced.
                                If .DataCount() >= 2 Then
                                    ' The marker is parented to its line and the line to the
                                    ' group, so both belong to the group.
                                    If mkr IsNot Nothing Then AddMfItem(mkr) : n.Children.Add(mkr, Nothing, Nothing, Nothing) : mkr.MfParent = n
                                    AddMfItem(n) : g.Children.Add(n, Nothing, Nothing, Nothing) : .MfParent = g
                                End If
                            End With
                        Next k
                    Else
                        ' Without XY pairing every column in the range, the first included, is its
                        ' own Y series, and X is given as column -1 over the same rows.
                        For k = pubCopyC1 To pubCopyC2
                            n = New MfMake
                            With n
                                .FigType = FigTypeConstants.FIG_LINE
                                Call CopyStyle(n, MfTemplate)
                                If n.LineStyle = LineStyleConstants.Invisible Then n.LineStyle = LineStyleConstants.Solid
                                If fUseSeries Then
                                    .LineColor = frmSeries.SeriesColor(m)
                                    .LineStyle = frmSeries.SeriesStyle(m)
                                    .LinePitch = frmSeries.SeriesPitch(m)
                                    .LineWidth = CSng(Eval(frmSeries.SeriesWidth(m)).Real)
                                    mkr = frmSeries.CreateMarker(m, False)
                                    m = (m + 1) Mod 10
                                End If
                                'k列全体の折れ線
                                .XFuncStr = element(1) & "|-1|" & pubCopyR1 & "|-1|" & pubCopyR2
                                .YFuncStr = element(1) & "|" & k & "|" & pubCopyR1 & "|" & k & "|" & pubCopyR2
                                If .LinkUpdate(MfPage, MfActive, Nothing) Then bLinkError = True : Exit For
                                If .DataCount() >= 2 Then
                                    If mkr IsNot Nothing Then AddMfItem(mkr) : n.Children.Add(mkr, Nothing, Nothing, Nothing) : mkr.MfParent = n
                                    AddMfItem(n) : g.Children.Add(n, Nothing, Nothing, Nothing) : .MfParent = g
                                End If
                            End With
                        Next k
                    End If
                Else
                    If .chkXYPlot.Checked Then
                        If .chkLast.Checked Then
                            np = pubCopyR2 - pubCopyR1
                        Else : np = 1
                        End If
                        ' With R1=0 and R2=4 the swap gives R1=4, R2=0, np=-1, so rows 3 down to 0
                        ' are plotted against row 4.
                        If .chkSwapXandY.Checked Then LSwap(pubCopyR1, pubCopyR2) : np = -np
                        For k = pubCopyR1 + np To pubCopyR2 Step np
                            n = New MfMake
                            With n
                                .FigType = FigTypeConstants.FIG_LINE
                                Call CopyStyle(n, MfTemplate)
                                If n.LineStyle = LineStyleConstants.Invisible Then n.LineStyle = LineStyleConstants.Solid
                                If fUseSeries Then
                                    .LineColor = frmSeries.SeriesColor(m)
                                    .LineStyle = frmSeries.SeriesStyle(m)
                                    .LinePitch = frmSeries.SeriesPitch(m)
                                    .LineWidth = CSng(Eval(frmSeries.SeriesWidth(m)).Real)
                                    mkr = frmSeries.CreateMarker(m, False)
                                    m = (m + 1) Mod 10
                                End If
                                ' X is the first row of the range across C1..C2; Y is row k across
                                ' the same columns.
                                .XFuncStr = element(1) & "|" & pubCopyC1 & "|" & pubCopyR1 & "|" & pubCopyC2 & "|" & pubCopyR1
                                .YFuncStr = element(1) & "|" & pubCopyC1 & "|" & k & "|" & pubCopyC2 & "|" & k
                                If .LinkUpdate(MfPage, MfActive, Nothing) Then bLinkError = True : Exit For
                                If .DataCount() >= 2 Then
                                    If mkr IsNot Nothing Then AddMfItem(mkr) : n.Children.Add(mkr, Nothing, Nothing, Nothing) : mkr.MfParent = n
                                    AddMfItem(n) : g.Children.Add(n, Nothing, Nothing, Nothing) : .MfParent = g
                                End If
                            End With
                        Next k
                    Else
                        ' Every row in the range is its own Y series, with row -1 given in place
                        ' of an X row.
                        For k = pubCopyR1 To pubCopyR2
                            n = New MfMake
                            With n
                                .FigType = FigTypeConstants.FIG_LINE
                                Call CopyStyle(n, MfTemplate)
                                If n.LineStyle = LineStyleConstants.Invisible Then n.LineStyle = LineStyleConstants.Solid
                                If fUseSeries Then
                                    .LineColor = frmSeries.SeriesColor(m)
                                    .LineStyle = frmSeries.SeriesStyle(m)
                                    .LinePitch = frmSeries.SeriesPitch(m)
                                    .LineWidth = CSng(Eval(frmSeries.SeriesWidth(m)).Real)
                                    mkr = frmSeries.CreateMarker(m, False)
                                    m = (m + 1) Mod 10
                                End If
                                .XFuncStr = element(1) & "|" & pubCopyC1 & "|-1|" & pubCopyC2 & "|-1"
                                .YFuncStr = element(1) & "|" & pubCopyC1 & "|" & k & "|" & pubCopyC2 & "|" & k
                                If .LinkUpdate(MfPage, MfActive, Nothing) Then bLinkError = True : Exit For
                                If .DataCount() >= 2 Then
                                    If mkr IsNot Nothing Then AddMfItem(mkr) : n.Children.Add(mkr, Nothing, Nothing, Nothing) : mkr.MfParent = n
                                    AddMfItem(n) : g.Children.Add(n, Nothing, Nothing, Nothing) : .MfParent = g
                                End If
                            End With
                        Next k
                    End If
                End If

                ' With a failed link or no usable series nothing is added. Otherwise the group
                ' replaces the axis as the selection and the document is marked edited.
                If bLinkError OrElse g.ChildrenCount = 0 Then
                    GMsgBox(optsError, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "", Nothing, 0)
                Else
                    MfActive.Selected = False
                    AddMfItem(g)
                    SetMfActive(g, False)
                    bEditFlag = True
                End If
            End If
        End With
        Redraw(False)
    End Sub

    ''' <summary>
    ''' Returns the name uppercased and trimmed, or "" if any prompt is left empty. It prompts again
    ''' until the name matches no object on the page, case-insensitively, and contains neither &lt;
    ''' nor &gt;. t is offered as the first default.
    ''' </summary>
    Private Function SetLinkObjname(ByVal t As String) As String
        Dim ErrMsg As String
        SetLinkObjname = ""
        ErrMsg = "リンク元のテーブルに名前を付けてください。大文字と小文字は区別しません。"
        t = UCase(Trim(GInputBox(Nothing, ErrMsg, "", t, "", "", False)))
        If Len(t) = 0 Then Exit Function
        Dim bDuplicate As Boolean
        Do
            bDuplicate = False
            For Each m As MfMake In MfCollection(MfPage)
                If UCase(m.ObjectName) = t Then bDuplicate = True : Exit For
            Next
            If bDuplicate Then
                t = UCase(Trim(GInputBox(Nothing, "同じページに同じ名前のオブジェクトがあります。<BR>別の名前を付けてください。", "", t, "", "", False)))
            ElseIf InStr(t, "<") + InStr(t, ">") Then 'System reserved
                t = UCase(Trim(GInputBox(Nothing, "オブジェクト名に半角の大小記号は使えません。<BR>別の名前を付けてください。", "", t, "", "", False)))
            Else : Exit Do
            End If
            If Len(t) = 0 Then Exit Function
        Loop
        SetLinkObjname = t
    End Function

#Region "Search link table"
	
	''' <summary>
	''' Draws a magenta outline one pixel outside the object's zoomed bounds into the canvas bitmap
	''' itself, so it remains until the image is redrawn.
	''' </summary>
	Private Sub HilightTable(ByVal m As MfMake)
		If m Is Nothing OrElse picCanvas.Image Is Nothing Then Exit Sub
		Using g As Graphics = Graphics.FromImage(picCanvas.Image)
			Using pen As New Pen(Color.Magenta)
				g.DrawRectangle(pen, ZoomCanvas * m.MinX - 1, ZoomCanvas * m.MinY - 1, ZoomCanvas * m.SizeX + 2, ZoomCanvas * m.SizeY + 2)
			End Using
		End Using
		picCanvas.Refresh()
	End Sub
	
	''' <summary>
	''' s is a link string TABLE|c1|r1|c2|r2. The block is placed inside the named table, and its
	''' rectangle on phdc is inverted.
	''' </summary>
	Private Sub ShowHilight(ByVal phdc As Integer, ByVal s As String)
		Dim m As MfMake
        Dim i As Integer
		
		If Len(s) = 0 Then Exit Sub
		Dim p() As String
		p = Split(s, "|")
		' Fewer than five fields, or a first column or row of -1 as used in the non-XY links,
		' leaves nothing to mark.
		If UBound(p) < 4 Then Exit Sub
		If Val(p(1)) < 0 Or Val(p(2)) < 0 Then Exit Sub
		
		Dim f As Boolean 'flag for conditions	
		' Only top-level objects are searched, and p(0) is compared unchanged against uppercased
		' names.
		For Each m In MfCollection(MfPage)
			If m.NoParent Then
				If Len(m.ObjectName) > 0 Then
					If UCase(m.ObjectName) = p(0) Then
						f = True
						Exit For
					End If
				End If
			End If
		Next 
		If Not f Then Exit Sub
		Dim q() As String
		' Field 0 of the table's XFuncStr is the default column width and field 1 the default row
		' height.
		q = Split(m.XFuncStr, "|")
		Dim xscale As Single
		Dim yscale As Single
		xscale = CSng(Eval(q(0)).Real)
		yscale = CSng(Eval(q(1)).Real)
		Dim currentdata As Single
		Dim steppitch As Single = yscale
		Dim editpitch As Single = xscale
		' Fields 39 and 41 act as flags; when set, fields 40 and 42 give the height of row 0 and
		' the width of column 0.
		If UBound(q) >= 42 Then
			If Val(q(39)) <> 0 Then
				steppitch = CSng(Eval(q(40)).Real)
				
			End If
            If Val(q(41)) <> 0 Then
                editpitch = CSng(Eval(q(42)).Real)
            End If
        End If
        If UBound(q) >= 44 Then
            currentdata = Val(q(44))
        End If
        Dim c1, C2, r1, R2 As Integer
		c1 = CInt2(p(1))
		r1 = CInt2(p(2))
		C2 = CInt2(p(3))
		R2 = CInt2(p(4))
		If r1 > R2 Then LSwap(r1, R2)
		If c1 > C2 Then LSwap(c1, C2)
		' Offsets from the table corner: index 0 is left of c1, 1 is top of r1, 2 is right of C2,
		' 3 is bottom of R2.
		Dim preheight() As Single = New Single() {0!, 0!, 0!, 0!}
		Dim x0, y0, W, H As Integer
		' Row 0 is steppitch high and later rows yscale. With steppitch 8, yscale 5, r1=2 and
		' R2=3, the top is 13 and the bottom 23, two rows high.
		If r1 > 0 Then preheight(1) += steppitch
        If r1 > 1 Then preheight(1) += yscale * (r1 - 1)
        preheight(3) += steppitch
        If R2 > 0 Then preheight(3) += yscale * (R2)
        '幅 
        Dim widths As String()
		Dim inc1 As Single
        ' When YFuncStr is set, fields from index 2 hold each column's width and the offsets are
        ' running sums. Otherwise column 0 is editpitch wide and the rest xscale.
        If Len(m.YFuncStr) > 0 Then
            widths = Split(m.YFuncStr, "|")
            If c1 > 0 Then
                For i = 0 To c1 - 1
                    preheight(0) += CSng(widths(2 + i))
                Next i
            End If
            For i = 0 To C2
                preheight(2) += CSng(widths(2 + i))
            Next i
        Else
            If c1 > 0 Then preheight(0) = editpitch
            If c1 > 1 Then preheight(0) += xscale * (c1 - 1)
            preheight(2) = editpitch
            If C2 > 0 Then preheight(2) += xscale * C2
        End If
        ' Rotations of 90, 180 and 270 map the unrotated offsets onto the rotated bounds, with
        ' rows running along X for 90 and 270; any other value uses the plain layout. Sizes get +1
        ' to cover the cell border.
        inc1 = m.FontEscapement
        If inc1 = 90 Then
            x0 = CInt2(ZoomCanvas * (m.MinX + preheight(1)))
            y0 = CInt2(ZoomCanvas * (m.MaxY - preheight(2)))
            W = CInt2(ZoomCanvas * (preheight(3) - preheight(1) + 1))
            H = CInt2(ZoomCanvas * (preheight(2) - preheight(0) + 1))
        ElseIf inc1 = 180 Then
            x0 = CInt2(ZoomCanvas * (m.MaxX - preheight(2)))
            y0 = CInt2(ZoomCanvas * (m.MaxY - preheight(3)))
            W = CInt2(ZoomCanvas * (preheight(2) - preheight(0) + 1))
            H = CInt2(ZoomCanvas * (preheight(3) - preheight(1) + 1))
        ElseIf inc1 = 270 Then
            x0 = CInt2(ZoomCanvas * (m.MaxX - preheight(3)))
            y0 = CInt2(ZoomCanvas * (m.MinY + preheight(0)))
            W = CInt2(ZoomCanvas * (preheight(3) - preheight(1) + 1))
            H = CInt2(ZoomCanvas * (preheight(2) - preheight(0) + 1))
        Else
            x0 = CInt2(ZoomCanvas * (m.MinX + preheight(0)))
            y0 = CInt2(ZoomCanvas * (m.MinY + preheight(1)))
            W = CInt2(ZoomCanvas * (preheight(2) - preheight(0) + 1))
            H = CInt2(ZoomCanvas * (preheight(3) - preheight(1) + 1))
        End If
        ' DSTINVERT inverts the destination pixels, so a second call with the same string restores
        ' them.
        PatBlt(phdc, x0, y0, W, H, &H550009) 'DSTINVERT
    End Sub
    Private Sub PopupMenuZoom_125_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuZoom_125.Click	'125%
        DoMenuZoom(125)
    End Sub
    Private Sub PopupMenuZoom_All_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuZoom_All.Click
        ' The All item passes -1 in place of a percentage.
        DoMenuZoom(-1)
	End Sub
	
	
	''' <summary>
	''' Copies column icol of the first nr rows, drops trailing empty entries and joins the rest
	''' with commas. For example "1","","3","" gives "1,,3", and an all-empty column gives "".
	''' </summary>
	Private Function ConvBunpuStr(ByRef ss(,) As String, ByVal nr As Integer, ByVal icol As Integer) As String
		Dim i As Integer
		Dim maxlen As Integer
        Dim s() As String
        ReDim s(nr - 1)
		For i = 0 To nr - 1
			s(i) = ss(i, icol)
		Next 
		For maxlen = nr - 1 To 0 Step -1
			If Len(s(maxlen)) > 0 Then Exit For
		Next 
		If maxlen < nr - 1 Then ReDim Preserve s(maxlen)
        Return Join(s, ",")
    End Function
#End Region

#End Region
End Class
