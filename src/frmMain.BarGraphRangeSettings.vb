' Three frmMain procedures that change groups of MfMake drawing objects. The first applies one
' axis range, one bar style and one even spacing to every bar graph in a group through the
' frmBarGraphs dialog. The second replaces a group of bar graphs with a single bar that holds
' their mean and a chosen spread measure. The third cuts selected line objects into pieces of a
' fixed vertex count. Each procedure calls SetUndo(Nothing) before it touches any object, and
' afterwards calls Redraw(False) and sets bEditFlag so the document counts as changed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    '編集を施し、保存すべき変更があることを表すデータ

    '-------------------------------
    ' 棒グラフ一括設定
    Private Sub DoSetBarGraphRange(ByVal bgg As MfMake)
        ' Works in stages: compare every pair of bars, order the bars by position, collect the
        ' appearance they share, fill the dialog, read it back, and apply the values only if
        ' something changed. A setting that differs between bars becomes -1 (numbers) or
        ' vbNullString (strings), so the dialog shows it blank or indeterminate and the bars keep
        ' their own value.
        Dim ic, i, j As Integer
        ' The equal and diff flags are independent: with MinX values 0, 0, 5 both minx_equal and
        ' minx_diff end up True. Coordinates are compared after rounding to 3 decimals.
        Dim minx_equal, miny_equal, minx_diff, miny_diff, range_diff As Boolean
        Dim ValueMin, ValueMax As String
        Dim ord1 As Integer()
        Dim bflag As Boolean()
        Dim smin1 As Single
        Dim jmin As Integer
        Dim sx, sy, ox, oy As Single
        Dim sdwidth, araidx, distance, comment As String
        Dim bgwidth, bgstyle, bgcirc, bg3d As Integer
        Dim zukei As String
        Dim chg As Boolean
        Dim sbgmin As String
        Dim ox1, oy1, sx1, sy1, stx, sty As Single
        Dim mfBar As MfMake
        Dim mfStretch As MfMake

        Dim dlg As Form
        Dim dlg1ptn As DLG_VERTPOS
        Dim dlg3 As frmBarGraphs


        '棒グラフオブジェクトの数のチェック
        ic = bgg.ChildrenCount
        ' Two bars are the least that can work, since the spacing step reads ord1(1) and ord1(2).
        If ic < 2 Then Exit Sub

        'すべての棒グラフの最小値と最大値が等しいことのチェック
        With bgg
            ' Visits each unordered pair once; with three bars the pairs are (1,2), (1,3), (2,3).
            For i = 1 To ic - 1
                For j = i + 1 To ic
                    If Round(.Children(i).MinX, 3) = Round(.Children(j).MinX(), 3) Then
                        minx_equal = True
                    Else
                        minx_diff = True
                    End If
                    If Round(.Children(i).MinY, 3) = Round(.Children(j).MinY(), 3) Then
                        miny_equal = True
                    Else
                        miny_diff = True
                    End If


                    ' BGMin and BGMax are compared as exact strings, not as rounded numbers.
                    If .Children(i).BGMin <> .Children(j).BGMin Then
                        range_diff = True
                        Exit For
                    End If
                    If .Children(i).BGMax <> .Children(j).BGMax Then
                        range_diff = True
                        Exit For
                    End If
                Next j
            Next i
        End With

        If range_diff Then
            GMsgBox("軸の最小値と最大値が異なる棒グラフの軸とスタイルを一括して設定することはできません。", _
                    MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If


        '最小値の順位の算出
        ReDim ord1(ic), bflag(ic)
        ' The identity order stays in use when neither sort below runs, that is when some pair
        ' shares MinX and some pair shares MinY.
        For i = 1 To ic : ord1(i) = i : Next i

        With bgg
            ' A selection sort runs only when no two bars share MinX (or, failing that, MinY);
            ' bflag marks bars already placed. Example: MinX values 5, 1, 3 give ord1 = 2, 3, 1.
            If minx_diff And Not minx_equal Then
                For i = 1 To ic
                    smin1 = 1.0E+33!
                    For j = 1 To ic
                        If Not bflag(j) Then
                            If .Children(j).MinX < smin1 Then
                                smin1 = .Children(j).MinX
                                jmin = j
                            End If
                        End If
                    Next j
                    bflag(jmin) = True
                    ord1(i) = jmin
                Next i
            ElseIf miny_diff And Not miny_equal Then
                For i = 1 To ic
                    smin1 = 1.0E+33!
                    For j = 1 To ic
                        If Not bflag(j) Then
                            If .Children(j).MinY < smin1 Then
                                smin1 = .Children(j).MinY
                                jmin = j
                            End If
                        End If
                    Next j
                    bflag(jmin) = True
                    ord1(i) = jmin
                Next i
            End If
        End With

        'すべての単独の棒グラフの外観は等しいことのチェック
        With bgg
            ' The first bar's values are the reference, and any later bar that differs replaces
            ' them with the "mixed" marker.
            sx = Round(.Children(1).SizeX, 3)
            sy = Round(.Children(1).SizeY, 3)
            sdwidth = .Children(1).BGStdWidth
            ' BGStyle is a bit field: the low two bits pick one of three bar types (optType 0 to
            ' 2), and 128, 256 and 512 are single flags. Each masked value is 0 or its mask, so
            ' the -1 marker cannot clash with a real value.
            bgwidth = .Children(1).BGStyle And 3
            bgcirc = .Children(1).BGStyle And 128
            bgstyle = .Children(1).BGStyle And 256
            bg3d = .Children(1).BGStyle And 512
            zukei = .Children(1).BGZukei
            comment = .Children(1).CommentStr

            For i = 2 To ic
                mfBar = .Children(i)
                If Round(mfBar.SizeX, 3) <> sx Then sx = -1
                If Round(mfBar.SizeY, 3) <> sy Then sy = -1

                If mfBar.BGStdWidth <> sdwidth Then sdwidth = vbNullString
                If (mfBar.BGStyle And 3) <> bgwidth Then bgwidth = -1
                If (mfBar.BGStyle And 128) <> bgcirc Then bgcirc = -1
                If (mfBar.BGStyle And 256) <> bgstyle Then bgstyle = -1
                If (mfBar.BGStyle And 512) <> bg3d Then bg3d = -1
                If mfBar.BGZukei <> zukei Then zukei = vbNullString
                If mfBar.CommentStr <> comment Then comment = vbNullString
            Next i
        End With

        '棒グラフ間の最小間隔の度数を求める
        With bgg
            ' The gap is the step in position between neighbours in sorted order, and it becomes
            ' -1 unless every step is equal. MinX 0, 10, 20 gives ox = 10; MinX 0, 10, 25 gives ox
            ' = -1.
            ox = Round(.Children(ord1(2)).MinX - .Children(ord1(1)).MinX, 3)
            oy = Round(.Children(ord1(2)).MinY - .Children(ord1(1)).MinY, 3)

            For i = 3 To ic
                j = i - 1
                If Round(.Children(ord1(i)).MinX - .Children(ord1(j)).MinX, 3) <> ox Then ox = -1
                If Round(.Children(ord1(i)).MinY - .Children(ord1(j)).MinY, 3) <> oy Then oy = -1
            Next i
        End With


        'ダイアログボックスの初期設定
        dlg = frmBarGraphs
        dlg1ptn = DLG_VERTPOS.DVP_Center
        CenterAlign(dlg, dlg1ptn)

        dlg3 = frmBarGraphs

        With bgg
            ValueMin = .Children(1).BGMin
            ValueMax = .Children(1).BGMax
        End With
        With dlg3
            .txtMin.Text = ValueMin
            .txtMax.Text = ValueMax
            .txtSDWidth.Text = sdwidth
            ' If any style part is mixed, every style control is disabled and bgwidth is forced to
            ' -1. That single marker later skips both reading and applying the style.
            If bgwidth < 0 Or bgcirc < 0 Or bgstyle < 0 Or bg3d < 0 Then
                bgwidth = -1
                For i = 0 To 2
                    .optType(i).Checked = False
                    .optType(i).Enabled = False
                Next i
                .chkNegative.CheckState = CheckState.Indeterminate
                .chkNegative.Enabled = False
                .chkCircle.CheckState = CheckState.Indeterminate
                .chkCircle.Enabled = False
                .imcMarker.Enabled = False
                .Zukei = ""
                .chk3D.CheckState = CheckState.Indeterminate
                .chk3D.Enabled = False
            Else
                For i = 0 To 2
                    ' The option index is the value of the two low style bits.
                    .optType(i).Checked = (bgwidth And 3) = i
                    .optType(i).Enabled = True
                Next i
                ' chkNegative shows the 128 bit, chkCircle the 256 bit and chk3D the 512 bit; the
                ' marker picker is usable only while chkCircle is checked.
                .chkNegative.Checked = (bgcirc = 128)
                .chkNegative.Enabled = True
                .chkCircle.Checked = (bgstyle = 256)
                .chkCircle.Enabled = True
                .imcMarker.Enabled = .chkCircle.Checked
                .Zukei = zukei
                .chk3D.Checked = (bg3d = 512)
                .chk3D.Enabled = True
                ' The comment text travels through cmd3D.Tag, so the dialog can edit it and hand
                ' it back after closing.
                .cmd3D.Tag = comment
            End If
        End With

        ' When no two bars share MinX the bars are treated as side by side. Width is the common
        ' SizeX, and distance is the free space between one bar's end and the next bar's start, ox
        ' - sx; for example sx = 8 and ox = 10 give 2. Otherwise the same is done with SizeY and
        ' MinY. Fields stay empty when the size or gap is mixed.
        If Not minx_equal Then
            If sx >= 0 Then
                araidx = sx
                If ox >= 0 Then
                    distance = ox - sx
                End If
            End If
        Else
            If sy >= 0 Then
                araidx = sy
                If oy >= 0 Then
                    distance = oy - sy
                End If
            End If
        End If
        dlg3.txtWidth.Text = araidx
        dlg3.txtDistance.Text = distance

        'ダイアログボックスのロード
        dlg3.ShowDialog(Me)
        ' Lets pending window messages be handled after the modal dialog closes and before the
        ' objects change.
        Application.DoEvents()


        '戻り値により対応した処理を行う
        With dlg3
            ' Every field is compared with the value that was shown, and any difference sets chg.
            ' Closing with anything but OK leaves chg False, so nothing is applied.
            If .DialogResult = Windows.Forms.DialogResult.OK Then
                If .txtMin.Text <> ValueMin Then
                    ValueMin = .txtMin.Text
                    chg = True
                End If
                If .txtMax.Text <> ValueMax Then
                    ValueMax = .txtMax.Text
                    chg = True
                End If
                ' sbgmin serves here only as a scratch holder for trimmed text.
                sbgmin = Trim(.txtSDWidth.Text)
                If sbgmin <> sdwidth Then
                    sdwidth = sbgmin
                    chg = True
                End If
                If .txtWidth.Text <> araidx Then
                    araidx = .txtWidth.Text
                    chg = True
                End If
                sbgmin = Trim(.txtDistance.Text)
                If sbgmin <> distance Then
                    distance = sbgmin
                    chg = True
                End If


                ' The style is read back only when it was shown enabled; j becomes the index of
                ' the checked option.
                If bgwidth >= 0 Then
                    For i = 0 To 2
                        If .optType(i).Checked Then j = i
                    Next i
                    If j <> bgwidth Then
                        bgwidth = j
                        chg = True
                    End If

                    If .chkNegative.Checked Then
                        j = 128
                    Else
                        j = 0
                    End If
                    If j <> bgcirc Then
                        bgcirc = j
                        chg = True
                    End If

                    If .chkCircle.Checked Then
                        j = 256
                    Else
                        j = 0
                    End If
                    If j <> bgstyle Then
                        bgstyle = j
                        chg = True
                    End If

                    If .Zukei <> zukei Then
                        zukei = .Zukei
                        chg = True
                    End If
                    If .chk3D.Checked Then
                        j = 512
                    Else
                        j = 0
                    End If
                    If j <> bg3d Then
                        bg3d = j
                        chg = True
                    End If
                    If CStr(.cmd3D.Tag) <> comment Then
                        comment = CStr(.cmd3D.Tag)
                        chg = True
                    End If
                Else
                    ' A mixed style stays marked, so the apply loop leaves each bar's style alone.
                    bgwidth = -1
                End If


            End If
        End With

        'アンドゥ情報の作成
        If chg Then
            ' The undo snapshot is taken before any child is modified.
            Call SetUndo(Nothing)

            'グループオブジェクトの設定値の変更
            For Each mfBar In bgg.Children
                ' Min and max are written to every bar; they hold either the edited text or the
                ' first bar's original values.
                mfBar.BGMin = ValueMin
                mfBar.BGMax = ValueMax

                With mfBar
                    ' An empty width means mixed or cleared, so each bar keeps its own value.
                    If Len(sdwidth) > 0 Then
                        .BGStdWidth = sdwidth
                    End If

                    If bgwidth >= 0 Then
                        ' BGStyle is rebuilt from the four parts alone, so any other bits the bar
                        ' had become 0.
                        .BGStyle = bgwidth Or bgcirc Or bgstyle Or bg3d
                        .BGZukei = zukei
                        .CommentStr = comment
                    End If
                    UpdateBarGraph(mfBar)
                End With
            Next

            With bgg
                '外形寸法間隔の変更
                If Not minx_equal Then
                    If Len(araidx) > 0 And Len(distance) > 0 Then
                        ' If the entered width and distance equal the current common values, the
                        ' jump leaves the geometry as it is. When sx or ox was -1 this test cannot
                        ' match, so the layout is applied.
                        If Eval(araidx).Real = sx And Eval(distance).Real = ox - sx Then GoTo LineExit1
                        ' Bars are laid out in sorted order from the first bar's MinX, each
                        ' stretched to width sx, with each following bar starting sx + ox further
                        ' on. With stx = 0, sx = 8 and ox = 2, the bars span 0–8, 10–18 and 20–28.
                        sx = Eval(araidx).Real
                        ox = Eval(distance).Real
                        stx = .Children(ord1(1)).MinX()
                        For i = 1 To ic
                            mfBar = .Children(ord1(i))
                            ' mfStretch refers to the same object as mfBar. StretchGroup receives
                            ' the current extent and a target whose X span is stx to stx + sx,
                            ' while the Y span is unchanged.
                            mfStretch = mfBar
                            ox1 = mfStretch.MinX() : oy1 = mfStretch.MinY()
                            sx1 = mfStretch.MaxX() : sy1 = mfStretch.MaxY()

                            mfStretch.StretchGroup(ox1, sx1, oy1, sy1, stx, stx + sx, _
                                    oy1, sy1, False)
                            stx += sx + ox

                            UpdateBarGraph(mfBar)
                        Next i
                    Else
                        ' With only a width given, each bar keeps its own start position and is
                        ' resized to the new width; the gaps are not made even.
                        If Len(araidx) > 0 Then
                            If Eval(araidx).Real <> sx Then
                                sx = Eval(araidx).Real

                                For i = 1 To ic
                                    mfBar = .Children(i)
                                    mfStretch = mfBar
                                    ox1 = mfStretch.MinX() : oy1 = mfStretch.MinY()
                                    sx1 = mfStretch.MaxX() : sy1 = mfStretch.MaxY()

                                    mfStretch.StretchGroup(ox1, sx1, oy1, sy1, ox1, ox1 + sx, _
                                            oy1, sy1, False)

                                    UpdateBarGraph(mfBar)
                                Next i
                            End If
                        End If
                    End If
                Else
                    ' Vertical form of the same layout: bars are stacked from the first bar's MinY
                    ' using the entered height sy and gap oy.
                    If Len(araidx) > 0 And Len(distance) > 0 Then
                        If Eval(araidx).Real = sy And Eval(distance).Real = oy - sy Then GoTo LineExit1
                        sy = Eval(araidx).Real
                        oy = Eval(distance).Real
                        sty = .Children(ord1(1)).MinY()
                        For i = 1 To ic
                            mfBar = .Children(ord1(i))
                            mfStretch = mfBar
                            ox1 = mfStretch.MinX() : oy1 = mfStretch.MinY()
                            sx1 = mfStretch.MaxX() : sy1 = mfStretch.MaxY()

                            mfStretch.StretchGroup(ox1, sx1, oy1, sy1, ox1, sx1, sty, sty + sy, False)
                            sty += sy + oy

                            UpdateBarGraph(mfBar)
                        Next i
                    Else
                        If Len(araidx) > 0 Then
                            If Eval(araidx).Real <> sy Then
                                sy = Eval(araidx).Real
                                For i = 1 To ic
                                    mfBar = .Children(i)
                                    mfStretch = mfBar
                                    ox1 = mfStretch.MinX() : oy1 = mfStretch.MinY()
                                    sx1 = mfStretch.MaxX() : sy1 = mfStretch.MaxY()

                                    mfStretch.StretchGroup(ox1, sx1, oy1, sy1, ox1, sx1, _
                                        oy1, oy1 + sy, False)

                                    UpdateBarGraph(mfBar)
                                Next i
                            End If
                        End If
                    End If
                End If
' Both "nothing changed" jumps land here, so the redraw and edit flag below still run.
LineExit1:
            End With

            Redraw(False)
            bEditFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Needs at least one child. svl becomes the mean of the children's BGValue, and svl2 the sum
    ''' of squared deviations from that mean. The mode picks what goes into BGStd: 0 is the sample
    ''' standard deviation, 1 the population one, 2 the standard error, and 3 the standard error
    ''' multiplied by inv_t(0.025, n-1). Values 2, 4, 6 give mean 4 and svl2 = 8, so mode 0 gives 2,
    ''' mode 1 about 1.633 and mode 2 about 1.155.
    ''' </summary>
    Public Sub SummarizeGraphValue(ByVal bgg As MfMake, ByVal nMode As Integer)
        Dim ic, i1 As Integer
        Dim svl, svl2 As Double
        Dim cmdd As MfMake
        Dim flag As Boolean
        Dim c1 As MfMake


        ic = bgg.ChildrenCount

        With bgg
            For i1 = 1 To ic
                svl = svl + Eval(.Children.Item(i1).BGValue).Real
            Next i1
            svl = svl / ic

            For i1 = 1 To ic
                svl2 = svl2 + (Eval(.Children.Item(i1).BGValue).Real - svl) ^ 2
            Next i1
        End With

        cmdd = Nothing
        SetUndo(cmdd)

        ' The first child is taken before the children are deleted; it is then copied into bgg, so
        ' bgg itself becomes the single summary bar.
        c1 = bgg.Children.Item(1)
        bgg.DeleteChildren(False)
        c1.CopyObject(bgg, False, False)

        With bgg
            ' CSng rounds to single precision before conversion to text. BGStd starts at "0", so
            ' with a single child modes 0, 2 and 3 leave it at zero.
            .BGValue = CStr(CSng(svl))
            .BGStd = "0"
            .BGStyle = 1
            Select Case nMode
                Case 0
                    If ic > 1 Then
                        .BGStd = CStr(CSng(Sqrt(svl2 / (ic - 1))))
                        .BGStyle = 1
                    End If
                Case 1
                    .BGStd = CStr(CSng(Sqrt(svl2 / ic)))
                    .BGStyle = 1
                Case 2
                    If ic > 1 Then
                        .BGStd = CStr(CSng(Sqrt(svl2 / (ic - 1)) / Sqrt(ic)))
                        .BGStyle = 1
                    End If
                Case 3
                    If ic > 1 Then
                        .BGStd = CStr(CSng(Math.Sqrt(svl2 / (ic - 1)) / Math.Sqrt(CDbl(ic)) _
                                    * Eval("inv_t(0.025," & (ic - 1) & ")").Real))
                        .BGStyle = 1
                    End If
            End Select
        End With

        ' bgg is added to the page list only if it is not already there.
        For Each cmdd In MfCollection(MfPage)
            If cmdd Is bgg Then
                flag = True
                Exit For
            End If
        Next cmdd
        If Not flag Then AddMfItem(bgg)


        'データの更新
        UpdateBarGraph(bgg)

        ' The summary bar becomes the active object and is redrawn.
        SetMfActive(bgg, False)
        Redraw(False)

        bEditFlag = True
    End Sub

    '----------------------------------
    ' 一括周期分割
    Private Sub DoMenuPeriodicDivide()
        ' sLastPeriod keeps the last accepted period between calls and starts at "20". barray is
        ' reused three times: no usable selection, at least one line longer than the period, and
        ' whether the remainder question was already asked.
        Static sLastPeriod As String
        Dim barray As Boolean
        Dim drp As MfMake
        Dim fig As MfMake
        Dim fmrp As MfMake
        Dim mfobjs As MfPageObj
        Dim sdiv As String
        Dim idiv As Integer
        Dim nadd, i, isf, ic As Integer
        Dim lastadd As Boolean
        Dim sp As MfMake


        If MfActive Is Nothing Then
            barray = True
        Else
            ' The active object must be a line or a group that contains lines.
            If Not MfActive.FigType = FigTypeConstants.FIG_LINE And _
                    Not MfActive.GroupHasLines() Then barray = True
        End If


        frmMsgBox.SetHtmlHelp("periodicdivide")

        If barray Then
            GMsgBox("このコマンドは周期（頂点数）を指定してデータ点を分割します。<BR>" & _
                        "直線オブジェクトまたは直線のグループを選択してから実行してください。", _
                        MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            Exit Sub
        End If

        '対象となる図、直線オブジェクトのコレクション作成
        mfobjs = New MfPageObj
        ' Only selected top-level objects count: lines directly, and the line children of groups
        ' whose FundType is empty.
        For Each drp In MfCollection(MfPage)
            If drp.NoParent And drp.Selected Then
                If drp.FigType = FigTypeConstants.FIG_LINE Then
                    mfobjs.Add(drp, Nothing, Nothing, Nothing)
                ElseIf drp.FigType = FigTypeConstants.FIG_GROUP And _
                    drp.FundType = vbNullString Then
                    For Each fig In drp.Children
                        If fig.FigType = FigTypeConstants.FIG_LINE Then mfobjs.Add(fig, Nothing, Nothing, Nothing)
                    Next fig
                End If
            End If
        Next drp

        If mfobjs.Count = 0 Then
            GMsgBox("周期を指定して分割できませんでした。", MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            Exit Sub
        End If


        'データの入力
        If Len(sLastPeriod) = 0 Then sLastPeriod = "20"
        frmInput.CopyMsgBoxHelp()
        sdiv = Narrow(Trim(GInputBox(Nothing, "データ点を分割する周期（頂点数）を入力してください。", "", _
                              sLastPeriod, "", "", False)))
        If Len(sdiv) = 0 Then Exit Sub
        ' An empty entry or a period below 2 cancels without a message; only accepted input is
        ' stored for next time.
        idiv = CInt2(Eval(sdiv).Real)
        If idiv < 2 Then Exit Sub
        sLastPeriod = sdiv


        '入力されたデータのチェック
        For Each drp In mfobjs
            ' At least one collected line must have more vertices than the period.
            If drp.DataCount > idiv Then
                barray = True
                Exit For
            End If
        Next drp
        If Not barray Then
            GMsgBox("選択された直線オブジェクトの頂点数が周期" & idiv & "より少ないので分割できません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If


        'アンドゥ情報の作成
        barray = False
        Call SetUndo(Nothing)


        '直線オブジェクトの分割
        For Each fig In mfobjs
            'データ点の分割
            isf = fig.DataCount

            ' The question is asked only once per command, for the first line whose leftover
            ' vertex count is 2 or more, and the answer then holds for every later line. Lines
            ' handled before it treat lastadd as False.
            If isf Mod idiv > 1 AndAlso Not barray Then
                barray = True
                lastadd = (GMsgBox("頂点数が周期に満たない最後のオブジェクトを作りますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)
            End If

            i = 0
            Do
                ' Pieces do not share vertices: piece k starts at vertex k times the period. With
                ' 45 vertices and a period of 20 the pieces are 0–19 and 20–39, plus 40–44 only if
                ' the user answered Yes. A leftover of a single vertex never becomes a piece.
                nadd = isf - i
                If nadd > idiv Then nadd = idiv
                If (nadd < idiv) Then
                    If Not lastadd Then
                        Exit Do
                    ElseIf nadd < 2 Then
                        Exit Do
                    End If
                End If

                'データ点の分割
                fmrp = New MfMake
                ' The whole line is copied, then vertices from i onward are moved to the front and
                ' the count is cut to nadd; the first piece needs no shift. CalcPoints then
                ' recomputes it from the trimmed data.
                fig.CopyObject(fmrp, False, False)
                With fmrp
                    If i > 0 Then
                        For ic = 0 To nadd - 1
                            .DataX(ic) = .DataX(i + ic)
                            .DataY(ic) = .DataY(i + ic)
                        Next ic
                    End If
                    .SetDataCount(nadd)
                    .CalcPoints(False)
                End With

                'データ点の各オブジェクトへの格納
                If fig.HasParent Then
                    AddMfItemBefore(fmrp, fig)
                    fig.MfParent.Children.Add(fmrp, Nothing, Nothing, Nothing)
                    fmrp.MfParent = fig.MfParent
                Else
                    AddMfItemAfter(fmrp, fig)
                End If

                '中心点の分割（グループオブジェクトの場合）
                If fig.ChildrenCount > 0 Then
                    sp = New MfMake
                    fig.Children.Item(1).CopyGroup(sp)
                    sp.GroupApply("IsLineMarker", True)
                    sp.GroupApply("Invisible", False)
                    AddGroupBefore(sp, fmrp)
                    fmrp.Children.Add(sp, Nothing, Nothing, Nothing)
                    sp.MfParent = fmrp
                End If

                ' The loop body runs at least once, even when the line is shorter than the period.
                i = i + idiv
            Loop While (i < isf)

            ' The original is removed only after all its pieces have been copied from it, and
            ' only if at least one piece was made.
            If i > 0 Then
                ' The original leaves its parent group's child list before it is removed from the
                ' page.
                If fig.HasParent Then fig.MfParent.Children.Remove(fig)
                RemoveMfItem(fig, False)
            End If
        Next fig


        'データの更新
        Redraw(False)

        ' Marks the document as changed after the pieces have been drawn.
        bEditFlag = True

    End Sub

End Class
