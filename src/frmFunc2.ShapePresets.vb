' Fills the form's parametric-plot fields with ready-made shape presets, one popup-menu Click
' handler per shape. Each handler first asks for its parameters through GInputBox (or ChooseBox
' for the arc and sector presets) and exits without touching the form when a value is out of
' range. It then writes the range of t, the point count, the x and y formula text, an
' extension-processing block that carries the entered values as assignments, and an explanatory
' comment. Last, it resets the four check boxes, calls SetUserAxis and moves focus to OK. The
' handlers share no state beyond the form controls they overwrite, so they can run in any order.
Partial Friend Class frmFunc2
    Inherits System.Windows.Forms.Form

    '三角波
    Private Sub PopupMenuTriWave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuTriWave.Click

        Dim n As Integer

        ' The reply goes through Narrow and Eval, and the Real part of the result is converted by
        ' CInt2, so the count can be typed as an expression as well as a plain number.
        n = CInt2(Eval(Narrow(GInputBox(Nothing, "三角波の数を入力してください。", "", "6", "", "", False))).Real)

        ' A count below 1 leaves every field as it was, so cancelling or entering nonsense does
        ' not half-apply the preset.
        If n < 1 Then Exit Sub

        txtMin.Text = "0"
        ' A range of 4*n with 4*n+1 points puts one sample on each integer from 0 to 4*n if the
        ' points are spaced evenly and include both ends: n = 6 gives 25 samples at 0..24.
        txtMax.Text = "4*n"
        txtPoints.Text = "4*n+1"
        txtYFunc.Text = ""
        ' The whole expression sits in txtXFunc and txtYFunc is cleared. Taking comparisons as 1
        ' or 0, u = 0, 1, 2, 3 gives y = 0, 1, 0, -1, so every four samples make one rise-and-fall
        ' wave.
        txtXFunc.Text = "u=mod(x,4): y = (u==1)-(u==3)"
        ' The entered count is written into the loop text so that "n" in the range and point-count
        ' expressions above evaluates to it.
        txtLoop.Text = "{n = " & n & "}"
        txtComment.Text = "【三角波】" & _
                          "拡張処理のnの値で波の個数が決まります。" & _
                          "mod(x,4)はxを4で割った余り0～3を返します。"
        ' All four check boxes are set explicitly so that no option left over from an earlier
        ' preset changes how this one is drawn.
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        ' The y pair "-1", "1" matches the -1..1 swing of the formula, and the x pair spans the
        ' 0..4*n+1 range of x.
        SetUserAxis(False, "0", "4*n+1", False, "-1", "1", False)

        ' Putting focus on OK lets the user accept the preset straight away with Enter.
        cmdOK.Focus()

    End Sub

    '正多角形
    Private Sub PopupMenuPolygon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuPolygon.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "正多角形の頂点の数を入力してください。", "", "5", "", "", False))).Real)

        If n < 3 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        ' With n+1 points over 0..2*pi, the vertices fall at steps of 2*pi/n, and the last point
        ' repeats the first. For n = 5 that gives 6 points 72 degrees apart.
        txtPoints.Text = "n+1"
        txtXFunc.Text = "x = cos(t)"
        txtYFunc.Text = "y = sin(t)"
        txtLoop.Text = "{n = " & n & "}"
        txtComment.Text = "【正多角形】" & _
                          "拡張処理のnの値で頂点の数が決まります。" & _
                          "座標軸の設定を有効にした状態でオブジェクトを正方形にすると正多角形になります。"
        chkClosed.Checked = True
        chkExchange.Checked = True
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '星形
    Private Sub PopupMenuStar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuStar.Click

        Dim strValue As String, n As Integer, k As Single, pos As Integer

        strValue = _
         Narrow(GInputBox(Nothing, _
                    "星形の腕の数（n≧3）と切れ込みの係数（0＜k＜1）をカンマで区切って入力してください。", "", _
                    "5, 0.5", "", "", False))

        '指定書式で入力されていない時はデフォルト値を使用する（簡易版）
        pos = InStr(strValue, ",")
        ' InStr returns 0 when there is no comma. In that case the whole reply is read as n and k
        ' falls back to 0.5; otherwise the text before the first comma is n and the rest is k.
        If pos = 0 Then
            n = CInt2(Eval(strValue).Real)
            k = 0.5
        Else
            n = CInt2(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
            k = CSng(Eval(Mid(strValue, pos + 1)).Real)
        End If

        ' Both parts must pass: at least 3 arms and k strictly between 0 and 1, or nothing is
        ' changed.
        If n < 3 Or k <= 0 Or k >= 1 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "2*n"
        txtPoints.Text = "2*n+1"
        ' mod(t,2) alternates 0 and 1 on integer t, so the radius alternates between 1 (tip) and
        ' 1-k (notch) every pi/n. For n = 5 and k = 0.5 that gives r = 1 at 0 degrees, 0.5 at 36
        ' degrees and 1 at 72 degrees.
        txtXFunc.Text = "d= pi*t/n: r = 1-k*mod(t,2): x = r*cos(d)"
        txtYFunc.Text = "y = r*sin(d)"
        txtLoop.Text = "{n = " & n & ": k = " & k & "}"
        txtComment.Text = "【星形】" & _
                          "拡張処理のnの値で腕の数が決まります。kは半径に対する切れ込みの度合いです（0<k<1）。" & _
                          "kを小さくすると、ずんぐりした星形になります。"
        chkClosed.Checked = True
        chkExchange.Checked = True
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '星型２
    Private Sub PopupMenuStar2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuStar2.Click

        Dim n As Integer

        ' This variant takes no k; k is computed in the loop text below so that the edges of
        ' neighbouring arms line up.
        n = CInt2(Eval(Narrow(GInputBox(Nothing, "星型の腕の数（n≧5）を入力してください。", "", "5", "", "", False))).Real)
        If n < 5 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "2*n"
        txtPoints.Text = "2*n+1"
        ' Even t gives the outer radius 1 and odd t gives the inner radius k, the reverse order of
        ' the if test on mod(t,2).
        txtXFunc.Text = "d= pi*t/n: r = if(mod(t,2),k,1): x = r*cos(d)"
        txtYFunc.Text = "y = r*sin(d)"
        If n Mod 2 > 0 Then
            ' For odd n the notch radius comes from tangents. For n = 5, pi/10 is 18 degrees: tan
            ' 18 = 0.3249, sin 36 + cos 36 * 0.3249 = 0.5878 + 0.2629 = 0.8507, so k = 0.3819.
            txtLoop.Text = "{n = " & n & ": n2 = 2*n: k = tan(pi/n2)/(sin(pi/n)+cos(pi/n)*tan(pi/n2))}"
            txtComment.Text = "【星形】" & _
                             "腕が一直線上になるように切れ込みを正確に計算したn本腕の星形（nは奇数）を描きます。"
        Else
            ' For even n, k = 0.5/cos(pi/n). n = 6 gives 0.5/0.8660 = 0.5774.
            txtLoop.Text = "{n = " & n & ": k = 0.5/cos(pi/n)}"
            txtComment.Text = "【星形】" & _
                              "腕が一直線上になるように切れ込みを正確に計算したn本腕の星形（nは偶数）を描きます。"
        End If
        chkClosed.Checked = True
        chkExchange.Checked = True
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '花びら
    Private Sub PopupMenuFlower_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuFlower.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "花びらの数（n≧3）を入力してください。", "", "5", "", "", False))).Real)
        If n < 3 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "pi"
        '点の数は曲線の精度に影響するので10～200が適当
        txtPoints.Text = "200"
        ' One petal runs from the origin at t = 0 out to b = 1 at t = pi/2 and back at t = pi. Its
        ' half-width a peaks at w/(2*n) at t = pi/4, which is 0.3 for w = 3 and n = 5. kc and ks
        ' then turn (a, b) by the petal's angle.
        txtXFunc.Text = "a = cos(t)*sin(t)*w/n: b = sin(t): x = kc*a+ks*b"
        txtYFunc.Text = "y = -ks*a+kc*b"
        ' The part after the braces repeats the curve for k = 1 to n, and each pass sets the
        ' rotation p, spaced pi2/n apart and offset by p0.
        txtLoop.Text = "{n = " & n & ": w = 3: p0 = 0} k = 1:1:n {p = pi2*k/n+p0: ks = sin(p): kc = cos(p)}"
        txtComment.Text = "【花びら】" & _
                          "拡張処理のnの値で花びらの枚数が決まります。" & _
                          "wの値を増減すると、花びらの太さが変わります。" & _
                          "p0=pi/4などにすると花びらの角度が変わります。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '花びら２
    Private Sub PopupMenuFlower2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuFlower2.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "花びらの数（n≧3）を入力してください。", "", "5", "", "", False))).Real)
        If n < 3 Then Exit Sub

        txtMin.Text = "-pi/4"
        txtMax.Text = "pi/4"
        '点の数は曲線の精度に影響するので10～200が適当
        txtPoints.Text = "200"
        ' d runs over 0..pi/2, so r is 0 at both ends of the petal. At the petal axis (t = 0) r =
        ' sin(pi/2) + v*sin(3*pi/2) = 1 - v, which is 0.8 for v = 0.2; this dip is the notch.
        txtXFunc.Text = "d = t+pi/4: r = sin(2*d)+v*sin(6*d): a = r*cos(t): b = r*sin(t)*4*w/n: x = kc*a+ks*b"
        txtYFunc.Text = "y = -ks*a+kc*b"
        ' The loop works as in the first flower preset, but p0 = -pi/2 changes where the first
        ' petal points.
        txtLoop.Text = "{n = " & n & ": w = 1: v = 0.2: p0 = -pi/2} k = 1:1:n {p = pi2*k/n+p0: ks = sin(p): kc = cos(p)}"
        txtComment.Text = "【花びら】" & _
                          "拡張処理のnの値で花びらの枚数が決まります。" & _
                          "wの値を増減すると、花びらの太さが変わります。" & _
                          "vの値を増減すると、花びらの切れ込みの大きさが変わります。" & _
                          "p0=0などにすると花びらの角度が変わります。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '円弧
    Private Sub PopupMenuArc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuArc.Click

        Dim d1 As Single, d2 As Single
        ' ChooseBox offers twelve arc choices. A negative result exits below; otherwise the result
        ' is a 0-based index into the angle lists.
        Dim n As Integer = ChooseBox("円弧", _
                            "左上", "右上", "左下", "右下", _
                            "左半円", "右半円", "上半円", "下半円", _
                             "左四分の一円", "右四分の一円", "上四分の一円", "下四分の一円")
        If n < 0 Then Exit Sub

        ' Choose is 1-based, hence n+1. Both lists hold twelve entries in the order of the labels:
        ' index 0 (upper left) gives 90..180 degrees, and index 5 (right half) gives -90..90.
        d1 = CSng(Choose(n + 1, 90, 0, 180, 270, 90, -90, 0, 180, 135, -45, 45, 225))
        d2 = CSng(Choose(n + 1, 180, 90, 270, 360, 270, 90, 180, 360, 225, 45, 135, 315))
        txtMin.Text = CStr(d1)
        txtMax.Text = CStr(d2)
        txtPoints.Text = "100"
        ' Here t is in degrees, so the min and max fields take the start and end angles directly
        ' and are converted to radians in the formula.
        txtXFunc.Text = "d = t*pi/180: x = cos(d)"
        txtYFunc.Text = "y = sin(d)"
        txtLoop.Text = ""
        txtComment.Text = "【円弧】" & _
                          "Tの最小値と最大値に、円弧の開始角と終了角を指定します。" & _
                          "画面の右が0ﾟ、上が90ﾟ、左が180ﾟ、下が270ﾟです。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '扇形
    Private Sub PopupMenuPie_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuPie.Click

        Dim d1 As Single, d2 As Single
        Dim n As Integer = ChooseBox("扇形", _
                            "左上", "右上", "左下", "右下", _
                            "左半円", "右半円", "上半円", "下半円", _
                             "左四分の一円", "右四分の一円", "上四分の一円", "下四分の一円")
        If n < 0 Then Exit Sub

        d1 = CSng(Choose(n + 1, 90, 0, 180, 270, 90, -90, 0, 180, 135, -45, 45, 225))
        d2 = CSng(Choose(n + 1, 180, 90, 270, 360, 270, 90, 180, 360, 225, 45, 135, 315))
        ' The "n" in these expressions is the loop value n = 200 set below, not the local n, which
        ' only holds the ChooseBox index.
        txtMin.Text = "-1"
        txtMax.Text = "n+1"
        txtPoints.Text = "n+3"
        ' r is 1 for 0<=t<=n and 0 outside it. t = -1 and t = n+1 therefore sit at the centre, so
        ' the closed path runs from the centre, along the arc from d1 to d2, and back to the
        ' centre.
        txtXFunc.Text = "r = (0<=t)*(t<=n):d = (d1+(d2-d1)*t/n)*pi/180: x = r*cos(d)"
        txtYFunc.Text = "y = r*sin(d)"
        ' Only here do the chosen angles reach the plot, as d1 and d2 in the loop text; the t
        ' range stays fixed.
        txtLoop.Text = "{d1=" & CStr(d1) & ": d2=" & CStr(d2) & ": n=200}"
        txtComment.Text = "【扇形】" & _
                          "拡張処理のd1とd2に円弧の開始角と終了角を指定します。" & _
                          "画面の右が0ﾟ、上が90ﾟ、左が180ﾟ、下が270ﾟです。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    'ばね
    Private Sub PopupMenuSpring_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuSpring.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "ばねの巻き数を入力してください。", "", "6", "", "", False))).Real)
        If n < 1 Then Exit Sub

        txtMin.Text = "-0.5"
        txtMax.Text = "n"
        txtPoints.Text = "100*n"
        ' Each unit of t is one full turn, while x drifts by k per unit of t, so k stretches the
        ' coil. Starting at t = -0.5 begins the drawing half a turn early.
        txtXFunc.Text = "d = pi2*t: x = cos(d)+t*k"
        txtYFunc.Text = "y = -sin(d)"
        txtLoop.Text = "{n = " & n & ": k = 1}"
        txtComment.Text = "【ばね】" & _
                          "拡張処理のnの値でばねの巻き数が決まります。" & _
                          "kの値を増減すると、ばねが伸び縮みします。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(False, "0", "1", False, "0", "1", False)

        cmdOK.Focus()

    End Sub

    '渦巻き
    Private Sub PopupMenuSpiral_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuSpiral.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "渦の巻き数を入力してください。", "", "6", "", "", False))).Real)
        If n < 1 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "n"
        txtPoints.Text = "100*n"
        ' d makes one turn per unit of t while r = t/n grows linearly from 0 to 1, so after n
        ' turns the spiral just reaches the unit circle.
        txtXFunc.Text = "d = 2*pi*t: r = t/n: x = r*cos(d)"
        txtYFunc.Text = "y = r*sin(d)"
        txtLoop.Text = "{n = " & n & "}"
        txtComment.Text = "【渦巻き】" & _
                          "拡張処理のnの値で渦の巻き数が決まります。" & _
                          "アルキメデスの螺旋(Spiral of Archimedes)と呼ばれます。" & _
                          "渦を右巻きにするときは、d = -2*pi*t にしてください。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(False, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '竜巻
    Private Sub PopupMenuTornado_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuTornado.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "竜巻の巻き数を入力してください。", "", "6", "", "", False))).Real)
        If n < 1 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "n"
        txtPoints.Text = "100*n"
        txtXFunc.Text = "d = 2*pi*t: r = t/n: x = r*cos(d)"
        ' The same spiral as the previous preset, but each point is lifted by r*k, so the centre
        ' of each turn rises in proportion to its radius.
        txtYFunc.Text = "y = r*sin(d)+r*k"
        txtLoop.Text = "{n = " & n & ": k = 2}"
        txtComment.Text = "【竜巻】" & _
                          "拡張処理のnの値で渦の巻き数が決まります。" & _
                          "kの値を変更すると、竜巻の伸び方が変わります。" & _
                          "竜巻を右巻きにするときは、d = -2*pi*t にしてください。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(False, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    'のこぎり波
    Private Sub PopupMenuSaw_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuSaw.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "のこぎり波の数を入力してください。", "", "10", "", "", False))).Real)
        If n < 1 Then Exit Sub

        txtMin.Text = "1"
        txtMax.Text = "2*n+1"
        txtPoints.Text = "2*n+1"
        ' Taking integer t, the samples go t = 1 to (0,0), t = 2 to (1,1), t = 3 to (1,0) and t =
        ' 4 to (2,1): a vertical drop at each integer x, joined by rising diagonals.
        txtXFunc.Text = "x = int(t/2)"
        txtYFunc.Text = "y = 1-mod(t,2)"
        txtLoop.Text = "{n = " & n & "}"
        txtComment.Text = "【のこぎり波】" & _
                          "拡張処理のnの値で波の個数が決まります。" & _
                          "int(x)はxを越えない整数を返します。" & _
                          "mod(t,2)はtを2で割った余り0～1を返します。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(False, "0", "1", False, "0", "1", False)

        cmdOK.Focus()

    End Sub

    'パルス
    Private Sub PopupMenuPulse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuPulse.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "パルスの数を入力してください。", "", "10", "", "", False))).Real)
        If n < 1 Then Exit Sub

        txtMin.Text = "3"
        txtMax.Text = "4*n+4"
        txtPoints.Text = "4*n+2"
        ' With a = 1 and b = 3 the samples go t = 4 to (4,0), t = 5 to (4,1), t = 6 to (5,1), t =
        ' 7 to (5,0) and t = 8 to (8,0). That gives a high part a long and a low part b long in
        ' each period of a+b.
        txtXFunc.Text = "u = mod(t,4): x = int(t/4)*(a+b)+a*(u>1)"
        txtYFunc.Text = "y = (u==1)+(u==2)"
        txtLoop.Text = "{n=" & n & ": a=1: b=3}"
        txtComment.Text = "【パルス】" & _
                          "拡張処理のnの値でパルスの個数が決まります。" & _
                          "aはオンの長さ、bはオフの長さを示す整数です。" & _
                          "int(x)はxを越えない整数を返します。" & _
                          "mod(t,4)はtを4で割った余り0～3を返します。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(False, "0", "1", False, "0", "1", False)

        cmdOK.Focus()

    End Sub

    '同心円
    Private Sub PopupMenuCircles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuCircles.Click

        Dim n As Integer

        n = CInt2(Eval(Narrow(GInputBox(Nothing, "同心円の数を入力してください。", "", "10", "", "", False))).Real)
        If n < 1 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        ' The point count scales with the radius, so for n = 10 the outer circle gets 200 points
        ' and the innermost (r = 0.1) gets 20.
        txtPoints.Text = "200*r"
        txtXFunc.Text = "x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        ' k runs from n down to 1, so the circles are drawn from largest to smallest.
        txtLoop.Text = "{n = " & n & "} k = n:-1:1 {r = k/n}"
        txtComment.Text = "【同心円】" & _
                          "拡張処理のnの値で同心円の数が決まります。" & _
                          "塗りつぶしても小さな円が見えるように、kを降順に変化させて、小さな円をあとから描いています。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '同心円弧
    Private Sub PopupMenuArcs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuArcs.Click

        Dim n As Integer
        Dim d As Single, p0 As Single
        Dim strValue As String, pos As Integer

        strValue = _
         Narrow(GInputBox(Nothing, _
                    "同心円弧の数n、弧の中心角a（0～360度）、円弧の広がる方向b（0～360度）をカンマで区切って入力してください。", "", _
                    "10, 60, 0", "", "", False))

        '指定書式で入力されていない時はデフォルト値を使用する（簡易版）
        pos = InStr(strValue, ",")
        ' The reply is split at its first comma into n and the rest, and the rest is split again
        ' into d and p0. A missing third value gives p0 = 0, and a reply with no comma gives d =
        ' 60 and p0 = 0.
        If pos > 0 Then
            n = CInt2(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
            strValue = Mid(strValue, pos + 1)
            pos = InStr(strValue, ",")
            If pos > 0 Then
                d = CSng(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
                p0 = CSng(Eval(Mid(strValue, pos + 1)).Real)
            Else
                d = CSng(Eval(strValue).Real)
                p0 = 0.0!
            End If
        Else
            n = CInt2(Eval(strValue).Real)
            d = 60.0!
            p0 = 0.0!
        End If

        ' The direction p0 is not range-checked; only the count and a positive central angle are
        ' required.
        If n < 1 Or d <= 0 Then Exit Sub

        ' These "-d" and "d" refer to the loop's d = a*pi/360, which is half the central angle in
        ' radians. For a = 60 each arc spans -30 to +30 degrees around the direction c.
        txtMin.Text = "-d"
        txtMax.Text = "d"
        txtPoints.Text = "200*r"
        txtXFunc.Text = "x = r*cos(t+c)"
        txtYFunc.Text = "y = r*sin(t+c)"
        ' The local d and p0 are written out as a and b. The loop then derives the formula's d and
        ' c from them, with radius k/n growing outward.
        txtLoop.Text = "{n = " & n & ": a = " & d & ": b = " & p0 & "} k = 1:1:n {r = k/n: d = a*pi/360: c = b*pi/180}"
        txtComment.Text = "【同心円弧】" & _
                          "拡張処理のnの値で円弧の数が決まります。aは円弧の中心角（0～360度）、bは円弧の広がる方向を指定します。" & _
                          "b = 0 のとき右方向、b = 90 のとき上方向、b = 180 のとき左方向、b = 270 のとき下方向に広がります。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '渦巻き円
    Private Sub PopupMenuSpiralCircles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuSpiralCircles.Click

        Dim n As Integer, k As Single, s As Single, pos As Integer
        Dim strValue As String

        strValue = _
         Narrow(GInputBox(Nothing, _
                    "渦巻き円の数n、円を配置する刻み角度k（0でない角度）、渦巻き半径に対する円の半径の割合h（0＜h＜1）をカンマで区切って入力してください。", "", _
                    "21, 30, 0.2", "", "", False))

        '指定書式で入力されていない時はデフォルト値を使用する（簡易版）
        pos = InStr(strValue, ",")
        ' The same two-step comma split as the concentric-arc preset: n, then k, then s. Missing
        ' values fall back to k = 30 and s = 0.3.
        If pos > 0 Then
            n = CInt2(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
            strValue = Mid(strValue, pos + 1)
            pos = InStr(strValue, ",")
            If pos > 0 Then
                k = CSng(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
                s = CSng(Eval(Mid(strValue, pos + 1)).Real)
            Else
                k = CSng(Eval(strValue).Real)
                s = 0.3!
            End If
        Else
            n = CInt2(Eval(strValue).Real)
            k = 30.0!
            s = 0.3!
        End If

        ' Only the count and the ratio h (held in s) are checked here; the step angle k is passed
        ' on as entered.
        If n < 1 Or s <= 0 Or s >= 1 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200*r"
        txtXFunc.Text = "x = r*cos(w) + r*h*cos(t)"
        txtYFunc.Text = "y = r*sin(w)+r*h*sin(t)"
        ' Circle d has its centre at radius r = d/n/(1+h) and angle w = k*d degrees, and its own
        ' radius r*h. For d = n the centre distance plus the radius is r*(1+h) = 1, so the
        ' outermost circle just touches the unit circle.
        txtLoop.Text = "{n = " & n & ": k = " & k & ": h = " & s & "} d = 1:1:n {r=d/n/(1+h): w=pi*k*d/180}"
        txtComment.Text = "【渦巻き円】" & _
                          "拡張処理のnの値で円の数が決まります。" & _
                          "kの値（0でない角度）は円を配置する刻み角度です。" & _
                          "渦巻きを時計回りにするときは、kに負の値を設定してください。" & _
                          "hは渦巻き半径に対する円の半径の割合（0＜h＜1）です。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '楕円軌道
    Private Sub PopupMenuEllipses_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuEllipses.Click

        Dim n As Integer, k As Single, pos As Integer
        Dim strValue As String

        strValue = _
         Narrow(GInputBox(Nothing, _
                    "楕円軌道の数nと楕円の扁平率（0＜k＜1）をカンマで区切って入力してください。", "", _
                    "6, 0.2", "", "", False))

        '指定書式で入力されていない時はデフォルト値を使用する（簡易版）
        pos = InStr(strValue, ",")
        ' One comma splits the reply into n and k. Without a comma, k falls back to 0.2.
        If pos > 0 Then
            n = CInt2(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
            k = CSng(Eval(Mid(strValue, pos + 1)).Real)
        Else
            n = CInt2(Eval(strValue).Real)
            k = 0.2!
        End If

        ' At least two ellipses are needed, and k must lie strictly between 0 and 1.
        If n < 2 Or k <= 0 Or k >= 1 Then Exit Sub

        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "a = cos(t): b = k*sin(t): x = c*a+s*b"
        txtYFunc.Text = "y = -s*a+c*b"
        ' Each ellipse has semi-axes 1 and k and is turned by pi*d/n. n = 6 gives tilts 30 degrees
        ' apart, and d = n gives a half-turn, which looks the same as no tilt.
        txtLoop.Text = "{n = " & n & ": k = " & k & "} d = 1:1:n {c = cos(pi*d/n): s = sin(pi*d/n)}"
        txtComment.Text = "【軌道】" & _
                          "拡張処理のnの値で楕円軌道の数が決まります。kの値（0＜k＜1）は楕円の扁平率です。" & _
                          "kの値が小さいほど扁平な楕円になります。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

    '放射
    Private Sub PopupMenuRadiation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PopupMenuRadiation.Click

        Dim n As Integer, k As Single, pos As Integer
        Dim strValue As String

        strValue = _
         Narrow(GInputBox(Nothing, _
                    "放射の数n、中心から放射始点までの距離k（0≦k＜1）をカンマで区切って入力してください。", "", _
                    "40, 0.3", "", "", False))

        '指定書式で入力されていない時はデフォルト値を使用する（簡易版）
        pos = InStr(strValue, ",")
        If pos > 0 Then
            n = CInt2(Eval(Microsoft.VisualBasic.Left(strValue, pos - 1)).Real)
            k = CSng(Eval(Mid(strValue, pos + 1)).Real)
        Else
            n = CInt2(Eval(strValue).Real)
            k = 0.3!
        End If

        ' k = 0 is allowed here (rays start at the centre), while 1 and above are rejected.
        If n < 1 Or k < 0 Or k >= 1 Then Exit Sub

        txtMin.Text = "k"
        txtMax.Text = "1"
        ' Two points make each ray a straight segment from radius k to radius 1 at angle 2*pi*d/n,
        ' with one ray for each d from 1 to n.
        txtPoints.Text = "2"
        txtXFunc.Text = "x = t*cos(2*pi*d/n)"
        txtYFunc.Text = "y = t*sin(2*pi*d/n)"
        txtLoop.Text = "{n = " & n & ": k = " & k & "} d = 1:1:n"
        txtComment.Text = "【放射】" & _
                          "拡張処理のnの値で放射の数が決まります。kの値（0＜k＜1）は中心から放射始点までの距離です。" & _
                          "kの値を0にすると、中心から放射します。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)

        cmdOK.Focus()

    End Sub

End Class
