' Menu handlers on the main form that edit line objects. They can merge selected lines into one,
' either in collection order or by repeatedly joining the nearest free endpoint within a gap
' limit. They can also draw a line through the centres of selected objects, respace X coordinates,
' drop vertices, pick a line group inside an axis, and run mean/SD processing across similar line
' groups. Smoothing and resampling are passed to frmSmoothing. Each Click handler brackets its
' work with StartMenuF2 and EndMenu and swallows errors so EndMenu still runs. Each editing path
' calls SetUndo before it changes the page, and ends with Redraw. Static locals and the two fields
' below keep the user's last inputs and answers between calls.
Imports System.Math
Imports MetafileComposer.modMain

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '== 変更フラグ

    '== 図形要素テンプレート

    Private bNoConfirm_MeanSD As Boolean
    ''' <summary>
    ''' The last answer to the batch question, reused whenever bNoConfirm_MeanSD is set.
    ''' </summary>
    Private nResult_MeanSD As MsgBoxResult


    ''' <summary>
    ''' Chooses one of three paths. A single selected line group has its children merged into one
    ''' child. Fewer than two selected lines only shows help. Otherwise the connect dialog decides
    ''' between appending every line in collection order and a greedy nearest-endpoint join limited
    ''' by a maximum gap.
    ''' </summary>
    Private Sub DoMenuConnectLine()
        ' Static, so the last accepted gap is offered again next time; it starts empty, so the
        ' first call shows "5".
        Static sMaxGap As String '直線接続の最大間隔
        Dim mf As MfMake, mfComp As MfMake, mfLine As MfMake, mfLine2 As MfMake
        Dim mfLS As New MfPageObj
        Dim nCount As Integer
        Dim nSelect As Integer
        Dim i As Integer, j As Integer
        Dim sLimit As String
        Dim nType As Long
        Dim bBackToFront As Boolean
        Dim bSwap As Boolean
        Dim bOneLine As Boolean
        Dim bSameWidth As Boolean
        Dim r As Double
        Dim ret As Boolean
        Dim nMin As Double, nPos As Integer
        Dim nLimit As Double

        ' nCount counts every selected top-level object, whatever its type, while mfLS gathers
        ' only the lines among them. mfLine is left holding the last selected object, which the
        ' single-group check below relies on.
        For Each mf In MfCollection(MfPage)
            If mf.Selected And mf.NoParent Then
                nCount += 1
                mfLine = mf
                If mf.FigType = FigTypeConstants.FIG_LINE Then
                    mfLS.Add(mf, mf.Key, Nothing, Nothing)
                End If
            End If
        Next mf

        ' nCount includes non-line objects, so this branch is taken when the group is the only
        ' selected object even though mfLS is empty.
        If nCount = 1 AndAlso mfLine.IsGroupLine Then
            If mfLine.ChildrenCount = 1 Then
                GMsgBox("グループ内の直線オブジェクトは1つしかありません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            If GMsgBox("グループ内の直線オブジェクトを接続して1つにまとめます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
                SetUndo(Nothing)
                mfComp = New MfMake
                ' mfComp starts as a copy of the first child so it inherits that child's
                ' attributes. ClearData then empties its points so they can be refilled from every
                ' child. A single sub-child of the first child is copied into mfLine2 so it can be
                ' reattached under the merged line.
                mfLine.Children(1).CopyObject(mfComp, False, False)
                If mfLine.Children(1).ChildrenCount = 1 Then
                    mfLine2 = New MfMake
                    mfLine.Children(1).Children(1).CopyObject(mfLine2, False, False)
                End If
                mfComp.ClearData()
                ' Points are concatenated child by child in collection order with no gap test, so
                ' a point shared at a joint appears twice.
                For Each mf In mfLine.Children
                    For i = 0 To mf.DataCount - 1
                        mfComp.AddData(mf(i), mf.DataY(i))
                    Next i
                Next mf
                mfComp.CalcPoints(False)
                ' The old children are deleted before the merged line is inserted after the group.
                ' The merged line is then linked to the group from both sides: MfParent and
                ' Children.
                mfLine.DeleteChildren(False)
                AddMfItemAfter(mfComp, mfLine)
                If mfLine2 IsNot Nothing Then
                    AddMfItemAfter(mfLine2, mfComp)
                    mfLine2.MfParent = mfComp
                    mfComp.Children.Add(mfLine2, Nothing, Nothing, Nothing)
                End If
                mfComp.MfParent = mfLine
                mfLine.Children.Add(mfComp, Nothing, Nothing, Nothing)
                '変更フラグを設定
                bEditFlag = True
                Redraw(False)
            Else
                Exit Sub
            End If

        ElseIf mfLS.Count < 2 Then
            frmMsgBox.SetHtmlHelp("lineconnect")
            GMsgBox("このコマンドは2つ以上の直線オブジェクトを接続して1つの直線オブジェクトを作成します。<BR>" _
                             & "2つ以上の直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
        Else
            ' First-time default for the gap field.
            If Len(sMaxGap) = 0 Then sMaxGap = "5"
            CenterAlign(frmLineConnect, DLG_VERTPOS.DVP_Center)
            With frmLineConnect
                .txtLimit.Text = sMaxGap
                ' If the dialog is cancelled, sLimit stays empty and bBackToFront stays False. The
                ' join below is then skipped by the empty-limit test, and nothing changes.
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    sLimit = Narrow(.txtLimit.Text)
                    nType = .cmbConnect.SelectedIndex
                    bSwap = .chkSwap.Checked
                    bOneLine = .chkOneLine.Checked
                    bSameWidth = .chkSameWidth.Checked
                    bBackToFront = .optBackToFront.Checked
                End If
            End With

            ' Back-to-front mode ignores the gap, swap, one-line and same-width options. It
            ' appends every line's points in mfLS order, which follows MfCollection order. Style
            ' and any line-marker group come from the first line only, because mfLine2 is created
            ' once.
            If bBackToFront Then
                '背面順に接続
                SetUndo(Nothing)
                Me.Cursor = Windows.Forms.Cursors.WaitCursor
                For Each mfLine In mfLS
                    If mfLine2 Is Nothing Then
                        mfLine2 = New MfMake
                        CopyStyle(mfLine2, mfLine)
                        If mfLine.ChildrenCount > 0 Then
                            If mfLine.Children(1).IsLineMarker Then
                                mfComp = New MfMake
                                mfLine.Children(1).CopyGroup(mfComp)
                                Family(mfLine2, mfComp)
                                mfComp.IsLineMarker = True
                            End If
                        End If
                    End If
                    With mfLine2
                        For i = 0 To mfLine.DataCount - 1
                            .AddData(mfLine(i), mfLine.DataY(i))
                        Next i
                    End With
                    ' Each source is removed as soon as its points have been copied, so only the
                    ' combined line remains.
                    RemoveMfItem(mfLine, True)
                Next mfLine

                ' The combined line is given the line type, its points are recalculated, and it is
                ' added and made active.
                mfLine2.FigType = FigTypeConstants.FIG_LINE
                mfLine2.CalcPoints(False)
                AddGroup(mfLine2)
                SetMfActive(mfLine2, False)
                '変更フラグを設定
                bEditFlag = True
                Redraw(False)
                Me.Cursor = Windows.Forms.Cursors.Default
                Exit Sub
            End If

            ' An empty limit means the dialog was cancelled.
            If Len(sLimit) = 0 Then Exit Sub

            Application.DoEvents()
            Me.Cursor = Windows.Forms.Cursors.WaitCursor

            '直線接続の最大間隔
            sMaxGap = sLimit
            ' Squared distances are compared, so no square root is needed. A gap of 5 gives 25. An
            ' endpoint offset by (3,4) gives r = 25, which is not < 25, so a gap exactly at the
            ' limit is not joined.
            nLimit = Val(sMaxGap) * Val(sMaxGap)

            ClearOperation()
            SetUndo(Nothing)

            ' Each line not yet consumed (Operated False) seeds a new chain, mfLine2. The chain
            ' takes the seed's style, any line-marker child and all its points, then grows inside
            ' the Do loop.
            For Each mfLine In mfLS
                With mfLine
                    If Not .Operated Then

                        mfLine2 = New MfMake
                        CopyStyle(mfLine2, mfLine)
                        If mfLine.ChildrenCount > 0 Then
                            If mfLine.Children(1).IsLineMarker Then
                                mfComp = New MfMake
                                mfLine.Children(1).CopyGroup(mfComp)
                                Family(mfLine2, mfComp)
                                mfComp.IsLineMarker = True
                            End If
                        End If
                        ' nCount now holds the seed's point count. After the loop, a larger count
                        ' shows that at least one line was joined.
                        nCount = .DataCount
                        For i = 0 To nCount - 1
                            mfLine2.AddData(.DataX(i), .DataY(i))
                        Next i
                        .Operated = True

                        '接続されるべき直線を探す
                        Do
                            nSelect = 0
                            nMin = nLimit
                            For Each mf In mfLS
                                With mf
                                    If Not .Operated Then
                                        '同じ線幅と線色の線を接続するオプション
                                        If bSameWidth Then
                                            ret = (.LineWidth = mfLine2.LineWidth And .LineColor = mfLine2.LineColor)
                                        Else
                                            ret = True
                                        End If
                                        If ret Then
                                            '先頭－先頭
                                            r = (.StartX - mfLine2.TermX) ^ 2 + (.StartY - mfLine2.TermY) ^ 2
                                            ' One-line option: each candidate vertex is tested
                                            ' against the chain's last segment, the end point and
                                            ' index DataCount-2. If the Angle of the two vectors
                                            ' from the vertex exceeds 0.001 in magnitude, r is set
                                            ' to nLimit so this pairing cannot win. mfLine2(nPos)
                                            ' is used as the point's X, paired with DataY(nPos).
                                            If bOneLine Then
                                                nPos = mfLine2.DataCount - 2
                                                For j = 0 To .DataCount - 1
                                                    If Abs(Angle(mfLine2.TermX - .DataX(j), mfLine2.TermY - .DataY(j), mfLine2(nPos) - .DataX(j), mfLine2.DataY(nPos) - .DataY(j))) > 0.001 Then
                                                        r = nLimit
                                                        Exit For
                                                    End If
                                                Next j
                                            End If
                                            ' The comparison is strict, so on equal distances the
                                            ' pairing found first is kept.
                                            If r < nMin Then
                                                nMin = r
                                                mfComp = mf
                                                nSelect = 1
                                            End If

                                            '末尾－末尾
                                            r = (.TermX - mfLine2.StartX) ^ 2 + (.TermY - mfLine2.StartY) ^ 2
                                            If bOneLine Then
                                                For j = 0 To .DataCount - 1
                                                    If Abs(Angle(mfLine2.StartX - .DataX(j), mfLine2.StartY - .DataY(j), mfLine2(1) - .DataX(j), mfLine2.DataY(1) - .DataY(j))) > 0.001 Then
                                                        r = nLimit
                                                        Exit For
                                                    End If
                                                Next j
                                            End If
                                            If r < nMin Then
                                                nMin = r
                                                mfComp = mf
                                                nSelect = 2
                                            End If

                                            ' Swap allows reversed candidates. Pairing 3 compares
                                            ' the candidate end with the chain end and appends the
                                            ' candidate reversed. Pairing 4 compares the candidate
                                            ' start with the chain start and prepends it reversed.
                                            If bSwap Then
                                                '末尾－先頭
                                                r = (.TermX - mfLine2.TermX) ^ 2 + (.TermY - mfLine2.TermY) ^ 2
                                                If bOneLine Then
                                                    nPos = mfLine2.DataCount - 2
                                                    For j = 0 To .DataCount - 1
                                                        If Abs(Angle(mfLine2.TermX - .DataX(j), mfLine2.TermY - .DataY(j), mfLine2(nPos) - .DataX(j), mfLine2.DataY(nPos) - .DataY(j))) > 0.001 Then
                                                            r = nLimit
                                                            Exit For
                                                        End If
                                                    Next j
                                                End If
                                                If r < nMin Then
                                                    nMin = r
                                                    mfComp = mf
                                                    nSelect = 3
                                                End If

                                                '先頭－末尾
                                                r = (.StartX - mfLine2.StartX) ^ 2 + (.StartY - mfLine2.StartY) ^ 2
                                                If bOneLine Then
                                                    For j = 0 To .DataCount - 1
                                                        If Abs(Angle(mfLine2.StartX - .DataX(j), mfLine2.StartY - .DataY(j), mfLine2(1) - .DataX(j), mfLine2.DataY(1) - .DataY(j))) > 0.001 Then
                                                            r = nLimit
                                                            Exit For
                                                        End If
                                                    Next j
                                                End If
                                                If r < nMin Then
                                                    nMin = r
                                                    mfComp = mf
                                                    nSelect = 4
                                                End If
                                            End If
                                        End If
                                    End If
                                End With
                            Next mf

                            ' With connection type 0, the candidate's point at the joint is
                            ' dropped. Chain end (10,0) with candidate (10.5,0),(20,0) appends
                            ' only (20,0). Any other type keeps both points and so keeps the short
                            ' gap segment.
                            Select Case nSelect
                                Case 1
                                    With mfComp
                                        If nType = 0 Then
                                            For i = 1 To .DataCount - 1
                                                mfLine2.AddData(.DataX(i), .DataY(i))
                                            Next i
                                        Else
                                            For i = 0 To .DataCount - 1
                                                mfLine2.AddData(.DataX(i), .DataY(i))
                                            Next i
                                        End If
                                        .Operated = True
                                    End With

                                Case 2
                                    With mfComp
                                        If nType = 0 Then
                                            ' Type 0 moves the chain's first point onto the
                                            ' candidate's end, then inserts the candidate's other
                                            ' points at index 0. Counting down while inserting at
                                            ' 0 keeps the candidate's own order in front.
                                            mfLine2.StartX = .TermX
                                            mfLine2.StartY = .TermY
                                            For i = .DataCount - 2 To 0 Step -1
                                                mfLine2.InsertData(0, .DataX(i), .DataY(i))
                                            Next i
                                        Else
                                            For i = .DataCount - 1 To 0 Step -1
                                                mfLine2.InsertData(0, .DataX(i), .DataY(i))
                                            Next i
                                        End If
                                        .Operated = True
                                    End With

                                Case 3
                                    With mfComp
                                        If nType = 0 Then
                                            ' The candidate runs backwards so that its end, which
                                            ' meets the chain end, is dropped under type 0.
                                            For i = .DataCount - 2 To 0 Step -1
                                                mfLine2.AddData(.DataX(i), .DataY(i))
                                            Next i
                                        Else
                                            For i = .DataCount - 1 To 0 Step -1
                                                mfLine2.AddData(.DataX(i), .DataY(i))
                                            Next i
                                        End If
                                        .Operated = True
                                    End With

                                Case 4

                                    With mfComp
                                        If nType = 0 Then
                                            ' The chain start moves onto the candidate start. The
                                            ' candidate's remaining points are each inserted at
                                            ' index 0, so they land reversed in front of the
                                            ' chain.
                                            mfLine2.StartX = .StartX
                                            mfLine2.StartY = .StartY
                                            For i = 1 To .DataCount - 1
                                                mfLine2.InsertData(0, .DataX(i), .DataY(i))
                                            Next i
                                        Else
                                            For i = 0 To .DataCount - 1
                                                mfLine2.InsertData(0, .DataX(i), .DataY(i))
                                            Next i
                                        End If
                                        .Operated = True
                                    End With

                                Case Else
                                    ' Nothing within the limit is left, so this chain is finished.
                                    Exit Do
                            End Select
                        Loop
                        mfLine2.FigType = FigTypeConstants.FIG_LINE
                        mfLine2.CalcPoints(False)
                        mfLine2.Selected = True
                        ' A chain that grew replaces its sources as a new object. A seed that
                        ' joined nothing is taken out of mfLS so the deletion loop leaves it
                        ' alone, and it becomes the object made active.
                        If mfLine2.DataCount > nCount Then
                            '接続した直線を近似的な直線にする
                            If bOneLine Then
                                ' DoMenuSlim's prompt states that 0 keeps the shape exactly, so
                                ' this pass removes only redundant vertices of the merged line.
                                mfLine2.Slim(0)
                            End If
                            AddGroup(mfLine2)
                        Else
                            mfLS.Remove(mfLine.Key)
                            mfLine2 = mfLine
                        End If
                    End If
                End With
            Next mfLine

            '接続に使った元の直線を削除
            For Each mfLine In mfLS
                ' Every line still in mfLS was consumed into some chain.
                RemoveMfItem(mfLine, False)
            Next mfLine

            ' The object made active is the result of the last seed processed.
            SetMfActive(mfLine2, False)
            '変更フラグを設定
            bEditFlag = True
            Redraw(False)
            Me.Cursor = Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next ensures EndMenu runs even if DoMenuMakeLine fails.
    ''' </summary>
    Private Sub MenuConnectCenters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuConnectCenters.Click
        StartMenuF2(sender, "直線オブジェクトの作成")
        On Error Resume Next
        DoMenuMakeLine()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Builds one new line whose vertices are the centres of the selected top-level objects, in
    ''' MfCollection order, using the template's style.
    ''' </summary>
    Private Sub DoMenuMakeLine()
        Dim mfRef As MfMake, i As Integer
        Dim mfLine As MfMake


        ' Counting stops at two, because that is all the precondition needs.
        For Each mfRef In MfCollection(MfPage)
            If mfRef.Selected And mfRef.NoParent Then
                i = i + 1
                If i >= 2 Then Exit For
            End If
        Next mfRef
        If i < 2 Then
            frmMsgBox.SetHtmlHelp("figconnect")
            GMsgBox("このコマンドは背面から前面に向かってオブジェクトを検索し、選択されたオブジェクトの中心を結ぶ1つの直線オブジェクトを作成します。<BR>" _
                 & "2つ以上のオブジェクトを選択してから実行してください。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            Exit Sub
        End If

        '図形要素
        mfLine = New MfMake
        mfLine.FigType = FigTypeConstants.FIG_LINE
        '図形の共通属性
        CopyStyle(mfLine, MfTemplate)
        ' An invisible template line style is replaced by solid so the new line can be seen.
        If mfLine.LineStyle = LineStyleConstants.Invisible Then
            mfLine.LineStyle = LineStyleConstants.Solid
        End If

        '図形要素データ
        For Each mfRef In MfCollection(MfPage)
            ' The sources are deselected as they are read, so the new line ends up as the only
            ' selection once it is made active.
            If mfRef.Selected And mfRef.NoParent Then
                mfLine.AddData(mfRef.CenterX, mfRef.CenterY)
                mfRef.Selected = False
            End If
        Next mfRef

        If mfLine.DataCount > 0 Then
            '元に戻す用の情報を保存
            SetUndo(Nothing)

            'データポイント事項更新
            mfLine.CalcPoints(False)
            AddMfItem(mfLine)
            SetMfActive(mfLine, False)
            Redraw(False)
        End If
    End Sub

    ''' <summary>
    ''' Any exception from DoSmoothing is discarded so EndMenu still runs.
    ''' </summary>
    Private Sub MenuSmoothing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSmoothing.Click
        StartMenuF2(sender, "")
        Try
            frmSmoothing.DoSmoothing()
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' When the active object is an axis group, it looks for top-level objects whose position and
    ''' size match the axis bounds. If exactly one matching line group exists and it has a single
    ''' child, that group becomes active. A matching line group with several children cancels the
    ''' switch.
    ''' </summary>
    Public Sub AutoSelectFromAxis()

        If MfActive Is Nothing Then Exit Sub

        With MfActive
            If .FigType = FigTypeConstants.FIG_GROUP AndAlso .FundType = "axis" Then
                ' The axis bounds are captured before the loop so every PosSizeMatch test uses the
                ' same rectangle.
                Dim x1 As Single = .MinX
                Dim y1 As Single = .MinY
                Dim x2 As Single = .MaxX
                Dim y2 As Single = .MaxY
                Dim bErr As Boolean
                Dim mfTargets As MfPageObj
                Dim mf As MfMake

                mfTargets = New MfPageObj
                For Each mf In MfCollection(MfPage)
                    ' Matches that are not line groups are ignored rather than counted.
                    If mf.NoParent AndAlso mf.PosSizeMatch(x1, y1, x2, y2, False) Then
                        If mf.IsGroupLine Then
                            If mf.ChildrenCount = 1 Then
                                mfTargets.Add(mf, Nothing, Nothing, Nothing)
                            Else
                                bErr = True
                                Exit For
                            End If
                        End If
                    End If
                Next mf

                ' Both conditions must hold: one single-line match and no multi-child match.
                If mfTargets.Count = 1 And Not bErr Then
                    MfActive.Selected = False
                    SetMfActive(mfTargets(1), False)
                    Redraw(False)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Exceptions from DoResampling are discarded so EndMenu still runs.
    ''' </summary>
    Private Sub MenuResampling_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuResampling.Click
        StartMenuF2(sender, "")
        Try
            frmSmoothing.DoResampling()
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets EndMenu run even if DoMenuIsoXAxis fails.
    ''' </summary>
    Private Sub MenuEqualAxisX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEqualAxisX.Click
        StartMenuF2(sender, "")
        On Error Resume Next
        DoMenuIsoXAxis()
        EndMenu()
    End Sub


    ''' <summary>
    ''' Respaces the X coordinates of the selected lines. It requires every selected line to have X
    ''' that is monotonic.
    ''' </summary>
    Private Sub DoMenuIsoXAxis()
        ' Static, so the last valid point count is offered again. Any stored value that evaluates
        ' below 2, including the empty first value, is reset to 200.
        Static sIsoPoints As String 'X軸等分点数
        Dim mf As MfMake
        Dim bFlag As Boolean, bFlag2 As Boolean

        ' bFlag records that at least one selected line exists. bFlag2 records that at least one
        ' is not monotonic in X, which rejects the whole command.
        For Each mf In MfCollection(MfPage)
            If mf.Selected And mf.NoParent Then
                If mf.FigType = FigTypeConstants.FIG_LINE Then
                    bFlag = True
                    If Not mf.IsMonotonousX Then
                        bFlag2 = True
                    End If
                End If
            End If
        Next mf
        If Not bFlag Then
            GMsgBox("このコマンドはX軸を等分します。<BR>直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        If bFlag2 Then
            GMsgBox("このコマンドはX座標が単調増加または単調減少の直線オブジェクトにしか適用できません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        Dim sel As Integer
        ' ChooseBox returns the index of the chosen option. 0 respaces in place with IsoIntervalX,
        ' 1 asks for a point count and resamples with IsoIntervalX2, and 2 (cancel) matches no
        ' Case, so nothing changes.
        sel = ChooseBox(Nothing, "等間隔でサンプリングされた時系列データのX座標の精度を回復する*|X座標の最小値と最大値の間をデータ点数で等分した点を新しいX座標とします。", "直線の形状を変えずに点数を指定してX座標を等分する|現在の直線データを元に指定した点数でX軸を再サンプリングします。", "キャンセル#")

        Select Case sel
            Case 0
                Me.UseWaitCursor = True
                SetUndo(Nothing)
                For Each mf In MfCollection(MfPage)
                    If mf.Selected And mf.NoParent Then
                        If mf.FigType = FigTypeConstants.FIG_LINE Then
                            mf.IsoIntervalX()
                        End If
                    End If
                Next mf
                Redraw(False)
                Me.UseWaitCursor = False

            Case 1
                Me.UseWaitCursor = True
                If Eval(sIsoPoints).Real < 2 Then sIsoPoints = "200"
                Dim s As String = Narrow(GInputBox(Nothing, "X座標の最小値と最大値を等分する点数を入力してください。", "", sIsoPoints, "", "", False))
                ' Counts below 2 are refused and the stored default is left unchanged.
                If Eval(s).Real < 2 Then
                    GMsgBox("分割点数は2以上でなければなりません。", MsgBoxStyle.Information, "", Nothing, 0)
                    Me.UseWaitCursor = False
                    Exit Sub
                End If
                sIsoPoints = s
                SetUndo(Nothing)
                For Each mf In MfCollection(MfPage)
                    If mf.Selected And mf.NoParent Then
                        If mf.FigType = FigTypeConstants.FIG_LINE Then
                            ' The input is evaluated again for each line and converted with CInt2.
                            ' An entry of "200" resamples each line to 200 points.
                            mf.IsoIntervalX2(CInt2(Eval(s).Real))
                        End If
                    End If
                Next mf
                Redraw(False)
                Me.UseWaitCursor = False

        End Select

    End Sub

    ''' <summary>
    ''' On Error Resume Next guarantees that EndMenu runs.
    ''' </summary>
    Private Sub MenuDecimatePoints_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDecimatePoints.Click
        StartMenuF2(sender, "")
        On Error Resume Next
        DoMenuSlim()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Reduces the vertex count of every selected top-level object that reports CanSlim. The
    ''' tolerance is a percentage change in total length, from 0 to 100. Afterwards it reports the
    ''' before and after counts.
    ''' </summary>
    Private Sub DoMenuSlim()
        ' Static, so the last accepted tolerance is offered again, starting from 0.1.
        Static sSlimLimit As String '節約限度

        Dim bErr As Boolean
        Dim mf As MfMake
        Dim mfTargets As MfPageObj
        Dim i As Integer, j As Integer
        Dim bReduced As Boolean
        Dim p As Single
        Dim s As String
        Dim sList As String

        ' The active object must be a line or a group containing lines, otherwise only help is
        ' shown. The objects processed are still chosen from the whole selection below.
        If MfActive Is Nothing Then
            bErr = True
        ElseIf Not MfActive.FigType = FigTypeConstants.FIG_LINE And Not MfActive.GroupHasLines Then
            bErr = True
        End If

        frmMsgBox.SetHtmlHelp("lineslim")
        If bErr Then
            GMsgBox("このコマンドは直線オブジェクトの頂点のうち、形状の決定に関係しない頂点（一直線上にある頂点の中間の頂点など）を削除して、直線オブジェクトの頂点数を節約します。<BR>" _
                                & "直線オブジェクトまたは直線のグループを選択してから実行してください。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            Exit Sub
        Else
            mfTargets = New MfPageObj
            For Each mf In MfCollection(MfPage)
                If mf.NoParent And mf.Selected AndAlso mf.CanSlim Then
                    mfTargets.Add(mf, Nothing, Nothing, Nothing)
                End If
            Next mf
            If mfTargets.Count > 0 Then
                If Len(sSlimLimit) = 0 Then sSlimLimit = "0.1"
                frmInput.CopyMsgBoxHelp()
                s = Narrow(GInputBox(Nothing, "許容する全長の変化をパーセント単位で入力してください。<BR>" _
                                   & "許容限界に0を設定すると、形状がまったく変化しない条件で頂点を節約します。", "", sSlimLimit, "", "", False))
                ' An empty entry or a value outside 0–100 exits silently, and the stored tolerance
                ' is updated only after a value passes.
                If Len(s) = 0 Then Exit Sub
                p = CSng(Eval(s).Real)
                If p < 0 OrElse p > 100 Then
                    Exit Sub
                End If
                sSlimLimit = s

                Me.UseWaitCursor = True
                SetUndo(Nothing)

                For Each mf In mfTargets
                    ' i and j hold the counts before and after for each target. sList builds one
                    ' "before → after" line per target for the summary.
                    i = mf.DataCount
                    mf.Slim(p)
                    j = mf.DataCount
                    sList &= i & "　→　" & j & "<BR>"
                    If j < i Then bReduced = True
                Next mf
                Redraw(False)

                bEditFlag = True
                Me.UseWaitCursor = False
                If bReduced Then
                    ' With a single target, i and j still hold that target's counts from the loop.
                    If mfTargets.Count = 1 Then
                        GMsgBox("頂点数を" & i & "から" & j & "に節約しました。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
                    Else
                        GMsgBox("頂点数を節約しました。<BR 2>" & sList, MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
                    End If
                    Exit Sub
                End If
            End If
        End If
        ' Shown when no target qualified or no target lost a vertex.
        GMsgBox("頂点は節約できませんでした。", MsgBoxStyle.MsgBoxHelp, "", My.Resources.MSG_FAIL, 0)

    End Sub

    ''' <summary>
    ''' Exceptions from DoMenuMeanYAxis are discarded so EndMenu runs.
    ''' </summary>
    Private Sub MenuMeanSDY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMeanSDY.Click
        StartMenuF2(sender, "")
        Try
            DoMenuMeanYAxis()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

    ''' <summary>
    ''' True when both Y limit strings evaluate to a multiple of π within 0.0001, after taking the
    ''' absolute value. For "-3.1416": v = 3.1416, Int(v/π) = 1, and the remainder of about
    ''' 0.0000073 passes. For "1.5": Int(1.5/π) = 0, so the remainder 1.5 fails.
    ''' </summary>
    Private Function IsPhaseAxis(ByVal mAxis As MfMake) As Boolean

        Dim v As Double
        With mAxis
            v = Abs(Eval(.LimY1Str).Real)
            If v - PI * Int(v / PI) < 0.0001 Then
                v = Abs(Eval(.LimY2Str).Real)
                If v - PI * Int(v / PI) < 0.0001 Then
                    IsPhaseAxis = True
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Runs mean/SD processing on the selection. When the active object is the only selection and
    ''' is a line group, it can repeat the processing on other groups of the same shape.
    ''' </summary>
    Private Sub DoMenuMeanYAxis()

        Dim mf As MfMake
        Dim mfTargets As New MfPageObj
        Dim i As Integer, bAct As Boolean, sKey As String, Count As Integer
        Dim sSel As Single


        ' Counts the selected top-level objects and notes whether the active object is among them.
        For Each mf In MfCollection(MfPage)
            If mf.Selected AndAlso mf.NoParent Then
                i = i + 1
                If mf Is MfActive Then bAct = True
            End If
        Next mf

        If bAct AndAlso i = 1 AndAlso MfActive.IsGroupLine Then
            sKey = MfActive.Key
            Count = MfActive.ChildrenCount
            ' The batch path runs only if the first run returns True. The X value then read from
            ' frmMeanSD.txtLimitX is passed to IsChildrenXSame to find compatible groups.
            If DoMenuMeanYAxisSub(False) Then
                sSel = CSng(frmMeanSD.txtLimitX.Value)
                ' Only groups with more than three children offer the batch. Candidates need the
                ' same child count and a different key.
                If Count > 3 Then
                    For Each mf In MfCollection(MfPage)
                        If mf.NoParent AndAlso mf.IsGroupLine AndAlso mf.ChildrenCount = Count AndAlso mf.Key <> sKey AndAlso mf.IsChildrenXSame(sSel) Then
                            mfTargets.Add(mf, Nothing, Nothing, Nothing)
                        End If
                    Next mf
                    If mfTargets.Count > 0 Then
                        ' The question is asked only until the feedback box is ticked. After that,
                        ' the stored answer decides.
                        If Not bNoConfirm_MeanSD Then
                            frmMsgBox.SetFeedback()
                            nResult_MeanSD = GMsgBox("同じ数の直線オブジェクトからなるグループに同じ処理を適用しますか", MsgBoxStyle.YesNo, "", Nothing, 0)
                            bNoConfirm_MeanSD = frmMsgBox.Checked
                        End If
                        If nResult_MeanSD = MsgBoxResult.Yes Then
                            ' Each candidate is made the only active selection before the sub runs
                            ' with True. The loop stops at the first run that returns False.
                            For Each mf In mfTargets
                                ClearSelection()
                                SetMfActive(mf, True)
                                Cursor.Current = Cursors.WaitCursor
                                Application.DoEvents()

                                If Not DoMenuMeanYAxisSub(True) Then
                                    Exit For
                                End If
                            Next mf
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Else
            ' For any other selection, a single ordinary run is made.
            DoMenuMeanYAxisSub(False)
        End If
    End Sub

End Class
