' Menu commands for the main drawing form that straighten, snap, duplicate and add line objects on
' the current page. Most commands follow the same path: ask for input with GInputBox or ChooseBox,
' confirm that some selected object qualifies, call SetUndo only then, change items in
' MfCollection(MfPage) or add new ones, and finish with Redraw and bEditFlag. Click handlers wrap
' the work in StartMenuF2 and EndMenu and suppress errors, so EndMenu still runs after a failure.
' Static locals keep the last typed values, and the tangent commands work from the guide line
' position pubGuideX and pubGuideY.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '作図テンプレート
    '作図テンプレートを操作 2016/05/20

    '水平線・垂直線・水平/垂直なし・ペアオブジェクトを水平/垂直に（ペアの始点をもうひとつの頂点に合わせる） 2018/05/16
    Private Sub DoMenuAlignHV()
        ' Static, so the last tolerance the user typed is offered as the default next time; it is
        ' only overwritten after a non-empty answer.
        Static nGridSizeHVLine_l As String
        'マウスによる終点補正 2018/07/22
        Dim bAlign, bSelLine As Boolean
        ' dblPer is the line's angle in degrees, folded by Math.Abs into the range 0 to 180, so
        ' lines drawn in either direction compare the same way.
        Dim dblPer, dblDeg As Double
        Dim sDeg As String
        Dim MfIndex As MfMake  '2018/12/25

        ' A blank or cancelled answer returns here, before any object or undo state is touched.
        sDeg = Narrow(GInputBox(Nothing,
            "選択されたオブジェクトの中で、始点と終点のみからなる直線オブジェクトの" _
            & "終点を移動して、水平または垂直にします。<BR><BR>補正限界角度(～45ﾟ)を入力してください。<BR>" _
            & "直線の水平または垂直からの傾きが補正限界角度よりも大きいときは、補正処理から除外されます。",
            "", nGridSizeHVLine_l, "10", "", False))
        If Len(sDeg) = 0 Then Exit Sub

        nGridSizeHVLine_l = sDeg
        ' The typed text is evaluated as an expression, and its real part is used as the tolerance
        ' in degrees.
        dblDeg = Eval(nGridSizeHVLine_l).Real

        '選択確認 2018/03/20
        For Each MfIndex In MfCollection(MfPage)
            If MfIndex.Selected Then
                bSelLine = True
                With MfIndex
                    If .DataCount = 2 Then
                        ' Example: start (0,0) and term (10,1) give about 5.7 degrees, under the
                        ' default 10, so the line is near horizontal. Term (-10,1) gives about
                        ' 174.3, which passes the 180 - dblDeg test instead. An angle exactly
                        ' equal to the tolerance is excluded.
                        dblPer = Math.Abs(Math.Atan2((.TermY - .StartY), (.TermX - .StartX)) * (180.0# / Math.PI))
                        If dblPer < dblDeg Or 180.0# - dblDeg < dblPer Then
                            bAlign = True
                            Exit For
                        ElseIf 90.0# - dblDeg < dblPer And dblPer < 90.0# + dblDeg Then
                            bAlign = True
                            Exit For
                        End If
                    End If
                End With
            End If
        Next

        ' bSelLine is set by any selected object, so this message appears only when nothing at all
        ' is selected.
        If Not bSelLine Then
            GMsgBox("このコマンドは直線オブジェクトを選択してから実行してください。")
            Exit Sub
        End If
        If Not bAlign Then
            GMsgBox("選択されたオブジェクトの中で補正処理に該当するものはありませんでした。")
            Exit Sub
        End If

        '作業ポインタを砂時計に変更
        Me.UseWaitCursor = True

        'その前にUndo（そのあとにかけるとUndoにならない）2017/09/22
        SetUndo()

        ' The second pass repeats the same tests and moves only the end point. A near-horizontal
        ' line takes its start Y, and a near-vertical line takes its start X, so the start point
        ' never moves.
        For Each MfIndex In MfCollection(MfPage)
            If MfIndex.Selected Then
                With MfIndex
                    If .DataCount = 2 Then
                        dblPer = Math.Abs(Math.Atan2((.TermY - .StartY), (.TermX - .StartX)) * (180.0# / Math.PI))
                        If dblPer < dblDeg Or 180.0# - dblDeg < dblPer Then
                            .TermY = .StartY
                        ElseIf 90.0# - dblDeg < dblPer And dblPer < 90.0# + dblDeg Then
                            .TermX = .StartX
                        End If
                    End If
                End With
            End If
        Next

        ' The page is redrawn and then marked as edited, after all lines have been changed.
        Redraw()
        bEditFlag = True

        '作業ポインタを元に戻す
        Me.UseWaitCursor = False
    End Sub

    'Ｔ字型の主線と支線なら主線に支線を配置する 2018/07/21
    Private Sub MenuTCorrect_Click(sender As Object, e As EventArgs) Handles MenuTCorrect.Click
        ' With On Error Resume Next, an error inside DoMenuAlignT does not stop EndMenu from
        ' running.
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuAlignT()
        EndMenu()
    End Sub

    Private Sub DoMenuAlignT()
        ' The two Static strings keep the distance tolerance and the requested horizontal length
        ' between calls.
        Static nGridSizeHVLine As String
        Static nGridSizeAlignLineLen As String
        'マウスによる配置補正 2018/07/22
        Dim bAlign, bSelLine As Boolean
        Dim dblPer, dblOff As Double
        Dim sDeg, sOff As String
        Dim obj As MfPageObj
        Dim hMfItem, vMfItem As MfMake
        Dim d As Double '2018/09/28

        ' Here the tolerance is a distance in drawing units, compared against differences in Y,
        ' not an angle.
        sDeg = Narrow(GInputBox(Nothing,
            "選択されたオブジェクトの中で、始点と終点のみからなる直線オブジェクトの" _
            & "Ｔ字型の配置を検出して、横線の中心が縦線の位置に合うように横線を移動します。<BR><BR>" _
            & "補正限界距離を入力してください。<BR>Ｔ字型の配置が補正限界距離よりも離れているときは補正処理から除外されます。",
            "", nGridSizeHVLine, "0.5", "", False))
        If Len(sDeg) = 0 Then Exit Sub

        'ここで横線の寸法を変えられるようにする 2018/08/28
        sOff = Narrow(GInputBox(Nothing,
            "Ｔ字型の配置の横線の長さを設定するときは値を入力してください。<BR>" _
            & "横線の長さを変更しないときは「0」を入力してください。", "", nGridSizeAlignLineLen, "0", "", False))
        '2018/07/18
        If Len(sOff) = 0 Then Exit Sub

        nGridSizeHVLine = sDeg
        nGridSizeAlignLineLen = sOff
        dblPer = Eval(nGridSizeHVLine).Real
        ' A dblOff of 0 keeps each horizontal line's own length; any other value becomes the new
        ' full length of the line.
        dblOff = Eval(nGridSizeAlignLineLen).Real

        ' obj collects only the selected FIG_LINE objects with exactly two points. Both the
        ' detection loop and the correction loop work on this list alone.
        obj = New MfPageObj

        '現在ページの全オブジェクトから抽出
        For Each hMfItem In MfCollection(MfPage)
            With hMfItem
                '選択されてない図形はパス 2018/03/20
                If Not .Selected Then Continue For
                bSelLine = True

                If .FigType = FigTypeConstants.FIG_LINE And .DataCount = 2 Then
                    obj.Add(hMfItem)
                End If
            End With
        Next

        If Not bSelLine Then
            GMsgBox("このコマンドは直線オブジェクトを選択してから実行してください。")
            Exit Sub
        End If

        ' A T needs at least two candidates. With fewer, bAlign stays False and the "nothing
        ' applicable" message is shown.
        If obj.Count >= 2 Then
            For Each hMfItem In obj
                With hMfItem
                    'hMfItemをアクティブな横線として、すべてのオブジェクトをvMfItemとして
                    '横線の始点が縦線のY座標と等しく、横線がvMfItemの縦線にかかっているならば

                    If .IsHorizontalLine Then
                        For Each vMfItem In obj
                            If vMfItem.IsVerticalLine Then
                                If Math.Abs(.StartY - vMfItem.TermY) < dblPer Then
                                    ' The product of the two end points' X offsets from the
                                    ' vertical line is negative only when the vertical X lies
                                    ' strictly between them. Example: a horizontal line from 2 to
                                    ' 8 with a vertical at 5 gives (2-5)*(8-5) = -9, which is a T.
                                    ' A vertical at 8 gives 0 and is rejected.
                                    If (.StartX - vMfItem.TermX) * (.TermX - vMfItem.TermX) < 0.0# Then
                                        bAlign = True
                                        Exit For
                                    End If
                                ElseIf Math.Abs(.StartY - vMfItem.StartY) < dblPer Then
                                    If (.StartX - vMfItem.StartX) * (.TermX - vMfItem.StartX) < 0.0# Then
                                        bAlign = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End With
                ' Detection stops at the first T found, because one match is enough to go on.
                If bAlign Then Exit For
            Next
        End If

        If Not bAlign Then
            GMsgBox("選択されたオブジェクトの中で補正処理に該当するものはありませんでした。")
            Exit Sub
        End If

        '作業ポインタを砂時計に変更
        Me.UseWaitCursor = True

        'その前にUndo（そのあとにかけるとUndoにならない）2017/09/22
        SetUndo()

        ' Each horizontal line is snapped to its first matching vertical line. The Exit For
        ' matters: once the line has moved, its new coordinates could otherwise match a second
        ' vertical line.
        For Each hMfItem In obj
            With hMfItem
                If .IsHorizontalLine Then
                    For Each vMfItem In obj
                        If vMfItem.IsVerticalLine Then
                            If Math.Abs(.StartY - vMfItem.TermY) < dblPer Then
                                If (.StartX - vMfItem.TermX) * (.TermX - vMfItem.TermX) < 0.0# Then
                                    If dblOff = 0.0# Then
                                        ' Half the signed length keeps the drawing direction.
                                        ' Example: start 8 and term 2 give d = -3, and centring on
                                        ' X=5 gives start 8 and term 2 again. A nonzero dblOff
                                        ' always gives a positive d, so the line then runs left to
                                        ' right.
                                        d = (.TermX - .StartX) / 2.0#
                                    Else
                                        d = dblOff / 2.0#
                                    End If
                                    ' The line is centred on the vertical line's X, and both of
                                    ' its Y values are set to that vertical end point, so the T
                                    ' joins exactly.
                                    .StartX = vMfItem.TermX - d
                                    .TermX = vMfItem.TermX + d
                                    .StartY = vMfItem.TermY
                                    .TermY = vMfItem.TermY
                                    Exit For
                                End If
                            ElseIf Math.Abs(.StartY - vMfItem.StartY) < dblPer Then
                                If (.StartX - vMfItem.StartX) * (.TermX - vMfItem.StartX) < 0.0# Then
                                    If dblOff = 0.0# Then
                                        d = (.TermX - .StartX) / 2.0#
                                    Else
                                        d = dblOff / 2.0#
                                    End If
                                    ' This is the same placement, but anchored to the vertical
                                    ' line's start point.
                                    .StartX = vMfItem.StartX - d
                                    .TermX = vMfItem.StartX + d
                                    .StartY = vMfItem.StartY
                                    .TermY = vMfItem.StartY
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End With
        Next

        Redraw()
        bEditFlag = True

        '作業ポインタを元に戻す
        Me.UseWaitCursor = False
    End Sub

    '直線オブジェクトの各頂点をグリッドに合わせる 2018/08/08
    Private Sub MenuAlignToGrid_Click(sender As Object, e As EventArgs) Handles MenuAlignToGrid.Click
        ' This handler uses the same wrapper pattern; errors in DoMenuAlignToGrid are ignored and
        ' EndMenu still runs.
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuAlignToGrid()
        EndMenu()
    End Sub

    Private Sub DoMenuAlignToGrid()
        ' Static flag read from the message box checkbox. Once it is checked, the explanation is
        ' skipped on later calls.
        Static bDlgMsg_6 As Boolean
        'マウスによる配置補正 2018/07/25
        Dim MfIndex As MfMake 'MfCollection Item Index '2018/12/25

        If Not bDlgMsg_6 Then
            frmMsgBox.SetFeedback()
            ' Choosing Cancel leaves the command before any undo state is recorded.
            If GMsgBox(
                "このコマンドは選択した直線オブジェクトの各頂点を最も近いグリッドに合わせます。" _
                & "<BR>グリッドの間隔が大きいと直線の形状が変わることがあります。",
                MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
            bDlgMsg_6 = frmMsgBox.Checked
        End If

        'アクティブなオブジェクトがあることを確認 2017/08/13
        If MfActive Is Nothing Then Exit Sub

        '作業ポインタを砂時計に変更
        Me.UseWaitCursor = True

        ' Undo is recorded before any vertex moves, so the whole snap is one undo step.
        SetUndo()

        For Each MfIndex In MfCollection(MfPage)
            '選択されてない図形はパス 2018/03/20
            If Not MfIndex.Selected Then Continue For

            ' Each selected object snaps its own vertices using the current nGridSize; unselected
            ' objects are skipped above.
            MfIndex.AlignToGrid(nGridSize)
        Next

        Redraw()
        bEditFlag = True

        '作業ポインタを元に戻す
        Me.UseWaitCursor = False
    End Sub

    '指定されたオブジェクトに平行なオブジェクトを作る 2018/08/09
    Private Sub MenuParallels_Click(sender As Object, e As EventArgs) Handles MenuParallels.Click
        ' The empty Catch discards any exception so that EndMenu always runs.
        StartMenuF2(sender)
        Try
            DoMenuParallelLines()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

    Private Sub DoMenuParallelLines()
        ' Holds the last comma-separated list of distances; it is set to "10" if it is still
        ' empty.
        Static nParallelLines As String
        Dim s As String
        Dim MfIndex As MfMake
        Dim bSelLine As Boolean
        Dim nCount As Integer
        Dim dblPart() As Single
        Dim i As Integer
        Dim sSpace As String
        Dim sSpaceAll As String
        Dim ms As Single
        Dim p As Cursor

        s = "このコマンドは直線オブジェクトに平行な直線オブジェクトを作成します。<BR>"
        If MfActive Is Nothing Then
            GMsgBox(s & "直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If
        For Each MfIndex In MfCollection(MfPage)
            ' Only selected objects with NoParent count. bSelLine becomes True if at least one of
            ' them can already produce parallels without conversion.
            If MfIndex.Selected And MfIndex.NoParent Then
                If MfIndex.CanCreateParallel Then
                    bSelLine = True
                    Exit For
                End If
            End If
        Next
        If Not bSelLine Then
            ' Otherwise conversion is offered. Cancel exits, and OK leads to every selected
            ' top-level object being converted to lines inside the Try below.
            GMsgBox(s & "選択されたオブジェクトを直線オブジェクトに変換してから実行します。", MsgBoxStyle.OkCancel)
            If frmMsgBox.ReturnCancel Then Exit Sub
        End If

        If Len(nParallelLines) = 0 Then
            nParallelLines = "10"
        End If
        Dim MyBitmap As Bitmap = My.Resources.PARALLEL

        'プリセットに挑戦してみよう・・カンマで区切ればよい
        sSpace = Narrow(GInputBox(MyBitmap,
            "元の直線オブジェクトとの間隔を入力してください。" _
                           & "<BR>カンマで区切って複数の間隔を指定できます。", "", nParallelLines))
        If Len(sSpace) = 0 Then Exit Sub

        ' The full input is kept aside, because the parsing loop consumes sSpace piece by piece.
        sSpaceAll = sSpace

        ' Splits sSpace at commas and evaluates each piece. Nonzero values go into dblPart, and
        ' zero values are dropped. Example: "5,0,-5" gives dblPart(0)=5 and dblPart(1)=-5, so
        ' nCount is 2.
        Do
            i = InStr(sSpace, ",")
            ' The array grows in blocks of ten. When nCount is 0, 10, 20 and so on, the upper
            ' bound becomes nCount+9, which leaves room for ten more values.
            If nCount Mod 10 = 0 Then
                ReDim Preserve dblPart(nCount + 9)
            End If
            ' The last piece has no comma. Its value, if nonzero, is stored and the loop ends.
            If i = 0 Then
                ms = CSng(Eval(sSpace).Real)
                If ms = 0.0# Then Exit Do '2020/01/29
                dblPart(nCount) = ms
                nCount = nCount + 1
                Exit Do
            Else
                ms = CSng(Eval(Strings.Left(sSpace, i - 1)).Real)
                If ms <> 0.0# Then '2020/01/29
                    dblPart(nCount) = ms
                    nCount = nCount + 1
                End If
            End If
            ' Removes the parsed piece and its comma before the next iteration.
            sSpace = Mid(sSpace, i + 1)
        Loop

        ' If no value was nonzero there is nothing to create, and the cursor has not been changed
        ' yet.
        If nCount = 0 Then Exit Sub

        '作業ポインタを砂時計に変更
        p = Me.Cursor : Me.Cursor = Cursors.WaitCursor

        ' Undo, conversion and creation all run inside the Try. Any exception is swallowed, and
        ' the redraw and cursor restore below still run.
        Try
            SetUndo()

            '必要ならば変換
            If Not bSelLine Then
                For Each MfIndex In MfCollection(MfPage)
                    If MfIndex.Selected And MfIndex.NoParent Then
                        MfIndex.ConvertToLine(False)
                    End If
                Next
            End If

            'この段階でダイアログボックスから値を読み込む 2018/08/01
            nParallelLines = sSpaceAll

            ' Each selected top-level object gets one new parallel per stored distance, created in
            ' the order the distances were typed.
            For Each MfIndex In MfCollection(MfPage)
                If MfIndex.Selected And MfIndex.NoParent Then
                    For i = 0 To nCount - 1
                        MfIndex.CreateParallel(dblPart(i))
                    Next
                End If
            Next

        Catch ex As Exception

        End Try

        Redraw()
        bEditFlag = True
        ' Restores the cursor that was saved before the work began.
        Me.Cursor = p
    End Sub

    'アクティブオブジェクトの接線を引く 2018/08/01
    Private Sub MenuTangent_Click(sender As Object, e As EventArgs) Handles MenuTangent.Click
        StartMenuF2(sender)
        Try
            ' Choices 0 to 2 map to the three commands. The cancel entry matches no Case, so
            ' nothing runs.
            Select Case ChooseBox("",
                    "ガイド線の交点から閉鎖図形に接線を引く(&G)*",
                    "垂直ガイド線と線分の交点から接線を引く(&V)",
                    "水平ガイド線と線分の交点から接線を引く(&H)",
                    "キャンセル#")
                Case 0
                    DoMenuTangent()
                Case 1
                    ' Mode 0 intersects with the vertical guide at pubGuideX; mode 1 intersects
                    ' with the horizontal guide at pubGuideY.
                    DoMenuTangentVH(0)
                Case 2
                    DoMenuTangentVH(1)
            End Select
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub

    Private Sub DoMenuTangentVH(ByVal nMode As Integer)
        '垂直線または水平線に対する接線 2021/04/12
        Dim MfTangent As MfMake
        Dim b As Integer
        Dim i As Integer
        Dim p As Double
        Dim s1, s2 As Single

        If MfActive Is Nothing Then
            GMsgBox("何か図形を選択してから実行してください。", MsgBoxStyle.Information) : Exit Sub
        End If
        If Not pubGuideShow Then
            GMsgBox("ガイド線を表示してから実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If

        '元のオブジェクトをコピー 2020/11/18
        MfTangent = New MfMake
        ' The active object is copied, so only the copy is raised to PointStr 3000 when lower and
        ' converted to a polyline; the original is left unchanged.
        MfActive.CopyObject(MfTangent)
        If Eval(MfTangent.PointStr).Real < 3000.0# Then
            MfTangent.PointStr = "3000"
        End If
        MfTangent.ConvertToLine(False)

        ' The forward loop finds the first segment b whose X range contains the guide, half-open
        ' at the far vertex. The backward loop finds the last such segment i. When nothing
        ' matches, b ends at DataCount - 1.
        If nMode = 0 Then
            '垂直線
            For b = 0 To MfTangent.DataCount - 2
                If MfTangent(b) <= pubGuideX And pubGuideX < MfTangent(b + 1) OrElse
                        MfTangent(b) >= pubGuideX And pubGuideX > MfTangent(b + 1) Then Exit For
            Next
            For i = MfTangent.DataCount - 2 To 0 Step -1
                If MfTangent(i) <= pubGuideX And pubGuideX < MfTangent(i + 1) OrElse
                        MfTangent(i) >= pubGuideX And pubGuideX > MfTangent(i + 1) Then Exit For
            Next
        Else
            '水平線
            For b = 0 To MfTangent.DataCount - 2
                If MfTangent.DataY(b) <= pubGuideY And pubGuideY < MfTangent.DataY(b + 1) OrElse
                        MfTangent.DataY(b) >= pubGuideY And pubGuideY > MfTangent.DataY(b + 1) Then Exit For
            Next
            For i = MfTangent.DataCount - 2 To 0 Step -1
                If MfTangent.DataY(i) <= pubGuideY And pubGuideY < MfTangent.DataY(i + 1) OrElse
                        MfTangent.DataY(i) >= pubGuideY And pubGuideY > MfTangent.DataY(i + 1) Then Exit For
            Next
        End If

        ' If b ran past the last segment index, no segment crosses the guide.
        If b > MfTangent.DataCount - 2 Then
            GMsgBox("ガイド線のアクティブオブジェクトとの交点が見つかりません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' When the first and last crossings differ, the user picks one, and b is then used for
        ' both.
        If b < i Then
            Select Case ChooseBox("",
            "始点側から探索した交点を利用(&S)*",
            "終点側から探索した交点を利用(&E)",
            "キャンセル#")
                Case 0
                    i = b
                Case 1
                    b = i
                Case Else
                    Exit Sub
            End Select
        End If

        ' The tangent takes the direction of the crossing segment itself, through that segment's
        ' first vertex. Example: a segment from (10,20) to (14,28) gives p = 8/4 = 2.
        s1 = MfTangent(b) : s2 = MfTangent.DataY(b)

        'tan = ΔY / ΔX
        p = (MfTangent.DataY(b + 1) - s2) / (MfTangent(b + 1) - s1)

        'テンプレートから作図スタイルを取得 2018/08/01
        MfTangent = New MfMake
        CopyStyle(MfTemplate, MfTangent)
        With MfTangent
            .FigType = FigTypeConstants.FIG_LINE
            ' An invisible template line style is replaced by Solid so that the new line can be
            ' seen.
            If .LineStyle = LineStyleConstants.Invisible Then
                .LineStyle = LineStyleConstants.Solid
            End If

            'X = 0 として計算 + ラウンドチェック 2018/04/08
            Dim dY As Single = CSng(-p * s1 + s2)
            If 0.0# <= dY And dY <= CanvasHeight Then
                .AddData(0.0#, CSng(-p * s1 + s2))
            End If

            'X = CanvasWidth として仮計算
            dY = CSng(p * (CanvasWidth - s1) + s2)
            If 0.0# <= dY And dY <= CanvasHeight Then
                .AddData(CanvasWidth, CSng(p * (CanvasWidth - s1) + s2))
            End If

            ' The top and bottom edges are tried only when points are still missing. The strict
            ' inequalities stop a corner from being added twice. In the example, the top edge
            ' gives x=0, which is rejected, and the bottom edge gives x = 10 + 130/2 = 75, which
            ' is added.
            If .DataCount < 2 Then
                Dim dX As Single = CSng(s1 - s2 / p)
                If 0.0# < dX And dX < CanvasWidth Then

                    .AddData(dX, 0.0#)
                End If
            End If

            If .DataCount < 2 Then
                Dim dX As Single = CSng(s1 + (CanvasHeight - s2) / p)
                If 0.0# < dX And dX < CanvasWidth Then
                    .AddData(dX, CanvasHeight)
                End If
            End If

            .CalcPoints()
        End With

        ' Undo is recorded just before the new line is added. The active object and its copy are
        ' not added.
        SetUndo()
        AddMfItem(MfTangent)
        Redraw()
        bEditFlag = True
    End Sub

    Private Sub DoMenuTangent()
        Static bDlgMsg_2 As Boolean
        'アクティブオブジェクトに対する接線を引く関数 2018/02/22
        Dim r As Single
        Dim hRgn, b As Integer
        Dim s1, s2, s3, s4 As Integer
        Dim MfTangent As MfMake
        Dim s As String

        s = "このコマンドはガイド線の交点を始点として、アクティブな図形に対する接線を引きます。<BR>"
        If MfActive Is Nothing Then
            GMsgBox(s & "何か一つ閉鎖図形を選択してから実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If
        If Not pubGuideShow Then
            GMsgBox(s & "ガイド線を表示してから実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If

        'では、くりぬき図形を含めて領域を作ろう
        r = CSng(32000.0# / CanvasWidth)
        If r > 32000.0# / CanvasHeight Then r = CSng(32000.0# / CanvasHeight)
        If r > 10 Then '分解能（１）
            '10を超えない程度に
            r = 10.0#
        End If
        pubRenderMetafile = False
        pubRenderScaling = r

        '復活 2018/04/11
        Using g As Graphics = picWork.CreateGraphics
            ' The region is built on picWork's device context, and the handle is released before
            ' the region is used. A result of 0 means no closed region could be made.
            hRgn = MfActive.MfHead.MakeRegion(g.GetHdc().ToInt32())
            g.ReleaseHdc()
        End Using
        If hRgn = 0 Then
            GMsgBox("アクティブなオブジェクトで領域（閉鎖図形）を作れないので、接線は引けません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The guide point is scaled by r into region space. Bit 1 of the result marks s1 and s2 as
        ' valid, and bit 2 marks s3 and s4. The GDI region is deleted right after the call.
        b = TangentLine(CInt2(r * pubGuideX), CInt2(r * pubGuideY), hRgn, s1, s2, s3, s4)
        DeleteObject(hRgn)

        If b = 0 Then
            GMsgBox("接線は引けませんでした。", MsgBoxStyle.OkOnly, , My.Resources.MSG_FAIL)
            Exit Sub
        End If

        SetUndo()

        'テンプレートから作図スタイルを取得 2018/08/01
        If b And 1 Then
            MfTangent = New MfMake
            CopyStyle(MfTangent, MfTemplate)
            With MfTangent
                .FigType = FigTypeConstants.FIG_LINE
                If .LineStyle = LineStyleConstants.Invisible Then
                    .LineStyle = LineStyleConstants.Solid
                End If

                .AddData(pubGuideX, pubGuideY)
                .AddData(s1 / r, s2 / r)

                .CalcPoints()
            End With
            AddMfItem(MfTangent)
        End If
        If b And 2 Then
            MfTangent = New MfMake
            CopyStyle(MfTangent, MfTemplate)
            With MfTangent
                .FigType = FigTypeConstants.FIG_LINE
                If .LineStyle = LineStyleConstants.Invisible Then
                    .LineStyle = LineStyleConstants.Solid
                End If

                .AddData(pubGuideX, pubGuideY)
                .AddData(s3 / r, s4 / r)

                .CalcPoints()
            End With
            AddMfItem(MfTangent)
        End If
        bEditFlag = True
        Redraw()

        ' This uses the same checkbox pattern: the hint about extending lines is shown until the
        ' user checks the box.
        If Not bDlgMsg_2 Then
            frmMsgBox.SetFeedback()
            GMsgBox("接線の終点を延長するには、メニューの<Blue>[頂点]→[直線の延長]</Col>を利用してください。", MsgBoxStyle.Information)
            bDlgMsg_2 = frmMsgBox.Checked
        End If
    End Sub

    '選択された閉鎖図形を二等分する 2018/07/29
    Private Sub MenuBisector_Click(sender As Object, e As EventArgs) Handles MenuBisector.Click
        ' This uses the same wrapper; On Error Resume Next lets EndMenu run even if DoMenuBisector
        ' fails.
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuBisector()
        EndMenu()
    End Sub

End Class
