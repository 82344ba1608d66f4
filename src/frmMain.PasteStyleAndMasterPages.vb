' Menu handlers for the main form: pasting a copied object's style onto the selected objects of
' the current page, setting the grid brightness and spacing, showing the pointer-select radio
' state, and the printable and master page toggles. DoMenuPasteStyle reads the clipboard list
' ClipCollection and the current page MfCollection(MfPage), gathers the selected top-level objects
' as targets, records undo, then applies style through a series of type-specific branches. Each
' branch sets Operated on the targets it handles, and the later branches test NotOperated, so a
' target is styled by the first branch that accepts it. The grid handlers share nGridColor. The
' status panel and popup menu entries forward to the same menu items, so the master and printable
' logic runs through one click handler each.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ' メインメニューからのみアクセスできる関数
    Private nGridColor As Integer
    ''' <summary>
    ''' Index 0 to 6 of the pointer-select mode, matched against MenuPointerType to decide which
    ''' menu item shows the radio check.
    ''' </summary>
    Private PointerSelType As Integer
    ''' <summary>
    ''' Works in two modes. If clipboard item 1 has both Caption and CommentStr equal to
    ''' "COPYSTYLE", the clipboard is a style record read in groups of three items. Otherwise the
    ''' clipboard must hold exactly one top-level object, and its style is pasted according to its
    ''' kind. Operated flags on the targets keep a later branch from restyling an object an earlier
    ''' branch already handled.
    ''' </summary>
    Public Sub DoMenuPasteStyle()
        Dim PastedObj, NewMf, ClipMf, ChildMf As MfMake
        Dim ClipOne As MfMake = Nothing
        Dim UndoObj As MfMake = Nothing
        Dim bFigureChanged, bSingleSelect As Boolean
        Dim bAlertGraphScale As Boolean
        Dim nClipCount As Integer
        Dim jj, xx As Integer

        ' From here on, an error in any statement is ignored and execution continues with the next
        ' statement.
        On Error Resume Next
        ' Does nothing while the cursor shows anything other than the default, such as a busy
        ' cursor.
        If Cursor.Current <> Cursors.Default Then Exit Sub
        If Not CheckLinkData() Then Exit Sub

        If ClipCollection.Count = 0 Then Exit Sub
        ' ClipCollection is indexed from 1; this first item decides which paste mode is used.
        ClipMf = ClipCollection(1)

        ' まず、色設定の貼り付け先を選択オブジェクトで初期化
        Dim PastedTargetCollection As New MfPageObj  '　新規オブジェクトを作る必要がある
        ' Only top-level (NoParent) selected objects become targets; each has Operated cleared so
        ' every target starts eligible for the branches below.
        For Each NewMf In MfCollection(MfPage)
            If NewMf.NoParent Then
                If NewMf.Selected Then
                    NewMf.Operated = False
                    PastedTargetCollection.Add(NewMf, Nothing, Nothing, Nothing)
                End If
            End If
        Next
        ' With no target, the method returns before undo is recorded and nothing is redrawn.
        If PastedTargetCollection.Count = 0 Then Exit Sub

        ' The undo snapshot is taken before any style changes, so the whole paste can be undone as
        ' one step.
        SetUndo(UndoObj)

        Dim cc As Integer
        cc = ClipCollection.Count
        ' In the style record, child number xx takes items 2+3*xx and 3+3*xx for ApplyStyle, and
        ' item 4+3*xx for error bar attributes. For example, xx = 0 uses items 2, 3 and 4, and xx
        ' = 1 uses items 5, 6 and 7.
        If ClipMf.Caption = "COPYSTYLE" And ClipMf.CommentStr = "COPYSTYLE" Then
            ' COPYSTYLEで手動コピーされたスタイル
            For Each PastedObj In PastedTargetCollection
                If PastedObj.IsGroupLineCurveOrFunc Then
                    ' 直線、曲線などの図形
                    xx = 0
                    For Each NewMf In PastedObj.Children
                        ' Stops when the pair for this child is missing: with cc = 6, xx = 0 (3 <=
                        ' 6) and xx = 1 (6 <= 6) are applied, and xx = 2 (9 > 6) ends the loop.
                        If 3 + 3 * xx > cc Then
                            Exit For
                        End If
                        NewMf.ApplyStyle(ClipCollection(2 + 3 * xx), ClipCollection(3 + 3 * xx))
                        xx = xx + 1
                    Next
                ElseIf PastedObj.NumStdLineGraphs > 0 Then
                    ' 点幅つきの直線グラフ
                    xx = 0
                    For Each NewMf In PastedObj.Children
                        ' Line graphs also need item 4+3*xx. An error bar child reads that item
                        ' without advancing xx, so it shares a triplet with the line child that
                        ' follows it.
                        If 4 + 3 * xx > cc Then
                            Exit For
                        End If
                        If NewMf.IsErrorBarGroup Then
                            NewMf.GroupApply("LineColor", ClipCollection(4 + 3 * xx).LineColor)
                            NewMf.GroupApply("LineWidth", ClipCollection(4 + 3 * xx).LineWidth)
                            ChangeErrorBarSize(NewMf, ClipCollection(4 + 3 * xx).ArrowLength)
                        Else
                            ' Only line children take a triplet and advance xx; other children are
                            ' skipped and leave xx unchanged.
                            If NewMf.FigType = FigTypeConstants.FIG_LINE Then
                                NewMf.ApplyStyle(ClipCollection(2 + 3 * xx), ClipCollection(3 + 3 * xx))
                                xx = xx + 1
                            End If
                        End If
                    Next
                End If
            Next

        Else
            ' すべてのオブジェクトを１つずつコピーした場合
            For Each ClipMf In ClipCollection
                ' Counts the top-level heads in the clipboard (no parent and no previous item).
                ' ClipOne keeps the last head found.
                If ClipMf.NoParent And ClipMf.NoPrev Then
                    ClipOne = ClipMf
                    nClipCount = nClipCount + 1
                End If
            Next

            If nClipCount > 1 Then
                GMsgBox("[スタイルの貼り付け]コマンドはオブジェクトを1つだけコピーしてから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
                Exit Sub
            End If

            ' Group-kind branches follow; each one only touches targets of the matching kind.
            If ClipOne.FigType = FigTypeConstants.FIG_GROUP Then
                If ClipOne.FundType = "axis" Then
                    ' まず軸の式の設定を貼り付け
                    For Each NewMf In PastedTargetCollection
                        If NewMf.NotOperated And NewMf.FigType = FigTypeConstants.FIG_GROUP And NewMf.FundType = "axis" Then
                            NewMf.Operated = True
                            ' The axis is rebuilt only when CopyAxisStyle reports that it copied
                            ' something.
                            If CopyAxisStyle(NewMf, ClipOne) Then
                                UpdateGraphAxis(NewMf, False)
                                bFigureChanged = True
                            End If
                        End If
                    Next
                End If
                ' For distribution graphs, one scan compares four BG attributes and stops at the
                ' first target that differs. Style is copied only when a difference was found and
                ' the user answers Yes. No leaves those targets unmarked, so later branches can
                ' still handle them. Cancel leaves the whole method without redraw.
                If ClipOne.FundType = "bunpu" Then
                    For Each NewMf In PastedTargetCollection
                        If NewMf.NotOperated AndAlso NewMf.FigType = FigTypeConstants.FIG_GROUP AndAlso NewMf.FundType = "bunpu" Then
                            With NewMf
                                If .BGMark <> ClipOne.BGMark Then bAlertGraphScale = True
                                If .BGMarkPos <> ClipOne.BGMarkPos Then bAlertGraphScale = True
                                If .BGStyle <> ClipOne.BGStyle Then bAlertGraphScale = True
                                If .BGStdWidth <> ClipOne.BGStdWidth Then bAlertGraphScale = True
                            End With
                            ' 一つでも異なればフラグを立てる
                            If bAlertGraphScale Then Exit For
                        End If
                    Next

                    If bAlertGraphScale Then
                        Select Case GMsgBox("グラフのスタイルを変更しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                            Case MsgBoxResult.Cancel
                                Exit Sub
                            Case MsgBoxResult.Yes
                                For Each NewMf In PastedTargetCollection
                                    If NewMf.NotOperated AndAlso NewMf.FigType = FigTypeConstants.FIG_GROUP AndAlso NewMf.FundType = "bunpu" Then
                                        With NewMf
                                            .Operated = True
                                            CopyBunpuStyle(NewMf, ClipOne)
                                            bFigureChanged = True
                                        End With
                                    End If
                                Next
                        End Select
                    End If
                End If

                ' For bar graphs, a target differs if its BGStyle differs. When the clipboard
                ' LoopStr starts with "1,", the first four characters of the two LoopStr values
                ' must also match. bAlertGraphScale is still False here, because the bunpu branch
                ' only sets it for a different FundType.
                If ClipOne.FundType = "bargraph" Then
                    ' 棒グラフの線幅の設定の貼り付け
                    For Each NewMf In PastedTargetCollection
                        If NewMf.NotOperated AndAlso NewMf.FigType = FigTypeConstants.FIG_GROUP AndAlso NewMf.FundType = "bargraph" Then
                            With NewMf
                                If ClipOne.BGStyle <> .BGStyle Then
                                    bAlertGraphScale = True
                                    Exit For
                                End If
                                If VB.Left(ClipOne.LoopStr, 2) = "1," Then
                                    ' 棒グラフ
                                    If VB.Left(.LoopStr, 4) <> VB.Left(ClipOne.LoopStr, 4) Then
                                        bAlertGraphScale = True
                                        Exit For
                                    End If
                                End If
                            End With
                        End If
                    Next

                    If bAlertGraphScale Then
                        If Len(ClipOne.LoopStr) > 0 Then
                            Dim s As String
                            ' Picks the error-type label from the clipboard LoopStr prefix: "1,1,"
                            ' gives SDn, "1,2," gives SE, and any other prefix gives SD.
                            Select Case VB.Left(ClipOne.LoopStr, 4)
                                Case "1,1,"
                                    s = "SDn"
                                Case "1,2,"
                                    s = "SE"
                                Case Else
                                    s = "SD"
                            End Select
                            Dim ret = GMsgBox("誤差の種類を" & s & "に変更しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                            Select Case ret
                                Case MsgBoxResult.Cancel
                                    Exit Sub
                                Case MsgBoxResult.Yes
                                    For Each NewMf In PastedTargetCollection
                                        ' Every matching target is marked Operated on Yes, but
                                        ' style is copied only into targets whose own LoopStr
                                        ' starts with "1,".
                                        If NewMf.NotOperated AndAlso NewMf.FigType = FigTypeConstants.FIG_GROUP AndAlso NewMf.FundType = "bargraph" Then
                                            With NewMf
                                                .Operated = True
                                                If VB.Left(.LoopStr, 2) = "1," Then
                                                    CopyBarGraphStyle(NewMf, ClipOne)
                                                    bFigureChanged = True
                                                End If
                                            End With
                                        End If
                                    Next
                            End Select
                        Else
                            ' With an empty clipboard LoopStr a generic prompt is shown, and on
                            ' Yes every bar graph target is copied.
                            Select Case GMsgBox("グラフのスタイルを変更しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                                Case MsgBoxResult.Cancel
                                    Exit Sub
                                Case MsgBoxResult.Yes
                                    For Each NewMf In PastedTargetCollection
                                        If NewMf.NotOperated AndAlso NewMf.FigType = FigTypeConstants.FIG_GROUP AndAlso NewMf.FundType = "bargraph" Then
                                            With NewMf
                                                .Operated = True
                                                CopyBarGraphStyle(NewMf, ClipOne)
                                                bFigureChanged = True
                                            End With
                                        End If
                                    Next
                            End Select
                        End If
                    End If
                End If

                ' Children are paired by position. If the target has 3 children and the clipboard
                ' group has 2, only the first two target children get a style, and the third is
                ' left as it was.
                If ClipOne.IsGroupLineCurveOrFunc Then
                    ' 曲線、直線、関数などのグループ
                    For Each NewMf In PastedTargetCollection
                        If NewMf.NotOperated And NewMf.IsGroupLineCurveOrFunc Then
                            NewMf.Operated = True
                            ' 子要素については１対１に貼り付け
                            jj = 1
                            For Each ChildMf In NewMf.Children
                                If jj > ClipOne.ChildrenCount Then Exit For
                                ChildMf.PasteStyle(ClipOne.Children.Item(jj))
                                jj = jj + 1
                                bFigureChanged = True
                            Next
                        End If
                    Next
                End If

                ' Clipboard children are consumed in order. An error bar child supplies size,
                ' width and colour (defaults 0, 1 and 0 when none precedes the line), and jj then
                ' moves to the line after it. The loop stops as soon as the next clipboard child
                ' is not a line.
                If ClipOne.NumStdLineGraphs > 0 Then
                    ' 点幅つき直線グラフどうしの場合
                    Dim newLine, ClipMark As MfMake, ClipLineWidth As Single, ClipSkipLines As Single
                    Dim ClipLineColor As Integer
                    For Each NewMf In PastedTargetCollection
                        If NewMf.NotOperated And NewMf.NumStdLineGraphs > 0 Then
                            NewMf.Operated = True
                            ' 子要素については１対１に貼り付け
                            jj = 1
                            For Each ChildMf In NewMf.Children
                                If jj > ClipOne.ChildrenCount Then Exit For
                                ClipSkipLines = 0 : ClipLineWidth = 1 : ClipLineColor = 0
                                If ClipOne.Children.Item(jj).IsErrorBarGroup Then
                                    ClipSkipLines = GetErrorBarSize(ClipOne.Children.Item(jj))
                                    ClipLineWidth = GetErrorBarLWidth(ClipOne.Children.Item(jj))
                                    ClipLineColor = GetErrorBarLColor(ClipOne.Children.Item(jj))
                                    jj = jj + 1
                                End If
                                If jj > ClipOne.ChildrenCount Then Exit For
                                If ClipOne.Children.Item(jj).FigType <> FigTypeConstants.FIG_LINE Then
                                    Exit For
                                End If
                                newLine = ClipOne.Children.Item(jj)
                                ClipMark = Nothing
                                ' A marker is passed only when the clipboard line has exactly one
                                ' child and that child is a line marker; otherwise ApplyStyle gets
                                ' Nothing.
                                If newLine.ChildrenCount = 1 Then
                                    If newLine.Children.Item(1).IsLineMarker Then ClipMark = newLine.Children.Item(1)
                                End If
                                ' A target error bar takes the captured values without advancing
                                ' jj. The following target line then consumes the clipboard line
                                ' and moves jj on.
                                If ChildMf.IsErrorBarGroup Then
                                    ChildMf.GroupApply("LineWidth", ClipLineWidth)
                                    ChildMf.GroupApply("LineColor", ClipLineColor)
                                    ChangeErrorBarSize(ChildMf, ClipSkipLines)
                                Else
                                    If ChildMf.FigType = FigTypeConstants.FIG_LINE Then
                                        ChildMf.ApplyStyle(newLine, ClipMark)
                                        jj = jj + 1
                                        bFigureChanged = True
                                    End If
                                End If
                            Next
                        End If
                    Next

                End If

                ' 点群は１対１である必要がある
                For Each NewMf In PastedTargetCollection
                    ' Any group still unhandled whose contents match the clipboard object, as
                    ' judged by IsSameContents, gets the group style copied as a whole.
                    If NewMf.FigType = FigTypeConstants.FIG_GROUP And NewMf.NotOperated Then
                        If NewMf.IsSameContents(ClipOne) Then
                            NewMf.PasteGroupStyle(ClipOne)
                            NewMf.Operated = True
                            bFigureChanged = True
                        End If
                    End If
                Next

                ' 単一のオブジェクトと異種のグループの間でラインスタイルをコピー
                If ClipOne.ChildrenCount = 1 Then
                    For Each NewMf In PastedTargetCollection
                        ' 異種グループに単一オブジェクトの線種と線色をコピー
                        If NewMf.FigType <> FigTypeConstants.FIG_GROUP And NewMf.NotOperated Then
                            With NewMf
                                .Operated = True
                                bSingleSelect = (.LineStyle <> ClipOne.LineStyle)
                                .LineStyle = ClipOne.LineStyle
                                If .LineStyle = LineStyleConstants.Invisible Then
                                    .LineColor = 0
                                Else
                                    .LineColor = ClipOne.LineColor
                                End If
                                ' Solid, inside-solid and invisible lines reset the pitch to 2 but
                                ' still take the width; an invisible line also gets colour 0.
                                If .LineStyle = LineStyleConstants.Solid Or .LineStyle = LineStyleConstants.InsideSolid Or .LineStyle = LineStyleConstants.Invisible Then
                                    .LinePitch = 2
                                    .LineWidth = ClipOne.LineWidth
                                Else
                                    If .LinePitch <> ClipOne.LinePitch Then bSingleSelect = True
                                    If .LineWidth <> ClipOne.LineWidth Then bSingleSelect = True
                                    .LinePitch = ClipOne.LinePitch
                                    .LineWidth = ClipOne.LineWidth
                                End If
                                If .PitchMode <> ClipOne.PitchMode Then bSingleSelect = True
                                .PitchMode = ClipOne.PitchMode
                                If bSingleSelect Then .CalcPoints(False)
                                .FillStyle = ClipOne.FillStyle
                                If .FillStyle = FillStyleConstants.FSTransparent Then
                                    .FillColor = 0
                                Else
                                    .FillColor = ClipOne.FillColor
                                End If
                                ' Transparent and solid fills reset pitch to 4, width to 1 and
                                ' gradation to angle0; a transparent fill also gets colour 0.
                                If .FillStyle = FillStyleConstants.FSTransparent Or .FillStyle = FillStyleConstants.FSSolid Then
                                    .FillPitch = 4
                                    .FillWidth = 1
                                    .GradationMode = GradationMode.angle0
                                Else
                                    .FillPitch = ClipOne.FillPitch
                                    .FillWidth = ClipOne.FillWidth
                                    .GradationMode = ClipOne.GradationMode
                                End If
                                .BkMode = ClipOne.BkMode
                                .BkColor = ClipOne.BkColor
                            End With
                        End If
                        ' This runs for every target visited, group or not. So whenever this
                        ' branch runs, the closing "no effect" message is not shown.
                        bFigureChanged = True
                    Next
                End If

                ' Bar graph and distribution groups pair children by index up to the shorter child
                ' count. These two branches do not check or set Operated.
                If ClipOne.IsGroupOf("bargraph") Then
                    For Each NewMf In PastedTargetCollection
                        If NewMf.IsGroupOf("bargraph") Then
                            For jj = 1 To NewMf.ChildrenCount
                                If jj <= ClipOne.ChildrenCount Then
                                    CopyBarGraphStyle(NewMf.Children.Item(jj), ClipOne.Children.Item(jj))
                                    bFigureChanged = True
                                End If
                            Next
                        End If
                    Next
                End If
                If ClipOne.IsGroupOf("bunpu") Then
                    For Each NewMf In PastedTargetCollection
                        If NewMf.IsGroupOf("bunpu") Then
                            For jj = 1 To NewMf.ChildrenCount
                                If jj <= ClipOne.ChildrenCount Then
                                    CopyBunpuStyle(NewMf.Children.Item(jj), ClipOne.Children.Item(jj))
                                    bFigureChanged = True
                                End If
                            Next
                        End If
                    Next
                End If
                ' The message appears only when no branch above reported a change.
                If Not bFigureChanged Then
                    GMsgBox("グループからのスタイルの貼り付けは、直線のグループどうし、または、直線とエラーバーのグループどうしでのみ有効です。", vbInformation, "", Nothing, 0)
                End If

            Else
                '--- 複数選択されている場合

                For Each NewMf In MfCollection(MfPage)
                    ' Walks the whole page and uses GroupSelected instead of the target list.
                    If NewMf.GroupSelected Then
                        With NewMf
                            ' Pairs a single line, curve or function with a group of them through
                            ' the group's first child, in either direction.
                            If .IsLineCurveOrFunc AndAlso ClipOne.IsLineCurveOrFunc Then
                                .PasteStyle(ClipOne) ' MfMake.PasteStyle が呼ばれる
                            ElseIf .IsLineCurveOrFunc AndAlso ClipOne.IsGroupLineCurveOrFunc Then
                                .PasteStyle(ClipOne.Children(1)) ' MfMake.PasteStyle が呼ばれる
                            ElseIf .IsGroupLineCurveOrFunc AndAlso ClipOne.IsLineCurveOrFunc Then
                                .Children(1).PasteStyle(ClipOne) ' MfMake.PasteStyle が呼ばれる
                            Else
                                '複数選択されている場合
                                bSingleSelect = (.LineStyle <> ClipOne.LineStyle)
                                .LineStyle = ClipOne.LineStyle
                                If .LineStyle = LineStyleConstants.Invisible Then
                                    .LineColor = 0
                                Else
                                    .LineColor = ClipOne.LineColor
                                End If
                                If .LineStyle = LineStyleConstants.Solid Or .LineStyle = LineStyleConstants.InsideSolid Or .LineStyle = LineStyleConstants.Invisible Then
                                    .LinePitch = 2
                                    .LineWidth = ClipOne.LineWidth
                                Else
                                    If .LinePitch <> ClipOne.LinePitch Then bSingleSelect = True
                                    If .LineWidth <> ClipOne.LineWidth Then bSingleSelect = True
                                    .LinePitch = ClipOne.LinePitch
                                    .LineWidth = ClipOne.LineWidth
                                End If
                                If .PitchMode <> ClipOne.PitchMode Then bSingleSelect = True
                                .PitchMode = ClipOne.PitchMode
                                If bSingleSelect Then .CalcPoints(False)
                                ' 塗りつぶしの色、スタイルをコピー
                                .ApplyFillStyle(ClipOne)
                            End If

                            ' Text formatting is copied only when both objects have a non-empty
                            ' caption. Alignment and wrapping need both to be FIG_FUNDAMENTAL, and
                            ' the table style needs both to be tables.
                            If Len(.Caption) > 0 And Len(ClipOne.Caption) > 0 Then
                                ' あらかじめ文字列をコピーしてある場合は、文字列の書式もコピー
                                .TextColor = ClipOne.TextColor
                                .FontCharSet = ClipOne.FontCharSet
                                .FontName = ClipOne.FontName
                                .FontSize = ClipOne.FontSize
                                .FontBold = ClipOne.FontBold
                                .FontItalic = ClipOne.FontItalic
                                .FontStrikethru = ClipOne.FontStrikethru
                                .FontUnderline = ClipOne.FontUnderline
                                If .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso ClipOne.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                    .TextAlign = ClipOne.TextAlign
                                    .WrapMode = ClipOne.WrapMode
                                    .WrapOption = ClipOne.WrapOption
                                    If .FundType = "table" AndAlso ClipOne.FundType = "table" Then
                                        CopyTableStyle(NewMf, ClipOne)
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next

                ' Distribution graphs among the targets are rebuilt with UpdateBunpuGraph so the
                ' style changes take effect.
                For Each NewMf In PastedTargetCollection
                    If NewMf.FigType = FigTypeConstants.FIG_GROUP Then
                        If NewMf.FundType = "bunpu" Then
                            With NewMf
                                UpdateBunpuGraph(NewMf, False, 0, 0)
                            End With
                        End If
                    End If
                Next
            End If
        End If
        ' Redraw and the edited flag are reached on every path except the early Exit Sub returns.
        Redraw(False)
        bEditFlag = True
    End Sub
    Private Sub MenuPasteGuideline_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteGuideline.Click
        ' The dialog title is taken from the clicked menu's name before pasting, so prompts shown
        ' during the paste carry it.
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        DoMenuPaste(GUIDELINE, False)
        EndMenu()
    End Sub

    Private Sub PopupMenuGrid_UserColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGrid_UserColor.Click
        Dim gGray As Integer
        ' Turns nGridColor into the brightness shown as the default: 1 gives 168 + 32 = 200, and
        ' -150 gives 150.
        If nGridColor < 0 Then
            gGray = 0 - nGridColor
        Else
            gGray = 168 + 32 * nGridColor
        End If
        Dim strInput As String, sret As Integer

        ' (0-255)で指定してもらうほうがわかりやすい
        strInput = Narrow(GInputBox(Nothing, "グリッドの明るさを1～255で入力してください。値が大きくなるほど白くなります。", "", gGray, "", "", False))
        If Len(strInput) = 0 Then Exit Sub
        ' The input is evaluated as an expression and its real part is converted with CInt2.
        ' Results outside 1 to 255 change nothing.
        sret = CInt2(Eval(strInput).Real)
        If sret < 1 Or sret > 255 Then Exit Sub
        ' Exact preset brightnesses map back to codes 0 to 2, and any other value is stored
        ' negated; for example, 180 becomes -180.
        If sret = 168 Then
            nGridColor = 0
        ElseIf sret = 200 Then
            nGridColor = 1
        ElseIf sret = 232 Then
            nGridColor = 2
        Else
            nGridColor = -sret
        End If
        CheckGrid()
        ' Changing the shade also turns the grid on if it is hidden.
        If nGridShow = 0 Then nGridShow = 1
        Redraw(False)
    End Sub
    Private Sub PopupMenuGrid_UserUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuGrid_UserUnit.Click
        Dim sret As Integer
        Dim strInput As String
        strInput = Narrow(GInputBox(Nothing, "グリッド間隔を2～100単位の範囲で入力してください。", "", nGridSize, "", "", False))
        ' The spacing follows the same evaluation; values outside 2 to 100 leave nGridSize
        ' unchanged.
        sret = CInt2(Eval(strInput).Real)
        If sret < 2 Or sret > 100 Then Exit Sub
        nGridSize = sret
        CheckGrid()
        If nGridShow = 0 Then nGridShow = 1
        Redraw(False)
    End Sub
    Private Sub MenuPointerSelect_DropDownOpening(sender As Object, e As EventArgs) Handles MenuPointerSelect.DropDownOpening
        ' Covers the seven pointer modes, indices 0 to 6, and checks only the one equal to
        ' PointerSelType.
        For Index As Integer = 0 To 6
            MenuRadioCheck(MenuPointerType(Index), Index = PointerSelType)
        Next
    End Sub

    ''' <summary>
    ''' Maps a pointer-mode index to its menu item; any index outside 0 to 6 gives Nothing.
    ''' </summary>
    Private ReadOnly Property MenuPointerType(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 0
                    Return MenuPointer_Front
                Case 1
                    Return MenuPointer_NoGroup
                Case 2
                    Return MenuPointer_Group
                Case 3
                    Return MenuPointer_Special
                Case 4
                    Return MenuPointer_LineAndCurve
                Case 5
                    Return MenuPointer_Fundamental
                Case 6
                    Return MenuPointer_Func
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Private Sub pnlPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPrint.Click
        ' The print status panel forwards to the menu item's click, so both share one handler.
        MenuThisPagePrintable.PerformClick()
    End Sub

    Private Sub MenuPagePrintable_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPagePrintable.DropDownOpening
        ' Syncs the check mark with the current page just before the submenu opens.
        MenuThisPagePrintable.Checked = MfCollection(MfPage).Printable
    End Sub

    Private Sub MenuThisPageMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuThisPageMaster.Click
        pubDialogTitle = "このページのマスター設定"
        On Error Resume Next
        ' Requests the opposite of the current page's master flag, which acts as a toggle.
        MasterCheck(Not MfCollection(MfPage).Master)
        EndMenu()
    End Sub
    ''' <summary>
    ''' Set from the dialog's check box once the user ticks it, after which turning a page into a
    ''' master no longer asks for confirmation.
    ''' </summary>
    Private bNoConfMasterPage As Boolean
    ''' <summary>
    ''' Only turning master on is confirmed; turning it off is applied directly. SetFeedback and
    ''' SetHtmlHelp prepare frmMsgBox before GMsgBox shows it, and Cancel leaves the page flag
    ''' unchanged.
    ''' </summary>
    Private Sub MasterCheck(ByVal bMaster As Boolean)
        If bMaster Then
            If Not bNoConfMasterPage Then
                frmMsgBox.SetFeedback()
                frmMsgBox.SetHtmlHelp("masterpage")
                If GMsgBox("このページをマスターページにします。", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
                bNoConfMasterPage = frmMsgBox.Checked
            End If
        End If
        MfCollection(MfPage).Master = bMaster
    End Sub
    Private Sub MenuPageMaster_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPageMaster.DropDownOpening
        ' Syncs the master check mark with the current page before the submenu opens.
        MenuThisPageMaster.Checked = MfCollection(MfPage).Master
    End Sub

    Private Sub pnlMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMaster.Click
        ' The status panel forwards to the same menu item, so the confirmation logic runs in one
        ' place.
        MenuThisPageMaster.PerformClick()
    End Sub

    Private Sub PMenuMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PMenuMaster.Click
        ' The popup menu entry forwards to the same master toggle.
        MenuThisPageMaster.PerformClick()
    End Sub

    Private Sub MenuShortCutKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuShortCutKeys.Click
        DoMenuShortCut()
    End Sub

End Class
