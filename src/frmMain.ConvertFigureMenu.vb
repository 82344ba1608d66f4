' Opens the edit dialog or action menu that fits the active figure. A group whose kind is set is
' merged with the other selected top-level groups of the same kind. A group of bar graphs or
' distribution graphs gets a numbered action menu. Other groups either go to their own dialog, or,
' when all their children are open lines and error bars, are treated as a line series. Single
' lines, curves, basic shapes and function plots open their property dialogs, and any change is
' written back through CalcPoints and Redraw. The active page, the active figure and the edit flag
' are shared form state that this code reads and changes.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Menu item whose check mark shows whether the active figure is hidden; the basic-shape branch
    ''' below syncs it with MfActive.Invisible and enables it.
    ''' </summary>
    Friend WithEvents MenuFigInvisible As ToolStripMenuItem

    ''' <summary>
    ''' Chooses what to open from MfActive only: first by whether it is a group, then by its
    ''' FundType and its children. Every branch ends the routine itself, so at most one dialog or
    ''' menu runs per call.
    ''' </summary>
    Private Sub DoMenuConvert()
        Dim bSingle As Boolean
        Dim mpEach As MfMake
        Dim mpTmp As MfMake
        Dim i As Integer
        Dim bAllLine As Boolean
        Dim nLineCount As Integer
        Dim nBracketCount As Integer
        Dim strCaption As String
        Dim lngAnswer As Integer
        Dim nType As Integer
        Dim strFund As String

        ' Static, so each value lasts between calls; each menu variant passes its own variable to
        ' ChooseBox2, so menus with different item lists never share one.
        Static pvar_hBarSummary As Integer
        Static pvar_hBarOrLineLink As Integer
        Static pvar_hBarOrLine As Integer
        Static pvar_hBoxWhiskerLink As Integer
        Static pvar_hBoxWhisker As Integer
        Static pvar_hBunpuLink As Integer
        Static pvar_hBunpu As Integer
        Static pvar_hPicture As Integer
        Static pvar_hGroup As Integer

        ' With no active figure there is nothing to edit, so the routine does nothing.
        If MfActive Is Nothing Then
            Exit Sub
        End If

        ' Temporary group used only to collect several selected groups of one kind; it is never
        ' added to the page, and below it may be swapped for MfActive itself.
        Dim mpGrp As New MfMake

        Dim strEditGroup As String = "データの編集(&E)"
        Dim strUngroup As String = "グループを解除(&U)"
        Dim strSetAxisAndStyle As String = "軸とスタイルの設定(&S)"
        Dim strUnlink As String = "リンクを解除(&L)"
        Dim strCreateLineGroup As String = "データを結ぶ折れ線グループの作成(&G)"
        Dim strCreateLineGroup2 As String = "コマンドプロットによるデータを結ぶ折れ線の作成(&C)"

        Dim strUnlinkMsg As String = "作成された折れ線はテーブルとはリンクされていません。<BR>テーブルの内容を変更したときは" & "折れ線を作り直してください。"

        mpGrp.FigType = FigTypeConstants.FIG_GROUP

        ' Group branch. Everything under this If ends at the Exit Sub after the group handling, so
        ' the single-figure dialogs further down never run for a group.
        If (MfActive.FigType = FigTypeConstants.FIG_GROUP) Then
            Dim strFundType As String

            strFundType = MfActive.FundType
            ' An untyped group (FundType "") skips collection, keeps mpGrp empty and so always
            ' counts as single.
            If strFundType <> "" Then
                mpGrp.Children.Add(MfActive, Nothing, Nothing, Nothing)
                For Each mpEach In MfCollection(MfPage)
                    ' Only selected top-level figures count. One selected figure that is not a
                    ' group, or is a group of another kind, stops the merge and makes the active
                    ' group handled alone.
                    If (mpEach.Selected AndAlso mpEach.NoParent) Then

                        If (mpEach.FigType = FigTypeConstants.FIG_GROUP) Then
                            If (mpEach.FundType = strFundType) Then
                                ' MfActive was added before the loop, so it is skipped here to
                                ' avoid adding it twice.
                                If (mpEach Is MfActive) Then
                                Else
                                    mpGrp.Children.Add(mpEach, Nothing, Nothing, Nothing)
                                End If
                            Else
                                bSingle = True
                                Exit For
                            End If
                        Else
                            bSingle = True
                            Exit For
                        End If
                    End If
                Next mpEach
            End If
            ' With only the active group collected there is nothing to combine, so it is handled
            ' as a single group even if the loop found no conflict.
            If (mpGrp.ChildrenCount <= 1) Then
                bSingle = True
            End If
            ' Single-group dispatch. Kinds with their own editor open it in dialog mode; on
            ' success the document is marked edited and redrawn. Kinds not listed, including "",
            ' fall to Case Else.
            If (bSingle = True) Then
                Select Case MfActive.FundType
                    Case "bargraph"
                        If (BarGraph(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0)) Then
                            bEditFlag = True
                            Redraw(False)
                        End If
                        Exit Sub
                    Case "bunpu"
                        If (BunpuGraph(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0)) Then
                            bEditFlag = True
                            Redraw(False)
                        End If
                        Exit Sub
                    ' The axis dialog can finish by asking for a data action. OptionMode 1 to 5
                    ' picks a menu command, which is enabled and then clicked so that it runs
                    ' through its normal handler; any other value does nothing.
                    Case "axis"
                        ConvertGraphAxis(0, "", "", "", "", False, False, "", "")
                        nAxisOptionMode = frmAxis.OptionMode
                        Select Case nAxisOptionMode
                            Case 1
                                MenuData_Load.Enabled = True
                                MenuData_Load.PerformClick()
                            Case 2
                                MenuData_Paste.Enabled = True
                                MenuData_Paste.PerformClick()
                            Case 3
                                MenuData_Link.Enabled = True
                                MenuData_Link.PerformClick()
                            Case 4
                                MenuToolFunc1.Enabled = True
                                MenuToolFunc1.PerformClick()
                            Case 5
                                MenuToolFunc2.Enabled = True
                                MenuToolFunc2.PerformClick()
                        End Select
                        Exit Sub
                    Case "parenthesis"
                        If (Parenthesis(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0)) Then
                            bEditFlag = True
                            Redraw(False)
                        End If
                        Exit Sub
                    Case "draw"
                        If (EditDraw(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0)) Then
                            bEditFlag = True
                            Redraw(False)
                        End If
                        Exit Sub
                    Case "threed"
                        If (ThreeDPlot(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0)) Then
                            bEditFlag = True
                            Redraw(False)
                        End If
                        Exit Sub
                    Case "implicit"
                        If (ImplicitFunc(ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0)) Then
                            bEditFlag = True
                            Redraw(False)
                        End If
                        Exit Sub
                    Case "polypolygon"
                        ' Ungrouping a polypolygon loses its hole effects, so the user confirms
                        ' first; No leaves the group as it is.
                        If (GMsgBox("ポリポリゴンのグループを解除しますか。<BR>このグループを解除すると、穴あき図形などポリポリゴンの描画効果がなくなります。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes) Then
                            bEditFlag = True
                            DoUngroup(False)
                        End If
                        Exit Sub
                    Case Else
                        ' The active group replaces the temporary collection, so the checks below
                        ' look at the real group and its own children.
                        mpGrp = MfActive
                End Select
            End If
            ' Bar graph group (merged or single). ChooseBox2 returns the zero-based index of the
            ' chosen item; the Cancel item and any other value fall to Case Else.
            If (mpGrp.IsGroupOf("bargraph")) Then
                strCaption = "棒グラフのグループ"
                Dim strLimitModi As String = "誤差の計算(SD, SDn, SE)の設定(&T)"

                ' bAllLine is reused as a flag: True when any bar has a non-empty LimZ1Str. That
                ' flag adds the unlink item to the menus below.
                For Each mpEach In mpGrp.Children
                    If (Len(mpEach.LimZ1Str) > 0) Then
                        bAllLine = True
                        Exit For
                    End If
                Next mpEach
                ' Bars that share one position get a summary menu instead. Example: index 2 calls
                ' SummarizeGraphValue with mode 0 (SD), and index 5 with mode 3 (95% CI), in the
                ' order of the labels.
                If (mpGrp.ChildrenSamePos) Then
                    Dim strWork1 As String
                    strWork1 = "グラフの値を平均±"
                    lngAnswer = ChooseBox2(pvar_hBarSummary, strCaption, (strEditGroup), (strSetAxisAndStyle), strWork1 + "SDにまとめる(&M)", strWork1 + "SDnにまとめる(&N)", strWork1 + "SEにまとめる(&O)", strWork1 + "95%CIにまとめる(&I)", (strUngroup), "キャンセル#")
                    Select Case lngAnswer
                        Case 0
                            ConvertBarGraphValue(mpGrp, "")
                        Case 1
                            DoSetBarGraphRange(mpGrp)
                        Case 2
                            SummarizeGraphValue(mpGrp, 0)
                        Case 3
                            SummarizeGraphValue(mpGrp, 1)
                        Case 4
                            SummarizeGraphValue(mpGrp, 2)
                        Case 5
                            SummarizeGraphValue(mpGrp, 3)
                        Case 6
                            DoMenuUngroup()
                        Case Else
                            Exit Sub
                    End Select
                    Exit Sub
                End If
                ' In the link variant the unlink item sits at index 5, which moves ungroup to 6.
                ' The unlinked-lines notice appears only when DoCreateDrawFromBarGraphs returns
                ' True.
                If (bAllLine) Then
                    lngAnswer = ChooseBox2(pvar_hBarOrLineLink, strCaption, (strEditGroup), (strLimitModi), (strSetAxisAndStyle), (strCreateLineGroup), (strCreateLineGroup2), (strUnlink), strUngroup, "キャンセル#")
                    Select Case lngAnswer
                        Case 0
                            ConvertBarGraphValue(mpGrp, "")
                        Case 1
                            ConvertBargraphSD(mpGrp)
                        Case 2
                            DoSetBarGraphRange(mpGrp)
                        Case 3
                            If (DoCreateDrawFromBarGraphs(mpGrp, False)) Then
                                GMsgBox(strUnlinkMsg, MsgBoxStyle.Information, "", Nothing, 0)
                            End If
                        Case 4
                            If (DoCreateDrawFromBarGraphs(mpGrp, True)) Then
                                GMsgBox(strUnlinkMsg, MsgBoxStyle.Information, "", Nothing, 0)
                            End If
                        Case 5
                            DoGroupLinkRemove(mpGrp)
                        Case 6
                            DoMenuUngroup()
                        Case Else
                            Exit Sub
                    End Select
                Else
                    ' Same menu without the unlink item, so ungroup is index 5, and line creation
                    ' gives no notice here.
                    lngAnswer = ChooseBox2(pvar_hBarOrLine, strCaption, (strEditGroup), (strLimitModi), (strSetAxisAndStyle), (strCreateLineGroup), (strCreateLineGroup2), (strUngroup), "キャンセル#")
                    Select Case lngAnswer
                        Case 0
                            ConvertBarGraphValue(mpGrp, "")
                        Case 1
                            ConvertBargraphSD(mpGrp)
                        Case 2
                            DoSetBarGraphRange(mpGrp)
                        Case 3
                            DoCreateDrawFromBarGraphs(mpGrp, False)
                        Case 4
                            DoCreateDrawFromBarGraphs(mpGrp, True)
                        Case 5
                            DoMenuUngroup()
                        Case Else
                            Exit Sub
                    End Select
                End If
            ElseIf (mpGrp.IsGroupOf("bunpu")) Then
                ' Distribution graph group. Its menus follow the bar graph ones, with the same
                ' index shifts when the unlink item is present.
                strCaption = "分布グラフのグループ"
                Dim strModiBoxQua As String = "箱ひげ図の四分位値のコピー(&Q)|5つの基準値およびデータの最大値と最小値をコピーします。"

                For Each mpEach In mpGrp.Children
                    If (Len(mpEach.LimZ1Str) > 0) Then
                        bAllLine = True
                        Exit For
                    End If
                Next mpEach
                ' Only the first child is checked. If it is a box-whisker plot, a quartile-copy
                ' item is added at index 2, which moves every later item down by one.
                If (mpGrp.Children.First.IsBoxWhisker) Then
                    If (bAllLine) Then
                        lngAnswer = ChooseBox2(pvar_hBoxWhiskerLink, strCaption, (strEditGroup), (strSetAxisAndStyle), (strModiBoxQua), (strCreateLineGroup), (strCreateLineGroup2), (strUnlink), (strUngroup), "キャンセル#")
                        Select Case lngAnswer
                            Case 0
                                ConvertBunpuGraphValue(mpGrp, "")
                            Case 1
                                DoSetBunpuRange(mpGrp)
                            Case 2
                                DoCopyQuartiles(mpGrp)
                            Case 3
                                If (DoCreateDrawFromBunpuGraphs(mpGrp, False)) Then
                                    GMsgBox(strUnlinkMsg, MsgBoxStyle.Information, "", Nothing, 0)
                                End If
                            Case 4
                                If (DoCreateDrawFromBunpuGraphs(mpGrp, True)) Then
                                    GMsgBox(strUnlinkMsg, MsgBoxStyle.Information, "", Nothing, 0)
                                End If
                            Case 5
                                DoGroupLinkRemove(mpGrp)
                            Case 6
                                DoMenuUngroup()
                            Case Else
                                Exit Sub
                        End Select
                    Else
                        lngAnswer = ChooseBox2(pvar_hBoxWhisker, strCaption, (strEditGroup), (strSetAxisAndStyle), (strModiBoxQua), (strCreateLineGroup), (strCreateLineGroup2), (strUngroup), "キャンセル#")
                        Select Case lngAnswer
                            Case 0
                                ConvertBunpuGraphValue(mpGrp, "")
                            Case 1
                                DoSetBunpuRange(mpGrp)
                            Case 2
                                DoCopyQuartiles(mpGrp)
                            Case 3
                                DoCreateDrawFromBunpuGraphs(mpGrp, False)
                            Case 4
                                DoCreateDrawFromBunpuGraphs(mpGrp, True)
                            Case 5
                                DoMenuUngroup()
                            Case Else
                                Exit Sub
                        End Select
                    End If
                Else
                    ' Plain distribution graphs have neither the quartile item nor the
                    ' range-of-error item, so line creation starts at index 2.
                    If (bAllLine) Then
                        lngAnswer = ChooseBox2(pvar_hBunpuLink, strCaption, (strEditGroup), (strSetAxisAndStyle), (strCreateLineGroup), (strCreateLineGroup2), (strUnlink), (strUngroup), "キャンセル#")
                        Select Case lngAnswer
                            Case 0
                                ConvertBunpuGraphValue(mpGrp, "")
                            Case 1
                                DoSetBunpuRange(mpGrp)
                            Case 2
                                If (DoCreateDrawFromBunpuGraphs(mpGrp, False)) Then
                                    GMsgBox(strUnlinkMsg, MsgBoxStyle.Information, "", Nothing, 0)
                                End If
                            Case 3
                                If (DoCreateDrawFromBunpuGraphs(mpGrp, True)) Then
                                    GMsgBox(strUnlinkMsg, MsgBoxStyle.Information, "", Nothing, 0)
                                End If
                            Case 4
                                DoGroupLinkRemove(mpGrp)
                            Case 5
                                DoMenuUngroup()
                            Case Else
                                Exit Sub
                        End Select
                    Else
                        lngAnswer = ChooseBox2(pvar_hBunpu, strCaption, (strEditGroup), (strSetAxisAndStyle), (strCreateLineGroup), (strCreateLineGroup2), (strUngroup), "キャンセル#")
                        Select Case lngAnswer
                            Case 0
                                ConvertBunpuGraphValue(mpGrp, "")
                            Case 1
                                DoSetBunpuRange(mpGrp)
                            Case 2
                                DoCreateDrawFromBunpuGraphs(mpGrp, False)
                            Case 3
                                DoCreateDrawFromBunpuGraphs(mpGrp, True)
                            Case 4
                                DoMenuUngroup()
                            Case Else
                                Exit Sub
                        End Select
                    End If
                End If
            ElseIf (MfActive.FundType = "linksd") Then
                Try
                    ConvertSeries2(MfActive)
                Catch exEach As Exception
                End Try
            Else
                ' An untyped group counts as a series when every child is an open line or an
                ' error-bar group and at least one is a line. Example: two open polylines and one
                ' error-bar group give nLineCount 2, so ConvertSeries runs; one closed line sets
                ' bSingle False.
                If (MfActive.FundType = "") Then
                    bSingle = True
                    nLineCount = 0
                    nBracketCount = 0
                    For Each mpEach In MfActive.Children
                        If (mpEach.FigType = FigTypeConstants.FIG_LINE) AndAlso (Not mpEach.IsClosed) Then
                            nLineCount = nLineCount + 1
                        ElseIf (mpEach.IsErrorBarGroup) Then
                            nBracketCount = nBracketCount + 1
                        Else
                            bSingle = False
                            Exit For
                        End If
                    Next mpEach
                    ' Error bars alone (nLineCount 0) are not a series and fall through to the
                    ' checks below. Exceptions from ConvertSeries are ignored.
                    If (bSingle) And (nLineCount > 0) Then
                        Try
                            ConvertSeries(MfActive)
                        Catch exEach As Exception
                        End Try
                        Exit Sub
                    End If
                End If

                ' A group wrapping one function plot opens the function dialog directly. After OK
                ' the range is recomputed before the points, and the linked tables are updated
                ' before the redraw.
                If (MfActive.ChildrenCount = 1) Then
                    mpEach = MfActive.Children.Item(1)
                    If (mpEach.FigType = FigTypeConstants.FIG_FUNC1) Or (mpEach.FigType = FigTypeConstants.FIG_FUNC2) Then
                        If (Not GetFunctionData(mpEach.FigType, True)) Then
                            Exit Sub
                        End If
                        mpEach.FuncRange()
                        mpEach.CalcPoints(False)
                        UpdateTables(mpEach)
                        Redraw(False)
                        Exit Sub
                    End If
                End If
                ' A group wrapping one non-table basic shape that has a caption and no picture
                ' opens the shape dialog. The points are recalculated before the caption size is
                ' fitted.
                If (MfActive.ChildrenCount = 1) Then
                    mpEach = MfActive.Children.Item(1)
                    If (mpEach.FigType = FigTypeConstants.FIG_FUNDAMENTAL) Then
                        If (mpEach.FundType <> "table") Then
                            If (Len(mpEach.PictureName) = 0) And (Len(mpEach.Caption) > 0) Then
                                If (Not FundData(True)) Then
                                    Exit Sub
                                End If
                                mpEach.CalcPoints(False)
                                mpEach.AutoCaptionSize()
                                Redraw(False)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' The aspect item toggles: it offers to stop keeping the ratio when the group is
                ' isotropic and to start keeping it otherwise.
                strCaption = "変形時に縦横比を"
                If (MfActive.Isotropic) Then
                    strCaption = strCaption & "保たない(&I)"
                Else
                    strCaption = strCaption & "保つ(&I)"
                End If

                ' A single child carrying a picture gets a third item that shows that picture;
                ' index 2 passes the child's PictureName.
                If (MfActive.ChildrenCount = 1) Then
                    mpEach = MfActive.Children.Item(1)
                    If (mpEach.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso Len(mpEach.PictureName) > 0) Then
                        Select Case ChooseBox2(pvar_hPicture, "グループの設定", strUngroup, strCaption, "ピクチャーを表示(&P)", "キャンセル#")
                            Case 0
                                DoUngroup(False)
                            Case 1
                                DoMenuGroupAspect()
                            Case 2
                                DoGroupPicture(mpEach.PictureName)
                            Case Else
                                Exit Sub
                        End Select
                        Exit Sub
                    End If
                End If
                ' Default group menu: 0 ungroups, 1 toggles the aspect setting, anything else
                ' cancels.
                Select Case ChooseBox2(pvar_hGroup, "グループの設定", strUngroup, strCaption, "キャンセル#")
                    Case 0
                        DoUngroup(False)
                    Case 1
                        DoMenuGroupAspect()
                    Case Else
                        Exit Sub
                End Select
            End If
            Exit Sub
        End If

        ' Single-figure path: MfActive is not a group.
        mpTmp = MfActive
        ' Set before any dialog opens, so the edit flag stays True even when the user cancels.
        bEditFlag = True

        Select Case mpTmp.FigType
            Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                nType = mpTmp.FigType

                ' The dialog reflects the active figure only, but the values it returns are later
                ' applied to every selected line and curve.
                With frmLine
                    If (nType = FigTypeConstants.FIG_LINE) Then
                        .Icon = My.Resources.ICON_LINE
                        .optLine.Checked = True
                    ElseIf (nType = FigTypeConstants.FIG_CURVE) Then
                        .Icon = My.Resources.ICON_CURVE
                        ' Curves store Bezier versus spline in FundType; "bezier" selects the
                        ' Bezier option, and any other value selects spline.
                        If (mpTmp.FundType = "bezier") Then
                            .optBezier.Checked = True
                        Else
                            .optSpline.Checked = True
                        End If
                    End If

                    .VertexCount = mpTmp.VertexCount()

                    .cmdAngle.Tag = ""
                    ' The angle is shown only for two-point figures. dy is negated, so an end
                    ' point with smaller Y gives a positive angle. Example: start (0,0) and end
                    ' (10,-10) give Atan2(10,10)=45°, shown as " 45°" after the padding below.
                    If (mpTmp.DataCount = 2) Then
                        strFund = CStr(Round(Atan2(-(mpTmp.TermY - mpTmp.StartY), mpTmp.TermX - mpTmp.StartX) * 180.0# / PI, 3)) & "°"
                        ' Non-negative angles get a leading space, so they line up with negative
                        ' ones that start with "-".
                        If (Strings.Left(strFund, 1) <> "-") Then
                            strFund = " " & strFund
                        End If
                        .lblAngle.Text = "傾き:" & strFund
                        ' The angle label shows only for straight lines, but the angle button
                        ' appears for two-point curves too.
                        .lblAngle.Visible = (mpTmp.FigType = FigTypeConstants.FIG_LINE)
                        .cmdAngle.Visible = True
                    Else
                        .lblAngle.Text = ""
                        .lblAngle.Visible = False
                        .cmdAngle.Visible = False
                    End If
                    If (mpTmp.PointMode = 0) Then
                        .optByPoints.Checked = True
                    Else
                        .optByPixels.Checked = True
                    End If
                    .txtPoints.Text = mpTmp.PointStr
                    .txtDistance.Text = mpTmp.DistanceStr
                    .cmdString.Tag = mpTmp.Caption
                    .ExtraSpacing = mpTmp.TextCharacterExtra
                    .chkNoPeriodic.Checked = mpTmp.NoPeriodic
                    ' Non-periodic can be offered only when the figure has neither a previous nor
                    ' a next neighbour.
                    .CanNoPeriodic = (mpTmp.NoPrev) And (mpTmp.NoNext)
                    ' Interpolation settings are offered unless the dotted-line switch is on and
                    ' the line style is dotted; solid, invisible and inside-solid styles always
                    ' allow them.
                    .EnableInterpolate = (Not pubSWDottedLine) Or (mpTmp.LineStyle = LineStyleConstants.Solid) _
                            Or (mpTmp.LineStyle = LineStyleConstants.Invisible) Or (mpTmp.LineStyle = LineStyleConstants.InsideSolid)
                    .SelectComboBox(mpTmp.UseVector, mpTmp.StartVector, mpTmp.EndVector)

                    ' A stored vector length of 0 shows as 10 in the dialog. Clearing the vectors
                    ' below stores 0 again.
                    If (mpTmp.StartVecLength = 0) Then
                        .txtStartVectorLength.Text = "10"
                    Else
                        .txtStartVectorLength.Text = CStr(mpTmp.StartVecLength)
                    End If
                    If (mpTmp.EndVecLength = 0) Then
                        .txtEndVectorLength.Text = "10"
                    Else
                        .txtEndVectorLength.Text = CStr(mpTmp.EndVecLength)
                    End If
                    .SetInit()
                    ' Cancel returns before SetUndo, so nothing is recorded or changed. bEditFlag,
                    ' however, is already True.
                    If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                    ' The undo point is taken before any property is written, so one undo restores
                    ' every figure changed below.
                    SetUndo(Nothing)
                    ' Bit set of vector options read once from the dialog and applied to every
                    ' spline below.
                    i = .GetUseVector

                    mpTmp.Caption = .cmdString.Tag
                    mpTmp.TextCharacterExtra = .ExtraSpacing
                    ' cmdAngle.Tag is non-empty only when the user entered an angle. The end point
                    ' is rotated around the start and the length is kept. Example: start (0,0),
                    ' end (3,4), tag "90" gives angle -π/2 and length 5, so the end becomes about
                    ' (0,-5), which shows as 90° again.
                    If (Len(.cmdAngle.Tag) > 0) Then
                        Dim sngAngle As Single
                        Dim sngDistance As Single

                        sngAngle = -Eval(.cmdAngle.Tag).Real * PI / 180.0#
                        sngDistance = Sqrt((mpTmp.TermX - mpTmp.StartX) ^ 2 + (mpTmp.TermY - mpTmp.StartY) ^ 2)
                        mpTmp.TermX = mpTmp.StartX + sngDistance * Cos(sngAngle)
                        mpTmp.TermY = mpTmp.StartY + sngDistance * Sin(sngAngle)
                    End If

                    ' Type and interpolation settings go to every group-selected line or curve on
                    ' the page, while caption, spacing and angle above change only MfActive.
                    For Each mpEach In MfCollection(MfPage)
                        If (mpEach.GroupSelected) AndAlso (((mpEach.FigType = FigTypeConstants.FIG_LINE) Or (mpEach.FigType = FigTypeConstants.FIG_CURVE))) Then
                            If (.optLine.Checked) Then
                                mpEach.FigType = FigTypeConstants.FIG_LINE
                                mpEach.FundType = ""
                            ElseIf (.optSpline.Checked) Then
                                mpEach.FigType = FigTypeConstants.FIG_CURVE
                                mpEach.FundType = ""
                            ElseIf (.optBezier.Checked) Then
                                mpEach.FigType = FigTypeConstants.FIG_CURVE
                                mpEach.FundType = "bezier"
                            End If
                            mpEach.PointStr = .txtPoints.Text
                            mpEach.DistanceStr = .txtDistance.Text
                            If (.optByPoints.Checked) Then
                                mpEach.PointMode = InterpolateConstants.INTP_BYPOINTS
                            Else
                                mpEach.PointMode = InterpolateConstants.INTP_BYDISTANCE
                            End If
                            mpEach.NoPeriodic = .chkNoPeriodic.Checked
                            ' Straight lines and Bezier curves cannot carry vectors, so all vector
                            ' fields are reset to none and 0.
                            If (mpEach.FigType = FigTypeConstants.FIG_LINE) Then
                                With mpEach
                                    .FundType = ""
                                    .UseVector = MfMake.VectorStyleConstants.VECTOR_NONE
                                    .StartVector = 0
                                    .StartVecLength = 0
                                    .EndVector = 0
                                    .EndVecLength = 0
                                End With
                            ElseIf (mpEach.FigType = FigTypeConstants.FIG_CURVE) Then
                                If (mpEach.FundType = "bezier") Then
                                    With mpEach
                                        .UseVector = MfMake.VectorStyleConstants.VECTOR_NONE
                                        .StartVector = 0
                                        .StartVecLength = 0
                                        .EndVector = 0
                                        .EndVecLength = 0
                                    End With
                                Else
                                    ' Spline vectors follow the bits of i: 1 sets the start style,
                                    ' 4 the end style, mask 3 the start length and mask 12 the end
                                    ' length. Example: i=5 gives both styles and both lengths; i=2
                                    ' gives only the start length.
                                    mpEach.UseVector = i
                                    If (i And 1) > 0 Then
                                        mpEach.StartVector = .GetStartVector
                                    End If
                                    If (i And 4) > 0 Then
                                        mpEach.EndVector = .GetEndVector
                                    End If
                                    If (i And 3) > 0 Then
                                        mpEach.StartVecLength = Eval(.txtStartVectorLength.Text).Real
                                    End If
                                    If (i And 12) > 0 Then
                                        mpEach.EndVecLength = Eval(.txtEndVectorLength.Text).Real
                                    End If
                                End If
                            End If
                            ' Points are rebuilt for each changed figure, so the new type,
                            ' interpolation and vectors take effect before the single Redraw after
                            ' the loop.
                            mpEach.CalcPoints(False)
                        End If
                    Next mpEach
                End With
                Redraw(False)

            ' Basic shapes: tables and the page-area shape have their own editors, and all others
            ' use the shape dialog.
            Case FigTypeConstants.FIG_FUNDAMENTAL
                Select Case MfActive.FundType
                    Case "table"
                        If (EditTable(MfActive, ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0, 0)) Then
                            Redraw(False)
                        End If

                    ' The page-area shape holds the page name. Its MinStr keeps two adjustments as
                    ' "line|marker".
                    Case "pagearea"
                        CenterAlign(frmPageArea, DLG_VERTPOS.DVP_Center)
                        With frmPageArea
                            Dim i1 As Integer
                            Dim str1 As String

                            .cmdMove.Visible = True
                            .txtPageName.Text = MfActive.PageName
                            str1 = MfActive.MinStr
                            ' Split at the first bar. Example: "2|3" gives i1=2, so line adjust is
                            ' Val("2") and marker adjust is Val("3"). With no bar both show "0".
                            i1 = InStr(str1, "|")
                            If (i1 > 0) Then
                                .txtLineAdjust.Text = Val(Strings.Left(str1, i1 - 1))
                                .txtMarkerAdjust.Text = Val(Mid(str1, i1 + 1))
                            Else
                                .txtLineAdjust.Text = "0"
                                .txtMarkerAdjust.Text = "0"
                            End If

                            .Tag = ""
                            ' Cancel returns here and also skips the menu updates after this
                            ' Select.
                            If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                                Exit Sub
                            End If
                            ' Lets pending window messages run after the dialog closes, before the
                            ' page is changed.
                            System.Windows.Forms.Application.DoEvents()
                            MfActive.PageName = .txtPageName.Text
                            MfActive.MinStr = .txtLineAdjust.Text & "|" & .txtMarkerAdjust.Text
                            ' The dialog sets Tag to "MOVE" when its move button is used. The
                            ' first page, counting from 0, whose PageName matches the entered name
                            ' is shown, and the routine ends without the Redraw below.
                            If (.Tag = "MOVE") Then
                                For i1 = 0 To MfPageMax
                                    If (MfCollection(i1).PageName = MfActive.PageName) Then
                                        PageTo(i1, False)
                                        Exit Sub
                                    End If
                                Next i1
                            End If
                            Redraw(False)
                        End With

                    ' The immediate-apply box is hidden when any other top-level figure is
                    ' selected besides MfActive.
                    Case Else
                        bAllLine = False
                        For Each mpEach In MfCollection(MfPage)
                            If (mpEach.NoParent) AndAlso (mpEach.Selected) AndAlso (mpEach IsNot MfActive) Then
                                bAllLine = True
                                Exit For
                            End If
                        Next mpEach
                        ' bAllLine is reused here to mean that other figures are selected.
                        frmFund.chkImmediate.Visible = (Not bAllLine)

                        If (FundData(True)) Then
                            MfActive.CalcPoints(False)
                            MfActive.AutoCaptionSize()
                            Redraw(False)
                        End If
                End Select
                ' Runs after table and basic-shape edits whether or not their dialog was
                ' cancelled, so the lock and visibility menu items always match the active shape.
                MenuLock.Checked = (MfActive.VertexLocked Or MfActive.PosLocked)
                MenuLock.Enabled = True
                MenuFigInvisible.Checked = MfActive.Invisible
                MenuFigInvisible.Enabled = True

            ' Function plots are handled as in the one-child group case above: range, then points,
            ' then linked tables, then redraw, and only when the dialog returns True.
            Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                If (GetFunctionData(MfActive.FigType, True)) Then
                    MfActive.FuncRange()
                    MfActive.CalcPoints(False)
                    UpdateTables(MfActive)
                    Redraw(False)
                End If
        End Select
    End Sub

End Class
