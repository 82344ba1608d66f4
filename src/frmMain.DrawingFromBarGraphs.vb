' Converts a group of bar graphs into either a text-command drawing plot or a group of polylines
' with markers. Also edits the spell-check dictionary file through a text dialog, merges the
' objects of one selected group into closed outline shapes, and applies a user-entered X
' conversion to selected lines. The bar-graph path checks every bar and looks for a matching
' top-level axis. It then collects each bar's comma-separated LoopStr fields into a table ordered
' left to right and shows the marker dialog before building objects. The vVertexMarkerSize field
' carries the chosen marker size between calls, and the drawing edits record undo, redraw and set
' bEditFlag.
Imports System.IO
Imports System.Text

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marker size last accepted in frmMarker, kept for the next bar-graph conversion; zero means
    ''' none chosen yet, so the dialog starts at 5.
    ''' </summary>
    Private vVertexMarkerSize As Single

    '棒グラフ群からグラフの描画コマンドを作っている（コメントにDRAWコマンドを追加）
    'bCommandPlot=True ならマーカー付き折れ線コマンドを作る
    Private Function DoCreateDrawFromBarGraphs(ByVal bgg As MfMake, ByVal bCommandPlot As Boolean) As Boolean
        ' Returns True only after a new object is added and selected. A failed check shows a
        ' message and returns False, and cancelling the marker dialog or having nothing to draw
        ' leaves through Exit Function, which also yields False. SetHtmlHelp is given strComand
        ' before each message so the message box points at the command in use.
        Dim mfg As MfMake, mfg2 As MfMake, mf As MfMake, mfLine As MfMake
        Dim arr() As String
        Dim Ndata As Integer, i As Integer, j As Integer, isx As Integer
        Dim bError As Boolean
        Dim bx As Single, ex As Single
        Dim BGMIN As Single, BGMAX As Single
        Dim BarYMin As Single, BarYMax As Single
        Dim AxisMax As Single
        Dim sb As StringBuilder
        Dim bMarker As Boolean, ig As Integer
        Dim strComand As String, strMsg As String

        If bCommandPlot Then
            strComand = "createcommandplot"
            strMsg = "ときはコマンドプロットを描けません。"
        Else
            strComand = "createlinegroup"
            strMsg = "ときは折れ線を描けません。"
        End If

        '棒グラフの設定調査
        Ndata = bgg.ChildrenCount
        ' An empty group gives False without any message.
        If Ndata = 0 Then Return False
        For Each mfg In bgg.Children
            bError = False
            ' Each bar must carry a LoopStr whose first comma field has a nonzero Val; an empty
            ' LoopStr or a zero first field is rejected as having no source data.
            If Len(mfg.LoopStr) > 0 Then
                arr = Split(mfg.LoopStr, ",")
                If Val(arr(0)) <> 0 Then
                    bError = True
                End If
            End If
            If Not bError Then
                frmMsgBox.SetHtmlHelp(strComand)
                Call GMsgBox("元データがないときは" & strMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Return False
            End If
        Next
        ' Seeds the X range and Y placement from Children(1), then widens bx/ex to cover every bar
        ' while requiring all bars to share the same MinY/MaxY and the same evaluated BGMin/BGMax.
        mf = bgg.Children(1)
        bx = mf.MinX : ex = mf.MaxX
        BarYMin = mf.MinY : BarYMax = mf.MaxY
        BGMIN = Eval(mf.BGMin).Real : BGMAX = Eval(mf.BGMax).Real
        For Each mfg In bgg.Children
            If mfg.MinX < bx Then bx = mfg.MinX
            If mfg.MaxX > ex Then ex = mfg.MaxX
            If mfg.MinY <> BarYMin OrElse mfg.MaxY <> BarYMax Then
                frmMsgBox.SetHtmlHelp(strComand)
                Call GMsgBox("棒グラフのY配置が異なる" & strMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Return False
            End If
            If CSng(Eval(mfg.BGMin).Real) <> BGMIN OrElse CSng(Eval(mfg.BGMax).Real) <> BGMAX Then
                frmMsgBox.SetHtmlHelp(strComand)
                Call GMsgBox("棒グラフの最小値、最大値の設定が異なる" & strMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Return False
            End If
        Next

        '座標軸の設定
        mfg2 = Nothing
        ' Takes the first top-level axis group whose Y extent equals the bars' and whose X extent
        ' encloses all of them; when none exists the bars' own extent and value range are used
        ' instead.
        For Each mfg In MfCollection(MfPage)
            If mfg.NoParent AndAlso mfg.FigType = FigTypeConstants.FIG_GROUP AndAlso mfg.FundType = "axis" AndAlso _
                mfg.MinY = BarYMin AndAlso mfg.MaxY = BarYMax AndAlso mfg.MinX <= bx AndAlso ex <= mfg.MaxX Then
                mfg2 = mfg : Exit For
            End If
        Next
        Dim QMIN As Single = 0, QMAX As Single = 100
        If Not mfg2 Is Nothing Then
            Dim AxisMin As Single
            With mfg2
                If .LogY OrElse .LogX Then
                    frmMsgBox.SetHtmlHelp(strComand)
                    Call GMsgBox("対数軸では" & strMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Return False
                End If
                ' With an axis, the X mapping range becomes the axis width rather than the bars'
                ' span, and the axis Y limits must equal the bars' value range exactly.
                bx = .MinX : ex = .MaxX
                AxisMin = CSng(Eval(.LimY1Str).Real) : AxisMax = CSng(Eval(.LimY2Str).Real)
            End With
            If AxisMin <> BGMIN OrElse AxisMax <> BGMAX Then
                frmMsgBox.SetHtmlHelp(strComand)
                Call GMsgBox("座標軸と棒グラフの最小値、最大値が一致しません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Return False
            End If
        End If

        '描画データを作る
        Dim kk As Integer = -1
        ' Every bar must split into the same number of fields, with kk as the shared upper bound.
        ' Operated is cleared here because the next loop uses it as a taken flag.
        For Each mfg In bgg.Children
            mfg.Operated = False
            arr = Split(mfg.LoopStr, ",")
            If kk = -1 Then
                kk = UBound(arr)
            ElseIf UBound(arr) <> kk Then
                frmMsgBox.SetHtmlHelp(strComand)
                Call GMsgBox("各棒グラフのデータ数が異なる" & strMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Return False
            End If
        Next
        Dim ss(,) As String
        ' ss(j, i) holds field j of the i-th bar counted from the left, and bx1(i) holds that
        ' bar's CenterX.
        ReDim ss(kk, Ndata - 1)
        Dim bx1(Ndata - 1) As Single
        i = 0
        ' Selection sort by position: each pass picks the untaken bar with the smallest
        ' CInt2(MinX), starting from the 1000000 sentinel, so bars are stored left to right. The
        ' loop ends when no untaken bar is picked.
        Do While True
            isx = 1000000 : mf = Nothing
            For Each mfg In bgg.Children
                If Not mfg.Operated AndAlso CInt2(mfg.MinX) < isx Then
                    isx = CInt2(mfg.MinX)
                    mf = mfg
                End If
            Next
            If mf Is Nothing Then Exit Do
            mf.Operated = True
            arr = Split(mf.LoopStr, ",")
            For j = 0 To kk
                ss(j, i) = arr(j)
            Next
            bx1(i) = mf.CenterX
            i = i + 1
        Loop

        If bCommandPlot Then
            sb = New StringBuilder
            sb.Capacity = 1024
            ' The marker dialog is opened with chkIsometric hidden only while it is shown. A
            ' marker index of 0 emits no marker commands.
            Call CenterAlign(frmMarker, DLG_VERTPOS.DVP_Center)
            With frmMarker
                .chkIsometric.Visible = False
                .imcMarker.SelectedIndex = 0
                If Me.vVertexMarkerSize = 0 Then
                    .cmbSize.Text = "5"
                Else
                    .cmbSize.Text = vVertexMarkerSize
                End If
                Dim dr As System.Windows.Forms.DialogResult = .ShowDialog()
                .chkIsometric.Visible = True
                If dr <> System.Windows.Forms.DialogResult.OK Then Exit Function
                Me.vVertexMarkerSize = Val(.cmbSize.Text)
                ig = .imcMarker.SelectedIndex
                If ig > 0 Then
                    bMarker = True
                    ' Commands are joined with <BR>, and colour text has its commas turned into |
                    ' so every argument uses the same separator.
                    sb.Append("MARKER " & .cmbSize.Text & "|" & ig & "<BR>")
                    If .colMarkerLine.Transparent Then
                        sb.Append("LINESTYLE " & 5 & "<BR>")
                    Else
                        sb.Append("LINESTYLE " & 0 & "<BR>")
                        sb.Append("LINECOLOR " & Replace(.colMarkerLine.ColorText, ",", "|") & "<BR>")
                        sb.Append("LINEWIDTH " & .cmbMarkerWidth.Text.Trim & "<BR>")
                    End If
                    If .colMarkerFill.Transparent Then
                        sb.Append("FILLSTYLE " & 1 & "<BR>")
                    Else
                        sb.Append("FILLSTYLE " & 0 & "<BR>")
                        sb.Append("FILLCOLOR " & Replace(.colMarkerFill.ColorText, ",", "|") & "<BR>")
                    End If
                End If
            End With
            ' Fields 0 and 1 are not plotted; each field from 2 upward becomes one POLYLINE across
            ' the bars, skipping blank cells.
            For j = 2 To kk
                Dim bSep As Boolean = False
                Dim strM As String = ""
                For i = 0 To Ndata - 1
                    If Len(Trim(ss(j, i))) > 0 Then
                        If bSep Then strM = strM & "|"
                        ' X is rescaled to the 0..100 range of the draw plot: with bx 10, ex 60
                        ' and a bar centre of 35, the point lies at (35-10)*100/50 = 50. The Y
                        ' value is the trimmed field text as written.
                        strM = strM & CSng((bx1(i) - bx) * (QMAX - QMIN) / (ex - bx)) & "|" & Trim(ss(j, i))
                        bSep = True
                    End If
                Next
                If Len(strM) > 0 Then
                    arr = Split(strM, "|")
                    ' At least four |-separated items, that is two points, are needed before a
                    ' POLYLINE is written.
                    If UBound(arr) >= 3 Then sb.Append("POLYLINE " & strM & "<BR>")
                End If
            Next
            ' MARKER 0 is appended last only when a marker command was written at the start.
            If bMarker Then
                sb.Append("MARKER 0")
            End If

            '描画プロットを作る
            mfg = New MfMake
            With mfg
                .FigType = FigTypeConstants.FIG_GROUP
                .FundType = "draw"
                ' The X limits match the 0..100 rescaling above. The Y limits are the axis limits
                ' or, without an axis, the first bar's BGMin/BGMax text, so raw Y values share the
                ' bars' value range.
                .LimX1Str = "0" : .LimX2Str = "100"
                If mfg2 Is Nothing Then
                    .LimY1Str = bgg.Children.First.BGMin : .LimY2Str = bgg.Children.First.BGMax
                Else
                    .LimY1Str = mfg2.LimY1Str : .LimY2Str = mfg2.LimY2Str
                End If
                .SetDiagonal(bx, BarYMin, ex, BarYMax, False)
                .CommentStr = sb.ToString
                ' With no marker and no polyline the command text is empty and nothing is added;
                ' this exit comes before SetUndo.
                If Len(Trim(.CommentStr)) = 0 Then Exit Function
                .CalcPoints(False)
            End With
            Call SetUndo(Nothing)
            Call UpdateDrawPlot(mfg, True)
        Else
            Dim vFundType As String
            Dim AbsSize As Single

            Call CenterAlign(frmMarker, DLG_VERTPOS.DVP_Center)
            With frmMarker
                .chkIsometric.Visible = False
                .imcMarker.SelectedIndex = 0
                If Me.vVertexMarkerSize = 0 Then
                    .cmbSize.Text = "5"
                Else
                    .cmbSize.Text = vVertexMarkerSize
                End If
                Dim dr As System.Windows.Forms.DialogResult = .ShowDialog()
                .chkIsometric.Visible = True
                If dr <> System.Windows.Forms.DialogResult.OK Then Exit Function
                Me.vVertexMarkerSize = Val(.cmbSize.Text)
                ' A marker is built only when an index above 0 is chosen and the size parsed from
                ' cmbSize is positive; otherwise AbsSize stays 0.
                isx = .imcMarker.SelectedIndex
                If isx > 0 Then
                    vFundType = .IndexToFundType(isx)
                    AbsSize = vVertexMarkerSize
                End If
            End With
            ' Undo is recorded before any object is created, so it is recorded even when no series
            ' ends up with two points.
            Call SetUndo(Nothing)
            mfg = New MfMake
            mfg.FigType = FigTypeConstants.FIG_GROUP  'この下にラインを置く
            For j = 2 To kk
                If AbsSize > 0 Then
                    mf = New MfMake
                    With mf
                        ' Each series gets its own marker, an AbsSize square. When FuncMarker
                        ' returns False for the chosen type, it becomes an isotropic fundamental
                        ' figure of that type.
                        .SetDiagonal(0, 0, AbsSize, AbsSize, False)
                        If Not .FuncMarker(vFundType, True) Then
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                            .FundType = vFundType
                            .Isotropic = True
                        End If
                        .CalcPoints(False)
                        .IsLineMarker = True
                    End With
                    With frmMarker
                        ' A transparent outline gives an invisible line of width 1; otherwise the
                        ' dialog's colour and width are used. Fill follows the same
                        ' transparent/solid rule.
                        If .colMarkerLine.Transparent Then
                            mf.LineStyle = LineStyleConstants.Invisible
                            mf.LineWidth = 1
                        Else
                            mf.LineStyle = LineStyleConstants.Solid
                            mf.LineColor = .colMarkerLine.Color
                            mf.LineWidth = Val(.cmbMarkerWidth.Text)
                        End If
                        If .colMarkerFill.Transparent Then
                            mf.FillStyle = FillStyleConstants.FSTransparent
                        Else
                            mf.FillStyle = FillStyleConstants.FSSolid
                            mf.FillColor = .colMarkerFill.Color
                        End If
                    End With
                End If
                mfLine = New MfMake
                With mfLine
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineStyle = LineStyleConstants.Solid
                    .LineWidth = 1
                    .LineColor = COLOR_BLACK
                    For i = 0 To Ndata - 1
                        If Len(Trim(ss(j, i))) > 0 Then
                            ' Values map linearly from BGMIN..BGMAX onto BarYMax..BarYMin. With
                            ' BarYMin 100, BarYMax 300, BGMIN 0 and BGMAX 50, a value of 25 gives
                            ' 300 + (100-300)*25/50 = 200, and BGMIN itself lands on BarYMax.
                            .AddData(bx1(i), BarYMax + ((BarYMin - BarYMax) * (Eval(ss(j, i)).Real - BGMIN) / (BGMAX - BGMIN)))
                        End If
                    Next
                End With
                ' Series with fewer than two points are dropped along with their marker. A kept
                ' marker is registered before its line and attached as the line's child, and the
                ' line becomes a child of the enclosing group.
                If mfLine.DataCount >= 2 Then
                    mfLine.CalcPoints(False)
                    If AbsSize > 0 Then
                        Call AddMfItem(mf)
                        Call AddMfItem(mfLine)
                        mfLine.Children.Add(mf, Nothing, Nothing, Nothing)
                        mf.MfParent = mfLine
                    Else
                        Call AddMfItem(mfLine)
                    End If
                    mfg.Children.Add(mfLine, Nothing, Nothing, Nothing)
                    mfLine.MfParent = mfg
                End If
            Next
            ' No usable series means no group. The group's frame is the axis extent when an axis
            ' was found, otherwise the bars' extent.
            If mfg.ChildrenCount = 0 Then Exit Function
            If mfg2 Is Nothing Then
                mfg.GroupComplete(bx, BarYMin, ex, BarYMax)
            Else
                mfg.GroupComplete(mfg2.MinX, mfg2.MinY, mfg2.MaxX, mfg2.MaxY)
            End If
            mfg.CalcPoints(False)
            Call AddMfItem(mfg)
        End If
        ' The new plot or group becomes the only selected, active object before the redraw.
        Call ClearSelection()
        Call SetMfActive(mfg, True)
        Call Redraw(False)
        bEditFlag = True
        Return True
    End Function
    Private Sub MenuSpellCheck_EditDictionary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSpellCheck_EditDictionary.Click
        ' Any exception in the dictionary edit is reported in a message box.
        pubDialogTitle = GetMenuName(sender)
        Try
            Call DoEditDictionary()
        Catch ex As Exception
            Call GMsgBox(ex.Message, MsgBoxStyle.OkOnly, "", Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the dictionary into frmInfoText with the caret at the end, then rewrites the whole
    ''' file with whatever frmInfoText.InfoText holds once the dialog closes. A missing file starts
    ''' as empty text and is created on save.
    ''' </summary>
    Private Sub DoEditDictionary()
        Dim OutFilename As String
        Dim Ifn As Integer
        Dim sline As String
        Dim sb As StringBuilder

        OutFilename = pubSpellCheckDic
        ' A bare file name is resolved with AppFile; a name containing a path separator is used as
        ' given.
        If InStr(OutFilename, IO.Path.DirectorySeparatorChar) = 0 Then OutFilename = AppFile(OutFilename)

        sb = New StringBuilder
        Ifn = FreeFile()
        If File.Exists(OutFilename) Then
            FileOpen(Ifn, OutFilename, OpenMode.Input)
            Try
                ' Blank lines are dropped while loading.
                Do While Not EOF(Ifn)
                    sline = LineInput(Ifn)
                    If Len(sline) > 0 Then sb.AppendLine(sline)
                Loop
            Finally
                Call FileClose(Ifn)
            End Try
        End If

        With frmInfoText
            .Text = pubDialogTitle
            .TextBox1.Text = sb.ToString
            .TextBox1.SelectionStart = .TextBox1.TextLength
        End With
        Call CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
        frmInfoText.ShowDialog(Me)

        Ifn = FreeFile()
        FileOpen(Ifn, OutFilename, OpenMode.Output)
        Try
            Print(Ifn, frmInfoText.InfoText)
        Finally
            FileClose(Ifn)
        End Try

    End Sub
    Private Sub MenuCreateWinding_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCreateWinding.Click
        ' A failure still triggers a redraw before the message, since the page may already have
        ' been changed part way through.
        Try
            Call DoConvertToFrame()
        Catch ex As Exception
            Call Redraw(False)
            Call GMsgBox(ex.Message, MsgBoxStyle.OkOnly, "", Nothing, 0)
        End Try
    End Sub
    '選択されたオブジェクト（一つ）中のオブジェクト群を結びつけて一つの輪郭オブジェクトにする
    Private Sub DoConvertToFrame()
        ' Works on MfActive, grouping the selection first when needed. Its parts become clockwise
        ' line contours, and chained segments are joined into one contour each. Intersection
        ' points are added between and within contours, and the group's old children are replaced
        ' by closed outlines traced around them.
        Dim mfg As MfMake, mfg2 As MfMake, mfg3 As MfMake, mfg2Max As MfMake
        Dim pc As MfMake
        Dim bNone As Boolean, bClosed As Boolean
        Dim Nobj As Integer, i As Integer, j As Integer, ie As Integer
        Dim isup As Integer, jinf As Integer
        Dim xmin As Single
        Dim d1 As Double, dmax As Double
        Dim Co As MfPageObj, Cn As MfPageObj
        Dim stx As Single, sty As Single, ystart As Single

        If MfActive Is Nothing Then Exit Sub

        ' A non-group active object, or any other selected top-level object, means the selection
        ' is regrouped with MakeGroup first; pc is then taken from MfActive.
        If MfActive.FigType <> FigTypeConstants.FIG_GROUP Then
            bNone = True
        Else
            For Each mfg In MfCollection(MfPage)
                If mfg.NoParent AndAlso mfg.Selected AndAlso Not (mfg Is MfActive) Then
                    bNone = True
                    Exit For
                End If
            Next
        End If
        Call SetUndo(Nothing)
        If bNone Then
            Call MakeGroup(0, 0, 0, 0, True)
        End If
        pc = MfActive
        Co = New MfPageObj : Cn = New MfPageObj
        ' Subgroups with an empty FundType are opened one level only; deeper subgroups and typed
        ' groups are kept whole.
        For Each mfg In pc.Children
            If mfg.FigType = FigTypeConstants.FIG_GROUP Then
                If mfg.FundType = "" Then   'たかだか1レベルしか分解しない
                    For Each mfg2 In mfg.Children
                        Call Co.Add(mfg2, Nothing, Nothing, Nothing)
                    Next
                End If
            Else
                Call Co.Add(mfg, Nothing, Nothing, Nothing)
            End If
        Next

        '前端と後端を分ける
        For Each mfg In Co
            ' Each non-line object is converted to a line with its MfPrev/MfNext links detached,
            ' and the links are restored afterwards so the chain survives. Closed is cleared for
            ' the conversion and set again after it.
            If mfg.FigType <> FigTypeConstants.FIG_LINE Then
                If mfg.HasPrev() AndAlso mfg.HasNext() Then
                    mfg2 = mfg.MfPrev : mfg.MfPrev = Nothing : mfg2.MfNext = Nothing
                    mfg3 = mfg.MfNext : mfg.MfNext = Nothing : mfg3.MfPrev = Nothing
                    If mfg.Closed Then
                        bClosed = True : mfg.Closed = False
                    Else
                        bClosed = False
                    End If
                    mfg.ConvertToLine(False)
                    If bClosed Then mfg.Closed = True
                    mfg.MfPrev = mfg2 : mfg2.MfNext = mfg
                    mfg.MfNext = mfg3 : mfg3.MfPrev = mfg
                ElseIf mfg.HasPrev Then     '後端のみ残す
                    mfg2 = mfg.MfPrev : mfg.MfPrev = Nothing : mfg2.MfNext = Nothing
                    If mfg.Closed Then
                        bClosed = True : mfg.Closed = False
                    Else
                        bClosed = False
                    End If
                    mfg.ConvertToLine(False)
                    If bClosed Then mfg.Closed = True
                    mfg.MfPrev = mfg2 : mfg2.MfNext = mfg
                ElseIf mfg.HasNext Then
                    '前端のみ残す
                    mfg3 = mfg.MfNext : mfg.MfNext = Nothing : mfg3.MfPrev = Nothing
                    If mfg.Closed Then
                        bClosed = True : mfg.Closed = False
                    Else
                        bClosed = False
                    End If
                    mfg.ConvertToLine(False)
                    If bClosed Then mfg.Closed = True
                    mfg.MfNext = mfg3 : mfg3.MfPrev = mfg
                Else
                    mfg.ConvertToLine(False)
                End If
            End If
        Next

        ' Only chain heads (NoPrev) go on. A group contributes its children, and a line with
        ' successors absorbs every following segment's points in chain order, so each chain
        ' becomes one contour.
        For Each mfg In Co
            If mfg.NoPrev Then
                If mfg.FigType = FigTypeConstants.FIG_GROUP Then
                    For Each mfg2 In mfg.Children
                        Call Cn.Add(mfg2, Nothing, Nothing, Nothing)
                    Next
                Else
                    If mfg.HasNext Then
                        mfg2 = mfg
                        Do
                            mfg2 = mfg2.MfNext
                            If mfg2 Is Nothing Then Exit Do
                            For j = 0 To mfg2.DataCount - 1
                                Call mfg.AddData(mfg2(j), mfg2.DataY(j))
                            Next
                        Loop While True
                        mfg.CalcPoints(False)
                    End If
                    Call Cn.Add(mfg, Nothing, Nothing, Nothing)
                End If
            End If
        Next
        ' All contours are made clockwise before tracing, so every walk runs in the same
        ' direction.
        For Each mfg In Cn
            Call mfg.ConvertToClockwise()
        Next

        ' Each ordered pair of distinct contours gets intersection points added, and each contour
        ' is also intersected with a copy of itself to mark self-crossings.
        Nobj = Cn.Count
        '異なる輪郭線オブジェクトの交点をつける
        For i = 1 To Nobj
            For j = 1 To Nobj
                If i = j Then
                    mfg = New MfMake
                    Call Cn(i).CopyObject(mfg, False, False)
                    Call Cn(i).AddIntersectionWith(mfg)
                Else
                    Call Cn(i).AddIntersectionWith(Cn(j))
                End If
            Next
        Next
        '閉領域を作る
        For Each mfg In pc.Children
            ' The original children leave the page before the new outlines are added. Operated
            ' then marks contours already used as a start or visited during tracing.
            Call RemoveMfItem(mfg, True)
        Next
        pc.Children.Clear()
        For Each mfg In Cn
            mfg.Operated = False
        Next

        Do While True
            ' Each outline starts from the unmarked contour with the smallest MinX, at its first
            ' vertex whose X equals that minimum. The loop ends when every contour is marked.
            xmin = 1.0E+33 : mfg = Nothing '左下のオブジェクトを初期化
            For Each mfg2 In Cn
                If Not mfg2.Operated AndAlso mfg2.MinX < xmin Then
                    mfg = mfg2 : xmin = mfg.MinX
                End If
            Next
            If mfg Is Nothing Then Exit Do
            mfg3 = New MfMake
            mfg3.FigType = FigTypeConstants.FIG_LINE : Call CopyStyle(mfg3, mfg)
            i = 0
            With mfg : .Operated = True
                Nobj = .DataCount
                For j = 0 To Nobj - 1
                    If mfg.DataX(j) = xmin Then
                        ystart = mfg.DataY(j) : mfg3.AddData(xmin, ystart) : Exit For
                    End If
                Next
            End With

            ' Steps to the next vertex and looks for contours touching it, by index on the current
            ' contour and by coordinates on the others. It follows the one whose outgoing edge has
            ' the smallest AngleBetween to the incoming edge, below the initial limit of 4, and
            ' stays on the current contour if none qualifies.
            Do
                '次の頂点
                j = (j + 1) Mod mfg.DataCount
                stx = mfg.DataX(j) : sty = mfg.DataY(j)
                ' Reaching the start point again closes the outline; the 10000-point cap ends a
                ' walk that never returns.
                If xmin = stx AndAlso ystart = sty Then
                    '1周してきた
                    mfg3.AddData(stx, sty) : Exit Do
                Else
                    dmax = 4 : ie = -1
                    For Each mfg2 In Cn
                        If mfg2 Is mfg Then
                            i = mfg2.AdjacentPoint2(j)
                        Else
                            i = mfg2.AdjacentPoint(stx, sty)
                        End If

                        If i >= 0 Then
                            jinf = (i + 1) Mod mfg2.DataCount
                            isup = mfg3.DataCount
                            d1 = AngleBetween(stx - mfg3(isup - 1), sty - mfg3.DataY(isup - 1), _
                                      mfg2(jinf) - mfg2(i), mfg2.DataY(jinf) - mfg2.DataY(i))
                            If d1 < dmax Then
                                dmax = d1 : mfg2Max = mfg2 : ie = i
                            End If
                        End If
                    Next
                    If ie < 0 Then
                        mfg3.AddData(stx, sty)
                    Else
                        mfg = mfg2Max : mfg.Operated = True
                        j = ie : stx = mfg(j) : sty = mfg.DataY(j)
                        mfg3.AddData(stx, sty)
                    End If
                End If
            Loop While mfg3.DataCount < 10000

            ' Each outline is closed, made a child of pc and placed on the page just before pc.
            mfg3.Closed = True : mfg3.CalcPoints(False)

            pc.Children.Add(mfg3, Nothing, Nothing, Nothing)
            mfg3.MfParent = pc
            Call AddMfItemBefore(mfg3, pc)
        Loop

        Call Redraw(False)
        bEditFlag = True
    End Sub

    Private Sub MenuData_ConvX_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MenuData_ConvX.Click
        Try
            Call DoMenuConvX()
        Catch ex As Exception
            Call Redraw(False)
            Call GMsgBox(ex.Message, MsgBoxStyle.OkOnly, "", Nothing, 0)
        End Try
    End Sub

    Private Sub DoMenuConvX()
        ' Both Static values persist across calls, so the input box offers the last expression and
        ' its history.
        Static strLastExpr As String
        Static strExprHistory As String
        Dim mfg As MfMake, bFound As Boolean

        ' The command refuses to run if any selected top-level object is not a group line, or is a
        ' group line for which FindAxis returns Nothing.
        For Each mfg In MfCollection(MfPage)
            If mfg.NoParent AndAlso mfg.Selected Then
                If mfg.IsGroupLine Then
                    If FindAxis(mfg) Is Nothing Then
                        bFound = True
                        Exit For
                    End If
                Else
                    bFound = True
                    Exit For
                End If
            End If
        Next

        If bFound Then
            Call frmMsgBox.SetHtmlHelp("convertx")
            Call GMsgBox("このコマンドは座標軸上に配置された直線オブジェクトのX値を変換します。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        Else
            Call frmInput.SetHtmlHelp("convertx")
            Dim resfac As String = Narrow(GInputBox(Nothing, "Xの変換式を入力してください。<BR><BR>" & _
                                                                "＜例＞<BR>X+10<LTEXT 8>X値を10増やす", _
                                                                "", strLastExpr, "", strExprHistory, True))
            ' An empty answer cancels before undo is recorded. Otherwise the expression goes
            ' unchanged to ConvertXY of every selected top-level object.
            If Len(resfac) = 0 Then Exit Sub
            strLastExpr = resfac
            Call SetUndo(Nothing)
            For Each mfg In MfCollection(MfPage)
                If mfg.NoParent AndAlso mfg.Selected Then
                    mfg.ConvertXY(resfac, False)
                End If
            Next
            Call Redraw(False)
            bEditFlag = True
        End If
    End Sub

End Class
