' Computes a point-by-point mean of several selected polylines or grouped polylines along X, plus
' a chosen spread measure, and adds the result to the page as new line, band or error-bar objects.
' DoMenuMeanYAxisSub filters the selection, reads options from frmMeanSD, reconciles the X
' coordinates of the inputs, and lets each selected item add its data into shared arrays. It then
' turns those sums into means and spreads and builds the output figures. When the selected groups
' carry a phase axis, Y values are treated as angles: they are averaged through sine and cosine
' sums and mapped back onto the Y range afterwards. MenuUnifyX_Click is a separate menu handler
' that runs DoMenuUnifyXAxis between the menu start and end calls.
Imports MetafileComposer.modMain

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
    '直線の平均(および標準偏差等)を計算
    Private Function DoMenuMeanYAxisSub(Optional ByVal bSkipDialog As Boolean = False) As Boolean
        ' Returns True only after new objects have been added and the page redrawn; every cancel,
        ' refusal or validation failure exits with the default False. With bSkipDialog set, the
        ' settings already held by frmMeanSD are reused without showing it, phase mode follows the
        ' detected axis, and both the confirmation and the SetUndo call are skipped.
        Dim MfItem As MfMake
        Dim MfGroup As MfMake
        Dim myFunction As MfMake
        Dim MfLineSample As MfMake
        Dim MfMarker As MfMake
        Dim MfErrGroup As MfMake
        Dim MfCol As New MfPageObj
        ' x holds the common X coordinates (index 0 to tcount-1); Sum, Nref, SinTht, CosTht and
        ' RpMean are parallel arrays over those same indices, filled through the MfMake
        ' accumulation methods.
        Dim x() As Single
        Dim Sum() As Single
        Dim Nref() As Integer
        Dim tcount As Integer
        Dim nCount As Integer
        Dim iIndex As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ErrorBar As Boolean
        Dim bCalcSDXY As Boolean
        Dim SDmode As Integer
        Dim ErrBarType As Integer
        Dim ErrBarLength As Single
        Dim MarkerSize As Single
        Dim FillFlag As Boolean
        Dim FillColor As Integer
        Dim LimitX As Single
        Dim DelOrg As Boolean
        Dim bSameX As Boolean
        Dim bDimCorrect As Boolean
        Dim bNotLine As Boolean

        Dim SinTht() As Single
        Dim CosTht() As Single
        Dim RpMean() As Single
        Dim bPhase As Boolean
        Dim CommonMkr As MfMake
        Dim ActGrpAxis As Boolean
        Dim LowYlim As Single
        Dim UppYlim As Single
        Dim LineColor As Integer
        Dim ErrBarColor As Integer
        Dim LineStyle As LineStyleConstants
        Dim LineWidth As Single

        '直線を選択しているかチェック
        For Each MfItem In MfCollection(MfPage)
            ' Only top-level items are tested; children inside a selected group are judged through
            ' their group's IsLineOrLineGroup.
            If MfItem.Selected And MfItem.NoParent Then
                If MfItem.IsLineOrLineGroup = False Then
                    bNotLine = True
                    Exit For
                End If
            End If
        Next MfItem
        If bNotLine Then
            frmMsgBox.SetHtmlHelp("meansd")
            ' Any answer but Yes leaves the selection untouched; Yes lets the next loop deselect
            ' the non-line items.
            If GMsgBox("選択オブジェクトには直線オブジェクト及びグループ化された直線以外のオブジェクトが含まれています。<BR>直線オブジェクト及びグループ化された直線だけを対象にコマンドを実行しますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0) <> MsgBoxResult.Yes Then Exit Function
        End If
        '選択されたMfMakeをMfColに移す
        For Each MfItem In MfCollection(MfPage)
            If MfItem.Selected Then
                If MfItem.NoParent AndAlso MfItem.IsLineOrLineGroup Then
                    '直線
                    MfCol.Add(MfItem, Nothing, Nothing, Nothing)
                    ' bPhase takes the value from the last selected group whose FindAxis returns a
                    ' marker; groups without one leave it unchanged.
                    If MfItem.FigType = FigTypeConstants.FIG_GROUP Then
                        CommonMkr = FindAxis(MfItem)
                        If Not (CommonMkr Is Nothing) Then
                            bPhase = IsPhaseAxis(CommonMkr)
                        End If
                    End If
                    '直線以外の選択を解除
                Else
                    MfItem.Selected = False
                End If
            End If
        Next MfItem

        'Y座標の平均化
        'データ点のX座標の配列を得る
        If MfCol.Count > 0 Then
            '最初の直線データを使う
            MfCol.Item(1).RetrieveDataX(x, tcount)
        End If
        ' tcount stays 0 when nothing was collected or the first line yields no X data, which
        ' falls straight through to the usage message near the end.
        If tcount > 0 Then
            ' ActGrpAxis stays True only if every item is a grouped line and all share the Y range
            ' of the first one seen; LowYlim and UppYlim start equal at 0, so the first group sets
            ' them. These limits later define the Y span onto which angles are mapped.
            ActGrpAxis = True
            For Each MfItem In MfCol
                If MfItem.IsGroupLine Then
                    If LowYlim = UppYlim Then
                        LowYlim = MfItem.MinY
                        UppYlim = MfItem.MaxY
                    ElseIf LowYlim <> MfItem.MinY OrElse UppYlim <> MfItem.MaxY Then
                        '各グループ化された曲線(あるいは折れ線)のY軸の大きさが異なる場合
                        ActGrpAxis = False
                    End If
                Else
                    '直線のグループでない場合
                    ActGrpAxis = False
                End If
            Next MfItem

            ' The dialog is centered before ShowDialog; in skip mode it is never shown, but its
            ' controls are still read below.
            CenterAlign(frmMeanSD, DLG_VERTPOS.DVP_Center)        'Modalで表示するので、SetParent(TopForm.hwnd)は不要
            With frmMeanSD
                ' Phase statistics are offered, and in skip mode used, only when a phase axis was
                ' detected; otherwise the check box is disabled and cleared.
                If bSkipDialog Then
                    bCalcSDXY = bPhase
                Else
                    If ActGrpAxis Then
                        .chkPhase.Enabled = bPhase
                        .chkPhase.Checked = bPhase
                    Else
                        .chkPhase.Enabled = False
                        .chkPhase.Checked = False
                    End If
                    If Not (.ShowDialog() = DialogResult.OK) Then Exit Function
                    bCalcSDXY = .chkPhase.Checked
                End If
                System.Windows.Forms.Application.DoEvents() '直ちに反映するために必要
                ' SDmode becomes the index of the checked option button; 0 means no spread, and 1
                ' to 4 select the formulas in the Select Case further down.
                For i = 0 To UBound(.optMode)
                    If .optMode(i).Checked Then SDmode = i
                Next i
                DelOrg = .chkOrgObject.Checked
                ErrorBar = .chkErrorBar.Checked
                ErrBarType = .cmbErrorBar.SelectedIndex
                ' The combo texts go through Eval, so expressions are accepted; only the real part
                ' of the result is kept.
                ErrBarLength = Eval(.cmbErrorLen.Text).Real
                MarkerSize = Eval(.cmbMarkerSize.Text).Real
                FillFlag = .chkFill.Checked
                FillColor = .ColorButton1.Color
                LimitX = .txtLimitX.Value
            End With
            ' Copies the chosen mode, lengths and deletion flag into frmMeanSDXY so that dialog
            ' opens with the same settings.
            If Not (bSkipDialog) Then
                With frmMeanSDXY
                    .optMode(SDmode).Checked = True
                    .cmbErrorLen.Text = CStr(ErrBarLength)
                    .cmbMarkerSize.Text = CStr(MarkerSize)
                    .chkOrgObject.Checked = DelOrg
                End With
            End If
            ' MfColSub exists only for the duplicate check below; groups are expanded into their
            ' child lines there, while the averaging itself still iterates MfCol.
            Dim MfColSub As New MfPageObj
            '折れ線に含まれるデータ点を折れ線ごとにまとめる
            For Each MfItem In MfCol
                If MfItem.FigType = FigTypeConstants.FIG_GROUP Then
                    For Each MfLineSample In MfItem.Children
                        MfColSub.Add(MfLineSample, Nothing, Nothing, Nothing)
                    Next MfLineSample
                Else
                    MfColSub.Add(MfItem, Nothing, Nothing, Nothing)
                End If
            Next MfItem
            'データ点が同じ折れ線が含まれているかチェック
            For j = 1 To MfColSub.Count - 1
                ' Compares every pair once (j < i); the first match stops both loops, and the user
                ' may still choose to continue.
                MfItem = MfColSub.Item(j)
                For i = j + 1 To MfColSub.Count
                    If MfItem.IsDataSameAs(MfColSub.Item(i)) Then
                        bDimCorrect = True '含まれている
                        Exit For
                    End If
                Next i
                If bDimCorrect Then Exit For
            Next j
            If bDimCorrect Then
                If GMsgBox("データ点が同じ折れ線が含まれている可能性があります。<BR>処理を続行しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) <> MsgBoxResult.Yes Then Exit Function
            End If

            'X座標の点数、頂点数、誤差の採用法をチェック
            For Each MfItem In MfCol
                ' CompareDataX checks each item against the reference X array within the tolerance
                ' LimitX; a single mismatch zeroes tcount, which triggers the choice below.
                If Not MfItem.CompareDataX(x, tcount, LimitX) Then
                    tcount = 0 'データのX座標が異なる場合
                    Exit For
                End If
            Next MfItem
            If tcount = 0 Then
                Select Case ChooseBoxEx("", "X座標または頂点数の異なる直線オブジェクトが含まれています。<BR>X座標が同じであると想定されるときは、[X座標を同じとみなす限界値]が小さすぎる可能性があります。", New Object() {"すべての異なるX座標を用いてY座標を平均化(&A)*", "最も少ない頂点数に合わせてY座標を平均化(&M)", "キャンセルしてX座標の限界値を変更#"})
                    ' Option 0 rebuilds x as the union of all items' X values, merged within
                    ' LimitX by AddXCoordinate as it advances tcount, then sorts it; bSameX then
                    ' makes every later step use the per-position count in Nref. Option 1 keeps
                    ' the first item's x but truncates it to the smallest MinDataCount among the
                    ' items. Any other answer cancels.
                    Case 0 '全てのX座標を用いる場合
                        bSameX = True
                        tcount = 0
                        For Each MfItem In MfCol
                            MfItem.AddXCoordinate(x, tcount, LimitX)
                        Next MfItem
                        SortSingle(x, 0, tcount - 1)
                    Case 1 '最も少ない頂点数に合わせる場合
                        tcount = MfCol.Item(1).MinDataCount
                        For Each MfItem In MfCol
                            If MfItem.MinDataCount < tcount Then
                                tcount = MfItem.MinDataCount
                            End If
                        Next MfItem
                    Case Else 'キャンセル
                        Exit Function
                End Select
            End If
            If tcount > 0 Then
                'データのY座標を足す
                If bCalcSDXY Then
                    '偏角の統計処理の場合
                    ReDim Sum(tcount - 1)
                    ' In phase mode the items add sine and cosine terms into SinTht and CosTht
                    ' instead of Y values into Sum. Sum is still sized because it receives the
                    ' mean angle later. LowYlim and UppYlim are passed along with the X settings.
                    ReDim SinTht(tcount - 1)
                    ReDim CosTht(tcount - 1)
                    ReDim Nref(tcount - 1)
                    For Each MfItem In MfCol
                        If Not MfItem.CumulateDataPhase(x, SinTht, CosTht, Nref, nCount, tcount, LimitX, bSameX, LowYlim, UppYlim) Then
                            tcount = 0 'データのX座標が異なる場合
                            Exit For
                        End If
                    Next MfItem
                Else
                    ReDim Sum(tcount - 1)
                    ReDim Nref(tcount - 1)
                    For Each MfItem In MfCol
                        ' Each item adds its Y values into Sum at the matching X indices and
                        ' updates Nref and nCount through ByRef arguments; Nref is later used as
                        ' the per-position count and nCount as the number of lines. A False return
                        ' zeroes tcount and stops the loop.
                        If Not MfItem.CumulateDataY(x, Sum, Nref, nCount, tcount, LimitX, bSameX) Then
                            tcount = 0 'データのX座標が異なる場合
                            Exit For
                        End If
                    Next MfItem
                End If
                ' iIndex becomes the smallest count over all X positions; for example, Nref = {3,
                ' 2, 3} gives 2.
                iIndex = Nref(0)
                For i = 0 To tcount - 1
                    If Nref(i) < iIndex Then
                        iIndex = Nref(i)
                    End If
                Next i
            End If
        End If
        ' nCount < 2 also covers the case where accumulation never ran, since nCount is then still
        ' 0.
        If tcount = 0 Or nCount < 2 Then
            frmMsgBox.SetHtmlHelp("meansd")
            GMsgBox("Y座標を平均化するためには、すべての頂点のX座標が同じである複数の直線オブジェクトまたは直線のグループを選択してからコマンドを実行してください。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
        ElseIf bSameX And iIndex < 2 Then
            frmMsgBox.SetHtmlHelp("meansd")
            GMsgBox("すべての異なるX座標を用いてY座標を平均化するとき、各X座標に対して2つ以上のデータ点が必要です。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
        Else
            Dim strMessage As String               'MessageBoxのための文字列
            If Not (bSkipDialog) Then
                ' SDmode is used as a Boolean here: any nonzero mode adds the error wording to the
                ' confirmation text.
                If SDmode Then strMessage = "と誤差"
                If GMsgBox(CStr(nCount) & "個の直線のY座標の平均値" & strMessage & "を計算します。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then
                    Exit Function
                End If
            End If

            '選択されたオブジェクトが一つのグループ化されたフィギュア(折れ線等)であるかどうかチェック
            If MfCol.Count = 1 Then
                ' MfGroup, when set, passes its X and Y range (and later AutoRange and
                ' PicSizeClip) to the new output group. It is set for a single selected group, or
                ' when all items are groups sharing the first group's X and Y range; otherwise it
                ' stays Nothing.
                If MfCol.Item(1).FigType = FigTypeConstants.FIG_GROUP Then
                    '表示されるオブジェクトが一つしかない場合
                    MfGroup = MfCol.Item(1)
                End If
                'When the first item of MfColection is a group
                'when all data(line) in MfCol are grouped with same MinX() and MaxX(),
                'members should be added to the outer group.
            ElseIf MfCol.Count > 1 Then
                If MfCol.Item(1).FigType = FigTypeConstants.FIG_GROUP Then
                    MfGroup = MfCol.Item(1)
                    For Each MfItem In MfCol
                        With MfItem
                            If .FigType <> FigTypeConstants.FIG_GROUP Then
                                MfGroup = Nothing
                                Exit For
                            End If
                            If .MinX <> MfGroup.MinX OrElse .MaxX <> MfGroup.MaxX Then
                                MfGroup = Nothing
                                Exit For
                            End If
                            If .MinY <> MfGroup.MinY OrElse .MaxY <> MfGroup.MaxY Then
                                MfGroup = Nothing
                                Exit For
                            End If
                        End With
                    Next MfItem
                End If
            End If
            ' Styling for all outputs comes from the first selected item only; error bars use its
            ' marker's line color when it has a marker, else its line color.
            CommonMkr = GetLineMarker(MfCol.Item(1))
            LineColor = GetLineColor(MfCol.Item(1))
            LineStyle = GetLineStyle(MfCol.Item(1))
            LineWidth = GetLineWidth(MfCol.Item(1))
            If CommonMkr Is Nothing Then
                ErrBarColor = LineColor
            Else
                ErrBarColor = CommonMkr.LineColor
            End If
            ' SetUndo is called only for interactive runs, before any object is added or removed.
            If Not bSkipDialog Then
                SetUndo(Nothing)
            End If

            If bCalcSDXY Then
                '偏角の統計処理
                For i = 0 To tcount - 1
                    ' Mean direction of the accumulated terms via Atan2, with CosTht passed as the
                    ' first argument and SinTht as the second; the result lies in -π to π and is
                    ' kept in Sum for VarianceDataPhase.
                    Sum(i) = Math.Atan2(CosTht(i), SinTht(i))
                Next i
                '平均値のまわりの誤差の標準偏差を求める
                ReDim RpMean(tcount - 1)
                For Each MfItem In MfCol
                    ' The first item returning False stops the loop; the GoTo only skips the
                    ' remaining items, and processing continues with whatever RpMean then holds.
                    If Not MfItem.VarianceDataPhase(x, RpMean, Sum, tcount, LimitX, bSameX, LowYlim, UppYlim) Then GoTo Chk_VarianceOk
                Next MfItem
Chk_VarianceOk:
            Else
                ' Sum becomes the mean: divided by each position's own count when bSameX, else by
                ' the number of lines. For example, Y values 2, 4 and 9 at one X with nCount 3
                ' give 5.
                If bSameX Then
                    For i = 0 To tcount - 1
                        Sum(i) /= Nref(i)
                    Next i
                Else
                    For i = 0 To tcount - 1
                        Sum(i) /= nCount
                    Next i
                End If
                '平均値のまわりの誤差の標準偏差を求める
                ReDim RpMean(tcount - 1)
                For Each MfItem In MfCol
                    If Not MfItem.VarianceDataY(x, RpMean, Sum, tcount, LimitX, bSameX) Then GoTo Chk_VarianceOkY
                Next MfItem
Chk_VarianceOkY:
            End If
            '標準偏差の処理
            Select Case SDmode
                ' RpMean holds what VarianceDataY or VarianceDataPhase accumulated per position
                ' (R); n below is Nref(i) when bSameX, else nCount. Mode 1 gives sqrt(R/(n-1)),
                ' mode 2 sqrt(R/n), mode 3 sqrt(R/(n-1))/sqrt(n), and mode 4 that last value times
                ' inv_t. For example, R = 12 and n = 4 give 2, about 1.73, 1, and 1 ×
                ' inv_t(0.025,3). Mode 0 leaves RpMean unchanged.
                Case 1
                    If bSameX Then
                        For i = 0 To tcount - 1
                            RpMean(i) = Math.Sqrt(RpMean(i) / (Nref(i) - 1)) '不偏分散
                        Next i
                    Else
                        For i = 0 To tcount - 1
                            RpMean(i) = Math.Sqrt(RpMean(i) / (nCount - 1)) '不偏分散
                        Next i
                    End If
                Case 2
                    If bSameX Then
                        For i = 0 To tcount - 1
                            RpMean(i) = Math.Sqrt(RpMean(i) / Nref(i)) '分散
                        Next i
                    Else
                        For i = 0 To tcount - 1
                            RpMean(i) = Math.Sqrt(RpMean(i) / nCount) '分散
                        Next i
                    End If
                Case 3
                    If bSameX Then
                        For i = 0 To tcount - 1
                            RpMean(i) = Math.Sqrt(RpMean(i) / (Nref(i) - 1)) / Math.Sqrt(Nref(i)) '不偏分散
                        Next i
                    Else
                        For i = 0 To tcount - 1
                            RpMean(i) = Math.Sqrt(RpMean(i) / (nCount - 1)) / Math.Sqrt(nCount) '不偏分散
                        Next i
                    End If
                Case 4
                    If bSameX Then
                        ' inv_t is evaluated through Eval as a string expression at each position,
                        ' with n - 1 as its second argument.
                        For i = 0 To tcount - 1
                            '信頼区間 Reference:「データ解析の基礎」pp.58-62, 日本機械学会, 1992
                            '95％信頼区間を計算する.
                            RpMean(i) = Math.Sqrt(RpMean(i) / (Nref(i) - 1)) / Math.Sqrt(Nref(i)) * Eval("inv_t(0.025," & CStr(Nref(i) - 1) & ")").Real '不偏分散
                        Next i
                    Else
                        For i = 0 To tcount - 1
                            '信頼区間 Reference:「データ解析の基礎」pp.58-62, 日本機械学会, 1992
                            '95％信頼区間を計算する.
                            RpMean(i) = Math.Sqrt(RpMean(i) / (nCount - 1)) / Math.Sqrt(nCount) * Eval("inv_t(0.025," & CStr(nCount - 1) & ")").Real '不偏分散
                        Next i
                    End If
            End Select

            If ErrorBar Then
                If bCalcSDXY Then
                    '偏角の場合、-πからπまで
                    '任意の原点(LowYlim)を中心に 半径LowYlim - UppYlimにスケール
                    For i = 0 To tcount - 1
                        ' Maps the angle onto the Y span: -π goes to UppYlim and π to LowYlim, so
                        ' with LowYlim -180 and UppYlim 180 an angle of π/2 gives 180 +
                        ' (-360)(1.5π)/(2π) = -90. The spread is scaled by the same factor without
                        ' an offset. Only this branch rewrites Sum and RpMean; the other branch
                        ' keeps them in radians and maps each point as it is added.
                        Sum(i) = UppYlim + (LowYlim - UppYlim) * (Math.PI + Sum(i)) / (2 * Math.PI)
                        RpMean(i) = RpMean(i) * Math.Abs(UppYlim - LowYlim) / (2 * Math.PI)
                    Next i
                End If
                ' myFunction is the outer group here. It receives the error-bar group when a
                ' spread mode is chosen, and always the mean line with its marker.
                myFunction = New MfMake
                myFunction.FigType = FigTypeConstants.FIG_GROUP
                CopyStyle(myFunction, MfTemplate)
                ' Error bars are built only for a nonzero mode and are gathered in MfErrGroup, one
                ' two-point line per X position.
                If SDmode Then
                    'エラーバーの描画
                    MfErrGroup = New MfMake
                    MfErrGroup.FigType = FigTypeConstants.FIG_GROUP
                    CopyStyle(MfErrGroup, MfTemplate)
                    For i = 0 To tcount - 1
                        MfItem = New MfMake
                        CopyStyle(MfItem, MfTemplate)
                        With MfItem
                            .FigType = FigTypeConstants.FIG_LINE
                            .GeometricPen = GeometricPenConstants.GPEN_RECT
                            .LineStyle = LineStyleConstants.Solid
                            .LineColor = ErrBarColor
                            .PointStr = frmLine.txtPoints.Text
                            .DistanceStr = frmLine.txtDistance.Text
                            .PointMode = InterpolateConstants.INTP_BYPOINTS
                            ' Type 0 runs from the mean down by RpMean, type 1 up by RpMean, and
                            ' type 2 spans mean ± RpMean with arrowheads at both ends; any other
                            ' index adds no points.
                            Select Case ErrBarType
                                Case 0 '下向き
                                    .AddData(x(i), Sum(i))
                                    .ForceAddData(x(i), Sum(i) - RpMean(i))
                                    .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
                                Case 1 '上向き
                                    .AddData(x(i), Sum(i))
                                    .ForceAddData(x(i), Sum(i) + RpMean(i))
                                    .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
                                Case 2 '上下
                                    .AddData(x(i), Sum(i) - RpMean(i))
                                    .ForceAddData(x(i), Sum(i) + RpMean(i))
                                    .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
                            End Select
                            .CalcPoints(False)
                            '端末矢印の長さ
                            .ArrowLength = ErrBarLength
                            .IsLineMarker = True
                        End With
                        ' Each bar is registered on the page and placed in MfErrGroup, whose
                        ' bounds are then set by GroupComplete(0, 0, 0, 0) before it joins
                        ' myFunction.
                        AddMfItem(MfItem)
                        MfErrGroup.Children.Add(MfItem, Nothing, Nothing, Nothing)
                    Next i
                    MfErrGroup.GroupComplete(0, 0, 0, 0)
                    AddMfItem(MfErrGroup)
                    myFunction.Children.Add(MfErrGroup, Nothing, Nothing, Nothing)
                End If

                'マーカーを追加
                MfMarker = New MfMake
                With MfMarker
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .IsLineMarker = True
                    ' Without a source marker, a filled ellipse in the line color is used;
                    ' otherwise shape, colors, width and fill are copied from the first item's
                    ' marker, with the line style forced to Solid.
                    If CommonMkr Is Nothing Then
                        .FundType = "ellipse"
                        .Isotropic = True
                        .LineColor = LineColor
                        .LineWidth = 1
                        .LineStyle = LineStyleConstants.Solid
                        .FillColor = LineColor
                        .FillStyle = FillStyleConstants.FSSolid
                    Else
                        .FundType = CommonMkr.FundType
                        .Isotropic = CommonMkr.Isotropic
                        .LineColor = CommonMkr.LineColor
                        .LineWidth = CommonMkr.LineWidth
                        .LineStyle = LineStyleConstants.Solid
                        .FillColor = CommonMkr.FillColor
                        .FillStyle = CommonMkr.FillStyle
                    End If
                    ' A size that evaluated to 0 falls back to 10 before the marker's diagonal is
                    ' set.
                    If MarkerSize = 0 Then MarkerSize = 10
                    .SetDiagonal(0, MarkerSize, MarkerSize, 0, False)
                    .CalcPoints(False)
                End With

                MfItem = New MfMake
                CopyStyle(MfItem, MfTemplate)
                With MfItem
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineColor = LineColor
                    For i = 0 To tcount - 1
                        .AddData(x(i), Sum(i))
                    Next i
                    .CalcPoints(False)
                End With
                ' The marker becomes a child of the mean line with MfParent pointing back to it,
                ' and both are registered on the page.
                MfItem.Children.Add(MfMarker, Nothing, Nothing, Nothing)
                MfMarker.MfParent = MfItem
                AddMfItem(MfMarker)
                AddMfItem(MfItem)
                myFunction.Children.Add(MfItem, Nothing, Nothing, Nothing)
                ' Without a source group, the output group's bounds come from GroupComplete(0, 0,
                ' 0, 0); with one, they equal the source group's X and Y range.
                If MfGroup Is Nothing Then
                    myFunction.GroupComplete(0, 0, 0, 0)
                Else
                    With MfGroup
                        myFunction.GroupComplete(.MinX, .MinY, .MaxX, .MaxY)
                    End With
                End If
                ' The new group is selected, added and made active, so it is the current object
                ' after the command.
                myFunction.Selected = True
                AddMfItem(myFunction)
                SetMfActive(myFunction, True)
            Else
                ' The band is one closed polygon: the Sum - RpMean edge from first to last X, then
                ' the Sum + RpMean edge back from last to first, closed by CloseData. In phase
                ' mode each edge angle passes through AngWrap before being mapped onto the Y span.
                If FillFlag Then
                    '塗りつぶし曲線を作成する
                    '新しく直線を作成する
                    MfItem = New MfMake
                    CopyStyle(MfItem, MfTemplate)
                    With MfItem
                        .FigType = FigTypeConstants.FIG_LINE
                        .LineColor = FillColor
                        .LineStyle = LineStyleConstants.Solid
                        .LineWidth = 1
                        .FillColor = FillColor
                        .FillStyle = FillStyleConstants.FSSolid
                        If bCalcSDXY Then
                            For i = 0 To tcount - 1
                                .AddData(x(i), UppYlim + (LowYlim - UppYlim) * (Math.PI + AngWrap(Sum(i) - RpMean(i))) / (2 * Math.PI))
                            Next i
                            For i = tcount - 1 To 0 Step -1
                                .AddData(x(i), UppYlim + (LowYlim - UppYlim) * (Math.PI + AngWrap(Sum(i) + RpMean(i))) / (2 * Math.PI))
                            Next i
                        Else
                            For i = 0 To tcount - 1
                                .AddData(x(i), Sum(i) - RpMean(i))
                            Next i
                            For i = tcount - 1 To 0 Step -1
                                .AddData(x(i), Sum(i) + RpMean(i))
                            Next i
                        End If
                        .CloseData()
                        .CalcPoints(False)
                        .Selected = True '再度塗りつぶし曲線を描画するのに必須である
                    End With
                    AddMfItem(MfItem)
                    ' When a source group exists, the band gets its own group carrying that
                    ' group's range, AutoRange and PicSizeClip.
                    If Not (MfGroup Is Nothing) Then
                        myFunction = New MfMake
                        myFunction.FigType = FigTypeConstants.FIG_GROUP
                        myFunction.Children.Add(MfItem, Nothing, Nothing, Nothing) '追加
                        With MfGroup
                            myFunction.GroupComplete(.MinX, .MinY, .MaxX, .MaxY)
                            myFunction.AutoRange = .AutoRange
                            myFunction.PicSizeClip = .PicSizeClip
                        End With
                        myFunction.Selected = True
                        AddMfItem(myFunction)
                    End If
                End If
                '平均値とエラーバーを描画する
                If Not (MfGroup Is Nothing) Then
                    ' A fresh myFunction is created here, so the group holding the band stays
                    ' separate from the group that will hold the bound and mean lines.
                    myFunction = New MfMake
                    myFunction.FigType = FigTypeConstants.FIG_GROUP
                End If
                '新しく直線を作成する
                '誤差の上限を表す折れ線を作成する
                If SDmode > 0 Then
                    ' The two bound lines use the first item's color, style and width; an
                    ' Invisible style is replaced by Solid so the new lines can be seen.
                    MfItem = New MfMake
                    CopyStyle(MfItem, MfTemplate)
                    With MfItem
                        .FigType = FigTypeConstants.FIG_LINE
                        .LineColor = LineColor
                        .LineStyle = LineStyle
                        .LineWidth = LineWidth
                        If .LineStyle = LineStyleConstants.Invisible Then
                            .LineStyle = LineStyleConstants.Solid
                        End If
                        ' As for the band, the angle is passed through AngWrap and mapped from
                        ' radians onto the UppYlim-to-LowYlim span.
                        If bCalcSDXY Then
                            For i = 0 To tcount - 1
                                .AddData(x(i), UppYlim + (LowYlim - UppYlim) * (Math.PI + AngWrap(Sum(i) - RpMean(i))) / (2 * Math.PI))
                            Next i
                        Else
                            For i = 0 To tcount - 1
                                .AddData(x(i), Sum(i) - RpMean(i))
                            Next i
                        End If
                        .CalcPoints(False)
                        .Selected = True '再度描画するのに必須
                    End With
                    AddMfItem(MfItem)
                    ' Lines go into myFunction only when a source group exists; otherwise they
                    ' remain loose page objects.
                    If Not (MfGroup Is Nothing) Then
                        myFunction.Children.Add(MfItem, Nothing, Nothing, Nothing)
                    End If
                    '新しく直線を作成する
                    '誤差の下限を表す折れ線を作成する
                    MfItem = New MfMake
                    CopyStyle(MfItem, MfTemplate)
                    With MfItem
                        .FigType = FigTypeConstants.FIG_LINE
                        .LineColor = LineColor
                        .LineStyle = LineStyle
                        .LineWidth = LineWidth
                        If .LineStyle = LineStyleConstants.Invisible Then
                            .LineStyle = LineStyleConstants.Solid
                        End If
                        If bCalcSDXY Then
                            For i = 0 To tcount - 1
                                .AddData(x(i), UppYlim + (LowYlim - UppYlim) * (Math.PI + AngWrap(Sum(i) + RpMean(i))) / (2 * Math.PI))
                            Next i
                        Else
                            For i = 0 To tcount - 1
                                .AddData(x(i), Sum(i) + RpMean(i))
                            Next i
                        End If
                        .CalcPoints(False)
                        .Selected = True '再度描画するのに必須
                    End With
                    AddMfItem(MfItem)
                    If Not (MfGroup Is Nothing) Then
                        myFunction.Children.Add(MfItem, Nothing, Nothing, Nothing)
                    End If
                End If
                '平均値を表す直線を作成
                MfItem = New MfMake
                ' The mean line is always created in this branch; in phase mode Sum is still in
                ' radians here and is mapped point by point.
                CopyStyle(MfItem, MfTemplate)
                With MfItem
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineColor = LineColor
                    .LineStyle = LineStyle
                    .LineWidth = LineWidth
                    If .LineStyle = LineStyleConstants.Invisible Then
                        .LineStyle = LineStyleConstants.Solid
                    End If
                    If bCalcSDXY Then
                        For i = 0 To tcount - 1
                            .AddData(x(i), UppYlim + (LowYlim - UppYlim) * (Math.PI + Sum(i)) / (2 * Math.PI))
                        Next i
                    Else
                        For i = 0 To tcount - 1
                            .AddData(x(i), Sum(i))
                        Next i
                    End If
                    .CalcPoints(False)
                    .Selected = True '再度描画するのに必須
                End With
                AddMfItem(MfItem)
                ' With a source group, the new group is completed with that group's range and made
                ' active; otherwise the mean line itself becomes the active object.
                If Not (MfGroup Is Nothing) Then
                    myFunction.Children.Add(MfItem, Nothing, Nothing, Nothing)
                    With MfGroup
                        myFunction.GroupComplete(.MinX, .MinY, .MaxX, .MaxY)
                        myFunction.AutoRange = .AutoRange
                        myFunction.PicSizeClip = .PicSizeClip
                    End With
                    myFunction.Selected = True
                    AddMfItem(myFunction)
                    SetMfActive(myFunction, True)
                Else
                    SetMfActive(MfItem, True)
                End If
            End If

            ' When the check box is set, the source lines are kept and only deselected; when it is
            ' cleared, they are removed from the page via RemoveMfItem.
            If DelOrg Then
                '元の直線の選択を解除
                For Each MfItem In MfCol
                    MfItem.Selected = False
                Next MfItem
            Else
                '元の直線を削除する．
                For Each MfItem In MfCol
                    RemoveMfItem(MfItem, True)
                Next MfItem
            End If
            ' Marks the document as modified and redraws once, after all objects have been added
            ' or removed.
            bEditFlag = True
            Redraw(False)
            DoMenuMeanYAxisSub = True
        End If
    End Function

    Private Sub MenuUnifyX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuUnifyX.Click
        StartMenuF2(eventSender, "")
        ' On Error Resume Next makes any error raised inside DoMenuUnifyXAxis continue at the next
        ' statement, so EndMenu still runs after StartMenuF2.
        On Error Resume Next
        DoMenuUnifyXAxis()
        EndMenu()
    End Sub

	
End Class
