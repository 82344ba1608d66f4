' Handles two inline layout tags, a line tag and a fraction tag, which work in two passes chosen
' by hdc. When hdc is 0, the tag's arguments are parsed, positions are computed, and start and end
' points are recorded in sctl through AddStr or AddStr2. Otherwise the points are read back in
' pairs from sctl.PlayTextLine and drawn to hdc through temporary MfMake figures. The drawing pass
' reads the pairs in the order the layout pass recorded them, so each tag must make the same
' number of reads in both passes. FracTag is given twice, once for an MfCompDC reference context
' and once for an Integer handle.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices

Partial Friend Class MfMake

    ' イメージ作成オブジェクト

    ' 画像作成用ワーク変数

    ' 文字列

    Private Sub LineTask(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByVal tc As Integer, ByVal fk As Single, ByVal ff As Single, ByRef ww As String, ByRef pushx() As Integer, ByRef pushy() As Integer, ByRef ipush As Integer, ByVal iy As Integer)
        ' tx1 to ty2 get their values only in the drawing branch, from sctl.PlayTextLine; pt, bp
        ' and np are scratch values handed to every Render call.
        Dim tx1, tx2, ty1, ty2 As Single
        Dim pt(,) As Single
        Dim bp() As Byte
        Dim np As Integer

        ' Defaults apply when ww holds fewer parameters: no offset, width 1, style code "0"
        ' (solid), pitch "2", and lf 0, which shifts both ends by lx.
        Dim lx As Single = 0.0
        Dim ly As Single = 0.0
        Dim lw As Single = 1.0
        Dim ls As String = "0"
        Dim fp As String = "2"
        Dim lf As Single
        ' Parameters come from the front of ww in a fixed order: x offset, y offset, width, style,
        ' pitch, end mode. ww is ByRef and is checked with IsParam before each read, so missing
        ' trailing parameters keep their defaults.
        If IsParam(ww) Then lx = GetParamLine(ww, ",")
        If IsParam(ww) Then ly = GetParamLine(ww, ",")
        If IsParam(ww) Then lw = GetParamLine(ww, ",")
        If IsParam(ww) Then ls = GetParamString(ww, ",")
        If IsParam(ww) Then fp = GetParamString(ww, ",")
        If IsParam(ww) Then lf = GetParamLine(ww, ",")

        Dim p(1) As Single
        Dim MfTmpFig As New MfMake

        ' Layout pass: record a start point, then an end point, for the line.
        If hdc = 0 Then ' バウンディングボックスフラグがオンならば
            ' 現在の相対位置を追加登録
            If ipush >= 1 Then
                ipush = ipush - 1
                ' lf = 1 leaves the start x unshifted. Offsets are percentages of ff, and iy adds
                ' 1.5*ff per line: with ff = 20, ly = 10 and iy = 1, the y becomes base - 2 + 30 =
                ' base + 28.
                If lf = 1 Then
                    sctl.AddStr(pushx(ipush), pushy(ipush) - ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
                Else
                    sctl.AddStr(pushx(ipush) + lx * ff / 100, pushy(ipush) - ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
                End If
            Else
                If lf = 1 Then
                    sctl.AddStr(0.0!, -ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
                Else
                    sctl.AddStr(lx * ff / 100, -ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
                End If
            End If
            ' The end point is the current position of hdc_ref. lf = 2 leaves its x unshifted, lf
            ' = 3 moves it left by lx, and any other value moves it right by lx.
            GetCurrentPositionEx2(hdc_ref, p)
            If lf = 2 Then
                sctl.AddStr(p(0), p(1) - ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            ElseIf lf = 3 Then
                sctl.AddStr(p(0) - lx * ff / 100, p(1) - ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            Else
                sctl.AddStr(p(0) + lx * ff / 100, p(1) - ly * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            End If
        Else
            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(tx1, ty1, tx2, ty2)

            ' PlayTextLine has already run above, so a zero-width line still takes its recorded
            ' pair of points but draws nothing.
            If lw <> 0 Then
                With MfTmpFig
                    .FigType = FigTypeConstants.FIG_LINE
                    .GeometricPen = GeometricPen
                    .LineColor = tc
                    .LineWidth = lw
                    ' Styles accept a numeric code or a name. Anything unmatched, including the
                    ' default "0" and the decorated codes "10" to "14" handled below, gives Solid.
                    Select Case ls
                        Case "1", "DASH"
                            .LineStyle = LineStyleConstants.Dash
                        Case "2", "DOT"
                            .LineStyle = LineStyleConstants.Dot
                        Case "3", "DASHDOT"
                            .LineStyle = LineStyleConstants.DashDot
                        Case "4", "DASHDOTDOT"
                            .LineStyle = LineStyleConstants.DashDotDot
                        Case "100", "C"
                            .LineStyle = LineStyleConstants.Circle
                        Case "101", "B"
                            .LineStyle = LineStyleConstants.Box
                        Case "102", "T"
                            .LineStyle = LineStyleConstants.Triangle
                        Case "103", "D"
                            .LineStyle = LineStyleConstants.Rhombus
                        Case "104", "X"
                            .LineStyle = LineStyleConstants.Cross
                        Case "105", "+"
                            .LineStyle = LineStyleConstants.Plus
                        Case Else
                            .LineStyle = LineStyleConstants.Solid
                    End Select
                    ' Pitch "1" or "NARROW" gives 1 and "3" or "WIDE" gives 3. Every other value,
                    ' including the default "2", gives 2.
                    Select Case fp
                        Case "1", "NARROW"
                            .LinePitch = 1
                        Case "3", "WIDE"
                            .LinePitch = 3
                        Case Else
                            .LinePitch = 2
                    End Select
                    ' ls is examined a second time to choose the geometry. The decorated kinds use
                    ' a spacing of (LinePitch + 1) * LineWidth * 2 / 3; for example, pitch 2 and
                    ' width 3 give 3 * 3 * 2 / 3 = 6.
                    Select Case ls
                        Case "10", "DOUBLE"
                            ' A double line is rendered as two separate figures, selected by the
                            ' last argument 1 and then 2. ClearData between them stops the second
                            ' render from also holding the first line's points.
                            .AddDoubleLine(tx1, ty1, tx2, ty2, (.LinePitch + 1) * .LineWidth * 2 / 3, 1)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)

                            .ClearData()
                            .AddDoubleLine(tx1, ty1, tx2, ty2, (.LinePitch + 1) * .LineWidth * 2 / 3, 2)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)

                        Case "11", "SAW"
                            ' SAW and SAW2, like WAVE and WAVE2 below, differ only in the sign of
                            ' the last argument.
                            .AddSawLine(tx1, ty1, tx2, ty2, (.LinePitch + 1) * .LineWidth * 2 / 3, 1)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)

                        Case "12", "SAW2"
                            .AddSawLine(tx1, ty1, tx2, ty2, (.LinePitch + 1) * .LineWidth * 2 / 3, -1)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)

                        Case "13", "WAVE"
                            .AddWaveLine(tx1, ty1, tx2, ty2, (.LinePitch + 1) * .LineWidth * 2 / 3, 1)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)

                        Case "14", "WAVE2"
                            .AddWaveLine(tx1, ty1, tx2, ty2, (.LinePitch + 1) * .LineWidth * 2 / 3, -1)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)

                        Case Else
                            ' A plain line is a single segment between the two recorded endpoints.
                            .AddData(tx1, ty1)
                            .AddData(tx2, ty2)
                            .CalcPoints(False)
                            .Render(hdc, pt, bp, np, False)
                    End Select
                End With
            End If
        End If
    End Sub

    ' 分数タグを追加登録
    Private Sub FracTag(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByVal tc As Integer, ByVal bm As Integer, ByVal bc As Integer, ByVal fName As String, ByVal fChar As Short, ByVal fBold As Boolean, ByVal fItalic As Boolean, ByVal fUnder As Boolean, ByVal fStrike As Boolean, ByVal fk As Single, ByVal ff As Single, ByVal sc As Single, ByRef outstr As String, ByRef w0 As String, ByRef i As Integer)
        ' Reads two bracketed groups after position i in outstr, numerator then denominator, and
        ' lays them out as a stacked fraction. With hdc = 0 it records three pairs of points in
        ' sctl: rule, numerator, denominator. Otherwise it reads those pairs back in the same
        ' order and draws the rule and both groups.
        Dim e0 As Integer
        Dim kk As Integer
        Dim Z As String
        Dim bx1, by1, ba1, bx2, by2, ba2 As Single
        Dim wl, hb, hl As Single
        Dim pt(,) As Single
        Dim bp() As Byte
        Dim np As Integer
        Dim p0x, p0y, p1x, p1y As Single

        ' The scan counts nesting in e0, so "[a[b]]" yields w0 = "a[b]". e0 goes to 2 at the inner
        ' [ and back to 1 at the inner ], and the outer ] ends the loop. On exit, i rests on that
        ' closing bracket.
        w0 = Nothing ' 文字列バッファを初期化
        i = i + 1 ' 解析文字インデックスを加算
        If Mid$(outstr, i, 1) = "[" Then ' [があれば
            e0 = 1
            Do
                i = i + 1 ' 解析文字インデックスを加算
                Z = Mid$(outstr, i, 1) ' 文字を抽出
                If Len(Z) = 0 Then Exit Do ' 1文字がなければ抜ける
                kk = AscW(Z)
                If kk = CInt(AscW("]")) Then
                    ' ]がある場合
                    If e0 = 1 Then Exit Do ' 一致するものがあれば抜ける
                    e0 = e0 - 1
                ElseIf kk = CInt(AscW("[")) Then
                    ' その他の括弧の場合
                    e0 = e0 + 1
                End If
                w0 = w0 & Z ' 1文字を文字列バッファにつめる
            Loop
        Else
            ' Without a leading [, i is stepped back so the caller sees the same character again,
            ' and nothing is recorded or drawn.
            i = i - 1 ' 解析文字インデックスを戻す
            Exit Sub ' ない場合は何もしないで抜ける
        End If

        Dim MfStrTmp1 As New MfMake

        ' 図形を作成する１（分子の理論値を取得）
        With MfStrTmp1
            ' The numerator figure starts from this object's settings through MfCopySource and
            ' CopyObject, and then gets the caller's text attributes. Its font is this object's
            ' size scaled by fk. NOFOLD keeps the group on one line, so its measured width covers
            ' the whole caption.
            .MfCopySource = Me
            CopyObject(MfStrTmp1, False, True)
            With MfStrTmp1
                .FundType = "string" ' 図形の種類
                .PreserveDef = True ' デフォルトの図形を保持したかどうか
                .TextColor = tc ' テキストの文字色
                .BkMode = bm ' 背景の表示形式
                .BkColor = bc ' 背景の色
                .FontName = fName ' フォント名
                .FontCharSet = fChar ' 文字コードセット
                .FontItalic = fItalic ' フォントの斜体設定
                .FontBold = fBold ' フォントの太文字設定
                .FontUnderline = fUnder ' フォントの下線設定（未実装）
                .FontStrikethru = fStrike ' フォントの打ち消し線設定（未実装）
                .FontSize = Me.FontSize * fk ' フォントの大きさ
                .Caption = w0
                .WrapMode = WrapModeConstants.WRAP_NOFOLD ' テキストのオートラッピング（改行）
                .PictureName = ""
            End With
        End With

        ' The denominator is parsed the same way, but a missing [ does not end the tag. i is
        ' stepped back and the denominator caption stays Nothing.
        w0 = Nothing ' 文字列バッファを初期化
        i = i + 1 ' 解析文字インデックスを加算
        If Mid$(outstr, i, 1) = "[" Then ' [があれば
            e0 = 1
            Do
                i = i + 1 ' 解析文字インデックスを加算
                Z = Mid$(outstr, i, 1) ' 文字を抽出
                If Len(Z) = 0 Then Exit Do ' 1文字がなければ抜ける
                kk = AscW(Z)
                If kk = CInt(AscW("]")) Then
                    ' ]がある場合
                    If e0 = 1 Then Exit Do ' 一致するものがあれば抜ける
                    e0 = e0 - 1
                ElseIf kk = CInt(AscW("[")) Then
                    ' その他の括弧の場合
                    e0 = e0 + 1
                End If
                w0 = w0 & Z ' 1文字を文字列バッファにつめる
            Loop
        Else
            i = i - 1 ' 解析文字インデックスを戻す
        End If

        ' The denominator figure is prepared exactly as the numerator was, differing only in its
        ' caption.
        Dim MfStrTmp2 As New MfMake

        ' 図形を作成する２（分母の理論値を取得）
        With MfStrTmp2
            .MfCopySource = Me
            CopyObject(MfStrTmp2, False, True)
            With MfStrTmp2
                .FundType = "string" ' 図形の種類
                .PreserveDef = True ' デフォルトの図形を保持したかどうか
                .TextColor = tc ' テキストの文字色
                .BkMode = bm ' 背景の表示形式
                .BkColor = bc ' 背景の色
                .FontName = fName ' フォント名
                .FontCharSet = fChar ' 文字コードセット
                .FontItalic = fItalic ' フォントの斜体設定
                .FontBold = fBold ' フォントの太文字設定
                .FontUnderline = fUnder ' フォントの下線設定（未実装）
                .FontStrikethru = fStrike ' フォントの打ち消し線設定（未実装）
                .FontSize = Me.FontSize * fk ' フォントの大きさ
                .Caption = w0
                .WrapMode = WrapModeConstants.WRAP_NOFOLD ' テキストのオートラッピング（改行）
                .PictureName = ""
            End With
        End With

        Dim p(1) As Single
        Dim MfTmpFig As New MfMake

        ' Layout pass: measure both groups, then record six points around the current position p.
        If hdc = 0 Then ' バウンディングボックスフラグがオンならば
            ' 現在の相対位置をもとに座標を再計算
            GetCurrentPositionEx2(hdc_ref, p)

            ' 分子分母を求める
            With MfStrTmp1
                ' TextSize2 returns three values with scale sc. bx is used below as the group's
                ' width, while by and ba set its vertical placement around the rule.
                .TextSize2(bx1, by1, ba1, sc) ' テキストの面積を求める
            End With

            With MfStrTmp2
                .TextSize2(bx2, by2, ba2, sc) ' テキストの面積を求める
            End With

            ' 次の現在の相対位置を設定する
            MoveToEx2(hdc_ref, p(0), p(1))

            ' 分数の線から何ピクセル上げるのか？
            hb = ff * pubLogPixelsY / 72.0! / 2.0! ' YDPI / 72 / 2
            ' hb is half of ff points in device pixels: ff = 12 at 96 dpi gives 12 * 96 / 72 / 2 =
            ' 8. wl and hl are Frac_XMargin and Frac_YMargin taken as percentages of ff.
            wl = ff * Frac_XMargin / 100 ' 左右マージン
            hl = ff * Frac_YMargin / 100 ' 上下マージン

            ' The six AddStr2 calls follow a fixed order, rule start and end, numerator start and
            ' end, denominator start and end, which the three PlayTextLine reads below rely on.
            With sctl
                ' The wider group sets the width, and the narrower one is centred. With p = (100,
                ' 50), bx1 = 20, bx2 = 40, wl = 2 and sc = 1, the position advances to 148, the
                ' rule runs from 101.5 to 146, the numerator spans 114 to 134 and the denominator
                ' spans 104 to 144.
                If bx2 > bx1 Then
                    ' 分母の理論値が分子の理論値より大きい場合（=要素数の広さが異なる場合）
                    MoveToEx2(hdc_ref, p(0) + bx2 + 4 * wl, p(1))

                    ' 分子分母+罫線のをスペース分を加算
                    .AddStr2(CSng(p(0) + wl - 0.5 * sc), p(1) + hb, fk, 0, 0)

                    ' 分数罫線を書く
                    .AddStr2(p(0) + bx2 + 3 * wl, p(1) + hb, fk, 0, 0)

                    ' 分子を埋める
                    .AddStr2(p(0) + (bx2 - bx1) / 2 + 2 * wl, p(1) - by1 + hb - hl, fk, by1, ba1)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + (bx2 + bx1) / 2 + 2 * wl, p(1) + hb - hl, fk, 0, 0)

                    ' 分母を埋める
                    .AddStr2(p(0) + 2 * wl, p(1) + ba2 + hb + hl, fk, by2, ba2)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + 2 * wl + bx2, p(1) + ba2 + hb + hl + by2, fk, 0, 0)

                Else
                    ' 分母の理論値が分子の理論値より小さい場合（=要素数の広さが異なる場合）
                    MoveToEx2(hdc_ref, p(0) + bx1 + 4 * wl, p(1))

                    ' 分子分母+罫線のをスペース分を加算
                    .AddStr2(CSng(p(0) + wl - 0.5 * sc), p(1) + hb, fk, 0, 0)

                    ' 分数罫線を書く
                    .AddStr2(p(0) + bx1 + 3 * wl, p(1) + hb, fk, 0, 0)

                    ' 分子を埋める
                    .AddStr2(p(0) + 2 * wl, p(1) - by1 + hb - hl, fk, by1, ba1)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + 2 * wl + bx1, p(1) + hb - hl, fk, 0, 0)

                    ' 分母を埋める
                    .AddStr2(p(0) + (bx1 - bx2) / 2 + 2 * wl, p(1) + ba2 + hb + hl, fk, by2, ba2)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + (bx1 + bx2) / 2 + 2 * wl, p(1) + ba2 + hb + hl + by2, fk, 0, 0)
                End If
            End With
        Else
            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(p0x, p0y, p1x, p1y)

            ' 線分の太さが 0 より大きければ
            If Frac_LineWidth > 0 Then
                ' The rule is a solid line in the text colour, drawn between the first recorded
                ' pair. The PlayTextLine above runs even when Frac_LineWidth is 0, keeping the
                ' next two reads on the numerator and denominator pairs.
                With MfTmpFig
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineColor = tc
                    .LineWidth = Frac_LineWidth
                    .LineStyle = LineStyleConstants.Solid
                    .AddData(p0x, p0y)
                    .AddData(p1x, p1y)
                    .CalcPoints(False)
                    .Render(hdc, pt, bp, np, False)
                End With
            End If

            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(p0x, p0y, p1x, p1y)
            ' 分子を計測
            With MfStrTmp1
                ' After measuring, ClearData empties the figure's points, and the four AddData
                ' calls make a rectangle from the recorded start to the recorded end, one unit
                ' wider on the right. Render then outputs the numerator figure over that
                ' rectangle.
                .TextSize(bx1, by1, sc)

                ' 座標を分子分の位置に進むように進ませる
                .ClearData()
                .AddData(p0x, p0y)
                .AddData(p1x + 1, p0y)
                .AddData(p1x + 1, p1y)
                .AddData(p0x, p1y)
                .CalcPoints(False)
                .Render(hdc, pt, bp, np, False)
            End With

            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(p0x, p0y, p1x, p1y)
            ' 分母を計測
            With MfStrTmp2
                ' The denominator uses the third recorded pair and is output in the same way as
                ' the numerator.
                .TextSize(bx2, by2, sc)
                ' 座標を分母分の位置に進むように進ませる
                .ClearData()
                .AddData(p0x, p0y)
                .AddData(p1x + 1, p0y)
                .AddData(p1x + 1, p1y)
                .AddData(p0x, p1y)
                .CalcPoints(False)
                .Render(hdc, pt, bp, np, False)
            End With

        End If
    End Sub

    ' 分数タグを追加登録
    Private Sub FracTag(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByVal tc As Integer, ByVal bm As Integer, ByVal bc As Integer, ByVal fName As String, ByVal fChar As Short, ByVal fBold As Boolean, ByVal fItalic As Boolean, ByVal fUnder As Boolean, ByVal fStrike As Boolean, ByVal fk As Single, ByVal ff As Single, ByVal sc As Single, ByRef outstr As String, ByRef w0 As String, ByRef i As Integer)
        ' Same handling as the overload above, with hdc_ref taken as an Integer handle for
        ' GetCurrentPositionEx2 and MoveToEx2.
        Dim e0 As Integer
        Dim kk As Integer
        Dim Z As String
        Dim bx1, by1, ba1, bx2, by2, ba2 As Single
        Dim wl, hb, hl As Single
        Dim pt(,) As Single
        Dim bp() As Byte
        Dim np As Integer
        Dim p0x, p0y, p1x, p1y As Single

        w0 = Nothing ' 文字列バッファを初期化
        i = i + 1 ' 解析文字インデックスを加算
        ' Example: with outstr = "[12][3]" and i = 0 on entry, i moves to 1 on "[", the scan
        ' collects "12" and stops at i = 4. The denominator step then finds "[" at 5 and stops at
        ' 7, leaving i on the last "]".
        If Mid$(outstr, i, 1) = "[" Then ' [があれば
            e0 = 1
            Do
                i = i + 1 ' 解析文字インデックスを加算
                Z = Mid$(outstr, i, 1) ' 文字を抽出
                ' Mid$ past the end of outstr yields an empty string, so an unclosed group ends
                ' here, keeping everything read so far.
                If Len(Z) = 0 Then Exit Do ' 1文字がなければ抜ける
                kk = AscW(Z)
                If kk = CInt(AscW("]")) Then
                    ' ]がある場合
                    If e0 = 1 Then Exit Do ' 一致するものがあれば抜ける
                    e0 = e0 - 1
                ElseIf kk = CInt(AscW("[")) Then
                    ' その他の括弧の場合
                    e0 = e0 + 1
                End If
                w0 = w0 & Z ' 1文字を文字列バッファにつめる
            Loop
        Else
            i = i - 1 ' 解析文字インデックスを戻す
            Exit Sub ' ない場合は何もしないで抜ける
        End If

        Dim MfStrTmp1 As New MfMake

        ' 図形を作成する１（分子の理論値を取得）
        With MfStrTmp1
            .MfCopySource = Me
            CopyObject(MfStrTmp1, False, True)
            With MfStrTmp1
                .FundType = "string" ' 図形の種類
                .PreserveDef = True ' デフォルトの図形を保持したかどうか
                .TextColor = tc ' テキストの文字色
                .BkMode = bm ' 背景の表示形式
                .BkColor = bc ' 背景の色
                .FontName = fName ' フォント名
                .FontCharSet = fChar ' 文字コードセット
                .FontItalic = fItalic ' フォントの斜体設定
                .FontBold = fBold ' フォントの太文字設定
                .FontUnderline = fUnder ' フォントの下線設定（未実装）
                .FontStrikethru = fStrike ' フォントの打ち消し線設定（未実装）
                .FontSize = Me.FontSize * fk ' フォントの大きさ
                .Caption = w0
                .WrapMode = WrapModeConstants.WRAP_NOFOLD ' テキストのオートラッピング（改行）
                .PictureName = ""
            End With
        End With

        w0 = Nothing ' 文字列バッファを初期化
        i = i + 1 ' 解析文字インデックスを加算
        ' If only the numerator group is present, a fraction is still produced with an empty
        ' denominator caption, and i is left on the numerator's closing ].
        If Mid$(outstr, i, 1) = "[" Then ' [があれば
            e0 = 1
            Do
                i = i + 1 ' 解析文字インデックスを加算
                Z = Mid$(outstr, i, 1) ' 文字を抽出
                If Len(Z) = 0 Then Exit Do ' 1文字がなければ抜ける
                kk = AscW(Z)
                If kk = CInt(AscW("]")) Then
                    ' ]がある場合
                    If e0 = 1 Then Exit Do ' 一致するものがあれば抜ける
                    e0 = e0 - 1
                ElseIf kk = CInt(AscW("[")) Then
                    ' その他の括弧の場合
                    e0 = e0 + 1
                End If
                w0 = w0 & Z ' 1文字を文字列バッファにつめる
            Loop
        Else
            i = i - 1 ' 解析文字インデックスを戻す
        End If

        Dim MfStrTmp2 As New MfMake

        ' 図形を作成する２（分母の理論値を取得）
        With MfStrTmp2
            ' Each group gets its own copied figure, so changing one group's caption or
            ' measurements does not affect the other or this object.
            .MfCopySource = Me
            CopyObject(MfStrTmp2, False, True)
            With MfStrTmp2
                .FundType = "string" ' 図形の種類
                .PreserveDef = True ' デフォルトの図形を保持したかどうか
                .TextColor = tc ' テキストの文字色
                .BkMode = bm ' 背景の表示形式
                .BkColor = bc ' 背景の色
                .FontName = fName ' フォント名
                .FontCharSet = fChar ' 文字コードセット
                .FontItalic = fItalic ' フォントの斜体設定
                .FontBold = fBold ' フォントの太文字設定
                .FontUnderline = fUnder ' フォントの下線設定（未実装）
                .FontStrikethru = fStrike ' フォントの打ち消し線設定（未実装）
                .FontSize = Me.FontSize * fk ' フォントの大きさ
                .Caption = w0
                .WrapMode = WrapModeConstants.WRAP_NOFOLD ' テキストのオートラッピング（改行）
                .PictureName = ""
            End With
        End With

        Dim p(1) As Single
        Dim MfTmpFig As New MfMake

        ' In this pass the current position finally moves to p(0) plus the wider width plus 4 *
        ' wl, so text after the tag starts past the fraction's right margin.
        If hdc = 0 Then ' バウンディングボックスフラグがオンならば
            ' 現在の相対位置をもとに座標を再計算
            GetCurrentPositionEx2(hdc_ref, p)

            ' 分子分母を求める
            With MfStrTmp1
                .TextSize2(bx1, by1, ba1, sc) ' テキストの面積を求める
            End With

            With MfStrTmp2
                .TextSize2(bx2, by2, ba2, sc) ' テキストの面積を求める
            End With

            ' 次の現在の相対位置を設定する
            MoveToEx2(hdc_ref, p(0), p(1))

            ' 分数の線から何ピクセル上げるのか？
            hb = ff * pubLogPixelsY / 72.0! / 2.0! ' YDPI / 72 / 2
            wl = ff * Frac_XMargin / 100 ' 左右マージン
            hl = ff * Frac_YMargin / 100 ' 上下マージン

            With sctl
                ' Equal widths take the Else branch. With bx1 = bx2 = 30, both groups start at
                ' p(0) + 2 * wl, and the rule ends at p(0) + 30 + 3 * wl.
                If bx2 > bx1 Then
                    ' 分母の理論値が分子の理論値より大きい場合（=要素数の広さが異なる場合）
                    MoveToEx2(hdc_ref, p(0) + bx2 + 4 * wl, p(1))

                    ' 分子分母+罫線のをスペース分を加算
                    .AddStr2(CSng(p(0) + wl - 0.5 * sc), p(1) + hb, fk, 0, 0)

                    ' 分数罫線を書く
                    .AddStr2(p(0) + bx2 + 3 * wl, p(1) + hb, fk, 0, 0)

                    ' 分子を埋める
                    .AddStr2(p(0) + (bx2 - bx1) / 2 + 2 * wl, p(1) - by1 + hb - hl, fk, by1, ba1)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + (bx2 + bx1) / 2 + 2 * wl, p(1) + hb - hl, fk, 0, 0)

                    ' 分母を埋める
                    .AddStr2(p(0) + 2 * wl, p(1) + ba2 + hb + hl, fk, by2, ba2)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + 2 * wl + bx2, p(1) + ba2 + hb + hl + by2, fk, 0, 0)

                Else
                    ' 分母の理論値が分子の理論値より小さい場合（=要素数の広さが異なる場合）
                    MoveToEx2(hdc_ref, p(0) + bx1 + 4 * wl, p(1))

                    ' 分子分母+罫線のをスペース分を加算
                    .AddStr2(CSng(p(0) + wl - 0.5 * sc), p(1) + hb, fk, 0, 0)

                    ' 分数罫線を書く
                    .AddStr2(p(0) + bx1 + 3 * wl, p(1) + hb, fk, 0, 0)

                    ' 分子を埋める
                    .AddStr2(p(0) + 2 * wl, p(1) - by1 + hb - hl, fk, by1, ba1)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + 2 * wl + bx1, p(1) + hb - hl, fk, 0, 0)

                    ' 分母を埋める
                    .AddStr2(p(0) + (bx1 - bx2) / 2 + 2 * wl, p(1) + ba2 + hb + hl, fk, by2, ba2)

                    ' 次の現在の相対位置を設定する
                    .AddStr2(p(0) + (bx1 + bx2) / 2 + 2 * wl, p(1) + ba2 + hb + hl + by2, fk, 0, 0)
                End If
            End With
        Else
            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(p0x, p0y, p1x, p1y)

            ' 線分の太さが 0 より大きければ
            If Frac_LineWidth > 0 Then
                ' Only colour, width and a solid style are set on this figure before its two
                ' points are added and rendered.
                With MfTmpFig
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineColor = tc
                    .LineWidth = Frac_LineWidth
                    .LineStyle = LineStyleConstants.Solid
                    .AddData(p0x, p0y)
                    .AddData(p1x, p1y)
                    .CalcPoints(False)
                    .Render(hdc, pt, bp, np, False)
                End With
            End If

            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(p0x, p0y, p1x, p1y)
            ' 分子を計測
            With MfStrTmp1
                ' Between ClearData and CalcPoints, the figure holds exactly four corners in order
                ' round the box: (p0x, p0y), (p1x + 1, p0y), (p1x + 1, p1y), (p0x, p1y).
                .TextSize(bx1, by1, sc)

                ' 座標を分子分の位置に進むように進ませる
                .ClearData()
                .AddData(p0x, p0y)
                .AddData(p1x + 1, p0y)
                .AddData(p1x + 1, p1y)
                .AddData(p0x, p1y)
                .CalcPoints(False)
                .Render(hdc, pt, bp, np, False)
            End With

            ' 現在の相対位置をもとに座標を再計算
            sctl.PlayTextLine(p0x, p0y, p1x, p1y)
            ' 分母を計測
            With MfStrTmp2
                ' The third PlayTextLine read supplies the denominator's box, which is rendered to
                ' hdc with the same scratch values as the numerator.
                .TextSize(bx2, by2, sc)
                ' 座標を分母分の位置に進むように進ませる
                .ClearData()
                .AddData(p0x, p0y)
                .AddData(p1x + 1, p0y)
                .AddData(p1x + 1, p1y)
                .AddData(p0x, p1y)
                .CalcPoints(False)
                .Render(hdc, pt, bp, np, False)
            End With

        End If
    End Sub

End Class
