' Builds a distribution graph from a list of numbers. It is either a dot plot with a mean line and
' spread bars, or a box plot, and it is drawn as child figures of a graph object. UpdateBunpuGraph
' reads the values from a linked table range or from the object's comma list. It computes the
' mean, spread or quartiles and maps them linearly into the object's frame. It inserts each new
' line or mark into the page collection ahead of a temporary placeholder, so the rebuilt graph
' keeps its drawing position. Small helpers follow: RemoveSpace and DeleteTabs strip spaces or
' control characters, GetParamComma consumes comma-separated tokens, and SortSingle sorts a Single
' range in place.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
Imports VB = Microsoft.VisualBasic
Imports System.Resources

Partial Module modMain

    ' 透過型テキストボックスのためのWindow SyleフラグWS_EX_TRANSPARENTの値を定義

    ' 2006/09/01

    ' MfPageの構成変数を宣言

    '///////////////////// UpdateBunpuGraph ////////////////////
    ' 概要 : bgに与えられたデータからBUNPU（分布図）を描画する
    ' 変数 :
    ' bg   : UpdateBunpuGraphメソッドがCallされたオブジェクトの入ったMfMakeオブジェクト
    ' 戻値 : ErrorOccurred型
    ' 注   : Public指定なのは，VB6.0版で標準モジュール内の関数のため

    Public Function UpdateBunpuGraph(ByVal bg As MfMake, ByVal bFromDialog As Boolean,
      Optional ByRef vBunpuMean As Single = 0, Optional ByRef vBunpuSD As Single = 0) As ErrorOccurred

        ' c and CutG are scratch references reused for every child figure created below; CutG
        ' first walks the old children before being reused.
        Dim c, CutG As MfMake
        ' CFund is a placeholder that marks bg's slot in the page collection; every new child and
        ' finally bg itself are inserted before it, and it is removed at the end or on each early
        ' exit.
        Dim CFund As MfMake = New MfMake
        ' When bg is already on the page, the placeholder takes its position right after bg and bg
        ' is taken out; otherwise the placeholder is appended at the end of the collection.
        If MfCollection(MfPage).Exists(bg.Key) Then
            AddMfItemAfter(CFund, bg)
            RemoveMfItem(bg, False)
        Else
            AddMfItem(CFund)
        End If
        ' FundHr picks up the size of the first isotropic fundamental child left from the previous
        ' build, which reflects any resizing done on the marks; it stays 0 when there is none.
        Dim FundHr As Single
        For Each CutG In bg.Children
            If CutG.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                If CutG.Isotropic Then
                    FundHr = CutG.SizeX()
                    Exit For
                End If
            End If
        Next CutG
        ' All children are discarded only after FundHr is read, because that read needs the old
        ' children; the whole graph is rebuilt from scratch on each call.
        bg.DeleteChildren(False)         ' Childrenをすべて削除しておく

        Dim ax1, ax2, ax3, dx, BunpuSD, vmin, vmax As Single
        Dim v() As Single
        Dim BunpuX, BunpuY, BunpuSE_X1, BunpuSE_X2, BunpuSE_Y1, BunpuSE_Y2, BunpuMark_X, BunpuMean, BunpuMarkPos As Single
        Dim BunpuMarks(), Pr(), Pr2() As Single
        Dim BunpuStdWidth As Single
        Dim BunpuMedian, BunpuSize As Single
        Dim Q0, Q1, Q2, Q3, Q4 As Single
        Dim NumData As Integer
        Dim BGStr As String
        Dim tblRow, tblCol As Integer
        Dim i As Integer

        Dim FundBunpu As MfMake = New MfMake        ' 個々の点を表す図形
        Dim BunpuType As BunpuTypeConstants
        Dim BunpuLineWidth As Single
        Dim BunpuLineColor As Integer
        Dim BunpuDataFrom As Integer
        Dim BunpuNoLine As Boolean       ' Trueのとき各点を平均線などの後に描く

        ' 格納すべきBunpuオブジェクトの個数を調べる
        With bg
            ' LimZ1Str links the graph to a table as "|"-separated fields: the source table key
            ' passed to FindSourceTable, then r1, c1, r2, c2; the values are re-read here so the
            ' graph follows table edits.
            If Len(.LimZ1Str) > 0 Then
                Dim sa() As String
                sa = Split(.LimZ1Str, "|")
                Dim XSh As XSheet ' 操作しているシート
                Dim sRstTable As MfMake
                sRstTable = FindSourceTable(MfPage, sa(0))
                If sRstTable IsNot Nothing Then
                    XSh = New XSheet
                    ' The scratch sheet is reset and put in table mode before GetTableData fills
                    ' it from the source table.
                    XSh.Clear(1, 1, False)
                    Dim r1, c1, r2, c2 As Integer
                    r1 = CInt(sa(1))
                    c1 = CInt(sa(2))
                    r2 = CInt(sa(3))
                    c2 = CInt(sa(4))
                    XSh.TableMode = True
                    GetTableData(sRstTable, tblRow, tblCol, XSh)
                    With XSh
                        Dim Rs As Integer
                        ' Equal start and end columns mean the range runs down column c1 from r1
                        ' to r2; otherwise it runs across row r1 from c1 to c2 and r2 is not used.
                        ' CellTextEx takes the column first, then the row.
                        If c1 = c2 Then
                            For Rs = r1 To r2
                                Dim st As String
                                st = .CellTextEx(c1, Rs, True)
                                ' BGStr keeps every cell, empty ones included, joined by commas,
                                ' while NumData counts only non-empty cells; e.g. cells "1", "",
                                ' "3" give "1,,3" and NumData 2.
                                If Rs = r1 Then
                                    BGStr = st
                                Else
                                    BGStr = BGStr + "," + st
                                End If
                                If Len(st) Then
                                    NumData = NumData + 1
                                End If
                            Next Rs
                        Else
                            For Rs = c1 To c2
                                Dim st As String
                                st = .CellTextEx(Rs, r1, True)
                                If Rs = c1 Then
                                    BGStr = st
                                Else
                                    BGStr = BGStr + "," + st
                                End If
                                If Len(st) Then
                                    NumData = NumData + 1
                                End If
                            Next Rs
                        End If
                    End With
                    ' Writing the table text into BGValue lets table-linked and typed graphs share
                    ' the same parsing path below.
                    .BGValue = BGStr
                    ' A range with no filled cell leaves without drawing: the placeholder is
                    ' removed and bg is detached from its parent; bg, already taken out of the
                    ' page collection above, is not put back.
                    If NumData = 0 Then
                        RemoveMfItem(CFund, False)
                        bg.DetachParent()
                        Exit Function
                    End If
                End If
            End If

            ' The text from SingleComma must contain at least one comma, so fewer than two fields
            ' end with ERROR_OCCURRED; this also guarantees n - 1 is at least 1 in the spread
            ' formulas.
            Dim str As String = SingleComma(.BGValue)
            If InStr(str, ",") = 0 Then
                RemoveMfItem(CFund, False)
                bg.DetachParent()
                UpdateBunpuGraph = ErrorOccurred.ERROR_OCCURRED
                Exit Function
            End If
            Dim s() As String = Split(str, ",")
            ' n is the number of comma fields; e.g. "2,4,6" gives n = 3 and arrays indexed 0 to 2.
            Dim n As Integer = UBound(s) + 1

            ReDim v(n - 1)
            ReDim BunpuMarks(n - 1)
            ReDim Pr(n - 1)
            ReDim Pr2(n - 1)

            Dim BError As Boolean
            ' Each field is tested with Eval between StartCheckNumeric and EndCheckNumeric; the
            ' first field that sets EvalError stops the loop. The stored number comes from Val of
            ' the text, not from the Eval result.
            StartCheckNumeric()
            For i = 0 To n - 1
                Eval(s(i))
                If EvalError() Then
                    BError = True
                    Exit For
                End If
                v(i) = Val(s(i))
            Next i
            EndCheckNumeric()
            If BError Then
                ' The message tells the user that the data contains values that cannot be
                ' converted to numbers; the same cleanup as the other failure exits follows.
                GMsgBox("数値に変換できないデータが含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                RemoveMfItem(CFund, False)
                bg.DetachParent()
                UpdateBunpuGraph = ErrorOccurred.ERROR_OCCURRED
                Exit Function
            End If

            ' The mean and median lines start with bg's own line width and color; the fields of
            ' BGMark below may override them.
            BunpuLineWidth = .LineWidth
            BunpuLineColor = .LineColor
            str = .BGMark

            ' 2016/09/28 それぞれの点を表す図形へ展開する
            If Len(str) Then
                str = .BGMark
                FundBunpu.FundType = GetParam(str)
                FundBunpu.LineWidth = GetParamSng(str)
                Dim li As Integer
                li = GetParamLng(str)
                If li < 0 Then
                    FundBunpu.LineColor = 0
                    FundBunpu.LineStyle = LineStyleConstants.Invisible
                Else
                    FundBunpu.LineColor = li
                    FundBunpu.LineStyle = LineStyleConstants.Solid
                End If
                li = GetParamLng(str)
                If li < 0 Then
                    FundBunpu.FillColor = 0
                    FundBunpu.FillStyle = FillStyleConstants.FSTransparent
                Else
                    FundBunpu.FillColor = li
                    FundBunpu.FillStyle = FillStyleConstants.FSSolid
                End If
                BunpuSize = GetParamSng(str)        ' 各点のマークの大きさ
                BunpuType = GetParamLng(str)        ' 分布図の種類
                ' Optional fields follow the graph type: the mean/median line width and color, the
                ' quartile rule passed to GetQuartile (2 when absent), two flags that restore bg's
                ' line width or color when 0, and the flag that draws the points after the lines.
                If Len(str) Then
                    BunpuLineWidth = GetParamSng(str)    ' 平均線・中央値線の線幅
                    BunpuLineColor = GetParamLng(str)    ' 平均線・中央値線の線色
                End If
                If Len(str) Then BunpuDataFrom = GetParamLng(str) Else BunpuDataFrom = 2 ' Boxplotの3分位値を決める条件 2016/10/03
                If Len(str) Then
                    If GetParamLng(str) = 0 Then BunpuLineWidth = .LineWidth
                    If GetParamLng(str) = 0 Then BunpuLineColor = .LineColor
                End If
                If Len(str) Then BunpuNoLine = GetParamLng(str) ' 2016/09/29
            Else
                FundBunpu.FundType = FUND_ELLIPSE   ' "ellipse"
                FundBunpu.LineWidth = 1
                FundBunpu.LineColor = .LineColor
                FundBunpu.LineStyle = LineStyleConstants.Solid
                FundBunpu.FillColor = .FillColor
                FundBunpu.FillStyle = .FillStyle
                BunpuSize = Math.Abs(Eval(.BGStd).Real)
                If Eval(.BGStd).Real <= 0 Then
                    BunpuType = BunpuTypeConstants.BunpuSE
                Else
                    BunpuType = BunpuTypeConstants.BunpuSD
                End If
                BunpuDataFrom = 2 ' Figureのデータ数を使う 2016/10/03
            End If
            ' Outside the dialog, the mark size follows the size of the existing marks. A size of
            ' 0 adopts FundHr; a relative difference over 10% adopts it unless a resize is in
            ' progress. E.g. size 4 and FundHr 5 give 0.25, so the size becomes 5; FundHr 4.2
            ' gives 0.05, so 4 is kept.
            If Not bFromDialog Then
                If FundHr > 0 Then
                    If BunpuSize = 0 Then
                        BunpuSize = FundHr
                    Else
                        If Math.Abs(BunpuSize - FundHr) / BunpuSize > 0.1 Then
                            If Not pubBunpuSizing Then ' 分布図の大きさ変更中ではない
                                BunpuSize = FundHr
                            End If
                        End If
                    End If
                    ' The adopted size is written back, rounded to three decimals, into index 4 of
                    ' BGMark, the same field read as the mark size above, so it persists across
                    ' rebuilds.
                    If BunpuSize > 0 AndAlso Len(.BGMark) > 0 Then
                        Dim sGet() As String
                        sGet = Split(.BGMark, "|")
                        sGet(4) = Math.Round(BunpuSize, 3)
                        .BGMark = Join(sGet, "|")
                    End If
                End If
            End If

            ' Quartiles are computed only for box plots; for other types Q0 to Q4 keep their
            ' initial 0.
            If BunpuType = BunpuTypeConstants.BunpuBox Then GetQuartile(v, n, Q2, Q1, Q3, Q0, Q4, BunpuDataFrom)

            Dim sum, Mean, vmax1, vmin1 As Single
            For i = 0 To n - 1
                sum = sum + v(i)
            Next i
            ' The mean is also handed back through vBunpuMean; e.g. 2, 4, 6 give sum 12 and mean
            ' 4.
            Mean = sum / n              ' 平均値の計算
            vBunpuMean = Mean
            ' The extremes start at -1E33 and 1E33 so that the first qualifying value replaces
            ' them.
            sum = 0 : vmax1 = -1.0E+33 : vmin1 = 1.0E+33

            ' One pass sums squared deviations and finds the whisker ends: the largest value not
            ' above Q4 and the smallest not below Q0.
            For i = 0 To n - 1
                sum = sum + (v(i) - Mean) ^ 2
                If v(i) > vmax1 AndAlso v(i) <= Q4 Then vmax1 = v(i)    ' Boxplotではヒゲの先端 上限
                If v(i) < vmin1 AndAlso v(i) >= Q0 Then vmin1 = v(i)    ' Boxplotではヒゲの先端 下限
            Next i
            ' For 2, 4, 6 the squared deviations sum to 8. BunpuSD gives sqrt(8/2) = 2, BunpuSDn
            ' gives sqrt(8/3) ≈ 1.633, and the default case (standard error) gives 2/sqrt(3) ≈
            ' 1.155.
            Select Case BunpuType
                Case BunpuTypeConstants.BunpuSD
                    BunpuSD = CSng(Math.Sqrt(sum / (n - 1)))         ' 計算標準偏差
                Case BunpuTypeConstants.BunpuSDn
                    BunpuSD = CSng(Math.Sqrt(sum / n))               ' 計算標準偏差
                Case BunpuTypeConstants.BunpuCI
                    ' The confidence half-width is the standard error times the inv_t value for
                    ' 0.025 with n - 1 degrees of freedom; the bars run from mean + BunpuSD to
                    ' mean - BunpuSD, so the sign of that value does not change what is drawn.
                    BunpuSD = CSng(Math.Sqrt(sum / (n - 1)) / Math.Sqrt(n) * Eval("inv_t(0.025," & CStr(n - 1) & ")").Real)
                Case Else
                    BunpuSD = CSng(Math.Sqrt(sum / (n - 1)) / Math.Sqrt(n))
            End Select

            ' The spread is also handed back through vBunpuSD.
            vBunpuSD = BunpuSD

            ' Axis limits, cap width (in percent) and mark position are expressions, so each is
            ' evaluated with Eval.
            vmin = Eval(.BGMin).Real  ' 下限
            vmax = Eval(.BGMax).Real
            BunpuStdWidth = Eval(.BGStdWidth).Real
            BunpuMarkPos = Eval(.BGMarkPos).Real

            Dim lastVer As Boolean
            lastVer = (.BGStyle = 1)                    ' 2016/10/01
            ' Corners 0 and 2 of bg's data points frame the graph. Values map linearly from
            ' vmin..vmax onto ax1..ax3 horizontally or dx..ax2 vertically; e.g. vmin 0, vmax 10,
            ' ax1 100, ax3 200 put mean 4 at 140.
            ax1 = .DataX(0)
            ax2 = .DataY(0)
            ax3 = .DataX(2)
            dx = .DataY(2)
            ' With "KeyPoints", the first five values are taken as given minimum, Q1, median, Q3
            ' and maximum. Replacing v(0) and v(4) with Q1 and Q3 keeps them inside the whiskers,
            ' so they are not drawn as outliers. At least five values are needed.
            If .YFuncStr = "KeyPoints" Then     ' スケールされた実測値
                vmin1 = v(0)
                Q1 = v(1)
                Q2 = v(2)
                Q3 = v(3)
                vmax1 = v(4)
                v(0) = v(1)
                v(4) = v(3)
            End If

            With bg                         ' BUNPUのマークをつける
                If .ExchangeXY Then         ' x軸目盛のないグラフ(縦書きなど)
                    Dim ym As Single
                    ' In this orientation values run horizontally, and the error bar or box is
                    ' centred on ym, the vertical middle of the frame.
                    ym = 0.5 * (ax2 + dx)
                    Dim VerticalLineLength2 As Single
                    ' Cap half-length is the frame height times BGStdWidth over 200; e.g. height
                    ' 40 and width 50 give 10, so the cap spans 20, half the frame.
                    VerticalLineLength2 = Math.Abs(ax2 - dx) * BunpuStdWidth / 200       ' 200で割ることで幅が1/2になる
                    If BunpuType <> BunpuTypeConstants.BunpuBox Then
                        ' Insertion order before CFund is drawing order: the points come first
                        ' here unless BunpuNoLine, in which case they are added after the lines so
                        ' they draw on top.
                        If Not BunpuNoLine Then BunpuHorzData(bg, CFund, FundBunpu, n, BunpuY, ym, ax2, dx,
                                                          BunpuMarkPos, BunpuMark_X, ax1, ax3, v, vmin, vmax, BunpuMarks, Pr, lastVer, Pr2, BunpuSize) ' 縦幅が大きくなった 添字0開始 2010/05/17
                        If BunpuType <> BunpuTypeConstants.BunpuNoGraph Then    ' BunpuNoGraphの時：各点が表示されているだけの状態
                            ' Mean and both bar ends use the horizontal mapping; e.g. mean 4 and
                            ' spread 2 on 0..10 over 100..200 give 140, 160 and 120.
                            BunpuMean = ax1 + (ax3 - ax1) * (Mean - vmin) / (vmax - vmin)
                            BunpuSE_X1 = ax1 + (ax3 - ax1) * (Mean + BunpuSD - vmin) / (vmax - vmin)
                            BunpuSE_X2 = ax1 + (ax3 - ax1) * (Mean - BunpuSD - vmin) / (vmax - vmin)
                            ' The error bar is skipped when the spread is 0, and its end caps also
                            ' need a nonzero cap length.
                            If BunpuSD <> 0 Then
                                c = New MfMake       ' 添字1開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, bg)
                                With c
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                    .AddData(BunpuSE_X1, ym)
                                    .AddData(BunpuSE_X2, ym)
                                    .CalcPoints(False)
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)
                                c.MfParent = bg
                                If VerticalLineLength2 <> 0 Then
                                    c = New MfMake     ' 添字2開始
                                    AddMfItemBefore(c, CFund)
                                    CopyStyle(c, bg)
                                    With c
                                        .FigType = FigTypeConstants.FIG_LINE
                                        .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                        .AddData(BunpuSE_X1, ym - VerticalLineLength2)
                                        .AddData(BunpuSE_X1, ym + VerticalLineLength2)
                                        .CalcPoints(False)
                                    End With
                                    bg.Children.Add(c, Nothing, Nothing, Nothing)
                                    c.MfParent = bg
                                    c = New MfMake     ' 添字3開始
                                    AddMfItemBefore(c, CFund)
                                    CopyStyle(c, bg)
                                    With c
                                        .FigType = FigTypeConstants.FIG_LINE
                                        .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                        .AddData(BunpuSE_X2, ym - VerticalLineLength2)
                                        .AddData(BunpuSE_X2, ym + VerticalLineLength2)
                                        .CalcPoints(False)
                                    End With
                                    bg.Children.Add(c, Nothing, Nothing, Nothing)
                                    c.MfParent = bg
                                End If
                            End If
                            ' The mean line crosses the full frame height; its width and color are
                            ' set after CopyStyle so they override bg's style.
                            c = New MfMake       ' 添字4開始
                            AddMfItemBefore(c, CFund)
                            CopyStyle(c, bg)
                            With c
                                .FigType = FigTypeConstants.FIG_LINE
                                .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                .AddData(BunpuMean, ax2)
                                .AddData(BunpuMean, dx)
                                .CalcPoints(False)
                                .LineWidth = BunpuLineWidth
                                .LineColor = BunpuLineColor
                            End With
                            bg.Children.Add(c, Nothing, Nothing, Nothing)
                            c.MfParent = bg
                        End If
                        If BunpuNoLine Then
                            BunpuHorzData(bg, CFund, FundBunpu, n, BunpuY, ym, ax2, dx,
                                          BunpuMarkPos, BunpuMark_X, ax1, ax3, v, vmin, vmax, BunpuMarks, Pr, lastVer, Pr2, BunpuSize)
                        End If
                    Else
                        ' Boxplot
                        Dim BxV_Q1, BxV_Q3, BP_upY, BxV_Q4 As Single
                        ' Box edges sit at Q1 and Q3; a whisker is drawn only when its end lies
                        ' beyond the box, i.e. vmin1 below Q1 or vmax1 above Q3.
                        BxV_Q1 = ax1 + (ax3 - ax1) * (Q1 - vmin) / (vmax - vmin)
                        BxV_Q3 = ax1 + (ax3 - ax1) * (Q3 - vmin) / (vmax - vmin)
                        If vmin1 < Q1 Then
                            BP_upY = ax1 + (ax3 - ax1) * (vmin1 - vmin) / (vmax - vmin)
                            c = New MfMake       ' 添字1開始
                            AddMfItemBefore(c, CFund)
                            CopyStyle(c, bg)
                            With c
                                .FigType = FigTypeConstants.FIG_LINE
                                .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                .AddData(BxV_Q1, ym)
                                .AddData(BP_upY, ym)
                                .CalcPoints(False)
                            End With
                            bg.Children.Add(c, Nothing, Nothing, Nothing)
                            c.MfParent = bg
                        End If
                        If vmax1 > Q3 Then
                            BxV_Q4 = ax1 + (ax3 - ax1) * (vmax1 - vmin) / (vmax - vmin)
                            c = New MfMake       ' 添字2開始
                            AddMfItemBefore(c, CFund)
                            CopyStyle(c, bg)
                            With c
                                .FigType = FigTypeConstants.FIG_LINE
                                .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                .AddData(BxV_Q3, ym)
                                .AddData(BxV_Q4, ym)
                                .CalcPoints(False)
                            End With
                            bg.Children.Add(c, Nothing, Nothing, Nothing)
                            c.MfParent = bg
                        End If
                        ' Caps mark the whisker ends under the same conditions as the whiskers
                        ' themselves.
                        If Not VerticalLineLength2 = 0 Then
                            If vmin1 < Q1 Then
                                c = New MfMake       ' 添字3開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, bg)
                                With c
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                    .AddData(BP_upY, ym - VerticalLineLength2)
                                    .AddData(BP_upY, ym + VerticalLineLength2)
                                    .CalcPoints(False)
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)
                                c.MfParent = bg
                            End If
                            If vmax1 > Q3 Then
                                c = New MfMake       ' 添字4開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, bg)
                                With c
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                    .AddData(BxV_Q4, ym - VerticalLineLength2)
                                    .AddData(BxV_Q4, ym + VerticalLineLength2)
                                    .CalcPoints(False)
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)
                                c.MfParent = bg
                            End If
                        End If
                        ' For a filled box, a rectangle with an invisible outline is added first,
                        ' so its fill lies under the median line and outline added after it;
                        ' repeating the first corner and setting Closed closes the shape.
                        If .FillStyle <> FillStyleConstants.FSTransparent Then   ' 中をすべて塗りつぶす長方形を先に描く
                            CutG = New MfMake
                            AddMfItemBefore(CutG, CFund)
                            CopyStyle(CutG, bg)
                            With CutG
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineStyle = LineStyleConstants.Invisible
                                .GeometricPen = GeometricPenConstants.GPEN_RECT
                                .SetDiagonal(BxV_Q1, ax2, BxV_Q3, dx, False)
                                .AddData(.DataX(0), .DataY(0))
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            bg.Children.Add(CutG, Nothing, Nothing, Nothing)
                            CutG.MfParent = bg
                        End If

                        BunpuMedian = ax1 + (ax3 - ax1) * (Q2 - vmin) / (vmax - vmin)
                        c = New MfMake       ' 添字4開始
                        AddMfItemBefore(c, CFund)
                        CopyStyle(c, bg)
                        With c
                            .FigType = FigTypeConstants.FIG_LINE
                            .GeometricPen = GeometricPenConstants.GPEN_FLAT
                            .LineWidth = BunpuLineWidth
                            .LineColor = BunpuLineColor
                            ' If the median color equals the box fill color, the page background
                            ' color is used instead, so the median stays visible on the fill.
                            If bg.FillStyle <> FillStyleConstants.FSTransparent AndAlso bg.FillColor = c.LineColor Then
                                c.LineColor = MfCollection(MfPage).BackColor
                            End If
                            .AddData(BunpuMedian, ax2)
                            .AddData(BunpuMedian, dx)
                            .CalcPoints(False)
                        End With
                        bg.Children.Add(c, Nothing, Nothing, Nothing)
                        c.MfParent = bg

                        CutG = New MfMake       ' 添字5開始
                        AddMfItemBefore(CutG, CFund)
                        CopyStyle(CutG, bg)
                        With CutG
                            .FigType = FigTypeConstants.FIG_LINE
                            ' The outline rectangle is forced transparent so that it cannot paint
                            ' over the median line added before it.
                            .FillStyle = FillStyleConstants.FSTransparent
                            .GeometricPen = GeometricPenConstants.GPEN_RECT
                            .SetDiagonal(BxV_Q1, ax2, BxV_Q3, dx, False)
                            .AddData(.DataX(0), .DataY(0))
                            .Closed = True
                            .CalcPoints(False)
                        End With
                        bg.Children.Add(CutG, Nothing, Nothing, Nothing)
                        CutG.MfParent = bg

                        ' Values outside the whisker ends are drawn as individual marks from the
                        ' FundBunpu template, centred on the value in a square of side BunpuSize;
                        ' e.g. size 6 at x 140 spans 137 to 143.
                        For i = 0 To n - 1
                            If v(i) < vmin1 Or vmax1 < v(i) Then
                                c = New MfMake       ' 添字6開始-22開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, FundBunpu)
                                With c
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                    .Isotropic = True    ' 円を描く
                                    .FundType = FundBunpu.FundType
                                    BunpuMark_X = ax1 + (ax3 - ax1) * (v(i) - vmin) / (vmax - vmin)
                                    BunpuY = ym
                                    .SetDiagonal(BunpuMark_X - 0.5 * BunpuSize, BunpuY - 0.5 * BunpuSize, BunpuMark_X + 0.5 * BunpuSize, BunpuY + 0.5 * BunpuSize, False)  ' (x1,y1)-(x2,y2)
                                    .CalcPoints(False)    ' 座標値の計算
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)      ' 指定されたMfMakeオブジェクトのChildrenに加える
                                c.MfParent = bg
                            End If
                        Next i
                    End If

                Else        ' x軸目盛のあるグラフ
                    ' Here values run vertically and the bar or box is centred on BunpuX, the
                    ' horizontal middle of the frame.
                    BunpuX = 0.5 * (ax1 + ax3)
                    Dim VerticalLineLength2 As Single
                    ' Cap half-length uses the frame width instead of its height, with the same
                    ' percent-over-200 rule.
                    VerticalLineLength2 = Math.Abs(ax1 - ax3) * BunpuStdWidth / 200
                    If BunpuType <> BunpuTypeConstants.BunpuBox Then

                        If Not BunpuNoLine Then BunpuVertData(bg, CFund, FundBunpu, n, BunpuY, ax2, dx,
                                                          BunpuMarkPos, BunpuMark_X, BunpuX, ax1, ax3, v, vmin, vmax, BunpuMarks, Pr, lastVer, Pr2, BunpuSize) ' 縦幅が大きくなった 添字0開始 2010/05/17

                        If BunpuType <> BunpuTypeConstants.BunpuNoGraph Then    ' BunpuNoGraphの時：各点が表示されているだけの状態
                            ' The vertical mapping runs from dx at vmin to ax2 at vmax; e.g. dx
                            ' 300, ax2 100 on 0..10 put mean 4 at 300 - 200 × 0.4 = 220.
                            BunpuMean = dx + (ax2 - dx) * (Mean - vmin) / (vmax - vmin)
                            BunpuSE_Y1 = dx + (ax2 - dx) * (Mean + BunpuSD - vmin) / (vmax - vmin)
                            BunpuSE_Y2 = dx + (ax2 - dx) * (Mean - BunpuSD - vmin) / (vmax - vmin)
                            If BunpuSD <> 0 Then
                                c = New MfMake       ' 添字1開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, bg)
                                With c
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                    .AddData(BunpuX, BunpuSE_Y1)
                                    .AddData(BunpuX, BunpuSE_Y2)
                                    .CalcPoints(False)
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)
                                c.MfParent = bg
                                If VerticalLineLength2 <> 0 Then
                                    c = New MfMake     ' 添字2開始
                                    AddMfItemBefore(c, CFund)
                                    CopyStyle(c, bg)
                                    With c
                                        .FigType = FigTypeConstants.FIG_LINE
                                        .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                        .AddData(BunpuX - VerticalLineLength2, BunpuSE_Y1)
                                        .AddData(BunpuX + VerticalLineLength2, BunpuSE_Y1)
                                        .CalcPoints(False)
                                    End With
                                    bg.Children.Add(c, Nothing, Nothing, Nothing)
                                    c.MfParent = bg
                                    c = New MfMake     ' 添字3開始
                                    AddMfItemBefore(c, CFund)
                                    CopyStyle(c, bg)
                                    With c
                                        .FigType = FigTypeConstants.FIG_LINE
                                        .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                        .AddData(BunpuX - VerticalLineLength2, BunpuSE_Y2)
                                        .AddData(BunpuX + VerticalLineLength2, BunpuSE_Y2)
                                        .CalcPoints(False)
                                    End With
                                    bg.Children.Add(c, Nothing, Nothing, Nothing)
                                    c.MfParent = bg
                                End If
                            End If
                            c = New MfMake       ' 添字4開始
                            AddMfItemBefore(c, CFund)
                            CopyStyle(c, bg)
                            With c
                                .FigType = FigTypeConstants.FIG_LINE
                                .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                .AddData(ax1, BunpuMean)
                                .AddData(ax3, BunpuMean)
                                .CalcPoints(False)
                                .LineWidth = BunpuLineWidth
                                .LineColor = BunpuLineColor
                            End With
                            bg.Children.Add(c, Nothing, Nothing, Nothing)
                            c.MfParent = bg
                        End If
                        If BunpuNoLine Then
                            BunpuVertData(bg, CFund, FundBunpu, n, BunpuY, ax2, dx,
                                          BunpuMarkPos, BunpuMark_X, BunpuX, ax1, ax3, v, vmin, vmax, BunpuMarks, Pr, lastVer, Pr2, BunpuSize)
                        End If
                    Else
                        ' Boxplot
                        Dim BxV_Q1, BxV_Q3, BP_upX, BxV_Q4 As Single
                        ' Box edges, whiskers and caps mirror the horizontal case with x and y
                        ' exchanged.
                        BxV_Q1 = dx + (ax2 - dx) * (Q1 - vmin) / (vmax - vmin)
                        BxV_Q3 = dx + (ax2 - dx) * (Q3 - vmin) / (vmax - vmin)
                        If vmin1 < Q1 Then
                            BP_upX = dx + (ax2 - dx) * (vmin1 - vmin) / (vmax - vmin)
                            c = New MfMake       ' 添字1開始
                            AddMfItemBefore(c, CFund)
                            CopyStyle(c, bg)
                            With c
                                .FigType = FigTypeConstants.FIG_LINE
                                .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                .AddData(BunpuX, BxV_Q1)
                                .AddData(BunpuX, BP_upX)
                                .CalcPoints(False)
                            End With
                            bg.Children.Add(c, Nothing, Nothing, Nothing)
                            c.MfParent = bg
                        End If
                        If vmax1 > Q3 Then
                            BxV_Q4 = dx + (ax2 - dx) * (vmax1 - vmin) / (vmax - vmin)
                            c = New MfMake       ' 添字2開始
                            AddMfItemBefore(c, CFund)
                            CopyStyle(c, bg)
                            With c
                                .FigType = FigTypeConstants.FIG_LINE
                                .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                .AddData(BunpuX, BxV_Q3)
                                .AddData(BunpuX, BxV_Q4)
                                .CalcPoints(False)
                            End With
                            bg.Children.Add(c, Nothing, Nothing, Nothing)
                            c.MfParent = bg
                        End If
                        If Not VerticalLineLength2 = 0 Then
                            If vmin1 < Q1 Then
                                c = New MfMake       ' 添字3開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, bg)
                                With c
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                    .AddData(BunpuX - VerticalLineLength2, BP_upX)
                                    .AddData(BunpuX + VerticalLineLength2, BP_upX)
                                    .CalcPoints(False)
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)
                                c.MfParent = bg
                            End If
                            If vmax1 > Q3 Then
                                c = New MfMake       ' 添字4開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, bg)
                                With c
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_FLAT
                                    .AddData(BunpuX - VerticalLineLength2, BxV_Q4)
                                    .AddData(BunpuX + VerticalLineLength2, BxV_Q4)
                                    .CalcPoints(False)
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)
                                c.MfParent = bg
                            End If
                        End If
                        ' The fill rectangle again comes before the median line and the outline,
                        ' for the same layering reason.
                        If .FillStyle <> FillStyleConstants.FSTransparent Then   ' 中をすべて塗りつぶす長方形を先に描く 2016/09/08
                            CutG = New MfMake
                            AddMfItemBefore(CutG, CFund)
                            CopyStyle(CutG, bg)
                            With CutG
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineStyle = LineStyleConstants.Invisible
                                .GeometricPen = GeometricPenConstants.GPEN_RECT
                                .SetDiagonal(ax1, BxV_Q1, ax3, BxV_Q3, False)
                                .AddData(.DataX(0), .DataY(0))
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            bg.Children.Add(CutG, Nothing, Nothing, Nothing)
                            CutG.MfParent = bg
                        End If

                        BunpuMedian = dx + (ax2 - dx) * (Q2 - vmin) / (vmax - vmin)
                        c = New MfMake       ' 添字5開始
                        AddMfItemBefore(c, CFund)
                        CopyStyle(c, bg)
                        With c
                            .FigType = FigTypeConstants.FIG_LINE
                            .GeometricPen = GeometricPenConstants.GPEN_FLAT
                            .LineWidth = BunpuLineWidth
                            .LineColor = BunpuLineColor
                            If bg.FillStyle <> FillStyleConstants.FSTransparent AndAlso bg.FillColor = c.LineColor Then
                                c.LineColor = MfCollection(MfPage).BackColor
                            End If
                            .AddData(ax1, BunpuMedian)
                            .AddData(ax3, BunpuMedian)
                            .CalcPoints(False)
                        End With
                        bg.Children.Add(c, Nothing, Nothing, Nothing)
                        c.MfParent = bg

                        CutG = New MfMake       ' 添字6開始
                        AddMfItemBefore(CutG, CFund)
                        CopyStyle(CutG, bg)
                        With CutG
                            .FigType = FigTypeConstants.FIG_LINE
                            .FillStyle = FillStyleConstants.FSTransparent
                            .GeometricPen = GeometricPenConstants.GPEN_RECT
                            .SetDiagonal(ax1, BxV_Q1, ax3, BxV_Q3, False)
                            .AddData(.DataX(0), .DataY(0))
                            .Closed = True
                            .CalcPoints(False)
                        End With
                        bg.Children.Add(CutG, Nothing, Nothing, Nothing)
                        CutG.MfParent = bg

                        ' Outlier marks keep x at BunpuX and take y from the vertical mapping of
                        ' each value.
                        For i = 0 To n - 1
                            If v(i) < vmin1 Or vmax1 < v(i) Then
                                c = New MfMake       ' 添字7開始-23開始
                                AddMfItemBefore(c, CFund)
                                CopyStyle(c, FundBunpu)
                                With c
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                    .Isotropic = True    ' 円を描く
                                    .FundType = FundBunpu.FundType
                                    BunpuMark_X = BunpuX
                                    BunpuY = dx + (ax2 - dx) * (v(i) - vmin) / (vmax - vmin)
                                    .SetDiagonal(BunpuMark_X - 0.5 * BunpuSize, BunpuY - 0.5 * BunpuSize, BunpuMark_X + 0.5 * BunpuSize, BunpuY + 0.5 * BunpuSize, False)  ' (x1,y1)-(x2,y2)
                                    .CalcPoints(False)    ' 座標値の計算
                                End With
                                bg.Children.Add(c, Nothing, Nothing, Nothing)      ' 指定されたMfMakeオブジェクトのChildrenに加える
                                c.MfParent = bg
                            End If
                        Next i
                    End If
                End If
                ' bg is placed after all its new children, in front of the placeholder; removing
                ' the placeholder leaves bg in the slot it held before the rebuild, or at the end
                ' for a new graph.
                AddMfItemBefore(bg, CFund)   ' Fundamental図形の後ろにBUNPU図形を配置するようCFundを並びかえる
                RemoveMfItem(CFund, False)
            End With
        End With
    End Function

    '////////////////////////////////////////////////////////////////
    '　機能：Textから半角空白を除く
    ' 戻り：削除された文字列
    ' 変数：t    処理する文字列
    ' 備考：
    '////////////////////////////////////////////////////////////////
    Public Function RemoveSpace(ByVal t As String) As String
        ' Only ASCII spaces and tabs are removed; e.g. " 1, 2<tab>" becomes "1,2". Other
        ' whitespace, such as full-width spaces, is kept.
        t = Replace(t, " ", "")
        Return Replace(t, vbTab, "") ' 文字列tから空白とタブを除く　2010/05/26
    End Function

    '////////////////////////////////////////////////////////////////
    '　機能：テキストボックスとコンボボックスからタブを取り除く
    ' 変数：tbox   -> 処理するコントロール
    ' 戻り：なし
    ' 備考：
    '////////////////////////////////////////////////////////////////
    Sub DeleteTabs(ByVal tbox As Control)   ' 入力された文字列内のタブを取り除く
        Dim i As Integer
        Dim sBef As String, sNew As String
        sBef = tbox.Text
        sNew = ""
        ' Every character with a code below &H20 is dropped, so tabs, CR, LF and other control
        ' characters all go.
        For i = 1 To Len(sBef)
            Dim s As String = Mid(sBef, i, 1)
            If Asc(s) >= &H20 Then '##A 2009/03/15
                sNew = sNew & s
            End If
        Next
        ' Text is assigned only when something was removed, so an unchanged control gets no
        ' assignment and no TextChanged event.
        If Not (sBef = sNew) Then tbox.Text = sNew
    End Sub

    '////////////////////////////////////////////////////////////////
    '　機能：変数sをカンマで区切り，カンマより手前の文字列を返し，
    '　　　　カンマ及びそれよりも前の文字列をs中から削除する
    ' 変数：s  -> 区切られる文字列
    ' 戻り：取り出された文字列
    ' 備考：返り値に代入されている文字列はsから削除されている
    '////////////////////////////////////////////////////////////////
    Function GetParamComma(ByRef s As String) As String
        ' A null or empty s returns "" and leaves s as it is.
        If String.IsNullOrEmpty(s) Then Return ""
        ' j is the 1-based comma position, so 0 means there is no comma; then the whole of s is
        ' returned and s is emptied.
        Dim j As Integer = 1 + s.IndexOf(",", StringComparison.Ordinal)
        If j = 0 Then
            GetParamComma = s
            s = ""
        Else
            ' E.g. "12,ab,c" returns "12" and leaves "ab,c"; ",x" returns "" and leaves "x"; "a,"
            ' returns "a" and leaves "".
            GetParamComma = s.Substring(0, j - 1)
            s = s.Substring(j)
        End If
    End Function

    '      Sort single precision floating-point numbers (high speed version)
    '
    '        Sort the array with argument xr with order of magnitude of
    '        numbers in direction.
    '        This function is pure basic version.
    '        No object variable.
    '      i_first = 0 : i_last = N - 1
    Sub SortSingle(ByVal xr() As Single, ByVal i_first As Integer, ByVal i_last As Integer)
        Dim i As Integer, j As Integer, xp As Single, xt As Single
        ' The pivot is the middle element. Integer "/" gives a Double, which the implicit
        ' conversion rounds to the nearest even index; e.g. 1..2 gives 1.5 and uses index 2. Any
        ' in-range index works for this partition.
        xp = xr((i_first + i_last) / 2)
        i = i_first : j = i_last
        ' Hoare partition: i stops at an element not below the pivot and j at one not above it;
        ' they swap and step inward until they cross. Elements equal to the pivot stop both scans,
        ' which keeps the indices in range.
        Do
            Do While xr(i) < xp         ' xrの後ろに昇順で並べる
                i += 1
            Loop
            Do While xp < xr(j)
                j -= 1
            Loop
            If i >= j Then Exit Do
            xt = xr(i) : xr(i) = xr(j) : xr(j) = xt
            i += 1 : j -= 1
        Loop
        ' Both sides are sorted recursively into ascending order. The array is a reference, so the
        ' caller's array is sorted in place even though it is passed ByVal. E.g. 3, 1, 2 becomes
        ' 1, 3, 2 after the first pass and 1, 2, 3 after sorting the right part.
        If i_first < i - 1 Then SortSingle(xr, i_first, i - 1)
        If j + 1 < i_last Then SortSingle(xr, j + 1, i_last)
    End Sub

End Module
