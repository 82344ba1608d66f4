' Rebuilds the child shapes of one bar-graph object from its stored settings, and can first
' refresh its value, deviation or loop string from a linked source table. A temporary marker
' object holds the graph's place in the page collection while the old children are cleared. Each
' new shape is inserted just ahead of that marker, and at the end the graph is put back ahead of
' the marker and the marker is removed, so the graph takes its old slot after its new children.
' Styles for the bar, shadow faces, error bar and mark caption start from the form's template and
' are then overwritten from matching old children, so styling on the previous children carries
' over. Two mirrored branches handle bars laid along X (ExchangeXY) and along Y; each maps values
' to coordinates, linearly or on a log scale, then adds optional shadow faces, the bar, the error
' bar, a point marker and a caption.
Option Strict Off
Option Explicit On

Partial Module modMain

    ''' <summary>
    ''' Returns ERROR_OCCURRED when a linked table gives no non-empty cell or when CalcBarValues
    ''' reports unconvertible data. In both cases the marker is removed and the graph is detached;
    ''' it was already taken out of the page collection, so it is not put back. On success the
    ''' return value is left at its default.
    ''' </summary>
    Public Function UpdateBarGraph(ByVal bg As MfMake) As ErrorOccurred
        Dim i As Integer, k As Integer, n As Integer
        Dim mf As MfMake, data As MfMake
        Dim gi As Single, gr As Single
        Dim xcenter As Single, ycenter As Single, t As Single, bwid As Single, thk As Single, xzero As Single, yzero As Single
        Dim xinc As Single, yinc As Single, barcolor As Single, sdcolor As Single
        Dim ar() As String
        Dim mft As MfMake, mfd As MfMake, mfs As MfMake
        Dim minval As Single, maxval As Single, barval As Single, stdval As Single, stdwid As Single, ovl As Single, und As Single
        Dim BarStyle As Integer, SDStyle As Integer, StdStyle As Integer, Horz As Integer
        Dim MarkStr As String
        Dim MarkOffset As Single
        Dim rad As Single
        Dim CellTopX As Integer, CellTopY As Integer
        Dim CellFound As Integer
        Dim table As MfMake
        Dim ColStart As Integer, ColEnd As Integer, RowStart As Integer, RowEnd As Integer
        Dim xs As XSheet
        Dim v As String
        Dim s As SizeF

        ' mfx is only a position marker in the page collection; it is removed again at the end or
        ' on either error exit.
        Dim mfx As New MfMake

        ' When the graph is already on the page, the marker goes in right after it and the graph
        ' is pulled out, so the marker now holds the graph's slot. Otherwise the marker is simply
        ' appended.
        If MfCollection(MfPage).Exists(bg.Key) Then
            AddMfItemAfter(mfx, bg)
            RemoveMfItem(bg, False)
        Else
            AddMfItem(mfx)
        End If

        ' mft styles the bar, shadow faces and point marker; mfd styles the error-bar lines; mfs
        ' only carries the font used for the mark caption.
        mft = New MfMake
        mfd = New MfMake
        mfs = New MfMake

        '関連付けられたグラフィックオブジェクトの雛形に基づいてデフォルトスタイルを設定。
        CopyStyle(mft, frmMain.MfTemplate)
        ' A hidden template line is switched to solid so the rebuilt bar still gets an outline.
        If mft.LineStyle = LineStyleConstants.Invisible Then
            mft.LineStyle = LineStyleConstants.Solid
        End If
        ' BGZukei may be empty; in that case the shape type is taken from an old closed
        ' fundamental child further down.
        mft.FundType = bg.BGZukei

        CopyStyle(mfd, frmMain.MfTemplate)
        If mfd.LineStyle = LineStyleConstants.Invisible Then
            mfd.LineStyle = LineStyleConstants.Solid
        End If

        CopyFontStyle(mfs, frmMain.MfTemplate)

        ' Old children are read for their styles here, before DeleteChildren below removes them;
        ' reversing the order would lose those styles.
        If bg.ChildrenCount > 0 Then
            For Each data In bg.Children
                If data.Closed Then
                    ' Matches closed outlines whose first edge keeps the indexer value fixed and
                    ' whose second edge keeps DataY fixed, or the reverse. These are axis-aligned
                    ' four-corner outlines like the bar. Each match copies onto mft, so the last
                    ' match wins.
                    If data(0) = data(1) AndAlso data.DataY(1) = data.DataY(2) Then
                        CopyStyle(mft, data)
                    ElseIf data.DataY(0) = data.DataY(1) AndAlso data(1) = data(2) Then
                        CopyStyle(mft, data)
                    End If

                    If data.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso mft.FundType = "" Then
                        mft.FundType = data.FundType
                    End If
                ElseIf data.FigType = FigTypeConstants.FIG_LINE Then
                    CopyStyle(mfd, data)
                Else
                    If Len(data.Caption) > 0 Then
                        CopyFontStyle(mfs, data)
                    End If
                End If
            Next data
        Else
            ' First build with no old children: bit 512 of BGStyle, the same shadow flag read
            ' further down, chooses no geometric pen or a rectangular one.
            If (bg.BGStyle And 512) Then
                mft.GeometricPen = GeometricPenConstants.GPEN_NONE
            Else
                mft.GeometricPen = GeometricPenConstants.GPEN_RECT
            End If
        End If
        ' The error bar always gets a flat pen, even after a style was copied from an old line
        ' child.
        mfd.GeometricPen = GeometricPenConstants.GPEN_FLAT

        bg.DeleteChildren(False)

        ' The height of "A" in the graph's font sets the thickness of the caption box and scales
        ' MarkOffset when AutoRange is off. The graphics and font are disposed right after
        ' measuring.
        Using gfx As Graphics = frmMain.picWork.CreateGraphics(), fnt As New Font(bg.FontName, bg.FontSize, FontStyle.Regular, GraphicsUnit.Point, CByte(bg.FontCharSet))
            s = gfx.MeasureString("A", fnt)
        End Using

        With bg
            'グラフスケール設定。
            If Len(.LimZ1Str) > 0 Then '範囲は表から取得されます。
                ' LimZ1Str holds a table name followed by four integers, split on "|". For
                ' example, "name|3|4|3|6" gives RowStart 3, RowEnd 4, ColStart 3 and ColEnd 6.
                ar = Split(.LimZ1Str, "|")
                table = FindSourceTable(MfPage, ar(0))
                If Not table Is Nothing Then
                    xs = New XSheet
                    xs.Clear(1, 1, False)
                    RowStart = CInt(ar(1))
                    RowEnd = CInt(ar(2))
                    ColStart = CInt(ar(3))
                    ColEnd = CInt(ar(4))
                    xs.TableMode = True
                    GetTableData(table, CellTopX, CellTopY, xs)
                    ' When ar(2) equals ar(4), the first CellTextEx index stays at RowEnd and the
                    ' second runs from RowStart. Otherwise the second index stays at RowStart and
                    ' the first runs from RowEnd to ColEnd. With "name|3|4|3|6", the reads are
                    ' (4,3), (5,3) and (6,3).
                    If RowEnd = ColEnd Then
                        '[取得]ボタン値:true(value)  [LOOP]チェックボックス:1行
                        If Left$(.LoopStr, 2) <> "1," Then
                            v = xs.CellTextEx(RowEnd, RowStart, True)
                            .BGValue = v
                            If Len(v) <> 0 Then CellFound += 1
                            '標準偏差を決めるセルが複数存在する場合
                            If ColStart > RowStart Then
                                v = xs.CellTextEx(RowEnd, RowStart + 1, True)
                                If Len(v) <> 0 Then CellFound += 1
                                .BGStd = v
                            Else
                                .BGStd = ""
                            End If
                        Else
                            '[取得]ボタン値:true(value)  [LOOP]チェックボックス:複数行
                            n = InStr(3, .LoopStr, ",") '1以降最初の,が現れる位置
                            .LoopStr = Left$(.LoopStr, n - 1) '1,との間の文字列がLoopStr
                            For i = RowStart To ColStart
                                v = xs.CellTextEx(RowEnd, i, True)

                                .LoopStr = .LoopStr & "," & v

                                If Len(v) <> 0 Then CellFound += 1
                            Next i
                        End If
                    Else
                        '[取得]ボタン値:false(text)  [LOOP]チェックボックス:1行
                        If Left$(.LoopStr, 2) <> "1," Then
                            v = xs.CellTextEx(RowEnd, RowStart, True)
                            .BGValue = v
                            If Len(v) <> 0 Then CellFound += 1
                            If ColEnd > RowEnd Then
                                v = xs.CellTextEx(RowEnd + 1, RowStart, True)
                                .BGStd = v
                                If Len(v) <> 0 Then CellFound += 1
                            Else
                                .BGStd = ""
                            End If
                        Else
                            '[取得]ボタン値:false(text)  [LOOP]チェックボックス:複数行
                            n = InStr(3, .LoopStr, ",") '1以降最初の,が現れる位置
                            ' Same truncation and append as the other loop branch, but the cells
                            ' are walked along the first index.
                            .LoopStr = Left$(.LoopStr, n - 1) '1,との間の文字列がLoopStr
                            For i = RowEnd To ColEnd
                                v = xs.CellTextEx(i, RowStart, True)
                                .LoopStr = .LoopStr & "," & v
                                If Len(v) <> 0 Then CellFound += 1
                            Next i
                        End If
                    End If
                    ' CellFound counts non-empty cells from every read above; it is zero only if
                    ' the whole range was blank.
                    If CellFound = 0 Then

                        'セルが見つからないのではじきます。
                        RemoveMfItem(mfx, False)
                        bg.DetachParent()
                        UpdateBarGraph = ErrorOccurred.ERROR_OCCURRED
                        Exit Function
                    End If
                End If
            End If
            ' These read the graph's stored strings, which may just have been refreshed from the
            ' table.
            minval = Eval(.BGMin).Real
            maxval = Eval(.BGMax).Real
            barval = Eval(.BGValue).Real
            stdval = Eval(.BGStd).Real

            ' A True result means some loop or value data could not be converted to a number. The
            ' cleanup matches the empty-table exit.
            If CalcBarValues(.LoopStr, barval, stdval) Then

                GMsgBox("数値に変換できないデータが含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                RemoveMfItem(mfx, False)
                bg.DetachParent()
                UpdateBarGraph = ErrorOccurred.ERROR_OCCURRED
                Exit Function
            End If

            ' The deviation is made non-negative so the value+std and value-std ends below stay on
            ' opposite sides of the value. The original sign goes to BarSDHorz/BarSDVert as k; for
            ' example, -5 gives stdval 5 and k -1.
            If stdval < 0 Then
                stdval = -stdval
                k = -1
            Else
                k = 1
            End If
            stdwid = Eval(.BGStdWidth).Real
            ' BGStyle bits: the low two bits are the bar style (0 to 3), 128 flips which frame end
            ' the bar grows from, 256 draws a point marker instead of a bar, and 512 adds shadow
            ' faces.
            BarStyle = .BGStyle And 3
            Horz = .BGStyle And 128
            SDStyle = .BGStyle And 256
            StdStyle = .BGStyle And 512
            MarkStr = .BGMark
            ' Points 0 and 2 are opposite frame corners. In the X layout, xcenter to bwid is the
            ' value axis from minval to maxval and ycenter to t is the bar thickness. In the Y
            ' layout, the value axis runs from t at minval to ycenter at maxval.
            xcenter = .DataX(0)
            ycenter = .DataY(0)

            bwid = .DataX(2)
            t = .DataY(2)

            'NO.3036 UPD 2008/02/28
            'No.3701 追加 2009/11/26
            '影塗り設定。
            If (StdStyle = 512) Then
                Dim work() As String
                work = Split(.CommentStr, "|")
                If UBound(work) = 3 Then
                    ovl = Eval(work(0)).Real
                    und = -Eval(work(1)).Real
                    barcolor = Eval(work(2)).Real
                    sdcolor = Eval(work(3)).Real
                Else
                    ovl = 25
                    und = -25
                    barcolor = 90
                    sdcolor = 90
                End If
            End If

            ' Later steps multiply MarkOffset by 0.01 times the bar thickness. Without AutoRange,
            ' this division cancels that thickness, so BGMarkPos acts as a percent of the text
            ' height: 50 with a height of 12 moves the caption 6 units. With AutoRange, BGMarkPos
            ' is a percent of the bar thickness.
            If .ExchangeXY Then
                If .AutoRange Then
                    '現在の高さが1 なのを実寸に変換し計算しています。
                    MarkOffset = Eval(.BGMarkPos).Real / 1
                Else
                    MarkOffset = Eval(.BGMarkPos).Real * s.Height / Math.Abs(t - ycenter)
                End If

            Else
                If .AutoRange Then
                    '現在の幅が1 なのを実寸に変換し計算しています。
                    MarkOffset = Eval(.BGMarkPos).Real / 1
                Else

                    MarkOffset = Eval(.BGMarkPos).Real * s.Height / Math.Abs(bwid - xcenter)
                End If
            End If
        End With

        If bg.ExchangeXY Then

            ' Log scale: positions follow log(value) between log(minval) and log(maxval) along
            ' xcenter to bwid.
            If bg.LogX Then
                xzero = CSng(xcenter + _
                        (bwid - xcenter) * (Math.Log(barval) - Math.Log(minval)) / (Math.Log(maxval) - Math.Log(minval)))
                yinc = CSng(xcenter + _
                        (bwid - xcenter) * (Math.Log(barval + stdval) - Math.Log(minval)) / (Math.Log(maxval) - Math.Log(minval)))
                ' The lower deviation end has no logarithm when value-std is not positive, so it
                ' is pinned to the frame start.
                If barval - stdval > 0 Then
                    xinc = CSng(xcenter + (bwid - xcenter) * _
                           (Math.Log(barval - stdval) - Math.Log(minval)) / (Math.Log(maxval) - Math.Log(minval)))
                Else
                    xinc = xcenter
                End If
            Else
                ' Example: xcenter 100, bwid 300, minval 0, maxval 100, barval 40 and stdval 10
                ' give xzero 180, yinc 200 and xinc 160.
                xzero = xcenter + (bwid - xcenter) * (barval - minval) / (maxval - minval)
                yinc = xcenter + (bwid - xcenter) * (barval + stdval - minval) / (maxval - minval)
                xinc = xcenter + (bwid - xcenter) * (barval - stdval - minval) / (maxval - minval)
            End If
            ' yzero is the middle of the bar thickness. thk is half of stdwid percent of the
            ' thickness: a thickness of 40 with stdwid 50 gives 10. The shadow percentages also
            ' become lengths here: 25 becomes 10.
            yzero = CSng(0.5 * (ycenter + t))
            thk = Math.Abs(ycenter - t) * stdwid / 200
            ovl = Math.Abs(ycenter - t) * ovl / 100
            und = Math.Abs(ycenter - t) * und / 100

            ' The bar and its shadow faces are drawn only when the point-marker bit is clear.
            If SDStyle = 0 Then


                ' gi and gr order the two thickness edges by the sign of und, so that the face
                ' outline is always listed in the same turning order.
                If StdStyle = 512 Then
                    If und <= 0 Then
                        gi = Smaller(ycenter, t)
                        gr = Greater(ycenter, t)
                    Else
                        gi = Greater(ycenter, t)
                        gr = Smaller(ycenter, t)
                    End If

                    'Add 2013/11/22
                    mf = New MfMake

                    AddMfItemBefore(mf, mfx)
                    CopyStyle(mf, mft)
                    With mf
                        .FigType = FigTypeConstants.FIG_LINE
                        ' With bit 128, the bar spans bwid to xzero. The end face sits at bwid
                        ' when ovl is not negative, otherwise at xzero. Without bit 128, the bar
                        ' spans xcenter to xzero and the end face sits at xzero or xcenter.
                        If Horz = 128 Then
                            If ovl >= 0 Then
                                ' In this case the error bar is created before the faces. stdval
                                ' is zeroed so the call after the bar is skipped and the error bar
                                ' is not drawn twice.
                                If stdval <> 0.0 Then
                                    BarSDHorz(mfx, mfd, bg, BarStyle, Horz, CSng(yinc + 0.5 * ovl), _
                                              CSng(xinc + 0.5 * ovl), CSng(xzero + 0.5 * ovl), _
                                              CSng(yzero + 0.5 * und), thk, k)
                                    stdval = 0
                                End If


                                .AddData(bwid, gi)
                                .AddData(bwid, gr)
                                .AddData(bwid + ovl, gr + und)
                                .AddData(bwid + ovl, gi + und)

                            Else

                                .AddData(xzero, gi)
                                .AddData(xzero, gr)
                                .AddData(xzero + ovl, gr + und)
                                .AddData(xzero + ovl, gi + und)
                            End If

                        Else

                            If ovl >= 0 Then
                                .AddData(xzero, gi) '1
                                .AddData(xzero, gr) '2
                                .AddData(xzero + ovl, gr + und) '3
                                .AddData(xzero + ovl, gi + und) '4
                            Else
                                If stdval <> 0.0 Then '2009/07/15 NO.3006 ADD(IF文のみ)
                                    BarSDHorz(mfx, mfd, bg, BarStyle, Horz, _
                                              CSng(yinc + 0.5 * ovl), CSng(xinc + 0.5 * ovl), _
                                              CSng(xzero + 0.5 * ovl), CSng(yzero + 0.5 * und), thk, k)
                                    stdval = 0
                                End If
                                .AddData(xcenter, gi)
                                .AddData(xcenter, gr)
                                .AddData(xcenter + ovl, gr + und)
                                .AddData(xcenter + ovl, gi + und)
                            End If

                        End If

                        .CloseData()
                        .CalcPoints(False)

                        If .FillStyle <> FillStyleConstants.FSTransparent Then
                            ' barcolor is a percent: the default 90 darkens by a factor of 0.9.
                            ' Transparent fills are left alone.
                            .FillColor = Darken(.FillColor, 0.01 * barcolor)
                        End If

                    End With

                    'NO.6473 ADD
                    bg.Children.Add(mf, Nothing, Nothing, Nothing)
                    mf.MfParent = bg

                    'x軸へライン追加
                    mf = New MfMake

                    ' Second face: a long side face along the gi edge, from the bar's anchored end
                    ' to xzero, shifted by (ovl, und) and darkened by sdcolor.
                    AddMfItemBefore(mf, mfx)
                    '新規グラフィックオブジェクトを追加
                    CopyStyle(mf, mft)
                    With mf
                        .FigType = FigTypeConstants.FIG_LINE
                        '位置追加
                        If Horz = 128 Then
                            .AddData(bwid, gi)
                            .AddData(xzero, gi)
                            .AddData(xzero + ovl, gi + und)
                            .AddData(bwid + ovl, gi + und)
                        Else
                            .AddData(xcenter, gi)
                            .AddData(xzero, gi)
                            .AddData(xzero + ovl, gi + und)
                            .AddData(xcenter + ovl, gi + und)
                        End If

                        .CloseData()
                        .CalcPoints(False)

                        If .FillStyle <> FillStyleConstants.FSTransparent Then
                            .FillColor = Darken(.FillColor, 0.01 * sdcolor)
                        End If

                    End With

                    'NO.6473 ADD
                    bg.Children.Add(mf, Nothing, Nothing, Nothing)
                    mf.MfParent = bg
                End If
                'ここまでAdd

                mf = New MfMake

                ' The bar itself covers the full thickness, from the anchored end chosen by bit
                ' 128 to xzero, in the plain mft style without darkening.
                AddMfItemBefore(mf, mfx)
                CopyStyle(mf, mft)
                With mf
                    .FigType = FigTypeConstants.FIG_LINE
                    If Horz = 128 Then
                        .AddData(bwid, ycenter)
                        .AddData(bwid, t)
                        .AddData(xzero, t)
                        .AddData(xzero, ycenter)

                    Else
                        .AddData(xcenter, ycenter)
                        .AddData(xcenter, t)
                        .AddData(xzero, t)
                        .AddData(xzero, ycenter)
                    End If

                    .CloseData()
                    .CalcPoints(False)

                End With
                'NO.6473 ADD
                bg.Children.Add(mf, Nothing, Nothing, Nothing)
                mf.MfParent = bg
            End If

            ' The bar is already drawn; flipping bit 128 here only changes which way the error bar
            ' and caption are placed when the bar end lies before xcenter.
            If (xzero < xcenter) Then

                'Rev.23.02 バーとSDとマーク位置の変更例外対応
                '(41)　詳細→補足-41-3を参照
                Horz = Horz Xor 128 'Rev20.00
            End If

            ' The error bar is shifted by half the shadow offsets; ovl 10 and und -10 move it by
            ' +5 and -5.
            If stdval <> 0.0 Then
                BarSDHorz(mfx, mfd, bg, BarStyle, Horz, _
                          CSng(yinc + 0.5 * ovl), CSng(xinc + 0.5 * ovl), _
                          CSng(xzero + 0.5 * ovl), CSng(yzero + 0.5 * und), thk, k)
            End If

            ' Marker mode shows the value as a shape of the template's type instead of a bar.
            If SDStyle = 256 Then 'N.49 UPD 20061208
                mf = New MfMake

                AddMfItemBefore(mf, mfx)
                'Rev.18.50 丸Markの色不備への対応
                '新規グラフィックオブジェクトを追加
                CopyStyle(mf, mft)
                With mf
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = mft.FundType
                    .Isotropic = True
                    .Closed = True
                    ' rad is a quarter of the signed thickness. With ycenter 0 and t 40, rad is
                    ' 10, giving a 20-unit square from (xzero-10, 10) to (xzero+10, 30), centred
                    ' on the bar line.
                    rad = CSng(0.25 * (t - ycenter))
                    .SetDiagonal(xzero - rad, ycenter + rad, _
                                  xzero + rad, t - rad, False)
                    .CalcPoints(False)
                End With

                'NO.6473 ADD
                bg.Children.Add(mf, Nothing, Nothing, Nothing)
                mf.MfParent = bg
            End If


            ' Any non-empty mark string adds a caption shape; Len is used as a truth value.
            If Len(MarkStr) Then
                mf = New MfMake

                AddMfItemBefore(mf, mfx)
                '新規グラフィックオブジェクトを追加
                CopyFontStyle(mf, mfs)
                With mf
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = FUND_STRINGALONE
                    .WrapMode = MfMake.WrapModeConstants.WRAP_NOFOLD
                    .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                    .FillStyle = FillStyleConstants.FSTransparent
                    .LineStyle = LineStyleConstants.Invisible
                    .Caption = MarkStr

                    ' Bar style 0 moves the caption off the bar end, against the growth direction
                    ' when bit 128 is set and along it otherwise.
                    If BarStyle = 0 Then
                        If Horz = 128 Then
                            xzero = xzero - 0.01 * MarkOffset * Math.Abs(t - ycenter)
                        Else
                            xzero = xzero + 0.01 * MarkOffset * Math.Abs(t - ycenter)
                        End If
                    Else
                        ' Other bar styles place the caption past a deviation end. With bit 128 it
                        ' uses the smaller of xinc and yinc; without it, the larger.
                        If (Horz = 128 AndAlso xinc < yinc) OrElse _
                           (Horz = 0 AndAlso xinc > yinc) Then

                            ' The offset points away from the bar end; with stdval 0 both ends
                            ' equal xzero, Math.Sign gives 0 and the caption sits right at the
                            ' end.
                            xzero = xinc + Math.Sign(xinc - xzero) * 0.01 * MarkOffset * Math.Abs(t - ycenter)
                        Else
                            xzero = yinc + Math.Sign(yinc - xzero) * 0.01 * MarkOffset * Math.Abs(t - ycenter)
                        End If
                    End If

                    .TextAlign = TextAlignConstants.TA_VCENTER
                    ' The caption box is one text-height wide, centred on the chosen x, and spans
                    ' the full bar thickness.
                    .AddData(CSng(xzero - 0.5 * s.Height), ycenter) '左上座標
                    .AddData(CSng(xzero + 0.5 * s.Height), ycenter) '右上座標
                    .AddData(CSng(xzero + 0.5 * s.Height), t) '右下座標
                    .AddData(CSng(xzero - 0.5 * s.Height), t) '左下座標
                    .CalcPoints(False)
                    ' Operated is cleared before the caption is shifted by the same half shadow
                    ' offsets as the error bar.
                    .Operated = False
                    .OffsetData(CSng(0.5 * ovl), CSng(0.5 * und))
                End With


                bg.Children.Add(mf, Nothing, Nothing, Nothing)
                mf.MfParent = bg
            End If
        Else

            If bg.LogY Then

                ' Y layout on a log scale: value positions run from t at minval toward ycenter at
                ' maxval.
                yzero = CSng(t + (ycenter - t) * (Math.Log(barval) - Math.Log(minval)) / (Math.Log(maxval) - Math.Log(minval)))
                yinc = CSng(t + (ycenter - t) * (Math.Log(barval + stdval) - Math.Log(minval)) / (Math.Log(maxval) - Math.Log(minval)))
                ' As in the X layout, a non-positive value-std pins the lower deviation end to the
                ' minval edge.
                If barval - stdval > 0 Then
                    xinc = CSng(t + (ycenter - t) * (Math.Log(barval - stdval) - Math.Log(minval)) / (Math.Log(maxval) - Math.Log(minval)))
                Else
                    xinc = t
                End If
            Else

                ' Example: t 400, ycenter 100, minval 0, maxval 100 and barval 40 give yzero 280;
                ' stdval 10 gives yinc 250 and xinc 310.
                yzero = t + (ycenter - t) * (barval - minval) / (maxval - minval)
                yinc = t + (ycenter - t) * (barval + stdval - minval) / (maxval - minval)
                xinc = t + (ycenter - t) * (barval - stdval - minval) / (maxval - minval)
            End If
            ' xzero is the middle of the bar width, and thk, ovl and und are scaled by that width
            ' the same way as in the X layout.
            xzero = CSng(0.5 * (xcenter + bwid))
            thk = Math.Abs(xcenter - bwid) * stdwid / 200
            ovl = Math.Abs(xcenter - bwid) * ovl / 100
            und = Math.Abs(xcenter - bwid) * und / 100

            If SDStyle = 0 Then
                ' Here gi and gr are ordered by the sign of ovl, because the width runs along X.
                If StdStyle = 512 Then
                    If ovl >= 0 Then
                        gi = Smaller(xcenter, bwid)
                        gr = Greater(xcenter, bwid)
                    Else
                        gi = Greater(xcenter, bwid)
                        gr = Smaller(xcenter, bwid)
                    End If

                    'Add 2013/11/22
                    mf = New MfMake

                    AddMfItemBefore(mf, mfx)
                    'No.5444 表面の歪み対応
                    CopyStyle(mf, mft)
                    With mf
                        .FigType = FigTypeConstants.FIG_LINE
                        ' With bit 128, the bar spans ycenter to yzero and the cap face sits at
                        ' ycenter when und is not positive, otherwise at yzero. Without bit 128,
                        ' the bar spans t to yzero and the face sits at yzero or t.
                        If Horz = 128 Then
                            If und <= 0 Then
                                ' Same early error-bar draw and zeroing as in the X layout, for
                                ' the case where the face lies at the anchored end.
                                If stdval <> 0.0 Then
                                    BarSDVert(mfx, mfd, bg, BarStyle, Horz, _
                                              CSng(yinc + 0.5 * und), CSng(xinc + 0.5 * und), _
                                              CSng(yzero + 0.5 * und), CSng(xzero + 0.5 * ovl), thk, k)
                                    stdval = 0
                                End If
                                .AddData(gi, ycenter)
                                .AddData(gr, ycenter)
                                .AddData(gr + ovl, ycenter + und)
                                .AddData(gi + ovl, ycenter + und)
                            Else

                                .AddData(gi, yzero)
                                .AddData(gr, yzero)
                                .AddData(gr + ovl, yzero + und)
                                .AddData(gi + ovl, yzero + und)
                            End If
                        Else

                            If und <= 0 Then

                                .AddData(gi, yzero)
                                .AddData(gr, yzero)
                                .AddData(gr + ovl, yzero + und)
                                .AddData(gi + ovl, yzero + und)
                            Else
                                If stdval <> 0.0 Then '2009/07/15 NO.3006 ADD(IF文のみ)
                                    BarSDVert(mfx, mfd, bg, BarStyle, Horz, _
                                              CSng(yinc + 0.5 * und), CSng(xinc + 0.5 * und), _
                                              CSng(yzero + 0.5 * und), CSng(xzero + 0.5 * ovl), thk, k)
                                    stdval = 0
                                End If

                                .AddData(gi, t)
                                .AddData(gr, t)
                                .AddData(gr + ovl, t + und)
                                .AddData(gi + ovl, t + und)
                            End If
                        End If

                        .CloseData()
                        .CalcPoints(False)

                        If .FillStyle <> FillStyleConstants.FSTransparent Then
                            .FillColor = Darken(.FillColor, 0.01 * barcolor)
                        End If

                    End With

                    'NO.6473 ADD
                    bg.Children.Add(mf, Nothing, Nothing, Nothing)
                    mf.MfParent = bg

                    'y軸へライン追加
                    mf = New MfMake

                    ' Side face along the gr edge, from the anchored end to yzero, shifted by
                    ' (ovl, und) and darkened by sdcolor.
                    AddMfItemBefore(mf, mfx)
                    '新規グラフィックオブジェクトを追加
                    CopyStyle(mf, mft)
                    With mf
                        .FigType = FigTypeConstants.FIG_LINE
                        '位置追加
                        If Horz = 128 Then
                            .AddData(gr, ycenter)
                            .AddData(gr, yzero)
                            .AddData(gr + ovl, yzero + und)
                            .AddData(gr + ovl, ycenter + und)

                        Else
                            .AddData(gr, t)
                            .AddData(gr, yzero)
                            .AddData(gr + ovl, yzero + und)
                            .AddData(gr + ovl, t + und)
                        End If

                        .CloseData()
                        .CalcPoints(False)

                        If .FillStyle <> FillStyleConstants.FSTransparent Then
                            .FillColor = Darken(.FillColor, 0.01 * sdcolor)
                        End If

                    End With

                    'NO.6473 ADD
                    bg.Children.Add(mf, Nothing, Nothing, Nothing)
                    mf.MfParent = bg
                End If
                'ここまでAdd

                mf = New MfMake

                ' The main bar covers the full width, from ycenter (bit 128) or t to yzero,
                ' undarkened.
                AddMfItemBefore(mf, mfx)
                'No.5444 表面の歪み対応
                CopyStyle(mf, mft)
                With mf
                    .FigType = FigTypeConstants.FIG_LINE
                    If Horz = 128 Then
                        .AddData(xcenter, ycenter)
                        .AddData(bwid, ycenter)
                        .AddData(bwid, yzero)
                        .AddData(xcenter, yzero)
                    Else
                        .AddData(xcenter, t)
                        .AddData(bwid, t)
                        .AddData(bwid, yzero)
                        .AddData(xcenter, yzero)
                    End If

                    .CloseData()
                    .CalcPoints(False)

                End With

                'NO.6473 ADD
                bg.Children.Add(mf, Nothing, Nothing, Nothing)
                mf.MfParent = bg
            End If

            ' A bar end beyond t flips bit 128 only for the error bar and caption placement that
            ' follow.
            If (yzero > t) Then
                'Rev.23.02 バーとSDとマーク位置の変更例外対応
                '(41)　詳細→補足-41-3を参照
                Horz = Horz Xor 128 'Rev20.00
            End If

            ' The error bar is shifted by half the shadow offsets, as in the X layout.
            If stdval <> 0.0 Then
                BarSDVert(mfx, mfd, bg, BarStyle, Horz, _
                          CSng(yinc + 0.5 * und), CSng(xinc + 0.5 * und), _
                          CSng(yzero + 0.5 * und), CSng(xzero + 0.5 * ovl), thk, k)
            End If

            If SDStyle = 256 Then 'N.49 UPD 20061208
                mf = New MfMake

                AddMfItemBefore(mf, mfx)
                '新規グラフィックオブジェクトを追加
                CopyStyle(mf, mft)
                With mf
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = mft.FundType
                    .Isotropic = True
                    .Closed = True
                    ' A quarter of the signed width; xcenter 0 and bwid 40 give a 20-unit square
                    ' around (20, yzero).
                    rad = CSng(0.25 * (bwid - xcenter))

                    .SetDiagonal(xcenter + rad, _
                                 yzero + rad, _
                                 bwid - rad, _
                                 yzero - rad, False)
                    .CalcPoints(False)
                End With

                'NO.6473 ADD
                bg.Children.Add(mf, Nothing, Nothing, Nothing)
                mf.MfParent = bg
            End If

            If Len(MarkStr) Then
                mf = New MfMake

                AddMfItemBefore(mf, mfx)
                '新規グラフィックオブジェクトを追加
                CopyFontStyle(mf, mfs)
                With mf
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = FUND_STRINGALONE
                    .WrapMode = MfMake.WrapModeConstants.WRAP_NOFOLD
                    .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                    .FillStyle = FillStyleConstants.FSTransparent
                    .LineStyle = LineStyleConstants.Invisible
                    .Caption = MarkStr
                    ' Bar style 0 moves the caption up or down the value axis by the mark offset,
                    ' with the direction set by bit 128.
                    If BarStyle = 0 Then
                        If Horz = 128 Then
                            yzero = yzero + 0.01 * MarkOffset * Math.Abs(bwid - xcenter)
                        Else
                            yzero = yzero - 0.01 * MarkOffset * Math.Abs(bwid - xcenter)
                        End If
                    Else
                        ' Other styles use the larger of xinc and yinc with bit 128 and the
                        ' smaller without it, then move further away from yzero; a zero deviation
                        ' again gives no offset.
                        If (Horz = 128 AndAlso xinc > yinc) OrElse (Horz = 0 AndAlso xinc < yinc) Then

                            yzero = xinc + Math.Sign(xinc - yzero) * 0.01 * MarkOffset * Math.Abs(bwid - xcenter)
                        Else

                            yzero = yinc + Math.Sign(yinc - yzero) * 0.01 * MarkOffset * Math.Abs(bwid - xcenter)
                        End If
                    End If

                    ' The caption box spans the bar width and is one text-height tall, centred on
                    ' the chosen y.
                    .AddData(xcenter, CSng(yzero - 0.5 * s.Height))
                    .AddData(bwid, CSng(yzero - 0.5 * s.Height))
                    .AddData(bwid, CSng(yzero + 0.5 * s.Height))
                    .AddData(xcenter, CSng(yzero + 0.5 * s.Height))
                    .TextAlign = TextAlignConstants.TA_VCENTER
                    .CalcPoints(False)
                    .Operated = False
                    .OffsetData(CSng(0.5 * ovl), CSng(0.5 * und))
                End With


                bg.Children.Add(mf, Nothing, Nothing, Nothing)
                mf.MfParent = bg
            End If
        End If

        ' The graph is reinserted ahead of the marker, after all its new children, and the marker
        ' is then dropped, so the graph is back in the slot it started in.
        AddMfItemBefore(bg, mfx)
        RemoveMfItem(mfx, False)
    End Function

End Module
