Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class MfMake

    '*****************************************************

    ' 内部データ用ヒープ.
    ' 外部データ用ヒープ.
	'*****************************************************
	
	

	'*************************************************************************
	'参照
	'		frmMain.[ワークシート表示]メニュー
	'機能
    'データシート（XSheet）で選択した2つのオブジェクトの関係を
	'エクセル風に表示、再計算、変更ができる。
	'sRangeには、x方向、y方向範囲を記録してある。
	'	x方向最小値|x方向最大値|y方向最小値|y方向最大値|x方向座標方向最小値|x方向座標方向最大値|y方向座標方向最小値|y方向座標方向最大値
	'	|区切り
	'bLogX, bLogYはログ指定のフラグ
	'UndoPageObjが指定されている場合は、セットアップのアンドゥーが行なわれる。
	'戻り値
	'	編集した場合True, そうでない場合Falseを返す
	'*************************************************************************
    Public Function ShowDataSheet(Optional ByVal sRange As String = "", Optional ByVal bLogX As Boolean = False, Optional ByVal bLogY As Boolean = False, Optional ByVal UndoPageObj As MfPageObj = Nothing) As Boolean

        ' The result starts as False, so every early Exit Function reports "not edited"; True is
        ' set only after the edited data has been written back to the figure.
        ShowDataSheet = False
        ' Any run-time error jumps to errExit, which only restores the cursor, so a failure leaves
        ' the figure untouched unless the write-back had already started.
        On Error GoTo errExit
        ' With no data points there is nothing to show, so the sheet is never opened.
        If dn = 0 Then Exit Function

        ' For groups, n is the shared vertex count and m the number of child lines; both stay 0
        ' for a single object, and the test m = 0 below selects the single-object layout in every
        ' later step.
        Dim i As Integer, j As Integer, n As Integer, m As Integer
        ' Set when some child line's X values differ from the first child's, so each child needs
        ' its own X column instead of one shared X column.
        Dim bDirectEdit As Boolean
        Dim bNoRange As Boolean
        ' baseX and ratiX describe the figure's coordinate range, and offsetX and ratisX the range
        ' shown on the sheet; the same values are reused to map edited sheet values back, so they
        ' must not change between the two mappings.
        Dim baseX As Double, baseY As Double, ratiX As Double, ratiY As Double
        Dim offsetX As Double, offsetY As Double, ratisX As Double, ratisY As Double
        Dim bOK As Boolean, bSet As Boolean

        ' grpdatas is indexed (vertex, column), while datas is indexed (column, row), the order in
        ' which datas(0, 0) is handed to the sheet and read back.
        Dim grpdatas(,) As Single
        Dim datas(,) As Single
        Dim backs() As Single
        Dim nOS As Integer, nCol As Integer


        Dim child As MfMake
        ' 複数要素が含まれ各要素がそれぞれ非結合の場合の処理( 要素数が見つからないもの )
        If FigType = FigTypeConstants.FIG_GROUP Then
            ' Only a group with an empty FundType is handled as a set of separate lines here;
            ' other groups fall through with bOK still False.
            If Me.FundType = "" Then
                If Me.ChildrenCount = 1 Then
                    ' A group of one child is shown as that child alone, so its single-object
                    ' layout is used.
                    Return Children.Item(1).ShowDataSheet(sRange, bLogX, bLogY)
                End If
                For Each child In Children
                    ' A child that is not a line ends the whole call with False and no message.
                    If child.FigType <> FigTypeConstants.FIG_LINE Then
                        Exit Function
                    End If
                    ' The first child fixes n and stores its X values in backs as the reference
                    ' for the children that follow.
                    If n = 0 Then
                        n = child.DataCount
                        ReDim backs(n - 1)
                        For i = 0 To n - 1
                            backs(i) = child(i)
                        Next i
                    ElseIf n <> child.DataCount Then
                        ModMain.GMsgBox("グループ内の直線オブジェクトの頂点数が異なるときは、1つのデータシートに表示できません。" & "<BR>グループを個別化して実行するか、[クリップボードにコピー]コマンドを使ってください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                        Exit Function
                    ElseIf Not bDirectEdit Then
                        For i = 0 To n - 1
                            If backs(i) <> child(i) Then
                                bDirectEdit = True
                                Exit For
                            End If
                        Next i
                    End If
                    child = Nothing
                    m = m + 1
                Next
                ' i now serves as the column cursor into grpdatas.
                i = 0
                If bDirectEdit Then
                    ' c軸はないとする
                    ReDim grpdatas(n - 1, 2 * m - 1)
                    For Each child In Children
                        For j = 0 To n - 1
                            grpdatas(j, i) = child(j)
                            grpdatas(j, i + 1) = child.DataY(j)
                        Next j
                        i = i + 2
                        child = Nothing
                    Next
                Else
                    ' Column 0 holds the shared X values taken from the first child, and columns 1
                    ' to m hold each child's Y; for example, 3 children give 4 columns.
                    ReDim grpdatas(n - 1, m)
                    For Each child In Children
                        If i = 0 Then
                            For j = 0 To n - 1
                                grpdatas(j, 0) = child(j)
                            Next j
                            i = 1
                        End If
                        For j = 0 To n - 1
                            grpdatas(j, i) = child.DataY(j)
                        Next j
                        i = i + 1
                        child = Nothing
                    Next
                End If
                ' The group's raw data is editable, so bOK marks the direct-data path below.
                bOK = True
            End If
        End If

        Dim SheetFrm As frmSheet
        SheetFrm = New frmSheet

        ' A line is always edited through its raw data points.
        If FigType = FigTypeConstants.FIG_LINE Then
            bOK = True
        ElseIf FigType = FigTypeConstants.FIG_CURVE Then
            ' Cancel aborts. No edits the raw data (bOK True). Any other answer leaves bOK False,
            ' so the computed points zpx/zpy are shown instead, and the sheet can then only be
            ' viewed.
            Select Case CurveOutputMsgBox()
                Case MsgBoxResult.Cancel
                    Exit Function
                Case MsgBoxResult.No
                    bOK = True
            End Select
        End If

        ' A non-blank range string switches on the mapping from figure coordinates to the sheet's
        ' scale.
        If Len(Trim(sRange)) Then
            ' The eight fields are read in the order of the layout given in the header; reordering
            ' these calls would swap the meaning of the values.
            baseX = GetParamLine(sRange, "|")
            ' ratiX and ratiY hold the width of the figure range (maximum minus minimum), not the
            ' maximum.
            ratiX = GetParamLine(sRange, "|") - baseX
            baseY = GetParamLine(sRange, "|")
            ratiY = GetParamLine(sRange, "|") - baseY
            offsetX = GetParamLine(sRange, "|")
            ' ratisX and ratisY still hold the sheet maximum here; they become spans only inside
            ' each branch below, after any log conversion.
            ratisX = GetParamLine(sRange, "|")
            offsetY = GetParamLine(sRange, "|")
            ratisY = GetParamLine(sRange, "|")

            If bOK Then
                ' For a single object datas gets 2 columns of dn rows; for a group it gets 2m or m
                ' + 1 columns of n rows, matching grpdatas.
                If m = 0 Then
                    nOS = dn
                    ReDim datas(1, nOS - 1)
                Else
                    nOS = n
                    If bDirectEdit Then
                        ReDim datas(2 * m - 1, nOS - 1)
                    Else
                        ReDim datas(m, nOS - 1)
                    End If
                End If

                ' Linear mapping sheet = offset + span * (value - base) / range; for example, base
                ' 0, max 100, offset 0, sheet max 10 and a value of 50 give 0 + 10 * 50 / 100 = 5.
                If Not bLogX And Not bLogY Then
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    If m = 0 Then
                        For i = 0 To dn - 1
                            datas(0, i) = offsetX + ratisX * (dx(i) - baseX) / ratiX
                            datas(1, i) = offsetY + ratisY * (dy(i) - baseY) / ratiY
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To n - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = offsetX + ratisX * (grpdatas(i, j) - baseX) / ratiX
                                datas(j + 1, i) = offsetY + ratisY * (grpdatas(i, j + 1) - baseY) / ratiY
                            Next j
                        Next i
                    Else
                        For i = 0 To n - 1
                            datas(0, i) = offsetX + ratisX * (grpdatas(i, 0) - baseX) / ratiX
                            For j = 1 To m
                                datas(j, i) = offsetY + ratisY * (grpdatas(i, j) - baseY) / ratiY
                            Next j
                        Next i
                    End If

                ElseIf bLogX And Not bLogY Then
                    ' On a log X axis, the sheet bounds are turned into exponents first, so the
                    ' span becomes log10(max) - log10(min) and the result is 10 raised to the
                    ' interpolated exponent; the offset and maximum must be positive for Log10.
                    offsetX = System.Math.Log10(offsetX)
                    ratisX = System.Math.Log10(ratisX)
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    If m = 0 Then
                        For i = 0 To dn - 1
                            ' For example, sheet bounds 1 and 1000 give exponents 0 and 3, and a
                            ' value halfway through the figure range gives 10 ^ 1.5, about 31.6.
                            datas(0, i) = CDbl(10) ^ (offsetX + ratisX * (dx(i) - baseX) / ratiX)
                            datas(1, i) = offsetY + ratisY * (dy(i) - baseY) / ratiY
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To n - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = System.Math.Pow(CDbl(10), offsetX + ratisX * (grpdatas(i, j) - baseX) / ratiX)
                                datas(j + 1, i) = offsetY + ratisY * (grpdatas(i, j + 1) - baseY) / ratiY
                            Next j
                        Next i
                    Else
                        For i = 0 To n - 1
                            datas(0, i) = System.Math.Pow(CDbl(10), offsetX + ratisX * (grpdatas(i, 0) - baseX) / ratiX)
                            For j = 1 To m
                                datas(j, i) = offsetY + ratisY * (grpdatas(i, j) - baseY) / ratiY
                            Next j
                        Next i
                    End If

                ElseIf Not bLogX And bLogY Then
                    ' Same as the log X case, with the exponent conversion applied to Y only.
                    offsetY = System.Math.Log10(offsetY)
                    ratisY = System.Math.Log10(ratisY)
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    If m = 0 Then
                        For i = 0 To dn - 1
                            datas(0, i) = offsetX + ratisX * (dx(i) - baseX) / ratiX
                            datas(1, i) = CDbl(10) ^ (offsetY + ratisY * (dy(i) - baseY) / ratiY)
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To n - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = offsetX + ratisX * (grpdatas(i, j) - baseX) / ratiX
                                datas(j + 1, i) = System.Math.Pow(CDbl(10), offsetY + ratisY * (grpdatas(i, j + 1) - baseY) / ratiY)
                            Next j
                        Next i
                    Else
                        For i = 0 To n - 1
                            datas(0, i) = offsetX + ratisX * (grpdatas(i, 0) - baseX) / ratiX
                            For j = 1 To m
                                datas(j, i) = System.Math.Pow(CDbl(10), offsetY + ratisY * (grpdatas(i, j) - baseY) / ratiY)
                            Next j
                        Next i
                    End If

                Else
                    ' Both axes are logarithmic, so both offsets and both spans are converted to
                    ' exponents before the points are mapped.
                    offsetX = System.Math.Log10(offsetX)
                    ratisX = System.Math.Log10(ratisX)
                    offsetY = System.Math.Log10(offsetY)
                    ratisY = System.Math.Log10(ratisY)
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    If m = 0 Then
                        For i = 0 To dn - 1
                            datas(0, i) = CDbl(10) ^ (offsetX + ratisX * (dx(i) - baseX) / ratiX)
                            datas(1, i) = CDbl(10) ^ (offsetY + ratisY * (dy(i) - baseY) / ratiY)
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To n - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = System.Math.Pow(CDbl(10), offsetX + ratisX * (grpdatas(i, j) - baseX) / ratiX)
                                datas(j + 1, i) = System.Math.Pow(CDbl(10), offsetY + ratisY * (grpdatas(i, j + 1) - baseY) / ratiY)
                            Next j
                        Next i
                    Else
                        For i = 0 To n - 1
                            datas(0, i) = System.Math.Pow(CDbl(10), offsetX + ratisX * (grpdatas(i, 0) - baseX) / ratiX)
                            For j = 1 To m
                                datas(j, i) = System.Math.Pow(CDbl(10), offsetY + ratisY * (grpdatas(i, j) - baseY) / ratiY)
                            Next j
                        Next i
                    End If
                End If
            Else
                ' When AdjustZn returns True, the last computed point is left out of the sheet.
                If AdjustZn() Then
                    nOS = zn - 1
                Else
                    nOS = zn
                End If
                ReDim datas(1, nOS - 1)
                If Not bLogX And Not bLogY Then
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    For i = 0 To nOS - 1
                        ' The same mapping as the raw-data case, applied to the computed points
                        ' zpx/zpy.
                        datas(0, i) = offsetX + ratisX * (zpx(i) - baseX) / ratiX
                        datas(1, i) = offsetY + ratisY * (zpy(i) - baseY) / ratiY
                    Next i
                ElseIf bLogX And Not bLogY Then
                    offsetX = System.Math.Log10(offsetX)
                    ratisX = System.Math.Log10(ratisX)
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    For i = 0 To nOS - 1
                        datas(0, i) = CDbl(10) ^ (offsetX + ratisX * (zpx(i) - baseX) / ratiX)
                        datas(1, i) = offsetY + ratisY * (zpy(i) - baseY) / ratiY
                    Next i
                ElseIf Not bLogX And bLogY Then
                    offsetY = System.Math.Log10(offsetY)
                    ratisY = System.Math.Log10(ratisY)
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    For i = 0 To nOS - 1
                        datas(0, i) = offsetX + ratisX * (zpx(i) - baseX) / ratiX
                        datas(1, i) = CDbl(10) ^ (offsetY + ratisY * (zpy(i) - baseY) / ratiY)
                    Next i
                Else
                    offsetX = System.Math.Log10(offsetX)
                    ratisX = System.Math.Log10(ratisX)
                    offsetY = System.Math.Log10(offsetY)
                    ratisY = System.Math.Log10(ratisY)
                    ratisX = ratisX - offsetX
                    ratisY = ratisY - offsetY
                    For i = 0 To nOS - 1
                        datas(0, i) = CDbl(10) ^ (offsetX + ratisX * (zpx(i) - baseX) / ratiX)
                        datas(1, i) = CDbl(10) ^ (offsetY + ratisY * (zpy(i) - baseY) / ratiY)
                    Next i
                End If
            End If
        Else
            ' Without a range, raw values are copied unchanged, and bNoRange skips the reverse
            ' mapping after editing.
            bNoRange = True
            If bOK Then
                If m = 0 Then
                    nOS = dn
                    ReDim datas(1, nOS - 1)
                    For i = 0 To dn - 1
                        datas(0, i) = dx(i)
                        datas(1, i) = dy(i)
                    Next i
                Else
                    nOS = n
                    If bDirectEdit Then
                        ReDim datas(2 * m - 1, nOS - 1)
                        For i = 0 To n - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = grpdatas(i, j)
                                datas(j + 1, i) = grpdatas(i, j + 1)
                            Next j
                        Next i
                    Else
                        ReDim datas(m, nOS - 1)
                        For i = 0 To n - 1
                            datas(0, i) = grpdatas(i, 0)
                            For j = 1 To m
                                datas(j, i) = grpdatas(i, j)
                            Next j
                        Next i
                    End If
                End If
            Else
                ' The same point count rule as the ranged case applies to the unmapped computed
                ' points.
                If AdjustZn() Then
                    nOS = zn - 1
                Else
                    nOS = zn
                End If
                ReDim datas(1, nOS - 1)
                For i = 0 To nOS - 1
                    datas(0, i) = zpx(i)
                    datas(1, i) = zpy(i)
                Next i
            End If
        End If

        ' The sheet is cleared to nOS rows and the column count of the chosen layout before datas
        ' is loaded.
        With SheetFrm.XSheet1
            If m = 0 Then
                .Clear(nOS, 2, False)
                ' The last two arguments are the upper bounds of the column and row indexes of
                ' datas, not counts.
                .SetDataNoExchange(datas(0, 0), 1, nOS - 1)
                .ColStrs(0) = "X座標"
                .ColStrs(1) = "Y座標"
            ElseIf bDirectEdit Then
                .Clear(nOS, 2 * m, False)
                .SetDataNoExchange(datas(0, 0), 2 * m - 1, nOS - 1)
                For i = 0 To 2 * m - 1 Step 2
                    ' i is even, so i / 2 + 1 numbers the pairs from 1; for example, i = 2 gives
                    ' the headers X座標(2) and Y座標(2).
                    .ColStrs(i) = "X座標(" & i / 2 + 1 & ")"
                    .ColStrs(i + 1) = "Y座標(" & i / 2 + 1 & ")"
                Next i
            Else
                .Clear(nOS, m + 1, False)
                .SetDataNoExchange(datas(0, 0), m, nOS - 1)
                .ColStrs(0) = "X座標"
                For i = 1 To m
                    .ColStrs(i) = "Y座標(" & i & ")"
                Next i
            End If
            ' RowCount and ColCount are read back from the sheet after editing, so the data that
            ' comes back may have a different number of rows than was loaded.
            .ShrinkableRow = True
        End With

        ' Both menus are hidden first; the choice below decides which menus become visible again.
        SheetFrm.MenuModify.Visible = False
        SheetFrm.MenuProcess.Visible = False
        modMain.CenterAlign(SheetFrm, DLG_VERTPOS.DVP_Center)

        If bOK Then
            ' Result 0 edits the figure through the sheet, 1 opens the sheet without writing back,
            ' and any other result cancels with False.
            Select Case ModMain.ChooseBox("", "編集する(&E)*|ワークシート上での変更が図形に反映されます。", "編集しない(&N)|ワークシート上での変更は図形に反映されません。", "キャンセル#")
                Case 0
                    SheetFrm.MenuCalc.Visible = True
                Case 1
                    ' Clearing bOK sends this case into the view-only path below.
                    bOK = False
                    SheetFrm.MenuCalc.Visible = True
                    SheetFrm.MenuProcess.Visible = True
                Case Else
                    Exit Function
            End Select
        Else
            SheetFrm.MenuProcess.Visible = True
        End If

        ' A view-only sheet is shown without a dialog and disposes of itself when closed; the
        ' function returns False at once, so nothing on it ever reaches the figure.
        If bOK = False Then
            SheetFrm.UnloadOnClose = True
            SheetFrm.Show()
            Exit Function
        End If

        ' The dialog blocks until the user closes it, so everything below sees the final contents
        ' of the sheet.
        SheetFrm.ShowDialog()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        With SheetFrm.XSheet1

            ' datas is resized from the sheet's current size, because rows may have been added or
            ' removed during editing.
            nCol = .ColCount
            nOS = .RowCount
            ReDim datas(nCol - 1, nOS - 1)
            ' datas(0, 0) is passed as the start of the block that receives the values, in the
            ' same column-first order used when loading.
            .GetDataNoExChange(datas(0, 0))
            SheetFrm.Close()

            ' The inverse mapping uses the offsets and spans exactly as they were converted before
            ' display, including the exponents on log axes.
            If Not bNoRange Then
                If Not bLogX And Not bLogY Then
                    If m = 0 Then
                        For i = 0 To nOS - 1
                            ' The inverse of the linear mapping is value = base + range * (sheet -
                            ' offset) / span; for example, 5 maps back to 0 + 100 * 5 / 10 = 50.
                            datas(0, i) = baseX + ratiX * (datas(0, i) - offsetX) / ratisX
                            datas(1, i) = baseY + ratiY * (datas(1, i) - offsetY) / ratisY
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To nOS - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = baseX + ratiX * (datas(j, i) - offsetX) / ratisX
                                datas(j + 1, i) = baseY + ratiY * (datas(j + 1, i) - offsetY) / ratisY
                            Next j
                        Next i
                    Else
                        For i = 0 To nOS - 1
                            datas(0, i) = baseX + ratiX * (datas(0, i) - offsetX) / ratisX
                            For j = 1 To m
                                datas(j, i) = baseY + ratiY * (datas(j, i) - offsetY) / ratisY
                            Next j
                        Next i
                    End If

                ElseIf bLogX And Not bLogY Then
                    If m = 0 Then
                        For i = 0 To nOS - 1
                            ' On a log axis, the sheet value's log10 is interpolated back; for
                            ' example, 31.6 gives 1.5, and 0 + 100 * (1.5 - 0) / 3 = 50.
                            datas(0, i) = baseX + ratiX * (System.Math.Log10(CDbl(datas(0, i))) - offsetX) / ratisX
                            datas(1, i) = baseY + ratiY * (datas(1, i) - offsetY) / ratisY
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To nOS - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = baseX + ratiX * (System.Math.Log10(CDbl(datas(j, i))) - offsetX) / ratisX
                                datas(j + 1, i) = baseY + ratiY * (datas(j + 1, i) - offsetY) / ratisY
                            Next j
                        Next i
                    Else
                        For i = 0 To nOS - 1
                            datas(0, i) = baseX + ratiX * (System.Math.Log10(CDbl(datas(0, i))) - offsetX) / ratisX
                            For j = 1 To m
                                datas(j, i) = baseY + ratiY * (datas(j, i) - offsetY) / ratisY
                            Next j
                        Next i
                    End If

                ElseIf Not bLogX And bLogY Then
                    If m = 0 Then
                        For i = 0 To nOS - 1
                            datas(0, i) = baseX + ratiX * (datas(0, i) - offsetX) / ratisX
                            datas(1, i) = baseY + ratiY * (System.Math.Log10(CDbl(datas(1, i))) - offsetY) / ratisY
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To nOS - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = baseX + ratiX * (datas(j, i) - offsetX) / ratisX
                                datas(j + 1, i) = baseY + ratiY * (System.Math.Log10(CDbl(datas(j + 1, i))) - offsetY) / ratisY
                            Next j
                        Next i
                    Else
                        For i = 0 To nOS - 1
                            datas(0, i) = baseX + ratiX * (datas(0, i) - offsetX) / ratisX
                            For j = 1 To m
                                datas(j, i) = baseY + ratiY * (System.Math.Log10(CDbl(datas(j, i))) - offsetY) / ratisY
                            Next j
                        Next i
                    End If

                Else
                    If m = 0 Then
                        For i = 0 To nOS - 1
                            datas(0, i) = baseX + ratiX * (System.Math.Log10(CDbl(datas(0, i))) - offsetX) / ratisX
                            datas(1, i) = baseY + ratiY * (System.Math.Log10(CDbl(datas(1, i))) - offsetY) / ratisY
                        Next i
                    ElseIf bDirectEdit Then
                        For i = 0 To nOS - 1
                            For j = 0 To 2 * m - 1 Step 2
                                datas(j, i) = baseX + ratiX * (System.Math.Log10(CDbl(datas(j, i))) - offsetX) / ratisX
                                datas(j + 1, i) = baseY + ratiY * (System.Math.Log10(CDbl(datas(j + 1, i))) - offsetY) / ratisY
                            Next j
                        Next i
                    Else
                        For i = 0 To nOS - 1
                            datas(0, i) = baseX + ratiX * (System.Math.Log10(CDbl(datas(0, i))) - offsetX) / ratisX
                            For j = 1 To m
                                datas(j, i) = baseY + ratiY * (System.Math.Log10(CDbl(datas(j, i))) - offsetY) / ratisY
                            Next j
                        Next i
                    End If
                End If
            End If

            ' A change is detected either by a different row count or by the first point whose
            ' value differs; the comparison is exact.
            If m = 0 Then

                If dn <> nOS Then
                    bSet = True
                Else
                    For i = 0 To dn - 1
                        If dx(i) <> datas(0, i) Or dy(i) <> datas(1, i) Then
                            bSet = True
                            Exit For
                        End If
                    Next i
                End If
            Else
                ' Each child is compared with its own column pair, and j moves by 2 per child in
                ' the same child order that built the columns.
                If bDirectEdit Then
                    If n <> nOS Then
                        bSet = True
                    Else
                        j = 0
                        For Each child In Children
                            For i = 0 To n - 1
                                If child(i) <> datas(j, i) Or child.DataY(i) <> datas(j + 1, i) Then
                                    bSet = True
                                    Exit For
                                End If
                            Next i
                            child = Nothing
                            If bSet Then Exit For
                            j = j + 2
                        Next
                    End If
                Else
                    ' Each child's X is compared with the shared column 0 and its Y with column j,
                    ' starting at column 1.
                    If n <> nOS Then
                        bSet = True
                    Else
                        j = 1
                        For Each child In Children
                            For i = 0 To n - 1
                                If child(i) <> datas(0, i) Or child.DataY(i) <> datas(j, i) Then
                                    bSet = True
                                    Exit For
                                End If
                            Next i
                            child = Nothing
                            If bSet Then Exit For
                            j = j + 1
                        Next
                    End If
                End If
            End If
        End With

        System.Windows.Forms.Cursor.Current = Cursors.Default

        If bSet Then
            ' The user confirms before anything is written; No, or the absence of any change,
            ' returns False with the figure unchanged.
            If ModMain.GMsgBox("ワークシートでの変更をオブジェクトに反映させますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then Exit Function
        Else
            Exit Function
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The undo state is recorded before the data is overwritten; a supplied page object is
        ' recorded in place of the default.
        If UndoPageObj Is Nothing Then
            frmMain.SetUndo(Nothing)
        Else
            frmMain.SetUndoBy(UndoPageObj)
        End If

        If m = 0 Then
            ' The loop below runs to dn, so it depends on SetDataCount having resized the data to
            ' nOS points.
            Call SetDataCount(nOS)
            For i = 0 To dn - 1
                dx(i) = datas(0, i)
                dy(i) = datas(1, i)
            Next i
            ' The computed points are rebuilt from the new data, so zpx/zpy match the edited
            ' values.
            Call CalcPoints(False)
        ElseIf bDirectEdit Then
            j = 0
            For Each child In Children
                ' Each child is resized to the sheet's row count and filled from its own column
                ' pair, so children may now have different X values.
                child.SetDataCount(nOS)
                For i = 0 To nOS - 1
                    child(i) = datas(j, i)
                    child.DataY(i) = datas(j + 1, i)
                Next i
                child.CalcPoints(False)
                child = Nothing
                j = j + 2
            Next
        Else
            ' Every child receives the same X values from column 0, with its Y taken from the next
            ' column.
            j = 1
            For Each child In Children
                child.SetDataCount(nOS)
                For i = 0 To nOS - 1
                    child(i) = datas(0, i)
                    child.DataY(i) = datas(j, i)
                Next i
                child.CalcPoints(False)
                child = Nothing
                j = j + 1
            Next
        End If

        ' The edit flag and the redraw are set only after a successful write-back.
        ShowDataSheet = True
        frmMain.bEditFlag = True
        frmMain.Redraw(False)

' The result is reached both by normal completion and by errors, so the only work done here is
' resetting the cursor.
errExit:
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Function


    ''' <summary>
    ''' Maps an evaluator error code from 1 to 12 to its English message; any other code, including
    ''' 0, gives an empty string.
    ''' </summary>
    Private Function EvalErrorMessage(ByVal Index As Integer) As String

        Select Case Index
            Case 1
                EvalErrorMessage = "invalid usage of []"
            Case 2
                EvalErrorMessage = "invalid expression"
            Case 3
                EvalErrorMessage = "invalid usage of ()"
            Case 4
                EvalErrorMessage = "invalid usage of ="
            Case 5
                EvalErrorMessage = "undefined function"
            Case 6
                EvalErrorMessage = "invalid complex paremeter(s)"
            Case 7
                EvalErrorMessage = "invalied number of parameters"
            Case 8
                EvalErrorMessage = "invalid parameter value(s)"
            Case 9
                EvalErrorMessage = "too much variables"
            Case 10
                EvalErrorMessage = "invalid variable name"
            Case 11
                EvalErrorMessage = "uninitialized variable"
            Case 12
                EvalErrorMessage = "no expression"
            Case Else
                EvalErrorMessage = ""
        End Select

    End Function


    ''' <summary>
    ''' Checks whether every child of an ungrouped-type group lies on the chain that starts at the
    ''' first child's MfHead; a non-group, a non-empty FundType or a group without children returns
    ''' False.
    ''' </summary>
    Public Function IsGroupAllConnected() As Boolean

        Dim child As MfMake

        ' Errors are ignored, so a Nothing head or link ends the walk without raising an error.
        On Error Resume Next

        If FigType <> FigTypeConstants.FIG_GROUP Then Exit Function
        If FundType <> "" Then Exit Function
        If ChildrenCount() = 0 Then Exit Function

        ' Every child is marked first; walking the chain clears the mark on each object reached,
        ' so any child still marked was not reached.
        For Each child In Children
            child.Operated = True
        Next

        ' The chain is followed through MfNext until it reaches Nothing; the Operated flags stay
        ' changed after the call.
        child = Children.Item(1).MfHead
        Do
            child.Operated = False
            child = child.MfNext
        Loop Until child Is Nothing

        ' Any child not reached by the walk means the group is not one connected chain.
        For Each child In Children
            If child.Operated Then Exit Function
        Next

        Return True

    End Function


    ''' <summary>
    ''' Works like IsGroupAllConnected, except that the walk also requires every object on the chain
    ''' to be a line.
    ''' </summary>
    Public Function IsGroupAllConnectedLines() As Boolean

        Dim child As MfMake

        On Error Resume Next

        If FigType <> FigTypeConstants.FIG_GROUP Then Exit Function
        If FundType <> "" Then Exit Function
        If ChildrenCount() = 0 Then Exit Function

        For Each child In Children
            child.Operated = True
        Next

        child = Children.Item(1).MfHead
        Do
            ' The walk stops at the first object that is not a line, so that object and any
            ' children after it stay marked and the result is False.
            If child.FigType <> FigTypeConstants.FIG_LINE Then Exit Do
            child.Operated = False
            child = child.MfNext
        Loop Until child Is Nothing

        For Each child In Children
            If child.Operated Then Exit Function
        Next

        Return True

    End Function


    ''' <summary>
    ''' Linearly interpolates Y at X over the computed points, searching segments from nStartIndex
    ''' forward when nDirection &gt; 0 and backward otherwise; nStartIndex is updated so repeated
    ''' calls can continue the scan.
    ''' </summary>
    Public Function QueryY(ByVal X As Single, ByRef nStartIndex As Integer, ByVal nDirection As Integer) As Single

        Dim i As Integer

        ' The value -1.0E+33 is returned when no segment contains X.
        QueryY = -1.0E+33

        If nDirection > 0 Then
            For i = nStartIndex To zn - 2
                ' A segment contains X when X lies between its ends, inclusive, which makes the
                ' product at most 0; vertical segments are skipped to avoid dividing by zero.
                If (zpx(i) - X) * (zpx(i + 1) - X) <= 0.0# AndAlso zpx(i) <> zpx(i + 1) Then
                    ' For example, points (0, 0) and (10, 20) with X = 2.5 give (0 * 7.5 + 20 *
                    ' 2.5) / 10 = 5.
                    QueryY = (zpy(i) * (zpx(i + 1) - X) + zpy(i + 1) * (X - zpx(i))) / (zpx(i + 1) - zpx(i))
                    ' The next forward search resumes at the segment after the match.
                    nStartIndex = i + 1
                    Exit For
                End If
            Next i
            ' The loop only ends past zn - 2 when nothing matched, and zn then marks the forward
            ' scan as exhausted.
            If i > zn - 2 Then nStartIndex = zn
        Else
            ' The backward search reads zpx(i + 1), so nStartIndex must be at most zn - 2 here.
            For i = nStartIndex To 0 Step -1
                If (zpx(i) - X) * (zpx(i + 1) - X) <= 0.0# AndAlso zpx(i) <> zpx(i + 1) Then
                    QueryY = (zpy(i) * (zpx(i + 1) - X) + zpy(i + 1) * (X - zpx(i))) / (zpx(i + 1) - zpx(i))
                    ' The next backward search resumes at the segment before the match.
                    nStartIndex = i - 1
                    Exit For
                End If
            Next i
            ' -1 marks the backward scan as exhausted.
            If i < 0 Then nStartIndex = -1
        End If

    End Function


    ''' <summary>
    ''' Returns the first segment index whose X extent contains X, or -1 if none does.
    ''' </summary>
    Public Function QueryIndexFromX(ByVal X As Single) As Integer
        Dim i As Integer
        For i = 0 To zn - 2
            ' The test is inclusive, so an X on a shared vertex gives the earlier segment; for
            ' example, zpx 0, 5, 10 with X = 5 gives 0.
            If (zpx(i) - X) * (zpx(i + 1) - X) <= 0.0# Then
                QueryIndexFromX = i
                Exit Function
            End If
        Next i
        ' -1 is also returned when there are fewer than two points.
        QueryIndexFromX = -1
    End Function


End Class
