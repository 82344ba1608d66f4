' Builds and edits distribution graphs on the current page from a dragged rectangle, from the
' settings dialog or from numeric text on the clipboard, and can turn a finished distribution
' graph into a bar graph of mean and error. A graph may be linked to a table range. Such a graph
' can have its data edited through the table, or be unlinked. A new one can be made by a link
' paste when the clipboard matches a table's copied cells. The other handlers set the line
' transparency of the selection, open the application folder, and run export and save commands
' that each finish with EndMenu.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True after an accepted link-data edit, a non-empty paste or a successful dialog
    ''' build; unlinking, cancels, failed checks and CONVERT_NODIALOG, which skips all work, leave
    ''' it False. CONVERT_SHOWDIALOG edits the active object, while other modes treat (MoveX, MoveY)
    ''' to (x, y) as a dragged rectangle for the dialog.
    ''' </summary>
    Private Function BunpuGraph(ByVal ConvertMode As ConvertModeConstants, ByVal x As Single, ByVal y As Single) As Boolean
        Dim i As Integer, j As Integer
        Dim MfTmp As MfMake
        Dim NumLoop As Integer
        Dim fmtSD As String, fmtSDn As String
        Dim fmtSE As String
        Dim fmtCI As String
        Dim mfObj As MfMake

        ' Static, so the value passed to the choice boxes and the error-bar width setting carry
        ' over between calls; bandwidth later becomes BGStyle as 1 + bandwidth.
        Static DefBunpuType As Integer
        Static bandwidth As Integer

        If ConvertMode <> ConvertModeConstants.CONVERT_NODIALOG Then
            Dim str As String
            Dim fr As frmBunpuGraph
            ' fr refers to the form's default instance, the same one CenterAlign positions below,
            ' so controls not reset here keep earlier values.
            fr = frmBunpuGraph
            Dim LinkStr As String
            Dim r As Integer
            Dim dt As Integer
            Dim Sx As Single
            Dim upRectGrp As MfMake
            Dim Linked As Boolean

            If ConvertMode = ConvertModeConstants.CONVERT_SHOWDIALOG Then
                'すでに分布図なら、その図をコピー
                Dim ans As Integer

                ' A non-empty LimZ1Str marks a graph linked to a table range; only linked graphs
                ' get this choice box, whose answers are 0 edit data, 1 axis and style (falls
                ' through to the dialog), 2 unlink, anything else cancel.
                Linked = Len(MfActive.LimZ1Str) > 0
                If Linked Then
                    ans = ChooseBox2(DefBunpuType, "分布グラフの設定", "データの編集(&D)", "軸とスタイルの設定(&S)", "リンクを解除(&L)", "キャンセル#")
                    If ans = 0 Then
                        LinkStr = MfActive.LinkSource
                        ' LinkSource holds a page number, a backslash and the table's object name;
                        ' for "3\TABLE1" r becomes 3 and LinkStr becomes "TABLE1" in upper case,
                        ' to match the upper-cased object names below.
                        dt = InStr(LinkStr, "\")
                        If dt > 0 Then
                            r = Val(LinkStr.Substring(0, dt - 1))
                            LinkStr = Trim(UCase(Mid(LinkStr, dt + 1)))
                            ' A table on another page is not edited from here; the user may only
                            ' jump to that page, and the function ends either way.
                            If r <> MfPage Then
                                If GMsgBox("リンク元テーブルは別ページにあります。<BR>ページを移動しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) <> MsgBoxResult.Yes Then GoTo Done
                                PageTo(r, False)
                                GoTo Done
                            End If
                        End If
                        ' Looks up the linked table on the current page by object name; with no
                        ' match the function ends without changes.
                        For Each mfObj In MfCollection(MfPage)
                            If Not String.IsNullOrEmpty(mfObj.ObjectName) Then
                                If mfObj.ObjectName.ToUpper = LinkStr Then
                                    ' pubRange carries the linked range into EditTable and back;
                                    ' if the first range came back different, the graph's link is
                                    ' rewritten and its data rebuilt before redrawing, and
                                    ' pubRange is cleared afterwards.
                                    pubRange = New List(Of String)
                                    AddRange(MfActive.LimZ1Str)
                                    HilightTable(mfObj)
                                    If EditTable(mfObj, ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0, 0) Then
                                        If MfActive.LimZ1Str <> pubRange(0) Then
                                            MfActive.LimZ1Str = pubRange(0)
                                            UpdateBunpuGraph(MfActive, True, 0, 0)
                                        End If
                                        Redraw(False)
                                        BunpuGraph = True
                                    End If
                                    pubRange = Nothing
                                    GoTo Done
                                End If
                            End If
                        Next
                        GoTo Done
                    ElseIf ans = 2 Then
                        ' Unlinking records undo first, then drops the table link and marks the
                        ' document edited, but leaves the result False.
                        SetUndo(Nothing)
                        MfActive.LinkRemove()
                        Redraw(False)
                        bEditFlag = True
                        GoTo Done
                    ElseIf ans <> 1 Then
                        GoTo Done
                    End If
                End If

                ' Answer 1 and unlinked graphs open the dialog loaded from the active graph,
                ' keeping its current size.
                fr.Linked = Linked
                fr.InitDialogWith(MfActive, False)
                fr.SizeX = MfActive.SizeX
                fr.SizeY = MfActive.SizeY
            Else
                fr.Linked = False
                For Each mfObj In MfCollection(MfPage)
                    ' Looks for a top-level axis group whose X range contains x: the product of
                    ' the distances to MinX and MaxX is zero or negative, e.g. MinX 100, MaxX 400,
                    ' x 250 gives -150 × 150 < 0.
                    If mfObj.NoParent AndAlso mfObj.FigType = FigTypeConstants.FIG_GROUP AndAlso mfObj.FundType = "axis" AndAlso (mfObj.MinX - x) * (mfObj.MaxX - x) <= 0 Then
                        If mfObj.MinY = y OrElse mfObj.MaxY = y Then
                            ' When both the drag's start Y and end Y lie on that axis's Y edges,
                            ' the axis's Y limit strings prefill the dialog range so the new graph
                            ' uses the same scale.
                            If mfObj.MinY = MoveY OrElse mfObj.MaxY = MoveY Then
                                '移動前の位置にあればそれを使用
                                fr.txtMin.Text = mfObj.LimY1Str
                                fr.txtMax.Text = mfObj.LimY2Str
                                Exit For
                            End If
                        End If
                    End If
                Next
                fr.chkKeyPoints.Checked = False
                fr.chkFront.Checked = False
                ' The size is the dragged rectangle's extent in each direction, e.g. MoveX 50 and
                ' x 20 give a width of 30.
                fr.SizeX = Math.Abs(MoveX - x)
                fr.SizeY = Math.Abs(MoveY - y)
            End If
            ' Tag is cleared so only this run of the dialog can leave "PASTE" in it; the paste
            ' option is offered only in CONVERT_NEW mode and unchecked otherwise.
            fr.Tag = ""
            fr.chkPasteData.Enabled = (ConvertMode = ConvertModeConstants.CONVERT_NEW)
            If Not fr.chkPasteData.Enabled Then fr.chkPasteData.Checked = False
            CenterAlign(frmBunpuGraph, DLG_VERTPOS.DVP_Center)

            ' DoEvents lets pending window messages run after the dialog closes; SetUndo then
            ' records the state before any object changes.
            If fr.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                'Idle
                System.Windows.Forms.Application.DoEvents()
                '---------------------------------------------------------------
                Linked = fr.Linked
                SetUndo(Nothing)
                ' The paste path needs a mode of 0 and the PASTE tag; the clipboard is parsed into
                ' an nRow by nCol grid of cell text.
                If ConvertMode = 0 AndAlso fr.Tag = "PASTE" Then
                    Dim nRow, nCol As Integer, asCell(,) As String
                    Dim EvalError As Boolean, bPasted As Boolean

                    'クリップボードの内容を取り出してからにする
                    AnalyzeClipboard(nRow, nCol, asCell)
                    ' StartCheckNumeric and EndCheckNumeric bracket the evaluation of the pasted
                    ' cells; a cell that sets the eval error ends the paste with a message.
                    StartCheckNumeric()
                    ' Every cell must evaluate as a number; the first failure ends the check.
                    For i = 0 To nRow - 1
                        For j = 0 To nCol - 1
                            Eval(asCell(i, j))
                            If modMain.EvalError() <> 0 Then
                                EvalError = True
                                Exit For
                            End If
                        Next
                        If EvalError Then Exit For
                    Next
                    EndCheckNumeric()

                    If EvalError Then
                        GMsgBox("貼り付けるテキストに数値以外が含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Else
                        Dim dr() As String, mr, mc, vr, vc As Integer
                        Dim mfTable As MfMake
                        Dim r0, c0 As Integer
                        Dim cellOverflow As Boolean

                        ' pubCopySource holds page, table key, first column, first row, last
                        ' column and last row of the last table copy, split on "|"; a link paste
                        ' is considered only when that copy came from a table on this page.
                        If Len(modMain.pubCopySource) > 0 Then
                            dr = Split(modMain.pubCopySource, "|")
                            If Val(dr(0)) = MfPage Then
                                mfTable = MfCollection(MfPage).Item(dr(1))
                                If Not mfTable Is Nothing Then
                                    frmSheet.xs.TableMode = True
                                    ' Loads the table into the sheet control so its cells can be
                                    ' read back as text for the comparison.
                                    GetTableData(mfTable, mr, mc, frmSheet.xs)
                                    vc = CInt2(dr(2))
                                    vr = CInt2(dr(3))
                                    c0 = CInt2(dr(4))
                                    r0 = CInt2(dr(5))
                                    ' cellOverflow starts True and stays True only if the pasted
                                    ' block fits in the copied range and each non-empty pasted
                                    ' cell equals its table cell as Single; e.g. vc 2 and nCol 3
                                    ' reach column 4, so a copy ending at c0 3 fails the fit test.
                                    cellOverflow = True
                                    If vc + nCol - 1 > c0 Then cellOverflow = False
                                    If vr + nRow - 1 > r0 Then cellOverflow = False

                                    With frmSheet.xs
                                        'ここでテーブルの値と貼り付ける値の比較を行う
                                        If cellOverflow Then
                                            For i = 0 To nRow - 1
                                                For j = 0 To nCol - 1
                                                    If Len(asCell(i, j)) > 0 Then
                                                        str = .CellTextEx(vr + i, vc + j, True)
                                                        If CSng(Eval(asCell(i, j)).Real) <> CSng(Eval(str).Real) Then
                                                            cellOverflow = False
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                                If Not cellOverflow Then Exit For
                                            Next
                                        End If
                                        ' The sheet is cleared after the comparison, whether or
                                        ' not it matched.
                                        .Clear(1, 1, False)
                                    End With

                                    If cellOverflow Then
                                        ' A match offers 0 link paste, 1 normal paste, 2 cancel.
                                        i = ChooseBox("分布グラフの作成", "テーブルからリンク貼り付け(&L)*", "通常の貼り付け(&P)", "キャンセル#")
                                        If i = 2 Then
                                            GoTo Quit
                                        ElseIf i = 0 Then
                                            ' A link needs the table to have an object name; if
                                            ' naming is cancelled, the paste falls back to a
                                            ' normal one and the table key is blanked.
                                            If Len(mfTable.ObjectName) = 0 Then
                                                str = SetLinkObjname(ModifyObjname("TABLE", Nothing))
                                                If Len(str) = 0 Then
                                                    cellOverflow = False
                                                    dr(1) = ""
                                                    GMsgBox("テーブルのオブジェクト名の設定がキャンセルされたので、通常の貼り付けを行います。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                                                Else
                                                    cellOverflow = True
                                                    mfTable.ObjectName = str
                                                    dr(1) = str
                                                End If
                                            Else
                                                cellOverflow = True
                                                dr(1) = mfTable.ObjectName
                                            End If
                                        ElseIf i = 1 Then
                                            cellOverflow = False
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' An empty clipboard (nRow 0) creates nothing and the result stays False.
                        If nRow <> 0 Then
                            Dim ans2 As Integer
                            ' A single row is swapped into one column and makes one graph. A
                            ' larger grid asks whether columns (0) or rows (1) are the data sets;
                            ' rows swap the grid and set bPasted so the link strings below address
                            ' table rows.
                            If nCol <> 1 Then
                                If nRow = 1 Then
                                    Call SwapRowCol(nRow, nCol, asCell)
                                Else
                                    ans2 = ChooseBox("", "各列を1つの分布グラフのデータとする(&X)*", "各行を1つの分布グラフのデータとする(&Y)", "キャンセル#")
                                    If ans2 = 1 Then
                                        Call SwapRowCol(nRow, nCol, asCell)
                                        bPasted = True
                                    ElseIf ans2 <> 0 Then
                                        GoTo Quit
                                    End If
                                End If
                            End If
                            If nCol = 1 Then
                                '１列の単一のグラフとして作る
                                MfTmp = New MfMake()
                                With MfTmp
                                    .FigType = FigTypeConstants.FIG_GROUP
                                    .FundType = "bunpu"
                                    CopyStyle(MfTmp, MfTemplate)
                                    CopyFontStyle(MfTmp, MfTemplate)
                                    .GeometricPen = (GeometricPenConstants.GPEN_RECT)

                                    .LineStyle = (LineStyleConstants.Solid)
                                    .LineWidth = (1!)

                                    .FillStyle = (FillStyleConstants.FSSolid)

                                    .AddData(MoveX, MoveY)
                                    .AddData(x, MoveY)
                                    .AddData(x, y)
                                    .AddData(MoveX, y)
                                    .CalcPoints(False)

                                    .BGValue = ConvBunpuStr(asCell, nRow, 0)
                                    If cellOverflow Then
                                        .LimZ1Str = dr(1) & "|" & vc & "|" & vr & "|" & c0 & "|" & r0
                                    End If
                                End With

                                ' The dialog settings are applied before UpdateBunpuGraph builds
                                ' the graph's content from them.
                                fr.GetDialogData(MfTmp, True)
                                UpdateBunpuGraph(MfTmp, False, 0, 0)

                                SetMfActive(MfTmp, False)
                            Else
                                ' str is the shared start of the out-of-range message; the width
                                ' or height question is appended below.
                                str = "現在の設定ではすべての棒グラフを描いたときに、画面の範囲外になってしまいます。<BR>指定した範囲に収まるように分布グラフの"

                                ' txtDistance is the gap between graphs as a percentage of one
                                ' graph's size, so "20" gives Sx 0.2.
                                Sx = 0.01 * Eval(fr.txtDistance.Text).Real
                                Dim k As Integer
                                Dim ans As MsgBoxResult

                                If Not fr.chkSwap.Checked Then
                                    ' The total width is nCol graphs plus nCol - 1 gaps: MoveX
                                    ' 100, width 50, nCol 4 and Sx 0.2 reach 100 + 4.6 × 50 = 330,
                                    ' past a canvas width of 300. Yes shrinks one graph so all fit
                                    ' in the dragged width: 50 / 4.6 ≈ 10.9. With grid size 5 that
                                    ' becomes Int(10.9 / 5) = 2 steps, a width of 10, and never
                                    ' less than one step.
                                    If MoveX + (nCol + (nCol - 1) * Sx) * Math.Abs(x - MoveX) > CanvasWidth Then
                                        ans = GMsgBox(str & "横幅を調整しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                                        If ans = MsgBoxResult.Cancel Then GoTo Quit
                                        If ans = MsgBoxResult.Yes Then
                                            If bGridAlign AndAlso nGridSize > 0 Then
                                                k = CInt2(Int(Math.Abs(x - MoveX) / (nCol + (nCol - 1) * Sx) / nGridSize))
                                                If k = 0 Then k = 1
                                                x = MoveX + k * nGridSize
                                                If x = MoveX Then x += nGridSize
                                            Else
                                                x = MoveX + Math.Abs(x - MoveX) / (nCol + (nCol - 1) * Sx)
                                            End If
                                        End If
                                    End If
                                    ' Sx becomes the step from one graph to the next, width plus
                                    ' gap, e.g. width 10 and gap 0.2 give 12.
                                    Sx = (1 + Sx) * Math.Abs(x - MoveX)
                                Else
                                    ' With chkSwap checked the graphs are laid out along Y, and
                                    ' heights and CanvasHeight are checked the same way.
                                    If MoveY + (nCol + (nCol - 1) * Sx) * Math.Abs(y - MoveY) > CanvasHeight Then
                                        ans = GMsgBox(str & "高さを調整しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                                        If ans = MsgBoxResult.Cancel Then GoTo Quit
                                        If ans = MsgBoxResult.Yes Then
                                            If bGridAlign AndAlso nGridSize > 0 Then
                                                k = CInt2(Int(Math.Abs(y - MoveY) / (nCol + (nCol - 1) * Sx) / nGridSize))
                                                If k = 0 Then k = 1
                                                y = MoveY + k * nGridSize
                                            Else
                                                y = MoveY + Math.Abs(y - MoveY) / (nCol + (nCol - 1) * Sx)
                                            End If
                                        End If
                                    End If
                                    Sx = (1 + Sx) * Math.Abs(y - MoveY)
                                End If
                                ' upRectGrp collects the graphs into one group that is added to
                                ' the page and selected after the last column.
                                upRectGrp = New MfMake()
                                For i = 0 To nCol - 1
                                    Dim GoodData As Boolean
                                    GoodData = False
                                    ' A column of blank cells makes no graph, but the position
                                    ' still advances below, so later graphs stay in line with
                                    ' their columns.
                                    For j = 0 To nRow - 1
                                        If Len(Trim(asCell(j, i))) > 0 Then
                                            GoodData = True
                                            Exit For
                                        End If
                                    Next
                                    If GoodData Then
                                        MfTmp = New MfMake()
                                        upRectGrp.Children.Add(MfTmp, Nothing, Nothing, Nothing)
                                        With MfTmp
                                            .FigType = FigTypeConstants.FIG_GROUP
                                            .FundType = "bunpu"
                                            CopyStyle(MfTmp, MfTemplate)
                                            CopyFontStyle(MfTmp, MfTemplate)
                                            .GeometricPen = (GeometricPenConstants.GPEN_RECT)

                                            .LineStyle = (LineStyleConstants.Solid)
                                            .LineWidth = (1!)

                                            .FillStyle = (FillStyleConstants.FSSolid)

                                            .AddData(MoveX, MoveY)
                                            .AddData(x, MoveY)
                                            .AddData(x, y)
                                            .AddData(MoveX, y)
                                            .CalcPoints(False)

                                            .BGValue = ConvBunpuStr(asCell, nRow, i)
                                            ' Each graph links to its own table range: after a
                                            ' swap it is row vr + i across columns vc to c0,
                                            ' otherwise column vc + i across rows vr to r0; e.g.
                                            ' vc 2, vr 3, i 1 gives "T|3|3|3|" followed by r0.
                                            If cellOverflow Then
                                                If bPasted Then
                                                    .LimZ1Str = dr(1) & "|" & vc & "|" & vr + i & "|" & c0 & "|" & vr + i
                                                Else
                                                    .LimZ1Str = dr(1) & "|" & vc + i & "|" & vr & "|" & vc + i & "|" & r0
                                                End If
                                            End If
                                        End With
                                        fr.GetDialogData(MfTmp, True)
                                        UpdateBunpuGraph(MfTmp, False, 0, 0)
                                    End If
                                    ' The offset direction follows ExchangeXY as GetDialogData set
                                    ' it on the graph; before the first graph it goes along X, as
                                    ' for the graphs made here.
                                    If MfTmp IsNot Nothing AndAlso MfTmp.ExchangeXY Then
                                        ' Both corners move by the step, so each graph keeps the
                                        ' size of the first and the next one starts one step
                                        ' further on.
                                        y += Sx
                                        MoveY += Sx
                                    Else
                                        x += Sx
                                        MoveX += Sx
                                    End If
                                Next
                                upRectGrp.GroupComplete(0, 0, 0, 0)
                                AddMfItem(upRectGrp)
                                SetMfActive(upRectGrp, False)
                            End If

                            ' Success is reported for any non-empty paste that reached creation,
                            ' and the eval error mode is set to EEM_DefaultShow.
                            BunpuGraph = True
                            bEditFlag = True
                            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        End If
                    End If
                Else
                    ' A mode of 0 builds a new rectangle graph as the paste path does; other modes
                    ' apply the dialog to MfActive.
                    If ConvertMode = 0 Then
                        MfTmp = New MfMake()
                        With MfTmp
                            .FigType = FigTypeConstants.FIG_GROUP
                            .FundType = "bunpu"
                            CopyStyle(MfTmp, MfTemplate)
                            CopyFontStyle(MfTmp, MfTemplate)
                            .GeometricPen = (GeometricPenConstants.GPEN_RECT)

                            .LineStyle = (LineStyleConstants.Solid)
                            .LineWidth = (1!)

                            .FillStyle = (FillStyleConstants.FSSolid)

                            .AddData(MoveX, MoveY)
                            .AddData(x, MoveY)
                            .AddData(x, y)
                            .AddData(MoveX, y)
                            .CalcPoints(False)
                        End With
                    Else
                        MfTmp = MfActive
                    End If
                    ' fr.Linked was read back after the dialog, so unlinking there clears the
                    ' stored table range here.
                    If Not Linked Then MfTmp.LimZ1Str = ""

                    ' When nToBarGraph is above 0 the error style is asked for. The option
                    ' matching the dialog's distribution type gets the "*" that other choice boxes
                    ' in this file put on one label, and the SD, box and no-graph types all map to
                    ' SD. NumLoop 0 to 3 selects SD, SDn, SE or CI, and a negative value ends
                    ' before the graph is built.
                    If fr.nToBarGraph > 0 Then
                        Select Case fr.BunpuType()
                            Case BunpuTypeConstants.BunpuSD, BunpuTypeConstants.BunpuBox, BunpuTypeConstants.BunpuNoGraph
                                fmtSD = "*"
                            Case BunpuTypeConstants.BunpuSE
                                fmtSE = "*"
                            Case BunpuTypeConstants.BunpuSDn
                                fmtSDn = "*"
                            Case BunpuTypeConstants.BunpuCI
                                fmtCI = "*"
                        End Select
                        NumLoop = ChooseBoxExCheck("", "どのスタイルで棒グラフを作りますか", "誤差を両側に表示", bandwidth, "平均値+SD (&S)" & fmtSD & "|分母n-1の標準偏差", "平均値+SDn (&N)" & fmtSDn & "|分母nの標準偏差", "平均値+SE (&E)" & fmtSE & "|標準誤差", "平均値+CI (&C)" & fmtCI & "|95%信頼区間", "キャンセル#")
                        If NumLoop < 0 Then GoTo Quit
                    End If

                    fr.GetDialogData(MfTmp, False)

                    ' The bar graph is made only after the distribution graph updates
                    ' successfully, since its BGValue feeds LoopStr.
                    If UpdateBunpuGraph(MfTmp, True, 0, 0) = ReturnValue.RET_SUCCESS Then
                        mfObj = MfTmp
                        If fr.nToBarGraph > 0 Then
                            ' Mode 2 keeps the distribution graph and inserts a copy right after
                            ' it that becomes the bar graph, deselecting the original; other
                            ' values convert the graph itself.
                            If fr.nToBarGraph = 2 Then
                                mfObj = New MfMake()
                                MfTmp.CopyObject(mfObj, False, False)
                                AddMfItemAfter(mfObj, MfTmp)
                                MfTmp.Selected = False
                            End If
                            With mfObj
                                ' The distribution graph's children are removed, and LoopStr is
                                ' built as "1,", NumLoop, "," and the old BGValue; for NumLoop 2
                                ' that is "1,2," followed by it. Mean and standard value are then
                                ' read back from that string.
                                .DeleteChildren(False)
                                .FundType = "bargraph"
                                .BGStyle = 1 + bandwidth
                                .LoopStr = "1," & NumLoop & "," & .BGValue

                                .BGValue = MeanFromLoopStr(.LoopStr)
                                .BGStd = StdFromLoopStr(.LoopStr)
                                .BGMark = ""
                                .BGMarkPos = frmBarGraph.txtMarkPos.Text

                                .AutoRange = True
                                .YFuncStr = ""
                            End With

                            UpdateBarGraph(mfObj)
                        End If
                        SetMfActive(mfObj, False)
                        bEditFlag = True
                        BunpuGraph = True
                    End If
                    ' Only the local reference to the dialog is dropped.
                    fr = Nothing
                End If
            End If
        End If
' Every exit, including GoTo Done, ends here; the result keeps False unless a success branch set
' it.
Quit:
        Exit Function
Done:
        GoTo Quit
    End Function

    Private Sub MenuAppDir_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAppDir.Click
        Try
            ' Opens the application folder in the Windows file explorer without waiting; any
            ' failure is ignored.
            Shell("explorer """ & My.Application.Info.DirectoryPath & """", AppWinStyle.NormalFocus, False, -1)
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub MenuLineAlpha_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuLineAlpha.Click
        DoMenuLineAlpha()
    End Sub

    Private Sub DoMenuLineAlpha()
        ' Transparency is set only on selected objects; there is no default value to change.
        If MfActive Is Nothing Then
            GMsgBox("半透明の設定は規定値にできません。<BR>オブジェクトを選択してから設定してください。", MsgBoxStyle.Information, "線のスタイル", Nothing, 0)
            Exit Sub
        End If
        Dim alp As Integer
        ' Transparency is stored inverted, so LineAlphaInverse 0 is shown as 255 (opaque) and an
        ' entry of 200 stores 55.
        alp = 255 - MfAttr.LineAlphaInverse
        Dim ans As String
        ans = GInputBox(Nothing, "線の透明度を透明(0)～不透明(255)で設定してください。", "線のスタイル", CStr(alp), "", "", False)
        ' Cancel leaves everything unchanged, and a value outside 0 to 255 is ignored without a
        ' message.
        If frmInput.ReturnCancel Then Exit Sub
        alp = CInt2(Eval(Narrow(ans)).Real)
        If 0 <= alp AndAlso alp <= 255 Then
            ' Undo is recorded only when bit 2 of pubUndoLevel is set.
            If (pubUndoLevel And 2) > 0 Then
                SetUndoIfGroupSelected()
            End If
            Dim r As MfMake
            Dim g As New MfPageObj
            ' Each object that is group-selected or has any selected part gets the new value;
            ' "draw" groups are also gathered and re-plotted after the loop so their content
            ' reflects it before the redraw.
            For Each r In MfCollection(MfPage)
                If r.GroupSelected() Or r.SelectedAnyPart Then
                    r.m_LineAlphaInverse = 255 - alp
                    If r.FigType = FigTypeConstants.FIG_GROUP AndAlso r.FundType = "draw" Then
                        g.Add(r, Nothing, Nothing, Nothing)
                    End If
                End If
            Next
            For Each r In g
                UpdateDrawPlot(r, True)
            Next
            bEditFlag = True
            Redraw(False)
        End If
    End Sub

    Private Sub MenuSaveBitmap_PowerPoint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveBitmap_PowerPoint.Click
        ' The dialog title comes from the matching menu; On Error Resume Next lets EndMenu run
        ' even when the save fails.
        pubDialogTitle = GetMenuName(MenuSaveBitmap) 'MSG:ビットマップの書き込み
        On Error Resume Next
        DoMenuSaveBm(5)
        EndMenu()
    End Sub

    Private Sub MenuSaveMetafile_PowerPoint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveMetafile_PowerPoint.Click
        ' The title comes from the metafile menu, and On Error Resume Next keeps a failed save
        ' from skipping EndMenu.
        pubDialogTitle = GetMenuName(MenuSaveMetafile)
        On Error Resume Next
        DoMenuSaveMf(5)
        EndMenu()
    End Sub

    Private Sub MenuExportToPowerPoint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuExportToPowerPoint.Click
        pubDialogTitle = "ページのエクスポート"
        ' Errors from the export are swallowed, and Finally runs EndMenu in every case.
        Try
            DoMenuPowerPoint()
        Catch ex As Exception

        Finally
            EndMenu()
        End Try
    End Sub
End Class
