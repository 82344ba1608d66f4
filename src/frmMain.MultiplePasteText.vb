' Pastes tab- and CRLF-separated clipboard text into several selected graphs at once, one data
' series per graph, and checks whether such text is numeric. MultiplePasteText gathers the target
' graphs, or builds new ones inside selected axes. It then decides from the clipboard's row and
' column counts how cells map to series, and fills the graphs one at a time in an order chosen
' from their layout. SetValues turns each cell pair into a point, and IsTextNumeric validates the
' text line by line through Eval. Static variables keep the user's dialog answers from one call to
' the next.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'クリップボードのデータを複数個貼り付ける
	Private Function MultiplePasteText(ByVal t As String, ByVal trow As Integer, ByVal tcol As Integer) As Boolean
		
		' These keep their values between calls: the last paste direction and arrangement chosen,
		' and whether the user asked not to be asked again, so later pastes reuse them.
		Static ChooseBoxOK1 As Boolean
		Static ChooseBoxOK2 As Boolean
		Static ChooseBoxSel1 As Integer
		Static DataDirection1 As Integer
		Static DataDirection2 As Integer
		Static ChooseBoxSel2 As Integer
		
		Dim MfActive As MfMake
		Dim MfGraph, MfAxis As MfMake
		Dim MfX, MfY, MfCr, MfMarker As MfMake
		Dim MfList1 As New MfPageObj
		Dim MfList2 As New MfPageObj
		' Several of these are reused: N later receives the dialog check box state, and Method2
		' and C hold the smallest scaled X and Y while the next graph is searched for.
		Dim a, N, Method1, Method2, C, i, j, ret, Arrange As Integer
		Dim maxx, maxy, MinMinX, MinMinY As Single
		Dim islogx, islogy As Boolean
		Dim rowtext() As String
		Dim ts(), tx(), ty() As String
		Dim x(), y() As Single
		Dim AxisMinX, AxisMaxX, AxisMinY, AxisMaxY As Single
		
		'直線オブジェクトの数を取得
		For Each MfX In MfCollection(MfPage)
            ' Only selected top-level objects count. A plain group whose only child is a line and
            ' which has an axis becomes a graph to fill, and an axis group is collected
            ' separately.
            With MfX
                If .NoParent = True Then
                    If .Selected Then
                        If .FigType = FigTypeConstants.FIG_GROUP Then
                            If .FundType = "" Then
                                If .ChildrenCount = 1 Then
                                    If .Children(1).FigType = FigTypeConstants.FIG_LINE Then
                                        If Not FindAxis(MfX) Is Nothing Then MfList1.Add(MfX)
                                    End If
                                End If
                            ElseIf .FundType = "axis" Then
                                MfList2.Add(MfX)
                            End If
                        End If
                    End If
                End If
            End With
		Next 
		' N counts existing graphs and C counts axes; the result stays False on the early exits
		' below and becomes True once the paste is handled or cancelled.
		N = MfList1.Count
		C = MfList2.Count
		
		' With only axes selected, at least two are needed and each becomes one new graph, so N
		' takes their count; a single graph, or graphs mixed with axes, are refused.
		If N = 0 Then
			If C < 2 Then Exit Function 
			N = C
		ElseIf (N = 1) Then 
			Exit Function 
		Else
			If C > 0 Then
				GMsgBox("座標軸と直線オブジェクトを混合して選択した状態で貼り付けはできません。")
				Exit Function 
			End If
		End If
		
		'クリップボードのデータをどのように貼り付けるか判定する
		Dim q As String = "データの貼り付け方向"
		Dim s1 As String = "列データ(&C)|同じデータが縦に並ぶとして貼り付け"
		Dim s2 As String = "行データ(&R)|同じ系列が横に並ぶとして貼り付け"
		
		'列を指定して貼り付け
		If tcol = N + 1 And trow <> tcol Then
			Method1 = 1
			'行を指定して貼り付け
		ElseIf tcol = 2 * N And trow <> tcol Then 
			Method1 = 2
		ElseIf trow = N + 1 And trow <> tcol Then 
			Method1 = 3
		ElseIf trow = 2 * N And trow <> tcol Then 
			Method1 = 4
			'２重貼り付けができなかった場合、独立したデータの貼り付け
		Else
			If tcol = (N + 1) Then
				' The user picks column or row data, and the static direction variable remembers
				' the answer; any answer other than the first two cancels but still returns True.
				Select Case ChooseBox2(DataDirection1, q, s1, s2, "キャンセル#")
					Case 0
						Method1 = 1
					Case 1
						Method1 = 3
					Case Else
						MultiplePasteText = True
						Exit Function 
				End Select
			ElseIf tcol = (2 * N) Then 
				Select Case ChooseBox2(DataDirection2, q, s1, s2, "キャンセル#")
					Case 0
						Method1 = 2
					Case 1
						Method1 = 4
					Case Else
						MultiplePasteText = True
						Exit Function 
				End Select
			ElseIf tcol = N And trow > 2 Then 
				Method1 = 5
			ElseIf trow = N And tcol > 2 Then 
				Method1 = 6
			Else
				' The help topic differs for axes and for graphs; nothing is pasted, but True is
				' returned.
				If C = 0 Then
					frmMsgBox.SetHtmlHelp("multiplepaste")
				Else
					frmMsgBox.SetHtmlHelp("multipleaxes")
				End If
				GMsgBox("貼り付け先のオブジェクトの数をnとしたとき、クリップボードの行数または列数が(n+1)または(2×n)のとき、貼り付け可能です。<BR>それ以外の条件では貼り付けできません。", MsgBoxStyle.MsgBoxHelp)
				MultiplePasteText = True
				Exit Function 
			End If
		End If
		
		'新規グラフの作成
		If C > 0 Then
			' For axes, this object only carries the style from the dialog; its line settings and
			' an optional circle marker sized by the dialog are copied into each new graph.
			MfGraph = New MfMake
			CenterAlign(frmPasteLine, DLG_VERTPOS.DVP_Center)
            With frmPasteLine
                .colLine.Color = MfTemplate.LineColor
                .cmbWidth.Text = CStr(MfTemplate.LineWidth)
                ' Cancelling the dialog returns True with nothing created.
                If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                    MultiplePasteText = True
                    Exit Function
                End If
                If .chkLine.Checked Then
                    MfGraph.LineStyle = LineStyleConstants.Solid
                    MfGraph.LineColor = .colLine.Color
                    MfGraph.LineWidth = Eval(.cmbWidth.Text).Real
                    ' The chosen line color and width are written back to MfTemplate, so the
                    ' dialog opens with them next time.
                    MfTemplate.LineColor = MfGraph.LineColor
                    MfTemplate.LineWidth = MfGraph.LineWidth
                Else
                    MfGraph.LineStyle = LineStyleConstants.Invisible
                    MfGraph.LineColor = 0
                    MfGraph.LineWidth = 1
                End If
                If .chkData.Checked Then
                    MfCr = New MfMake
                    MfCr.FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    MfCr.FundType = "ellipse"
                    MfCr.SetDiagonal(0, 0, .cmbSize.Value, .cmbSize.Value, False)
                    MfCr.Isotropic = True
                    MfCr.CalcPoints(False)
                    MfCr.LineStyle = LineStyleConstants.Solid
                    MfCr.LineColor = .colData.Color
                    MfCr.LineWidth = 1
                    MfCr.FillColor = .colData.Color
                    MfCr.FillStyle = FillStyleConstants.FSSolid
                End If
            End With
			
			'貼り付けた時のためにメタファイルのコピーを取っておく Undoと同じ
			SetUndo()
            ' Undo was recorded before the new groups are added; MfList1 then holds the new groups
            ' as the paste targets.
            MfList1.Clear()
			For Each MfAxis In MfList2
				' Each axis gets a group whose four points are the axis box and whose only child
				' is a line from (MinX, MinY) to (MaxX, MaxY), plus an optional marker. This is
				' the same shape the collection loop above accepts as a graph.
				MfX = New MfMake
				MfY = New MfMake
				CopyStyle(MfY, MfGraph)
				CopyStyle(MfX, MfGraph)
                With MfX
                    .FigType = FigTypeConstants.FIG_LINE
                    .AddData(MfAxis.MinX(), MfAxis.MinY())
                    .AddData(MfAxis.MaxX(), MfAxis.MaxY())
                    .CalcPoints(False)
                    .MfParent = MfY
                    If Not MfCr Is Nothing Then
                        MfMarker = New MfMake
                        MfCr.CopyObject(MfMarker, False, False)
                        .Children.Add(MfMarker)
                        MfMarker.IsLineMarker = True
                        MfMarker.MfParent = MfX
                    End If
                End With
                With MfY
                    .FigType = FigTypeConstants.FIG_GROUP
                    .AddData(MfAxis.MinX(), MfAxis.MaxY())
                    .AddData(MfAxis.MaxX(), MfAxis.MaxY())
                    .AddData(MfAxis.MaxX(), MfAxis.MinY())
                    .AddData(MfAxis.MinX(), MfAxis.MinY())
                    .CalcPoints(False)
                    .Children.Add(MfX)
                    AddGroup(MfY)
                End With
                MfList1.Add(MfY)
            Next
        End If
		
		'開始パラメータの設定
		Arrange = CheckPositions(MfList1)
		Select Case Arrange
			Case 0
				If Not ChooseBoxOK1 Then
					N = 0
					' N receives the check box state. Once it is set, ChooseBoxOK1 skips the
					' question on later calls and the stored ChooseBoxSel1 is used as the answer.
					ret = ChooseBoxCheck2(ChooseBoxSel1, "グラフの配置", "", N, "縦方向に貼り付け(&V)|上から下に処理した後、右の列に移る", "横方向に貼り付け(&H)|左から右に処理した後、下の行に移る", "キャンセル#")
					If ret < 0 Or ret > 1 Then MultiplePasteText = True : Exit Function
					ChooseBoxOK1 = N
				Else
					ret = ChooseBoxSel1
				End If
			Case 2
				If Not ChooseBoxOK2 Then
					N = 0
					ret = ChooseBoxCheck2(ChooseBoxSel2, "グラフの配置", "", N, "背面から前面に貼り付け(&F)", "前面から背面に貼り付け(&B)", "キャンセル#")
					If ret < 0 Or ret > 1 Then MultiplePasteText = True : Exit Function
					ChooseBoxOK2 = N
				Else
					ret = ChooseBoxSel2
				End If
		End Select
		rowtext = Split(t, vbCrLf)
		
		'Undo情報をクリア
		If C = 0 Then SetUndo()
		' For existing graphs, undo is taken here before their data are replaced; for axes it was
		' already taken. Operated then marks which graphs are done.
		ClearSelection()
		For Each MfAxis In MfList1
			MfAxis.Operated = False
		Next 
		
		Do 
			'左上から貼り付ける
			MfX = MfList1.Item(1)
			' These start values are replaced by the first unpasted graph's scaled coordinates;
			' MfGraph stays Nothing once every graph is done.
			Method2 = 1000000000
			C = 1000000000
            MfGraph = Nothing
            ' ret is 0 for the first choice, or when the layout needs no choice, so that case
            ' takes the column-by-column order: smallest X first, then smallest Y.
            If ret = 0 Then
                For Each MfX In MfList1
                    If MfX.Operated = False Then
                        ' Coordinates are multiplied by 10 and converted by CInt2 before
                        ' comparing, so graphs whose converted X values match are ordered by Y.
                        If CInt2(10 * MfX.MinX()) < Method2 Then
                            Method2 = CInt2(10 * MfX.MinX())
                            C = CInt2(10 * MfX.MinY())
                            MfGraph = MfX
                        ElseIf CInt2(10 * MfX.MinX()) = Method2 Then
                            If CInt2(10 * MfX.MinY()) < C Then
                                C = CInt2(10 * MfX.MinY())
                                MfGraph = MfX
                            End If
                        End If
                    End If
                Next
            ElseIf Arrange = 2 Then
                ' Y is compared first, then X, but the list is scanned backwards. Because only a
                ' strictly smaller value replaces the candidate, exact ties go to the later list
                ' item, unlike the forward scans.
                For i = MfList1.Count To 1 Step -1
                    MfX = MfList1.Item(i)
                    If MfX.Operated = False Then
                        If CInt2(10 * MfX.MinY) < C Then
                            C = CInt2(10 * MfX.MinY)
                            Method2 = CInt2(10 * MfX.MinX)
                            MfGraph = MfX
                        ElseIf CInt2(10 * MfX.MinY) = C Then
                            If CInt2(10 * MfX.MinX) < Method2 Then
                                Method2 = CInt2(10 * MfX.MinX)
                                MfGraph = MfX
                            End If
                        End If
                    End If
                Next i
            Else
                For Each MfX In MfList1
                    If MfX.Operated = False Then
                        If CInt2(10 * MfX.MinY()) < C Then
                            C = CInt2(10 * MfX.MinY())
                            Method2 = CInt2(10 * MfX.MinX())
                            MfGraph = MfX
                        ElseIf CInt2(10 * MfX.MinY()) = C Then
                            If CInt2(10 * MfX.MinX()) < Method2 Then
                                Method2 = CInt2(10 * MfX.MinX())
                                MfGraph = MfX
                            End If
                        End If
                    End If
                Next
            End If

            If MfGraph Is Nothing Then
                'すべて貼り付け終わった場合
                SetMfActive(MfActive, False)
                Exit Do
            End If
            ' The target's axis supplies the limits and log flags that PasteData uses together
            ' with the graph's own box.
            MfAxis = FindAxis(MfGraph)
            AxisMinX = Eval(MfAxis.LimX1Str).Real
            AxisMaxX = Eval(MfAxis.LimX2Str).Real
            AxisMinY = Eval(MfAxis.LimY1Str).Real
            AxisMaxY = Eval(MfAxis.LimY2Str).Real
            islogx = MfAxis.LogX
            islogy = MfAxis.LogY
            MinMinX = MfGraph.MinX
            MaxX = MfGraph.MaxX
            MinMinY = MfGraph.MinY
            MaxY = MfGraph.MaxY
            ' a counts the points SetValues accepts for this graph and is passed to PasteData as
            ' the point count; j is the series index, 0 for the first graph filled.
            a = 0
            Select Case Method1
                Case 1
                    ReDim x(trow - 1)
                    ReDim y(trow - 1)
                    For i = 0 To trow - 1
                        ts = Split(rowtext(i), vbTab)
                        ' Column 0 is X for every graph and column 1+j is this graph's Y, so with
                        ' N=3 the second graph (j=1) reads column 2.
                        SetValues(a, x(a), ts(0), y(a), ts(1 + j))
                    Next i
                    MfGraph.Children.Item(1).PasteData(x, y, a, MinMinX, MinMinY, MaxX, MaxY, AxisMinX, AxisMinY, AxisMaxX, AxisMaxY, islogx, islogy)
                Case 2
                    ReDim x(trow - 1)
                    ReDim y(trow - 1)
                    For i = 0 To trow - 1
                        ts = Split(rowtext(i), vbTab)
                        ' Columns 2j and 2j+1 hold this graph's X and Y, so j=1 reads columns 2
                        ' and 3.
                        SetValues(a, x(a), ts(2 * j), y(a), ts(2 * j + 1))
                    Next i
                    MfGraph.Children.Item(1).PasteData(x, y, a, MinMinX, MinMinY, MaxX, MaxY, AxisMinX, AxisMinY, AxisMaxX, AxisMaxY, islogx, islogy)
                Case 3
                    ReDim x(tcol - 1)
                    ReDim y(tcol - 1)
                    ' Row 0 is the shared X row and row 1+j is this graph's Y row.
                    tx = Split(rowtext(0), vbTab)
                    ty = Split(rowtext(1 + j), vbTab)
                    For i = 0 To tcol - 1
                        SetValues(a, x(a), tx(i), y(a), ty(i))
                    Next i
                    MfGraph.Children.Item(1).PasteData(x, y, a, MinMinX, MinMinY, MaxX, MaxY, AxisMinX, AxisMinY, AxisMaxX, AxisMaxY, islogx, islogy)
                Case 4
                    ReDim x(tcol - 1)
                    ReDim y(tcol - 1)
                    ' Rows 2j and 2j+1 hold this graph's X and Y.
                    tx = Split(rowtext(2 * j), vbTab)
                    ty = Split(rowtext(2 * j + 1), vbTab)
                    For i = 0 To tcol - 1
                        SetValues(a, x(a), tx(i), y(a), ty(i))
                    Next i
                    MfGraph.Children.Item(1).PasteData(x, y, a, MinMinX, MinMinY, MaxX, MaxY, AxisMinX, AxisMinY, AxisMaxX, AxisMaxY, islogx, islogy)
                Case 5
                    ReDim x(trow - 1)
                    ReDim y(trow - 1)
                    For i = 0 To trow - 1
                        ts = Split(rowtext(i), vbTab)
                        ' X is the number of points accepted so far, giving 0, 1, 2 and so on; a
                        ' header row is still skipped because its Y is not numeric.
                        SetValues(a, x(a), CStr(a), y(a), ts(j))
                    Next i
                    MfGraph.Children.Item(1).PasteData(x, y, a, MinMinX, MinMinY, MaxX, MaxY, AxisMinX, AxisMinY, AxisMaxX, AxisMaxY, islogx, islogy)
                Case 6
                    ReDim x(tcol - 1)
                    ReDim y(tcol - 1)
                    ts = Split(rowtext(j), vbTab)
                    For i = 0 To tcol - 1
                        SetValues(a, x(a), CStr(a), y(a), ts(i))
                    Next i
                    MfGraph.Children.Item(1).PasteData(x, y, a, MinMinX, MinMinY, MaxX, MaxY, AxisMinX, AxisMinY, AxisMaxX, AxisMaxY, islogx, islogy)
            End Select
            ' Marking Operated removes the graph from the next search, and j moves on to the next
            ' series.
            MfGraph.Selected = True
            MfGraph.Operated = True
            MfActive = MfGraph
            j = j + 1
        Loop 
        Redraw()
        ' True tells the caller the paste was handled.
        MultiplePasteText = True
		
	End Function
	
	'クリップボードの中身を配列に設定する
	Private Sub SetValues(ByRef j As Integer, ByRef dx As Single, ByVal tx As String, ByRef dy As Single, ByVal ty As String)
		
		' Rows are skipped only until the first row whose X and Y are both numeric. After that
		' every row is taken, and Val yields 0 for text it cannot read. For rows "x, y" then "1,
		' 2", the first leaves j at 0 and the second stores (1, 2) and makes j 1.
		If j <> 0 OrElse (IsNumeric(tx) And IsNumeric(ty)) Then
			dx = VB.Val(tx)
			dy = VB.Val(ty)
			j = j + 1
		End If
				
	End Sub
	
	'クリップボードのデータが数値データかどうか判定する
	Private Function IsTextNumeric(ByVal t As String) As Boolean

        Dim ErrStr, ts() As String
        Dim i As Integer

        ' Multi-line text is checked one line at a time by recursion; the first failing line shows
        ' its own message and makes the whole result False.
        If InStr(t, vbCrLf) > 0 Then
            ts = Split(t, vbCrLf)
            For i = 0 To UBound(ts)
                If Not IsTextNumeric(ts(i)) Then IsTextNumeric = False : Exit Function
            Next
            Return True
        End If

        ErrStr = ""
        ' Eval errors are kept silent during the check, and the default display is restored
        ' afterwards, before any message.
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        If InStr(t, vbTab) = 0 Then
            Eval(t)
            If EvalError() Then ErrStr = t
        Else
            ' Each tab-separated cell is evaluated on its own; on the first failure the whole line
            ' is kept for the message.
            ts = Split(t, vbTab)
            For i = 0 To UBound(ts)
                Eval(ts(i))
                If EvalError() Then
                    ErrStr = t
                    Exit For
                End If
            Next
        End If
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        ' A failure shows the offending line and leaves the result at False.
        If Len(ErrStr) > 0 Then
            GMsgBox("数値に変換できないデータが含まれています。<BR>" & ErrStr)
        Else
            Return True
        End If

    End Function
End Class
