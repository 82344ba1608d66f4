' Cuts the selected figures of the current page in two along a guide line: Index 0 uses the
' horizontal guide at pubGuideY, Index 1 the vertical guide at pubGuideX. Each half first asks the
' user how to split, then gathers the qualifying selected figures and records one undo step. It
' then rebuilds each figure in one of three ways: as two trimmed copies, as two new group figures
' holding the pieces from each side, or as loose pieces. Straight lines are cut by linear
' interpolation here, splines are cut by SplineUpDown/SplineLeftRight, and Bezier chains are cut
' on whole cubic segments after extra points are added at the guide. Each figure is replaced by
' its pieces or groups, and then the page is redrawn.
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '頂点分割
    Private Sub DoMenuVertexDiv(ByVal Index As Integer)
        Dim rc As Integer
        ' MfList holds the figures to split, MfTmp is the figure being processed, MfTmp2 is the
        ' new group (or the piece in split-only mode), MfTmp3 is a piece being built, and MfTmp4
        ' receives the pieces made by the spline cutters.
        Dim MfList As MfPageObj, MfTmp As MfMake
        Dim Mf As MfMake, MfTmp2 As MfMake, MfTmp3 As MfMake
        Dim MfTmp4 As MfPageObj
        ' i walks point indexes and is also reused as the counter for the AddBezierPoint loops. j
        ' holds the last point index already copied into the current Bezier piece, or -1 when none
        ' has been copied.
        Dim i As Integer, j As Integer

        ' Splitting needs a visible guide; when it is hidden, NeedGuide is called and nothing is
        ' changed.
        If pubGuideShow = False Then
            NeedGuide()
            Exit Sub
        End If
        '現在のオブジェクトの種類をチェック
        If MfActive Is Nothing Then Exit Sub
        ' A group line as the active figure is passed whole to DoMenuGroupDiv with the same Index
        ' and never reaches the code below.
        If MfActive.IsGroupLine Then
            DoMenuGroupDiv(Index)
            Exit Sub
        End If
        ' Only the active figure is checked against FIG_CURVE here; the other selected figures are
        ' screened later by CanDivGuideUpDown or CanDivGuideLeftRight.
        If MfActive.FigType > FigTypeConstants.FIG_CURVE Then
            Exit Sub
        End If
        '種類による分岐
        Select Case Index
            ' Index 0 cuts at pubGuideY. An Index other than 0 or 1 matches neither case and the
            ' method returns without changes.
            Case 0 '水平ガイド線の上下でオブジェクトを分割します。
                ' GuideXFlag is 1 only while the dialog is open: the redraw before the dialog runs
                ' with it set, and it is cleared as soon as the dialog returns.
                GuideXFlag = 1
                Redraw(False)
                ' The dialog offers three actions with results 0 to 2, plus a fourth Cancel entry.
                rc = ChooseBoxEx2(nDivGuideChoice, Nothing, "水平ガイド線の上下でオブジェクトを分離します。", _
                                {"分離して上下別に接続(&C)|オブジェクトを分離して、上下でそれぞれ接続します。", _
                                "分離して上下別にグループ化(&G)|オブジェクトを分離して、上下でそれぞれグループ化します。", _
                                "分離のみ(&S)|オブジェクトの分離だけを行います。", "キャンセル#"})
                GuideXFlag = 0
                ' Any result outside 0 to 2, including Cancel, ends the command after a redraw
                ' that reflects the cleared flag; no undo point is recorded and no figure is
                ' touched.
                If rc < 0 Or rc > 2 Then
                    Redraw(False)
                    Exit Sub
                End If
                ' The figures are collected first and edited afterwards, so the page collection is
                ' not changed while it is being enumerated.
                MfList = New MfPageObj
                For Each Mf In MfCollection(MfPage)
                    If Mf.Selected Then
                        ' Only top-level figures (no MfParent) that report they can be cut up and
                        ' down are taken; members of a group are left alone.
                        If Mf.MfParent Is Nothing AndAlso Mf.CanDivGuideUpDown Then
                            MfList.Add(Mf)
                        End If
                    End If
                Next Mf
                ' If nothing qualifies, the command stops before SetUndo, so an empty command
                ' leaves no undo entry.
                If MfList.Count = 0 Then
                    Redraw(False)
                    Exit Sub
                End If
                ' One undo point is taken before any edit, so the whole split, over every figure
                ' in MfList, is reverted as one step.
                SetUndo()
                Select Case rc
                    ' Connect mode keeps each half as one figure: the original and a copy are each
                    ' trimmed to one side of the guide.
                    Case 0
                        For Each MfTmp In MfList
                            ' The copy comes from CopyGroup and is placed after the original by
                            ' AddGroupAfter before either is trimmed, so both start from the same
                            ' points.
                            MfTmp2 = New MfMake
                            MfTmp.CopyGroup(MfTmp2)
                            AddGroupAfter(MfTmp2, MfTmp)
                            '上のオブジェクト
                            MfTmp.BottomTrimPoints(pubGuideY, 0, pubGuideX, 0)
                            'もし可能なら、オープン曲線をクローズします。
                            MfTmp.CloseIfNecessary()
                            '下のオブジェクト
                            MfTmp2.TopTrimPoints(pubGuideY, 0, pubGuideX, 0)
                            'もし可能なら、オープン曲線をクローズします。
                            MfTmp2.CloseIfNecessary()
                        Next

                    Case 1 'グループオブジェクトを作りながら分離
                        For Each MfTmp In MfList
                            With MfTmp
                                ' Polylines are cut here point by point; every run of consecutive
                                ' points on one side becomes its own piece, ended at the guide by
                                ' an interpolated point.
                                If .FigType = FigTypeConstants.FIG_LINE Then
                                    ' The group for the pieces with Y at or under pubGuideY takes
                                    ' the original's style and is inserted ahead of the original,
                                    ' so it keeps the original's place once the original is
                                    ' removed.
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    i = 0
                                    Do
                                        ' A new piece starts at each point on the smaller-Y side
                                        ' of the guide, or on it. Point i-1 is then always
                                        ' strictly greater than pubGuideY, because it either
                                        ' failed this test or was the point that ended the
                                        ' previous run.
                                        If .DataY(i) <= pubGuideY Then
                                            MfTmp3 = New MfMake
                                            CopyStyle(MfTmp3, MfTmp)
                                            MfTmp3.FigType = .FigType
                                            If i > 0 Then
                                                ' This is where the edge from point i-1 to point i
                                                ' meets y = pubGuideY. Example: (10,20) to (20,0)
                                                ' with guide 10 gives x = 10 +
                                                ' (10-20)/(0-20)*(20-10) = 15, so the piece starts
                                                ' at (15,10). The two Y values are on opposite
                                                ' sides, so the divisor is never zero.
                                                MfTmp3.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                            End If
                                            ' Points are copied until the data ends or a point
                                            ' crosses to the larger-Y side.
                                            While True
                                                MfTmp3.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                If .DataY(i) > pubGuideY Then
                                                    ' This closes the piece at the crossing. Example:
                                                    ' (0,0) to (10,20) with guide 10 gives x = 0 +
                                                    ' (10-0)/(20-0)*10 = 5, so the piece ends at (5,10).
                                                    MfTmp3.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                                    Exit While
                                                End If
                                            End While
                                            AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                        End If
                                        ' After a crossing, i points at the first point past the
                                        ' guide. This increment skips that point, and that is
                                        ' harmless because it cannot start a piece on this side.
                                        ' Example: points (0,0),(10,20),(20,0) with guide 10 give
                                        ' the pieces [(0,0),(5,10)] and [(15,10),(20,0)].
                                        i += 1
                                    Loop While i < .DataCount
                                    ' The group's bounds are the original's X range and the Y
                                    ' range from MinY up to the guide.
                                    MfTmp2.GroupComplete(.MinX, .MinY, .MaxX, pubGuideY)
                                    ' The new group takes the original's selection state, so a
                                    ' selected figure leaves selected groups behind.
                                    MfTmp2.Selected = .Selected
                                    'グループオブジェクトをもう一個作る
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    i = 0
                                    Do
                                        ' The test uses >= here and <= in the first pass, so a
                                        ' point lying exactly on the guide is copied into pieces
                                        ' on both sides.
                                        If .DataY(i) >= pubGuideY Then
                                            MfTmp3 = New MfMake
                                            CopyStyle(MfTmp3, MfTmp)
                                            MfTmp3.FigType = .FigType
                                            If i > 0 Then
                                                MfTmp3.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                            End If
                                            While True
                                                MfTmp3.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                ' Here the run ends at the first point back on the
                                                ' smaller-Y side, and the closing point is
                                                ' interpolated the same way.
                                                If .DataY(i) < pubGuideY Then
                                                    MfTmp3.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                                    Exit While
                                                End If
                                            End While
                                            AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                        End If
                                        i += 1
                                    Loop While i < .DataCount
                                    ' The bounds run from the guide to MaxY, mirroring the first
                                    ' group.
                                    MfTmp2.GroupComplete(.MinX, pubGuideY, .MaxX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                ' An empty FundType marks a spline, which SplineUpDown cuts. It
                                ' fills MfTmp4 with the pieces from one side, and each piece is
                                ' then added to the group.
                                ElseIf .FundType = "" Then
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp4 = New MfPageObj
                                    ' Direction 1 is paired with the MinY-to-guide bounds below,
                                    ' and direction -1 with the guide-to-MaxY bounds.
                                    .SplineUpDown(pubGuideY, MfTmp4, 1)
                                    For Each MfTmp3 In MfTmp4
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    Next MfTmp3
                                    MfTmp2.GroupComplete(.MinX, .MinY, .MaxX, pubGuideY)
                                    MfTmp2.Selected = .Selected
                                    'グループオブジェクトをもう一個作る
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp4 = New MfPageObj
                                    .SplineUpDown(pubGuideY, MfTmp4, -1)
                                    For Each MfTmp3 In MfTmp4
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    Next MfTmp3
                                    MfTmp2.GroupComplete(.MinX, pubGuideY, .MaxX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                Else
                                    '曲線解像度を２倍にする
                                    For i = 1 To 100
                                        ' AddBezierPointY is called again until it returns 0, at
                                        ' most 100 times. The hard limit keeps the loop finite
                                        ' even if it never returns 0.
                                        If .AddBezierPointY(pubGuideY) = 0 Then Exit For
                                    Next i
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp3 = Nothing
                                    j = -1
                                    ' Each cubic segment spans four points that share their ends,
                                    ' so segments start at every third index. Example: with
                                    ' DataCount 10, i takes the values 0, 3 and 6.
                                    For i = 0 To .DataCount - 4 Step 3
                                        ' BezierIsLEY decides, one whole segment at a time,
                                        ' whether it belongs to the smaller-Y side; segments are
                                        ' not cut here.
                                        If .BezierIsLEY(i, pubGuideY) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            ' The start point is skipped when it equals the end
                                            ' point copied last. Example: if segments 0 and 3 both
                                            ' qualify, point 3 is added once, and the piece gets
                                            ' points 0 to 6, the 1+3n layout of a cubic chain.
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            ' A segment that fails the test hands the piece built
                                            ' so far to the group.
                                            If Not MfTmp3 Is Nothing Then
                                                AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                            End If
                                        End If
                                    Next i
                                    ' A piece still held after the last segment is handed to the
                                    ' group here.
                                    If Not MfTmp3 Is Nothing Then
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    End If
                                    MfTmp2.GroupComplete(.MinX, .MinY, .MaxX, pubGuideY)
                                    MfTmp2.Selected = .Selected
                                    'グループオブジェクトをもう一個作る
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp3 = Nothing
                                    j = -1
                                    For i = 0 To .DataCount - 4 Step 3
                                        ' BezierIsGEY selects the larger-Y segments in the same
                                        ' way. MfTmp3 and j are reset above so that the second
                                        ' walk starts a fresh piece.
                                        If .BezierIsGEY(i, pubGuideY) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    End If
                                    MfTmp2.GroupComplete(.MinX, pubGuideY, .MaxX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                End If
                            End With
                            '元のを消す
                            RemoveMfItem(MfTmp, False)
                        Next

                    ' Split-only mode makes the same pieces as group mode but adds each one alone
                    ' with AddSegment, and no group figures are created.
                    Case 2 '分離のみ
                        For Each MfTmp In MfList
                            With MfTmp
                                ' This is the same polyline walk as in group mode; each run
                                ' becomes a standalone piece on the page.
                                If .FigType = FigTypeConstants.FIG_LINE Then
                                    i = 0
                                    Do
                                        If .DataY(i) <= pubGuideY Then
                                            MfTmp2 = New MfMake
                                            CopyStyle(MfTmp2, MfTmp)
                                            MfTmp2.FigType = .FigType
                                            ' Each piece takes both FigType and FundType from the
                                            ' original.
                                            MfTmp2.FundType = .FundType
                                            If i > 0 Then
                                                MfTmp2.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                            End If
                                            While True
                                                MfTmp2.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                If .DataY(i) > pubGuideY Then
                                                    MfTmp2.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                                    Exit While
                                                End If
                                            End While
                                            AddSegment(MfTmp2, MfTmp)
                                        End If
                                        i += 1
                                    Loop While i < .DataCount
                                    ' The larger-Y pass starts again from index 0, so points lying
                                    ' on the guide appear in pieces on both sides.
                                    i = 0
                                    Do
                                        If .DataY(i) >= pubGuideY Then
                                            MfTmp2 = New MfMake
                                            CopyStyle(MfTmp2, MfTmp)
                                            MfTmp2.FigType = .FigType
                                            MfTmp2.FundType = .FundType
                                            If i > 0 Then
                                                MfTmp2.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                            End If
                                            While True
                                                MfTmp2.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                If .DataY(i) < pubGuideY Then
                                                    MfTmp2.AddData(.DataX(i - 1) + (pubGuideY - .DataY(i - 1)) / (.DataY(i) - .DataY(i - 1)) * (.DataX(i) - .DataX(i - 1)), pubGuideY)
                                                    Exit While
                                                End If
                                            End While
                                            AddSegment(MfTmp2, MfTmp)
                                        End If
                                        i += 1
                                    Loop While i < .DataCount
                                ElseIf .FundType = "" Then
                                    MfTmp4 = New MfPageObj
                                    ' Both spline directions are cut before the original is
                                    ' removed. Each direction gets a fresh MfPageObj so that the
                                    ' two sets of pieces stay apart.
                                    .SplineUpDown(pubGuideY, MfTmp4, 1)
                                    For Each MfTmp3 In MfTmp4
                                        AddSegment(MfTmp3, MfTmp)
                                    Next MfTmp3
                                    MfTmp4 = New MfPageObj
                                    .SplineUpDown(pubGuideY, MfTmp4, -1)
                                    For Each MfTmp3 In MfTmp4
                                        AddSegment(MfTmp3, MfTmp)
                                    Next MfTmp3
                                Else
                                    '曲線解像度を２倍にする
                                    For i = 1 To 100
                                        ' Extra points are added at the guide as in group mode,
                                        ' with the same limit of 100 calls.
                                        If .AddBezierPointY(pubGuideY) = 0 Then Exit For
                                    Next i
                                    MfTmp3 = Nothing
                                    j = -1
                                    ' The segment walk matches group mode, except that finished
                                    ' pieces go to AddSegment instead of into a group.
                                    For i = 0 To .DataCount - 4 Step 3
                                        If .BezierIsLEY(i, pubGuideY) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddSegment(MfTmp3, MfTmp)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddSegment(MfTmp3, MfTmp)
                                    End If
                                    '逆版
                                    MfTmp3 = Nothing
                                    ' The larger-Y walk resets j so that its first segment copies
                                    ' its start point.
                                    j = -1
                                    For i = 0 To .DataCount - 4 Step 3
                                        If .BezierIsGEY(i, pubGuideY) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddSegment(MfTmp3, MfTmp)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddSegment(MfTmp3, MfTmp)
                                    End If
                                End If
                            End With
                            ' The original is removed only after all its pieces are on the page;
                            ' the False argument is the same as in the other removals here.
                            RemoveMfItem(MfTmp, False)
                        Next
                End Select
                '終了
                bEditFlag = True
                ' The edit flag is set just above, and one redraw at the end shows every figure
                ' that was split.
                Redraw(False)

            ' Index 1 mirrors Index 0 on the vertical guide: X takes the role of Y, and
            ' interpolation gives the Y value at pubGuideX.
            Case 1 '垂直ガイド線の左右でオブジェクトを分割します。
                ' GuideYFlag is set only while this dialog is open, as GuideXFlag is in the
                ' horizontal case.
                GuideYFlag = 1
                Redraw(False)
                rc = ChooseBoxEx2(nDivGuideChoice, Nothing, "垂直ガイド線の左右でオブジェクトを分離します。", _
                                {"分離して左右別に接続((&C)|オブジェクトを分離して、左右でそれぞれ接続します。", _
                                "分離して左右別にグループ化(&G)|オブジェクトを分離して、左右でそれぞれグループ化します。", _
                                "分離のみ(&S)|オブジェクトの分離だけを行います。", "キャンセル#"})
                GuideYFlag = 0
                ' Results outside 0 to 2 end the command without an undo point or any edit.
                If rc < 0 Or rc > 2 Then
                    Redraw(False)
                    Exit Sub
                End If
                MfList = New MfPageObj
                For Each Mf In MfCollection(MfPage)
                    If Mf.Selected Then
                        ' CanDivGuideLeftRight screens the figures here, in place of the up/down
                        ' check.
                        If Mf.MfParent Is Nothing AndAlso Mf.CanDivGuideLeftRight Then
                            MfList.Add(Mf)
                        End If
                    End If
                Next Mf
                ' If nothing qualifies, the command stops before SetUndo.
                If MfList.Count = 0 Then
                    Redraw(False)
                    Exit Sub
                End If
                SetUndo()
                Select Case rc
                    Case 0
                        For Each MfTmp In MfList
                            ' The copy is placed after the original. The original is trimmed by
                            ' LeftTrimPoints and the copy by RightTrimPoints at pubGuideX.
                            MfTmp2 = New MfMake
                            MfTmp.CopyGroup(MfTmp2)
                            AddGroupAfter(MfTmp2, MfTmp)
                            '左側のオブジェクト
                            MfTmp.LeftTrimPoints(pubGuideX, 0, pubGuideY, 0)
                            'もし可能なら、オープン曲線をクローズします。
                            MfTmp.CloseIfNecessary()
                            '右側のオブジェクト
                            MfTmp2.RightTrimPoints(pubGuideX, 0, pubGuideY, 0)
                            'もし可能なら、オープン曲線をクローズします。
                            MfTmp2.CloseIfNecessary()
                        Next

                    Case 1 'グループオブジェクトを作りながら分離
                        For Each MfTmp In MfList
                            With MfTmp
                                ' The polyline walk here compares X values against the vertical
                                ' guide.
                                If .FigType = FigTypeConstants.FIG_LINE Then
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    i = 0
                                    Do
                                        ' A piece starts at any point with X at or left of
                                        ' pubGuideX. The point before it is always strictly
                                        ' greater in X, so the divisor below is never zero.
                                        If .DataX(i) <= pubGuideX Then
                                            MfTmp3 = New MfMake
                                            CopyStyle(MfTmp3, MfTmp)
                                            MfTmp3.FigType = .FigType
                                            If i > 0 Then
                                                ' This is the Y value where the edge meets x =
                                                ' pubGuideX. Example: (0,0) to (20,10) with guide 5
                                                ' gives y = 0 + (5-0)/(20-0)*(10-0) = 2.5, so the
                                                ' point is (5,2.5).
                                                MfTmp3.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                            End If
                                            While True
                                                MfTmp3.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                ' The piece is closed at the first point whose X
                                                ' passes the guide.
                                                If .DataX(i) > pubGuideX Then
                                                    MfTmp3.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                                    Exit While
                                                End If
                                            End While
                                            AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                        End If
                                        ' This skips the point that ended the run, which lies past
                                        ' the guide and cannot start a piece on this side.
                                        i += 1
                                    Loop While i < .DataCount
                                    ' The left group spans X from MinX to the guide and keeps the
                                    ' original's full Y range.
                                    MfTmp2.GroupComplete(.MinX, .MinY, pubGuideX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                    'グループオブジェクトをもう一個作る
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    i = 0
                                    Do
                                        ' The >= test puts points lying on the guide into pieces
                                        ' on both sides.
                                        If .DataX(i) >= pubGuideX Then
                                            MfTmp3 = New MfMake
                                            CopyStyle(MfTmp3, MfTmp)
                                            MfTmp3.FigType = .FigType
                                            If i > 0 Then
                                                MfTmp3.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                            End If
                                            While True
                                                MfTmp3.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                If .DataX(i) < pubGuideX Then
                                                    MfTmp3.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                                    Exit While
                                                End If
                                            End While
                                            AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                        End If
                                        i += 1
                                    Loop While i < .DataCount
                                    ' The right group spans X from the guide to MaxX.
                                    MfTmp2.GroupComplete(pubGuideX, .MinY, .MaxX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                ' Splines are cut by SplineLeftRight: direction 1 gives the left
                                ' pieces and -1 the right pieces, matching the bounds used with
                                ' them.
                                ElseIf .FundType = "" Then
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp4 = New MfPageObj
                                    .SplineLeftRight(pubGuideX, MfTmp4, 1)
                                    For Each MfTmp3 In MfTmp4
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    Next MfTmp3
                                    MfTmp2.GroupComplete(.MinX, .MinY, pubGuideX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                    'グループオブジェクトをもう一個作る
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp4 = New MfPageObj
                                    .SplineLeftRight(pubGuideX, MfTmp4, -1)
                                    For Each MfTmp3 In MfTmp4
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    Next MfTmp3
                                    MfTmp2.GroupComplete(pubGuideX, .MinY, .MaxX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                Else
                                    '曲線解像度を２倍にする
                                    For i = 1 To 100
                                        ' AddBezierPointX adds points at pubGuideX until it
                                        ' returns 0, with the same limit of 100 calls.
                                        If .AddBezierPointX(pubGuideX) = 0 Then Exit For
                                    Next i
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp3 = Nothing
                                    j = -1
                                    ' Cubic segments are read four points at a time, stepping by
                                    ' 3. Example: with DataCount 7, only i = 0 and i = 3 are
                                    ' tested.
                                    For i = 0 To .DataCount - 4 Step 3
                                        ' BezierIsLEX decides, for a whole segment, whether it
                                        ' lies on the left side.
                                        If .BezierIsLEX(i, pubGuideX) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            ' j prevents the shared end point of back-to-back
                                            ' qualifying segments from being copied twice.
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    End If
                                    ' The left group's bounds are set once all its pieces have
                                    ' been added.
                                    MfTmp2.GroupComplete(.MinX, .MinY, pubGuideX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                    'グループオブジェクトをもう一個作る
                                    MfTmp2 = New MfMake
                                    CopyStyle(MfTmp2, MfTmp)
                                    MfTmp2.FigType = FigTypeConstants.FIG_GROUP
                                    AddMfItemBefore(MfTmp2, MfTmp)
                                    MfTmp3 = Nothing
                                    j = -1
                                    For i = 0 To .DataCount - 4 Step 3
                                        ' BezierIsGEX collects the right-side segments, starting
                                        ' again from fresh values of MfTmp3 and j.
                                        If .BezierIsGEX(i, pubGuideX) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddGroupSegment(MfTmp3, MfTmp, MfTmp2)
                                    End If
                                    ' The right group spans from the guide to MaxX.
                                    MfTmp2.GroupComplete(pubGuideX, .MinY, .MaxX, .MaxY)
                                    MfTmp2.Selected = .Selected
                                End If
                            End With
                            '元のを消す
                            RemoveMfItem(MfTmp, False)
                        Next

                    ' Split only: the same cuts as the vertical group mode, with each piece placed
                    ' on its own by AddSegment.
                    Case 2 '分離のみ
                        For Each MfTmp In MfList
                            With MfTmp
                                If .FigType = FigTypeConstants.FIG_LINE Then
                                    i = 0
                                    Do
                                        ' Left pass: each run of points at or left of the guide
                                        ' becomes its own piece, ended by interpolated points on
                                        ' the guide.
                                        If .DataX(i) <= pubGuideX Then
                                            MfTmp2 = New MfMake
                                            CopyStyle(MfTmp2, MfTmp)
                                            MfTmp2.FigType = .FigType
                                            ' The interpolated entry point lies on pubGuideX, and
                                            ' its Y is taken from the crossing edge.
                                            If i > 0 Then
                                                MfTmp2.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                            End If
                                            While True
                                                MfTmp2.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                If .DataX(i) > pubGuideX Then
                                                    MfTmp2.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                                    Exit While
                                                End If
                                            End While
                                            AddSegment(MfTmp2, MfTmp)
                                        End If
                                        i += 1
                                    Loop While i < .DataCount
                                    i = 0
                                    Do
                                        ' Right pass: points lying on the guide are used here as
                                        ' well as in the left pass.
                                        If .DataX(i) >= pubGuideX Then
                                            MfTmp2 = New MfMake
                                            CopyStyle(MfTmp2, MfTmp)
                                            MfTmp2.FigType = .FigType
                                            If i > 0 Then
                                                MfTmp2.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                            End If
                                            While True
                                                MfTmp2.AddData(.DataX(i), .DataY(i))
                                                i += 1
                                                If i >= .DataCount Then
                                                    Exit While
                                                End If
                                                If .DataX(i) < pubGuideX Then
                                                    MfTmp2.AddData(pubGuideX, .DataY(i - 1) + (pubGuideX - .DataX(i - 1)) / (.DataX(i) - .DataX(i - 1)) * (.DataY(i) - .DataY(i - 1)))
                                                    Exit While
                                                End If
                                            End While
                                            AddSegment(MfTmp2, MfTmp)
                                        End If
                                        i += 1
                                    Loop While i < .DataCount
                                ElseIf .FundType = "" Then
                                    MfTmp4 = New MfPageObj
                                    ' Both spline directions are cut into their own MfPageObj
                                    ' lists and added as standalone pieces.
                                    .SplineLeftRight(pubGuideX, MfTmp4, 1)
                                    For Each MfTmp3 In MfTmp4
                                        AddSegment(MfTmp3, MfTmp)
                                    Next MfTmp3
                                    MfTmp4 = New MfPageObj
                                    .SplineLeftRight(pubGuideX, MfTmp4, -1)
                                    For Each MfTmp3 In MfTmp4
                                        AddSegment(MfTmp3, MfTmp)
                                    Next MfTmp3
                                Else
                                    '曲線解像度を２倍にする
                                    For i = 1 To 100
                                        ' Extra points are added at pubGuideX, with at most 100
                                        ' calls, before whole segments are sorted by side.
                                        If .AddBezierPointX(pubGuideX) = 0 Then Exit For
                                    Next i
                                    MfTmp3 = Nothing
                                    j = -1
                                    ' Consecutive left-side segments are joined into one Bezier
                                    ' piece; j keeps their shared end points from being copied
                                    ' twice.
                                    For i = 0 To .DataCount - 4 Step 3
                                        If .BezierIsLEX(i, pubGuideX) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddSegment(MfTmp3, MfTmp)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddSegment(MfTmp3, MfTmp)
                                    End If
                                    '逆版
                                    MfTmp3 = Nothing
                                    ' The right-side walk starts with j reset so that its first
                                    ' segment copies its start point.
                                    j = -1
                                    For i = 0 To .DataCount - 4 Step 3
                                        If .BezierIsGEX(i, pubGuideX) Then
                                            If MfTmp3 Is Nothing Then
                                                MfTmp3 = New MfMake
                                                CopyStyle(MfTmp3, MfTmp)
                                                MfTmp3.FigType = FigTypeConstants.FIG_CURVE
                                                MfTmp3.FundType = "bezier"
                                            End If
                                            If i <> j Then MfTmp3.AddData(.DataX(i), .DataY(i))
                                            MfTmp3.AddData(.DataX(i + 1), .DataY(i + 1))
                                            MfTmp3.AddData(.DataX(i + 2), .DataY(i + 2))
                                            MfTmp3.AddData(.DataX(i + 3), .DataY(i + 3))
                                            j = i + 3
                                        Else
                                            If Not MfTmp3 Is Nothing Then
                                                AddSegment(MfTmp3, MfTmp)
                                            End If
                                        End If
                                    Next i
                                    If Not MfTmp3 Is Nothing Then
                                        AddSegment(MfTmp3, MfTmp)
                                    End If
                                End If
                            End With
                            ' The original figure is removed once both sides' pieces are on the
                            ' page.
                            RemoveMfItem(MfTmp, False)
                        Next
                End Select
                '終了
                bEditFlag = True
                ' The vertical case ends the same way: the edit flag is set and one redraw
                ' follows.
                Redraw(False)
        End Select
    End Sub

End Class
