' Turns a group of distribution graphs into derived figures, or applies one set of settings to all
' of them. DoCreateDrawFromBunpuGraphs checks that the graphs share Y placement, value range and
' value count. It may also match them to an enclosing axis group on the page, and it orders their
' values left to right. It then builds either one draw-command group or a group of polylines, one
' line per data row across the graphs. DoSetBunpuRange opens the distribution-graph dialog once
' for every graph in the group and can convert all of them into bar graphs, either in place or on
' a copy. Both read shared state (vVertexMarkerSize, the marker and graph dialogs, the page
' collection) and call SetUndo before they change the page.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
    '頂点記号の大きさの前回値（分布グラフ）

	'bCommandPlot: Trueのときはコマンドプロットを作る
	'データセットを描くルーチン
	Private Function DoCreateDrawFromBunpuGraphs(ByVal bgg As MfMake, ByVal bCommandPlot As Boolean) As Boolean
		' Returns True only after a figure has been added; every validation failure or dialog
		' cancel leaves the default False. mf0 ends up as the matching axis group if one is found,
		' and mf1 as the figure that is built.
		Dim mf As MfMake
        Dim mf0, mf1, mf2 As MfMake
		Dim strValue() As String
		Dim nGraph As Integer
        Dim i, j, k As Integer
        Dim xmin, xmax, ymin1, ymax1 As Single
        Dim v1min, v1max As Single
        Dim y1min, y2min, y1max, y2max As Single
        Dim strSearch, strError As String

        ' The help topic and the message tail depend on the mode, so the same checks and messages
        ' serve both callers.
        If bCommandPlot Then
            strSearch = "createcommandplot"
            strError = "ときはコマンドプロットを描けません。"
        Else
            strSearch = "createlinegroup"
            strError = "ときは折れ線を描けません。"
        End If

        ' An empty group has nothing to draw, so the function returns False at once.
        nGraph = bgg.ChildrenCount()
        If nGraph = 0 Then Exit Function

        '座標軸を探す
        With bgg.Children(1)
            ' The first graph seeds the ranges; the loop below widens X to cover every graph but
            ' requires Y placement and the evaluated BGMin/BGMax to match exactly, because one
            ' vertical scale is used for all rows.
            xmin = .MinX : xmax = .MaxX : ymin1 = .MinY : ymax1 = .MaxY
            v1min = Eval(.BGMin).Real : v1max = Eval(.BGMax).Real
        End With

        For Each mf In bgg.Children
            If mf.MinX < xmin Then xmin = mf.MinX
            If mf.MaxX > xmax Then xmax = mf.MaxX
            If mf.MinY <> ymin1 OrElse mf.MaxY <> ymax1 Then
                frmMsgBox.SetHtmlHelp(strSearch)
                GMsgBox("分布グラフのY配置が異なる" & strError, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Function
            End If
            If CSng(Eval(mf.BGMin).Real) <> v1min OrElse CSng(Eval(mf.BGMax).Real) <> v1max Then
                frmMsgBox.SetHtmlHelp(strSearch)
                GMsgBox("分布グラフの最小値、最大値の設定が異なる" & strError, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Function
            End If
        Next mf
        ' Looks for a top-level axis group with the same Y placement whose X range covers all
        ' graphs; the first one found is used.
        For Each mf In MfCollection(MfPage)
            If mf.NoParent AndAlso (mf.FigType = FigTypeConstants.FIG_GROUP AndAlso mf.FundType = "axis") AndAlso _
                (mf.MinY = ymin1 AndAlso mf.MaxY = ymax1 AndAlso mf.MinX <= xmin AndAlso mf.MaxX >= xmax) Then
                mf0 = mf
                Exit For
            End If
        Next mf
        ' y1min..y1max is the 0 to 100 horizontal range that the command-plot coordinates are
        ' scaled into.
        y1min = 0 : y1max = 100
        If Not mf0 Is Nothing Then
            With mf0
                '対数軸ではないか
                If .LogY OrElse .LogX Then
                    frmMsgBox.SetHtmlHelp(strSearch)
                    GMsgBox("対数軸では" & strError, MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Function
                End If

                ' When an axis is found, its X extent replaces the data extent, so positions are
                ' scaled against the axis, and its Y limits must equal the graphs' value range.
                xmin = .MinX : xmax = .MaxX
                y2min = CSng(Eval(.LimY1Str).Real) : y2max = CSng(Eval(.LimY2Str).Real)
            End With
            If y2min <> v1min OrElse y2max <> v1max Then
                frmMsgBox.SetHtmlHelp(strSearch)
                GMsgBox("座標軸と分布グラフの最小値、最大値が一致しません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Function
            End If
        End If

        ' i starts at -1 so that the first graph sets the expected upper bound of its
        ' comma-separated values, and any later mismatch aborts; with four values per graph, i
        ' ends as 3. The loop also clears Operated for the ordering pass below.
        i = -1
        For Each mf In bgg.Children
            mf.Operated = False
            strValue = Split(mf.BGValue, ",")
            If i = -1 Then
                i = UBound(strValue)
            ElseIf i <> UBound(strValue) Then
                frmMsgBox.SetHtmlHelp(strSearch)
                GMsgBox("各分布グラフのデータ数が異なる" & strError, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Function
            End If
        Next mf

        '一覧表を作りmsort順にならべる
        Dim strList(i, nGraph - 1) As String
        ' strList holds value row i for graph column j, and vPosList holds the horizontal centre
        ' of column j.
        Dim vPosList(nGraph - 1) As Single
        ' Selection by rounded MinX: each pass picks the unprocessed graph with the smallest left
        ' edge, marks it Operated and fills the next column, so columns run left to right. A graph
        ' whose rounded MinX is not below 1000000 is never picked.
        j = 0
        Do
            k = 1000000
            mf2 = Nothing
            For Each mf In bgg.Children
                If Not mf.Operated AndAlso CInt2(mf.MinX) < k Then
                    k = CInt2(mf.MinX) : mf2 = mf
                End If
            Next mf
            If mf2 Is Nothing Then Exit Do
            mf2.Operated = True
            strValue = Split(mf2.BGValue, ",")
            For i = 0 To UBound(strValue)
                strList(i, j) = strValue(i)
            Next i
            vPosList(j) = mf2.CenterX
            j += 1
        Loop

        ' Command-plot mode: the marker choice becomes MARKER and style commands, followed by one
        ' POLYLINE per row, all joined with <BR> into the comment text of a draw group.
        If bCommandPlot Then
            '頂点記号がある場合
            Dim strBuffer As New StringBuilder
            Dim b As Boolean
            Dim vNoLine As Boolean = False
            strBuffer.Capacity = 1024

            CenterAlign(frmMarker, DLG_VERTPOS.DVP_Center)
            With frmMarker
                .chkIsometric.Visible = False
                .imcMarker.SelectedIndex = 0
                ' vVertexMarkerSize keeps the size chosen last time; zero means nothing has been
                ' chosen yet, so 5 is offered.
                If vVertexMarkerSize = 0 Then
                    .cmbSize.Text = "5"
                Else
                    .cmbSize.Text = vVertexMarkerSize
                End If
                Dim dlgResult As System.Windows.Forms.DialogResult = .ShowDialog()
                ' The isometric box is hidden only while the dialog is shown, and it is restored
                ' before the cancel check can exit.
                .chkIsometric.Visible = True
                If dlgResult <> Windows.Forms.DialogResult.OK Then Exit Function
                vVertexMarkerSize = Val(.cmbSize.Text)
                j = .imcMarker.SelectedIndex
                ' Index 0 means no marker. Otherwise commas in the colour texts are replaced by |
                ' so they fit the command argument separator.
                If j > 0 Then
                    vNoLine = True
                    strBuffer.Append("MARKER " & .cmbSize.Text & "|" & j & "<BR>")
                    If .colMarkerLine.Transparent Then
                        strBuffer.Append("LINESTYLE " & LineStyleConstants.Invisible & "<BR>")
                    Else
                        strBuffer.Append("LINESTYLE " & LineStyleConstants.Solid & "<BR>")
                        strBuffer.Append("LINECOLOR " & Replace(.colMarkerLine.ColorText, ",", "|") & "<BR>")
                        strBuffer.Append("LINEWIDTH " & .cmbMarkerWidth.Text.Trim & "<BR>")
                    End If
                    If .colMarkerFill.Transparent Then
                        strBuffer.Append("FILLSTYLE " & FillStyleConstants.FSTransparent & "<BR>")
                    Else
                        strBuffer.Append("FILLSTYLE " & FillStyleConstants.FSSolid & "<BR>")
                        strBuffer.Append("FILLCOLOR " & Replace(.colMarkerFill.ColorText, ",", "|") & "<BR>")
                    End If
                End If
            End With

            ' Each row becomes x|y pairs for the graphs with a non-blank value. X is the column
            ' centre scaled into 0..100: a centre of 150 with xmin 100 and xmax 300 gives
            ' (50*100)/200 = 25. Y is the raw value, read against the Y limits set below.
            For i = 0 To UBound(strList, 1)
                b = False
                Dim strBuffer2 As String = ""
                For j = 0 To nGraph - 1
                    If Len(Trim(strList(i, j))) > 0 Then
                        If b Then strBuffer2 &= "|"
                        strBuffer2 &= CStr(((vPosList(j) - xmin) * (y1max - y1min)) / (xmax - xmin)) & "|" _
                                    & Trim(strList(i, j))
                        b = True
                    End If
                Next j
                If Len(strBuffer2) > 0 Then
                    strValue = Split(strBuffer2, "|")
                    ' At least four tokens, that is two points, are needed for a polyline, so a
                    ' row with one value is dropped.
                    If UBound(strValue) >= 3 Then
                        strBuffer.Append("POLYLINE " & strBuffer2 & "<BR>")
                    End If
                End If
            Next i
            ' MARKER 0 ends the marker setting after the polylines.
            If vNoLine Then strBuffer.Append("MARKER 0")
            mf1 = New MfMake
            With mf1
                .FigType = FigTypeConstants.FIG_GROUP
                .FundType = "draw"
                ' The X limits match the 0..100 scaling above. The Y limits come from the axis, or
                ' else from the first graph's range, which the checks above made common to all
                ' graphs.
                .LimX1Str = "0" : .LimX2Str = "100"
                If mf0 Is Nothing Then
                    .LimY1Str = bgg.Children.First.BGMin
                    .LimY2Str = bgg.Children.First.BGMax
                Else
                    .LimY1Str = mf0.LimY1Str : .LimY2Str = mf0.LimY2Str
                End If
                ' The group covers the graphs' rectangle, with the axis X extent in place of the
                ' data extent when an axis was found.
                .SetDiagonal(xmin, ymin1, xmax, ymax1, False)
                .CommentStr = strBuffer.ToString

                ' With no marker and no row having two points the text is empty, so nothing is
                ' added and False is returned.
                If Len(Trim(.CommentStr)) = 0 Then
                    Exit Function
                End If
                .CalcPoints(False)
            End With
            ' SetUndo is called before UpdateDrawPlot places the new figure.
            SetUndo(Nothing)

            UpdateDrawPlot(mf1, True)
        Else
            ' Line mode: strF and sSize stay empty unless a marker is picked, and sSize > 0 then
            ' decides whether each line gets a marker child.
            Dim strF As String = Nothing
            Dim sSize As Single = Nothing
            CenterAlign(frmMarker, DLG_VERTPOS.DVP_Center)
            With frmMarker
                .chkIsometric.Visible = False
                .imcMarker.SelectedIndex = 0
                If vVertexMarkerSize = 0 Then
                    .cmbSize.Text = "5"
                Else
                    .cmbSize.Text = vVertexMarkerSize
                End If
                Dim dlgResult As System.Windows.Forms.DialogResult = .ShowDialog()
                .chkIsometric.Visible = True
                If dlgResult <> Windows.Forms.DialogResult.OK Then Exit Function
                vVertexMarkerSize = Val(.cmbSize.Text)
                j = .imcMarker.SelectedIndex

                If j > 0 Then
                    strF = .IndexToFundType(j)
                    sSize = vVertexMarkerSize
                End If
            End With
            SetUndo(Nothing)
            mf1 = New MfMake
            mf1.FigType = FigTypeConstants.FIG_GROUP
            ' One polyline per data row; strList is indexed (row, column), so here j is the row
            ' and i is the graph.
            For j = 0 To UBound(strList, 1)
                If sSize > 0 Then
                    ' The marker is first tried as a function marker; if FuncMarker fails, it
                    ' becomes an isotropic fundamental shape of that type, sSize square.
                    mf2 = New MfMake
                    With mf2
                        .SetDiagonal(0, 0, sSize, sSize, False)
                        If Not .FuncMarker(strF, True) Then
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                            .FundType = strF
                            .Isotropic = True
                        End If
                        .CalcPoints(False)
                        .IsLineMarker = True
                    End With
                    With frmMarker
                        ' Line and fill styles copy the dialog's choices; a transparent line gets
                        ' width 1.
                        If .colMarkerLine.Transparent Then
                            mf2.LineStyle = LineStyleConstants.Invisible : mf2.LineWidth = 1
                        Else
                            mf2.LineStyle = LineStyleConstants.Solid : mf2.LineColor = .colMarkerLine.Color
                            mf2.LineWidth = Val(.cmbMarkerWidth.Text)
                        End If

                        If .colMarkerFill.Transparent Then
                            mf2.FillStyle = FillStyleConstants.FSTransparent
                        Else
                            mf2.FillStyle = FillStyleConstants.FSSolid : mf2.FillColor = .colMarkerFill.Color
                        End If
                    End With
                End If

                mf = New MfMake
                With mf
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineStyle = LineStyleConstants.Solid : .LineWidth = 1 : .LineColor = COLOR_BLACK
                    ' Y maps the value linearly from v1min..v1max onto ymax1..ymin1, so larger
                    ' values sit nearer ymin1. With ymin1 100, ymax1 500, v1min 0 and v1max 10, a
                    ' value of 2.5 gives 500 - 400*0.25 = 400. Blank entries are skipped, and the
                    ' line joins the remaining points directly.
                    For i = 0 To nGraph - 1
                        If Len(Trim(strList(j, i))) > 0 Then
                            .AddData(vPosList(i), _
                            CSng(ymax1 + (ymin1 - ymax1) * (Eval(strList(j, i)).Real - v1min) / (v1max - v1min)))
                        End If
                    Next i
                End With
                ' Only rows with two or more points are kept. The marker is added to the page and
                ' made the line's child, and the line becomes a child of mf1.
                If mf.DataCount >= 2 Then
                    mf.CalcPoints(False)
                    If sSize > 0 Then
                        AddMfItem(mf2)
                        AddMfItem(mf)

                        mf.Children.Add(mf2, Nothing, Nothing, Nothing)
                        mf2.MfParent = mf
                    Else
                        AddMfItem(mf)
                    End If

                    mf1.Children.Add(mf, Nothing, Nothing, Nothing)
                    mf.MfParent = mf1
                End If
            Next j

            ' If no row produced a line, no group is added and False is returned.
            If mf1.ChildrenCount = 0 Then
                Exit Function
            End If
            ' The group spans the axis rectangle when one was found, and otherwise the graphs'
            ' rectangle.
            If mf0 Is Nothing Then
                mf1.GroupComplete(xmin, ymin1, xmax, ymax1)
            Else
                mf1.GroupComplete(mf0.MinX, mf0.MinY, mf0.MaxX, mf0.MaxY)
            End If
            mf1.CalcPoints(False)
            AddMfItem(mf1)
        End If
        ' Both modes end by selecting the new figure, redrawing and marking the document as
        ' edited.
        ClearSelection()
        SetMfActive(mf1, True)
        Redraw(False)
        bEditFlag = True
        DoCreateDrawFromBunpuGraphs = True
    End Function

	'複数分布の軸の最小値、最大値を設定する
    Private Sub DoSetBunpuRange(ByVal bgg As MfMake)
        ' Applies the frmBunpuGraph dialog, opened on the first graph, to every graph in bgg, and
        ' can optionally turn them into bar graphs.
        Dim bgGroup As MfMake
        Dim i, iCount, BarStyle As Integer
        Dim bRangeDiff, bMarkerDiff As Boolean
        Dim mf, mfBarGraph As MfMake

        iCount = bgg.ChildrenCount
        ' Fewer than two graphs leave nothing to set together.
        If iCount < 2 Then Exit Sub

        '軸が異なる場合はエラー
        With bgg
            ' BGMin and BGMax are compared as strings against the first graph, so equal values
            ' written differently count as different.
            For i = 2 To iCount
                If .Children(1).BGMin <> .Children(i).BGMin Then
                    bRangeDiff = True
                    Exit For
                End If
                If .Children(1).BGMax <> .Children(i).BGMax Then
                    bRangeDiff = True
                    Exit For
                End If
            Next i
        End With
        If bRangeDiff Then
            GMsgBox("軸の最小値と最大値が異なる分布グラフが含まれているので、軸とスタイルを一括設定することはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        '基準値を箱ひげ図の基準として取り扱うべき、点の表示をすべき、などが異なるならエラー
        With bgg
            For i = 2 To iCount
                ' A YFuncStr mismatch is a hard error, while the style differences below only need
                ' confirmation. bMarkerDiff is still False afterwards, because a True result
                ' exits.
                If .Children(i).YFuncStr <> .Children(1).YFuncStr Then
                    bMarkerDiff = True
                End If
            Next i
        End With
        If bMarkerDiff Then
            GMsgBox("データ点を箱ひげ図の基準値として取り扱うものとそうでないものが混在しているので、スタイルを一括設定することはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        With bgg
            For i = 2 To iCount
                If .Children(i).BGMark <> .Children(1).BGMark Then
                    bMarkerDiff = True
                End If
                If .Children(i).BGMarkPos <> .Children(1).BGMarkPos Then
                    bMarkerDiff = True
                End If
                If .Children(i).BGStdWidth <> .Children(1).BGStdWidth Then
                    bMarkerDiff = True
                End If
                If .Children(i).BGStd <> .Children(1).BGStd Then
                    bMarkerDiff = True
                End If
                If .Children(i).ExchangeXY <> .Children(1).ExchangeXY Then
                    bMarkerDiff = True
                End If
            Next i
        End With
        If bMarkerDiff Then
            If GMsgBox("スタイルの設定が異なる分布グラフが含まれています。<BR>続行すると、完了したときに選択した分布グラフのスタイルはすべて同じになります。<BR>続行しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Data-specific controls are disabled so that the dialog edits only settings shared by all
        ' graphs; SkipUpdate stays set while the dialog is open.
        mf = bgg.Children(1)
        With frmBunpuGraph
            .InitDialogWith(mf, True)
            .nToBarGraph = 0 : .Tag = ""
            CenterAlign(frmBunpuGraph, DLG_VERTPOS.DVP_Center)
            .SkipUpdate = True
            .txtData.Enabled = False : .txtData.BackColor = System.Drawing.SystemColors.Control
            .cmdQTL.Enabled = False
            .chkKeyPoints.Enabled = False
            .chkSwap.Enabled = False
            .cmdClear.Enabled = False : .cmdPaste.Enabled = False : .cmdCopy.Enabled = False
            .cmdDisplay.Enabled = False
            .chkPasteData.Checked = False : .chkPasteData.Enabled = False
            .txtDistance.Enabled = False
            .Linked = False
            .ShowDialog(Me)
            .SkipUpdate = False

            .chkKeyPoints.Enabled = True
            System.Windows.Forms.Application.DoEvents()
            If .DialogResult = System.Windows.Forms.DialogResult.OK Then
                '棒グラフへの変換か？
                If .nToBarGraph > 0 Then
                    ' For conversion, the distribution type picks the bar style directly.
                    ' Otherwise the user chooses from options listed in the same order as those
                    ' numbers, and a negative result exits before any change.
                    Select Case .BunpuType
                        Case BunpuTypeConstants.BunpuSE : BarStyle = 2
                        Case BunpuTypeConstants.BunpuSD : BarStyle = 0
                        Case BunpuTypeConstants.BunpuSDn : BarStyle = 1
                        Case BunpuTypeConstants.BunpuCI : BarStyle = 3
                        Case Else
                            BarStyle = ChooseBoxEx("", "どのスタイルで棒グラフを作りますか", New Object() _
                             {"平均値+SD (&S)*|分母n-1の標準偏差", _
                              "平均値+SDn (&N)|分母nの標準偏差", _
                              "平均値+SE (&E)|標準誤差", _
                              "平均値+CI (&C)|95%信頼区間", _
                              "キャンセル#"})
                            If BarStyle < 0 Then Exit Sub
                    End Select
                End If

                ' Every graph takes the dialog settings and is rebuilt, even when it is converted
                ' afterwards.
                SetUndo(Nothing)
                For Each mfBarGraph In bgg.Children
                    .GetDialogData(mfBarGraph, True)
                    UpdateBunpuGraph(mfBarGraph, True, 0, 0)
                Next mfBarGraph

                '折れ線のままか？
                If .nToBarGraph = 0 Then
                    ' 0 keeps the graphs as distribution graphs and only reselects the group.
                    SetMfActive(bgg, False)
                Else
                    ' 1 converts the graphs in place. 2 converts a copy, inserted after bgg when
                    ' bgg is on the page, or otherwise added as a new group while the originals
                    ' are deselected.
                    If .nToBarGraph = 1 Then
                        bgGroup = bgg
                    ElseIf .nToBarGraph = 2 Then
                        bgGroup = New MfMake
                        bgg.CopyGroup(bgGroup)
                        If MfCollection(MfPage).Exists(bgg) Then
                            AddGroupAfter(bgGroup, bgg)
                            bgg.Selected = False
                        Else
                            AddGroup(bgGroup)
                            For Each mfBarGraph In bgg.Children
                                mfBarGraph.Selected = False
                            Next mfBarGraph
                        End If

                    End If
                    ' LoopStr packs 1, the bar style and the raw comma list, and the mean and
                    ' spread are computed from it. Previous children are deleted, the marker is
                    ' cleared, and the mark position comes from the bar-graph dialog's text.
                    For Each mfBarGraph In bgGroup.Children
                        With mfBarGraph
                            .DeleteChildren(False)
                            .FundType = "bargraph"
                            .BGStyle = 1
                            .LoopStr = "1," & BarStyle & "," & .BGValue
                            .BGValue = CStr(MeanFromLoopStr(.LoopStr))
                            .BGStd = CStr(StdFromLoopStr(.LoopStr))
                            .BGMark = "" : .BGMarkPos = frmBarGraph.txtMarkPos.Text
                            .AutoRange = True
                            .YFuncStr = ""
                        End With
                        UpdateBarGraph(mfBarGraph)
                    Next mfBarGraph
                    SetMfActive(bgGroup, False)
                End If

                Redraw(False)
                bEditFlag = True
            End If
        End With
    End Sub

End Class
